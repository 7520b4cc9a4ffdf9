''' <summary>
''' Picks late-inning matchup relievers for the fielding team and bench pinch hitters for the
''' batting team, working from the shared global game, roster and database tables. For relievers,
''' fLoogyTimeV3 gates on inning, closer, batter wOBA, fatigue and score. It then resets the
''' module's candidate arrays and fills them through AddLoogy, either from the team profile's listed
''' pitchers or from SetAILoogy's roster scan. Finally it asks fGetSituationLoogy whether the score
''' allows a move and returns the pick as a negated roster spot. For hitters, AI_Get_Pinch_Hitter
''' tries the profile ranking from fGetProfilePH; otherwise it weights bench batters by average,
''' platoon shifts, start-based workload and a season usage factor, picks one by sorting or by a
''' weighted draw, and applies the substitution. Candidate lists count from 1, with slot 0 left
''' unused.
''' </summary>
Module AI_Loogy

    'Advanced Loogy / PH Management

    Public Sub AddLoogy(ByVal sP As Integer, ByVal sHand As Integer, ByVal sT As Integer)

        'sT = Team Bat, we are calling this for the fielding team
        If Not glPitchersDB(glGame(glData.RTSGame).glTeam(sT).PitchRoster.Item(sP).id).Throws = sHand And Not glPitchersDB(glGame(glData.RTSGame).glTeam(sT).PitchRoster.Item(sP).id).Switch Then Exit Sub

        ' Adds roster spot sP of team sT to the candidate list only when the pitcher can relieve
        ' and is not already in the game. Once past the hand check he always gets a display line,
        ' if a slot is free.
        Dim sAdd As Boolean = True
        Dim sProfile As Boolean = glTeamsDB(glGA(glData.RTSGame).Team(sT).id).Profile.UseProfile
        Dim j As Integer
        Dim sText As String

        sText = ""
        With glGame(glData.RTSGame).glTeam(sT).PitchRoster.Item(sP)
            ' Prefix for the display line: Throws 1, 2 and 3 give "R: ", "L: " and "B: ". Any
            ' other value leaves the text without a prefix.
            Select Case .Throws
                Case 1
                    sText = "R: "
                Case 2
                    sText = "L: "
                Case 3
                    sText = "B: "
            End Select

            sText = sText & .cName & " " & .sName

            ' A rejected pitcher is still written to LoogyText with a marker but is not added to
            ' the pick list. fCanRelieve False appends " X-On B", an active pitcher appends " X-In
            ' Game", and both markers can appear together.
            If fCanRelieve(.id, sT) = False Then
                sAdd = False
                sText = sText & " X-On B"
            End If

            If glGame(glData.RTSGame).glTeam(sT).PitchRoster.Item(sP).InGame Then
                sAdd = False
                sText = sText & " X-In Game"
            End If

            ' Writes into the first of slots 0 to 10 that compares equal to an empty string (VB
            ' also treats Nothing as equal here). When all eleven slots are taken, the text is
            ' dropped without error.
            For j = 0 To 10
                If LoogyText(j) = "" Then
                    LoogyText(j) = sText
                    Exit For
                End If
            Next

            ' Each eligible pitcher grows the parallel arrays by one, so entry n (from 1) holds
            ' the roster spot and its fGetIP_New weight. fLoogyTimeV3 must reset the count and
            ' both arrays before the first call, or earlier candidates carry over.
            If sAdd Then
                mNOLoogys = mNOLoogys + 1
                ReDim Preserve mLoogy(mNOLoogys)
                ReDim Preserve mLoogyIP(mNOLoogys)
                mLoogy(mNOLoogys) = sP
                mLoogyIP(mNOLoogys) = fGetIP_New(glGame(glData.RTSGame).glTeam(sT).PitchRoster.Item(sP).id)
            End If
        End With

    End Sub


    ''' <summary>
    ''' Count of eligible candidates, and also the top index of mLoogy and mLoogyIP, whose slot 0
    ''' stays unused.
    ''' </summary>
    Private mNOLoogys As Integer
    ''' <summary>
    ''' Roster spots of eligible candidates, in the order AddLoogy accepted them; the profile path
    ''' picks entry 1.
    ''' </summary>
    Private mLoogy() As Integer
    ''' <summary>
    ''' Weights from fGetIP_New, parallel to mLoogy, used for the weighted draw.
    ''' </summary>
    Private mLoogyIP() As Integer
    Private mAdjust(3) As Integer

    ''' <summary>
    ''' Returns True only after inning NoInns - 3, and only when the absolute score margin is at
    ''' most 4. With NoInns = 9: inning 8 with a 3-run margin gives True. Inning 8 with a 5-run
    ''' margin passes the 6-run check but fails the final 4-run check. Inning 6 with any margin
    ''' lands in the no-adjustment case and stays False.
    ''' </summary>
    Public Function fGetSituationLoogy() As Boolean


        Dim sLead As Integer
        Dim sLoogy As Boolean = False

        ' The sign of fGetLead is ignored below; only the size of the margin counts.
        sLead = fGetLead()

        If glGA(glData.RTSGame).inn_2020 = glGA(glData.RTSGame).NoInns - 3 Then
            If Math.Abs(sLead) > 7 Then
                GoTo ExitRoutine
            End If
        End If
        If glGA(glData.RTSGame).inn_2020 = glGA(glData.RTSGame).NoInns - 2 Or glGA(glData.RTSGame).inn_2020 = glGA(glData.RTSGame).NoInns - 1 Then
            If Math.Abs(sLead) > 6 Then
                GoTo ExitRoutine
            End If
        End If
        If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 1 Then
            If Math.Abs(sLead) > 5 Then
                GoTo ExitRoutine
            End If
        End If

        ' Select Case takes the first matching case, so innings 1 through NoInns - 3 never set
        ' sLoogy.
        Select Case glGA(glData.RTSGame).inn_2020
            Case 1 To glGA(glData.RTSGame).NoInns - 3
                'no adjustment
            Case Else
                If Math.Abs(sLead) > 4 Then GoTo ExitRoutine
                sLoogy = True
        End Select

ExitRoutine:

        fGetSituationLoogy = sLoogy

    End Function

    ''' <summary>
    ''' Display lines built by AddLoogy, one per pitcher considered, including rejected ones with
    ''' their X markers; AddLoogy never clears them.
    ''' </summary>
    Public LoogyText() As String

    ''' <summary>
    ''' Linear search of roster spots 1 to Count - 1 for database id sPDB. Returns the first
    ''' matching spot, or 0 when none matches, which the caller treats as not found.
    ''' </summary>
    Public Function fConvertPitcherLoogy(ByVal sPDB As Integer, ByVal iT As Integer) As Integer

        Dim i As Integer
        Dim RetP As Integer

        'GET PLAYER ROSTER POSITION FROM DATABASE POSITION
        RetP = 0
        For i = 1 To glGame(glData.RTSGame).glTeam(iT).PitchRoster.Count - 1
            If glGame(glData.RTSGame).glTeam(iT).PitchRoster.Item(i).id = sPDB Then
                RetP = i
                Exit For
            End If
        Next

        Return RetP

    End Function


    ''' <summary>
    ''' Returns the negated roster spot of the chosen matchup reliever for the fielding team, or 0
    ''' when no change is made. iT is the batting team (the other side when BatT is True), and 1 -
    ''' iT is the fielding team. iInnAdd shifts the inning only in the early gate.
    ''' </summary>
    Public Function fLoogyTimeV3(ByVal iInnAdd As Integer, Optional ByVal BatT As Boolean = False) As Integer

        ' Called from Pitching Screen for the team Pitching.  If we are calling for a Pitching change 
        ' then we are looking at the opposing Bat with our pitchers

        Dim RetP As Integer

        Dim i As Integer
        Dim iBat As Integer
        Dim iBatID As Integer
        Dim iBatHand As Integer
        Dim rValue As Single
        Dim iT As Integer
        Dim iP As Integer
        Dim SitAdjust As Integer
        Dim iRandom As Integer

        iT = glGame(glData.RTSGame).Bat
        If BatT = True Then iT = 1 - glGame(glData.RTSGame).Bat


        RetP = 0

        If fIsCloserInGame() Then GoTo ExitRoutine
        ' With NoInns = 9 and iInnAdd = 0, inning 6 exits (6 < 7) and inning 7 onward continues.
        If glGA(glData.RTSGame).inn_2020 + iInnAdd < glGA(glData.RTSGame).NoInns - 2 Then GoTo ExitRoutine

        ' Resets the shared candidate state before AddLoogy appends to it.
        mNOLoogys = 0
        ReDim mLoogy(0)
        ReDim mLoogyIP(0)

        'GET BATTERS WOBA
        iBat = glGame(glData.RTSGame).Team(iT).Lineup(glGame(glData.RTSGame).Team(iT).BatterUp)
        iBatID = glGA(glData.RTSGame).Team(iT).BatStats.Item(iBat).id

        rValue = fGetwOBA_B(iT, iBatID, False, False, 0)

        ' A pitcher who is not tired is replaced only in a game within one run, and then the
        ' batter must clear a higher bar (0.36 instead of 0.34). Example: tied game, fresh
        ' pitcher, batter wOBA 0.35 exits; the same batter facing a tired pitcher continues.
        Dim rTarget As Single = 0.34
        If glGA(glData.RTSGame).Team(1 - iT).PitchStats.Item(glGame(glData.RTSGame).Team(1 - iT).PitcherUp).Tired = False Then
            If Math.Abs(fGetLead()) <= 1 Then
                rTarget = 0.36
            Else
                GoTo ExitRoutine
            End If
        End If
        If rValue <= rTarget Then GoTo ExitRoutine

        'IF WE ARE A FURSTRATED DISPLAY YOU ARE ONLY ALLOWED TO POTENTIALLY SUB BASED ON THE BATTERS HAND
        'IF WE ARE A COMPUTER TEAM WE ARE GOING IN SIMULATE FOR ALL PA SO WE CAN SUB FOR THE HAND NECESSARY
        iBatHand = glGame(glData.RTSGame).glTeam(iT).BatRoster.Item(iBatID).Bats
        ' Switch hitters (Bats = 3) exit here.
        If iBatHand = 3 Then GoTo ExitRoutine

        ' Profile teams offer only their six listed Loogy ids (0 to 5), each converted to a roster
        ' spot and skipped when 0 or absent. Other teams scan the whole staff in SetAILoogy.
        If glTeamsDB(glGA(glData.RTSGame).Team(1 - iT).id).Profile.UseProfile Then

            For i = 0 To 5
                iP = glTeamsDB(glGA(glData.RTSGame).Team(1 - iT).id).Loogy(i)
                If iP > 0 Then
                    iRandom = fConvertPitcherLoogy(iP, 1 - iT)
                    If iRandom > 0 Then Call AddLoogy(iRandom, iBatHand, 1 - iT)
                End If
            Next

        Else

            Call SetAILoogy(iBatHand, 1 - iT)

        End If

        If mNOLoogys > 0 Then
            If fGetSituationLoogy() Then
                ' Pitcher_Role 6 is set on the fielding team whenever a pick is made here.
                glGame(glData.RTSGame).glTeam(1 - iT).Pitcher_Role = 6
                ' Profile teams take the first accepted candidate, so the order of the profile
                ' list decides. Others use a weighted draw: with weights 30, 10 and 20 the total
                ' is 60, and fRand(60) is walked against running sums 30, 40 and 60. Each
                ' candidate covers the draws above the previous sum up to its own.
                If glTeamsDB(glGA(glData.RTSGame).Team(1 - iT).id).Profile.UseProfile Then
                    RetP = -mLoogy(1)
                Else
                    For i = 1 To mNOLoogys
                        SitAdjust = SitAdjust + mLoogyIP(i)
                    Next
                    iRandom = fRand(SitAdjust)
                    ' Resets the sum so the second pass rebuilds the same running totals the draw
                    ' was scaled to.
                    SitAdjust = 0
                    For i = 1 To mNOLoogys
                        SitAdjust = SitAdjust + mLoogyIP(i)
                        If iRandom <= SitAdjust Then
                            RetP = -mLoogy(i)
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

