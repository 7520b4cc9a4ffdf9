Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
''' <summary>
''' Draws the franchise year-by-year table, with one row per franchise season (two with real stats),
''' and handles clicks on its column heads (re-sort) and its rows (franchise page).
''' </summary>
Module Display_Enc_FranchiseYBY
    ''' <summary>
    ''' Every franchise season in the order GetFranchiseYBYStats left in glEncStatsSort (entries
    ''' packed as franchise * 1000 + year index), one page from StatStart to StatStop.
    ''' </summary>
    Public Sub ShowFranchiseYBY()
        ' Two rows: the title, then the table grid gLine.
        Display_Enc_WPF.SetGridE(glSeasonW.g_EncFranchiseYBY, 2, 1, 0, "1", True)
        glSeasonW.g_EncFranchiseYBY.RowDefinitions(0).Height = New GridLength(glSeasonW.ActualHeight / 30)
        With glSeasonW.g_EncFranchiseYBY
            .Margin = New Thickness(GetThickness(3), GetThickness(0), GetThickness(3), GetThickness(10))
            .HorizontalAlignment = HorizontalAlignment.Stretch
            .VerticalAlignment = VerticalAlignment.Stretch
            .Width = glSeasonW.ActualWidth * 0.99
            .Height = glSeasonW.ActualHeight
        End With
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_EncFranchiseYBY, glData.Encname & " Franchise Record By Year", Brushes.Black, 0, 0, "CBF", 20, 1, 99)

        Dim gLine As New Grid
        glSeasonW.g_EncFranchiseYBY.Children.Add(gLine)
        Grid.SetRow(gLine, 1)
        ' 42 rows and 17 columns: the number, Year, Team and Lg columns, then the 13 sortable
        ' columns.
        SetGrid(gLine, 42, 17, glSeasonW.ActualHeight / 47, "11111111111111111")
        gLine.Width = glSeasonW.ActualWidth * 0.9
        ' Only the Team column sizes to its text.
        gLine.ColumnDefinitions(2).Width = New GridLength(1, GridUnitType.Auto)
        gLine.HorizontalAlignment = HorizontalAlignment.Center
        ' Columns 4 to 16 carry the sort keys 1 to 13 of GetFranchiseYBYStats.
        Dim s() As String = Split("*Year*Team*Lg*G*W*L*W-L%*Finish*GB*Playoffs*R*RA*BatAge*PitAge*#Bat*#Pit", "*")
        For i As Integer = 0 To UBound(s)
            Select Case i
                Case 0, 1, 3
                    Display_Enc_WPF.AddGridTBNew(gLine, s(i), Brushes.Black, 0, i, "CB")
                Case 2
                    Display_Enc_WPF.AddGridTBNew(gLine, s(i), Brushes.Black, 0, i, "LB")
                Case Else
                    ' Link 30 with Tag i - 3 makes each head a FranchiseYBYSort_Click target, so
                    ' clicking "G" (column 4) sorts by key 1.
                    Display_Enc_WPF.AddGridTBNew(gLine, s(i), Brushes.Black, 0, i, "RB", 12, 1, 1, 30, i - 3)
            End Select
        Next

        ' With real stats each season takes two rows, the real figures in italics below.
        Dim bReal As Boolean = glEncyclopedia.RealStats And Not glEncyclopedia.Playoff
        For iStat As Integer = glEncData.StatStart To glEncData.StatStop
            ' Unpacks the entry. For example, 12005 gives franchise 12 and YearLog index 12005 -
            ' 12000 = 5.
            Dim idFran As Integer = Int(glEncStatsSort(iStat) / 1000)
            Dim oY As c_EncYearLog = glEncFranchise(idFran).YearLog(glEncStatsSort(iStat) - idFran * 1000)
            ' i is the row offset within the page. With real stats it doubles, so the third season
            ' on the page (offset 2) takes rows 5 and 6.
            Dim iR As Integer = 1, i As Integer = iStat - glEncData.StatStart
            If bReal Then
                i = i * 2
                iR = 2
            End If
            ' Shows the season's place in the sort order, not its place on the page.
            AddGridTB(gLine, iStat & ". ", Brushes.Black, 1 + i, 0, "R", , iR)
            AddGridTB(gLine, oY.Year, Brushes.Black, 1 + i, 1, "C", , iR)
            AddGridTB(gLine, " " & glEncTeams(oY.Team).Name, Brushes.Black, 1 + i, 2, "L", , iR)
            AddGridTB(gLine, oY.League, Brushes.Black, 1 + i, 3, "C", , iR)
            ' The Playoffs column holds text from the year log, so AddYBYStats skips it; it is
            ' bold when sort key 7 is chosen.
            AddGridTB(gLine, oY.Playoff, Brushes.Black, 1 + i, 10, "R" & If(glEncFilter.Sort = 7, "B", ""), , iR)
            AddYBYStats(gLine, oY.ReplayStats, 1 + i, "")
            ' The real figures go in the second row, in italics.
            If bReal Then AddYBYStats(gLine, oY.RealStats, 2 + i, "I")
            ' Added last so it lies over the row's text and takes the click.
            gLine.Children.Add(AddYBYBorder(1 + i, iR, idFran))
        Next

        ' Positions start at 1, so the first page has no previous link.
        If glEncData.StatStart <> 1 Then glSeasonW.g_EncFranchiseYBY.Children.Add(AddMenuLink(1, "<PREV PAGE", "", 0))
        If glEncData.StatStop < glEncStatsSort.Count - 1 Then glSeasonW.g_EncFranchiseYBY.Children.Add(AddMenuLink(2, "NEXT PAGE>", "", 1))
        HideShowEnc(14)
        glEncData.MenuString = "0102"
        ShowEncMenu()
    End Sub

    ''' <summary>
    ''' The figures of one season (ReplayStats or RealStats layout), the sort column in bold.
    ''' </summary>
    Private Sub AddYBYStats(ByVal gLine As Grid, ByVal St() As Single, ByVal iRow As Integer, ByVal sNote As String)
        Dim k As String
        ' Sort key n goes in column 3 + n, matching the head links.
        For iSort As Integer = 1 To 13
            ' Key 7 (Playoffs) is written by the caller.
            If iSort = 7 Then Continue For
            k = sNote : If iSort = glEncFilter.Sort Then k &= "B"
            Dim StatData As String = Format(St(iSort), "")
            Select Case iSort
                Case 4
                    StatData = Format(St(4), "#.000")
                Case 5
                    ' Finish is the ordinal of St(5) and the league size from St(6), for example
                    ' "3rd of 8".
                    StatData = fGetTH(St(5)) & " of " & St(6)
                Case 6
                    ' Sort 6 is games behind, stored at index 7.
                    StatData = "--"
                    ' A GB of zero shows "--".
                    If St(7) <> 0 Then StatData = Format(St(7), "##0.0")
                Case 10, 11
                    ' BatAge and PitAge show one decimal.
                    StatData = Format(St(iSort), "##0.0")
            End Select
            AddGridTB(gLine, StatData, Brushes.Black, iRow, 3 + iSort, "R" & k)
        Next
    End Sub

    Private Function AddYBYBorder(ByVal iRow As Integer, ByVal iRowSpan As Integer, ByVal idFran As Integer) As Border
        ' The Transparent background lets the whole row take mouse clicks, not only the bottom
        ' rule.
        Dim gRow As New Border With {.BorderBrush = Brushes.DarkGray, .BorderThickness = New Thickness(0, 0, 0, GetThickness(1)), .Background = Brushes.Transparent}
        Grid.SetRow(gRow, iRow)
        Grid.SetRowSpan(gRow, iRowSpan)
        Grid.SetColumnSpan(gRow, 99)
        AddHandler gRow.MouseDown, AddressOf FranchiseYBY_Click
        gRow.Tag = idFran
        gRow.Cursor = Cursors.Hand
        Return gRow
    End Function

    ''' <summary>
    ''' A season line opens its franchise; the franchise page's tab 12 leads back here.
    ''' </summary>
    Private Sub FranchiseYBY_Click(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then Exit Sub
        ' The Tag holds the franchise number taken from the packed sort entry.
        glEncData.FranchiseID = Val(CType(sender, FrameworkElement).Tag)
        glData.FromStats = False
        ' A new filter drops the sort key chosen on this table before the franchise page is drawn.
        glEncFilter = New c_EncFilter
        glEncData.FRR = False
        glEncData.FRY = True
        ShowFranchiseDetailVeryNew(True)
        ShowFranchiseHelp(False)
    End Sub

    Public Sub FranchiseYBYSort_Click(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then Exit Sub
        ' The Tag is the 1-to-13 sort key set on the column head.
        glEncFilter.Sort = Val(CType(sender, FrameworkElement).Tag)
        ' The wait cursor stays until the table is re-sorted and redrawn.
        Mouse.OverrideCursor = Cursors.Wait
        PageFlip()
        ' Re-sorted before the redraw, from the first page.
        GetFranchiseYBYStats()
        ShowFranchiseYBY()
        Mouse.OverrideCursor = Nothing
    End Sub
End Module
