' Works out where the tying and winning runs stand and makes the newer computer pinch-hit
' decision. fWhereTyingRun and fWhereWinningRun add runners from third base down to the batter
' until the count levels the score or puts the batting team one run up. AI_PinchHitV4_New first
' hands a pitcher in the pitcher slot to fAI_PinchHit_Pitcher_V4, applies never-pull filters to
' other batters, then matches rows of glAIPHSituations on inning, score range and band. The chosen
' category and the tying-run base give an iIP value for AI_Get_Pinch_Hitter_V4. When
' glData.Scenario is set the chartbook panel is cleared and each outcome is written to it.
Imports System.Windows

Module AI_V4_Pinch_Hit_Reg

    ''' <summary>
    ''' Returns 3, 2 or 1 for the base holding the tying run, 0 for the batter, or -1 when tied,
    ''' leading or too far behind. E.g. down 2 with runners on third and second: third gives 1 - 2 =
    ''' -1, second gives 2 - 2 = 0, so 2. Down 5 with the bases loaded never reaches 0, so -1.
    ''' </summary>
    Public Function fWhereTyingRun() As Integer

        fWhereTyingRun = -1

        Dim iDiff As Integer
        Dim iRunners As Integer

        iDiff = 0
        iDiff = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score
        If iDiff = 0 Then
            Exit Function
        End If

        iRunners = 0
        If glGame(glData.RTSGame).Bases(3) > 0 Then
            iRunners = iRunners + 1
        End If
        If iRunners + iDiff = 0 Then
            fWhereTyingRun = 3
        End If

        If fWhereTyingRun = -1 Then
            If glGame(glData.RTSGame).Bases(2) > 0 Then
                iRunners = iRunners + 1
            End If
            If iRunners + iDiff = 0 Then
                fWhereTyingRun = 2
            End If
        End If

        If fWhereTyingRun = -1 Then
            If glGame(glData.RTSGame).Bases(1) > 0 Then
                iRunners = iRunners + 1
            End If
            If iRunners + iDiff = 0 Then
                fWhereTyingRun = 1
            End If
        End If

        If fWhereTyingRun = -1 Then
            iRunners = iRunners + 1

            If iRunners + iDiff = 0 Then
                fWhereTyingRun = 0
            End If

        End If

    End Function

    ''' <summary>
    ''' Counts only second and third base, so the result is 0 to 2.
    ''' </summary>
    Public Function fRISP() As Integer

        fRISP = 0
        If glGame(glData.RTSGame).Bases(3) > 0 Then
            fRISP = fRISP + 1
        End If
        If glGame(glData.RTSGame).Bases(2) > 0 Then
            fRISP = fRISP + 1
        End If

    End Function

    ''' <summary>
    ''' Like fWhereTyingRun but looks for runners plus margin equal to 1, returning -1 only when
    ''' leading or too far back. Tied with the bases empty puts the winning run at the batter (0);
    ''' down 1 with runners on third and first gives 0 at third and 1 at first, so 1.
    ''' </summary>
    Public Function fWhereWinningRun() As Integer

        fWhereWinningRun = -1

        Dim iDiff As Integer
        Dim iRunners As Integer

        iDiff = 0
        iDiff = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score
        If iDiff > 0 Then
            Exit Function
        End If

        iRunners = 0

        If glGame(glData.RTSGame).Bases(3) > 0 Then
            iRunners = iRunners + 1
        End If
        If iRunners + iDiff = 1 Then
            fWhereWinningRun = 3
        End If

        If fWhereWinningRun = -1 Then
            If glGame(glData.RTSGame).Bases(2) > 0 Then
                iRunners = iRunners + 1
            End If
            If iRunners + iDiff = 1 Then
                fWhereWinningRun = 2
            End If
        End If

        If fWhereWinningRun = -1 Then
            If glGame(glData.RTSGame).Bases(1) > 0 Then
                iRunners = iRunners + 1
            End If
            If iRunners + iDiff = 1 Then
                fWhereWinningRun = 1
            End If
        End If

        If fWhereWinningRun = -1 Then

            'Any Runners
            iRunners = iRunners + 1
            If iRunners + iDiff = 1 Then
                fWhereWinningRun = 0
            End If

        End If

    End Function

    Public Sub AI_PinchHitV4_New()

        ' The original value is kept apart from bAP because bAP is overwritten below, while
        ' AI_Get_Pinch_Hitter_V4 still receives whether the batter is gone.
        Dim BatterGone As Boolean = fBatterGone()
        Dim bAP As Boolean = BatterGone
        Dim iit As Integer = 3
        Dim iIP As Integer = 0
        Dim btct As Boolean = False
        ' Compared against each situation row's Band; rows whose Band is below this value are
        ' skipped.
        Dim icb As Integer = AI_V4_Pinch_Hit_Reg_Selection.fGetBand()
        Dim bDonePitcher As Boolean = False

        If glData.Scenario Then
            glSeasonW.bdr_matchup.Visibility = Visibility.Hidden
            glSeasonW.sv_Chartbook.Visibility = Visibility.Visible
            glSeasonW.stk_Chartbook.Children.Clear()
        End If

        ' For a pitcher with POS 1 in the pitcher slot, bAP comes from the pitcher routine and
        ' bDonePitcher then skips the never-pull filters and stops situation rows from switching
        ' bAP on, though they can still change iit.
        If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot Then

            Dim j As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)

            If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(j).Field.POS = 1 Then

                bAP = AI_V4_Pitcher_PH.fAI_PinchHit_Pitcher_V4()
                bDonePitcher = True

                ' Kept only as a record of SitDownPitcher for the batting side.
                btct = glGame(glData.RTSGame).SitDownPitcher(glGame(glData.RTSGame).Bat)

                If glGame(glData.RTSGame).SitDownPitcher(glGame(glData.RTSGame).Bat) = True And bAP = False Then

                    bAP = False
                    'EXIT OUT AND DO REGULAR

                End If

                'Correction 3.9.5.1 If we had a "skip PH" setting in, is total BS
                'Need to remember they never should have skipped and only pinch hit for the pitche rin the 1st 3 innings of a game

                If bAP = True Then
                    bAP = True
                    If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp = 1 Then
                        If glGA(glData.RTSGame).inn_2020 < 4 Then
                            bAP = True
                        End If
                    End If
                End If

            End If

        End If

        Dim iInn As Integer
        Dim iOuts As Integer
        Dim iTR As Integer
        Dim iL As Integer
        Dim iDiff As Integer

        ' The filters run only when no pinch hitter is decided yet, so a departed batter skips
        ' them and is always replaced.
        If bAP = False And bDonePitcher = False Then

            Select Case fGetPitcherHand_New(0)

                Case eHand.Left
                    If glBattersDB(fGetBatter(glGame(glData.RTSGame).Bat).ID).Profile.NoSub(2) = 1 Then
                        If glData.Scenario Then
                            ChartBookStraight("Batter is NEVER pulled against a RHP")
                        End If
                        Exit Sub
                    End If

                Case eHand.Right
                    If glBattersDB(fGetBatter(glGame(glData.RTSGame).Bat).ID).Profile.NoSub(1) = 1 Then
                        If glData.Scenario Then
                            ChartBookStraight("Batter is NEVER pulled against a LHP")
                        End If
                        Exit Sub
                    End If

            End Select

            iL = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)
            ' The sum of AB, BB, HBP, sH and sF at index 0 is the batter's plate appearances; a
            ' batter with none is kept in.
            If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(iL).AB(0) +
                glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(iL).BB(0) +
                glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(iL).HBP(0) +
                glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(iL).sH(0) +
                glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(iL).sF(0) = 0 Then

                If glData.Scenario Then
                    ChartBookStraight("Batter is NEVER pulled with 0 PA")
                End If

                Exit Sub

            End If

            ' The Real_S(1) > 0 test keeps the division off a zero; a ratio above 4, e.g. 650 /
            ' 150 = 4.33, keeps the batter in.
            If glBattersDB(fGetBatter(glGame(glData.RTSGame).Bat).ID).Stats.Real_S(1) > 0 Then

                If (glBattersDB(fGetBatter(glGame(glData.RTSGame).Bat).ID).Stats.Real_S(18) / glBattersDB(fGetBatter(glGame(glData.RTSGame).Bat).ID).Stats.Real_S(1)) > 4 Then
                    If glData.Scenario Then ChartBookStraight("Batter is NEVER pulled with <4 PA/G")
                    Exit Sub
                End If

            End If

            ' A pending AutoPitch or any reroll flag keeps the batter in.
            If glGame(glData.RTSGame).AutoPitch > 0 Or glGame(glData.RTSGame).ReRoll_Col3 Or glGame(glData.RTSGame).ReRoll_Col4 Or glGame(glData.RTSGame).ReRoll_Col5 Then
                'We dont want to use a PH if an autopitc his coming up
                If glData.Scenario Then
                    ChartBookStraight("Batter is NEVER pulled Reroll / Autoplay coming up")
                End If
                Exit Sub
            End If
        End If

        iDiff = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score
        iInn = glGA(glData.RTSGame).inn_2020
        iOuts = glGame(glData.RTSGame).Outs
        ' Gives the category 1 choice below its base for the tying run.
        iTR = fWhereTyingRun()

        iit = 3

        ' Every matching row overwrites iit, so the last match in list order wins. Only requires
        ' the exact inning, otherwise the inning must be at least Inning, and rows with Inning 0
        ' are ignored. E.g. a row with Inning 8, Only False, Between -2 to 0 and Band 3 matches in
        ' inning 9, down 1, with a band of 2.
        For i = 0 To glAIPHSituations.Count - 1
            With glAIPHSituations(i)

                If .Inning > 0 Then

                    If (.Only And .Inning = iInn) Or (.Only = False And iInn >= .Inning) Then

                        If iDiff >= .Between1 And iDiff <= .Between2 Then

                            If Not icb > .Band Then

                                If bDonePitcher = False Then
                                    bAP = True
                                End If
                                iit = .Category

                            End If

                        End If

                    End If

                End If

            End With
        Next

        If iit = 0 Then
            iit = 0
        End If

        If bAP Then

            Select Case iit

                Case 1

                    ' A tying run at the batter or none to find gives 1 with fewer than two outs
                    ' and 2 with two; on first it gives 2, on second or third 3.
                    Select Case iTR

                        Case Is < 1
                            If iOuts < 2 Then
                                iIP = 1
                            Else
                                iIP = 2
                            End If

                        Case 1
                            iIP = 2

                        Case Else
                            iIP = 3

                    End Select

                Case 2, 3

                    iIP = 0

                    'A hit could move it to a nice RISP
                    If (Right(GetBaseString(), 1) = "1" Or Mid(GetBaseString(), 2, 1) = "1") AndAlso iOuts < 2 Then iIP = 3

                    'A hit and walk could tie the game
                    If iTR > 1 Then iIP = 3

                    'If we still don't have a value assigned, prefer a walk or hit (2) vs a HR (don't let the scenario to just hit a HR matter)
                    If iIP = 0 Then
                        If iOuts = 2 Then
                            iIP = 2
                        Else
                            iIP = 1
                        End If
                    End If

            End Select

            ' iit stays 3 when no row matched, and iIP stays 0 for any category other than 1, 2 or
            ' 3.
            AI_Get_Pinch_Hitter_V4(BatterGone, iit, iIP)

        Else
            If btct Then
                btct = True
            End If

            If glData.Scenario Then ChartBookStraight("No pinch Hitter needed")
        End If

    End Sub

End Module
