' Drives a game between plays. GameControl runs after each play: it files the finished
' play-by-play entry, updates double-play, fielding, LOB and pitcher-fatigue stats, handles the
' end of a half-inning or the end of the game, and then either finishes the game or readies the
' same plate appearance again. The other routines prepare the next pitch or at-bat, start a new
' half-inning, build the icon bars and status text, and undo AI moves or substitutions. Every
' routine reads and writes global state picked by glData.RTSGame: glGame holds live state (bases,
' outs, the current pitch, ThisPBP) and glGA holds the game record (scores, stats, the PBP list).
' Order matters: SetNextPBP appends the entry that GameControl later overwrites with ThisPBP, and
' the LOB routines add to that last entry.
Imports System.Windows

Module Game_Control
    ''' <summary>
    ''' sFirst False with no pitch on hold means a play has just finished and must be recorded.
    ''' sSave makes the code refresh ThisPBP for the same batter, as a hold does. In every call the
    ''' inning and game checks run, and ISStealing runs whenever the game is not over.
    ''' </summary>
    Public Sub GameControl(ByVal sFirst As Boolean, Optional ByVal sNoPlay As Boolean = False, Optional ByVal sSave As Boolean = False, Optional ByVal sNoStadium As Boolean = False, Optional ByVal sNoDisplayUpdate As Boolean = False)

        'always putting pitcher on Hold if Option is turned on for quick games
        glGame(glData.RTSGame).pitch.Hold = glGame(glData.RTSGame).pitch.HoldBase
        ' Read before anything below can change ThisPBP. At the end BlockAI becomes True only when
        ' the play being closed had ForwardBatter set to False.
        Dim RestoreBF As Boolean = glGame(glData.RTSGame).ThisPBP.ForwardBatter
        'This is for setting 3rd ball on HBP
        If glGame(glData.RTSGame).SetBalls2 = True Then glGame(glData.RTSGame).pitch.Hold = True
        glGame(glData.RTSGame).FieldSwap.Clear()
        ' Reset at once, so the forced hold from SetBalls2 applies to one call only.
        glGame(glData.RTSGame).SetBalls2 = False

        ' A held pitch keeps the same plate appearance open, so nothing is filed. The stat updates
        ' below run only for a finished play.
        If sFirst = False And glGame(glData.RTSGame).pitch.Hold = False Then
            glGame(glData.RTSGame).ReliefPitcherOption = 0
            ' NewOut is the out count after the play, while ThisPBP.Outs keeps the count from
            ' before it (set in SetNextPBP).
            glGame(glData.RTSGame).ThisPBP.NewOut = glGame(glData.RTSGame).Outs 'AS of V2.08
            glGame(glData.RTSGame).ThisPBP.Scoring = fGetScoring()
            glGame(glData.RTSGame).ThisPBP.Score(0) = glGA(glData.RTSGame).Team(0).Score 'NEW STUFF
            glGame(glData.RTSGame).ThisPBP.Score(1) = glGA(glData.RTSGame).Team(1).Score

            ' Any play with two or more outs counts as a double play for the fielding team. AddDP
            ' decides on its own whether the batter and pitcher also get GDP/DP credit.
            If glGame(glData.RTSGame).ThisPBP.NOOuts > 1 Then AddDP()

            ' Fielder IDs must be resolved before the copy on the next line, so the stored entry
            ' carries them.
            SetFielderID()
            ' Writes the finished play into the last PBP slot, the slot SetNextPBP appended when
            ' this plate appearance began.
            glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1) = glGame(glData.RTSGame).ThisPBP   'NEW STUFF

            If glGame(glData.RTSGame).ThisPBP.NOOuts > 0 Then AddFielderOuts()

        End If

        sFirst = False

        'SET UP ERERS
        If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).Tired = True Then glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).OnB = True
        ' The fatigue check is skipped after the game ends and for a pitcher already marked Tired.
        If glGA(glData.RTSGame).Over = False And glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).Tired = False Then CheckPitcherFatigue()
        ' Result 13 is excluded. The check looks at the batter's slot 0, whose base or throw
        ' result code is above 4.
        If glGame(glData.RTSGame).ThisPBP.Result <> 13 And (glGame(glData.RTSGame).ThisPBP.BaseResult(0) > 4 Or glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(0) > 4) Then
            'check for Error on the Play if not an Error on the PitchH
            If glGame(glData.RTSGame).ThisPBP.NOOuts = 0 Then AddEHBaserunner()
        End If

        'Need to clear down LOB and ER for new Inn
        If glGame(glData.RTSGame).Outs < 3 Then ClearInherited()
        ' Three outs end the half-inning. Inning state is cleared first, then stranded runners are
        ' counted from ThisPBP, and only then is the game-over test made with sEOI True.
        If glGame(glData.RTSGame).Outs > 2 Then
            ClearEndOfInnings()
            SetLOB_InnOver()
            If glGame(glData.RTSGame).CalledDoubles = True Then RollCalledDoubles()
            CheckGameOver(True)

            'Play a sound if runners on 2nd/3rd and it's the end of the inning (unless it's the end of the game)
            If glGA(glData.RTSGame).Over = False Then
                ' Bat 0 is the top half (see ShowPlayStatus). Live Bases still hold the runners
                ' here, because ClearBases runs only in SetNewInning.
                If glGame(glData.RTSGame).Bat = 0 Then
                    If glGame(glData.RTSGame).Bases(2) > 0 Or glGame(glData.RTSGame).Bases(3) > 0 Then
                        PlayMP3_Inn("chartbook\crowd\single")
                    End If
                End If
            End If

            ' InnOver is raised only in interactive play; auto games go on without this flag.
            If glGame(glData.RTSGame).Auto = False Then glGame(glData.RTSGame).InnOver = True
            SetRelieverB()
            SetMoundTrouble()
            SitDownPitcher_V4()
            ' Needed 10 marks a half-inning break, against 9 in the mid-inning branch below.
            glGame(glData.RTSGame).Needed = 10
            glData.KeyCount = 0
        Else
            ' The mid-inning test catches a home-team lead in the last inning or later, which ends
            ' the game before three outs.
            CheckGameOver(False)
            If glGA(glData.RTSGame).Over = True Then
                'This is for autoplays that are the last play of the period, so that I can set the balance bar
                glGame(glData.RTSGame).AutoContinueStop = True
                ' Runners still on base when the game ends mid-inning are counted as left on base.
                SetLOB_GameOver()
            Else
                glGame(glData.RTSGame).Needed = 9
            End If
            glData.KeyCount = 0
        End If

        If glGA(glData.RTSGame).Over = True Then
            ' FinishGame is skipped for a schedule entry that is already archived.
            If glScheduleDB(glGA(glData.RTSGame).id).Archived = False Then FinishGame()
        Else
            ' For a hold or a save, ThisPBP is refreshed in place for the same batter: the hands,
            ' the two-ball state and the base occupants are copied again, but no new PBP entry is
            ' made, and Batter and Base(0) are left alone.
            If glGame(glData.RTSGame).pitch.Hold = True Or sSave = True Then
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
                glGame(glData.RTSGame).ThisPBP.BFPBatter = True
                glGame(glData.RTSGame).ThisPBP.PitchH = fGetPitcherHand_New(0)
                glGame(glData.RTSGame).ThisPBP.BatH = fGetBatterHand()
                glGame(glData.RTSGame).ThisPBP.Last2Balls = glGame(glData.RTSGame).Balls2
                glGame(glData.RTSGame).ThisPBP.Bunt = False
                glGame(glData.RTSGame).ThisPBP.HR = False
                glGame(glData.RTSGame).ThisPBP.Base(1) = glGame(glData.RTSGame).Bases(1)
                glGame(glData.RTSGame).ThisPBP.Base(2) = glGame(glData.RTSGame).Bases(2)
                glGame(glData.RTSGame).ThisPBP.Base(3) = glGame(glData.RTSGame).Bases(3)

                ' Clears the first fielder slot so a credit from the interrupted pitch does not
                ' carry into the rest of the plate appearance.
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 0

            End If
            ISStealing()
            glGame(glData.RTSGame).BlockAI = (RestoreBF = False)
        End If


    End Sub
    ''' <summary>
    ''' Counts stranded runners when the game ends mid-inning. If the play had a throwing error, the
    ''' throw-base arrays are read instead of the plain ones. Each counted runner adds 1 to the
    ''' batting team's LOB and to the LOB of the last PBP entry.
    ''' </summary>
    Public Sub SetLOB_GameOver()
        Dim i As Integer
        Dim c As Integer
        If glGame(glData.RTSGame).ThisPBP.ThrowError = False Then
            For i = 1 To 3
                If glGame(glData.RTSGame).ThisPBP.Base(i) > 0 Then
                    c = glGame(glData.RTSGame).ThisPBP.BaseResult(i)
                    ' A runner is stranded when his result code is 0 (he did not move) or between
                    ' 5 and 7. For example, c = 0 or c = 6 counts and c = 3 is skipped.
                    If c <> 0 And (c < 5 Or c > 7) Then Continue For
                    glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).LOB = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).LOB + 1
                    glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).LOB = glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).LOB + 1
                End If
            Next i
            c = glGame(glData.RTSGame).ThisPBP.BaseResult(0)
            ' The batter in slot 0 counts only for codes 5 to 7; a 0 here exits because 0 < 5.
            If c < 5 Or c > 7 Then Exit Sub
            glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).LOB = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).LOB + 1
            glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).LOB = glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).LOB + 1
        Else
            ' Same test as above, applied to the throw-base positions and their results.
            For i = 1 To 3
                If glGame(glData.RTSGame).ThisPBP.ThrowBase(i) > 0 Then
                    c = glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(i)
                    If c <> 0 And (c < 5 Or c > 7) Then Continue For
                    glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).LOB = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).LOB + 1
                    glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).LOB = glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).LOB + 1
                End If
            Next i
            c = glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(0)
            If c < 5 Or c > 7 Then Exit Sub
            glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).LOB = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).LOB + 1
            glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).LOB = glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).LOB + 1
        End If

    End Sub
    ''' <summary>
    ''' Resets the per-half-inning state of the fielding team and of the live game: inherited
    ''' runners, steal flags on bases 1 to 3, the current pitcher's Track_18, earned-run tracking,
    ''' the count flags, loss of command and the baserunner flag.
    ''' </summary>
    Public Sub ClearEndOfInnings()
        Dim i As Integer

        'Set InheritedRunners
        For i = 0 To 5
            ' All six rows and three columns are zeroed. ClearInherited uses row 0, column 2 as
            ' the running total of the rows below it.
            glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).InheritedRunners(i, 0) = 0
            glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).InheritedRunners(i, 1) = 0
            glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).InheritedRunners(i, 2) = 0
        Next i

        With glGame(glData.RTSGame).Steal
            For i = 1 To 3
                .CanManualSteal(i) = False
                .IsStealing(i) = False
                If .StealCode(i) <> "" Then .StealCode(i) = ""
                .BlockSteal(i) = False
            Next i
            .CanCancel1st = False
        End With

        ' Only the pitcher on the mound at the end of the half-inning has this counter reset.
        glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).Track_18 = 0
        glGame(glData.RTSGame).UnEarned = False
        glGame(glData.RTSGame).InnUnEarned = False


        'EARNED RUNS
        glGame(glData.RTSGame).ERBase = ""
        glGame(glData.RTSGame).ERPitcher = ""
        glGame(glData.RTSGame).ERBaseRunner = ""


        glGame(glData.RTSGame).MissedOut = 0
        glGame(glData.RTSGame).MissedOutTot = 0
        glGame(glData.RTSGame).Balls2 = False
        glGame(glData.RTSGame).SetBalls2 = False
        glGame(glData.RTSGame).Strike2 = False
        glGame(glData.RTSGame).BuntDown = False

        ClearLossOfCommand()
        glGame(glData.RTSGame).BaseRunnerThisInnings = False
    End Sub
    ''' <summary>
    ''' Counts stranded runners at the end of a half-inning. Unlike SetLOB_GameOver, the runners are
    ''' read from Base/BaseResult even after a throwing error, and the batter is counted only when
    ''' there was no throwing error.
    ''' </summary>
    Public Sub SetLOB_InnOver()
        Dim i As Integer
        Dim c As Integer

        For i = 1 To 3
            If glGame(glData.RTSGame).ThisPBP.Base(i) > 0 Then
                c = glGame(glData.RTSGame).ThisPBP.BaseResult(i)
                ' Same stranding rule: result 0 or 5 to 7 counts, any other nonzero code does not.
                If c <> 0 And (c < 5 Or c > 7) Then Continue For
                glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).LOB = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).LOB + 1
                glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).LOB = glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).LOB + 1
            End If
        Next i

        If glGame(glData.RTSGame).ThisPBP.ThrowError = False Then
            c = glGame(glData.RTSGame).ThisPBP.BaseResult(0)
            ' The batter counts only for codes 5 to 7; otherwise the routine ends here.
            If c < 5 Or c > 7 Then Exit Sub
            glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).LOB = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).LOB + 1
            glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).LOB = glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).LOB + 1
        End If

    End Sub
    ''' <summary>
    ''' Each call adds one team double play for the fielding team. Only Result 6 also credits the
    ''' pitcher and charges the batter with a GDP. PutFielderDP runs in either case.
    ''' </summary>
    Public Sub AddDP()
        Dim iBatPos As Integer

        iBatPos = glGame(glData.RTSGame).ThisPBP.Batter


        glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).DP = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).DP + 1

        If glGame(glData.RTSGame).ThisPBP.Result = 6 Then
            ' The pitcher's DP array is split by the batter's hand (BatH), with index 0 as the
            ' total. PitchStats(0) on the next lines acts as the team-total row.
            glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).DP(glGame(glData.RTSGame).ThisPBP.BatH) = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).DP(glGame(glData.RTSGame).ThisPBP.BatH) + 1
            glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).DP(0) = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).DP(0) + 1

            glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(0).DP(0) = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(0).DP(0) + 1

            ' The batter's GDP uses the same layout: the BatH split, the index 0 total, and the
            ' BatStats(0) team row.
            glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(iBatPos).GDP(glGame(glData.RTSGame).ThisPBP.BatH) = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(iBatPos).GDP(glGame(glData.RTSGame).ThisPBP.BatH) + 1

            glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(iBatPos).GDP(0) = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(iBatPos).GDP(0) + 1
            glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(0).GDP(0) = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(0).GDP(0) + 1

        End If

        PutFielderDP()


    End Sub
    ''' <summary>
    ''' Resets everything tied to a single pitch. It replaces the pitch object, clears the scored
    ''' flags and the network option counters, rebuilds the dice, and then works out the lead runner
    ''' and whether pickoffs are finished.
    ''' </summary>
    Public Sub ClearPitchDown()
        Dim i As Integer
        For i = 0 To 3
            glData.AlreadyScored(i) = False
        Next i
        glGame(glData.RTSGame).ReRollString_New = ""

        ' The pitch object is replaced, so every pitch field (NoAction included) goes back to the
        ' c_Pitch defaults. Callers that need a field must save and restore it, as SetNextPitch
        ' does.
        glGame(glData.RTSGame).pitch = New c_Pitch
        glGame(glData.RTSGame).pitch.PitchCode = New c_PitchCode


        glGame(glData.RTSGame).Internet.OptionNeeded = 0
        glGame(glData.RTSGame).Internet.OptionArrived = 0

        glGame(glData.RTSGame).Dice.RerollFielder36 = 0
        glGame(glData.RTSGame).Dice.RerollFielder361 = 0
        glGame(glData.RTSGame).Dice.RerollFielder6 = 0
        glGame(glData.RTSGame).Dice.Col25155 = 0
        glGame(glData.RTSGame).Dice.FielderDieS = ""


        ' Set after the new c_Pitch is created; set earlier, it would be lost.
        glGame(glData.RTSGame).pitch.LeadRunner = CInt(fGetLeadRunner())

        'SEe if I can stop the manual steals
        If fManualSteal() = True Then
            ' PickoffOver is the opposite of fManualSteal: pickoffs stay open only while a manual
            ' steal is possible.
            glGame(glData.RTSGame).PickoffOver = False
        Else
            glGame(glData.RTSGame).PickoffOver = True
        End If

        ClearDice()

    End Sub
    ''' <summary>
    ''' NoAction is saved across ClearPitchDown because SetNewAB reads it to decide whether to open
    ''' a new PBP entry. NoAI True skips the at-bat display and the pre-at-bat AI.
    ''' </summary>
    Public Sub SetNextPitch()
        Dim bNoAction As Boolean = glGame(glData.RTSGame).pitch.NoAction
        ClearPitchDown()
        glGame(glData.RTSGame).pitch.NoAction = bNoAction
        SetNewAB(True)
    End Sub
    ''' <summary>
    ''' Resolves fielder position numbers in slots 1 to 5 into player IDs of the fielding team,
    ''' taken as 1 - ThisPBP.BatTeam rather than the live Bat. Empty slots (0) are left alone. The
    ''' catcher comes from position 2.
    ''' </summary>
    Public Sub SetFielderID()
        Dim ind As Integer
        For ind = 1 To 5
            If glGame(glData.RTSGame).ThisPBP.Fielder(ind) > 0 Then glGame(glData.RTSGame).ThisPBP.FielderID_Box(ind) = fGetFielderID(1 - glGame(glData.RTSGame).ThisPBP.BatTeam, glGame(glData.RTSGame).ThisPBP.Fielder(ind)).ID
            If glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(ind) > 0 Then glGame(glData.RTSGame).ThisPBP.ThrowErrorFielderID_Box(ind) = fGetFielderID(1 - glGame(glData.RTSGame).ThisPBP.BatTeam, glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(ind)).ID
        Next ind
        glGame(glData.RTSGame).ThisPBP.Catcher = fGetFielderID(1 - glGame(glData.RTSGame).ThisPBP.BatTeam, 2).ID
    End Sub
    ''' <summary>
    ''' A pitcher in any slot other than 1 is marked Tired once batters faced reach the roster
    ''' Relief value plus AddBF. For example, Relief 6 with AddBF 2 gives a limit of 8, so he is
    ''' Tired from the 8th batter on. The current pitcher's EHBaserunners is also reset.
    ''' </summary>
    Public Sub SetRelieverB()
        'Reliever B Stuff
        'Need to check if the Pitcher has gone to Reliever B
        Dim iPitcher As Integer
        Dim ip As Integer
        Dim irelief As Integer
        iPitcher = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
        glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(iPitcher).EHBaserunners = 0
        ip = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(iPitcher).id
        If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp <> 1 Then
            irelief = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(ip).Relief + glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(iPitcher).AddBF
            If fGetBF(iPitcher, 1 - glGame(glData.RTSGame).Bat) >= irelief Then
                glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(iPitcher).Tired = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Resets EHBaserunners again and clears the mound-trouble text when the MoundTrouble flag is
    ''' off, so stale text does not outlive the condition.
    ''' </summary>
    Public Sub SetMoundTrouble()
        Dim iPitcher As Integer
        iPitcher = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
        glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(iPitcher).EHBaserunners = 0
        If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(iPitcher).MoundTroubleString <> "" Then
            If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(iPitcher).MoundTrouble = False Then glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(iPitcher).MoundTroubleString = ""
        End If

    End Sub
    ''' <summary>
    ''' Starts a new plate appearance. A new PBP entry is opened unless the pitch had NoAction, then
    ''' the pitch, the substitution state and the dice are cleared. The display and the pre-at-bat
    ''' AI run unless NoAI is set, and the fielders are placed. In interactive play a
    ''' pre-substitution snapshot is saved, which Undo_Sub later restores with LoadPreSub.
    ''' </summary>
    Public Sub SetNewAB(Optional ByVal NoAI As Boolean = False, Optional ByVal bOver As Boolean = False)


        If glGame(glData.RTSGame).pitch.NoAction = False Then
            'This only affects close plays where it's not confirmed if an out or not
            'This doesn't affect SB/SF/1stop out
            SetNextPBP()
        End If

        ClearPitchDown()

        ' The chartbook panel is cleared only when a person is watching and not entering plays.
        If glGame(glData.RTSGame).Auto = False And glGame(glData.RTSGame).Input = False Then glSeasonW.stk_Chartbook.Children.Clear()

        ClearSubbing()
        ClearDice()

        If NoAI = False Then

            DisplayNewAB(True, True)

            'This must be done before Pitcher Gets Tired AI so that isn't found as a reliever
            PreABAI(bOver)

        End If

        'Make sure we put the names on the field
        SetInField()
        UpdateFieldAB()


        'Need to do a Presub save here, to undo the sub when playing back PBP is called.
        If glGame(glData.RTSGame).Auto = False Then SavePreSub(glData.RTSGame)

    End Sub
    ''' <summary>
    ''' Resets per-at-bat substitution flags for runners (1 to 3) and defenders (0 to 9). BlockAI is
    ''' lifted when the fielding team lost its pitcher or a fielder, or when any of its nine lineup
    ''' slots holds a position above 10. The current pitcher and batter UIDs are stored as the
    ''' baseline for later substitutions.
    ''' </summary>
    Public Sub ClearSubbing()

        glGame(glData.RTSGame).Subbing.AutoSubbed = False
        Dim ind As Integer
        For ind = 1 To 3
            glGame(glData.RTSGame).Subbing.ReplaceBR(ind) = False
            glData.Steal(ind) = False

        Next ind

        For ind = 0 To 9
            glGame(glData.RTSGame).Subbing.ReplaceDef(ind) = False
        Next ind

        If fPitcherGone(1 - glGame(glData.RTSGame).Bat) = True Then glGame(glData.RTSGame).BlockAI = False
        'If a fielder has gone then blockAI = false
        If fFielderGone() = True Then glGame(glData.RTSGame).BlockAI = False
        'If batter is gone then BlockAI = False
        For ind = 1 To 9
            ' Each lineup slot maps to a BatStats index, whose Field.POS is the player's current
            ' position code.
            If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Lineup(ind)).Field.POS > 10 Then glGame(glData.RTSGame).BlockAI = False
        Next ind

        glGame(glData.RTSGame).Subbing.Start = False
        glGame(glData.RTSGame).Subbing.HaveSubbed = False
        glGame(glData.RTSGame).Subbing.OldPitcher = fGetPitcherUID()
        glGame(glData.RTSGame).Subbing.OldBatter = fGetBatterUID()
    End Sub
    ''' <summary>
    ''' LoadPreAI would overwrite the AIBat and AIPitch choices, so they are saved first and put
    ''' back at the end. CanOverRide lets SetFieldIcons show the Sub icon even when auto-sub is on.
    ''' </summary>
    Public Sub Undo_AI()

        Dim bBat As Boolean = glGame(glData.RTSGame).AIBat
        Dim bPitch As Boolean = glGame(glData.RTSGame).AIPitch

        'Now Load the PreAI
        LoadPreAI(glData.RTSGame)
        glGame(glData.RTSGame).CanOverRide = True

        'Lets make sure the infield is positioned properly
        SetInField()

        'Make Sure Screen shows the correct stuff'
        DisplayNewAB(False)

        glGame(glData.RTSGame).AIPitch = bPitch
        glGame(glData.RTSGame).AIBat = bBat

    End Sub
    ''' <summary>
    ''' Restores the snapshot from SavePreSub and starts a fresh glSub. HaveSubbed is cleared so
    ''' SetFieldIcons stops showing the Undo_Sub icon.
    ''' </summary>
    Public Sub Undo_Sub()
        LoadPreSub(glData.RTSGame)
        glGame(glData.RTSGame).Subbing.HaveSubbed = False
        glSub.OldPitcher = Nothing
        glSub = New c_Sub
        SetInField()
        DisplayNewAB(False)
        'Make Sure Screen shows the correct stuff'
    End Sub
    ''' <summary>
    ''' Starts a half-inning: outs, bases and reroll flags are reset, and Bat moves 0 to 1, or 1 to
    ''' 2, which wraps to 0 and advances the inning. Under the extra-inning rule a runner is then
    ''' placed on second before PlayNewInning runs.
    ''' </summary>
    Public Sub SetNewInning()
        Dim dTon As Integer
        Dim iPos As Integer
        Dim val As Integer
        Dim iPitcherDef As Integer

        glGame(glData.RTSGame).Outs = 0
        ClearBases()
        glGame(glData.RTSGame).ReRoll_Col3 = False
        glGame(glData.RTSGame).ReRoll_Col4 = False
        glGame(glData.RTSGame).ReRoll_Col5 = False


        iPitcherDef = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
        glGame(glData.RTSGame).Bat = glGame(glData.RTSGame).Bat + 1
        If glGame(glData.RTSGame).Bat = 2 Then
            glGA(glData.RTSGame).inn_2020 = glGA(glData.RTSGame).inn_2020 + 1
            ' val is never assigned, so each team gets a new inning score entry of 0.
            glGA(glData.RTSGame).Team(0).InnScore.Add(val) 'NEW STUFF
            glGA(glData.RTSGame).Team(1).InnScore.Add(val) 'NEW STUFF
            glGame(glData.RTSGame).Bat = 0
        End If

        With glGA(glData.RTSGame)
            ' Runs only in innings past NoInns and only when Rules2020 is nonzero.
            If .inn_2020 > .NoInns And CLng(glSeasonOptions.Rules2020) <> 0 Then
                ' The runner is the batter before the one due up, wrapping around the lineup:
                ' BatterUp 1 gives slot 0, which becomes 9.
                iPos = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp - 1

                If iPos = 0 Then iPos = 9

                dTon = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(iPos)

                dTon = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(dTon).id

                Dim iTonA As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(dTon).UID

                Dim iPitcher As Integer = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).id
                Dim iTonB As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).PitchRoster(iPitcher).UID

                ' If that player is the batting team's current pitcher (same UID), the slot before
                ' him is used instead, again wrapping from 0 to 9.
                If iTonA = iTonB Then
                    iPos = iPos - 1
                    If iPos = 0 Then iPos = 9
                End If

                iPos = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(iPos)

                glGame(glData.RTSGame).Bases(2) = iPos

                glGame(glData.RTSGame).SillySecond = True
                ' BasesEarned(2) = -1 marks the placed runner, alongside the SillySecond flag.
                glGame(glData.RTSGame).BasesEarned(2) = -1
            End If
        End With

        PlayNewInning()
    End Sub
    Public Sub ClearBases()

        Dim i As Integer
        ' Index 0, the batter's slot, is cleared along with bases 1 to 3.
        For i = 0 To 3
            glGame(glData.RTSGame).Bases(i) = 0
            glGame(glData.RTSGame).OldBases(i) = 0
            glGame(glData.RTSGame).BasesPitcher(i) = 0
            glGame(glData.RTSGame).Steal.StealCode(i) = ""
            glGame(glData.RTSGame).Steal.BlockSteal(i) = False
            glGame(glData.RTSGame).Steal.PH(i) = False
        Next i

    End Sub
    ''' <summary>
    ''' Does nothing in auto play. Otherwise it redraws the scoreboard, both lineups, the batter and
    ''' pitcher cards, the field, the matchup and the icons. bEmergency skips the start-of-pitch
    ''' dice and the reliever check; Input mode skips only the dice.
    ''' </summary>
    Public Sub DisplayNewAB(Optional ByVal noField As Boolean = False, Optional ByVal bLock As Boolean = False, Optional ByVal bEmergency As Boolean = False)
        If glGame(glData.RTSGame).Auto = True Then Exit Sub

        DisplayScoreboard()

        DisplayLineup(0, False)
        DisplayLineup(1, False)

        ShowBatCard(1, fGetBatter(glGame(glData.RTSGame).Bat).ID, False, Nothing, Nothing, Nothing)
        ShowPitchCard(1, fGetPitcher(1 - glGame(glData.RTSGame).Bat, -1).id, fGetTiredNote(), Nothing, Nothing, Nothing, glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp)
        If noField = False Then UpdateFieldAB()

        If glUserOptions.ShowMatchup = True Then ShowBPMatchup()
        SetFieldIcons()

        If bEmergency = False Then

            If glGame(glData.RTSGame).Input = False Then SetStartOfPitchDice(bLock)


            'Check for Reliever Option
            CheckPitcherOption()

        End If

    End Sub
    ''' <summary>
    ''' Rebuilds both icon bars from scratch on each call. Icon size is one twentieth of the window
    ''' height; for example, 800 gives 40. With AutoHideIcons the first bar stays in place but has
    ''' opacity 0.
    ''' </summary>
    Public Sub SetFieldIcons()

        Dim iIconOp As Single = 1
        If glUserOptions.AutoHideIcons Then iIconOp = 0

        With glSeasonW.stk_iconsnew
            .Children.Clear()


            ' The Scenario, Undo_Sub and Undo_AI icons appear only in interactive,
            ' non-auto-continue play and only while the game is on.
            If glGame(glData.RTSGame).Auto = False And glGame(glData.RTSGame).AutoContinue = False Then

                'Scenarios
                If glData.Test = True And glGA(glData.RTSGame).Over = False Then AddIcon("Scenario", glSeasonW.stk_iconsnew, CInt(glSeasonW.ActualHeight / 20), True, 16, True)


                'Undo Sub
                If glGame(glData.RTSGame).Subbing.HaveSubbed = True And glGA(glData.RTSGame).Over = False Then AddIcon("Undo_Sub", glSeasonW.stk_iconsnew, CInt(glSeasonW.ActualHeight / 20), True, 6, True)


                If glGame(glData.RTSGame).CanAIUndo = True And glGA(glData.RTSGame).Over = False Then AddIcon("Undo_AI", glSeasonW.stk_iconsnew, CInt(glSeasonW.ActualHeight / 20), True, 7, True)

            End If

            If glGA(glData.RTSGame).Over = False Then
                ' The Sub icon is shown when the fielding team is not auto-subbing, or after an
                ' Undo_AI set CanOverRide.
                If fAutoSub(1 - glGame(glData.RTSGame).Bat) = False Or glGame(glData.RTSGame).CanOverRide = True Then AddIcon("Sub", glSeasonW.stk_iconsnew, CInt(glSeasonW.ActualHeight / 20), True, 15, True)

                'Matchup
                If glUserOptions.ShowMatchup = False Then AddIcon("matchup", glSeasonW.stk_iconsnew, CInt(glSeasonW.ActualHeight / 20), True, 8, True)


                If glInternet.Connected = False Then
                    AddIcon("Computer", glSeasonW.stk_iconsnew, CInt(glSeasonW.ActualHeight / 20), True, 9, True)
                    AddIcon("AI", glSeasonW.stk_iconsnew, CInt(glSeasonW.ActualHeight / 20), True, 10, True)
                End If

            End If

            .Opacity = iIconOp
            .Visibility = Visibility.Visible

        End With

        With glSeasonW.stk_Icon2
            .Children.Clear()

            'Hiding these Options in a network game

            If glGame(glData.RTSGame).Auto = False And glGame(glData.RTSGame).AutoContinue = False Then

                'Replay file, keep the Done first for placement
                If glRTS.InProgress = True Then

                    If glGame(glData.RTSGame).Input = False Then AddIcon("Replay_NetworkS", glSeasonW.stk_Icon2, CInt(glSeasonW.ActualHeight / 20), True, 12, False)

                End If

                If glGA(glData.RTSGame).Over = False Then

                    If glInternet.Connected = False Then
                        ' Offline only. The score icon appears when the Undo option is off. Input
                        ' mode always shows both eraser icons; otherwise one eraser appears when
                        ' Undo is on and CanUndo is set.
                        If glSeasonOptions.Undo = False Then AddIcon("score", glSeasonW.stk_Icon2, CInt(glSeasonW.ActualHeight / 20), True, 2, True)

                        'New Eraser for actual System Change
                        If glGame(glData.RTSGame).Input = True Then
                            AddIcon("eraser", glSeasonW.stk_Icon2, CInt(glSeasonW.ActualHeight / 20), True, 24, True)
                            AddIcon("eraser_inn", glSeasonW.stk_Icon2, CInt(glSeasonW.ActualHeight / 20), True, 25, True)
                        ElseIf glSeasonOptions.Undo = True And glGame(glData.RTSGame).CanUndo = True Then
                            AddIcon("eraser", glSeasonW.stk_Icon2, CInt(glSeasonW.ActualHeight / 20), True, 24, True)
                        End If

                    End If

                    'Disc
                    If (glInternet.Connected = False Or (Internet_Control.AmIBattingTeam() = False And glInternet.Windup = False)) Then AddIcon("Disc", glSeasonW.stk_Icon2, CInt(glSeasonW.ActualHeight / 20), True, 5, True)


                    If glUserOptions.EditParks = True Then AddIcon("EditPark", glSeasonW.stk_Icon2, CInt(glSeasonW.ActualHeight / 20), True, 17, True)

                Else
                    ' Once the game is over, the Exit icon is offered offline or to the host (not
                    ' the client).
                    If glInternet.Connected = False Or glInternet.AmIClient = False Then AddIcon("Exit", glSeasonW.stk_Icon2, CInt(glSeasonW.ActualHeight / 20), True, 5, True)
                End If

            End If

            .Opacity = 1
            .Visibility = Visibility.Visible
        End With

    End Sub
    ''' <summary>
    ''' Does nothing during auto-continue. It builds a new full-substitution record from the batting
    ''' team's nine lineup slots (player id and position) and then shows the substitution field.
    ''' </summary>
    Public Sub BatFullSubs()
        If glGame(glData.RTSGame).AutoContinue = True Then Exit Sub
        Dim ind2 As Integer


        glSub = New c_Sub
        glSub.Bat = True
        glGame(glData.RTSGame).QuickSubID = 0
        Dim TeamInd As Integer = glGame(glData.RTSGame).Bat
        With glGame(glData.RTSGame)

            For ind2 = 1 To 9
                With glGA(glData.RTSGame).Team(TeamInd).BatStats(.Team(TeamInd).Lineup(ind2))
                    glSub.Lineup(ind2) = .id
                    glSub.Field(ind2) = .Field.POS
                    ' This uses the batting team's own current pitcher (Bat, not 1 - Bat). It and
                    ' PitcherSlot get the same values on every pass of the loop.
                    glSub.OldPitcher = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).id
                    glSub.PitcherSlot = glGame(glData.RTSGame).Team(TeamInd).PitcherSlot

                End With
            Next ind2
        End With

        glSub.Full = True

        glSeasonW.stk_ReRolls.Children.Clear()


        glSub.Showing = 4


        ShowSubField()

    End Sub
    Public Sub ShowEmergency()

        With glSeasonW.stk_Icon1
            .Children.Clear()
            .HorizontalAlignment = System.Windows.HorizontalAlignment.Left

            If glGame(glData.RTSGame).Auto = False And glGame(glData.RTSGame).AutoContinue = False Then AddIcon("Ejected", glSeasonW.stk_Icon1, CInt(glSeasonW.ActualHeight / 40), True, 911, False)

        End With

    End Sub
    Public Sub HideEmergency()
        ' Unlike ShowEmergency, the icon panel is cleared only in interactive, non-auto-continue
        ' play.
        If glGame(glData.RTSGame).Auto = False And glGame(glData.RTSGame).AutoContinue = False Then

            With glSeasonW.stk_Icon1
                .Children.Clear()
            End With
        End If
    End Sub
    ''' <summary>
    ''' Starts from the team's AutoSub option. In a network game, the team this side does not
    ''' control is always reported as auto-subbed. For example, a client running team 1 gets True
    ''' for team 0.
    ''' </summary>
    Public Function fAutoSub(ByVal iT As Object) As Boolean
        fAutoSub = glGame(glData.RTSGame).AutoOptions.AutoSub(iT)
        If glInternet.Connected = True Then
            If glInternet.AmIClient Then
                If iT <> glGame(glData.RTSGame).Internet.ClientTeam Then fAutoSub = True
            Else
                If iT <> glGame(glData.RTSGame).Internet.ServerTeam Then fAutoSub = True
            End If
        End If
    End Function
    Public Sub Options_Click()
        glData.ToOptions = 3
        DisplayOptionsScreen()
        glSeasonW.g_Stadium.Visibility = Visibility.Collapsed

    End Sub
    Public Sub BoxScore_click()


        glData.StadiumScreenMenu = 2
        DisplayBoxscore(True)
        glSeasonW.dp_stadiumboxscore.Visibility = Visibility.Visible


    End Sub
    ''' <summary>
    ''' Builds the status line with the markup tokens already used in this string format and passes
    ''' it, with the T9 suffix, to ChartBookComm_New. Only outs 0 to 2 add text; three outs add
    ''' nothing.
    ''' </summary>
    Public Sub ShowPlayStatus()

        Dim sPBP_Send As String = ""
        Dim iBatter As Integer
        Dim iPitcher As Integer
        'Top of the 2nd of the 9nd, One Out, 0 on, 00 Out. ($BGreg Burke}$X batting against {$RTom Zachry}$X.
        glSeasonW.stk_ReRolls.Children.Clear()
        AddBlankLine()

        glData.Comm_Des.Clear()

        If glGame(glData.RTSGame).Bat = 0 Then
            sPBP_Send = "[DTop[X of the [D"
        Else
            sPBP_Send = "[DBottom[X of the [D"
        End If

        sPBP_Send = sPBP_Send & fGetTH(glGA(glData.RTSGame).inn_2020) & "[X. "

        Select Case glGame(glData.RTSGame).Outs
            Case 0
                sPBP_Send = sPBP_Send & "Nobody Out"
            Case 1
                sPBP_Send = sPBP_Send & "One Out"
            Case 2
                sPBP_Send = sPBP_Send & "Two Outs"
        End Select
        sPBP_Send = sPBP_Send & ", " & fGetBaseSituationNow() & ". "

        iBatter = fGetBatterID()

        sPBP_Send = sPBP_Send & "[D" & Trim(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(iBatter).sName) & "[X facing [D"
        iPitcher = fGetPitcherID()
        sPBP_Send = sPBP_Send & Trim(glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(iPitcher).sName)

        ChartBookComm_New(sPBP_Send & "T9")

    End Sub
    ''' <summary>
    ''' Encodes occupancy of 1st, 2nd and 3rd as a three-character key, for example runners on 1st
    ''' and 3rd give "101", which maps to "Men on 1st and 3rd". All eight keys are handled. iG of 0
    ''' or more selects another game instead of RTSGame.
    ''' </summary>
    Public Function fGetBaseSituationNow(Optional iG As Integer = -1) As String
        Dim sTMP As String = ""
        Dim i As Integer = glData.RTSGame
        If iG > -1 Then i = iG
        Dim sS As String

        If glGame(i).Bases(1) > 0 Then
            sS = "1"
        Else
            sS = "0"
        End If

        If glGame(i).Bases(2) > 0 Then
            sS = sS & "1"
        Else
            sS = sS & "0"
        End If

        If glGame(i).Bases(3) > 0 Then
            sS = sS & "1"
        Else
            sS = sS & "0"
        End If

        Select Case sS
            Case "000"
                sTMP = "Bases Empty"
            Case "100"
                sTMP = "Man on 1st"
            Case "110"
                sTMP = "Men on 1st and 2nd"
            Case "101"
                sTMP = "Men on 1st and 3rd"
            Case "111"
                sTMP = "Bases Loaded"
            Case "010"
                sTMP = "Man on 2nd"
            Case "011"
                sTMP = "Men on 2nd and 3rd"
            Case "001"
                sTMP = "Man on 3rd"
        End Select

        fGetBaseSituationNow = sTMP
    End Function

    Public Sub ClearDice()
        glGame(glData.RTSGame).Dice = New c_Dice
    End Sub
    ''' <summary>
    ''' Opens the next PBP entry, seeds it with the runners, the batter's lineup index (also in
    ''' Base(0)), the pitcher slot, the outs before the play, the hands and all-zero steal strings,
    ''' and appends it. Then it stores win-probability data on the entry just finished and calls
    ''' AllocateWPA.
    ''' </summary>
    Public Sub SetNextPBP()
        glGame(glData.RTSGame).ThisPBP = New c_PBP
        With glGame(glData.RTSGame).ThisPBP
            .Base(1) = glGame(glData.RTSGame).Bases(1)
            .Base(2) = glGame(glData.RTSGame).Bases(2)
            .Base(3) = glGame(glData.RTSGame).Bases(3)
        End With
        'New stuff for v.2.07, I am putting this in here so that I dont have to do this multiple times later
        Dim iBatter As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp
        ' BatterUp is a batting-order slot; Lineup turns it into the BatStats index stored as
        ' Batter and Base(0).
        iBatter = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(iBatter)
        glGame(glData.RTSGame).ThisPBP.Base(0) = iBatter
        glGame(glData.RTSGame).ThisPBP.Batter = iBatter
        glGame(glData.RTSGame).ThisPBP.Pitcher = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
        glGame(glData.RTSGame).ThisPBP.Outs = glGame(glData.RTSGame).Outs


        glGame(glData.RTSGame).ThisPBP.BatTeam = glGame(glData.RTSGame).Bat
        glGame(glData.RTSGame).ThisPBP.Inns = glGA(glData.RTSGame).inn_2020

        glGame(glData.RTSGame).ThisPBP.Scoring = ""

        glGame(glData.RTSGame).ThisPBP.BatterUp = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
        glGame(glData.RTSGame).ThisPBP.BFPBatter = True
        glGame(glData.RTSGame).ThisPBP.PitchH = fGetPitcherHand_New(0)
        glGame(glData.RTSGame).ThisPBP.BatH = fGetBatterHand()
        glGame(glData.RTSGame).ThisPBP.Last2Balls = glGame(glData.RTSGame).Balls2
        glGame(glData.RTSGame).ThisPBP.Bunt = False
        glGame(glData.RTSGame).ThisPBP.HR = False
        glGame(glData.RTSGame).ThisPBP.IBB = False
        glGame(glData.RTSGame).ThisPBP.StealBox = "000000000000"
        glGame(glData.RTSGame).ThisPBP.CaughtStealBox = "000000000000"


        glGA(glData.RTSGame).PBP.Add(glGame(glData.RTSGame).ThisPBP)

        Dim ind As Integer
        Dim Fielderid As Integer
        ' The baseline is 50 while the list has three entries or fewer. After that it is the value
        ' stored in Fielder(0) of the entry two before the new one.
        If glGA(glData.RTSGame).PBP.Count - 1 < 3 Then
            Fielderid = 50
        Else
            Fielderid = glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1 - 2).Fielder(0)
        End If
        ind = fGetWPA(glGA(glData.RTSGame).PBP.Count - 1)
        ' The finished entry (one before the new one) gets the new value in Fielder(0) and the
        ' change from the baseline in Out(0). For example, a baseline of 52 and an fGetWPA result
        ' of 57 store 57 and 5.
        glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1 - 1).Out(0) = ind - Fielderid
        glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1 - 1).Fielder(0) = ind

        'setup output for WPA on the fielder
        AllocateWPA(False, 0)
    End Sub
    ''' <summary>
    ''' Credits the play's outs to the player at each of the nine positions and to the team row,
    ''' BatStats(0). It then walks BoxOrder and removes positions 2 to 9 that have no outs played
    ''' from each player's list.
    ''' </summary>
    Public Sub AddFielderOuts()
        Dim ind1 As Integer
        Dim outs As Integer
        Dim bo As Double
        Dim i As Double
        Dim iBatterID As Integer
        For ind1 = 1 To 9
            outs = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(ind1)
            glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(outs).Field.Played(ind1) = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(outs).Field.Played(ind1) + glGame(glData.RTSGame).ThisPBP.NOOuts
            glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(outs).Field.Played(0) = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(outs).Field.Played(0) + glGame(glData.RTSGame).ThisPBP.NOOuts

            glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(0).Field.Played(ind1) = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(0).Field.Played(ind1) + glGame(glData.RTSGame).ThisPBP.NOOuts
            glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(0).Field.Played(0) = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(0).Field.Played(0) + glGame(glData.RTSGame).ThisPBP.NOOuts
        Next ind1
        ' BoxOrder holds two-character IDs, so "0305" yields players 3 and 5.
        bo = Len(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BoxOrder) / 2
        For i = 1 To bo
            iBatterID = Val(Mid(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BoxOrder, 1 + ((i - 1) * 2), 2))
            With glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(iBatterID)
                For ind1 = 0 To 5
                    Select Case .Field.PosString(ind1)
                        Case 2 To 9
                            ' A position with zero outs played is removed by shifting slots after
                            ' it left and zeroing slot 5. For example, [7,9,0,...] with Played(7)
                            ' = 0 becomes [9,0,...]. Position 1 is never removed.
                            If .Field.Played(.Field.PosString(ind1)) = 0 Then
                                For outs = ind1 To 4
                                    .Field.PosString(outs) = .Field.PosString(outs + 1)
                                Next outs
                                .Field.PosString(5) = 0
                            End If
                    End Select


                Next ind1
            End With
        Next i
    End Sub
    ''' <summary>
    ''' Keeps the fielding team's inherited runners in line with the live bases. Empty bases clear
    ''' every row. Otherwise, while the total in row 0, column 2 exceeds the occupied bases, the
    ''' first row from 1 to 5 with a positive count and the total each drop by 1. This is checked at
    ''' most three times.
    ''' </summary>
    Public Sub ClearInherited()
        Dim ind1 As Integer
        Dim iBase As Integer
        If glGame(glData.RTSGame).Bases(1) = 0 And glGame(glData.RTSGame).Bases(2) = 0 And glGame(glData.RTSGame).Bases(3) = 0 Then
            For ind1 = 0 To 5
                glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).InheritedRunners(ind1, 0) = 0
                glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).InheritedRunners(ind1, 1) = 0
                glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).InheritedRunners(ind1, 2) = 0
            Next ind1

        Else
            For ind1 = 1 To 3
                ' iBase is the number of occupied bases, 0 to 3.
                If glGame(glData.RTSGame).Bases(ind1) > 0 Then iBase = iBase + 1

            Next ind1

            ' For example, a total of 3 with row 1 = 1, row 2 = 2 and one occupied base: row 1
            ' goes to 0 (total 2), then row 2 goes to 1 (total 1), then the third check fails.
            If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).InheritedRunners(0, 2) > iBase Then
                For ind1 = 1 To 5
                    If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).InheritedRunners(ind1, 2) > 0 Then
                        glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).InheritedRunners(ind1, 2) = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).InheritedRunners(ind1, 2) - 1
                        glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).InheritedRunners(0, 2) = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).InheritedRunners(0, 2) - 1
                        Exit For
                    End If
                Next ind1
            End If
            If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).InheritedRunners(0, 2) > iBase Then
                For ind1 = 1 To 5
                    If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).InheritedRunners(ind1, 2) > 0 Then
                        glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).InheritedRunners(ind1, 2) = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).InheritedRunners(ind1, 2) - 1
                        glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).InheritedRunners(0, 2) = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).InheritedRunners(0, 2) - 1
                        Exit For
                    End If
                Next ind1
            End If
            If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).InheritedRunners(0, 2) > iBase Then
                For ind1 = 1 To 5
                    If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).InheritedRunners(ind1, 2) > 0 Then
                        glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).InheritedRunners(ind1, 2) = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).InheritedRunners(ind1, 2) - 1
                        glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).InheritedRunners(0, 2) = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).InheritedRunners(0, 2) - 1
                        Exit For
                    End If
                Next ind1
            End If
        End If
    End Sub
    ''' <summary>
    ''' sEOI True runs the end-of-half-inning rules; False runs the mid-inning walk-off rule. Team 1
    ''' bats in the bottom half. inn_2020 &gt; NoInns - 1 means the scheduled last inning or later.
    ''' </summary>
    Public Sub CheckGameOver(ByVal sEOI As Boolean)

        If sEOI = True Then
            ' After the top of the scheduled last inning with the home team ahead, the game ends
            ' and ScoreX is set, since the bottom half is not played.
            If glGA(glData.RTSGame).inn_2020 = glGA(glData.RTSGame).NoInns Then
                If glGame(glData.RTSGame).Bat = 0 Then
                    If glGA(glData.RTSGame).Team(1).Score > glGA(glData.RTSGame).Team(0).Score Then
                        glGA(glData.RTSGame).Over = True
                        glGA(glData.RTSGame).ScoreX = True
                    End If
                End If
            End If
            ' After any bottom half from the last inning on, the game ends unless the score is
            ' tied.
            If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 1 And glGame(glData.RTSGame).Bat = 1 Then
                If glGA(glData.RTSGame).Team(1).Score <> glGA(glData.RTSGame).Team(0).Score Then
                    glGA(glData.RTSGame).Over = True
                End If
            End If
        Else
            ' Mid-inning, a home lead in the bottom of the last inning or later ends the game at
            ' once. For example, with NoInns 9, a run that makes it 4-3 in the bottom of the 9th
            ' ends it.
            If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 1 And glGame(glData.RTSGame).Bat = 1 Then
                If glGA(glData.RTSGame).Team(1).Score > glGA(glData.RTSGame).Team(0).Score Then
                    glGA(glData.RTSGame).Over = True
                End If
            End If
        End If

        ' The no-hitter check runs only when the game ended in interactive play.
        If glGA(glData.RTSGame).Over = True And glGame(glData.RTSGame).Auto = False Then
            CheckRadioNoHitter()
        End If
    End Sub

End Module
