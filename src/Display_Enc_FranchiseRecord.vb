' Builds a paged, sortable table of franchise records inside the season window's franchise-record
' grid. ShowFranchiseRecord rebuilds the grid, then writes a title, a header row and one block per
' sorted entry from glEncData.StatStart to StatStop. Each block holds one grid row, or two when
' RealStats is on, and each entry indexes glEncFranchise through glEncStatsSort. Header clicks
' change glEncFilter.Sort and redraw, row clicks open one franchise, and the footer links move
' StatStart/StatStop by a page and redraw; every draw ends by switching the encyclopedia view and
' menu.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Module Display_Enc_FranchiseRecord
    Public Sub SetNewFranchiseRecord()
        Display_Enc_WPF.SetGridE(glSeasonW.g_EncFranchiseRecord, 2, 1, 0, "1", True)
        ' Row 0 holds the title and gets a thirtieth of the window height; row 1 holds the whole
        ' table grid.
        glSeasonW.g_EncFranchiseRecord.RowDefinitions(0).Height = New GridLength(glSeasonW.ActualHeight / 30)
        With glSeasonW.g_EncFranchiseRecord
            .Margin = New Thickness(GetThickness(3), GetThickness(0), GetThickness(3), GetThickness(10))
            .HorizontalAlignment = HorizontalAlignment.Stretch
            .VerticalAlignment = VerticalAlignment.Stretch
            .Width = glSeasonW.ActualWidth * 0.99
            .Height = glSeasonW.ActualHeight
        End With
    End Sub
    Public Sub ShowFranchiseRecord()
        SetNewFranchiseRecord()
        Dim bg As String = ""
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_EncFranchiseRecord, glData.Encname & " Franchise Records", Brushes.Black, 0, 0, "CBF", 20, 1, 99)
        Dim gLine As New Grid
        glSeasonW.g_EncFranchiseRecord.Children.Add(gLine)  'TeamInfo
        Grid.SetRow(gLine, 1)
        SetGrid(gLine, 42, 19, glSeasonW.ActualHeight / 47, "1111111111111111111111111111111111111111111111111111111111111")
        gLine.Width = glSeasonW.ActualWidth * 0.9
        ' Column 1 holds franchise names and sizes to its longest text instead of taking a fixed
        ' share.
        gLine.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)
        gLine.HorizontalAlignment = HorizontalAlignment.Center
        ' The leading "*" makes s(0) empty, so the rank column has no heading; the 19 entries map
        ' to columns 0–18, and columns 5–18 carry the 14 stats written below as column 5 + j.
        Dim s() As String = Split("*Franchise*Years*From*To*G*W*L*W/L%*G>.500*BEST F*WST F*AV FIN*PSG*PSW*PSL*PSW-L%*CHMP*PENN", "*")
        For i As Integer = 0 To UBound(s)
            Select Case i
                Case 1
                    Display_Enc_WPF.AddGridTBNew(gLine, s(i), Brushes.Black, 0, i, "LB")
                Case 0, 2, 3, 4
                    Display_Enc_WPF.AddGridTBNew(gLine, s(i), Brushes.Black, 0, i, "RB")
                Case Else
                    ' i - 5 turns the header column back into the stat index j used for data
                    ' cells, e.g. "W" in column 6 is stat 1.
                    Display_Enc_WPF.AddGridTBNew(gLine, s(i), Brushes.Black, 0, i, "RB", 12, 1, 1, 29, i - 5)
            End Select
        Next
        For iStat As Integer = glEncData.StatStart To glEncData.StatStop
            Dim rec As c_EncFranchiseRecord = glEncFranchise(glEncStatsSort(iStat)).Record
            ' With RealStats each franchise takes two rows, so the offset is doubled: StatStart 21
            ' and iStat 23 give i = 4, rows 5 and 6, and every cell spans iR rows unless noted.
            Dim i As Integer = iStat - glEncData.StatStart, iR As Integer = 1
            If glEncyclopedia.RealStats Then
                i = i * 2
                iR = 2
            End If
            Dim Franchise As String = glEncFranchise(glEncStatsSort(iStat)).Name
            ' The rank shown is the position in the current sort order, not a fixed franchise
            ' number.
            AddGridTB(gLine, iStat & ". ", Brushes.Black, 1 + i, 0, "R", , iR)
            AddGridTB(gLine, Franchise, Brushes.Black, 1 + i, 1, "L", , iR)
            AddGridTB(gLine, rec.Years, Brushes.Black, 1 + i, 2, "R", , iR)
            AddGridTB(gLine, rec.StartY, Brushes.Black, 1 + i, 3, "R", , iR)
            AddGridTB(gLine, rec.EndYear, Brushes.Black, 1 + i, 4, "R", , iR)
            For j As Integer = 0 To 13
                ' The column currently sorted on gets the extra "B" style letter.
                Dim k As String = "": If j = glEncFilter.Sort Then k = "B"
                Dim StatData As String = Format(rec.YearStat(j), "")
                ' Stat 3 (W/L%) and stat 11 (PSW-L%) are ratios shown to three decimals, and stat
                ' 7 (AV FIN) shows one decimal.
                Select Case j
                    Case 3, 11
                        StatData = Format(rec.YearStat(j), "##.000")
                    Case 7
                        StatData = Format(rec.YearStat(j), "##0.0")
                End Select
                ' Only stats 0–7 have a second-row value, so with RealStats the later columns span
                ' both rows while stats 0–7 keep one row and leave the row below free.
                If j > 7 And glEncyclopedia.RealStats Then
                    AddGridTB(gLine, StatData, Brushes.Black, 1 + i, 5 + j, "R" & k, , iR)
                Else
                    AddGridTB(gLine, StatData, Brushes.Black, 1 + i, 5 + j, "R" & k, , 1)
                End If
            Next
            If glEncyclopedia.RealStats Then
                For j As Integer = 0 To 7
                    Dim k As String = "I"
                    Dim StatData As String = Format(rec.RealStat(j), "")
                    Select Case j
                        Case 3, 11
                            StatData = Format(rec.RealStat(j), "##.000")
                        Case 7
                            StatData = Format(rec.RealStat(j), "##0.0")
                    End Select
                    ' These values go in the row under the record values, styled with "I".
                    AddGridTB(gLine, StatData, Brushes.Black, 1 + i + 1, 5 + j, "R" & k)
                Next
            End If
            ' Added after the text cells, the transparent border sits on top across all 99 columns
            ' and catches clicks anywhere on the row; a transparent brush, unlike no brush, is
            ' hit-testable.
            gLine.Children.Add(AddEncFranchiseRecordBorder(1 + i, glEncStatsSort(iStat)))
        Next
        AddFranchiseRecordFooter()
    End Sub
    Public Sub FranchiseRecordSort_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then Exit Sub
        ' The clicked header's Tag is read with Val as the stat index to sort on.
        glEncFilter.Sort = Val(CType(sender, FrameworkElement).Tag)
        Mouse.OverrideCursor = Cursors.Wait
        PageFlip()
        ' Stats are regathered before the redraw so the new sort order is in place when rows are
        ' written.
        GetFranchiseRecordStats()
        ShowFranchiseRecord()
        Mouse.OverrideCursor = Nothing
    End Sub
    Public Function AddEncFranchiseRecordBorder(iRow As Integer, UID As Integer) As Border
        Dim gRow As New Border With {.BorderBrush = Brushes.DarkGray, .BorderThickness = New Thickness(0, 0, 0, GetThickness(1)), .Background = Brushes.Transparent}
        gRow.VerticalAlignment = VerticalAlignment.Stretch
        gRow.HorizontalAlignment = HorizontalAlignment.Stretch
        Grid.SetRow(gRow, iRow)
        Grid.SetColumnSpan(gRow, 99)
        ' Covers both rows of a franchise so either row opens it.
        If glEncyclopedia.RealStats Then Grid.SetRowSpan(gRow, 2)
        AddHandler gRow.MouseDown, AddressOf FranchiseRecord_Click
        ' The Tag holds the glEncFranchise index, which FranchiseRecord_Click reads back.
        gRow.Tag = UID
        gRow.Cursor = Cursors.Hand
        Return gRow
    End Function
    Public Sub FranchiseRecord_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then Exit Sub
        glEncData.FranchiseID = Val(CType(sender, FrameworkElement).Tag)
        glData.FromStats = False
        ' A fresh filter is set before opening the franchise, so the chosen sort column is not
        ' carried over.
        glEncFilter = New c_EncFilter
        glEncData.FRR = True
        glEncData.FRY = False
        ShowFranchiseDetailVeryNew(True)
        ShowFranchiseHelp(False)
    End Sub
    Public Sub FinaliseShowFranchiseRecord()
        HideShowEnc(13)
        glEncData.MenuString = "0102"
        ShowEncMenu()
    End Sub
    Public Sub AddFranchiseRecordFooter()
        ' This reads as (StatStart = 1) = False, so the previous-page link appears only when not
        ' on the first page.
        If glEncData.StatStart = 1 = False Then glSeasonW.g_EncFranchiseRecord.Children.Add(AddFranchiseRecordMenuLink(1, "<PREV PAGE", "", 0))
        ' The next-page link appears only while sorted entries remain past StatStop.
        If glEncData.StatStop < glEncStatsSort.Count - 1 Then glSeasonW.g_EncFranchiseRecord.Children.Add(AddFranchiseRecordMenuLink(2, "NEXT PAGE>", "", 1))
        FinaliseShowFranchiseRecord()
    End Sub
    Public Function AddFranchiseRecordMenuLink(iLink As Integer, Text As String, sTag As String, iCol As Integer, Optional iRow As Integer = 0) As Border
        Dim gTBMenu As New Border, tMenu As New TextBlock
        tMenu.Foreground = Brushes.Black : tMenu.Background = Brushes.Transparent
        tMenu.FontSize = GetFontSize(11, False)
        tMenu.Text = Text
        tMenu.TextWrapping = TextWrapping.NoWrap : tMenu.TextTrimming = TextTrimming.None
        tMenu.VerticalAlignment = VerticalAlignment.Center
        gTBMenu.Tag = sTag : tMenu.Tag = sTag
        gTBMenu.Child = tMenu
        Grid.SetColumn(gTBMenu, iCol)
        Grid.SetRow(gTBMenu, iRow)
        gTBMenu.Margin = New Thickness(GetThickness(4))
        ' Column 0 is the left-hand link and any other column is right-aligned.
        If iCol = 0 Then
            tMenu.TextAlignment = TextAlignment.Left
            gTBMenu.HorizontalAlignment = HorizontalAlignment.Left
        Else
            gTBMenu.HorizontalAlignment = HorizontalAlignment.Right : tMenu.TextAlignment = TextAlignment.Right
        End If
        gTBMenu.VerticalAlignment = VerticalAlignment.Center
        tMenu.FontFamily = New FontFamily(New Uri("pack://application:,,,/Fonts/"), "./#Swis721 Cn BT")
        SetFF(tMenu, 11)
        ' Only link ids 1 and 2 get a click handler; other ids give a plain label.
        Select Case iLink
            Case 1
                AddHandler tMenu.MouseDown, AddressOf FranchiseRecordMinus
            Case 2
                AddHandler tMenu.MouseDown, AddressOf FranchiseRecordPlus
        End Select
        tMenu.Cursor = Cursors.Hand
        Return gTBMenu
    End Function
    ''' <summary>
    ''' Page size is 40 rows, or 20 when each franchise takes two rows; e.g. StatStart 1 becomes 41
    ''' with StatStop 80, then StatStop is cut to the last index of glEncStatsSort.
    ''' </summary>
    Public Sub FranchiseRecordPlus()
        If fBlock() Then Exit Sub
        If glEncyclopedia.RealStats Then
            glEncData.StatStart += 20
            glEncData.StatStop = glEncData.StatStart + 19
        Else
            glEncData.StatStart += 40
            glEncData.StatStop = glEncData.StatStart + 39
        End If
        If glEncData.StatStop > glEncStatsSort.Count - 1 Then glEncData.StatStop = glEncStatsSort.Count - 1
        ShowFranchiseRecord()
    End Sub
    ''' <summary>
    ''' Moves back by one page and rebuilds StatStop from the new start before clamping it to the
    ''' last sorted index.
    ''' </summary>
    Public Sub FranchiseRecordMinus()
        If fBlock() Then Exit Sub
        If glEncyclopedia.RealStats Then
            glEncData.StatStart -= 20
            glEncData.StatStop = glEncData.StatStart + 19
        Else
            glEncData.StatStart -= 40
            glEncData.StatStop = glEncData.StatStart + 39
        End If
        If glEncData.StatStop > glEncStatsSort.Count - 1 Then glEncData.StatStop = glEncStatsSort.Count - 1
        ShowFranchiseRecord()
    End Sub
End Module
