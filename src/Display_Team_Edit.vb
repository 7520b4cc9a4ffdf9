Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

''' <summary>
''' Options tab 8: a row for each team of the season with its name, abbreviation and manager in
''' text boxes and its home and road colours, each set by F (fore), B (back) and H (high) buttons.
''' Renamed teams have their lineup files renamed by UpdateTeamNameChange when the options close.
''' </summary>
Module Display_Team_Edit

    Public Sub ShowTeamEdit()
        Dim g As Grid = glSeasonW.g_Team_Edit
        Dim iRowH As Integer = CInt(glSeasonW.ActualHeight / 30)
        g.Children.Clear()
        SetGrid(g, 1, 8, iRowH, "15552121")
        g.Background = New SolidColorBrush(Colors.White)
        g.Background.Opacity = 0.8

        Dim sHead() As String = Split("Year*Name*Abbreviation*Manager*Home**Road*", "*")
        For i As Integer = 0 To UBound(sHead)
            AddGridTB(g, sHead(i), Brushes.Black, 0, i, "LB", 12)
        Next

        For i As Integer = 1 To glTeamsDB.Count - 1
            Dim iT As Integer = glTeamSort(i)
            AddGridRow(g, iRowH)
            Dim iRow As Integer = g.RowDefinitions.Count - 1
            With glTeamsDB(iT)
                AddGridTB(g, Format(.Year, ""), Brushes.Black, iRow, 0, "L", 11)
                AddEditBox(g, iRow, 1, Format(iT, "") & ":1", .Name)
                AddEditBox(g, iRow, 2, Format(iT, "") & ":2", .sName)
                AddEditBox(g, iRow, 3, Format(iT, "") & ":3", .ManagerOverride)
            End With
            AddSwatch(g, iRow, 4, " HOME ", GetTeamColor(iT, 1), GetTeamColor(iT, 2), GetTeamColor(iT, 3))
            AddColourButtons(g, iRow, 5, iT, 91)
            AddSwatch(g, iRow, 6, " ROAD ", GetTeamColorR(iT, 1), GetTeamColorR(iT, 2), GetTeamColorR(iT, 3))
            AddColourButtons(g, iRow, 7, iT, 92)
        Next
    End Sub

    ''' <summary>
    ''' Button type 91: the home (index 0) colours.
    ''' </summary>
    Public Sub TE_HomeColor_Click(sender As Object, e As RoutedEventArgs)
        PickTeamColour(sender, 0)
    End Sub

    ''' <summary>
    ''' Button type 92: the road (index 1) colours.
    ''' </summary>
    Public Sub TE_RoadColor_Click(sender As Object, e As RoutedEventArgs)
        PickTeamColour(sender, 1)
    End Sub

    ''' <summary>
    ''' The button's Tag is "team:part", part 1 fore, 2 back and 3 high; the picked colour is stored
    ''' as B*65536 + G*256 + R in colour index iSide (0 home, 1 road) and the tab is redrawn.
    ''' </summary>
    Private Sub PickTeamColour(sender As Object, iSide As Integer)
        Dim x() As String = Split(CType(sender, FrameworkElement).Tag, ":")
        Dim iT As Integer = Val(x(0))
        Dim csd As New ColorPickerControls.Dialogs.ColorPickerStandardDialog
        If iSide = 0 Then
            csd.InitialColor = GetTeamColor(iT, Val(x(1)))
        Else
            csd.InitialColor = GetTeamColorR(iT, Val(x(1)))
        End If
        csd.WindowStartupLocation = WindowStartupLocation.CenterScreen

        Dim response As Boolean? = csd.ShowDialog()
        If response = True Then
            Dim lColour As Long = csd.SelectedColor.B * 256 * 256 + csd.SelectedColor.G * 256 + csd.SelectedColor.R
            Select Case Val(x(1))
                Case 1
                    glTeamsDB(iT).ForeColour(iSide) = lColour
                Case 2
                    glTeamsDB(iT).BackColour(iSide) = lColour
                Case 3
                    glTeamsDB(iT).HighColour(iSide) = lColour
            End Select
        End If
        ShowTeamEdit()
    End Sub

    ''' <summary>
    ''' A text box whose Tag "team:field" tells TE_TB_Changed what it edits. The handler is
    ''' attached after the text is set, so filling the box writes nothing back.
    ''' </summary>
    Private Sub AddEditBox(g As Grid, iRow As Integer, iCol As Integer, sTag As String, sText As String)
        Dim txt As New TextBox
        txt.Background = New SolidColorBrush(Colors.White)
        txt.Foreground = Brushes.Black
        txt.BorderBrush = Brushes.Black
        txt.BorderThickness = New Thickness(1)
        txt.VerticalAlignment = VerticalAlignment.Center
        txt.FontSize = GetFontSize(11, False)
        txt.Margin = New Thickness(2)
        txt.Tag = sTag
        txt.Text = sText
        AddHandler txt.TextChanged, AddressOf TE_TB_Changed
        Grid.SetRow(txt, iRow)
        Grid.SetColumn(txt, iCol)
        g.Children.Add(txt)
    End Sub

    Private Sub TE_TB_Changed(sender As Object, e As TextChangedEventArgs)
        e.Handled = True
        Dim x() As String = Split(CType(sender, TextBox).Tag, ":")
        Dim sText As String = CType(sender, TextBox).Text
        With glTeamsDB(Val(x(0)))
            Select Case Val(x(1))
                Case 1
                    .Name = sText
                Case 2
                    .sName = sText
                Case 3
                    .ManagerOverride = sText
            End Select
        End With
    End Sub

    Private Sub AddSwatch(g As Grid, iRow As Integer, iCol As Integer, sText As String, cFore As Color, cBack As Color, cHigh As Color)
        Dim bdr As New Border
        bdr.Background = New SolidColorBrush(cBack)
        bdr.BorderBrush = New SolidColorBrush(cHigh)
        bdr.BorderThickness = New Thickness(GetThickness(3))
        bdr.Margin = New Thickness(GetThickness(2))
        bdr.HorizontalAlignment = HorizontalAlignment.Center
        Dim tb As New TextBlock
        tb.FontSize = GetFontSize(11, False)
        tb.Text = sText
        tb.VerticalAlignment = VerticalAlignment.Center
        tb.Foreground = New SolidColorBrush(cFore)
        bdr.Child = tb
        Grid.SetRow(bdr, iRow)
        Grid.SetColumn(bdr, iCol)
        g.Children.Add(bdr)
    End Sub

    Private Sub AddColourButtons(g As Grid, iRow As Integer, iCol As Integer, iT As Integer, iType As Integer)
        Dim stk As New StackPanel
        stk.Orientation = Orientation.Horizontal
        stk.VerticalAlignment = VerticalAlignment.Center
        Dim sPart() As String = Split("F*B*H", "*")
        For i As Integer = 0 To 2
            stk.Children.Add(AddButton(sPart(i), Format(iT, "") & ":" & Format(i + 1, ""), iType, 0, 0, True, False, False, False, 1, False, CInt(glSeasonW.ActualWidth / 90), 1, False, False, False))
        Next
        Grid.SetRow(stk, iRow)
        Grid.SetColumn(stk, iCol)
        g.Children.Add(stk)
    End Sub

End Module
