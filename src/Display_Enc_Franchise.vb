' Builds the franchise page of the encyclopedia window: a header card with the franchise's name,
' record, team names, logo and eight mode buttons, and below it a detail grid whose content
' depends on glEncData.FranchiseDisplay. ShowFranchiseDetailVeryNew is the entry point and
' rebuilds the header on every call, because AddFranchiseHeader stores the franchise colour in
' mFranchiseColor, which the title and summary builders read afterwards. Modes 1 to 4 are drawn in
' this module (leaders summary, year-by-year history, team batting, team pitching), while modes 5
' to 8 hand off to the player stat lists with a franchise filter. Clicking a mode button or a
' leader stores a value in the shared glEncData state and then re-enters this page or opens the
' player page. The summary boards and the team batting and pitching tables keep only records whose
' playoff flag matches glEncyclopedia.Playoff.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Module Display_Enc_Franchise

    ''' <summary>
    ''' Entry point for the franchise page. bFirst True resets the view to the summary; False keeps
    ''' the mode already chosen, which is how FranchiseDisplay_Click redraws after changing it. The
    ''' header is rebuilt before the detail on every call, so the highlighted mode button follows
    ''' FranchiseDisplay.
    ''' </summary>
    Public Sub ShowFranchiseDetailVeryNew(ByVal bFirst As Boolean)
        ' When bFirst is False, FranchiseDisplay keeps its current value. Only 1 to 8 match a case
        ' below; any other value leaves the detail grid with whatever it already held.
        If bFirst Then glEncData.FranchiseDisplay = 1

        ' Must run before any mode builder, because it sets mFranchiseColor, which
        ' AddEncFranchiseBorder and AddSummaryBorder use for their tinted backgrounds.
        AddFranchiseHeader()

        ' The scroll viewer takes 78% of the window height; for example, a 1000-pixel-tall window
        ' leaves 780 pixels for the detail grid.
        glSeasonW.sv_EncFranchiseDetail.Height = glSeasonW.ActualHeight * 0.78
        glSeasonW.dp_EncFranchiseDetail.Margin = New Thickness(0, 0, 0, GetThickness(10))
        glSeasonW.dp_EncFranchiseDetail.LastChildFill = True
        glSeasonW.dp_EncFranchiseDetail.VerticalAlignment = VerticalAlignment.Stretch

        glSeasonW.g_EncFranchiseDetail.VerticalAlignment = VerticalAlignment.Top
        glSeasonW.g_EncFranchiseDetail.HorizontalAlignment = HorizontalAlignment.Stretch
        glSeasonW.sv_EncFranchiseDetail.VerticalAlignment = VerticalAlignment.Top
        glSeasonW.sv_EncFranchiseDetail.HorizontalAlignment = HorizontalAlignment.Stretch
        ' Each redraw starts scrolled to the top, so switching modes does not leave the new table
        ' scrolled part way down.
        glSeasonW.sv_EncFranchiseDetail.ScrollToHome()

        With glSeasonW.g_EncFranchiseDetail
            ' Only the left and right sides get a margin, so the detail grid reaches the top and
            ' bottom of its panel.
            .Margin = New Thickness(GetThickness(4), GetThickness(0), GetThickness(4), GetThickness(0))
        End With

        ' Modes 1 to 4 fill g_EncFranchiseDetail in place. Modes 5 to 8 switch to the player stat
        ' lists, each with a fresh c_EncFilter restricted to this franchise, so no sort or filter
        ' is carried over from an earlier list.
        Select Case glEncData.FranchiseDisplay
            Case 1 : ShowEncFranchiseSummary()
            Case 2 : ShowEncFranchiseYBY()
            Case 3 : ShowEncFranchiseBatting()
            Case 4 : ShowEncFranchisePitching()
            Case 5
                glEncData.StatCat = eStatCat.PlayerCareerBatting
                ' FromStats is cleared before the list is shown; the menu-string code after this
                ' Select reads the same flag.
                glData.FromStats = False
                ' The wait cursor covers the stats fetch and stays until the end of this Sub,
                ' after the menu has been redrawn.
                Mouse.OverrideCursor = Cursors.Wait
                ' PageFlip runs here before the list is built, and again after the Select for
                ' every mode.
                PageFlip()
                glEncFilter = New c_EncFilter
                ' Sort 13 is used for both batting lists and Sort 3 for both pitching lists; the
                ' filter's Franchise limits the rows to glEncData.FranchiseID.
                glEncFilter.Sort = 13
                glEncFilter.Franchise = glEncData.FranchiseID
                ' Called only after glEncFilter has been fully set up, and before
                ' ShowCareerBatting draws the list.
                GetBatterStatsTeam()
                ShowCareerBatting()
                ShowStatsHelp(False)
            Case 6
                glEncData.StatCat = eStatCat.PlayerCareerPitching
                glData.FromStats = False
                Mouse.OverrideCursor = Cursors.Wait
                PageFlip()
                glEncFilter = New c_EncFilter
                glEncFilter.Sort = 3
                glEncFilter.Franchise = glEncData.FranchiseID
                GetPitcherStatsTeam()
                ShowCareerPitching()
                ShowStatsHelp(False)
            Case 7
                glEncData.StatCat = eStatCat.PlayerSeasonBatting
                glData.FromStats = False
                Mouse.OverrideCursor = Cursors.Wait
                PageFlip()
                glEncFilter = New c_EncFilter
                glEncFilter.Sort = 13
                glEncFilter.Franchise = glEncData.FranchiseID
                GetBatterStatsSeason()
                ShowSeasonBatting()
                ShowStatsHelp(False)
            Case 8
                glEncData.StatCat = eStatCat.PlayerSeasonPitching
                glData.FromStats = False
                Mouse.OverrideCursor = Cursors.Wait
                PageFlip()
                glEncFilter = New c_EncFilter
                glEncFilter.Sort = 3
                glEncFilter.Franchise = glEncData.FranchiseID
                GetPitcherStatsSeason()
                ShowSeasonPitching()
                ShowStatsHelp(False)
        End Select

        'Book cover
        PageFlip()
        ' The menu string is chosen by precedence. The base is "0102", replaced by "010206" when
        ' FromStats is set. Modes above 4 then always use "010204" and hide the book cover. Modes
        ' 1 to 4 let FRR and then FRY override it, so FRY wins when both are set, and show the
        ' cover.
        glEncData.MenuString = "0102"
        If glData.FromStats Then glEncData.MenuString = "010206"
        If glEncData.FranchiseDisplay > 4 Then
            glEncData.MenuString = "010204"
            ' Player list modes hide the book cover, and summary and team modes show it, so the
            ' cover state always follows the mode just drawn.
            HideShowEnc(eBookCover.FranchiseTeamsHideCover)
        Else
            If glEncData.FRR Then glEncData.MenuString = "010211"
            If glEncData.FRY Then glEncData.MenuString = "010212"
            HideShowEnc(eBookCover.FranchiseTeamsShowCover)
        End If
        ShowEncMenu()
        ' Clears the wait cursor set for modes 5 to 8; for modes 1 to 4 it resets any override
        ' left from elsewhere.
        Mouse.OverrideCursor = Nothing
    End Sub


    ''' <summary>
    ''' Franchise border colour cached by AddFranchiseHeader and read by AddSummaryBorder and
    ''' AddEncFranchiseBorder; it belongs to whichever franchise last had its header built.
    ''' </summary>
    Dim mFranchiseColor As Long
    ''' <summary>
    ''' Mode 1. Builds four top-five leader boards: career and single-season batting in column 0,
    ''' and career and single-season pitching in column 1. Each board scans one stat collection once
    ''' per category and keeps the five best values, with their collection indices, in Stats. It
    ''' then draws a picture and names for the leader and a ranked line for places 2 to 5.
    ''' </summary>
    Public Sub ShowEncFranchiseSummary()
        Dim i As Integer
        Dim x As Integer
        Dim Stats(,,) As Single
        Dim ptrStat As Integer
        Dim oStat As c_EncStats
        Dim bOK As Boolean
        Dim PAQual As Integer
        Dim Stat As Single
        Dim ptrT As Integer

        'Reset the grid
        glSeasonW.g_EncFranchiseDetail.Children.Clear()
        ' Outer layout. Rows 0 and 2 carry the CAREER and SEASON titles, and rows 1 and 3 hold the
        ' boards, with batting in column 0 and pitching in column 1.
        SetGrid(glSeasonW.g_EncFranchiseDetail, 4, 2, 0, "11")

        'Titles
        AddEncFranchiseBorder("CAREER LEADERS" & UCase(fGetRP), 0, 25)
        ' fGetRP appends the regular-season or playoff suffix, which is upper-cased here, for
        ' example "SEASON LEADERS - PLAYOFFS".
        AddEncFranchiseBorder("SEASON LEADERS" & UCase(fGetRP), 2, 25)

        '-------------------------------------- BAT ---------------------------------------
        'The grid
        Dim newGrid As New Grid
        newGrid.Margin = New Thickness(GetThickness(4))
        Grid.SetRow(newGrid, 1)
        glSeasonW.g_EncFranchiseDetail.Children.Add(newGrid)
        SetGrid(newGrid, 2, 3, 0, "111")


        'Career
        ReDim Stats(5, 3, 1)
        ' Stats(rank, category, k). Rank runs from 1 to 5, best first. Category 1 to 3 matches the
        ' three panels. k 0 holds the stat value and k 1 holds the index into the scanned
        ' collection, stored as a Single. Index 0 of the rank and category dimensions is unused,
        ' and every slot starts at 0, meaning empty.
        For x = 1 To 3
            ' Scanning starts at 1, so entry 0 of the collection is never ranked. A stored index
            ' of 0 therefore marks an empty rank, which the drawing code tests with "> 0".
            For ptrStat = 1 To glEncStatsPT_B.Count - 1
                oStat = glEncStatsPT_B(ptrStat)
                ' Year 0 marks a career row here. A row counts for the franchise if its own
                ' Franchise matches, or if the team it points to belongs to the franchise.
                If oStat.Year = 0 And (oStat.Franchise = glEncData.FranchiseID Or glEncTeams(oStat.Team).Franchise = glEncData.FranchiseID) Then
                    bOK = True
                    If oStat.bPlayoff <> glEncyclopedia.Playoff Then bOK = False
                    PAQual = glEncyclopedia.PAQualR
                    If glEncyclopedia.Playoff Then PAQual = glEncyclopedia.PAQualP
                    ' Only category 1 (BATTING AVG) needs the qualifier: ReplayStats(1) must reach
                    ' PAQualR, or PAQualP in playoff mode, and rows below it are skipped for that
                    ' category only.
                    If oStat.ReplayStats(1) < PAQual And x = 1 Then bOK = False

                    If bOK Then
                        ' Category 1 ranks ReplayStats(13), category 2 ReplayStats(7) and category
                        ' 3 ReplayStats(8), matching the BATTING AVG, HOME RUNS and RBI panel
                        ' titles.
                        Stat = oStat.ReplayStats(13)
                        If x = 2 Then Stat = oStat.ReplayStats(7)
                        If x = 3 Then Stat = oStat.ReplayStats(8)
                        ' Insertion into a descending top five. A value must strictly beat fifth
                        ' place to enter, so 0 never enters and a tie with fifth place is dropped.
                        ' The first rank it beats becomes its place, and ranks from there to 4
                        ' move down one while the old fifth falls off. Example: [30,25,20,10,5]
                        ' plus 22 beats rank 3, ranks 4 and 3 shift down, giving [30,25,22,20,10].
                        ' Equal values keep the earlier-scanned entry ahead.
                        If Stat > Stats(5, x, 0) Then
                            For i = 1 To 5
                                If Stat > Stats(i, x, 0) Then
                                    ' Shifting from rank 4 down to i copies each rank into the one
                                    ' below before it is overwritten; walking upward instead would
                                    ' copy one value into every lower slot.
                                    For ptrT = 4 To i Step -1
                                        Stats(ptrT + 1, x, 0) = Stats(ptrT, x, 0)
                                        Stats(ptrT + 1, x, 1) = Stats(ptrT, x, 1)
                                    Next
                                    Stats(i, x, 0) = Stat
                                    Stats(i, x, 1) = CSng(ptrStat)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
                oStat = Nothing
            Next
        Next

        ' Draws the three batting panels side by side in row 1 of newGrid, one column per
        ' category, in the same order as the Stats category index.
        For i = 1 To 3
            Dim nB As New Border
            Grid.SetRow(nB, 1)
            Grid.SetColumn(nB, i - 1)
            nB.Margin = New Thickness(GetThickness(4), 0, GetThickness(4), 0)
            nB.HorizontalAlignment = HorizontalAlignment.Stretch
            newGrid.Children.Add(nB)

            Dim nG As New Grid
            nB.Child = nG
            ' Each panel is a 9-row grid. Row 0 holds the title, rows 1 to 4 hold the leader's
            ' picture, names and value, and rows 5 to 8 hold places 2 to 5.
            SetGrid(nG, 9, 5, glSeasonW.ActualHeight / 30, "133322")

            ' Titles are indexed by i - 1, so their order must match the category numbers used in
            ' the scan above.
            Dim s() As String = Split("BATTING AVG*HOME RUNS*RBI", "*")
            nG.Children.Add(AddSummaryBorder(s(i - 1), 0, 99))

            ' Drawn only when a first place was found; when no row qualifies, the panel shows just
            ' its title.
            If Stats(1, i, 1) > 0 Then
                Dim oE As c_EncStats = glEncStatsPT_B(Stats(1, i, 1))
                ' The picture spans rows 1 to 4 and columns 0 to 1 of the panel; GetEncPPic
                ' prefers a picture tied to this franchise's team.
                Dim A As System.Windows.Controls.Image = GetEncPPic(oE.UID, glEncData.FranchiseID, 1, 0, 4, 2)
                nG.Children.Add(A)
                ' The leader's cName and sName fill rows 1 and 2 of column 2, beside the picture.
                AddGridTB(nG, glEncUID(oE.UID).cName, Brushes.Black, 1, 2, "CB", 16, 1, 99)
                AddGridTB(nG, glEncUID(oE.UID).sName, Brushes.Black, 2, 2, "CB", 16, 1, 99)
                Select Case i
                    ' Averages use "###.000", so 0.3456 shows as ".346"; counting stats use the
                    ' general format.
                    Case 1 : AddGridTB(nG, Format(oE.ReplayStats(13), "###.000"), Brushes.Black, 3, 2, "CB", 20, 2, 99)
                    Case 2 : AddGridTB(nG, Format(oE.ReplayStats(7), ""), Brushes.Black, 3, 2, "CB", 20, 2, 99)
                    Case 3 : AddGridTB(nG, Format(oE.ReplayStats(8), ""), Brushes.Black, 3, 2, "CB", 20, 2, 99)
                End Select
                ' Added after the visible cells so the transparent click target lies on top of the
                ' picture and names; clicking it opens that player's detail page.
                AddFranchiseSummaryPlayerBorder(nG, oE.UID, 1, 0, 4, 99)
                oE = Nothing
            End If

            ' Places 2 to 5 go in rows 5 to 8, and x + 1 is the place number printed.
            For x = 1 To 4
                If Stats(x + 1, i, 1) > 0 Then
                    Dim oE As c_EncStats = glEncStatsPT_B(Stats(x + 1, i, 1))
                    ' The place number sits right-aligned in column 0, the name spans columns 1 to
                    ' 3, and the value is in column 4.
                    AddGridTB(nG, x + 1 & ". ", Brushes.Black, 4 + x, 0, "R", 12, 1, 1)
                    AddGridTB(nG, GetEncUIDName(oE.UID), Brushes.Black, 4 + x, 1, "L", 12, 1, 3)
                    Select Case i
                        Case 1 : AddGridTB(nG, Format(oE.ReplayStats(13), "###.000"), Brushes.Black, 4 + x, 4, "RB", 12, 1, 99)
                        Case 2 : AddGridTB(nG, Format(oE.ReplayStats(7), ""), Brushes.Black, 4 + x, 4, "RB", 12, 1, 99)
                        Case 3 : AddGridTB(nG, Format(oE.ReplayStats(8), ""), Brushes.Black, 4 + x, 4, "RB", 12, 1, 99)
                    End Select
                    ' A one-row, full-width click target over this ranked line.
                    AddFranchiseSummaryPlayerBorder(nG, oE.UID, 4 + x, 0, 1, 99)
                    oE = Nothing
                End If
            Next
        Next

        'Single season
        newGrid = New Grid
        newGrid.Margin = New Thickness(GetThickness(4))
        Grid.SetRow(newGrid, 3)
        glSeasonW.g_EncFranchiseDetail.Children.Add(newGrid)
        SetGrid(newGrid, 2, 3, 0, "111")


        ' The single-season boards reuse the same Stats layout, reset here so career results do
        ' not carry over.
        ReDim Stats(5, 3, 1)
        For x = 1 To 3
            For ptrStat = 1 To glEncStatsPY_B.Count - 1
                oStat = glEncStatsPY_B(ptrStat)
                ' A year above 0 marks a single-season row; otherwise the franchise test is the
                ' same as for career rows.
                If oStat.Year > 0 And (oStat.Franchise = glEncData.FranchiseID Or glEncTeams(oStat.Team).Franchise = glEncData.FranchiseID) Then
                    bOK = True
                    If oStat.bPlayoff <> glEncyclopedia.Playoff Then bOK = False
                    PAQual = glEncyclopedia.PAQualSR
                    If glEncyclopedia.Playoff Then PAQual = glEncyclopedia.PAQualSP
                    ' The single-season qualifier uses PAQualSR, or PAQualSP in playoff mode, and
                    ' again applies only to the average category.
                    If oStat.ReplayStats(1) < PAQual And x = 1 Then bOK = False

                    If bOK Then
                        Stat = oStat.ReplayStats(13)
                        If x = 2 Then Stat = oStat.ReplayStats(7)
                        If x = 3 Then Stat = oStat.ReplayStats(8)
                        If Stat > Stats(5, x, 0) Then
                            For i = 1 To 5
                                If Stat > Stats(i, x, 0) Then
                                    For ptrT = 4 To i Step -1
                                        Stats(ptrT + 1, x, 0) = Stats(ptrT, x, 0)
                                        Stats(ptrT + 1, x, 1) = Stats(ptrT, x, 1)
                                    Next
                                    Stats(i, x, 0) = Stat
                                    Stats(i, x, 1) = CSng(ptrStat)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
                oStat = Nothing
            Next
        Next

        For i = 1 To 3
            Dim nB As New Border
            Grid.SetRow(nB, 1)
            Grid.SetColumn(nB, i - 1)
            nB.Margin = New Thickness(GetThickness(4), 0, GetThickness(4), 0)
            nB.HorizontalAlignment = HorizontalAlignment.Stretch
            newGrid.Children.Add(nB)

            Dim nG As New Grid
            nB.Child = nG
            SetGrid(nG, 9, 5, glSeasonW.ActualHeight / 30, "133322")

            Dim s() As String = Split("BATTING AVG*HOME RUNS*RBI", "*")
            nG.Children.Add(AddSummaryBorder(s(i - 1), 0, 99))

            If Stats(1, i, 1) > 0 Then
                Dim oE As c_EncStats = glEncStatsPY_B(Stats(1, i, 1))
                Dim A As System.Windows.Controls.Image = GetEncPPic(oE.UID, glEncData.FranchiseID, 1, 0, 4, 2)
                nG.Children.Add(A)
                AddGridTB(nG, glEncUID(oE.UID).cName, Brushes.Black, 1, 2, "CB", 16, 1, 99)
                AddGridTB(nG, glEncUID(oE.UID).sName, Brushes.Black, 2, 2, "CB", 16, 1, 99)
                Select Case i
                    Case 1 : AddGridTB(nG, Format(oE.ReplayStats(13), "###.000"), Brushes.Black, 3, 2, "CB", 20, 1, 99)
                    Case 2 : AddGridTB(nG, Format(oE.ReplayStats(7), ""), Brushes.Black, 3, 2, "CB", 20, 1, 99)
                    Case 3 : AddGridTB(nG, Format(oE.ReplayStats(8), ""), Brushes.Black, 3, 2, "CB", 20, 1, 99)
                End Select
                ' Single-season leaders also show the season's year in parentheses under the
                ' value.
                AddGridTB(nG, "(" & oE.Year & ")", Brushes.Black, 4, 2, "CI", 14, 1, 99)
                AddFranchiseSummaryPlayerBorder(nG, oE.UID, 1, 0, 4, 99)
                oE = Nothing
            End If

            For x = 1 To 4
                ' A non-zero test here is equivalent to the "> 0" used elsewhere, since stored
                ' indices come from ptrStat or the initial 0.
                If Stats(x + 1, i, 1) <> 0 Then
                    Dim oE As c_EncStats = glEncStatsPY_B(Stats(x + 1, i, 1))
                    AddGridTB(nG, x + 1 & ". ", Brushes.Black, 4 + x, 0, "R", 12, 1, 1)
                    AddGridTB(nG, GetEncUIDName(oE.UID), Brushes.Black, 4 + x, 1, "L", 12, 1, 3)
                    ' Single-season lines add the year in column 3, between the name and the
                    ' value.
                    AddGridTB(nG, "(" & oE.Year & ")", Brushes.Black, 4 + x, 3, "RI", 12, 1, 1)
                    Select Case i
                        Case 1 : AddGridTB(nG, Format(oE.ReplayStats(13), "###.000"), Brushes.Black, 4 + x, 4, "RB", 12, 1, 99)
                        Case 2 : AddGridTB(nG, Format(oE.ReplayStats(7), ""), Brushes.Black, 4 + x, 4, "RB", 12, 1, 99)
                        Case 3 : AddGridTB(nG, Format(oE.ReplayStats(8), ""), Brushes.Black, 4 + x, 4, "RB", 12, 1, 99)
                    End Select
                    AddFranchiseSummaryPlayerBorder(nG, oE.UID, 4 + x, 0, 1, 99)
                    oE = Nothing
                End If
            Next
        Next

        '-------------------------------------- PITCH ---------------------------------------
        'The grid
        newGrid = New Grid
        newGrid.Margin = New Thickness(GetThickness(4))
        Grid.SetRow(newGrid, 1)
        ' Pitching boards go in column 1 of the outer grid, beside the batting boards.
        Grid.SetColumn(newGrid, 1)
        glSeasonW.g_EncFranchiseDetail.Children.Add(newGrid)
        SetGrid(newGrid, 2, 3, 0, "111")

        'Career
        ReDim Stats(5, 3, 1)
        For x = 1 To 3
            For ptrStat = 1 To glEncStatsPT_P.Count - 1
                oStat = glEncStatsPT_P(ptrStat)
                If oStat.Year = 0 And (oStat.Franchise = glEncData.FranchiseID Or glEncTeams(oStat.Team).Franchise = glEncData.FranchiseID) Then
                    bOK = True
                    If oStat.bPlayoff <> glEncyclopedia.Playoff Then bOK = False
                    PAQual = glEncyclopedia.IPQualR
                    If glEncyclopedia.Playoff Then PAQual = glEncyclopedia.IPQualP
                    ' Only ERA (category 3) has a qualifier: ReplayStats(10) divided by 3 must
                    ' reach IPQualR, or IPQualP in playoff mode. For example, 450 / 3 = 150
                    ' against a qualifier of 162 excludes the row.
                    If oStat.ReplayStats(10) / 3 < PAQual And x = 3 Then bOK = False

                    If bOK Then
                        ' Category 1 ranks ReplayStats(0), category 2 ReplayStats(17) and category
                        ' 3 ReplayStats(3), matching WINS, STRIKEOUTS and ERA.
                        Stat = oStat.ReplayStats(0)
                        If x = 2 Then Stat = oStat.ReplayStats(17)
                        If x = 3 Then Stat = oStat.ReplayStats(3)
                        ' ERA is ranked ascending, and a slot holding 0 is treated as empty. The
                        ' first qualifying rows fill the ranks in order, and later lower values
                        ' push them down. Example: [2.10, 2.50, empty, empty, empty] plus 2.30
                        ' enters because fifth is empty, and rank 2 is the first it beats, giving
                        ' [2.10, 2.30, 2.50, empty, empty].
                        If x = 3 Then
                            If Stat < Stats(5, x, 0) Or Stats(5, x, 0) = 0 Then
                                For i = 1 To 5
                                    If Stat < Stats(i, x, 0) Or Stats(i, x, 0) = 0 Then
                                        For ptrT = 4 To i Step -1
                                            Stats(ptrT + 1, x, 0) = Stats(ptrT, x, 0)
                                            Stats(ptrT + 1, x, 1) = Stats(ptrT, x, 1)
                                        Next
                                        Stats(i, x, 0) = Stat
                                        Stats(i, x, 1) = CSng(ptrStat)
                                        Exit For
                                    End If
                                Next
                            End If
                        Else
                            ' Wins and strikeouts use the same strictly-greater descending
                            ' insertion as the batting boards.
                            If Stat > Stats(5, x, 0) Then
                                For i = 1 To 5
                                    If Stat > Stats(i, x, 0) Then
                                        For ptrT = 4 To i Step -1
                                            Stats(ptrT + 1, x, 0) = Stats(ptrT, x, 0)
                                            Stats(ptrT + 1, x, 1) = Stats(ptrT, x, 1)
                                        Next
                                        Stats(i, x, 0) = Stat
                                        Stats(i, x, 1) = CSng(ptrStat)
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
                oStat = Nothing
            Next
        Next

        For i = 1 To 3
            Dim nB As New Border
            Grid.SetRow(nB, 1)
            Grid.SetColumn(nB, i - 1)
            nB.Margin = New Thickness(GetThickness(4), 0, GetThickness(4), 0)
            nB.HorizontalAlignment = HorizontalAlignment.Stretch
            ' Career pitching panels and their inner grids are top-aligned, so panels with fewer
            ' lines do not float to the middle of the cell.
            nB.VerticalAlignment = VerticalAlignment.Top
            newGrid.Children.Add(nB)

            Dim nG As New Grid
            nB.Child = nG
            nG.VerticalAlignment = VerticalAlignment.Top
            SetGrid(nG, 9, 5, glSeasonW.ActualHeight / 30, "133322")

            Dim s() As String = Split("WINS*STRIKEOUTS*ERA", "*")
            nG.Children.Add(AddSummaryBorder(s(i - 1), 0, 99))

            If Stats(1, i, 1) > 0 Then
                Dim oE As c_EncStats = glEncStatsPT_P(Stats(1, i, 1))
                Dim A As System.Windows.Controls.Image = GetEncPPic(oE.UID, glEncData.FranchiseID, 1, 0, 4, 2)
                nG.Children.Add(A)
                AddGridTB(nG, glEncUID(oE.UID).cName, Brushes.Black, 1, 2, "CB", 16, 1, 99)
                AddGridTB(nG, glEncUID(oE.UID).sName, Brushes.Black, 2, 2, "CB", 16, 1, 99)
                Select Case i
                    Case 1 : AddGridTB(nG, Format(oE.ReplayStats(0), ""), Brushes.Black, 3, 2, "CB", 20, 2, 99)
                    Case 2 : AddGridTB(nG, Format(oE.ReplayStats(17), ""), Brushes.Black, 3, 2, "CB", 20, 2, 99)
                    ' ERA shows two decimals with at least one digit before the point; for
                    ' example, 2.5 shows as "2.50".
                    Case 3 : AddGridTB(nG, Format(oE.ReplayStats(3), "##0.00"), Brushes.Black, 3, 2, "CB", 20, 2, 99)
                End Select
                AddFranchiseSummaryPlayerBorder(nG, oE.UID, 1, 0, 4, 99)
                oE = Nothing
            End If

            For x = 1 To 4
                If Stats(x + 1, i, 1) > 0 Then
                    Dim oE As c_EncStats = glEncStatsPT_P(Stats(x + 1, i, 1))
                    AddGridTB(nG, x + 1 & ". ", Brushes.Black, 4 + x, 0, "R", 12, 1, 1)
                    AddGridTB(nG, GetEncUIDName(oE.UID), Brushes.Black, 4 + x, 1, "L", 12, 1, 3)
                    Select Case i
                        Case 1 : AddGridTB(nG, Format(oE.ReplayStats(0), ""), Brushes.Black, 4 + x, 4, "RB", 12, 1, 99)
                        Case 2 : AddGridTB(nG, Format(oE.ReplayStats(17), ""), Brushes.Black, 4 + x, 4, "RB", 12, 1, 99)
                        Case 3 : AddGridTB(nG, Format(oE.ReplayStats(3), "##0.00"), Brushes.Black, 4 + x, 4, "RB", 12, 1, 99)
                    End Select
                    AddFranchiseSummaryPlayerBorder(nG, oE.UID, 4 + x, 0, 1, 99)
                    oE = Nothing
                End If
            Next
        Next

        'Single season
        newGrid = New Grid
        newGrid.Margin = New Thickness(GetThickness(4))
        Grid.SetRow(newGrid, 3)
        Grid.SetColumn(newGrid, 1)
        glSeasonW.g_EncFranchiseDetail.Children.Add(newGrid)
        SetGrid(newGrid, 2, 3, 0, "111")

        ' Reset for single-season pitching; the qualifier below switches to IPQualSR or IPQualSP.
        ReDim Stats(5, 3, 1)
        For x = 1 To 3
            For ptrStat = 1 To glEncStatsPY_P.Count - 1
                oStat = glEncStatsPY_P(ptrStat)
                ' Same career/season split as batting: only rows with a positive year take part
                ' here.
                If oStat.Year > 0 And (oStat.Franchise = glEncData.FranchiseID Or glEncTeams(oStat.Team).Franchise = glEncData.FranchiseID) Then
                    bOK = True
                    If oStat.bPlayoff <> glEncyclopedia.Playoff Then bOK = False
                    PAQual = glEncyclopedia.IPQualSR
                    If glEncyclopedia.Playoff Then PAQual = glEncyclopedia.IPQualSP
                    If oStat.ReplayStats(10) / 3 < PAQual And x = 3 Then bOK = False

                    If bOK Then
                        Stat = oStat.ReplayStats(0)
                        If x = 2 Then Stat = oStat.ReplayStats(17)
                        If x = 3 Then Stat = oStat.ReplayStats(3)
                        If x = 3 Then
                            If Stat < Stats(5, x, 0) Or Stats(5, x, 0) = 0 Then
                                For i = 1 To 5
                                    If Stat < Stats(i, x, 0) Or Stats(i, x, 0) = 0 Then
                                        For ptrT = 4 To i Step -1
                                            Stats(ptrT + 1, x, 0) = Stats(ptrT, x, 0)
                                            Stats(ptrT + 1, x, 1) = Stats(ptrT, x, 1)
                                        Next
                                        Stats(i, x, 0) = Stat
                                        Stats(i, x, 1) = CSng(ptrStat)
                                        Exit For
                                    End If
                                Next
                            End If

                        Else
                            If Stat > Stats(5, x, 0) Then
                                For i = 1 To 5
                                    If Stat > Stats(i, x, 0) Then
                                        For ptrT = 4 To i Step -1
                                            Stats(ptrT + 1, x, 0) = Stats(ptrT, x, 0)
                                            Stats(ptrT + 1, x, 1) = Stats(ptrT, x, 1)
                                        Next
                                        Stats(i, x, 0) = Stat
                                        Stats(i, x, 1) = CSng(ptrStat)
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
                oStat = Nothing
            Next
        Next

        For i = 1 To 3
            Dim nB As New Border
            Grid.SetRow(nB, 1)
            Grid.SetColumn(nB, i - 1)
            nB.Margin = New Thickness(GetThickness(4), 0, GetThickness(4), 0)
            nB.HorizontalAlignment = HorizontalAlignment.Stretch
            newGrid.Children.Add(nB)

            Dim nG As New Grid
            nB.Child = nG
            SetGrid(nG, 9, 5, glSeasonW.ActualHeight / 30, "133322")

            Dim s() As String = Split("WINS*STRIKEOUTS*ERA", "*")
            nG.Children.Add(AddSummaryBorder(s(i - 1), 0, 99))

            If Stats(1, i, 1) > 0 Then
                Dim oE As c_EncStats = glEncStatsPY_P(Stats(1, i, 1))
                Dim A As System.Windows.Controls.Image = GetEncPPic(oE.UID, glEncData.FranchiseID, 1, 0, 4, 2)
                nG.Children.Add(A)
                AddGridTB(nG, glEncUID(oE.UID).cName, Brushes.Black, 1, 2, "CB", 16, 1, 99)
                AddGridTB(nG, glEncUID(oE.UID).sName, Brushes.Black, 2, 2, "CB", 16, 1, 99)
                Select Case i
                    Case 1 : AddGridTB(nG, Format(oE.ReplayStats(0), ""), Brushes.Black, 3, 2, "CB", 20, 1, 99)
                    Case 2 : AddGridTB(nG, Format(oE.ReplayStats(17), ""), Brushes.Black, 3, 2, "CB", 20, 1, 99)
                    Case 3 : AddGridTB(nG, Format(oE.ReplayStats(3), "##0.00"), Brushes.Black, 3, 2, "CB", 20, 1, 99)
                End Select
                ' The season's year in parentheses sits under the leader's value, as on the
                ' batting board.
                AddGridTB(nG, "(" & oE.Year & ")", Brushes.Black, 4, 2, "CI", 14, 1, 99)
                AddFranchiseSummaryPlayerBorder(nG, oE.UID, 1, 0, 4, 99)
                oE = Nothing
            End If

            For x = 1 To 4
                If Stats(x + 1, i, 1) > 0 Then
                    Dim oE As c_EncStats = glEncStatsPY_P(Stats(x + 1, i, 1))
                    AddGridTB(nG, x + 1 & ". ", Brushes.Black, 4 + x, 0, "R", 12, 1, 1)
                    AddGridTB(nG, GetEncUIDName(oE.UID), Brushes.Black, 4 + x, 1, "L", 12, 1, 3)
                    AddGridTB(nG, "(" & oE.Year & ")", Brushes.Black, 4 + x, 3, "RI", 12, 1, 1)
                    Select Case i
                        Case 1 : AddGridTB(nG, Format(oE.ReplayStats(0), ""), Brushes.Black, 4 + x, 4, "RB", 12, 1, 99)
                        Case 2 : AddGridTB(nG, Format(oE.ReplayStats(17), ""), Brushes.Black, 4 + x, 4, "RB", 12, 1, 99)
                        Case 3 : AddGridTB(nG, Format(oE.ReplayStats(3), "##0.00"), Brushes.Black, 4 + x, 4, "RB", 12, 1, 99)
                    End Select
                    AddFranchiseSummaryPlayerBorder(nG, oE.UID, 4 + x, 0, 1, 99)
                    oE = Nothing
                End If
            Next

        Next
    End Sub


    ''' <summary>
    ''' Overlays a transparent, hand-cursor border on a span of grid cells and tags it with the
    ''' player UID. In WPF a Transparent background is hit-tested, unlike no background, so the
    ''' empty parts of the span still catch clicks. Callers add it after the visible content so it
    ''' sits above it.
    ''' </summary>
    Public Sub AddFranchiseSummaryPlayerBorder(ByVal g As Grid, ByVal UID As Integer, ByVal Row As Integer, ByVal Col As Integer, ByVal RowSpan As Integer, ByVal ColSpan As Integer)
        Dim nB As New Border
        nB.Background = Brushes.Transparent
        nB.VerticalAlignment = VerticalAlignment.Stretch
        nB.HorizontalAlignment = HorizontalAlignment.Stretch
        Grid.SetRow(nB, Row)
        Grid.SetColumn(nB, Col)
        Grid.SetColumnSpan(nB, ColSpan)
        Grid.SetRowSpan(nB, RowSpan)
        AddHandler nB.MouseDown, New MouseButtonEventHandler(AddressOf SummaryPlayerF_Click)
        ' The UID travels in Tag and is read back by SummaryPlayerF_Click with Val.
        nB.Tag = UID
        nB.Cursor = Cursors.Hand
        g.Children.Add(nB)
    End Sub

    ''' <summary>
    ''' Shared click handler for the leader overlays. It marks the event handled so parent elements
    ''' do not also react, does nothing when fBlock returns True, and otherwise opens the player
    ''' page for the UID stored in the sender's Tag.
    ''' </summary>
    Public Sub SummaryPlayerF_Click(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then Exit Sub
        ' PlayerID must be set before ShowPlayerDetailVeryNew runs, since that call is given only
        ' a flag.
        glEncData.PlayerID = Val(CType(sender, FrameworkElement).Tag)
        ShowPlayerDetailVeryNew(True)
    End Sub


    ''' <summary>
    ''' Returns an Image control for a player, already placed on the given grid span. It first
    ''' searches the player's season entries for a picture file in the user's year folders, then
    ''' asks fGetEncPPic, then falls back to a placeholder. The image is sized to a tenth of the
    ''' window height, keeping its aspect ratio.
    ''' </summary>
    Public Function GetEncPPic(ByVal iUid As Integer, ByVal iFranchise As Integer, _
                        ByVal iRow As Integer, ByVal iCol As Integer, ByVal iRowSpan As Integer, ByVal iColSpan As Integer) As System.Windows.Controls.Image

        'Only call if you want a pic regardless of time.  Use fGetEncPPic(sName) if you want something in an array
        Dim oU As c_EncUID = glEncUID(iUid)
        ' The base file name is cName and sName joined by an underscore with every dot removed;
        ' for example, "A.B" and "C" give "AB_C".
        Dim pName As String = oU.cName & "_" & oU.sName
        Dim isNewID As Boolean = False
        ' isNewID is used only as the last argument to fGetEncPPic in the second search.
        If Len(oU.UID) > 9 Then isNewID = True
        pName = Replace(pName, ".", "")
        Dim sPath As String = ""

        Dim i As Integer
        ' First search: seasons with a positive year and team and a playoff flag matching the
        ' current mode, in index order. The loop stops at the first season that yields an existing
        ' file.
        For i = 0 To oU.YearStatBNew.Count - 1
            Dim oI As c_EncIndex = oU.YearStatBNew(i)
            If oI.YearID > 0 And oI.TeamID > 0 And oI.bPlayoff = glEncyclopedia.Playoff Then
                Dim tStr As String = ""
                Dim LocalYear As Integer = oI.YearID
                ' The team's sName is used only when that team belongs to the requested franchise;
                ' otherwise tStr stays empty and the first two candidates become names like
                ' "AB_C_.jpg".
                If glEncTeams(oI.TeamID).Franchise = iFranchise Then tStr = glEncTeams(oI.TeamID).sName
                ' Three candidates are tried per season, in order, under
                ' glUserPath\pictures\players\<year>\: name_team.jpg, then
                ' name_team<year>-<year>.jpg, then name.jpg. For team X this gives "AB_C_X.jpg",
                ' "AB_C_X<year>-<year>.jpg" and "AB_C.jpg".
                If IO.File.Exists(glUserPath & "pictures\players\" & LocalYear & "\" & pName & "_" & tStr & ".jpg") Then
                    sPath = glUserPath & "pictures\players\" & LocalYear & "\" & pName & "_" & tStr & ".jpg"
                ElseIf IO.File.Exists(glUserPath & "pictures\players\" & LocalYear & "\" & pName & "_" & tStr & LocalYear & "-" & LocalYear & ".jpg") Then
                    sPath = glUserPath & "pictures\players\" & LocalYear & "\" & pName & "_" & tStr & LocalYear & "-" & LocalYear & ".jpg"
                ElseIf IO.File.Exists(glUserPath & "pictures\players\" & LocalYear & "\" & pName & ".jpg") Then
                    sPath = glUserPath & "pictures\players\" & LocalYear & "\" & pName & ".jpg"
                End If
                If sPath <> "" Then Exit For
            End If
            oI = Nothing
        Next


        ' Second search, run only when nothing was found. The first matching-mode season whose
        ' team belongs to the franchise is passed to fGetEncPPic with that season's PicTeam, and
        ' the loop stops there whatever is returned.
        If sPath = "" Then
            For i = 0 To oU.YearStatBNew.Count - 1
                Dim oI As c_EncIndex = oU.YearStatBNew(i)
                If oI.YearID > 0 And oI.bPlayoff = glEncyclopedia.Playoff Then
                    If glEncTeams(oI.TeamID).Franchise = iFranchise Then
                        ' StatID indexes glEncStatsPY_B, the single-season batting collection, to
                        ' find the PicTeam for that season.
                        sPath = fGetEncPPic(pName, glEncStatsPY_B(oI.StatID).PicTeam, oI.YearID, isNewID)
                        Exit For
                    End If
                End If
                oI = Nothing
            Next
        End If


        ' Last resort: a placeholder from the program folder, so the code below always has a path
        ' to open.
        If sPath = "" Then sPath = glPath & "pictures\player_trans.png"

        Dim nWidth As Double
        Dim nHeight As Double
        ' The file is opened only to read its pixel size, and the Using block closes the stream
        ' before the Image is created.
        Using imageStream As New IO.FileStream(sPath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            Dim source As BitmapFrame = BitmapFrame.Create(imageStream, _
                                        BitmapCreateOptions.IgnoreImageCache, _
                                        BitmapCacheOption.None)
            nWidth = source.PixelWidth
            nHeight = source.PixelHeight
        End Using


        Dim Image As New System.Windows.Controls.Image
        With Image
            ' The displayed bitmap is loaded separately from the same path through a Uri.
            .Source = New BitmapImage(New Uri(sPath))
            Grid.SetRow(Image, iRow)
            Grid.SetColumn(Image, iCol)
            Grid.SetRowSpan(Image, iRowSpan)
            Grid.SetColumnSpan(Image, iColSpan)
            ' Height is a tenth of the window height, and width keeps the file's aspect ratio: a
            ' 200x300 picture in a 900-pixel-tall window becomes 90 high and 60 wide.
            .Height = glSeasonW.ActualHeight / 10
            .Width = (.Height / nHeight) * nWidth
            .Margin = New Thickness(GetThickness(2))
            .HorizontalAlignment = HorizontalAlignment.Center
            .VerticalAlignment = VerticalAlignment.Center
        End With
        Return Image
    End Function

    ''' <summary>
    ''' Runs the same two-stage search as GetEncPPic but returns only the file path. Its fallback is
    ''' a white placeholder instead of the transparent one, and it builds no Image control.
    ''' </summary>
    Function GetEncWebPPic(ByVal iUid As Integer, ByVal iFranchise As Integer) As String
        'Only call if you want a pic regardless of time.  Use fGetEncPPic(sName) if you want something in an array
        Dim oU As c_EncUID = glEncUID(iUid)
        Dim isNewID As Boolean = False
        If Len(oU.UID) > 9 Then isNewID = True
        Dim pName As String = oU.cName & "_" & oU.sName
        pName = Replace(pName, ".", "")
        Dim sPath As String = ""

        Dim i As Integer
        For i = 0 To oU.YearStatBNew.Count - 1
            Dim oI As c_EncIndex = oU.YearStatBNew(i)
            If oI.YearID > 0 And oI.TeamID > 0 And oI.bPlayoff = glEncyclopedia.Playoff Then
                Dim tStr As String = ""
                Dim LocalYear As Integer = oI.YearID
                If glEncTeams(oI.TeamID).Franchise = iFranchise Then tStr = glEncTeams(oI.TeamID).sName
                If IO.File.Exists(glUserPath & "pictures\players\" & LocalYear & "\" & pName & "_" & tStr & ".jpg") Then
                    sPath = glUserPath & "pictures\players\" & LocalYear & "\" & pName & "_" & tStr & ".jpg"
                ElseIf IO.File.Exists(glUserPath & "pictures\players\" & LocalYear & "\" & pName & "_" & tStr & LocalYear & "-" & LocalYear & ".jpg") Then
                    sPath = glUserPath & "pictures\players\" & LocalYear & "\" & pName & "_" & tStr & LocalYear & "-" & LocalYear & ".jpg"
                ElseIf IO.File.Exists(glUserPath & "pictures\players\" & LocalYear & "\" & pName & ".jpg") Then
                    sPath = glUserPath & "pictures\players\" & LocalYear & "\" & pName & ".jpg"
                End If
                If sPath <> "" Then Exit For
            End If
            oI = Nothing
        Next

        If sPath = "" Then
            For i = 0 To oU.YearStatBNew.Count - 1
                Dim oI As c_EncIndex = oU.YearStatBNew(i)
                If oI.YearID > 0 And oI.bPlayoff = glEncyclopedia.Playoff Then
                    If glEncTeams(oI.TeamID).Franchise = iFranchise Then
                        sPath = fGetEncPPic(pName, glEncStatsPY_B(oI.StatID).PicTeam, oI.YearID, isNewID)
                        Exit For
                    End If
                End If
                oI = Nothing
            Next
        End If

        ' The fallback path lives under glPath, not glUserPath, so it does not depend on the
        ' user's picture folders.
        If sPath = "" Then sPath = glPath & "pictures\player_white.jpg"
        GetEncWebPPic = sPath
    End Function

    ''' <summary>
    ''' Builds a panel title: a border tinted with the franchise colour at 10% opacity, holding
    ''' bold, centred text. It is returned unattached, and the caller adds it to its own grid.
    ''' </summary>
    Public Function AddSummaryBorder(ByVal sTitle As String, ByVal iRow As Integer, ByVal iColSpan As Integer) As Border
        Dim aBorder As New Border
        With aBorder
            Grid.SetRow(aBorder, iRow)
            Grid.SetColumnSpan(aBorder, iColSpan)
            .Background = fRGBBrush(mFranchiseColor)
            ' Opacity is set on the Background brush only, so the fill is faded while the black
            ' title text stays solid.
            .Background.Opacity = 0.1
            .HorizontalAlignment = HorizontalAlignment.Stretch
        End With

        Dim nText As New TextBlock
        With nText
            .Foreground = Brushes.Black
            .Background = Brushes.Transparent
            .FontSize = GetFontSize(12)
            .Text = sTitle
            .TextWrapping = TextWrapping.NoWrap
            .TextTrimming = TextTrimming.None
            .VerticalAlignment = VerticalAlignment.Center
            ' The font comes from the application's packaged Fonts folder, and SetFF is applied
            ' afterwards with size 12.
            .FontFamily = New System.Windows.Media.FontFamily(New System.Uri("pack://application:,,,/Fonts/"), "./#Swis721 Cn BT")
            SetFF(nText, 12)
            .TextAlignment = TextAlignment.Center
            .FontWeight = FontWeights.Bold
            .Margin = New Thickness(GetThickness(2))
            Grid.SetRow(nText, iRow)
            Grid.SetColumnSpan(nText, 99)
        End With
        aBorder.Child = nText
        Return aBorder
    End Function

    ''' <summary>
    ''' Adds a tinted title row directly to g_EncFranchiseDetail. The border and the TextBlock are
    ''' added as siblings in the same row, border first so the text draws above it. The tint spans
    ''' iColSpan columns and the text always spans 99.
    ''' </summary>
    Public Sub AddEncFranchiseBorder(ByVal sTitle As String, ByVal iRow As Integer, ByVal iColSpan As Integer)
        Dim aBorder As New Border
        With aBorder
            Grid.SetRow(aBorder, iRow)
            Grid.SetColumnSpan(aBorder, iColSpan)
            .Background = fRGBBrush(mFranchiseColor)
            .Background.Opacity = 0.1
        End With
        ' Added before the text so that, in the shared grid cell, the text renders on top of the
        ' tint.
        glSeasonW.g_EncFranchiseDetail.Children.Add(aBorder)

        Dim nText As New TextBlock
        With nText
            .Foreground = Brushes.Black
            .Background = Brushes.Transparent
            .FontSize = GetFontSize(12)
            .Text = sTitle
            .TextWrapping = TextWrapping.NoWrap
            .TextTrimming = TextTrimming.None
            .VerticalAlignment = VerticalAlignment.Center
            SetFF(nText, 12)
            .TextAlignment = TextAlignment.Center
            .FontWeight = FontWeights.Bold
            .Margin = New Thickness(GetThickness(2))
            Grid.SetRow(nText, iRow)
            Grid.SetColumnSpan(nText, 99)
        End With
        glSeasonW.g_EncFranchiseDetail.Children.Add(nText)
    End Sub


    ''' <summary>
    ''' Builds the header card for glEncData.FranchiseID: name, season count, overall record,
    ''' division wins, playoffs and championships, the franchise's team names, its logo and the
    ''' eight mode buttons. It also stores the franchise colour in mFranchiseColor for the rest of
    ''' the page.
    ''' </summary>
    Public Sub AddFranchiseHeader()
        Dim [oF] As c_EncFranchise = glEncFranchise(glEncData.FranchiseID)
        glSeasonW.bdr_EncFranchiseDetail.BorderThickness = New Thickness(GetThickness(3))
        glSeasonW.bdr_EncFranchiseDetail.BorderBrush = fRGBBrush([oF].BColour)
        ' Cached here for the title builders, so this Sub must run before any of them on each
        ' redraw.
        mFranchiseColor = [oF].BColour
        glSeasonW.bdr_EncFranchiseDetail.Background = Brushes.White
        glSeasonW.bdr_EncFranchiseDetail.Margin = New Thickness(GetThickness(8))
        Dim nG As New Grid
        glSeasonW.bdr_EncFranchiseDetail.Child = nG
        glSeasonW.bdr_EncFranchiseDetail.HorizontalAlignment = HorizontalAlignment.Stretch
        glSeasonW.bdr_EncFranchiseDetail.VerticalAlignment = VerticalAlignment.Top
        ' Header layout: the logo goes in column 0, the name and record in column 1, the honours
        ' in column 2, the mode buttons in column 3 and the team list in column 5.
        SetGridE(nG, 5, 6, 0, "111312", True)


        Dim t As String = Trim([oF].Name)
        With nG
            .Margin = New Thickness(GetThickness(2))
            AddGridTBNew(nG, t, Brushes.Black, 0, 1, "LBF", 18, 1, 99)
            ' YearLog entry 0 is skipped by the year-by-year table and supplies the overall
            ' record, so the season count is Count - 1. Example: 12 entries with StartY 1950 and
            ' EndY 1960 give "Seasons: 11 (1950 to 1960)"; when StartY equals EndY, only one year
            ' is printed.
            t = "Seasons: " & [oF].YearLog.Count - 1 & " (" & [oF].StartY
            If [oF].StartY <> [oF].EndY Then t &= " to " & [oF].EndY
            t &= ")"
            AddGridTBNew(nG, t, Brushes.Black, 1, 1, "L", 14, 1, 99)
            ' Wins, losses and winning percentage come from YearLog(0); for example, 900, 850 and
            ' 0.514 give "Record: 900-850,  .514 W-L%".
            t = "Record: " & [oF].YearLog(0).ReplayStats(2) & "-" & [oF].YearLog(0).ReplayStats(3) & ",  " & Format([oF].YearLog(0).ReplayStats(4), "#.000") & " W-L%"
            AddGridTBNew(nG, t, Brushes.Black, 2, 1, "L", 14, 1, 99)

            ' Honours are read straight from the franchise object and placed in rows 1 to 3 of
            ' column 2.
            AddGridTBNew(nG, "Div Wins: " & [oF].Pennants, Brushes.Black, 1, 2, "L", 14, 1, 99)
            AddGridTBNew(nG, "Playoffs: " & [oF].Playoffs, Brushes.Black, 2, 2, "L", 14, 1, 99)
            AddGridTBNew(nG, "Championships: " & [oF].Champs, Brushes.Black, 3, 2, "L", 14, 1, 99)

            Dim Teams As New List(Of String)
            Dim i As Integer
            ' Collects every team tied to the franchise and sorts the names. The list is shown
            ' only when there are at least two, under a "Teams" heading in column 5, one team per
            ' row from row 1.
            For i = 0 To glEncTeams.Count - 1
                If glEncTeams(i).Franchise = glEncData.FranchiseID Then Teams.Add(glEncTeams(i).Name)
            Next
            Teams.Sort()
            If Teams.Count > 1 Then
                AddGridTBNew(nG, "Teams", Brushes.Black, 0, 5, "BL", 14, 1, 99)
                For i = 0 To Teams.Count - 1
                    AddGridTBNew(nG, Teams(i), Brushes.Black, 1 + i, 5, "L", 14, 1, 99)
                Next i

            End If
            'The logo picture.  Okay, I'll put it on the extreme edge
            Dim largestX As Integer = 0
            Dim largestY As Integer = 0
            Dim FileName As String
            Dim Pic As System.Windows.Controls.Image

            ' An empty name from fGetFranchiseLogo means no logo. Both branches size columns 0 and
            ' 1 so that together they equal ActualWidth / 4.5 minus twice GetThickness(3).
            Dim s As String = fGetFranchiseLogo([oF].Name, glEncData.FranchiseID)
            If s <> "" Then
                Try
                    FileName = glUserPath & "pictures\logos\" & s
                    ' The stream is used only to read the logo's pixel size, and DelayCreation
                    ' avoids decoding the full image for that.
                    Using imageStream As New IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
                        Dim source As BitmapFrame = BitmapFrame.Create(imageStream, _
                                                    BitmapCreateOptions.DelayCreation, _
                                                    BitmapCacheOption.None)
                        largestX = source.PixelWidth
                        largestY = source.PixelHeight
                    End Using

                    Pic = New System.Windows.Controls.Image
                    Dim nBitmapImage As New BitmapImage(New Uri(FileName))
                    With Pic
                        .Source = nBitmapImage
                        .Height = glSeasonW.ActualHeight / 10
                        .Width = (.Height / largestY) * largestX
                        Grid.SetRowSpan(Pic, 99)
                        .Margin = New Thickness(GetThickness(2))
                        ' Column 0 fits the logo plus three margins, and column 1 takes the rest
                        ' of the fixed width. In an 1800-pixel-wide window the pair shares 400
                        ' pixels, less the border allowance, so a wider logo leaves less room for
                        ' the name column.
                        nG.ColumnDefinitions(0).Width = New System.Windows.GridLength(Pic.Width + (GetThickness(2) * 3))
                        nG.ColumnDefinitions(1).Width = New System.Windows.GridLength(glSeasonW.ActualWidth / 4.5 - ((GetThickness(3) * 2)) - Pic.Width - (GetThickness(2) * 3))
                        .HorizontalAlignment = HorizontalAlignment.Center
                        .VerticalAlignment = VerticalAlignment.Center
                    End With
                    nG.Children.Add(Pic)
                Catch
                    ' Any failure while reading or sizing the logo shows the file name in a
                    ' message box; the rest of the header is still built.
                    MsgBox("Picture file error: " & FileName)
                End Try
            Else
                ' Without a logo, column 0 is a twentieth of the window width, keeping the same
                ' combined width as the logo case.
                nG.ColumnDefinitions(0).Width = New System.Windows.GridLength(glSeasonW.ActualWidth / 20)
                nG.ColumnDefinitions(1).Width = New System.Windows.GridLength(glSeasonW.ActualWidth / 4.5 - ((GetThickness(3) * 2)) - (glSeasonW.ActualWidth / 20))
            End If

            'MODES
            Dim newGrid As New Grid
            ' Mode buttons sit in column 3 of the header in four rows of two (1-2, 3-4, 5-6, 7-8),
            ' matching the FranchiseDisplay values.
            nG.Children.Add(newGrid)
            SetGrid(newGrid, 4, 1, 0, "1")
            newGrid.HorizontalAlignment = HorizontalAlignment.Stretch
            newGrid.VerticalAlignment = VerticalAlignment.Center
            Grid.SetRowSpan(newGrid, 99)
            Grid.SetColumn(newGrid, 3)


            Dim SP As New StackPanel
            Grid.SetRow(SP, 0)
            SP.Orientation = Orientation.Horizontal
            SP.HorizontalAlignment = HorizontalAlignment.Center
            SP.VerticalAlignment = VerticalAlignment.Bottom
            Dim nB As New Border
            newGrid.Children.Add(SP)
            nB = GetFranchiseModeBorder(1)
            SP.Children.Add(nB)
            ' Mode 2 completes the first row next to the summary button.
            For i = 2 To 2
                nB = GetFranchiseModeBorder(i)
                SP.Children.Add(nB)
            Next i

            SP = New StackPanel
            Grid.SetRow(SP, 1)
            SP.Orientation = Orientation.Horizontal
            SP.HorizontalAlignment = HorizontalAlignment.Center
            SP.VerticalAlignment = VerticalAlignment.Bottom
            newGrid.Children.Add(SP)
            For i = 3 To 4
                nB = GetFranchiseModeBorder(i)
                SP.Children.Add(nB)
            Next i

            SP = New StackPanel
            Grid.SetRow(SP, 2)
            SP.Orientation = Orientation.Horizontal
            SP.HorizontalAlignment = HorizontalAlignment.Center
            SP.VerticalAlignment = VerticalAlignment.Bottom
            newGrid.Children.Add(SP)
            For i = 5 To 6
                nB = GetFranchiseModeBorder(i)
                SP.Children.Add(nB)
            Next i

            SP = New StackPanel
            Grid.SetRow(SP, 3)
            SP.Orientation = Orientation.Horizontal
            SP.HorizontalAlignment = HorizontalAlignment.Center
            SP.VerticalAlignment = VerticalAlignment.Bottom
            newGrid.Children.Add(SP)
            For i = 7 To 8
                nB = GetFranchiseModeBorder(i)
                SP.Children.Add(nB)
            Next i

        End With
        [oF] = Nothing
    End Sub


    ''' <summary>
    ''' Row separator: a transparent border with only a bottom line in the franchise colour,
    ''' spanning every column of row iRow. It is returned for the caller to add after the row's
    ''' cells.
    ''' </summary>
    Public Function AddFranchiseBorder(ByVal iRow As Integer) As Border
        Dim aBorder As New Border
        With aBorder
            .BorderBrush = fRGBBrush(glEncFranchise(glEncData.FranchiseID).BColour)
            ' Only the bottom edge has thickness, which gives a single line under the row.
            .BorderThickness = New Thickness(0, 0, 0, GetThickness(1))
            .Background = Brushes.Transparent
            .VerticalAlignment = VerticalAlignment.Stretch
            .HorizontalAlignment = HorizontalAlignment.Stretch
            Grid.SetRow(aBorder, iRow)
            Grid.SetColumnSpan(aBorder, 99)
        End With
        Return aBorder
    End Function

    ''' <summary>
    ''' Builds one mode button. The current mode gets a franchise-colour fill and the others a white
    ''' fill, and either fill is faded to 10% opacity. The mode number is stored in the TextBlock's
    ''' Tag, and the click handler is attached to the TextBlock, where FranchiseDisplay_Click reads
    ''' it.
    ''' </summary>
    Public Function GetFranchiseModeBorder(ByVal iLoop As Integer) As Border
        Dim aBorder As New Border
        aBorder.BorderThickness = New Thickness(GetThickness(1), GetThickness(1), GetThickness(1), GetThickness(1))
        aBorder.BorderBrush = fRGBBrush(glEncFranchise(glEncData.FranchiseID).BColour)
        aBorder.Background = New SolidColorBrush(Colors.White)
        ' Compares against FranchiseDisplay as it stands when the header is built, so the
        ' highlight is correct only if the mode is set before AddFranchiseHeader runs.
        If glEncData.FranchiseDisplay = iLoop Then aBorder.Background = fRGBBrush(glEncFranchise(glEncData.FranchiseID).BColour)
        aBorder.Margin = New Thickness(GetThickness(2), GetThickness(2), GetThickness(2), GetThickness(2))
        aBorder.Background.Opacity = 0.1
        aBorder.HorizontalAlignment = HorizontalAlignment.Center
        aBorder.VerticalAlignment = VerticalAlignment.Bottom
        aBorder.Width = glSeasonW.ActualWidth * 0.24 / 3
        ' The second assignment wins: each button is 24% of the window width divided by 1.8, for
        ' example 240 pixels in an 1800-pixel-wide window.
        aBorder.Width = glSeasonW.ActualWidth * 0.24 / 1.8


        Dim nText As New TextBlock
        With nText
            ' The TextBlock is attached as the border's child first, and its properties are filled
            ' in afterwards.
            aBorder.Child = nText
            .Foreground = Brushes.Black
            .Background = Brushes.Transparent
            .FontSize = GetFontSize(12)
            Select Case iLoop
                Case 1 : .Text = "SUMMARY"
                Case 2 : .Text = "YEAR-BY-YEAR"
                Case 3 : .Text = "FRANCHISE BATTING"
                Case 4 : .Text = "FRANCHISE PITCHING"
                Case 5 : .Text = "PLAYER BATTING (CAREER)"
                Case 6 : .Text = "PLAYER PITCHING (CAREER)"
                Case 7 : .Text = "PLAYER BATTING (SEASON)"
                Case 8 : .Text = "PLAYER PITCHING (SEASON)"
            End Select
            .TextWrapping = TextWrapping.NoWrap
            .TextTrimming = TextTrimming.None
            .VerticalAlignment = VerticalAlignment.Center
            ' Tag carries the mode number from 1 to 8, matching the cases in
            ' ShowFranchiseDetailVeryNew.
            .Tag = iLoop
            .FontFamily = New System.Windows.Media.FontFamily(New System.Uri("pack://application:,,,/Fonts/"), "./#Swis721 Cn BT")
            SetFF(nText, 12)
            .TextAlignment = TextAlignment.Center
            .FontWeight = FontWeights.Bold
            .Margin = New Thickness(GetThickness(2))
            ' Clicks are handled on the TextBlock, not the Border, so the sender's Tag holds the
            ' mode.
            AddHandler nText.MouseDown, New MouseButtonEventHandler(AddressOf FranchiseDisplay_Click)
            .Cursor = Cursors.Hand
        End With
        Return aBorder
    End Function

    ''' <summary>
    ''' Handles a mode button click. It ignores the click when fBlock returns True; otherwise it
    ''' stores the mode from the Tag and redraws with bFirst False so the chosen mode is kept.
    ''' </summary>
    Public Sub FranchiseDisplay_Click(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then Exit Sub
        glEncData.FranchiseDisplay = Val(CType(sender, FrameworkElement).Tag)
        ShowFranchiseDetailVeryNew(False)
    End Sub


    ''' <summary>
    ''' Suffix for section titles; callers upper-case it.
    ''' </summary>
    Public Function fGetRP() As String
        If glEncyclopedia.Playoff Then
            Return " - Playoffs"
        Else
            Return " - Regular Season"
        End If
    End Function

    ''' <summary>
    ''' Mode 3. Lists the franchise's team batting rows for the current mode, sorted by year. A
    ''' TOTAL row from the franchise's aggregate record follows. In regular-season mode with real
    ''' stats available, a REAL row from that record's RealStats is added as well.
    ''' </summary>
    Public Sub ShowEncFranchiseBatting()
        Dim iBatStat As Integer
        Dim t2 As String

        'Reset the grid
        glSeasonW.g_EncFranchiseDetail.Children.Clear()
        SetGrid(glSeasonW.g_EncFranchiseDetail, 1, 26, 0, "1111111111111111111111111111111111111111111111111111111111")

        'Also Adds the heading, it's easier that way
        Dim s() As String = Split("Year*Team*W*L*POS*R/G*G*PA*AB*R*H*2B*3B*HR*RBI*SB*CS*BB*SO*BA*OBP*SLG*OPS*E*DP*Fld%", "*")
        ' The title spans 26 columns in row 0. The header labels index the grid columns directly,
        ' and stat index x is drawn in column 2 + x, so ReplayStats(0) sits under W and
        ' ReplayStats(17) under BA.
        AddEncFranchiseBorder("FRANCHISE BATTING" & UCase(fGetRP), 0, 26)
        ' Adds the header row below the title; the column labels go in row 1.
        AddGridRow(glSeasonW.g_EncFranchiseDetail, 0)
        ' The Team column sizes to its longest name instead of sharing space equally.
        glSeasonW.g_EncFranchiseDetail.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)
        Dim i As Integer
        For i = 0 To UBound(s)
            Select Case i
                Case 1 : AddGridTB(glSeasonW.g_EncFranchiseDetail, s(i), Brushes.Black, 1, i, "LB", 12, 1, 1)
                Case 0 : AddGridTB(glSeasonW.g_EncFranchiseDetail, s(i), Brushes.Black, 1, i, "CB", 12, 1, 1)
                Case Else : AddGridTB(glSeasonW.g_EncFranchiseDetail, s(i), Brushes.Black, 1, i, "RB", 12, 1, 1)
            End Select
        Next

        'Go get the list of stat ids
        Dim fr As c_EncFranchise = glEncFranchise(glEncData.FranchiseID)

        ' BatList(0) is a placeholder, and matching stat ids are appended from index 1, so
        ' UBound(BatList) equals the number of rows to show.
        Dim BatList(0) As Integer
        For i = 0 To glEncFranchise(glEncData.FranchiseID).TeamStatBNew.Count - 1
            ' Only team batting rows whose playoff flag matches the current mode are kept.
            If glEncStatsT_B(glEncFranchise(glEncData.FranchiseID).TeamStatBNew(i)).bPlayoff = glEncyclopedia.Playoff Then
                ReDim Preserve BatList(UBound(BatList) + 1)
                BatList(UBound(BatList)) = glEncFranchise(glEncData.FranchiseID).TeamStatBNew(i)
            End If
        Next

        'Sort
        Dim x As Integer
        Dim nI As Integer
        Dim Switched As Boolean
        ' Bubble sort by year, ascending. Switched stays True only after a pass with no swap,
        ' which ends the loop. Example: years 1952, 1950, 1951 need two swaps in the first pass to
        ' become 1950, 1951, 1952; the second pass swaps nothing. With zero or one row, the inner
        ' loop does not run and the sort ends at once.
        Do
            Switched = True
            For x = 1 To UBound(BatList) - 1
                If glEncStatsT_B(BatList(x)).Year > glEncStatsT_B(BatList(x + 1)).Year Then
                    Switched = False
                    nI = BatList(x)
                    BatList(x) = BatList(x + 1)
                    BatList(x + 1) = nI
                End If
            Next
        Loop Until Switched

        ' ptr starts at the header row index. Each data row adds a grid row and then increments
        ' ptr, so ptr always names the newest row.
        Dim ptr As Integer = 1
        For i = 1 To UBound(BatList)
            Dim oE As c_EncStats = glEncStatsT_B(BatList(i))
            AddGridRow(glSeasonW.g_EncFranchiseDetail, 0)
            ptr += 1
            AddGridTB(glSeasonW.g_EncFranchiseDetail, glEncTeams(oE.Team).Name, Brushes.Black, ptr, 1, "L", 12, 1, 1)
            AddGridTB(glSeasonW.g_EncFranchiseDetail, oE.Year, Brushes.Black, ptr, 0, "C", 12, 1, 1)
            ' 24 stats go into columns 2 to 25, one per header label.
            For x = 0 To 23
                t2 = Format(oE.ReplayStats(x), "")
                Select Case x
                    ' Indices 17 to 20 (BA, OBP, SLG, OPS) and 23 (Fld%) get three decimals, index
                    ' 3 (R/G) gets two, and everything else uses the general format.
                    Case 17 To 20, 23
                        t2 = Format(oE.ReplayStats(x), "##.000")
                    Case 3
                        t2 = Format(oE.ReplayStats(x), "#0.00")
                End Select
                AddGridTB(glSeasonW.g_EncFranchiseDetail, t2, Brushes.Black, ptr, 2 + x, "R", 12, 1, 1)
            Next
            ' A separator line goes under every data row.
            glSeasonW.g_EncFranchiseDetail.Children.Add(AddFranchiseBorder(ptr))
            oE = Nothing
        Next i
        'Add the total for replay
        iBatStat = fr.BatStatR
        ' The TOTAL row uses the franchise's aggregate batting record for the current mode:
        ' BatStatR, or BatStatP in playoffs.
        If glEncyclopedia.Playoff Then iBatStat = fr.BatStatP
        Dim rE2 As c_EncStats = glEncStatsT_B(iBatStat)
        AddGridRow(glSeasonW.g_EncFranchiseDetail, 0)
        ptr += 1
        AddGridTB(glSeasonW.g_EncFranchiseDetail, "TOTAL", Brushes.Black, ptr, 1, "LB", 12, 1, 1)
        For x = 0 To 23
            t2 = Format(rE2.ReplayStats(x), "")
            Select Case x
                Case 17 To 20, 23 : t2 = Format(rE2.ReplayStats(x), "##.000")
                Case 3 : t2 = Format(rE2.ReplayStats(x), "#0.00")
                ' In the TOTAL row, index 2, under POS, shows one decimal, unlike the per-season
                ' rows.
                Case 2 : t2 = Format(rE2.ReplayStats(x), "#0.0")
            End Select
            AddGridTB(glSeasonW.g_EncFranchiseDetail, t2, Brushes.Black, ptr, 2 + x, "RB", 12, 1, 1)
        Next
        glSeasonW.g_EncFranchiseDetail.Children.Add(AddFranchiseBorder(ptr))
        rE2 = Nothing
        ' The REAL row appears only in regular-season mode with NoRealStats off. Inside this block
        ' the playoff flag is False, so it reads RealStats from the BatStatR record.
        If Not glEncyclopedia.Playoff And Not glEncyclopedia.NoRealStats Then
            'Add the total for real
            iBatStat = fr.BatStatR
            If glEncyclopedia.Playoff Then iBatStat = fr.BatStatP
            Dim bE3 As c_EncStats = glEncStatsT_B(iBatStat)
            AddGridRow(glSeasonW.g_EncFranchiseDetail, 0)

            ptr += 1
            AddGridTB(glSeasonW.g_EncFranchiseDetail, "REAL", Brushes.Black, ptr, 1, "LI", 12, 1, 1)
            For x = 0 To 23
                t2 = Format(bE3.RealStats(x), "")
                Select Case x
                    Case 17 To 20, 23 : t2 = Format(bE3.RealStats(x), "##.000")
                    Case 3 : t2 = Format(bE3.RealStats(x), "#0.00")
                    Case 2 : t2 = Format(bE3.RealStats(x), "#0.0")
                End Select
                AddGridTB(glSeasonW.g_EncFranchiseDetail, t2, Brushes.Black, ptr, 2 + x, "RI", 12, 1, 1)
            Next
            glSeasonW.g_EncFranchiseDetail.Children.Add(AddFranchiseBorder(ptr))
            bE3 = Nothing
        End If
        fr = Nothing
    End Sub

    ''' <summary>
    ''' Mode 4. Same structure as the batting table: matching-mode team pitching rows sorted by
    ''' year, a TOTAL row from the aggregate record, and a REAL row in regular-season mode when real
    ''' stats exist.
    ''' </summary>
    Public Sub ShowEncFranchisePitching()
        'Reset the grid
        glSeasonW.g_EncFranchiseDetail.Children.Clear()
        SetGrid(glSeasonW.g_EncFranchiseDetail, 1, 24, 0, "1111111111111111111111111111111111111111111111111111111111")

        'Also Adds the heading, it's easier that way
        Dim s() As String = Split("Year*Team*W*L*POS*RA/G*ERA*G*CG*SHO*SV*IP*H*R*ER*HR*BB*SO*WHIP*SO9*HR9*E*DP*Fld%", "*")
        ' Stat index x goes to column 2 + x, so ReplayStats(3) is RA/G, (4) ERA, (16) WHIP, (17)
        ' SO9, (18) HR9 and (21) Fld%.
        AddEncFranchiseBorder("FRANCHISE PITCHING" & UCase(fGetRP), 0, 25)
        AddGridRow(glSeasonW.g_EncFranchiseDetail, 0)
        glSeasonW.g_EncFranchiseDetail.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)
        For i As Integer = 0 To UBound(s)
            Select Case i
                Case 1 : AddGridTB(glSeasonW.g_EncFranchiseDetail, s(i), Brushes.Black, 1, i, "LB", 12, 1, 1)
                Case 0 : AddGridTB(glSeasonW.g_EncFranchiseDetail, s(i), Brushes.Black, 1, i, "CB", 12, 1, 1)
                Case Else : AddGridTB(glSeasonW.g_EncFranchiseDetail, s(i), Brushes.Black, 1, i, "RB", 12, 1, 1)
            End Select
        Next

        'Go get the list of stat ids
        Dim fr As c_EncFranchise = glEncFranchise(glEncData.FranchiseID)
        ' Slot 0 is a placeholder, as in the batting table; rows start at index 1.
        Dim PitchList(0) As Integer
        For i = 0 To glEncFranchise(glEncData.FranchiseID).TeamStatPNew.Count - 1
            If glEncStatsT_P(glEncFranchise(glEncData.FranchiseID).TeamStatPNew(i)).bPlayoff = glEncyclopedia.Playoff Then
                ReDim Preserve PitchList(UBound(PitchList) + 1)
                PitchList(UBound(PitchList)) = glEncFranchise(glEncData.FranchiseID).TeamStatPNew(i)
            End If
        Next

        'Sort
        Dim x As Integer
        Dim nI As Integer
        Dim Switched As Boolean
        Do
            Switched = True
            For x = 1 To UBound(PitchList) - 1
                If glEncStatsT_P(PitchList(x)).Year > glEncStatsT_P(PitchList(x + 1)).Year Then
                    Switched = False
                    nI = PitchList(x)
                    PitchList(x) = PitchList(x + 1)
                    PitchList(x + 1) = nI
                End If
            Next
        Loop Until Switched

        Dim ptr As Integer = 1

        For i As Integer = 1 To UBound(PitchList)
            Dim oE As c_EncStats = glEncStatsT_P(PitchList(i))
            AddGridRow(glSeasonW.g_EncFranchiseDetail, 0)
            ptr += 1

            AddGridTB(glSeasonW.g_EncFranchiseDetail, glEncTeams(oE.Team).Name, Brushes.Black, ptr, 1, "L", 12, 1, 1)
            AddGridTB(glSeasonW.g_EncFranchiseDetail, oE.Year, Brushes.Black, ptr, 0, "C", 12, 1, 1)
            For x = 0 To 21
                Dim tText As String = Format(oE.ReplayStats(x), "")
                Select Case x
                    ' RA/G, ERA, WHIP, SO9 and HR9 show two decimals, and Fld% shows three.
                    Case 3, 4, 16 To 18 : tText = Format(oE.ReplayStats(x), "#0.00")
                    Case 21 : tText = Format(oE.ReplayStats(x), "##.000")
                End Select
                AddGridTB(glSeasonW.g_EncFranchiseDetail, tText, Brushes.Black, ptr, 2 + x, "R", 12, 1, 1)
            Next
            glSeasonW.g_EncFranchiseDetail.Children.Add(AddFranchiseBorder(ptr))
            oE = Nothing
        Next i

        'Add the total for replay
        Dim iPitchStat As Integer = fr.PitchStatR
        If glEncyclopedia.Playoff Then iPitchStat = fr.PitchStatP
        ' The aggregate pitching record for the current mode: PitchStatR, or PitchStatP in
        ' playoffs.
        Dim rE2 As c_EncStats = glEncStatsT_P(iPitchStat)
        AddGridRow(glSeasonW.g_EncFranchiseDetail, 0)
        ptr += 1
        AddGridTB(glSeasonW.g_EncFranchiseDetail, "TOTAL", Brushes.Black, ptr, 1, "LB", 12, 1, 1)
        For x = 0 To 21
            Dim sText As String = Format(rE2.ReplayStats(x), "")
            Select Case x
                Case 21 : sText = Format(rE2.ReplayStats(x), "##.000")
                Case 3, 4, 16 To 18 : sText = Format(rE2.ReplayStats(x), "#0.00")
                Case 2 : sText = Format(rE2.ReplayStats(x), "#0.0")
            End Select
            AddGridTB(glSeasonW.g_EncFranchiseDetail, sText, Brushes.Black, ptr, 2 + x, "RB", 12, 1, 1)
        Next
        glSeasonW.g_EncFranchiseDetail.Children.Add(AddFranchiseBorder(ptr))
        rE2 = Nothing

        If Not glEncyclopedia.Playoff And Not glEncyclopedia.NoRealStats Then
            'Add the total for real
            iPitchStat = fr.PitchStatR
            If glEncyclopedia.Playoff Then iPitchStat = fr.PitchStatP
            Dim oE As c_EncStats = glEncStatsT_P(iPitchStat)
            AddGridRow(glSeasonW.g_EncFranchiseDetail, 0)
            ptr += 1
            AddGridTB(glSeasonW.g_EncFranchiseDetail, "REAL", Brushes.Black, ptr, 1, "LI", 12, 1, 1)
            For x = 0 To 21
                ' Real-stat cells default to "###0", so values without a special format are
                ' rounded to whole numbers; for example, 1234.6 shows as "1235".
                Dim sText As String = Format(oE.RealStats(x), "###0")
                Select Case x
                    Case 21 : sText = Format(oE.RealStats(x), "##.000")
                    Case 3, 4, 16 To 18 : sText = Format(oE.RealStats(x), "#0.00")
                    Case 2 : sText = Format(oE.RealStats(x), "#0.0")
                End Select
                AddGridTB(glSeasonW.g_EncFranchiseDetail, sText, Brushes.Black, ptr, 2 + x, "RI", 12, 1, 1)
            Next
            glSeasonW.g_EncFranchiseDetail.Children.Add(AddFranchiseBorder(ptr))
            oE = Nothing
        End If

        fr = Nothing
    End Sub

    ''' <summary>
    ''' Mode 2. Shows one row per YearLog season, sorted by year, with record, finish, games behind,
    ''' playoff result, runs, ages, roster counts and managers. A TOTAL row is added when there is
    ''' more than one season, and a REAL row when NoRealStats is off. Unlike the other modes, rows
    ''' are not filtered by the playoff flag.
    ''' </summary>
    Public Sub ShowEncFranchiseYBY()
        'Reset the grid
        glSeasonW.g_EncFranchiseDetail.Children.Clear()
        SetGrid(glSeasonW.g_EncFranchiseDetail, 1, 17, 0, "12111112121111119")


        'Also Adds the heading, it's easier that way
        Dim s() As String = Split("Year* Team*Lg*G*W*L*W-L%*Finish*GB*Playoffs*R*RA*BatAge*PitAge*#Bat*#Pit* Managers", "*")
        ' Team, BatAge and PitAge columns, and League just below, size to their content.
        glSeasonW.g_EncFranchiseDetail.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)
        glSeasonW.g_EncFranchiseDetail.ColumnDefinitions(12).Width = New GridLength(1, GridUnitType.Auto)
        glSeasonW.g_EncFranchiseDetail.ColumnDefinitions(13).Width = New GridLength(1, GridUnitType.Auto)

        ' The title has no fGetRP suffix because this table does not depend on the playoff mode.
        AddEncFranchiseBorder("YEAR-BY-YEAR HISTORY", 0, 25)

        AddGridRow(glSeasonW.g_EncFranchiseDetail, 0)
        glSeasonW.g_EncFranchiseDetail.ColumnDefinitions(2).Width = New GridLength(1, GridUnitType.Auto)
        For i As Integer = 0 To UBound(s)
            Select Case i
                ' Team and Managers are left-aligned, Year, Lg and Playoffs are centred, and the
                ' rest are right-aligned.
                Case 1, 16 : AddGridTB(glSeasonW.g_EncFranchiseDetail, s(i), Brushes.Black, 1, i, "LB9", 12, 1, 1)
                Case 0, 2, 9 : AddGridTB(glSeasonW.g_EncFranchiseDetail, s(i), Brushes.Black, 1, i, "CB9", 12, 1, 1)
                Case Else : AddGridTB(glSeasonW.g_EncFranchiseDetail, s(i), Brushes.Black, 1, i, "RB9", 12, 1, 1)
            End Select
        Next

        'Sort by years
        Dim YearOrder(glEncFranchise(glEncData.FranchiseID).YearLog.Count - 1) As Integer
        Dim I1 As Integer
        ' YearOrder holds YearLog indices. Slot 0, and with it YearLog(0), is left out, so only
        ' entries 1 to Count - 1 are sorted and shown.
        For I1 = 1 To glEncFranchise(glEncData.FranchiseID).YearLog.Count - 1
            YearOrder(I1) = I1
        Next
        Dim SecA As Integer
        Dim SecB As Integer
        Dim Temp As Integer
        Dim SortDone As Boolean

        ' The same bubble sort as the team tables, run on indices so the YearLog collection itself
        ' is not reordered.
        Do
            SortDone = True
            For SecA = 1 To UBound(YearOrder) - 1
                If glEncFranchise(glEncData.FranchiseID).YearLog(YearOrder(SecA)).Year > glEncFranchise(glEncData.FranchiseID).YearLog(YearOrder(SecA + 1)).Year Then
                    SortDone = False
                    Temp = YearOrder(SecA)
                    YearOrder(SecA) = YearOrder(SecA + 1)
                    YearOrder(SecA + 1) = Temp
                End If
            Next
        Loop Until SortDone

        Dim cTotal, rTotal As Integer
        Dim cPTotal, rPTotal As Integer

        For iYear = 1 To UBound(YearOrder)
            Dim oY As c_EncYearLog = glEncFranchise(glEncData.FranchiseID).YearLog(YearOrder(iYear))
            ' The row number is taken from the RowDefinitions count after the row is added, so it
            ' is always the new last row.
            AddGridRow(glSeasonW.g_EncFranchiseDetail, 0)

            'Add the datum for the replay year
            Dim RowNum As Integer = glSeasonW.g_EncFranchiseDetail.RowDefinitions.Count - 1
            'Show the current year 
            AddGridTB(glSeasonW.g_EncFranchiseDetail, oY.Year, Brushes.Black, RowNum, 0, "C9", 12, 1, 1)
            AddGridTB(glSeasonW.g_EncFranchiseDetail, " " & glEncTeams(oY.Team).Name, Brushes.Black, RowNum, 1, "L9", 12, 1, 1)
            AddGridTB(glSeasonW.g_EncFranchiseDetail, oY.League, Brushes.Black, RowNum, 2, "C9", 12, 1, 1)
            AddGridTB(glSeasonW.g_EncFranchiseDetail, oY.ReplayStats(1), Brushes.Black, RowNum, 3, "R9", 12, 1, 1)
            AddGridTB(glSeasonW.g_EncFranchiseDetail, oY.ReplayStats(2), Brushes.Black, RowNum, 4, "R9", 12, 1, 1)
            AddGridTB(glSeasonW.g_EncFranchiseDetail, oY.ReplayStats(3), Brushes.Black, RowNum, 5, "R9", 12, 1, 1)
            AddGridTB(glSeasonW.g_EncFranchiseDetail, Format(oY.ReplayStats(4), "#.000"), Brushes.Black, RowNum, 6, "R9", 12, 1, 1)
            ' The finish column shows the place from ReplayStats(5) passed through fGetTH, then "
            ' of " and ReplayStats(6).
            AddGridTB(glSeasonW.g_EncFranchiseDetail, fGetTH(oY.ReplayStats(5)) & " of " & oY.ReplayStats(6), Brushes.Black, RowNum, 7, "R9", 12, 1, 1)
            ' A games-behind value of 0 shows "--"; any other value shows one decimal.
            If oY.ReplayStats(7) = 0 Then
                AddGridTB(glSeasonW.g_EncFranchiseDetail, "--", Brushes.Black, RowNum, 8, "R9", 12, 1, 1)
            Else
                AddGridTB(glSeasonW.g_EncFranchiseDetail, Format(oY.ReplayStats(7), "##0.0"), Brushes.Black, RowNum, 8, "R9", 12, 1, 1)
            End If
            ' The playoff result is shown as stored on the year log.
            AddGridTB(glSeasonW.g_EncFranchiseDetail, oY.Playoff, Brushes.Black, RowNum, 9, "C", 12, 1, 1)
            AddGridTB(glSeasonW.g_EncFranchiseDetail, oY.ReplayStats(8), Brushes.Black, RowNum, 10, "R9", 12, 1, 1)
            AddGridTB(glSeasonW.g_EncFranchiseDetail, oY.ReplayStats(9), Brushes.Black, RowNum, 11, "R9", 12, 1, 1)

            ' Running totals of runs scored and allowed for the TOTAL row, and of their real
            ' counterparts for the REAL row; they cover every season shown.
            cTotal += oY.ReplayStats(8)
            cPTotal += oY.RealStats(8)
            rTotal += oY.ReplayStats(9)
            rPTotal += oY.RealStats(9)
            ' Batting and pitching ages show one decimal, and the roster counts are printed as
            ' stored.
            AddGridTB(glSeasonW.g_EncFranchiseDetail, Format(oY.ReplayStats(10), "##0.0"), Brushes.Black, RowNum, 12, "R9", 12, 1, 1)
            AddGridTB(glSeasonW.g_EncFranchiseDetail, Format(oY.ReplayStats(11), "##0.0"), Brushes.Black, RowNum, 13, "R9", 12, 1, 1)
            AddGridTB(glSeasonW.g_EncFranchiseDetail, oY.ReplayStats(12), Brushes.Black, RowNum, 14, "R9", 12, 1, 1)
            AddGridTB(glSeasonW.g_EncFranchiseDetail, oY.ReplayStats(13), Brushes.Black, RowNum, 15, "R9", 12, 1, 1)
            Dim Managers As String = ""
            ' Each manager entry is " Name (W-L)", and entries after the first are preceded by a
            ' comma, giving for example " A (40-30), B (20-25)".
            For i1 = 0 To oY.Manager.Count - 1
                Dim m As c_EncManagerRecord = oY.Manager(i1)
                If Managers <> "" Then Managers &= ","
                Managers &= " " & m.Name & " (" & m.ReplayW & "-" & m.ReplayL & ")"
                m = Nothing
            Next
            AddGridTB(glSeasonW.g_EncFranchiseDetail, Managers, Brushes.Black, RowNum, 16, "L9", 12, 1, 1)
            glSeasonW.g_EncFranchiseDetail.Children.Add(AddFranchiseBorder(RowNum))

            oY = Nothing
        Next iYear

        ' The TOTAL row needs at least two seasons. Games, wins, losses and percentage come from
        ' the franchise Record's YearStat, and runs come from the summed totals.
        If UBound(YearOrder) > 1 Then
            AddGridRow(glSeasonW.g_EncFranchiseDetail, 0)

            'Add the datum for the replay year
            Dim RowNum As Integer = glSeasonW.g_EncFranchiseDetail.RowDefinitions.Count - 1
            Dim oRecord As c_EncFranchiseRecord = glEncFranchise(glEncData.FranchiseID).Record
            AddGridTB(glSeasonW.g_EncFranchiseDetail, " TOTAL", Brushes.Black, RowNum, 1, "LB9", 12, 1, 1)
            AddGridTB(glSeasonW.g_EncFranchiseDetail, oRecord.YearStat(0), Brushes.Black, RowNum, 3, "RB9", 12, 1, 1)
            AddGridTB(glSeasonW.g_EncFranchiseDetail, oRecord.YearStat(1), Brushes.Black, RowNum, 4, "RB9", 12, 1, 1)
            AddGridTB(glSeasonW.g_EncFranchiseDetail, oRecord.YearStat(2), Brushes.Black, RowNum, 5, "RB9", 12, 1, 1)
            AddGridTB(glSeasonW.g_EncFranchiseDetail, Format(oRecord.YearStat(3), "#.000"), Brushes.Black, RowNum, 6, "RB9", 12, 1, 1)
            ' The run totals reuse the per-season sums from the loop rather than a stored figure.
            AddGridTB(glSeasonW.g_EncFranchiseDetail, cTotal, Brushes.Black, RowNum, 10, "RB9", 12, 1, 1)
            AddGridTB(glSeasonW.g_EncFranchiseDetail, rTotal, Brushes.Black, RowNum, 11, "RB9", 12, 1, 1)
            glSeasonW.g_EncFranchiseDetail.Children.Add(AddFranchiseBorder(RowNum))
            oRecord = Nothing
        End If


        'Add the datum for the real year
        If Not glEncyclopedia.NoRealStats Then
            ' The REAL row is added whenever NoRealStats is off, even with a single season or in
            ' playoff mode; it reads the Record's RealStat and the summed real runs.
            AddGridRow(glSeasonW.g_EncFranchiseDetail, 0)

            Dim RowNum As Integer = glSeasonW.g_EncFranchiseDetail.RowDefinitions.Count - 1
            Dim oRecord As c_EncFranchiseRecord = glEncFranchise(glEncData.FranchiseID).Record
            AddGridTB(glSeasonW.g_EncFranchiseDetail, " REAL", Brushes.Black, RowNum, 1, "LI9", 12, 1, 1)
            AddGridTB(glSeasonW.g_EncFranchiseDetail, oRecord.RealStat(0), Brushes.Black, RowNum, 3, "RI9", 12, 1, 1)
            AddGridTB(glSeasonW.g_EncFranchiseDetail, oRecord.RealStat(1), Brushes.Black, RowNum, 4, "RI9", 12, 1, 1)
            AddGridTB(glSeasonW.g_EncFranchiseDetail, oRecord.RealStat(2), Brushes.Black, RowNum, 5, "RI9", 12, 1, 1)
            AddGridTB(glSeasonW.g_EncFranchiseDetail, Format(oRecord.RealStat(3), "#.000"), Brushes.Black, RowNum, 6, "RI9", 12, 1, 1)
            AddGridTB(glSeasonW.g_EncFranchiseDetail, cPTotal, Brushes.Black, RowNum, 10, "RI9", 12, 1, 1)
            AddGridTB(glSeasonW.g_EncFranchiseDetail, rPTotal, Brushes.Black, RowNum, 11, "RI9", 12, 1, 1)
            glSeasonW.g_EncFranchiseDetail.Children.Add(AddFranchiseBorder(RowNum))
            oRecord = Nothing
        End If

    End Sub

End Module
