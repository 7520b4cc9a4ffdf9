''' <summary>
''' Chooses each side's starting pitcher for the current game, using starter flags kept per team
''' game slot in each pitcher's profile. SetAIPitchers reads those flags through GetStartingPitcher.
''' When no flag is set, it rebuilds the current slot with AIRotationNew_V2, then tries
''' EmergencyPitcher, and finally raises the abort flag. AIRotationNew_V2 ranks a team's pitchers by
''' weight and goes slot by slot: it keeps or clears existing flags, then assigns new ones from
''' target start counts, fCanAppear rest checks and random rolls. GetStarts fills the two module
''' fields that AIRotationNew_V2 reads right after calling it, so it must run first for each slot.
''' </summary>
Module AI_Pitcher_Selection
    ''' <summary>
    ''' Number of starts one pitcher could still make on four days' rest, from the slot last passed
    ''' to GetStarts to the end of the team's games; only meaningful right after that call.
    ''' </summary>
    Dim mStarts4 As Integer
    ''' <summary>
    ''' Same count as mStarts4, but on three days' rest, so it is never smaller.
    ''' </summary>
    Dim mStarts3 As Integer
    ''' <summary>
    ''' Handles sides 0 and 1 of the current game and leaves alone any side whose starter is already
    ''' nonzero. After each fallback it calls GetStartingPitcher again, because the fallbacks only
    ''' set profile flags and never write the game's starter.
    ''' </summary>
    Public Sub SetAIPitchers()

        Dim T As Integer

        For T = 0 To 1

            If glGame(glData.RTSGame).Starters.Pitcher(T) = 0 Then

                ' Team id drives the schedule lookup, while T says which side of the game receives
                ' the result.
                GetStartingPitcher(glGA(glData.RTSGame).Team(T).id, T)

                If glGame(glData.RTSGame).Starters.Pitcher(T) = 0 Then
                    ' Forced so the team's ControlNew setting is bypassed; sFromGA limits the
                    ' rebuild to the current game's slot only.
                    AIRotationNew_V2(glGA(glData.RTSGame).Team(T).id, True, , True)

                    GetStartingPitcher(glGA(glData.RTSGame).Team(T).id, T)
                End If

                If glGame(glData.RTSGame).Starters.Pitcher(T) = 0 Then
                    ' Picks a pitcher while ignoring the rest rules that fCanAppear applied during
                    ' the rotation pass.
                    EmergencyPitcher(T)
                    GetStartingPitcher(glGA(glData.RTSGame).Team(T).id, T)
                End If

                If glGame(glData.RTSGame).Starters.Pitcher(T) = 0 Then
                    ' Raised only when all three attempts leave the starter at 0; the loop still
                    ' goes on to the other side.
                    glData.Abort = True
                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Flags the uninjured pitcher whose next free starter slot comes soonest, without checking
    ''' rest days. If no roster pitcher qualifies, nothing is flagged.
    ''' </summary>
    Public Sub EmergencyPitcher(ByVal sT As Integer)

        Dim A As Integer, B As Integer, C As Integer, D As Integer

        Dim mArr(30) As Integer

        ' D becomes the current game's position in the team's game list. If the game is not found,
        ' D stays 0.
        For A = 1 To 200
            If glTeamGamesDB(glGA(glData.RTSGame).Team(sT).id).Games(A) = glGA(glData.RTSGame).id Then

                D = A
                Exit For

            End If
        Next

        ' Roster slot 0 is skipped. A candidate must still belong to this team, be uninjured at D
        ' and have Real_T(4) above zero. The candidates are stored from mArr(1), and C counts
        ' them.
        For A = 1 To glGA(glData.RTSGame).Team(sT).PitchRosterID.Count - 1
            B = glGA(glData.RTSGame).Team(sT).PitchRosterID(A)
            If glPitchersDB(B).Team = glGA(glData.RTSGame).Team(sT).id Then
                If glPitchersDB(B).Profile.INJ(D, 0) < 1 Then
                    If glPitchersDB(B).Stats.Real_T(4) > 0 Then
                        C += 1
                        mArr(C) = B
                    End If
                End If
            End If
        Next

        Dim mSortComplete As Boolean
        Dim mTempStart1 As Integer
        Dim mTempStart2 As Integer

        Dim mTemp As Integer
        Dim mTempS1 As Integer
        Dim mTempS2 As Integer

        If C > 0 Then

            Do

                mSortComplete = True

                ' Sorts ascending by the first slot from team game D where FAT_Starter is 0, so
                ' mArr(1) is the soonest available. A pitcher with no such slot sorts last.
                For B = 1 To C - 1

                    mTempS1 = 0
                    mTempS2 = 0

                    ' Finds each pitcher's first free slot from D onward and stops as soon as both
                    ' are known.
                    For A = D To 200
                        If glPitchersDB(mArr(B)).Profile.FAT_Starter(A) = 0 Then
                            If mTempS1 = 0 Then
                                mTempS1 = A
                            End If
                        End If
                        If glPitchersDB(mArr(B + 1)).Profile.FAT_Starter(A) = 0 Then
                            If mTempS2 = 0 Then
                                mTempS2 = A
                            End If
                        End If

                        If (mTempS1 > 0) And (mTempS2 > 0) Then
                            Exit For
                        End If
                    Next

                    ' The value 201 pushes a pitcher with no free slot to the end. For example,
                    ' first free slots of 12 and 10 cause a swap, so the pitcher free at slot 10
                    ' comes first.
                    If mTempS1 = 0 Then mTempStart1 = 201 Else mTempStart1 = mTempS1
                    If mTempS2 = 0 Then mTempStart2 = 201 Else mTempStart2 = mTempS2

                    If mTempStart1 > mTempStart2 Then
                        mTemp = mArr(B)
                        mArr(B) = mArr(B + 1)
                        mArr(B + 1) = mTemp
                        mSortComplete = False
                    End If

                Next

            Loop Until mSortComplete

            ' Sets the flag at slot D, which SetAIPitchers reads back through GetStartingPitcher.
            glPitchersDB(mArr(1)).Profile.Starter(D) = 1

        End If

    End Sub

    ''' <summary>
    ''' Counts schedule entries from 1 up to the current game id that involve team sT, which gives
    ''' the team's game number B. It then stores the roster index, not the database id, of a pitcher
    ''' flagged at B. The loop does not exit early, so if several pitchers are flagged, the last one
    ''' wins. The result stays untouched when none is flagged.
    ''' </summary>
    Public Sub GetStartingPitcher(ByVal sT As Integer, ByVal sTW As Integer, Optional ByVal sManual As Boolean = False)
        Dim A As Integer, B As Integer, C As Integer, mCurrent As Integer

        mCurrent = glGA(glData.RTSGame).id

        For A = 1 To mCurrent
            If glScheduleDB(A).Team(0) = sT Or glScheduleDB(A).Team(1) = sT Then
                B = B + 1
            End If
        Next

        For A = 1 To glGA(glData.RTSGame).Team(sTW).PitchRosterID.Count - 1
            If glPitchersDB(glGA(glData.RTSGame).Team(sTW).PitchRosterID(A)).Profile.Starter(B) = 1 Then
                glGame(glData.RTSGame).Starters.Pitcher(sTW) = A
                ' Unless sManual is set, a team without a DH also gets its pitcher placed in
                ' batting slot 9.
                If Not sManual Then
                    If glGA(glData.RTSGame).Team(sTW).DH = 0 Then
                        glGame(glData.RTSGame).Starters.PitcherSlot(sTW) = 9
                        For C = 1 To glGA(glData.RTSGame).Team(sTW).BatRosterID.Count - 1
                            ' The batting-roster entry is matched to the pitcher by UIDS. With no
                            ' match, Lineup(9) keeps its earlier value.
                            If glGame(glData.RTSGame).glTeam(sTW).BatRoster(C).UIDS = glGame(glData.RTSGame).glTeam(sTW).PitchRoster(A).UIDS Then
                                glGame(glData.RTSGame).Starters.Lineup(9, sTW) = C
                                Exit For
                            End If
                        Next
                        glGame(glData.RTSGame).Starters.Field(9, sTW) = 1
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Does nothing for a ControlNew team unless sForced is set. It ranks pitchers once, then fills
    ''' one team game slot at a time with up to four attempts: keep a valid existing flag, take the
    ''' first eligible pitcher that passes the target-start test, run a lottery weighted by
    ''' remaining target starts, and finally run an equal-odds draw that allows fatigue value 2.
    ''' </summary>
    Public Sub AIRotationNew_V2(ByVal sT As Integer, Optional ByVal sForced As Boolean = False, Optional ByVal sFull As Boolean = False, Optional ByVal sFromGA As Boolean = False)
        If (glTeamsDB(sT).ControlNew) And (Not sForced) Then
            Exit Sub
        End If

        Dim mArr(0) As Integer

        Dim mTotGFP(0) As Single

        Dim A As Integer, B As Integer, C As Integer
        Dim mTot As Integer
        Dim mStops As Integer
        Dim mDone As Boolean

        Dim mStarts As Integer

        Dim mMaxGrid As Integer

        Dim mProjStarts As Single
        Dim mStop As Integer
        Dim mGrid As Integer
        Dim mRoll As Integer
        Dim mCount As Integer
        Dim mPitchID(0) As Integer
        Dim mPitchGrid(0) As Integer

        Dim mMaxStarters As Integer = glSeasonOptions.Usage_Games

        ' Without a usage game count, the team's scheduled game total becomes the cap. In playoffs
        ' or exhibition it stays 0, and ScaleGS is then used unscaled later on.
        If mMaxStarters = 0 And (glMiscDB.Playoff Or glSeasonOptions.Exhibition) = False Then
            mMaxStarters = glTeamGamesDB(sT).Games(0)
        End If


        mMaxGrid = glTeamsDB(sT).W + glTeamsDB(sT).l
        If mMaxGrid > 170 Then mMaxGrid = 170

        For A = 1 To glPitchersDB.Count - 1
            If glPitchersDB(A).Team = sT Then
                If glPitchersDB(A).Stats.Real_T(4) > 0 Then
                    mTot += 1
                    ReDim Preserve mArr(mTot), mTotGFP(mTot)
                    mArr(mTot) = A

                    ' Ranking weight starts from ScaleGS. Only pitchers with Real_T(4) above zero
                    ' are ranked at all.
                    mTotGFP(mTot) = glPitchersDB(A).Profile.ScaleGS

                    B = glPitchersDB(A).Profile.INJ(0, 0)
                    mMaxGrid = glPitchersDB(A).Games

                    ' When INJ(0,0) is positive and differs from Games, and the pitcher's Games is
                    ' within 10 of the team total, the weight is rescaled. For example, ScaleGS
                    ' 20, Games 150 and INJ(0,0) 100 give 20*150/100 = 30.
                    If (B <> glPitchersDB(A).Games) And (B > 0) Then
                        If Math.Abs(glTeamGamesDB(glPitchersDB(A).Team).Games(0) - glPitchersDB(A).Games) < 10 Then
                            mTotGFP(mTot) = (mTotGFP(mTot) * glPitchersDB(A).Games) / B
                        End If
                    End If

                    ' Pitchers in rotation slots 0 to 5 get a bonus of 600 down to 100, so the
                    ' rotation order feeds into the ranking.
                    For B = 0 To 5
                        If A = glTeamsDB(sT).Rotation(B) Then
                            mTotGFP(mTot) = mTotGFP(mTot) + (600 - (B * 100))
                            Exit For
                        End If
                    Next
                End If
            End If
        Next

        Dim mFinished As Boolean
        Dim mTempGFP As Single

        ' A bubble sort puts the heaviest weight first and swaps mArr in step, so index C stays
        ' paired with its weight.
        Do
            mFinished = True
            For A = 1 To mTot - 1
                If mTotGFP(A) < mTotGFP(A + 1) Then
                    mTempGFP = mTotGFP(A)
                    mTotGFP(A) = mTotGFP(A + 1)
                    mTotGFP(A + 1) = mTempGFP

                    C = mArr(A)
                    mArr(A) = mArr(A + 1)
                    mArr(A + 1) = C

                    mFinished = False
                End If
            Next
        Loop Until mFinished = True

        Dim mStartGame As Integer
        Dim mEndGame As Integer

        ' The starting slot is the current game's slot (sFromGA) or the first unarchived game. If
        ' neither is found, the routine exits.
        For A = 1 To glTeamGamesDB(sT).Games(0)
            If sFromGA Then
                If glTeamGamesDB(sT).Games(A) = glGA(glData.RTSGame).id Then
                    mStartGame = A
                    Exit For
                End If
            Else
                If Not glScheduleDB(glTeamGamesDB(sT).Games(A)).Archived Then
                    mStartGame = A
                    Exit For
                End If
            End If
        Next

        If mStartGame = 0 Then
            Exit Sub
        End If

        ' The window normally covers five slots and covers every slot when sFull is set. sFromGA
        ' overrides both and limits the window to the start slot alone.
        mEndGame = mStartGame + 4
        If sFull Then mEndGame = 200

        If sFromGA Then mEndGame = mStartGame

        For A = mStartGame To mEndGame

            ' A zero game id marks the end of the team's schedule, so no later slots are handled.
            If glTeamGamesDB(sT).Games(A) = 0 Then Exit Sub

            B = A - mStartGame + 1

            mDone = False

            ' Only the first flagged pitcher in rank order is examined. Under StrictRotation or
            ' Usage_Force the flag is always cleared and reassigned; otherwise it is kept only if
            ' fCanAppear still passes.
            For C = 1 To mTot
                If glPitchersDB(mArr(C)).Profile.Starter(A) = 1 Then

                    If glSeasonOptions.StrictRotation Or glSeasonOptions.Usage_Force Then
                        glPitchersDB(mArr(C)).Profile.Starter(A) = 0
                        Exit For
                    Else


                        If fCanAppear(mArr(C), A, sT) Then

                            mDone = True
                        Else
                            glPitchersDB(mArr(C)).Profile.Starter(A) = 0

                        End If

                        Exit For
                    End If
                End If
            Next

            If Not mDone Then
                ' Refreshes mStarts4 and mStarts3 for this slot before they are read below.
                GetStarts(sT, A)

                For C = 1 To mTot
                    If fCanAppear(mArr(C), A, sT) Then

                        mStarts = mStarts4

                        ' The projection Real_S(4)*Games/INJ(0,0) is used only when the pitcher's
                        ' Games is within 10 of the team total and INJ(0,0) is positive; otherwise
                        ' it is 0.
                        If Math.Abs(glTeamGamesDB(glPitchersDB(mArr(C)).Team).Games(0) - glPitchersDB(mArr(C)).Games) < 10 Then

                            If glPitchersDB(mArr(C)).Profile.INJ(0, 0) > 0 Then
                                mProjStarts = ((glPitchersDB(mArr(C)).Stats.Real_S(4) * glPitchersDB(mArr(C)).Games) / glPitchersDB(mArr(C)).Profile.INJ(0, 0))
                                mProjStarts = Math.Round(mProjStarts, 0)
                            Else
                                mProjStarts = 0

                            End If
                        Else
                            mProjStarts = 0

                        End If

                        ' Start value 9, or a projection above 34 starts, switches the pitcher to
                        ' the three-day-rest count.
                        If glPitchersDB(mArr(C)).Start = 9 Then
                            mStarts = mStarts3
                        ElseIf mProjStarts > 34 Then
                            mStarts = mStarts3
                        End If

                        mStop = 0
                        ' mStop counts the starts already flagged in slots 1 to A, which includes
                        ' any flag just cleared above.
                        For B = 1 To A
                            If glPitchersDB(mArr(C)).Profile.Starter(B) = 1 Then
                                mStop += 1
                            End If
                        Next

                        Dim mStartsRemain As Integer = 0
                        Dim mStartsRemainTotal As Integer = 0
                        ' Scales the possible starts by the share of remaining team games in which
                        ' the pitcher is uninjured. For example, 30 possible starts with 20
                        ' healthy games out of 40 give 15.
                        For B = A + 1 To 200
                            If glTeamGamesDB(sT).Games(B) > 0 Then
                                mStartsRemainTotal += 1
                                If glPitchersDB(mArr(C)).Profile.INJ(B, 0) < 1 Then
                                    mStartsRemain += 1
                                End If
                            End If
                        Next

                        If mStartsRemainTotal > 0 Then
                            mStarts = (mStarts * mStartsRemain) / mStartsRemainTotal
                        End If


                        ' The target starts are ScaleGS prorated to mMaxStarters, minus the starts
                        ' already made. For example, ScaleGS 30, Games 162 and a cap of 81 give
                        ' 15, and with 4 made, 11 remain.
                        mGrid = glPitchersDB(mArr(C)).Profile.ScaleGS
                        If (mMaxStarters > 0) Then mGrid = Math.Round(((mGrid / glPitchersDB(mArr(C)).Games) * mMaxStarters), 0)

                        mGrid = mGrid - mStop

                        ' A pitcher whose remaining target comes within one of the possible starts
                        ' gets the slot outright. With 11 remaining and 12 possible, 11+1 >= 12,
                        ' so the pitcher is chosen.
                        If ((mGrid + 1) >= mStarts) And (mGrid > 0) Then
                            glPitchersDB(mArr(C)).Profile.Starter(A) = 1
                            mDone = True
                            Exit For
                        ElseIf (glSeasonOptions.Usage_Force Or glSeasonOptions.StrictRotation) Then
                            glPitchersDB(mArr(C)).Profile.Starter(A) = 1
                            mDone = True
                            Exit For
                        Else
                            ' Otherwise the chance of taking the slot grows with how much of the
                            ' target is left against the possible starts. A miss moves on to the
                            ' next pitcher.
                            mRoll = CInt(Library_Baseball.fRand(mStarts))

                            If (mRoll <= mGrid) And (mGrid > 0) Then
                                glPitchersDB(mArr(C)).Profile.Starter(A) = 1
                                mDone = True
                                Exit For
                            End If
                        End If

                    End If
                Next

                ' Lottery over eligible pitchers weighted by remaining target starts: it takes the
                ' first pitcher whose running total reaches the roll. For example, weights 5, 3
                ' and 2 with a roll of 7 pick the second pitcher, since the totals run 5 then 8.
                If Not mDone Then
                    mCount = 0
                    mStops = 0
                    For C = 1 To mTot
                        If fCanAppear(mArr(C), A, sT) Then
                            mStop = 0
                            For B = 1 To A
                                If glPitchersDB(mArr(C)).Profile.Starter(B) = 1 Then
                                    mStop += 1
                                End If
                            Next

                            mGrid = glPitchersDB(mArr(C)).Profile.ScaleGS
                            If (mMaxStarters > 0) Then mGrid = Math.Round(((mGrid / glPitchersDB(mArr(C)).Games) * mMaxStarters), 0)

                            mGrid = mGrid - mStop

                            mCount += 1

                            ReDim Preserve mPitchID(mCount), mPitchGrid(mCount)

                            mPitchID(mCount) = mArr(C)
                            mPitchGrid(mCount) = mGrid

                            mStops += mGrid

                        End If
                    Next

                    If mStops > 0 Then
                        mRoll = CInt(Library_Baseball.fRand(mStops))

                        mStops = 0
                        For C = 1 To mCount

                            mStops += mPitchGrid(C)

                            If mRoll <= mStops Then
                                glPitchersDB(mPitchID(C)).Profile.Starter(A) = 1
                                mDone = True
                                Exit For
                            End If
                        Next
                    End If
                End If

                ' The last attempt passes sLose3, so fatigue value 2 no longer blocks a pitcher.
                ' Each eligible pitcher gets an equal weight of 1.
                If Not mDone Then
                    mCount = 0
                    mStops = 0
                    For C = 1 To mTot
                        If fCanAppear(mArr(C), A, sT, True) Then

                            mCount += 1

                            ReDim Preserve mPitchID(mCount), mPitchGrid(mCount)

                            mPitchID(mCount) = mArr(C)
                            mPitchGrid(mCount) = 1

                            mStops += 1

                        End If
                    Next

                    mRoll = CInt(Library_Baseball.fRand(mStops))

                    mStops = 0
                    For C = 1 To mCount

                        mStops += mPitchGrid(C)

                        If mRoll <= mStops Then
                            glPitchersDB(mPitchID(C)).Profile.Starter(A) = 1
                            mDone = True

                            Exit For
                        End If
                    Next

                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Walks the team's game slots from sStart to Games(0) and skips zero ids. A game counts when
    ''' its day number is at least 5 days after the last counted game for mStarts4, or at least 4
    ''' days after for mStarts3.
    ''' </summary>
    Public Sub GetStarts(ByVal sT As Integer, ByVal sStart As Integer)

        mStarts4 = 0
        mStarts3 = 0

        Dim A As Integer
        Dim B As Integer

        Dim C As Integer
        Dim D As Integer

        Dim E As Integer

        D = sStart

        For E = D To glTeamGamesDB(sT).Games(0)

            If glTeamGamesDB(sT).Games(E) > 0 Then


                ' The first valid game always counts for both totals. For example, days 10, 14, 15
                ' and 19 give mStarts4 = 2 (days 10 and 15) and mStarts3 = 3 (days 10, 14 and 19).
                If B = 0 Then
                    mStarts4 += 1
                    B = Library_Baseball.fGetDayNumber(glScheduleDB(glTeamGamesDB(sT).Games(E)).Day, glScheduleDB(glTeamGamesDB(sT).Games(E)).Month)
                Else
                    A = Library_Baseball.fGetDayNumber(glScheduleDB(glTeamGamesDB(sT).Games(E)).Day, glScheduleDB(glTeamGamesDB(sT).Games(E)).Month)

                    If A >= (B + 5) Then
                        mStarts4 += 1
                        B = Library_Baseball.fGetDayNumber(glScheduleDB(glTeamGamesDB(sT).Games(E)).Day, glScheduleDB(glTeamGamesDB(sT).Games(E)).Month)

                    End If
                End If

                If C = 0 Then
                    mStarts3 += 1
                    C = Library_Baseball.fGetDayNumber(glScheduleDB(glTeamGamesDB(sT).Games(E)).Day, glScheduleDB(glTeamGamesDB(sT).Games(E)).Month)
                Else
                    A = Library_Baseball.fGetDayNumber(glScheduleDB(glTeamGamesDB(sT).Games(E)).Day, glScheduleDB(glTeamGamesDB(sT).Games(E)).Month)

                    If A >= (C + 4) Then
                        mStarts3 += 1
                        C = Library_Baseball.fGetDayNumber(glScheduleDB(glTeamGamesDB(sT).Games(E)).Day, glScheduleDB(glTeamGamesDB(sT).Games(E)).Month)

                    End If
                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Returns False if the pitcher is injured at the slot or has fatigue there. Fatigue value 2 is
    ''' allowed when sLose3 is set. It also returns False when any earlier unarchived flagged start
    ''' leaves too few rest days. Archived games are skipped, so starts already played do not count
    ''' here.
    ''' </summary>
    Public Function fCanAppear(ByVal sP As Integer, ByVal sGame As Integer, ByVal sT As Integer, Optional ByVal sLose3 As Boolean = False) As Boolean

        fCanAppear = True

        If glPitchersDB(sP).Profile.INJ(sGame, 0) > 0 Then

            fCanAppear = False

        Else
            Dim A As Integer
            Dim B As Integer
            Dim C As Single
            Dim D As Integer

            B = Library_Baseball.fGetDayNumber(glScheduleDB(glTeamGamesDB(sT).Games(sGame)).Day, glScheduleDB(glTeamGamesDB(sT).Games(sGame)).Month)

            If (glPitchersDB(sP).Profile.FAT_Starter(sGame) > 0) And Not (glPitchersDB(sP).Profile.FAT_Starter(sGame) = 2 And sLose3 = True) Then
                fCanAppear = False

            Else
                ' Scans backward through all earlier slots and stops at the first failing start.
                For A = (sGame - 1) To 1 Step -1

                    If glScheduleDB(glTeamGamesDB(sT).Games(A)).Archived = False Then
                        If glPitchersDB(sP).Profile.Starter(A) > 0 Then
                            C = Library_Baseball.fGetDayNumber(glScheduleDB(glTeamGamesDB(sT).Games(A)).Day, glScheduleDB(glTeamGamesDB(sT).Games(A)).Month)
                            ' D is the number of full days between the two games. For example, a
                            ' start on day 10 and this game on day 14 give D = 3.
                            D = B - C - 1

                            Dim mTot As Single = 0
                            If glPitchersDB(sP).Profile.INJ(0, 0) > 0 Then
                                mTot = ((glPitchersDB(sP).Stats.Real_S(4) * glPitchersDB(sP).Games) / glPitchersDB(sP).Profile.INJ(0, 0))
                                mTot = Math.Round(mTot, 0)
                            End If
                            ' A projection above 34 starts, or Start value 9, needs 3 rest days;
                            ' every other pitcher needs 4. So D = 3 passes only in the first two
                            ' cases.
                            If mTot > 34 Then
                                If D < 3 Then
                                    fCanAppear = False
                                End If
                            Else
                                Select Case glPitchersDB(sP).Start
                                    Case 9
                                        If D < 3 Then
                                            fCanAppear = False

                                        End If
                                    Case Else
                                        If D < 4 Then
                                            fCanAppear = False

                                        End If
                                End Select
                            End If
                        End If
                    End If
                    If fCanAppear = False Then
                        Exit For

                    End If

                Next
            End If

        End If

    End Function

End Module
