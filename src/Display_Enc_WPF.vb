' Builds WPF Grid layouts for the encyclopedia screens and fills their cells with styled
' TextBlocks. SetGridE resets a Grid and creates its rows and columns, then AddGridTBNew and
' AddNoteTB place one TextBlock per call into a cell. Both read a note string in which each
' character is a style flag, and AddGridTBNew also wires a MouseDown handler chosen by a numeric
' link code. SetGridE clears all existing children, so it must run before the text blocks are
' added, not after.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Module Display_Enc_WPF
    ''' <summary>
    ''' Rebuilds the grid from scratch, so text blocks added earlier are removed. A row gets a fixed
    ''' pixel height when Height &gt; 0, Auto height when bFill is set, and WPF's default star
    ''' height when neither applies. Each character of sWidth is the star weight of the matching
    ''' column. For example, "131" with iCol = 3 gives widths 1*, 3* and 1*, so the middle column
    ''' gets 3/5 of the width.
    ''' </summary>
    Public Sub SetGridE(g As Grid, iRow As Integer, iCol As Integer, Height As Single, sWidth As String, Optional bFill As Boolean = False)
        Dim r As Integer
        Dim c As Integer
        Dim Row As RowDefinition
        Dim Col As ColumnDefinition

        ' Clearing the definitions first keeps repeated calls from stacking rows and columns onto
        ' an earlier layout.
        g.RowDefinitions.Clear()
        g.ColumnDefinitions.Clear()
        g.Children.Clear()

        For r = 1 To iRow
            Row = New RowDefinition
            If Height > 0 Then Row.Height = New GridLength(Height)
            ' Runs after the fixed-height line, so bFill wins even when a positive Height is
            ' passed.
            If bFill = True Then Row.Height = New GridLength(1, GridUnitType.Auto)
            g.RowDefinitions.Add(Row)
        Next r

        For c = 1 To iCol
            Col = New ColumnDefinition
            ' An empty sWidth sizes every column to its content.
            If sWidth = "" Then
                Col.Width = New GridLength(1, GridUnitType.Auto)
            Else
                ' Only one digit is read per column, so weights range from 0 to 9. A non-digit
                ' character, or a column past the end of sWidth, gives Mid "" or text that Val
                ' turns into 0, which makes that column zero width.
                Col.Width = New GridLength(Val(Mid(sWidth, c, 1)), GridUnitType.Star)
            End If
            g.ColumnDefinitions.Add(Col)
        Next c
    End Sub

    ''' <summary>
    ''' Positions the block with row, col and the span values, then applies the note flags. It
    ''' applies the typewriter font override and attaches the click handler chosen by Link before
    ''' adding the block to g.
    ''' </summary>
    Public Sub AddGridTBNew(g As Grid, Text As String, brush As Brush, row As Integer, col As Integer, note As String, Optional size As Integer = 12, Optional RowSpan As Integer = 1, Optional ColSpan As Integer = 1, Optional Link As String = "", Optional Tag As String = "")
        Dim tb As TextBlock
        Dim c As String
        Dim i As Integer


        ' Defaults are no wrapping, vertical centring and transparent background, and the note
        ' flags may change them afterwards.
        tb = New TextBlock
        tb.Foreground = brush
        tb.Background = Brushes.Transparent
        tb.FontSize = GetFontSize(size, False)
        tb.Text = Text
        tb.TextWrapping = TextWrapping.NoWrap
        tb.TextTrimming = TextTrimming.None
        tb.VerticalAlignment = VerticalAlignment.Center
        tb.Tag = Tag

        Grid.SetColumnSpan(tb, ColSpan)
        Grid.SetColumn(tb, col)
        Grid.SetRowSpan(tb, RowSpan)
        Grid.SetRow(tb, row)

        ' Flags are read left to right and are case-sensitive, and unknown characters are ignored.
        ' When two flags set the same property the later one wins. For example, "LR" ends
        ' right-aligned, and "MX" ends with a margin of GetThickness(4) on all sides.
        For i = 1 To Len(note)
            c = Mid(note, i, 1)
            Select Case c
                Case "^"
                    tb.VerticalAlignment = VerticalAlignment.Top
                Case "S"
                    tb.TextDecorations = TextDecorations.Strikethrough
                Case "v"
                    tb.VerticalAlignment = VerticalAlignment.Bottom
                Case "L"
                    tb.TextAlignment = TextAlignment.Left
                Case "R"
                    tb.TextAlignment = TextAlignment.Right
                Case "C"
                    tb.TextAlignment = TextAlignment.Center
                Case "B"
                    tb.FontWeight = FontWeights.Bold
                Case "I"
                    tb.FontStyle = FontStyles.Italic
                Case "W"
                    tb.TextWrapping = TextWrapping.Wrap
                Case "M"
                    tb.Margin = New Thickness(GetThickness(8), 0, 0, 0)
                Case "N"
                    tb.Margin = New Thickness(GetThickness(8), 0, GetThickness(8), 0)
                Case "X"
                    tb.Margin = New Thickness(GetThickness(4))
                Case "U"
                    tb.TextDecorations = TextDecorations.Underline
                Case "F"
                    tb.FontFamily = New FontFamily(New Uri("pack://application:,,,/Fonts/"), "./#Swis721 Cn BT")
            End Select
        Next i

        ' Runs after the flag loop, so the typewriter option replaces any "F" font. It also uses
        ' one size step larger, but only while glData.Encyclopedia is set.
        If glData.Encyclopedia And glEncUserOptions.Typewriter Then
            tb.FontFamily = New FontFamily(New Uri("pack://application:,,,/Fonts/"), "./#Veteran Typewriter")
            tb.FontSize = GetFontSize(size + 1, False)
        End If

        ' Val turns an empty or non-numeric Link into 0, which matches no case, so the block gets
        ' no handler and keeps the normal cursor. Codes 1 to 30 each attach one handler and switch
        ' to the hand cursor to show the text is clickable.
        Select Case Val(Link)
            Case 1
                AddHandler tb.MouseDown, AddressOf EncSelect
                tb.Cursor = Cursors.Hand
            Case 2
                AddHandler tb.MouseDown, AddressOf EncCreate
                tb.Cursor = Cursors.Hand
            Case 3
                AddHandler tb.MouseDown, AddressOf Create_Enc_Clicked
                tb.Cursor = Cursors.Hand
            Case 4
                AddHandler tb.MouseDown, AddressOf EncCreateCancel
                tb.Cursor = Cursors.Hand
            Case 5
                AddHandler tb.MouseDown, AddressOf EncIndex_Click
                tb.Cursor = Cursors.Hand
            Case 6
                AddHandler tb.MouseDown, AddressOf EncClose
                tb.Cursor = Cursors.Hand
            Case 7
                AddHandler tb.MouseDown, AddressOf Player_Select
                tb.Cursor = Cursors.Hand
            Case 8
                AddHandler tb.MouseDown, AddressOf EncOptions_Click
                tb.Cursor = Cursors.Hand
            Case 9
                AddHandler tb.MouseDown, AddressOf EncDelete_Click
                tb.Cursor = Cursors.Hand
            Case 10
                AddHandler tb.MouseDown, AddressOf EncRename_Click
                tb.Cursor = Cursors.Hand
            Case 11
                AddHandler tb.MouseDown, AddressOf EncRestore_Click
                tb.Cursor = Cursors.Hand
            Case 12
                AddHandler tb.MouseDown, AddressOf EncShowLoad_Click
                tb.Cursor = Cursors.Hand
            Case 13
                AddHandler tb.MouseDown, AddressOf EncRestoreFile_Click
                tb.Cursor = Cursors.Hand
            Case 14
                AddHandler tb.MouseDown, AddressOf StatCat_Click
                tb.Cursor = Cursors.Hand
            Case 15
                AddHandler tb.MouseDown, AddressOf BatSort_Click
                tb.Cursor = Cursors.Hand
            Case 16
                AddHandler tb.MouseDown, AddressOf PitchSort_Click
                tb.Cursor = Cursors.Hand
            Case 17
                AddHandler tb.MouseDown, AddressOf FieldSort_Click
                tb.Cursor = Cursors.Hand
            Case 18
                AddHandler tb.MouseDown, AddressOf BatSortS_Click
                tb.Cursor = Cursors.Hand
            Case 19
                AddHandler tb.MouseDown, AddressOf PitchSortS_Click
                tb.Cursor = Cursors.Hand
            Case 20
                AddHandler tb.MouseDown, AddressOf FieldSortS_Click
                tb.Cursor = Cursors.Hand
            Case 21
                AddHandler tb.MouseDown, AddressOf EncUpdate_Click
                tb.Cursor = Cursors.Hand
            Case 22
                AddHandler tb.MouseDown, AddressOf Update_Enc_Clicked
                tb.Cursor = Cursors.Hand
            Case 23
                AddHandler tb.MouseDown, AddressOf ShowFranchise_Click
                tb.Cursor = Cursors.Hand
            Case 24
                AddHandler tb.MouseDown, AddressOf ManagerSort_Click
                tb.Cursor = Cursors.Hand
            Case 25
                AddHandler tb.MouseDown, AddressOf FranchiseBatSort_Click
                tb.Cursor = Cursors.Hand
            Case 26
                AddHandler tb.MouseDown, AddressOf FranchisePitchSort_Click
                tb.Cursor = Cursors.Hand
            Case 27
                AddHandler tb.MouseDown, AddressOf FranchiseSeasonBatSort_Click
                tb.Cursor = Cursors.Hand
            Case 28
                AddHandler tb.MouseDown, AddressOf FranchiseSeasonPitchSort_Click
                tb.Cursor = Cursors.Hand
            Case 29
                AddHandler tb.MouseDown, AddressOf FranchiseRecordSort_Click
                tb.Cursor = Cursors.Hand
            Case 30
                AddHandler tb.MouseDown, AddressOf FranchiseYBYSort_Click
                tb.Cursor = Cursors.Hand
        End Select

        g.Children.Add(tb)
    End Sub

    ''' <summary>
    ''' Applies the typewriter font and one size step larger when the option is on. Unlike
    ''' AddGridTBNew, it does not check glData.Encyclopedia.
    ''' </summary>
    Public Function SetFF(Tb As TextBlock, iFS As Integer)

        If glEncUserOptions.Typewriter Then
            Tb.FontFamily = New FontFamily(New Uri("pack://application:,,,/Fonts/"), "./#Veteran Typewriter")
            Tb.FontSize = GetFontSize(iFS + 1, False)
        End If

    End Function

    ''' <summary>
    ''' Places a size-12, left-aligned, left-margined block in column 1 of row iRow. Only two note
    ''' flags are recognised here: "B" for bold and "C", which centres the text.
    ''' </summary>
    Public Sub AddNoteTB(g As Grid, Text As String, Note As String, iRow As Integer, iRoll As Integer, iColor As Brush, Optional bNoDelay As Boolean = False)
        Dim txt As String = Text
        Dim c As String
        Dim i As Integer

        Dim tb As New TextBlock
        tb.Foreground = iColor
        tb.Background = Brushes.Transparent
        tb.FontSize = GetFontSize(12, False)
        tb.Text = Text
        tb.TextWrapping = TextWrapping.NoWrap
        tb.TextTrimming = TextTrimming.None
        tb.VerticalAlignment = VerticalAlignment.Center
        tb.Margin = New Thickness(GetThickness(8), 0, 0, 0)
        Grid.SetRow(tb, iRow)
        Grid.SetColumn(tb, 1)
        tb.TextAlignment = TextAlignment.Left
        For i = 1 To Len(Note)
            c = Mid(Note, i, 1)

            Select Case c
                Case "B"
                    tb.FontWeight = FontWeights.Bold
                Case "C"
                    tb.TextAlignment = TextAlignment.Center
                    ' Centring also spans the block across columns 1 and 2, so the text is centred
                    ' over both. The grid therefore needs at least three columns, or WPF clips the
                    ' span.
                    Grid.SetColumnSpan(tb, 2)
            End Select

        Next i

        g.Children.Add(tb)
    End Sub

End Module
