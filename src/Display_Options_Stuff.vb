' Builds parts of the WPF options and help screens: saving the shared glUserOptions object to XML,
' opening PDF guides from the user folder, and creating styled controls inside panels.
' AddGridStructure wraps a new Grid in a translucent Border, appends it to a StackPanel and
' returns the grid. Callers then fill the grid, for example with OptionCB, which adds a row and
' binds a CheckBox two-way to a property of glUserOptions. Edits made through those checkboxes
' stay in memory until SaveUserOptions writes them. AddStkTB turns a string of single-character
' flags into text styling and click handlers.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Input
Imports System.Xml
Imports System
Imports System.Diagnostics

Module Display_Options_Stuff

#Region "Option Pages"

    Public Sub SaveUserOptions()
        Dim sPath As String
        ' The path is built by plain concatenation, so glUserPath must end with a directory
        ' separator.
        sPath = glUserPath & "Data\UserOptions.xml"
        Test_Output.OutputUO("Saving Useroptions to  " & sPath)
        SerializeXml(glUserOptions, sPath)
    End Sub


    Public Sub SBS_Guide()
        Try
            ' Process.Start opens the PDF with the shell's default viewer. A missing file or
            ' missing viewer throws, and the empty Catch hides it, so the user sees nothing
            ' happen.
            Process.Start(glUserPath & "JALVOTRO Golf V2 Shot by Shot Guide.pdf")
        Catch ex As Exception

        End Try
    End Sub
    Public Sub User_Guide()
        Try
            Process.Start(glUserPath & "JALVOTRO Golf V2 User Guide.pdf")
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Each call adds one RowDefinition and puts the checkbox in the new last row, so repeated
    ''' calls stack downward. On a grid from AddGridStructure, which already has one title row, the
    ''' first call lands in row 1. The checkbox is returned without being added to g.Children, so
    ''' the caller must add it.
    ''' </summary>
    Public Function OptionCB(ByVal g As Grid, ByVal Title As String, ByVal Bind As String) As CheckBox
        Dim cb As New CheckBox
        g.RowDefinitions.Add(New RowDefinition)
        Grid.SetRow(cb, g.RowDefinitions.Count - 1)
        cb.Foreground = Brushes.Black
        cb.VerticalAlignment = Windows.VerticalAlignment.Bottom
        cb.Content = Title
        Dim myBinding0 As Data.Binding
        myBinding0 = New Data.Binding(Bind)
        ' The binding holds the glUserOptions instance that exists at this moment. If that global
        ' is later replaced, existing checkboxes stay bound to the old object.
        myBinding0.Source = glUserOptions
        myBinding0.Mode = System.Windows.Data.BindingMode.TwoWay
        cb.SetBinding(Primitives.ToggleButton.IsCheckedProperty, myBinding0)

        cb.FontSize = GetFontSize(15)
        Return cb
    End Function

#End Region

