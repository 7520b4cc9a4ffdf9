' Builds the encyclopedia leader boards: four screens for career batting, career pitching, season
' pitching and season batting, each showing the top five players in 18 stats. Every Show routine
' first calls SetNewLeaders to reset the shared g_EncLeaders grid and menu, then makes 18 passes
' over one player-stat list, keeping a running top five per stat in a local array. It then draws
' one bordered box per stat. Each box shows the leader's picture, name and value, and lists ranks
' 2 to 5 below. AddLeaderBorder lays a clickable overlay on each runner-up row, and
' LeaderPlayer_Click reads the player UID from that overlay's Tag to open the player detail view.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Module Display_Enc_Leaders
    ''' <summary>
    ''' Shared setup that every leader screen calls before adding content, so g_EncLeaders is
    ''' resized and reconfigured each time a board is shown; it also sets the encyclopedia menu
    ''' string and calls HideShowEnc(8) to switch the visible panel.
    ''' </summary>
    Public Sub SetNewLeaders()
        SetGridE(glSeasonW.g_EncLeaders, 4, 6, 0, "111111", True)
        ' Row 0 holds the board title, so its height tracks the window: a 900-pixel-high window
        ' gives a 30-pixel title row.
        glSeasonW.g_EncLeaders.RowDefinitions(0).Height = New GridLength(glSeasonW.ActualHeight / 30)

        With glSeasonW.g_EncLeaders
            .Margin = New Thickness(GetThickness(3), GetThickness(0), GetThickness(3), GetThickness(10))
            .HorizontalAlignment = HorizontalAlignment.Stretch
            .VerticalAlignment = VerticalAlignment.Stretch
            .Width = glSeasonW.ActualWidth * 0.99
            .Height = glSeasonW.ActualHeight
        End With
        glEncData.MenuString = "0102"

        ShowEncMenu()
        HideShowEnc(8)
    End Sub

    ''' <summary>
    ''' Career batting board: ranks every career batting entry (Year, Franchise, Team and Pitcher
    ''' all zero) on 18 stats, highest value first, then lays out one box per stat.
    ''' </summary>
    Public Sub ShowLeadersCareerBatting()

        SetNewLeaders()

        AddGridTBNew(glSeasonW.g_EncLeaders, glData.Encname + " Career Batting Leaders", Brushes.Black, 0, 0, "CBF", 20, 1, 99, "", "")

        ' iLeaderValue(rank, stat, k) holds the top five per stat; k = 0 is the stat value and k =
        ' 1 is the player's index in glEncStatsP_B, stored as Single. Rank and stat run from 1, so
        ' index 0 in those dimensions is never written, and every slot starts at 0.
        Dim iLeaderValue(5, 18, 1) As Single
        ' The full player list is scanned once per stat, 18 passes in all, so each stat keeps its
        ' own independent top five.
        For iStat = 1 To 18
            ' Entry 0 of the list is skipped by the scan, so it can never be ranked.
            For iPlayer As Integer = 1 To glEncStatsP_B.Count - 1
                Dim ES As c_EncStats = glEncStatsP_B(iPlayer)
                If ES.Year = 0 And ES.Franchise = 0 And ES.Team = 0 And ES.Pitcher = 0 Then
                    Dim Q1 As Boolean = True
                    ' Playoff and regular-season rows share the list, so a row only counts when
                    ' its playoff flag matches the encyclopedia's current mode, and the
                    ' plate-appearance minimum is picked for that same mode.
                    If ES.bPlayoff <> glEncyclopedia.Playoff Then Q1 = False
                    Dim Limit As Integer = glEncyclopedia.PAQualR
                    If glEncyclopedia.Playoff = True Then Limit = glEncyclopedia.PAQualP
                    Select Case iStat
                        ' The minimum applies only to stats 1 and 4 to 6 (BATTING AVG, OBP, SLG,
                        ' OPS in the label list). Counting stats have no minimum.
                        Case 1, 4 To 6
                            If ES.ReplayStats(1) < Limit Then Q1 = False
                    End Select
                    If Q1 = True Then
                        ' The digit string is a lookup table of two-character ReplayStats indexes,
                        ' one pair per stat; stat 3, for example, reads characters 5 and 6 (1 + 2
                        ' * 2 = 5) and Val turns that pair into the index.
                        Dim iValue As Single = ES.ReplayStats(Val(Mid("130708141516030417050623091012111820", 1 + (iStat - 1) * 2, 2)))
                        ' A value must beat the current fifth place to enter at all, and the
                        ' comparison is strict. Because empty slots hold 0, a player whose value
                        ' is 0 never appears, and a value that ties fifth place is dropped.
                        If iValue > iLeaderValue(5, iStat, 0) Then
                            ' Insertion into the sorted top five: find the first rank the value
                            ' beats, shift that rank and those below it down one, and drop the old
                            ' fifth. Example: existing 30, 20, 10, 0, 0 and a new 25 gives 30, 25,
                            ' 20, 10, 0. Ties stay behind the earlier player because the
                            ' comparison is strict.
                            For i As Integer = 1 To 5
                                If iValue > iLeaderValue(i, iStat, 0) Then
                                    For j As Integer = 4 To i Step -1
                                        iLeaderValue(j + 1, iStat, 0) = iLeaderValue(j, iStat, 0)
                                        iLeaderValue(j + 1, iStat, 1) = iLeaderValue(j, iStat, 1)
                                    Next
                                    iLeaderValue(i, iStat, 0) = iValue
                                    iLeaderValue(i, iStat, 1) = iPlayer
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        Next

        ' Draw pass: one Border per stat, placed in a 3-by-6 block below the title row.
        For i As Integer = 1 To 18
            Dim Leader As New Border
            Select Case i
                Case 1 To 6
                    Grid.SetRow(Leader, 1)
                Case 7 To 12
                    Grid.SetRow(Leader, 2)
                Case Else
                    Grid.SetRow(Leader, 3)
            End Select
            ' The column is recomputed from i after the row test; for example, i = 8 gives row 2,
            ' first set to column 7 and then overwritten to 8 - 7 = 1.
            Grid.SetColumn(Leader, i - 1)
            If i > 6 Then Grid.SetColumn(Leader, i - 7)
            If i > 12 Then Grid.SetColumn(Leader, i - 13)

            Leader.Margin = New Thickness(GetThickness(4), 0, GetThickness(8), 0)
            Leader.HorizontalAlignment = HorizontalAlignment.Stretch
            glSeasonW.g_EncLeaders.Children.Add(Leader)

            Dim InnLeader As New Grid
            Leader.Child = InnLeader
            ' Each box holds its own 9-row, 5-column grid: the leader's picture, names and value
            ' use rows 0 to 4, and ranks 2 to 5 use rows 5 to 8.
            SetGrid(InnLeader, 9, 5, glSeasonW.ActualHeight / 32, "133322")

            Dim A() As String = Split("BATTING AVG*HOME RUNS*RBI*OBP*SLG*OPS*RUNS*HITS*TB*DOUBLES*TRIPLES*RUNS CREATED*STOLEN BASES*CAUGHT STEALING*STRIKEOUTS*BASE ON BALLS*GIDP*SACRIFICE HITS", "*")
            ' The first-place player index comes back from the Single array and indexes the list.
            ' When fewer than five players qualify, the unfilled slots still hold 0, so those
            ' positions read entry 0 of the list.
            Dim ES As c_EncStats = glEncStatsP_B(iLeaderValue(1, i, 1)) 'high
            ' fGetBestFranchise returns a colon-separated string; only its first field is used
            ' here, as the franchise argument for the player picture.
            Dim BF() As String = Split(fGetBestFranchise(ES.UID), ":")
            If i = 17 Then
                i = 17
            End If
            Dim p As Image = GetEncPPic(ES.UID, Val(BF(0)), 1, 0, 4, 2)
            InnLeader.Children.Add(p)
            InnLeader.Children.Add(AddSummaryBorder(A(i - 1), 0, 99))
            AddGridTB(InnLeader, glEncUID(ES.UID).cName, Brushes.Black, 1, 2, "CB", 16, 1, 99, "", "")
            AddGridTB(InnLeader, glEncUID(ES.UID).sName, Brushes.Black, 2, 2, "CB", 16, 1, 99, "", "")

            ' The shown value uses the same two-character lookup as the ranking pass, so label,
            ' value and ranking all refer to the same stat index i.
            Dim Value As Single = ES.ReplayStats(Val(Mid("130708141516030417050623091012111820", 1 + (i - 1) * 2, 2)))
            Select Case i
                Case 1, 4 To 6
                    ' Rate stats show three decimals with no leading zero, because the pattern has
                    ' only # before the point: 0.3125 displays as ".313". Counting stats show as
                    ' whole numbers.
                    AddGridTB(InnLeader, Format(Value, "###.000"), Brushes.Black, 3, 2, "CB", 20, 2, 99, "", "")
                Case Else
                    AddGridTB(InnLeader, Format(Value, "###0"), Brushes.Black, 3, 2, "CB", 20, 2, 99, "", "")
            End Select


            ' Makes the leader's block (rows 1 to 4, all columns) clickable; the runner-up rows
            ' get their own overlays below.
            AddFranchiseSummaryPlayerBorder(InnLeader, ES.UID, 1, 0, 4, 99)

            ' Ranks 2 to 5 come from slots 2 to 5 of the array; j + 1 gives the printed rank, and
            ' row 4 + j places them in grid rows 5 to 8.
            For j As Integer = 1 To 4
                Dim ES2 As c_EncStats = glEncStatsP_B(iLeaderValue(j + 1, i, 1))
                AddGridTB(InnLeader, j + 1 & ". ", Brushes.Black, 4 + j, 0, "R", 12, 1, 1, "", "")
                AddGridTB(InnLeader, GetEncUIDName(ES2.UID), Brushes.Black, 4 + j, 1, "L", 12, 1, 3, "", "")
                Dim Value2 As Single = ES2.ReplayStats(Val(Mid("130708141516030417050623091012111820", 1 + (i - 1) * 2, 2)))
                Select Case i
                    Case 1, 4 To 6
                        AddGridTB(InnLeader, Format(Value2, "###.000"), Brushes.Black, 4 + j, 4, "RB", 12, 1, 99, "", "")
                    Case Else
                        AddGridTB(InnLeader, Format(Value2, "###0"), Brushes.Black, 4 + j, 4, "RB", 12, 1, 99, "", "")
                End Select

                ' The overlay is added after the row's text, so it sits on top in the grid's child
                ' order and receives clicks anywhere on that row.
                AddLeaderBorder(InnLeader, ES2.UID, 4 + j, 0, 4, 99)
            Next

        Next


    End Sub

    ''' <summary>
    ''' Career pitching board, built the same way as the batting board but from glEncStatsP_P, with
    ''' innings-based qualification and four stats ranked lowest-first.
    ''' </summary>
    Public Sub ShowLeadersCareerPitching()

        SetNewLeaders()

        AddGridTBNew(glSeasonW.g_EncLeaders, glData.Encname + " Career Pitching Leaders", Brushes.Black, 0, 0, "CBF", 20, 1, 99, "", "")

        Dim iLeaderValue(5, 18, 1) As Single
        For iStat = 1 To 18
            For iPlayer As Integer = 1 To glEncStatsP_P.Count - 1
                Dim ES As c_EncStats = glEncStatsP_P(iPlayer)
                If ES.Year = 0 And ES.Franchise = 0 And ES.Team = 0 And ES.Pitcher = 0 Then
                    Dim Q1 As Boolean = True
                    If ES.bPlayoff <> glEncyclopedia.Playoff Then Q1 = False
                    Dim Limit As Integer = glEncyclopedia.IPQualR
                    If glEncyclopedia.Playoff = True Then Limit = glEncyclopedia.IPQualP
                    Select Case iStat
                        ' Only the rate stats 2 and 4 to 9 (W-L% and ERA through H/9 in the label
                        ' list) need a minimum. ReplayStats(10) is divided by 3 before the
                        ' comparison, so the limit is measured in units three times larger than
                        ' the stored count.
                        Case 2, 4 To 9
                            If ES.ReplayStats(10) / 3 < Limit Then Q1 = False
                    End Select
                    If Q1 = True Then
                        Dim iValue As Single = ES.ReplayStats(Val(Mid("000217032223242627091415100507082101", 1 + (iStat - 1) * 2, 2)))
                        ' Stats 4, 5, 8 and 9 (ERA, WHIP, BB/9, H/9) rank lowest-first; the other
                        ' stats rank highest-first.
                        Select Case iStat
                            Case 4, 5, 8, 9
                                ' For lowest-first stats, a zero value would otherwise beat
                                ' nothing, so an empty slot is detected by its player index being
                                ' 0. The first qualifier fills slot 1, and later lower values push
                                ' it down. Example: 3.50 and then 2.80 gives 2.80, 3.50.
                                If iValue < iLeaderValue(5, iStat, 0) Or iLeaderValue(5, iStat, 1) = 0 Then
                                    For i As Integer = 1 To 5
                                        If iValue < iLeaderValue(i, iStat, 0) Or iLeaderValue(i, iStat, 1) = 0 Then
                                            For j As Integer = 4 To i Step -1
                                                iLeaderValue(j + 1, iStat, 0) = iLeaderValue(j, iStat, 0)
                                                iLeaderValue(j + 1, iStat, 1) = iLeaderValue(j, iStat, 1)
                                            Next
                                            iLeaderValue(i, iStat, 0) = iValue
                                            iLeaderValue(i, iStat, 1) = iPlayer
                                            Exit For
                                        End If
                                    Next
                                End If
                            ' Highest-first stats use the same strict-greater insertion as the
                            ' batting boards, so zero values are never listed.
                            Case Else
                                If iValue > iLeaderValue(5, iStat, 0) Then
                                    For i As Integer = 1 To 5
                                        If iValue > iLeaderValue(i, iStat, 0) Then
                                            For j As Integer = 4 To i Step -1
                                                iLeaderValue(j + 1, iStat, 0) = iLeaderValue(j, iStat, 0)
                                                iLeaderValue(j + 1, iStat, 1) = iLeaderValue(j, iStat, 1)
                                            Next
                                            iLeaderValue(i, iStat, 0) = iValue
                                            iLeaderValue(i, iStat, 1) = iPlayer
                                            Exit For
                                        End If
                                    Next
                                End If
                        End Select
                    End If
                End If
            Next
        Next

        For i As Integer = 1 To 18
            Dim Leader As New Border
            Select Case i
                Case 1 To 6
                    Grid.SetRow(Leader, 1)
                Case 7 To 12
                    Grid.SetRow(Leader, 2)
                Case Else
                    Grid.SetRow(Leader, 3)
            End Select
            Grid.SetColumn(Leader, i - 1)
            If i > 6 Then Grid.SetColumn(Leader, i - 7)
            If i > 12 Then Grid.SetColumn(Leader, i - 13)

            Leader.Margin = New Thickness(GetThickness(4), 0, GetThickness(8), 0)
            Leader.HorizontalAlignment = HorizontalAlignment.Stretch
            glSeasonW.g_EncLeaders.Children.Add(Leader)

            Dim InnLeader As New Grid
            Leader.Child = InnLeader
            SetGrid(InnLeader, 9, 5, glSeasonW.ActualHeight / 32, "133322")

            ' The order of the labels must match both the pitching index string and the Select
            ' Case ranges below; adding or reordering a stat means changing all three together.
            Dim A() As String = Split("WINS*W-L%*STRIKEOUTS*ERA*WHIP*K/BB*K/9*BB/9*H/9*SAVES*HR*BB*IP*GS*CG*SHO*BF*L", "*")
            Dim ES As c_EncStats = glEncStatsP_P(iLeaderValue(1, i, 1)) 'high
            Dim BF() As String = Split(fGetBestFranchise(ES.UID), ":")

            Dim p As Image = GetEncPPic(ES.UID, Val(BF(0)), 1, 0, 4, 2)
            InnLeader.Children.Add(p)
            InnLeader.Children.Add(AddSummaryBorder(A(i - 1), 0, 99))
            AddGridTB(InnLeader, glEncUID(ES.UID).cName, Brushes.Black, 1, 2, "CB", 16, 1, 99, "", "")
            AddGridTB(InnLeader, glEncUID(ES.UID).sName, Brushes.Black, 2, 2, "CB", 16, 1, 99, "", "")

            Dim Value As Single = ES.ReplayStats(Val(Mid("000217032223242627091415100507082101", 1 + (i - 1) * 2, 2)))

            Select Case i
                Case 2
                    ' W-L% is stored as a fraction and shown as a percentage with one decimal:
                    ' 0.625 displays as "62.5".
                    AddGridTB(InnLeader, Format(Value * 100, "###.0"), Brushes.Black, 3, 2, "CB", 20, 2, 99, "", "")
                Case 4 To 9
                    AddGridTB(InnLeader, Format(Value, "###0.00"), Brushes.Black, 3, 2, "CB", 20, 2, 99, "", "")
                Case 13
                    ' The IP value is split into whole units of three plus a remainder, and the
                    ' remainder is shown as the tenths digit: 301 gives Ct = 100 and J = 1,
                    ' displayed as "100.1".
                    Dim Ct As Integer = Int(Value / 3)
                    Dim J As Integer = (Value - (Ct * 3))
                    AddGridTB(InnLeader, Format(Ct + (J / 10), "###0.0"), Brushes.Black, 3, 2, "CB", 20, 2, 99, "", "")
                Case Else
                    AddGridTB(InnLeader, Format(Value, "###0"), Brushes.Black, 3, 2, "CB", 20, 2, 99, "", "")
            End Select
            AddFranchiseSummaryPlayerBorder(InnLeader, ES.UID, 1, 0, 4, 99)

            For j As Integer = 1 To 4
                Dim ES2 As c_EncStats = glEncStatsP_P(iLeaderValue(j + 1, i, 1))
                AddGridTB(InnLeader, j + 1 & ". ", Brushes.Black, 4 + j, 0, "R", 12, 1, 1, "", "")
                AddGridTB(InnLeader, GetEncUIDName(ES2.UID), Brushes.Black, 4 + j, 1, "L", 12, 1, 3, "", "")
                Dim Value2 As Single = ES2.ReplayStats(Val(Mid("000217032223242627091415100507082101", 1 + (i - 1) * 2, 2)))
                Select Case i
                    Case 2
                        AddGridTB(InnLeader, Format(Value2 * 100, "###.0"), Brushes.Black, 4 + j, 4, "RB", 12, 1, 99, "", "")
                    Case 4 To 9
                        ' Runner-up rate stats use "###.00", so a value below 1 loses its leading
                        ' zero (0.95 shows as ".95"), whereas the leader's "###0.00" shows "0.95".
                        AddGridTB(InnLeader, Format(Value2, "###.00"), Brushes.Black, 4 + j, 4, "RB", 12, 1, 99, "", "")
                    Case 13
                        Dim Ct As Integer = Int(Value2 / 3)
                        Dim J2 As Integer = (Value2 - (Ct * 3))
                        AddGridTB(InnLeader, Format(Ct + (J2 / 10), "###0.0"), Brushes.Black, 4 + j, 4, "RB", 12, 1, 99, "", "")
                    Case Else
                        AddGridTB(InnLeader, Format(Value2, "###0"), Brushes.Black, 4 + j, 4, "RB", 12, 1, 99, "", "")
                End Select
                AddLeaderBorder(InnLeader, ES2.UID, 4 + j, 0, 4, 99)
            Next

        Next

    End Sub

    ''' <summary>
    ''' Season pitching board: the same ranking and layout as career pitching, but over
    ''' single-season rows in glEncStatsPY_P, using the season innings limits, with each player's
    ''' year shown beside the value.
    ''' </summary>
    Public Sub ShowLeadersSeasonPitching()

        SetNewLeaders()

        AddGridTBNew(glSeasonW.g_EncLeaders, glData.Encname + " Season Pitching Leaders", Brushes.Black, 0, 0, "CBF", 20, 1, 99, "", "")

        Dim iLeaderValue(5, 18, 1) As Single
        For iStat = 1 To 18
            For iPlayer As Integer = 1 To glEncStatsPY_P.Count - 1
                Dim ES As c_EncStats = glEncStatsPY_P(iPlayer)
                ' Season rows are the ones with Year above 0. Franchise, Team and Pitcher must
                ' still be 0, so only one kind of season row is ranked, and one player can hold
                ' several of the top five spots through different years.
                If ES.Year > 0 And ES.Franchise = 0 And ES.Team = 0 And ES.Pitcher = 0 Then
                    Dim Q1 As Boolean = True
                    If ES.bPlayoff <> glEncyclopedia.Playoff Then Q1 = False
                    ' The season limits (the S-suffixed fields) replace the career ones, again
                    ' chosen by the playoff mode.
                    Dim Limit As Integer = glEncyclopedia.IPQualSR
                    If glEncyclopedia.Playoff = True Then Limit = glEncyclopedia.IPQualSP
                    Select Case iStat
                        Case 2, 4 To 9
                            If ES.ReplayStats(10) / 3 < Limit Then Q1 = False
                    End Select
                    If Q1 = True Then
                        Dim iValue As Single = ES.ReplayStats(Val(Mid("000217032223242627091415100507082101", 1 + (iStat - 1) * 2, 2)))
                        Select Case iStat
                            Case 4, 5, 8, 9
                                If iValue < iLeaderValue(5, iStat, 0) Or iLeaderValue(5, iStat, 1) = 0 Then
                                    For i As Integer = 1 To 5
                                        If iValue < iLeaderValue(i, iStat, 0) Or iLeaderValue(i, iStat, 1) = 0 Then
                                            For j As Integer = 4 To i Step -1
                                                iLeaderValue(j + 1, iStat, 0) = iLeaderValue(j, iStat, 0)
                                                iLeaderValue(j + 1, iStat, 1) = iLeaderValue(j, iStat, 1)
                                            Next
                                            iLeaderValue(i, iStat, 0) = iValue
                                            iLeaderValue(i, iStat, 1) = iPlayer
                                            Exit For
                                        End If
                                    Next
                                End If
                            Case Else
                                If iValue > iLeaderValue(5, iStat, 0) Then
                                    For i As Integer = 1 To 5
                                        If iValue > iLeaderValue(i, iStat, 0) Then
                                            For j As Integer = 4 To i Step -1
                                                iLeaderValue(j + 1, iStat, 0) = iLeaderValue(j, iStat, 0)
                                                iLeaderValue(j + 1, iStat, 1) = iLeaderValue(j, iStat, 1)
                                            Next
                                            iLeaderValue(i, iStat, 0) = iValue
                                            iLeaderValue(i, iStat, 1) = iPlayer
                                            Exit For
                                        End If
                                    Next
                                End If
                        End Select
                    End If
                End If
            Next
        Next

        For i As Integer = 1 To 18
            Dim Leader As New Border
            Select Case i
                Case 1 To 6
                    Grid.SetRow(Leader, 1)
                Case 7 To 12
                    Grid.SetRow(Leader, 2)
                Case Else
                    Grid.SetRow(Leader, 3)
            End Select
            Grid.SetColumn(Leader, i - 1)
            If i > 6 Then Grid.SetColumn(Leader, i - 7)
            If i > 12 Then Grid.SetColumn(Leader, i - 13)

            Leader.Margin = New Thickness(GetThickness(4), 0, GetThickness(8), 0)
            Leader.HorizontalAlignment = HorizontalAlignment.Stretch
            glSeasonW.g_EncLeaders.Children.Add(Leader)

            Dim InnLeader As New Grid
            Leader.Child = InnLeader
            SetGrid(InnLeader, 9, 5, glSeasonW.ActualHeight / 32, "133322")

            Dim A() As String = Split("WINS*W-L%*STRIKEOUTS*ERA*WHIP*K/BB*K/9*BB/9*H/9*SAVES*HR*BB*IP*GS*CG*SHO*BF*L", "*")
            Dim ES As c_EncStats = glEncStatsPY_P(iLeaderValue(1, i, 1)) 'high
            Dim BF() As String = Split(fGetBestFranchise(ES.UID), ":")

            Dim p As Image = GetEncPPic(ES.UID, Val(BF(0)), 1, 0, 4, 2)
            InnLeader.Children.Add(p)
            InnLeader.Children.Add(AddSummaryBorder(A(i - 1), 0, 99))
            AddGridTB(InnLeader, glEncUID(ES.UID).cName, Brushes.Black, 1, 2, "CB", 16, 1, 99, "", "")
            AddGridTB(InnLeader, glEncUID(ES.UID).sName, Brushes.Black, 2, 2, "CB", 16, 1, 99, "", "")
            ' Row 4 of the leader block shows the season year in parentheses, because the same
            ' player can lead with different years.
            AddGridTB(InnLeader, "(" & ES.Year & ")", Brushes.Black, 4, 2, "C", 16, 1, 99, "", "")

            Dim Value As Single = ES.ReplayStats(Val(Mid("000217032223242627091415100507082101", 1 + (i - 1) * 2, 2)))

            Select Case i
                Case 2
                    ' Unlike the career boards, the season leader value uses a row span of 1.
                    AddGridTB(InnLeader, Format(Value * 100, "###.0"), Brushes.Black, 3, 2, "CB", 20, 1, 99, "", "")
                Case 4 To 9
                    AddGridTB(InnLeader, Format(Value, "###0.00"), Brushes.Black, 3, 2, "CB", 20, 1, 99, "", "")
                Case 13
                    Dim Ct As Integer = Int(Value / 3)
                    Dim J As Integer = (Value - (Ct * 3))
                    AddGridTB(InnLeader, Format(Ct + (J / 10), "###0.0"), Brushes.Black, 3, 2, "CB", 20, 1, 99, "", "")
                Case Else
                    AddGridTB(InnLeader, Format(Value, "###0"), Brushes.Black, 3, 2, "CB", 20, 1, 99, "", "")
            End Select
            AddFranchiseSummaryPlayerBorder(InnLeader, ES.UID, 1, 0, 4, 99)

            For j As Integer = 1 To 4
                Dim ES2 As c_EncStats = glEncStatsPY_P(iLeaderValue(j + 1, i, 1))
                AddGridTB(InnLeader, j + 1 & ". ", Brushes.Black, 4 + j, 0, "R", 12, 1, 1, "", "")
                AddGridTB(InnLeader, GetEncUIDName(ES2.UID), Brushes.Black, 4 + j, 1, "L", 12, 1, 3, "", "")
                Dim Value2 As Single = ES2.ReplayStats(Val(Mid("000217032223242627091415100507082101", 1 + (i - 1) * 2, 2)))
                Select Case i
                    Case 2
                        AddGridTB(InnLeader, Format(Value2 * 100, "###.0"), Brushes.Black, 4 + j, 4, "RB", 12, 1, 99, "", "")
                    Case 4 To 9
                        AddGridTB(InnLeader, Format(Value2, "###.00"), Brushes.Black, 4 + j, 4, "RB", 12, 1, 99, "", "")
                    Case 13
                        Dim Ct As Integer = Int(Value2 / 3)
                        Dim J2 As Integer = (Value2 - (Ct * 3))
                        AddGridTB(InnLeader, Format(Ct + (J2 / 10), "###0.0"), Brushes.Black, 4 + j, 4, "RB", 12, 1, 99, "", "")
                    Case Else
                        AddGridTB(InnLeader, Format(Value2, "###0"), Brushes.Black, 4 + j, 4, "RB", 12, 1, 99, "", "")
                End Select
                ' Column 3 of each runner-up row carries that entry's year, so two rows for the
                ' same player can be told apart.
                AddGridTB(InnLeader, "(" & ES2.Year & ")", Brushes.Black, 4 + j, 3, "C", 12, 1, 99, "", "")
                AddLeaderBorder(InnLeader, ES2.UID, 4 + j, 0, 4, 99)
            Next

        Next

    End Sub

    ''' <summary>
    ''' Season batting board: ranks single-season batting rows from glEncStatsPY_B with the season
    ''' plate-appearance limits, all stats highest-first, and shows each entry's year.
    ''' </summary>
    Public Sub ShowLeadersSeasonBatting()

        SetNewLeaders()

        AddGridTBNew(glSeasonW.g_EncLeaders, glData.Encname + " Season Batting Leaders", Brushes.Black, 0, 0, "CBF", 20, 1, 99, "", "")

        Dim iLeaderValue(5, 18, 1) As Single
        For iStat = 1 To 18
            For iPlayer As Integer = 1 To glEncStatsPY_B.Count - 1
                Dim ES As c_EncStats = glEncStatsPY_B(iPlayer)
                If ES.Year > 0 And ES.Franchise = 0 And ES.Team = 0 And ES.Pitcher = 0 Then
                    Dim Q1 As Boolean = True
                    If ES.bPlayoff <> glEncyclopedia.Playoff Then Q1 = False
                    Dim Limit As Integer = glEncyclopedia.PAQualSR
                    If glEncyclopedia.Playoff = True Then Limit = glEncyclopedia.PAQualSP
                    Select Case iStat
                        Case 1, 4 To 6
                            ' ReplayStats(1) is the value checked against the plate-appearance
                            ' limit, the same index the career batting board uses.
                            If ES.ReplayStats(1) < Limit Then Q1 = False
                    End Select
                    If Q1 = True Then
                        Dim iValue As Single = ES.ReplayStats(Val(Mid("130708141516030417050623091012111820", 1 + (iStat - 1) * 2, 2)))
                        If iValue > iLeaderValue(5, iStat, 0) Then
                            For i As Integer = 1 To 5
                                If iValue > iLeaderValue(i, iStat, 0) Then
                                    For j As Integer = 4 To i Step -1
                                        iLeaderValue(j + 1, iStat, 0) = iLeaderValue(j, iStat, 0)
                                        iLeaderValue(j + 1, iStat, 1) = iLeaderValue(j, iStat, 1)
                                    Next
                                    iLeaderValue(i, iStat, 0) = iValue
                                    iLeaderValue(i, iStat, 1) = iPlayer
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        Next

        For i As Integer = 1 To 18
            Dim Leader As New Border
            Select Case i
                Case 1 To 6
                    Grid.SetRow(Leader, 1)
                Case 7 To 12
                    Grid.SetRow(Leader, 2)
                Case Else
                    Grid.SetRow(Leader, 3)
            End Select
            Grid.SetColumn(Leader, i - 1)
            If i > 6 Then Grid.SetColumn(Leader, i - 7)
            If i > 12 Then Grid.SetColumn(Leader, i - 13)

            Leader.Margin = New Thickness(GetThickness(4), 0, GetThickness(8), 0)
            Leader.HorizontalAlignment = HorizontalAlignment.Stretch
            glSeasonW.g_EncLeaders.Children.Add(Leader)

            Dim InnLeader As New Grid
            Leader.Child = InnLeader
            ' This board passes a different column string ("13223") to SetGrid than the other
            ' three boards do, so the inner boxes here are laid out with their own column
            ' proportions.
            SetGrid(InnLeader, 9, 5, glSeasonW.ActualHeight / 32, "13223")

            Dim A() As String = Split("BATTING AVG*HOME RUNS*RBI*OBP*SLG*OPS*RUNS*HITS*TB*DOUBLES*TRIPLES*RUNS CREATED*STOLEN BASES*CAUGHT STEALING*STRIKEOUTS*BASE ON BALLS*GIDP*SACRIFICE HITS", "*")
            Dim ES As c_EncStats = glEncStatsPY_B(iLeaderValue(1, i, 1)) 'high
            Dim BF() As String = Split(fGetBestFranchise(ES.UID), ":")
            If i = 17 Then
                i = 17
            End If
            Dim p As Image = GetEncPPic(ES.UID, Val(BF(0)), 1, 0, 4, 2)
            InnLeader.Children.Add(p)
            InnLeader.Children.Add(AddSummaryBorder(A(i - 1), 0, 99))
            AddGridTB(InnLeader, glEncUID(ES.UID).cName, Brushes.Black, 1, 2, "CB", 16, 1, 99, "", "")
            AddGridTB(InnLeader, glEncUID(ES.UID).sName, Brushes.Black, 2, 2, "CB", 16, 1, 99, "", "")
            AddGridTB(InnLeader, "(" & ES.Year & ")", Brushes.Black, 4, 2, "C", 16, 1, 99, "", "")

            ' Ranking and display read the same pair from the batting index string, so the value
            ' shown always matches the ranked stat i.
            Dim Value As Single = ES.ReplayStats(Val(Mid("130708141516030417050623091012111820", 1 + (i - 1) * 2, 2)))
            Select Case i
                Case 1, 4 To 6
                    AddGridTB(InnLeader, Format(Value, "###.000"), Brushes.Black, 3, 2, "CB", 20, 1, 99, "", "")
                Case Else
                    AddGridTB(InnLeader, Format(Value, "###0"), Brushes.Black, 3, 2, "CB", 20, 1, 99, "", "")
            End Select
            AddFranchiseSummaryPlayerBorder(InnLeader, ES.UID, 1, 0, 4, 99)

            For j As Integer = 1 To 4
                Dim ES2 As c_EncStats = glEncStatsPY_B(iLeaderValue(j + 1, i, 1))
                AddGridTB(InnLeader, j + 1 & ". ", Brushes.Black, 4 + j, 0, "R", 12, 1, 1, "", "")
                AddGridTB(InnLeader, GetEncUIDName(ES2.UID), Brushes.Black, 4 + j, 1, "L", 12, 1, 3, "", "")
                Dim Value2 As Single = ES2.ReplayStats(Val(Mid("130708141516030417050623091012111820", 1 + (i - 1) * 2, 2)))
                Select Case i
                    Case 1, 4 To 6
                        AddGridTB(InnLeader, Format(Value2, "###.000"), Brushes.Black, 4 + j, 4, "RB", 12, 1, 99, "", "")
                    Case Else
                        AddGridTB(InnLeader, Format(Value2, "###0"), Brushes.Black, 4 + j, 4, "RB", 12, 1, 99, "", "")
                End Select
                AddGridTB(InnLeader, "(" & ES2.Year & ")", Brushes.Black, 4 + j, 3, "C", 12, 1, 99, "", "")
                AddLeaderBorder(InnLeader, ES2.UID, 4 + j, 0, 4, 99)
            Next

        Next

    End Sub

    ''' <summary>
    ''' Adds an invisible, clickable Border over a range of cells in g. It spans RowSpan rows from
    ''' Row and ColSpan columns from Col, and carries the player UID in its Tag for
    ''' LeaderPlayer_Click.
    ''' </summary>
    Sub AddLeaderBorder(ByVal g As Grid, ByVal UID As Integer, ByVal Row As Integer, ByVal Col As Integer, ByVal RowSpan As Integer, ByVal ColSpan As Integer)
        Dim bc As New Border

        ' A Transparent brush, unlike no background at all, still takes part in WPF hit testing,
        ' so the empty-looking overlay receives mouse presses.
        bc.Background = Brushes.Transparent
        bc.VerticalAlignment = VerticalAlignment.Stretch
        bc.HorizontalAlignment = HorizontalAlignment.Stretch
        Grid.SetRow(bc, Row)
        Grid.SetColumn(bc, Col)
        Grid.SetColumnSpan(bc, ColSpan)
        Grid.SetRowSpan(bc, RowSpan)
        ' MouseDown rather than a click event is used because Border has no Click event; any mouse
        ' button press opens the player.
        AddHandler bc.MouseDown, AddressOf LeaderPlayer_Click
        ' The UID is boxed into Tag; the handler recovers it with Val, so the Tag must stay
        ' something that converts to a number.
        bc.Tag = UID
        bc.Cursor = Cursors.Hand
        g.Children.Add(bc)
    End Sub

    ''' <summary>
    ''' Opens the player detail view for the overlay that was pressed.
    ''' </summary>
    Public Sub LeaderPlayer_Click(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)

        ' The event is marked handled before the block check, so even a blocked press does not
        ' bubble up to parent elements.
        e.Handled = True
        ' When fBlock returns True the press is ignored, and the current player selection is left
        ' as it was.
        If fBlock() Then Return
        ' The sender is cast to FrameworkElement to read its Tag. This handler is only attached to
        ' the Borders made in AddLeaderBorder, whose Tag holds the UID.
        glEncData.PlayerID = Val(CType(sender, FrameworkElement).Tag)
        ' glEncData.PlayerID must be set before ShowPlayerDetailVeryNew runs, because that call
        ' receives no player argument here.
        ShowPlayerDetailVeryNew(True)

    End Sub

End Module
