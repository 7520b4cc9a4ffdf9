' Decides, late in a game, whether the fielding team's AI makes a left/right matchup move: bring
' in a specialist for the current batter, bring one in for a run of upcoming batters, or
' intentionally walk the current batter. All three functions read shared global state in glGame
' and glGA, indexed by glData.RTSGame. Bat is the batting side and 1 - Bat is the fielding side.
' Each reads the fielding team's LRPriority, where 0 turns the logic off and higher values widen
' the accepted lead window and lower the wOBA bar. The substitution paths record
' glData.AILoogyReason and return GetBestV45Loogy's result, while the walk path hands its decision
' over through ForceIBB.
Imports System.Math

Module AI_V45_Pitcher_Loogy

    ''' <summary>
    ''' Single-batter matchup check: returns True only when every gate passes and GetBestV45Loogy
    ''' reports success, and returns False in every other case, including when LRPriority is 0.
    ''' </summary>
    Function AISubPitcher_V45_Loogy(ByVal iNeedP As Integer) As Boolean

        Dim iPH As Integer, iBest As Integer
        Dim fTemp As Single, fMyDiff As Single
        Dim iTemp As Integer, fBestAvg As Single, fBestOPS As Single
        Dim bCheck As Boolean, bOverride As Boolean
        Dim R As Integer, iBatID As Integer, iPos As Integer, PH As Integer
        Dim sBestTitle As String, iBase As Integer
        Dim fNewAdv As Single, iInn As Integer, iInning As Integer
        Dim iPtch As Integer, fNewSca As Single, sOpp As String, iOpp As Integer
        Dim sOut As String, iSc As Integer, iHR As Integer, iHits As Integer
        Dim iBest1 As Integer, iBest2 As Integer, sReason As String
        Dim iEq As Integer, sMyTeam As String, sCityTeam As String

        Dim iPHitter As Integer
        Dim PitchingHand As Integer
        Dim BattingHand As Integer
        Dim fForcePH As Boolean
        Dim iSub As Integer
        Dim fuPB As Single

        Dim lod = False

        Dim sLoVL As String
        Dim NewBat As Integer
        Dim iX As Integer


        Dim fOverTeamMin As Single
        Dim fOverTeamLast As Single

        Dim iTeamPH As Integer

        ' Both hands are read once here and reused for the wOBA split, the same-side test and the
        ' value passed to GetBestV45Loogy.
        PitchingHand = fGetPitcherHand_New(0)  'Pitching Hand
        BattingHand = fGetBatterHand() 'Batting Hand

        Dim sNeedP As String
        Dim iLead As Integer

        Dim iBatID2 As Integer

        Dim bRun As Boolean = False
        Dim bTrailRun As Boolean = False

        Dim iLDisPrior As Integer
        Dim fuPB2 As Single


        Dim iPitcher As Integer
        Dim fwOBA As Single
        Dim sWhyMatch As String
        Dim sReason2 As String

        ' The lead windows below test this negated fGetLead value, so its sign is the reverse of
        ' what fGetLead returns.
        iLead = -fGetLead()
        ' Priority comes from the fielding team (1 - Bat), because that side's AI makes the
        ' pitching change.
        iLDisPrior = glTeamsDB(1 - glGame(glData.RTSGame).Bat).LRPriority
        ' Lineup holds an index into BatStats for the current slot, and the next line turns it
        ' into the player id that the wOBA lookup expects.
        iBatID = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)
        iBatID = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(iBatID).id
        ' The batter's wOBA is split against the current pitcher's hand, so it measures this exact
        ' matchup.
        fwOBA = fGetwOBA_B(glGame(glData.RTSGame).Bat, iBatID, False, False, PitchingHand)


        ' Priority 0 opts the team out, and nothing further is computed.
        If iLDisPrior = 0 Then
            Return False
        Else

            ' Limits the move to the last innings: with NoInns of 9, only inn_2020 of 7 or more
            ' passes.
            If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 3 Then

                Select Case iLDisPrior

                    ' Priority 5 is the loosest setting. iLead may be -2 through 3, the tying or
                    ' winning run may be anywhere above -1 as fWhereTyingRun/fWhereWinningRun
                    ' report it, and wOBA of .300 is enough.
                    Case 5
                        If iLead > -3 And iLead < 4 Then
                            If fWhereTyingRun() > -1 Or fWhereWinningRun() > -1 Then
                                If fwOBA >= 0.3 Then
                                    sReason = "(Trail 2-, Lead -3, Tying/GoAhead at Plate, wOBA=" & fwOBA
                                    bRun = True
                                    ' The starter (PitcherUp 1) who is not tired stays in when the
                                    ' bases are empty ("000"), even though the situation
                                    ' qualified.
                                    If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp = 1 And fGetTired() = False Then
                                        If GetBaseString() = "000" Then bRun = False
                                    End If
                                End If
                            End If
                        End If

                    ' Priority 4 narrows iLead to -1 through 3, requires the run position above 0
                    ' instead of above -1, and raises the bar to .310.
                    Case 4
                        If iLead > -2 And iLead < 4 Then
                            If fWhereTyingRun() > 0 Or fWhereWinningRun() > 0 Then
                                If fwOBA >= 0.31 Then
                                    sReason = "(Trail 2-, Lead -3, Tying/GoAhead on base, wOBA=" & fwOBA
                                    bRun = True
                                    If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp = 1 And fGetTired() = False Then
                                        ' A fresh starter keeps pitching here unless fRISP reports
                                        ' a runner in scoring position.
                                        If fRISP() = 0 Then bRun = False
                                    End If
                                End If
                            End If
                        End If

                    ' Priorities 3, 2 and 1 keep tightening: iLead 0..3, 0..2 and 0..1, wOBA .320,
                    ' .330 and .340. A starter who is not tired is never replaced in these cases.
                    Case 3
                        If iLead > -1 And iLead < 4 Then
                            If fWhereTyingRun() > 0 Or fWhereWinningRun() > 0 Then
                                If fwOBA >= 0.32 Then
                                    sReason = "(Tie, Lead -3, Tying/GoAhead on base, wOBA=" & fwOBA
                                    bRun = True
                                    If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp = 1 And fGetTired() = False Then
                                        bRun = False
                                    End If
                                End If
                            End If
                        End If

                    Case 2
                        If iLead > -1 And iLead < 3 Then
                            ' Priorities 2 and 1 require the run position above 1, a stricter
                            ' condition than the above-0 test used by priorities 4 and 3.
                            If fWhereTyingRun() > 1 Or fWhereWinningRun() > 1 Then
                                If fwOBA >= 0.33 Then
                                    sReason = "(Tie, Lead -2, Tying/GoAhead ISP, wOBA=" & fwOBA
                                    bRun = True
                                    If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp = 1 And fGetTired() = False Then
                                        bRun = False
                                    End If
                                End If
                            End If
                        End If

                    Case 1
                        If iLead > -1 And iLead < 2 Then
                            If fWhereTyingRun() > 1 Or fWhereWinningRun() > 1 Then
                                If fwOBA >= 0.34 Then
                                    sReason = "(Tie, Lead -1, Tying/GoAhead ISP, wOBA=" & fwOBA
                                    bRun = True
                                    If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp = 1 And fGetTired() = False Then
                                        bRun = False
                                    End If
                                End If
                            End If
                        End If

                End Select

            End If

            ' Only an opposite-hand matchup justifies the change, so the move is cancelled when
            ' the pitcher already matches the batter or the batter's hand code is 3.
            If bRun Then
                'Do not sub in a Right Handed
                If PitchingHand = BattingHand Or BattingHand = 3 Then bRun = False   '10-17-21

            End If

            sReason2 = ""

            iPitcher = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).id

            If bRun Then 'Do not come in if IP=5.2, IP=6.2, IP=7.2
                ' When AI_V4_Pitcher_StartInn.fBoostedPitcher reports the current pitcher as
                ' boosted, the change is cancelled.
                If AI_V4_Pitcher_StartInn.fBoostedPitcher() Then
                    bRun = False
                End If
            End If

            'SO, IP=6.2,  IP=7.2
            'Exclude Closers
            If AI_V4_Pitcher_Stuff.fIsCloserInGame() Then
                ' This check runs whether or not bRun is set, so a closer in the game blocks the
                ' matchup move in every case.
                bRun = False
            End If

            If bRun Then

                ' The reason is stored before the call so that the chosen substitution can be
                ' reported with the situation that triggered it.
                glData.AILoogyReason = "Situation Critical L/R " & sReason
                ' False and True select the single-batter mode, in contrast to the multi-batter
                ' call in AISubPitcher_V45_LoogyLLL.
                Return GetBestV45Loogy(BattingHand, False, iNeedP, True)

            Else
                Return False
            End If


        End If

    End Function
    ''' <summary>
    ''' Decides whether to force an intentional walk so the pitcher can face a run of same-hand
    ''' hitters. A True result means ForceIBB has been set for the current batter.
    ''' </summary>
    Function fGetLoogyIBB() As Boolean

        Dim fNewwOBA As Single

        Dim iPitchingHand As Integer
        Dim iBattingHand As Integer
        Dim iHt As Integer
        Dim bOverallNot As Boolean
        Dim iPitcherUp As Integer


        iPitchingHand = fGetPitcherHand_New(0)  'Pitching Hand
        iBattingHand = fGetBatterHand() 'Batting Hand
        bOverallNot = False
        iHt = glGame(glData.RTSGame).Bat
        ' The priority is read from the fielding team, which is the side issuing the walk.
        Dim iHtLP As Integer = glTeamsDB(1 - iHt).LRPriority

        iPitcherUp = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
        Dim iPitchID As Integer = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(iPitcherUp).id
        'code will work perfect for future, just need a fBF for starter before here
        If fGetTired() Then Return False 'Closers might get in a JAM so no IBB
        ' A tired pitcher never gets an IBB through this path. For a starter, the path needs at
        ' least 3 batters left in the roster BF allowance: with BF 20 and fGetBF 18, 20 - 18 = 2 <
        ' 3, so the function returns False.
        If iPitcherUp = 1 Then
            Dim iMinea As Integer = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(iPitchID).BF
            If iMinea - fGetBF(iPitcherUp, 1 - glGame(glData.RTSGame).Bat) < 3 Then Return False 'Kept on. will use normal methods, JAM
            'returns, over time will play a dance of relievers
            'unless relievers fail
        Else
            ' A reliever's allowance is Relief plus the AddBF carried in the game stats, and the
            ' same 3-batter margin applies.
            Dim iReliever As Integer = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(iPitchID).Relief + glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(iPitcherUp).AddBF
            If iReliever - fGetBF(iPitcherUp, 1 - glGame(glData.RTSGame).Bat) < 3 Then Return False 'Kept on. will use normal methods, JAM
        End If

        'ok will play it INSIDE CHANCE NO MATCHUP
        Dim iLeadx = -fGetLead()
        ' Three batters (offsets 0..2) are summed normally, and four when priority is 1, which is
        ' why priority 1 has the much higher 1.32 threshold below.
        Dim iLDisEnd As Integer = 2
        If iHtLP = 1 Then iLDisEnd = 3

        Dim flwOBA As Single = 0
        ' The sum starts with the current batter. Slots wrap past 9: BatterUp 8 with offset 2
        ' gives 10, which becomes slot 1.
        For xo = 0 To iLDisEnd
            Dim iBatUp As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp + xo
            If iBatUp > 9 Then iBatUp = iBatUp - 9
            Dim iBatID As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(iBatUp)
            iBatID = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(iBatID).id
            flwOBA += fGetwOBA_B(iHt, iBatID, False, False, iPitchingHand)
        Next

        ' The same late-inning window as the substitution paths applies, so with NoInns of 9 this
        ' means inn_2020 of 7 or more.
        If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 3 Then

            Select Case iHtLP

                ' The wOBA thresholds apply to the sum, not to each batter: three hitters at .300
                ' total .900, which meets priority 5 when iLeadx is -3 through 5.
                Case 5 'guaranteed IBB situation in end
                    If iLeadx > -4 And iLeadx < 6 Then
                        If flwOBA >= 0.9 Then
                            bOverallNot = True
                        End If
                    End If
                Case 4
                    If iLeadx > -3 And iLeadx < 4 Then
                        If flwOBA >= 0.93 Then
                            bOverallNot = True
                        End If
                    End If

                Case 3
                    If iLeadx > -2 And iLeadx < 3 Then
                        If flwOBA >= 0.96 Then
                            bOverallNot = True
                        End If
                    End If

                Case 2
                    If iLeadx > -1 And iLeadx < 3 Then
                        If flwOBA >= 0.99 Then
                            bOverallNot = True
                        End If
                    End If
                Case 1
                    If iLeadx > -1 And iLeadx < 2 Then
                        ' 1.32 over four batters averages .330 each, so priority 1 stays the
                        ' strictest setting.
                        If flwOBA >= 1.32 Then 'keep on
                            bOverallNot = True
                        End If
                    End If
            End Select
        End If

        Dim lod As Boolean


        ' The flag is reset and rebuilt by the handedness test, so only situations passing both
        ' stages reach the walk decision.
        If bOverallNot = True Then

            bOverallNot = False
            ' The walk only makes sense when the current batter has the platoon edge, meaning
            ' their hand differs from the pitcher's.
            If iPitchingHand <> iBattingHand Then
                'its ok
                bOverallNot = True
                ' The next three batters (offsets 1..3, wrapped past 9) must all bat from the
                ' pitcher's side. Any mismatch, including a switch-hitter code, abandons the walk.
                For i = 1 To 3
                    Dim iBatUp As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp + i
                    If iBatUp > 9 Then iBatUp = iBatUp - 9
                    Dim iBatID As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(iBatUp)
                    iBatID = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(iBatID).id
                    Dim iBats As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(iBatID).Bats
                    If iBats <> iPitchingHand Then
                        bOverallNot = False
                        Exit For
                    End If


                Next
            End If


            If bOverallNot = True Then
                'take it from the top, is it a IBB Candidate

                Engine_Strategy_IBB.DoesAIIBB(True)
                ' DoesAIIBB(True) decides through ThisPBP.IBB. The flag is cleared here and turned
                ' into ForceIBB so that the walk is applied through the forced-IBB field rather
                ' than the play-by-play flag.
                If glGame(glData.RTSGame).ThisPBP.IBB = True Then
                    glGame(glData.RTSGame).ThisPBP.IBB = False
                    ' ForceIBB stores the current batter's UID from glUIDDB, so the walk is tied
                    ' to this specific player.
                    glGame(glData.RTSGame).ForceIBB = glUIDDB(fGetBatterUID()).UID 'type in the uid
                    Return True
                Else
                    Return False
                End If

            Else

                Return False
            End If
        Else


            Return False
        End If

    End Function


    ''' <summary>
    ''' Multi-batter version: brings in a specialist when the next several hitters, taken together,
    ''' are dangerous and none of them bats from the current pitcher's side.
    ''' </summary>
    Function AISubPitcher_V45_LoogyLLL(ByVal iNeedP As Integer) As Boolean

        Dim iPH As Integer, iBest As Integer, fTemp As Single, fMyDiff As Single
        Dim iTemp As Integer, fBestAvg As Single, fBestOPS As Single
        Dim bCheck As Boolean, bOverride As Boolean
        Dim R As Integer, iBatID As Integer, iPos As Integer, PH As Integer
        Dim sBestTitle As String, iBase As Integer
        Dim fNewAdv As Single, iInn As Integer, iInning As Integer
        Dim iPtch As Integer, fNewSca As Single, sOpp As String, iOpp As Integer
        Dim sOut As String, iSc As Integer, iHR As Integer, iHits As Integer
        Dim iBest1 As Integer, iBest2 As Integer, sReason As String
        Dim iEq As Integer, sMyTeam As String, sCityTeam As String

        Dim iPHitter As Integer
        Dim PitchingHand As Integer
        Dim BattingHand As Integer
        Dim fForcePH As Boolean
        Dim iSub As Integer
        Dim fuPB As Single

        Dim lod = False

        Dim sLoVL As String
        Dim NewBat As Integer
        Dim iX As Integer


        Dim fOverTeamMin As Single
        Dim fOverTeamLast As Single

        Dim iTeamPH As Integer
        Dim sNeedP As String
        Dim iLead As Integer

        Dim iBatID2 As Integer

        Dim bRun As Boolean = False
        Dim bTrailRun As Boolean = False

        Dim sWhyMatch As String
        Dim sReason2 As String

        Dim iLDisPrior As Integer
        Dim fuPB2 As Single

        Dim iPitcher As Integer
        Dim fwOBA As Single

        ' iHt is the batting side, and 1 - iHt below is the fielding team making the change.
        Dim iHt As Integer = glGame(glData.RTSGame).Bat

        ' This path never replaces the starter (PitcherUp 1), so only relievers can be swapped for
        ' the specialist.
        If glGame(glData.RTSGame).Team(1 - iHt).PitcherUp = 1 Then Return False

        PitchingHand = fGetPitcherHand_New(0)  'Pitching Hand
        BattingHand = fGetBatterHand() 'Batting Hand

        ' The negated lead and the fielding team's priority feed the same windows used by
        ' fGetLoogyIBB.
        iLead = -fGetLead()
        iLDisPrior = glTeamsDB(1 - iHt).LRPriority

        If iLDisPrior = 0 Then
            Return False
        End If

        'How many upcoming batters to look at
        Dim iLDisEnd As Integer = 2
        ' Priority 1 looks one batter further (four batters in all), matching its higher 1.32
        ' summed threshold.
        If iLDisPrior = 1 Then iLDisEnd = 3

        'Now get the wobas?
        Dim flwOBA As Single = 0
        Dim iBat As Integer
        ' The summed wOBA starts with the current batter and wraps the slot past 9. Each split is
        ' taken against the current pitcher's hand.
        For xo = 0 To iLDisEnd
            iBat = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp + xo
            If iBat > 9 Then iBat = iBat - 9
            iBatID = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(iBat)
            iBatID = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(iBatID).id
            flwOBA += fGetwOBA_B(iHt, iBatID, False, False, PitchingHand)
        Next

        sReason = ""

        ' The windows and thresholds mirror fGetLoogyIBB's: priority 5 accepts iLead -3..5 with a
        ' sum of .90, down to priority 1 with 0..1 and 1.32.
        If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 3 Then

            Select Case iLDisPrior

                Case 5
                    If iLead > -4 And iLead < 6 Then
                        If flwOBA >= 0.9 Then
                            bRun = True
                            sReason = "(Trail 3-, Lead -5, wOBA=" & flwOBA
                            If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp = 1 And fGetTired() = False Then
                                bRun = False
                            End If
                        End If
                    End If

                Case 4
                    If iLead > -3 And iLead < 4 Then
                        If flwOBA >= 0.93 Then
                            bRun = True
                            sReason = "(Trail 2-, Lead -3, wOBA=" & flwOBA
                            If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp = 1 And fGetTired() = False Then
                                bRun = False
                            End If
                        End If
                    End If

                Case 3
                    If iLead > -2 And iLead < 3 Then
                        If flwOBA >= 0.96 Then
                            bRun = True
                            sReason = "(Trail 1-, Lead -2, wOBA=" & flwOBA
                            If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp = 1 And fGetTired() = False Then
                                bRun = False
                            End If
                        End If
                    End If

                Case 2
                    If iLead > -1 And iLead < 3 Then
                        If flwOBA >= 0.99 Then
                            sReason = "(Tied, Lead -2, wOBA=" & flwOBA
                            bRun = True
                            If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp = 1 And fGetTired() = False Then
                                bRun = False
                            End If
                        End If
                    End If

                Case 1
                    If iLead > -1 And iLead < 2 Then
                        If flwOBA >= 1.32 Then
                            sReason = "(Tied, Lead -1, wOBA=" & flwOBA
                            bRun = True
                            If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp = 1 And fGetTired() = False Then
                                bRun = False
                            End If
                        End If
                    End If

            End Select

        End If

        ' Every batter in the same window is checked, and any one batting from the pitcher's own
        ' side cancels the move. A switch-hitter code (3) on the current batter also cancels it.
        Dim i2 As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp
        For ix = 0 To iLDisEnd
            Dim i22 As Integer = i2 + ix
            If i22 > 9 Then i22 = i22 - 9
            Dim i3 As Integer = glGame(glData.RTSGame).Team(iHt).Lineup(i22)
            i3 = glGA(glData.RTSGame).Team(iHt).BatStats(i3).id
            Dim i4 As Integer = glGame(glData.RTSGame).glTeam(iHt).BatRoster(i3).Bats
            If i4 = PitchingHand Or BattingHand = 3 Then bRun = False
        Next

        Dim iPitchID As Integer = glGA(glData.RTSGame).Team(1 - iHt).PitchStats(glGame(glData.RTSGame).Team(1 - iHt).PitcherUp).id

        ' A boosted pitcher, as fBoostedPitcher reports it, is left in place.
        If bRun Then 'Do not come in if IP=5.2, IP=6.2, IP=7.2
            If AI_V4_Pitcher_StartInn.fBoostedPitcher() Then
                bRun = False
            End If
        End If

        'SO, IP=6.2,  IP=7.2
        'Exclude Closers
        If AI_V4_Pitcher_Stuff.fIsCloserInGame() Then
            ' As in the single-batter path, a closer in the game blocks the move regardless of the
            ' situation.
            bRun = False
        End If

        'Does not go by matchup, rather gets a guy in the 6, etc
        If bRun Then
            glData.AILoogyReason = "Situation Critical LLL/RRR " & sReason
            ' True and False pass the multi-batter mode to GetBestV45Loogy, which is still keyed
            ' on the current batter's hand.
            Return GetBestV45Loogy(BattingHand, True, iNeedP, False)
        Else
            Return False
        End If

    End Function
End Module