#Region "Common Functions"


    ''' <summary>
    ''' No return type is declared, so the function returns Object holding the Grid. C columns are
    ''' created, and the title spans all of them. High switches to a white backdrop with black title
    ''' text.
    ''' </summary>
    Function AddGridStructure(ByVal text As String, ByVal stk As StackPanel, ByVal w As Object, Optional ByVal C As Integer = 0, Optional ByVal High As Boolean = False)

        Dim border As New Border
        With border
            .BorderBrush = New SolidColorBrush(glColours.Background)
            .BorderThickness = New Thickness(2)
            .CornerRadius = New CornerRadius(2)
            .Background = New SolidColorBrush(Colors.Black)
            ' The opacity is set on the brush, not on the Border, so child controls stay fully
            ' opaque.
            .Background.Opacity = 0.75
            If High = True Then
                .Background = New SolidColorBrush(Colors.White)
                .Background.Opacity = 0.75
            End If
            .Margin = New Thickness(10)
            .Padding = New Thickness(5)
        End With

        Dim g As New Grid
        With g
            .SnapsToDevicePixels = False
            .VerticalAlignment = Windows.VerticalAlignment.Top
            ' If stk.Width was never set it is NaN, so this width is also NaN, which WPF treats as
            ' automatic sizing.
            .Width = stk.Width - 8
            .Margin = New Thickness(0, 5, 0, 5)
            .Background = Brushes.Transparent
            .RowDefinitions.Add(New RowDefinition)
            ' Only the title row has a fixed height. Rows that callers add later use the default
            ' star height.
            .RowDefinitions(0).Height = New GridLength(GetFontSize(25))
            If C > 0 Then
                Dim i As Integer
                For i = 1 To C
                    .ColumnDefinitions.Add(New ColumnDefinition)
                Next
            End If

        End With

        'Create Control
        Dim TB As New TextBlock
        With TB
            .FontSize = GetFontSize(14)
            .Margin = New Thickness(4, 0, 0, 0)
            .Padding = New Thickness(0)
            .TextAlignment = TextAlignment.Left
            .FontWeight = FontWeights.Bold
            .Foreground = New SolidColorBrush(Colors.White)
            If High = True Then .Foreground = Brushes.Black
            .Background = New SolidColorBrush(Colors.Transparent)
            .HorizontalAlignment = Windows.HorizontalAlignment.Left
            If C > 0 Then Grid.SetColumnSpan(TB, C)
            .Width = g.Width
            .Text = text
        End With
        ' An empty title leaves row 0 blank, but its fixed height is still reserved.
        If text <> "" Then g.Children.Add(TB)
        border.Child = g
        stk.Children.Add(border)

        Return g

    End Function

    ''' <summary>
    ''' InStr tests each flag anywhere in Note, so flags combine in any order. Where several flags
    ''' set the same property, the check that runs later wins. For example, "BC-" gives bold,
    ''' centred text at GetFontSize(14), because the "-" check runs after "B".
    ''' </summary>
    Sub AddStkTB(ByVal stk As StackPanel, ByVal sText As String, Optional ByVal w As Integer = 0, Optional ByVal Note As String = "", Optional ByVal ToolTip As String = "")
        'A - Align, B - Bold, D - Data Dir, U - Underline, I - Italic
        'P - Program Dir, V - Padres URL, E, Y - Links, Z - Center

        Dim tb As New TextBlock

        With tb
            .Text = sText
            .TextAlignment = TextAlignment.Left
            .FontSize = GetFontSize(16)

            'Alignment
            If InStr(Note, "R") > 0 Then .TextAlignment = TextAlignment.Right
            If InStr(Note, "C") > 0 Then .TextAlignment = TextAlignment.Center

            'Opacity
            If InStr(Note, "O") > 0 Then .Opacity = 0.5

            'Font Style
            If InStr(Note, "U") > 0 Then .TextDecorations = TextDecorations.Underline
            If InStr(Note, "I") > 0 Then .FontStyle = FontStyles.Italic

            If InStr(Note, "B") > 0 Then
                .FontWeight = FontWeights.Bold
                .FontSize = GetFontSize(15)
            End If
            If InStr(Note, "A") > 0 Then
                ' "A" runs after "B", so with both flags the size is 18.
                .FontSize = GetFontSize(18)
                .Margin = New Thickness(2)
                .Padding = New Thickness(0)
                .FontWeight = FontWeights.Bold
            End If

            If InStr(Note, "K") > 0 Then
                .Background = New SolidColorBrush(Colors.Black)
                .Background.Opacity = 0.75
            End If

            'Font Size
            If InStr(Note, "-") > 0 Then .FontSize = GetFontSize(14)
            If InStr(Note, "--") > 0 Then .FontSize = GetFontSize(12)
            If InStr(Note, "---") > 0 Then .FontSize = GetFontSize(10)

            ' The width goes through GetFontSize, so it scales the same way the font sizes do.
            If w > 0 Then .Width = GetFontSize(w)
            .Foreground = Brushes.White
            .SnapsToDevicePixels = True
            .Margin = New Thickness(0)
            .TextWrapping = TextWrapping.Wrap
            .VerticalAlignment = Windows.VerticalAlignment.Center
            .Padding = New Thickness(0)
            ' This overrides the zero margin set above. Of the margin flags that follow, "X" is
            ' checked last and so wins.
            .Margin = New Thickness(4, 0, 4, 0)
            If InStr(Note, "F") > 0 Then .Margin = New Thickness(10, 0, 4, 0)
            If InStr(Note, "+") > 0 Then .Margin = New Thickness(10, 10, 10, 10)
            If InStr(Note, "Z") > 0 Then .HorizontalAlignment = Windows.HorizontalAlignment.Center
            If InStr(Note, "M") > 0 Then .Margin = New Thickness(10)

            If InStr(Note, "X") > 0 Then
                .Margin = New Thickness(5, 0, 0, 0)
                .Background = Brushes.White
                .Foreground = Brushes.DarkRed
            End If

            If InStr(Note, "$") > 0 Then .Foreground = Brushes.Black
            If InStr(Note, "^") > 0 Then .Foreground = Brushes.DarkRed

        End With
        ' Each of "!", "J" and "H" stores the pitch value as a string in Tag and attaches its own
        ' MouseDown handler. If several of these flags are present, every attached handler runs on
        ' a click.
        If InStr(Note, "!") > 0 Then
            tb.Tag = Format(ePitch.Pitch)
            AddHandler tb.MouseDown, AddressOf Display_Dice.OnAutoPitch_Click
        End If

        If InStr(Note, "J") > 0 Then
            tb.Tag = Format(ePitch.Pitch)
            AddHandler tb.MouseDown, AddressOf Display_Dice.OnWindup_Click
        End If

        If InStr(Note, "H") > 0 Then
            tb.Tag = Format(ePitch.Pitch)
            AddHandler tb.MouseDown, AddressOf Display_Dice.OnSendSub_Click
        End If

        'Links
        If InStr(Note, "P") > 0 Then
            ' The link flags run after the With block, so their blue underlined style overrides
            ' any foreground colour chosen earlier.
            AddHandler tb.MouseDown, AddressOf Display_MainScreen.OnProgramDir_Click
            tb.Foreground = Brushes.Blue
            tb.TextDecorations = TextDecorations.Underline
            tb.Cursor = Input.Cursors.Hand
        End If
        If InStr(Note, "V") > 0 Then
            AddHandler tb.MouseDown, AddressOf Display_MainScreen.OnPadres_Click
            tb.Foreground = Brushes.Blue
            tb.TextDecorations = TextDecorations.Underline
            tb.Cursor = Input.Cursors.Hand
        End If
        If InStr(Note, "D") > 0 Then
            AddHandler tb.MouseDown, AddressOf Display_MainScreen.OnDataDir_Click
            tb.Foreground = Brushes.Blue
            tb.TextDecorations = TextDecorations.Underline
            tb.Cursor = Input.Cursors.Hand
        End If
        If InStr(Note, "E") > 0 Then
            AddHandler tb.MouseDown, AddressOf Display_MainScreen.OnPete_Click
            tb.Foreground = Brushes.Blue
            tb.TextDecorations = TextDecorations.Underline
            tb.Cursor = Input.Cursors.Hand
        End If
        If InStr(Note, "Y") > 0 Then
            AddHandler tb.MouseDown, AddressOf Display_MainScreen.OnRichard_Click
            tb.Foreground = Brushes.Blue
            tb.TextDecorations = TextDecorations.Underline
            tb.Cursor = Input.Cursors.Hand
        End If
        'Tool Tip
        If ToolTip <> "" Then
            Dim S1() As String
            ' ToolTip is expected as "key:value". Without a colon, S1(1) throws, the empty Catch
            ' absorbs it, and no tooltip is set.
            S1 = Split(ToolTip, ":")
            Try
                ' The ToolTips option is read only when the block is built, so changing it later
                ' does not affect blocks that already exist.
                If glUserOptions.ToolTips = True Then tb.ToolTip = GetToolTip(S1(0), S1(1))
            Catch
            End Try
        End If

        ' The text block is appended to the end of the panel, so call order sets the display
        ' order.
        stk.Children.Add(tb)
    End Sub

#End Region

End Module
