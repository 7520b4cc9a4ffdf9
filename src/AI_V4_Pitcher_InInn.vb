''' <summary>
''' Decides during an inning whether the fielding side (team index 1 - Bat of the current game)
''' should change pitchers, and makes the change. AutoSubPitcherDuringV4 is the entry point. It gets
''' a verdict from fChangeDuring_V4_New, lets fLoogyTimeV3 and the AISubPitcher_V45 helpers override
''' or cancel it, then acts on the coded result: 1 for a general replacement, a negative number for
''' a specific roster slot, 0 to stay. fChangeDuring_V4_New weighs fatigue, temporary B ratings
''' (through KeepInTemp), the complete-game lock in LockCGPitcher, bullpen depth and the
''' score-and-base tests fTyingRunAtPlate and its siblings. All of these read and write the shared
''' globals glGame, glGA and glData instead of passing state, so glData.RTSGame and Bat must already
''' point at the game in play.
''' </summary>
Module AI_V4_Pitcher_InInn

    ''' <summary>
    ''' Works out a code in RRReason and acts on it. A code of 1 hands the choice to
    ''' AISubPitcher_V2_TJ, a negative value -n brings in PitchRoster(n) through fMakeSub_JT, and 0
    ''' keeps the current pitcher. A pitcher kept with BFOnB above 10 can still be swapped at the
    ''' end.
    ''' </summary>
    Public Sub AutoSubPitcherDuringV4()

        'Goals of sub routine:
        '1. Update IP / AB

        Dim PitcherGone As Boolean
        ' True only when no pitcher is in the game; it is passed on to AISubPitcher_V2_TJ.
        Dim Reason As Boolean = False
        Dim RRReason As Integer

        ' Cleared on each call so the profile log shows only reasons set during this decision.
        glData.AIReason = ""
        Dim StrPids As String
        Dim iLoogyReason As Integer
        Dim RemovingBFG1 As Boolean = False

        StrPids = Trim(fGetPitcherUIDS(1 - glGame(glData.RTSGame).Bat))

        PitcherGone = fPitcherGone(1 - glGame(glData.RTSGame).Bat)

        'if pitcher gone then 
        If PitcherGone = True Then
            ' With nobody on the mound a closer is tried first, and the general replacement path
            ' (RRReason = 1) runs only if fBringInCloser declines.
            If fBringInCloser(True) = True Then Exit Sub
            glData.AIReason = "No Pitcher Currently in Game"
            RRReason = 1
            Reason = True
        Else

            'V4.6.8.6 - Stop AI Pitcher Sub During BF 2023
            Dim BFVar As Integer = 0
            ' Without BF3, a pitcher who has faced no batters and has no IP stays. With BF3 set,
            ' any pitcher who has faced 2 or fewer batters stays whatever his IP.
            If glSeasonOptions.BF3 <> 0 Then BFVar = 2
            If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).BF(0) <= BFVar Then
                If (glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).IP(0) = 0) Or BFVar = 2 Then Exit Sub
            End If

            ' No decision is made while any of the three re-roll column flags is set.
            If (glGame(glData.RTSGame).ReRoll_Col3 = True) Or (glGame(glData.RTSGame).ReRoll_Col4 = True) Or (glGame(glData.RTSGame).ReRoll_Col5 = True) Then Exit Sub

            RRReason = fChangeDuring_V4_New
            ' A 99 from fChangeDuring_V4_New is handled as a general replacement, and RemovingBFG1
            ' remembers that it came from a 99.
            If RRReason = 99 Then RRReason = 1 : RemovingBFG1 = True

        End If

        ' A pitcher with Pitcher_Role 6 skips the loogy check unless a general replacement is
        ' already pending.
        If glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).Pitcher_Role <> 6 Or RRReason = 1 Then

            ' ReDim without Preserve empties all 11 LoogyText slots, so the profile log below
            ' lists only text written after this point.
            ReDim LoogyText(10)


            iLoogyReason = fLoogyTimeV3(0, False)
            ' Any nonzero answer from fLoogyTimeV3 replaces the earlier code, including a 1 from
            ' the pitcher-gone path.
            If iLoogyReason <> 0 Then
                RRReason = iLoogyReason
                glData.AIReason = "Loogy / Roogy Situation"

            End If
        End If

update5:
        ' Update Variables to put in Game
        Dim Stay As Boolean = False
        Dim Stay2 As Boolean = False

        ' A negative code already names a pitcher, so the loogy helpers are skipped.
        If RRReason < 0 Then GoTo Keep

        ' Either AISubPitcher_V45 helper can cancel the change by returning True. Stay and Stay2
        ' are folded into RRReason = 0 at Keep.
        Stay2 = AISubPitcher_V45_Loogy(RRReason)
        If Stay2 = True Then GoTo Keep

        ' The intentional-walk check applies only when no change was requested.
        If RRReason = 0 Then
            If fGetLoogyIBB = True Then
                Stay = True
                GoTo Keep
            End If
        End If

        Stay2 = AISubPitcher_V45_LoogyLLL(RRReason)

Keep:
        If Stay = True Or Stay2 = True Then RRReason = 0

        If RRReason = 1 Then
            AISubPitcher_V2_TJ(Reason, False)
        End If

        If RRReason < 0 Then
            ' The minus sign turns the code back into a PitchRoster index. The log and
            ' Test_Output_Starter9 run only when fMakeSub_JT reports that the substitution
            ' happened.
            If fMakeSub_JT(-RRReason, False) = True Then

                Dim iBat As Integer
                iBat = 1 - glGame(glData.RTSGame).Bat

                If glTeamsDB(glGA(glData.RTSGame).Team(iBat).id).Profile.UseProfile = True Then

                    Dim strData As String
                    Dim iDiff As Integer
                    Dim iResult As Integer

                    strData = glTeamsDB(glGA(glData.RTSGame).Team(iBat).id).Name & " - " & fGetTH(glGA(glData.RTSGame).inn_2020) & " " & glGame(glData.RTSGame).Outs & " Outs"

                    iDiff = glGA(glData.RTSGame).Team(iBat).Score - glGA(glData.RTSGame).Team(1 - iBat).Score
                    iResult = glGA(glData.RTSGame).Team(iBat).Score - glGA(glData.RTSGame).Team(1 - iBat).Score


                    ' iDiff and iResult hold the same fielding-side margin, so scores of 3 to 5
                    ' give -2 and the text "Trailing by 2".
                    If iResult > 0 Then
                        strData = strData & " Leading by " & iDiff
                    ElseIf iResult = 0 Then
                        strData = strData & " Tied"
                    Else
                        strData = strData & " Trailing by " & 0 - iDiff
                    End If

                    OutputToProfileCheck("====================")
                    OutputToProfileCheck(strData)

                    OutputToProfileCheck("Loogy List")

                    ' Writes the non-empty LoogyText lines in slot order, 0 to 10.
                    For i = 0 To 10
                        If LoogyText(i) <> "" Then OutputToProfileCheck(LoogyText(i))
                    Next


                    With glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(-RRReason)
                        OutputToProfileCheck("--------------------")
                        strData = "Selected " & Trim(.cName) & " " & Trim(.sName)
                        OutputToProfileCheck(strData)
                    End With
                    OutputToProfileCheck("Reason=" & glData.AIReason)

                End If

                Test_Output_Starter9()

            End If
        End If
        ' Runs after the sub attempt, whatever its outcome.
        If RemovingBFG1 = True Then glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).Pitcher_Role = 99

        ' When the pitcher stays, a later pitcher of the game (PitcherUp above 1) whose BFOnB
        ' exceeds 10 is replaced by FindLastResortPitcherB's pick. A pick of 0 means nobody
        ' qualified, and no sub is tried.
        If RRReason = 0 Then
            'can we move starter on BB to b grades?
            Dim CurrentPitchInn As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
            With glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(CurrentPitchInn)
                If CurrentPitchInn > 1 Then
                    If .BFOnB > 10 Then
                        Dim NewPitcher As Integer = FindLastResortPitcherB()
                        If NewPitcher > 0 Then
                            Dim Result As Boolean = fMakeSub_JT(NewPitcher, False)
                            If Result = False Then
                                NewPitcher = NewPitcher
                            End If
                        End If
                    End If
                End If
            End With


        End If

    End Sub

    ''' <summary>
    ''' Picks a replacement in up to three passes over PitchRoster slots 1 to Count - 1 (slot 0 is
    ''' never chosen) and returns the first match, or 0 when none is found. Pass one wants a pitcher
    ''' not in the game, allowed by fCanRelieve and with Starter_Days of 0 or less. Pass two instead
    ''' needs Starter_Days of at least 4.
    ''' </summary>
    Public Function FindLastResortPitcherB() As Integer

        'identify a pitcher for AB in 0 or B grades - keeping RPs in RP
        Dim Result As Integer = 0
        Dim BestRP As Integer = 0
        Dim BGrades As Integer = 1 - glGame(glData.RTSGame).Bat

        For i = 1 To glGame(glData.RTSGame).glTeam(BGrades).PitchRoster.Count - 1
            Dim Avail As Boolean = True
            With glGame(glData.RTSGame).glTeam(BGrades).PitchRoster(i)
                If .InGame = True Then
                    Avail = False
                ElseIf fCanRelieve(.id, BGrades) = False Then
                    Avail = False
                ElseIf Starter_Days(i, BGrades) > 0 Then
                    Avail = False
                End If
            End With
            If Avail = True Then
                BestRP = i
                Exit For
            End If
        Next

        If BestRP > 0 Then
            Result = BestRP
            GoTo Done
        End If

        ' Reached only when pass one found nobody, so BestRP is still 0 here.
        For i = 1 To glGame(glData.RTSGame).glTeam(BGrades).PitchRoster.Count - 1
            Dim Avail As Boolean = True
            With glGame(glData.RTSGame).glTeam(BGrades).PitchRoster(i)
                If .InGame = True Then
                    Avail = False
                ElseIf fCanRelieve(.id, BGrades) = False Then
                    Avail = False
                ElseIf Starter_Days(i, BGrades) < 4 Then
                    Avail = False
                End If
            End With
            If Avail = True Then
                Result = i
                GoTo Done
            End If
        Next

        If BestRP > 0 Then
            Result = BestRP
            GoTo Done
        End If

        ' In this last pass fCanRelieve is not consulted, so a pitcher it would refuse can be
        ' returned if his Starter_Days is 4 or more.
        For i = 1 To glGame(glData.RTSGame).glTeam(BGrades).PitchRoster.Count - 1
            Dim Avail As Boolean = True
            With glGame(glData.RTSGame).glTeam(BGrades).PitchRoster(i)
                If .InGame = True Then
                    Avail = False
                ElseIf Starter_Days(i, BGrades) < 4 Then
                    Avail = False
                End If
            End With
            If Avail = True Then
                Result = i
                Exit For
            End If
        Next

Done:
        Return Result

    End Function

    ''' <summary>
    ''' Looks up the roster BFBoost rating of the pitcher now on the mound, using his PitchStats id
    ''' as the PitchRoster index.
    ''' </summary>
    Public Function fGetBFBoostRating() As Integer
        Dim BatTeam As Integer = 1 - glGame(glData.RTSGame).Bat
        Dim PitcherID As Integer = glGA(glData.RTSGame).Team(BatTeam).PitchStats(glGame(glData.RTSGame).Team(BatTeam).PitcherUp).id
        Return glGame(glData.RTSGame).glTeam(BatTeam).PitchRoster(PitcherID).BFBoost
    End Function

    ''' <summary>
    ''' Returns True when the first pitcher of the game should be kept in, and logs the first lock
    ''' reason that applied. Every gate must pass: PitcherUp is 1, the roster BFBoost is above 0 and
    ''' the game BFBoost flag is set, the EH season option is on, the inning equals NoInns or NoInns
    ''' - 1, and RunOnB is below 3.
    ''' </summary>
    Public Function LockCGPitcher() As Boolean
        'Is the pitcher CG lock eligible
        Dim AIBat As Integer = 1 - glGame(glData.RTSGame).Bat
        Dim OutputMessage As String = ""
        Dim BaseString As String = GetBaseString()

        Dim Result As Boolean = False

        If glGame(glData.RTSGame).Team(AIBat).PitcherUp = 1 Then
            If fGetBFBoostRating() > 0 Then
                If glGA(glData.RTSGame).Team(AIBat).PitchStats(glGame(glData.RTSGame).Team(AIBat).PitcherUp).BFBoost = True Then
                    If glSeasonOptions.EH = True Then
                        If glGA(glData.RTSGame).inn_2020 = (glGA(glData.RTSGame).NoInns - 1) Or glGA(glData.RTSGame).inn_2020 = glGA(glData.RTSGame).NoInns Then
                            If glGA(glData.RTSGame).Team(AIBat).PitchStats(glGame(glData.RTSGame).Team(AIBat).PitcherUp).RunOnB < 3 Then

                                'did pitcher throw at least 10 BF on their own?
                                Dim BFStats As Integer = 0 - fGetLead - 1
                                ' RunsOnBases counts the occupied bases among 1 to 3.
                                Dim RunsOnBases As Integer = 0
                                For i = 1 To 3
                                    If glGame(glData.RTSGame).Bases(i) > 0 Then
                                        BFStats -= 1
                                        RunsOnBases += 1
                                    End If
                                Next

                                OutputMessage = ""

                                'do a lock test
                                If fGetLead() < 0 And Not fTyingRunAtPlate() Then
                                    Result = True
                                    OutputMessage = " LOCK - Tying Run not at the plate"
                                End If
                                ' Later tests can still set Result, but OutputMessage keeps the
                                ' first reason found.
                                If glGame(glData.RTSGame).Outs = 2 And RunsOnBases = 0 Then
                                    Result = True
                                    If OutputMessage = "" Then OutputMessage = " LOCK - 2 outs and bases empty"
                                End If
                                ' Checks characters 2 and 3 of GetBaseString for "0", which the
                                ' message reads as no runner in scoring position.
                                If fGetLead() > 0 And Mid(BaseString, 2, 1) = "0" And Mid(BaseString, 3, 1) = "0" Then
                                    Result = True
                                    If OutputMessage = "" Then OutputMessage = " LOCK - Losing and not RISP"
                                End If


                            End If
                        End If
                    End If
                End If
            End If
        End If

        If Result = True Then TestOutputPitchingOnB(OutputMessage)
        Return Result

    End Function

    ''' <summary>
    ''' True once the current pitcher's BFOnB passes 4, that is, at 5 or more.
    ''' </summary>
    Public Function fBFDanger() As Boolean
        Dim Result As Boolean = False
        With glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp)
            If .BFOnB > 4 Then Result = True
        End With
        Return Result
    End Function

    ''' <summary>
    ''' Returns the code used by AutoSubPitcherDuringV4: 0 to stay, 1 for a change, or whatever
    ''' KeepInTemp or fChangeLoogy return. Every early exit through Stay leaves the code at 0, and
    ''' bringing in a closer also returns 0.
    ''' </summary>
    Public Function fChangeDuring_V4_New() As Integer

        'Goals of sub routine:
        '1. Update IP / AB

        'Set AB Defaults
        Dim PitcherDB As New c_PitchersDB
        Dim i2 As Integer
        Dim AIBat As Integer
        i2 = 0
        AIBat = 1 - glGame(glData.RTSGame).Bat

        Dim Hook As Integer
        Dim OutsNoLoogy As Boolean = False

        With glGA(glData.RTSGame).Team(AIBat).PitchStats(glGame(glData.RTSGame).Team(AIBat).PitcherUp)

            'find a pitcher to put in the game
            If FindEmergencyPitcher() = False Then
                If .Tired = True And .TempB = False Then TestOutputPitchingOnB("No Available Pitcher (Emergency) - During")
                GoTo Stay
            End If

            'if AI Pitcher on no hit run - leave them in
            If fNoHitter(AIBat) = True Then
                If .Tired = True And .TempB = False Then TestOutputPitchingOnB("No Hitter - During")
                GoTo Stay
            End If

#Disable Warning BC42016
            ' A first pitcher who is not tired, has a BFBoost of 1 or 2 and a Year before 1990
            ' stays while his side leads before the final scheduled inning.
            If glGame(glData.RTSGame).Team(AIBat).PitcherUp = 1 And .Tired = False Then
                If fGetPitcher(AIBat, -1).BFBoost > 0 And fGetPitcher(AIBat, -1).BFBoost < 3 And fGetPitcher(AIBat, -1).Year < 1990 Then
                    If glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns Then
                        If glGA(glData.RTSGame).Team(AIBat).Score > glGA(glData.RTSGame).Team(1 - AIBat).Score Then
                            GoTo Stay
                        End If
                    End If
                End If
#Enable Warning BC42016
            End If

            'is the pitcher on temp b ratings - take them out if on the bench (CHANGE)
            If .TempB = True Then
                'When do we change guys on temp b ratings
                i2 = KeepInTemp()
                ' On temporary B ratings the verdict comes wholly from KeepInTemp, and the fatigue
                ' and hook logic below is skipped.
                glData.AIReason = "Pitcher on Temp B Ratings"
                GoTo CheckCloser
            End If

            'is pitching above their career IP?
            If glGame(glData.RTSGame).Team(AIBat).PitcherUp > 1 Then
                ' Checks only relievers (PitcherUp above 1) that have a StarterIPAllowed limit.
                ' With a limit of 6, a change is requested once IP(0) reaches 4.
                If glGame(glData.RTSGame).glTeam(AIBat).PitchRoster(.id).StarterIPAllowed > 0 Then
                    If .IP(0) + 2 >= glGame(glData.RTSGame).glTeam(AIBat).PitchRoster(.id).StarterIPAllowed Then
                        i2 = 1
                        glData.AIReason = "IP+2 > Starter IP Allowed"
                    End If
                End If
            End If

            Dim BFChange_Before As Integer
            BFChange_Before = glGame(glData.RTSGame).glTeam(AIBat).PitchRoster(.id).BF - .BF(0) - 1
            Dim BFLeft As Boolean = False
            If glGame(glData.RTSGame).Team(AIBat).PitcherUp = 1 And BFChange_Before <= 0 And glSeasonOptions.StrictBF2023 = True Then
            End If


            If .Tired = True Or BFLeft = True Then
                'If the pitcher is on B ratings then start looking for a change

                i2 = 1
                ' A tired pitcher starts with a change requested, and the tests below can take it
                ' back.
                glData.AIReason = "On B Grades"

                ' A complete-game lock overrides fatigue.
                If LockCGPitcher = True Then
                    i2 = 0
                    GoTo Stay
                End If

                Dim InnsLeft As Integer

                ' With no outs, or a fGetLead of 0, the score-and-base tests below are skipped and
                ' the tired pitcher is changed.
                If glGame(glData.RTSGame).Outs = 0 Then OutsNoLoogy = True
                If fGetLead() = 0 Then OutsNoLoogy = True

                InnsLeft = fBPPitcherInn(AIBat, False)
                ' InnsLeft is an Integer, so halving rounds to even: 5 becomes 2 and 7 becomes 4.
                If glGame(glData.RTSGame).Team(AIBat).NextGameToday = True Then InnsLeft = InnsLeft / 2

                Dim BFLeft3 As Integer

                ' The current pitcher's remaining BF, floored at 0, is added to the bullpen
                ' figure. A total of 0 means there is no one to turn to, so he stays.
                BFLeft3 = glGame(glData.RTSGame).glTeam(AIBat).PitchRoster(.id).BF - .BF(0)
                If BFLeft3 < 0 Then BFLeft3 = 0

                InnsLeft = InnsLeft + BFLeft3

                If InnsLeft = 0 Then
                    TestOutputPitchingOnB("No Available Pitcher (BF Available) - During")
                    i2 = 0
                    GoTo Stay
                End If

                'can we let this guy hit against the LHB Hook
                Hook = fGetPitcherHook(AIBat)

                Dim NoOuts As Integer
                NoOuts = 4

                If glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns Then
                    ' This uses the scheduled NoInns: in the 6th of 9, NoOuts is (9 - 6) * 4 = 12. In
                    ' the last inning or later it is 4, or 8 with the score tied. When NoOuts
                    ' exceeds InnsLeft, the hook is forced to 1.
                    NoOuts = (glGA(glData.RTSGame).NoInns - glGA(glData.RTSGame).inn_2020) * 4
                Else
                    If glGA(glData.RTSGame).Team(0).Score = glGA(glData.RTSGame).Team(1).Score Then NoOuts = 8
                End If

                'if the next batter is the hook - do we need to change now - Change this guy - just do it
                If NoOuts > InnsLeft Then Hook = 1

                ' A first pitcher whose side leads in inning 5 always gets hook 1.
                If glGame(glData.RTSGame).Team(AIBat).PitcherUp = 1 And glGA(glData.RTSGame).Team(AIBat).Score > glGA(glData.RTSGame).Team(1 - AIBat).Score Then
                    If glGA(glData.RTSGame).inn_2020 = 5 Then Hook = 1
                End If

                ' These tests can only cancel a change by setting i2 to 0; they never request one.
                If OutsNoLoogy = False And i2 = 1 Then
                    If Hook = 0 Then
                        'use Get Aheadhook stuff
                        Dim RunsDown1 As Integer = 0 - fGetLead()
                        ' Before he can be kept, the pitcher must have a RunOnB below 1, or below
                        ' 2 with two outs.
                        Dim BORunnerGuessMax As Integer = 1
                        If glGame(glData.RTSGame).Outs = 2 Then BORunnerGuessMax = 2
                        If glGA(glData.RTSGame).Team(AIBat).PitchStats(glGame(glData.RTSGame).Team(AIBat).PitcherUp).RunOnB < BORunnerGuessMax Then
                            If RunsDown1 > 0 Then

                                ' Example: fGetLead -2 with bases empty. fTyingRunOnDeck gives -2
                                ' + 2 = 0 and returns -1, so the Case Else branch runs.
                                ' fTyingRunAtPlate gives -1 and returns 0, so he stays if fGetBand
                                ' is above 2.
                                Select Case fTyingRunOnDeck()
                                    Case 0
                                        TestOutputPitchingOnB("Tying Run Not On Deck")
                                        i2 = 0
                                    Case Else
                                        'can you put us in a position to score
                                        If fTyingRunAtPlate() = 0 Then
                                            If fGetBand > 2 Then  'New addition
                                                TestOutputPitchingOnB("Tying Run Not At Plate + Band 3 or 4")
                                                i2 = 0
                                            End If
                                        End If
                                End Select

                            End If
                            'if runs up 1 then can we let this guy hit with no one on
                            If RunsDown1 < 0 And Mid(GetBaseString(), 2, 1) = "0" And Mid(GetBaseString(), 3, 1) = "0" Then
                                ' Reached when fGetLead is positive and characters 2 and 3 of the
                                ' base string are both "0".
                                TestOutputPitchingOnB("Losing and not RISP")
                                i2 = 0
                            End If
                        End If
                    End If

#Disable Warning BC42016
                    ' Compared with the hook-0 tests, this block allows RunOnB up to 2 and first
                    ' requires the go-ahead run at the plate. It keeps the pitcher from band 2
                    ' upward and checks only character 3 of the base string.
                    If Hook = 1 Then
                        'use GetWinning Hook stuff
                        Dim RunsLead As Integer = 0 - fGetLead()
                        Dim BORunnerGuess As Integer = 3
                        If glGA(glData.RTSGame).Team(AIBat).PitchStats(glGame(glData.RTSGame).Team(AIBat).PitcherUp).RunOnB < BORunnerGuess Then
                            If RunsLead > 0 Then
                                Select Case fGoAheadRunAtPlate()
                                    Case 0
                                        TestOutputPitchingOnB("Go Ahead Run Not at Plate (Hook1)")
                                        i2 = 0
                                    Case Else
                                        'can we let this guy hit
                                        If fTyingRunAtPlate() = 0 Then
                                            If fGetBand() > 1 Then
                                                TestOutputPitchingOnB("Tying Run Not At Plate + Band 2-4 (Hook1)")
                                                i2 = 0
                                            End If
                                        End If
                                End Select
                            End If
                            If RunsLead < 0 And Mid(GetBaseString(), 3, 1) = "0" Then
                                TestOutputPitchingOnB("Losing and not RISP (Hook1)")
                                i2 = 0
                            End If
                        End If
                    End If
#Enable Warning BC42016
                End If

            End If

CheckCloser:
            If i2 = 1 Then
                'This comes in here if the pitcher is tired
                If AI_V4_Pitcher_Closer.fBringInCloser(True) = True Then
                    i2 = 0
                    GoTo Stay
                End If
            End If

            If i2 = 0 Then
                ' Even with no other reason, a pitcher with Pitcher_Role 6 is reassessed through
                ' fChangeLoogy, whose result becomes the code.
                If glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).Pitcher_Role = 6 Then
                    'loogy on deck - change guy in for any reason
                    i2 = AI_V4_Pitcher_Stuff.fChangeLoogy()
                    glData.AIReason = "Need to Change Loogy/Roogy"
                End If
            End If

            If i2 = 0 Then
                'bring back closer
                If AI_V4_Pitcher_Stuff.fWinningRunnerAtThePlate() = True Then
                    If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 1 Then
                        If glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).Pitcher_Role <> 6 Then  'not Loogy / Roogy
                            If glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).Pitcher_Role <> 99 Then  'not Closer
                                If AI_V4_Pitcher_Closer.fBringInCloser(True) = True Then
                                    GoTo Stay
                                Else
                                    'go to LLL/RRR if not already covered - swap this guy to the closer or find pitcher for AB
                                    If AI_V4_Pitcher_Stuff.fChangeLLRR = True Then
                                        If AI_V4_Pitcher_Closer.fBringInCloser(True) = True Then GoTo Stay
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End With

Stay:

        Return i2

    End Function

    ''' <summary>
    ''' Decides for a pitcher on temporary B ratings whether to replace him (1) or keep him (0), and
    ''' logs the reason on replacement. BFLeft is roster BF minus batters faced. With 1 out and 2
    ''' left (2 &lt;= 3 - 1), he is replaced whatever his EH rating.
    ''' </summary>
    Public Function KeepInTemp() As Integer
        'Are you worried about EH leaving on B Grades?

        Dim Result As Integer = 0
        Dim ResultMessage As String = ""
        Dim AIBat As Integer = 1 - glGame(glData.RTSGame).Bat

        Dim EHRating As Integer

        With glGA(glData.RTSGame).Team(AIBat).PitchStats(glGame(glData.RTSGame).Team(AIBat).PitcherUp)
            ' The die is rolled on every call, although only the zero-out branch for a nonzero EH
            ' uses it.
            Dim BandRoll As Integer = fGetInternetDie()
            Dim BFLeft As Integer = glGame(glData.RTSGame).glTeam(AIBat).PitchRoster(.id).BF - .BF(0)
            EHRating = glGame(glData.RTSGame).glTeam(AIBat).PitchRoster(.id).EH

            If EHRating = 0 Then
                'Do we need this guy for the remainder of the inning
                If BFLeft <= 3 - glGame(glData.RTSGame).Outs Then Result = 1 : ResultMessage = "BF Left <= Outs required"

                'have they given up runs on base in an unearned inning
                If glGame(glData.RTSGame).Outs < 2 Then
                    ' With EH 0, 3 or more RunOnB with fewer than 2 outs also forces the change.
                    ' If both tests apply, this message replaces the BF one.
                    If .RunOnB > 2 Then
                        Result = 1
                        ResultMessage = "3+ Run On B (EH=0)"
                    End If
                End If

            Else
                If BFLeft <= 3 - glGame(glData.RTSGame).Outs Then Result = 1 : ResultMessage = "BF Left <= Outs required"

                Select Case glGame(glData.RTSGame).Outs
                    Case 0
                        ' TempRoll makes the die test happen only once for this PitchStats entry,
                        ' so later zero-out calls rely on the BF test alone. With EH 3, a roll of
                        ' 1 to 3 replaces him.
                        If .TempRoll = False Then
                            If BandRoll <= EHRating Then
                                ResultMessage = "Die Roll Fails Die: " & Format(BandRoll, "") & " vs Rating: " & Format(EHRating, "")
                                Result = 1
                            End If
                            .TempRoll = True
                        End If
                    ' With EH above 0, one out needs only 1 RunOnB to force the change, and two
                    ' outs need 2.
                    Case 1
                        If .RunOnB > 0 Then
                            Result = 1
                            ResultMessage = "1+ Run On B (EH>0 1 Out)"
                        End If
                    Case 2
                        If .RunOnB > 1 Then
                            Result = 1
                            ResultMessage = "2+ Run On B (EH>0 2 Outs)"
                        End If
                End Select

            End If

        End With

        If Result = 1 Then
            TestOutputEHReplace(ResultMessage)
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Returns -1 when the lead value is negative and the batter plus the current runners could
    ''' cover it; otherwise it returns 0. Example: fGetLead -2 with a runner on first gives -2 + 2 =
    ''' 0, so -1; with bases empty it gives -1, so 0.
    ''' </summary>
    Public Function fTyingRunAtPlate() As Integer
        Dim Result As Integer

        Dim RunsDown As Integer = fGetLead
        Dim RunnersInFront As Integer = 1

        For i = 1 To 3
            If glGame(glData.RTSGame).Bases(i) > 0 Then RunnersInFront += 1
        Next

        If RunsDown < 0 Then
            If RunsDown + RunnersInFront >= 0 Then
                Result = -1
            End If
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Same test, but it also counts the on-deck batter by starting at 2. Example: fGetLead -3 with
    ''' runners on first and second gives -3 + 4 = 1, so -1.
    ''' </summary>
    Public Function fTyingRunOnDeck() As Integer
        Dim Result As Integer

        Dim RunsDown As Integer = fGetLead
        Dim RunnersInFront As Integer = 2


        For i = 1 To 3
            If glGame(glData.RTSGame).Bases(i) > 0 Then RunnersInFront += 1
        Next

        If RunsDown < 0 Then
            If RunsDown + RunnersInFront >= 0 Then
                Result = -1
            End If
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Like fTyingRunAtPlate, but the sum must exceed 0, so one more runner is needed. Example:
    ''' fGetLead -2 with one runner on gives 0 and returns 0; with two runners on it gives 1 and
    ''' returns -1.
    ''' </summary>
    Public Function fGoAheadRunAtPlate() As Integer
        Dim Result As Integer

        Dim RunsDown As Integer = fGetLead
        Dim RunnersInFront As Integer = 1

        For i = 1 To 3
            If glGame(glData.RTSGame).Bases(i) > 0 Then RunnersInFront += 1
        Next

        If RunsDown < 0 Then
            If RunsDown + RunnersInFront > 0 Then
                Result = -1
            End If
        End If

        Return Result

    End Function

    ''' <summary>
    ''' The on-deck form of fGoAheadRunAtPlate. Example: fGetLead -2 with bases empty gives -2 + 2 =
    ''' 0, which is not above 0, so it returns 0.
    ''' </summary>
    Public Function fGoAheadRunOnDeck() As Integer
        Dim Result As Integer

        Dim RunsDown As Integer = fGetLead
        Dim RunnersInFront As Integer = 2

        For i = 1 To 3
            If glGame(glData.RTSGame).Bases(i) > 0 Then RunnersInFront += 1
        Next

        If RunsDown < 0 Then
            If RunsDown + RunnersInFront > 0 Then
                Result = -1
            End If
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Returns True when a tired pitcher should come out for the given hook; any one test is
    ''' enough. The tests are: fGetBand (raised by one when the lead value is beyond 4 either way)
    ''' below 3 with hook 0, or equal to 1 with hook 1; the go-ahead run at the plate with two outs,
    ''' or the tying run at the plate otherwise; or RunOnB above both 0 and iHook.
    ''' </summary>
    Public Function ChangeOnTired(iHook As Integer) As Boolean
        Dim Result As Boolean = False

        'V4.6.8.3 - LHB tweak
        Dim CurrentBand As Integer = fGetBand()
        Dim OutputMessage As String = ""

        If Math.Abs(fGetLead) > 4 Then CurrentBand += 1

        'Is a second guy up in the lineup
        With glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp)

            'Runners on < 3
            If CurrentBand < 3 And iHook = 0 Then Result = True
            If CurrentBand = 1 And iHook = 1 Then Result = True

            'Are we in jeopardy of losing the lead
            If glGame(glData.RTSGame).Outs = 2 Then
                If fGoAheadRunAtPlate() <> 0 Then Result = True
            Else
                If fTyingRunAtPlate() <> 0 Then Result = True
            End If

            ' With hook 1 a RunOnB of 2 is needed, and with hook 0 a RunOnB of 1 is enough.
            If .RunOnB > 0 Then
                If .RunOnB > iHook Then Result = True
            End If

        End With

        Return Result
    End Function

End Module