ExitRoutine:

        Return RetP

    End Function

    ''' <summary>
    ''' Scans roster spots 1 to Count - 1 of team iT and passes a pitcher to AddLoogy when he is not
    ''' the closer, throws sHand or is Switch, has RRLL above 0, Relief above 0 and below 3, and
    ''' Start of 0. AddLoogy then applies its own database-hand, relief and in-game checks.
    ''' </summary>
    Public Sub SetAILoogy(ByVal sHand As Integer, ByVal iT As Integer)

        'sT is the Team Fielding
        'If we are calling for a Pinch Hitter the sT will be the opposing Bat since we are always calling from the Fielding Pitchers perspective

        Dim i As Integer

        For i = 1 To glGame(glData.RTSGame).glTeam(iT).PitchRoster.Count - 1
            With glGame(glData.RTSGame).glTeam(iT).PitchRoster.Item(i)
                ' fAmICloser receives the roster spot, not a database id.
                If fAmICloser(i) = False Then
                    If .Throws = sHand Or .Switch Then
                        If .RRLL > 0 Then
                            If .Relief > 0 And .Start = 0 And .Relief < 3 Then
                                AddLoogy(i, sHand, iT)
                            End If
                        End If
                    End If
                End If
            End With
        Next

    End Sub

End Module

''' <summary>
''' AI_Get_Pinch_Hitter picks and applies a pinch hitter for the current batter of team Bat, or
''' leaves with no change. bForce lowers most bars: it bypasses the early quality check and the
''' usage gate, lets every bench bat qualify, and skips the handedness veto for the first candidate.
''' </summary>
Module AI_PH_Selection

    'Selection Of Pinch Hitter - Relief Pitchers are counted as Pinch Hitters here

    Public Sub AI_Get_Pinch_Hitter(ByVal bForce As Boolean, ByVal Pitcher As Boolean, ByVal [Type] As Integer)

        '    Type 0 - As Normal Type
        '         1 - We Need A Big One

        Dim iBatDB As c_BattersDB
        Dim i As Integer
        Dim RetB As Integer
        Dim x As Integer
        Dim Values(,) As Integer
        Dim ValuesS() As Single
        Dim Avgs() As Single
        Dim iTotal As Integer
        Dim iRand As Integer
        Dim TestAVG As Single
        Dim SLG As Single
        Dim TestSLG As Single
        Dim sForce As Boolean
        Dim sProfile As Boolean
        Dim BasesOn As Integer
        Dim iPAV As Integer
        Dim iPA As Integer
        Dim sAVG As Integer
        Dim iX As Integer
        Dim iBat As Integer
        Dim rAVG As Single
        Dim BattedYN As Boolean


        'GET BATTER OBJECT
        iBatDB = glBattersDB(fGetBatter(glGame(glData.RTSGame).Bat).MainID)

        'BATTER PLAYER ROSTER SPOT
        RetB = 0


        sForce = glSeasonOptions.Usage_Force
        sProfile = glTeamsDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).Profile.UseProfile


        ' A profile team's choice wins when fGetProfilePH finds one; a result of 0 falls through
        ' to the computed selection.
        If sProfile Then
            RetB = fGetProfilePH(bForce)
        End If

        If Pitcher = True And glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 1 And glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp = 1 Then Call Test_Output_Starter9PH()

        If RetB = 0 Then

            Dim NoGamesLeft As Integer
            NoGamesLeft = glSeasonOptions.Usage_Games
            If NoGamesLeft = 0 And glMiscDB.Playoff = False And glSeasonOptions.Exhibition = False Then NoGamesLeft = CInt(glTeamGamesDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).Games(0))

            ' Values rows 1 to x hold the roster spot (column 1) and weight (column 2) of each
            ' accepted candidate; row 0 and unfilled rows stay 0.
            ReDim Values(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster.Count - 1, 2)
            ReDim Avgs(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster.Count - 1)

            ' Baselines for the current batter: SLG from Real_S(21) and average from fGetBatAvgT,
            ' each shifted by the platoon adjustment for the matchup.
            TestSLG = iBatDB.Stats.Real_S(21) + fAdjustSLGLR(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster.Item(fGetBatterID()).ID)

            TestAVG = fGetBatAvgT(iBatDB.Stats) + fAdjustAvgLR(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster.Item(fGetBatterID()).ID)


            If Pitcher = True Then
                ' With Pitcher True and Real_S(2) under 30, both baselines drop to 0.1, so almost
                ' any bench bat clears the .020 margin.
                If iBatDB.Stats.Real_S(2) < 30 Then
                    TestAVG = 0.1
                    TestSLG = 0.1
                End If
            End If

            BasesOn = 0
            If glGame(glData.RTSGame).Bases(1) > 0 Then BasesOn = BasesOn + 1
            If glGame(glData.RTSGame).Bases(2) > 0 Then BasesOn = BasesOn + 1
            If glGame(glData.RTSGame).Bases(3) > 0 Then BasesOn = BasesOn + 1

            ' iPA is Real_T(1), rescaled to ScalePA when both ScalePA and Real_T(18) are positive.
            iPAV = CInt(iBatDB.Profile.ScalePA)
            iPA = CInt(iBatDB.Stats.Real_T(1))
            If iBatDB.Profile.ScalePA > 0 Then If iBatDB.Stats.Real_T(18) > 0 Then iPA = CInt(iPA / iBatDB.Stats.Real_T(18) * iBatDB.Profile.ScalePA)

            ' Without bForce, a good current batter keeps his spot: the sub exits when iPAV / iPA
            ' exceeds 4 (e.g. 500 / 100 = 5), average is at least .280, or SLG is at least .500.
            ' An iPA of 0 skips the whole test.
            If bForce = False Then
                If iPA > 0 Then If iPAV / iPA > 4 Or TestAVG >= 0.28 Or TestSLG >= 0.5 Then Exit Sub
            End If

            x = 0
            iTotal = 0

            ' Candidates are bench batters (InGame False) who are not pitchers.
            For i = 1 To glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster.Count - 1
                With glBattersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster.Item(i).MainID)
                    If glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster.Item(i).InGame = False Then
                        If .Pitcher = 0 Then
                            iBat = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatRosterID.Item(i)

                            iX = fGetPAStarts(iBat)

                            rAVG = fGetBatAvgT(.Stats) + fAdjustAvgLR(iBat)
                            SLG = .Stats.Real_S(21) + fAdjustSLGLR(iBat)
                            sAVG = fGetAVGames(iBat)


                            BattedYN = False


                            ' A candidate qualifies on average when he beats the baseline by more
                            ' than .020, e.g. .262 against .240. With two or more runners on and
                            ' either fGetLead below -1 or two outs, he must also match the
                            ' batter's SLG. The test that follows reads as BattedYN Or bForce Or
                            ' (Pitcher And TestAVG < .25), since And binds tighter than Or.
                            If rAVG > TestAVG + 0.02 Then
                                BattedYN = True
                                If BasesOn > 1 And (fGetLead() < -1 Or glGame(glData.RTSGame).Outs = 2) Then
                                    If SLG < TestSLG Then BattedYN = False ' Provide Enough Power Always
                                End If
                            End If


                            ' Batter has an average 20 pts > than the current batter, so lets bat him in his place
                            If BattedYN Or bForce Or Pitcher = True And TestAVG < 0.25 Then
                                ' Usage-aware weighting. The gate passes when fRand(sAVG) is at
                                ' most Real_T(1) times the whole-number ScalePA/Real_T(18) ratio,
                                ' or outright under Pitcher or bForce. Passing turns fGetPAStarts
                                ' into a figure per 100 available games and scales it by
                                ' fGetUsageFactor, with a cap of 999.
                                If glSeasonOptions.Usage_Force = False Then

                                    Dim iScale As Integer = 1
                                    If glBattersDB(iBat).Stats.Real_T(18) > 0 Then If glBattersDB(iBat).Profile.ScalePA > 0 Then iScale = CInt(glBattersDB(iBat).Profile.ScalePA / glBattersDB(iBat).Stats.Real_T(18))
                                    If fRand(sAVG) <= glBattersDB(iBat).Stats.Real_T(1) * iScale Or Pitcher = True Or bForce = True Then

                                        iX = CInt(Math.Round(iX / sAVG * 100, 0))
                                        ' A usage factor of 0.01 zeroes this candidate's weight,
                                        ' and other factors scale it. Only bForce can lift a 0
                                        ' back to 1.
                                        Dim rScale As Single = fGetUsageFactor(iBat, sForce)
                                        If rScale = 0.01F Then
                                            iX = 0
                                        Else
                                            iX = Convert.ToInt32(Math.Round(iX * rScale, 0))
                                        End If
                                        If bForce = True Then If iX = 0 Then iX = 1
                                        If iX > 999 Then iX = 999
                                    End If
                                Else
                                    ' With Usage_Force on, the weight is just the adjusted average
                                    ' times 100; .275 gives 27.5, which rounds to even as 28.
                                    iX = CInt(Math.Round(rAVG * 100, 0))
                                End If
                                ' Handedness veto, skipped only for the first candidate under
                                ' bForce. The weight becomes 0 when fGetPitcherHand_New for his
                                ' Bats returns 2 and the trimmed Matrix1(1, 2) is "R", or returns
                                ' 1 and it is "L".
                                If bForce = False Or x <> 0 Then
                                    If fGetPitcherHand_New(glBattersDB(iBat).Bats) = 2 Then
                                        If Trim(glBattersDB(iBat).Matrix1(1, 2)) = "R" Then iX = 0
                                    End If
                                    If fGetPitcherHand_New(glBattersDB(iBat).Bats) = 1 Then
                                        If Trim(glBattersDB(iBat).Matrix1(1, 2)) = "L" Then iX = 0
                                    End If
                                End If
                                ' Only positive weights are kept, so vetoed candidates and
                                ' non-positive fGetPAStarts results drop out.
                                If iX > 0 Then
                                    x += 1
                                    Values(x, 1) = i
                                    Values(x, 2) = iX
                                    Avgs(x) = rAVG
                                    iTotal += iX
                                End If
                            End If
                        End If
                    End If
                End With
            Next

            ' No positive weight means no substitution.
            If iTotal = 0 Then Exit Sub

            ' With Usage_Force, repeated passes swap neighbouring rows until the weights descend,
            ' then the top row is taken. Rows past x hold 0 and sink below every positive weight.
            If sForce = True Then

                Dim ci As Boolean = False
                Dim cx As Integer

                ' ORDER VALUES


                Do While ci = False

                    ci = True
                    For i = 1 To glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster.Count - 2
                        If Values(i, 2) < Values(i + 1, 2) Then
                            cx = Values(i, 2)
                            Values(i, 2) = Values(i + 1, 2)
                            Values(i + 1, 2) = cx

                            cx = Values(i, 1)
                            Values(i, 1) = Values(i + 1, 1)
                            Values(i + 1, 1) = cx

                            ci = False
                        End If
                    Next

                Loop
                RetB = Values(1, 1)
            Else

                ' Otherwise a weighted draw matches fRand(iTotal) against running sums of the
                ' weights, the same walk fLoogyTimeV3 uses for relievers.
                iRand = fRand(iTotal)
                iTotal = 0
                For i = 1 To x
                    iTotal += Values(i, 2)
                    If iRand <= iTotal Then
                        RetB = Values(i, 1)
                        Exit For
                    End If
                Next

            End If
        End If

        If RetB = 0 Then Exit Sub
        ' When Pitcher is False, a pinch hitter never bats in the pitcher's lineup slot unless
        ' bForce is set.
        If Pitcher = False Then If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot And bForce = False Then Exit Sub
        ' Pinch-hitting in the pitcher's slot sets Left and PHFor on the current pitcher's stats
        ' before the swap is applied.
        If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot Then
            glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats.Item(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).Left = True
            glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats.Item(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).PHFor = True
        End If
        Sub10(RetB)
        Call MakeActualSubs(glGame(glData.RTSGame).Bat)

        iBatDB = Nothing
    End Sub


    ''' <summary>
    ''' Scales a bench batter's pinch-hit weight by comparing his actual use with his expected pace.
    ''' It stays 1 before a quarter of the schedule is played or when he has no available past days.
    ''' It drops to 0.01 above 110% of the expected total and is forced back to 1 whenever
    ''' Usage_Force is on.
    ''' </summary>
    Public Function fGetUsageFactor(sBat As Integer, sCritical As Boolean) As Single

        Dim iGamesToPlay As Integer
        Dim iGoneThrough As Integer
        Dim iInInjList As Integer
        Dim i As Integer
        Dim k As Integer
        Dim m As Integer
        Dim iRealTime As Integer
        Dim rUF As Single
        Dim rGone As Single
        Dim iGamesInfuture As Integer
        Dim x As Integer
        Dim iPAexpected As Integer

        iGamesToPlay = glSeasonOptions.Usage_Games
        If iGamesToPlay = 0 And glMiscDB.Playoff = False And glSeasonOptions.Exhibition = False Then iGamesToPlay = CInt(glTeamGamesDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).Games(0))

        ' Games played so far is W + L + T from the batting team's standings.
        iGoneThrough = glStandingsDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).l + glStandingsDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).W + glStandingsDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).t
        iInInjList = 0

        ' Walks the schedule from 1 to Games(0): past days whose INJ(i, 0) is below 1 count into
        ' iInInjList, future ones into iGamesInfuture.
        For i = 1 To CInt(glTeamGamesDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).Games(0))
            If i <= iGoneThrough Then
                'Check Game Days Played, Not Games Played
                If glBattersDB(sBat).Profile.INJ(i, 0) < 1 Then iInInjList += 1
            Else

                'Check Game Days Played, Not Games Played
                If glBattersDB(sBat).Profile.INJ(i, 0) < 1 Then iGamesInfuture += 1

            End If
        Next

        ' IF AN IMPORTANT BATTER, CHECK AVG for AverageS
        m = 0
        k = 0
        ' Searches the six TeamBT entries (0 to 5) of the batter's UID for the batting team's id.
        ' The matching TeamBS gives stats index m; with no match, m and iRealTime stay 0.
        Do
            If glUIDDB(glBattersDB(sBat).UID).TeamBT(k) = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id Then
                m = glUIDDB(glBattersDB(sBat).UID).TeamBS(k)
                Exit Do
            End If
            k = k + 1
        Loop Until k > 5

        iRealTime = 0
        If m > 0 Then iRealTime = CInt(glPTStatsB(m).Data(25, 0, 0))

        x = CInt(glBattersDB(sBat).Profile.ScalePA)
        ' The expected total is ScalePA prorated to the games to play: 600 over 150 Games for a
        ' 162-game span gives 648. With no games to play it stays ScalePA.
        If iGamesToPlay > 0 Then x = CInt(Math.Round(x / glBattersDB(sBat).Games * iGamesToPlay, 0))
        iPAexpected = x

        rGone = iGoneThrough / CSng(glTeamGamesDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).Games(0))

        rUF = 1

        If iInInjList > 0 Then


            ' Cases are tried in order, so exactly 0.5 or 0.75 takes the earlier band. Example
            ' with 80 available past days, 160 in all and 600 expected: iRealTime 320 gives 4.0 >
            ' 3.75 and the lower factor (0.75 in the first band). iRealTime 300 gives 3.75, which
            ' is not greater, and the higher factor 1.25. Later bands widen this to 0.5/2 and
            ' 0.1/3.
            Select Case rGone
                Case 0.25 To 0.5
                    If iRealTime / iInInjList > iPAexpected / (iInInjList + iGamesInfuture) Then
                        rUF = 0.75
                    Else
                        rUF = 1.25
                    End If
                Case 0.5 To 0.75
                    If iRealTime / iInInjList > iPAexpected / (iInInjList + iGamesInfuture) Then
                        rUF = 0.5
                    Else
                        rUF = 2
                    End If
                Case 0.75 To 1
                    If iRealTime / iInInjList > iPAexpected / (iInInjList + iGamesInfuture) Then
                        rUF = 0.1
                    Else
                        rUF = 3
                    End If
            End Select

        End If

        ' Overrides any band: above 110% of expected, e.g. more than 660 against 600, the caller
        ' turns the 0.01 into a weight of 0.
        If iRealTime > (iPAexpected * 1.1) Then rUF = 0.01

        'Note This is obsolete and causes a non-use in Lefty/Righty PH Selection
        ' 0.01 Rating Get Ridded of - Returns as Regular PH
        ' 0.01 Value Used Only When Generating AVG OBP SLG
        ' - We Do Want Starters Enough PH Selection (Never Or Rarely Will
        ' They PH Unless Pitcher Bats 9th and I Set AI To Pinch Hit)

        'Not Use In Game Today
        If glSeasonOptions.Usage_Force = True Then rUF = 1

        fGetUsageFactor = rUF

    End Function


    ''' <summary>
    ''' Platoon shift for batting average. Bats 1 or 2 gets -0.007 when fGetPitcherHand_New, given
    ''' that side, returns the same side, and +0.007 otherwise. Switch hitters (3) always get
    ''' +0.007, and any other value gets 0.
    ''' </summary>
    Public Function fAdjustAvgLR(sBat As Integer) As Single
        Dim rTemp As Single

        rTemp = 0
        If glBattersDB(sBat).Bats = 1 Then 'Batter Right  
            If fGetPitcherHand_New(1) = 1 Then   'Pitcher is Right
                rTemp = -0.007
            Else
                rTemp = 0.007
            End If
        End If

        If glBattersDB(sBat).Bats = 2 Then 'Batter Left
            If fGetPitcherHand_New(2) = 2 Then  'Pitched is Left
                rTemp = -0.007
            Else
                rTemp = 0.007
            End If
        End If
        'Turn Off So Switch Import Is Part Of Bat L/R or Match-Up For Hitter
        If glBattersDB(sBat).Bats = 3 Then 'Batter Switch 
            rTemp = 0.007
        End If

        fAdjustAvgLR = rTemp

    End Function


    ''' <summary>
    ''' Same rule as fAdjustAvgLR, with a step of 0.012 for SLG.
    ''' </summary>
    Public Function fAdjustSLGLR(sBat As Integer) As Single
        Dim rTemp As Single

        rTemp = 0
        If glBattersDB(sBat).Bats = 1 Then  'Batter Right  
            If fGetPitcherHand_New(1) = 1 Then  'Pitcher is Right
                rTemp = -0.012
            Else
                rTemp = 0.012
            End If
        End If

        If glBattersDB(sBat).Bats = 2 Then 'Batter Left
            If fGetPitcherHand_New(2) = 2 Then 'Pitched is Left
                rTemp = -0.012
            Else
                rTemp = 0.012
            End If
        End If
        'Turn Off So Switch Import Is Part Of Bat L/R or Match-Up For Hitter
        If glBattersDB(sBat).Bats = 3 Then 'Batter Switch 
            rTemp = 0.012
        End If

        fAdjustSLGLR = rTemp


    End Function

    ''' <summary>
    ''' Returns the bench roster spot with the lowest positive PH rank below 10, or 0 when none has
    ''' one. The rank column is 2 - fGetPitcherHand_New(2): a result of 1 reads column 1, and a
    ''' result of 2 reads column 0.
    ''' </summary>
    Public Function fGetProfilePH(ByVal sForce As Boolean) As Integer

        Dim sRETURN As Integer
        Dim i As Integer
        Dim bComing As Boolean
        Dim iCV As Integer
        Dim iP As Integer
        Dim iBid As Integer
        Dim iPH As Integer
        Dim iKey As Integer
        Dim iLead As Integer
        Dim iBases As Integer
        Dim iSpotInOrder As Integer

        sRETURN = 0

        iSpotInOrder = 2 - fGetPitcherHand_New(2)
        iLead = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score

        If glGame(glData.RTSGame).Bases(1) > 0 Then iBases = iBases + 1
        If glGame(glData.RTSGame).Bases(2) > 0 Then iBases = iBases + 1
        If glGame(glData.RTSGame).Bases(3) > 0 Then iBases = iBases + 1


        ' Key batters are preferred in either of two cases. One is when the batting team is level
        ' or behind with more runners on than the deficit (down 1 with 2 on: 2 - 1 > 0, but down 2
        ' with 1 on fails). The other is bases loaded with a margin under 5.
        If iLead <= 0 And iBases + iLead > 0 Or iBases = 3 And Math.Abs(iLead) < 5 Then bComing = True

        iP = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster.Count - 1
        iCV = 10

        If bComing Then

            For i = 1 To iP
                With glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster.Item(i)
                    If .InGame = False Then
                        iBid = .ID
                        iPH = glBattersDB(iBid).Profile.PH(iSpotInOrder)
                        iKey = glBattersDB(iBid).Profile.Key
                        ' Strict < keeps the earliest roster spot on ties, and ranks must lie from
                        ' 1 to 9 because iCV starts at 10.
                        If iPH > 0 And iPH < iCV And iKey > 0 Then
                            iCV = iPH
                            sRETURN = i
                        End If
                    End If
                End With
            Next

        End If

        ' Fallback when no key batter qualifies or the situation is not pressing: the same ranking
        ' without the Key requirement.
        If sRETURN = 0 Then
            iCV = 10
            For i = 1 To iP
                With glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster.Item(i)
                    If .InGame = False Then
                        iBid = .ID
                        iPH = glBattersDB(iBid).Profile.PH(iSpotInOrder)

                        If iPH > 0 And iPH < iCV Then
                            iCV = iPH
                            sRETURN = i
                        End If
                    End If
                End With
            Next

        End If

        Return sRETURN

    End Function


    ''' <summary>
    ''' Counts the batting team's scheduled games 1 to 200 whose INJ(i, 0) for batter sB is below 1,
    ''' stopping at the first Games(i) that is not positive. The result is the denominator sAVG in
    ''' AI_Get_Pinch_Hitter.
    ''' </summary>
    Public Function fGetAVGames(sB As Integer) As Integer

        Dim iR As Integer
        Dim i As Integer

        iR = 0
        For i = 1 To 200
            With glTeamGamesDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id)
                If .Games(i) > 0 Then
                    If glBattersDB(sB).Profile.INJ(i, 0) < 1 Then iR = iR + 1
                Else
                    Exit For
                End If
            End With
        Next

        Return iR


    End Function

    ''' <summary>
    ''' Subtracts 0.9 times the weighted lineup starts from 1.05 times Real_T(18). Start weights
    ''' fall from 4.7 for slot 1 to 4.0 for slot 8 and 3.8 for slot 9, and each partial sum is
    ''' rounded by CInt. With rMult 1, Real_T(18) 300 and 20 starts in slot 9: sT = 76, and 315 -
    ''' 68.4 = 246.6 rounds to 247. The result can be negative.
    ''' </summary>
    Public Function fGetPAStarts(ByVal sB As Integer) As Integer

        Dim iA() As Integer
        Dim sT As Integer
        Dim j As Integer

        ReDim iA(9)

        j = glSeasonOptions.Usage_Games
        If j = 0 And glMiscDB.Playoff = False And glSeasonOptions.Exhibition = False Then j = CInt(glTeamGamesDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).Games(0))

        Dim rMult As Single
        ' rMult is Real_T(1) per game to play, or 1 when there are no games to play, which also
        ' avoids dividing by 0.
        If j = 0 Then
            rMult = 1
        Else
            rMult = glBattersDB(sB).Stats.Real_T(1) / j
        End If


        sT = CInt(glBattersDB(sB).Stats.Lineup(1, 0) * 4.7)
        sT = CInt(sT + glBattersDB(sB).Stats.Lineup(2, 0) * 4.6)
        sT = CInt(sT + glBattersDB(sB).Stats.Lineup(3, 0) * 4.5)
        sT = CInt(sT + glBattersDB(sB).Stats.Lineup(4, 0) * 4.4)
        sT = CInt(sT + glBattersDB(sB).Stats.Lineup(5, 0) * 4.3)
        sT = CInt(sT + glBattersDB(sB).Stats.Lineup(6, 0) * 4.2)
        sT = CInt(sT + glBattersDB(sB).Stats.Lineup(7, 0) * 4.1)
        sT = CInt(sT + glBattersDB(sB).Stats.Lineup(8, 0) * 4)
        sT = CInt(sT + glBattersDB(sB).Stats.Lineup(9, 0) * 3.8)

        j = CInt(((glBattersDB(sB).Stats.Real_T(18) * 1.05) - (sT * 0.9)) * rMult)
        ' Rescaled to ScalePA when both ScalePA and Real_T(18) are positive, matching how
        ' AI_Get_Pinch_Hitter scales iPA.
        If glBattersDB(sB).Profile.ScalePA > 0 Then If glBattersDB(sB).Stats.Real_T(18) > 0 Then j = CInt(j / glBattersDB(sB).Stats.Real_T(18) * glBattersDB(sB).Profile.ScalePA)
        Return j


    End Function

End Module
