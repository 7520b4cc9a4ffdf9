Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

''' <summary>
''' Runs the schedule's remaining games one after another, forcing the season options needed for
''' unattended play and putting them back when it finishes.
''' </summary>
Module Game_Autoplay
    ''' <summary>
    ''' Sized in the AP_Quick path to one row per team and eight columns.
    ''' </summary>
    Public RAFTPark(,) As Object

    ''' <summary>
    ''' Dispatches on the Tag of the clicked element. glData.Lock is always cleared at the end,
    ''' whichever branch ran.
    ''' </summary>
    Sub AP_Click(sender As Object, e As RoutedEventArgs)
        Select Case CType(sender, FrameworkElement).Tag
            Case "AP_Day"
                AutoPlayGame(False, True, False)

            Case "AP_Week"
                AutoPlayGame(False, False, False, True)

            Case "AP_Month"
                AutoPlayGame(False, False, True)

            Case "AP_Round"
                AutoPlayGame(False, False, False, False, False, True)

            ' Only offered when glData.Test is on. It zeroes these counters, plays every remaining
            ' game without updating the schedule per game, and prints each rostered pitcher's
            ' figures.
            Case "AP_Quick"
                glTestBalk = 0
                glData.Bunt1O = 0
                glData.Bunt1OHigh = 0

                ReDim RAFTPark(glTeamsDB.Count - 1, 7)

                AutoPlayGame(False, False, False, False, True)
                ' Applies only when the first batter's season code is "RAFT".
                If glBattersDB(1).SeasonCode = "RAFT" Then Call SetRealTotalsRAFT()

                ' Index 0 is not used in these tables, so the loops start at 1.
                For A = 1 To glPitchersDB.Count - 1
                    With glPitchersDB(A)
                        ' Pitchers with Team 0 are skipped.
                        If .Team > 0 Then
                            Dim s = .cName + " " + .sName + " " + glTeamsDB(.Team).sName
                            s = s & "," & .Stats.Real_S(4)

                            Dim P As Integer = glUIDDB(.UID).PitchID
                            s = s & "," & glPStatsP(P).Data(6, 0, 0)

                            Debug.Print(s)

                        End If
                    End With
                Next

            Case "AP_Stop"
                glData.APStop = True

            Case "RTS"
                Mouse.OverrideCursor = Cursors.Wait
                Game_RTS.SetupRTS()
                Mouse.OverrideCursor = Nothing

            Case "RTS_Resume"
                Game_RTS.ResumeRTS()

            Case "Internet"
                PlayNext(iSSaveGame())

            Case "Import"
                glData.Lock = True
                Mouse.OverrideCursor = Cursors.Wait
                ImportIt(False)
                Mouse.OverrideCursor = Nothing
                glData.Lock = False
                Call AddAPButtons()
                Call ShowSchedule(False, False)
        End Select

        glData.Lock = False
    End Sub
    ''' <summary>
    ''' Does nothing unless real lineups are on. The DH rule is always taken from Team(1), whichever
    ''' side sT is, so both teams end up with the same rule.
    ''' </summary>
    Sub ResetDH(sT As Integer)
        If glSeasonOptions.RealLU = False Then Exit Sub

        If glMiscDB.Playoff Then
            If glSeasonOptions.DH = 1 Then
                glGA(glData.RTSGame).Team(sT).DH = glTeamsDB(glGA(glData.RTSGame).Team(1).id).DH
            ElseIf glSeasonOptions.DH = 2 Then
                glGA(glData.RTSGame).Team(sT).DH = 1
            End If
        Else
            If glSeasonOptions.DH = 1 Then
                glGA(glData.RTSGame).Team(sT).DH = glTeamsDB(glGA(glData.RTSGame).Team(1).id).DH
            Else
                glGA(glData.RTSGame).Team(sT).DH = glConfDB(glTeamsDB(glGA(glData.RTSGame).Team(1).id).Conf).DH
            End If
        End If

        ' With the DH on, the pitcher is given no lineup slot.
        If glGA(glData.RTSGame).Team(sT).DH = 1 Then glGame(glData.RTSGame).Team(sT).PitcherSlot = 0
    End Sub

    ''' <summary>
    ''' True only for an unregistered copy once more than a fifth of the games are archived. For
    ''' example, 162 games (Count 163) gives a limit of 32.4, so the 33rd archived game blocks
    ''' further play.
    ''' </summary>
    Function RegisterRestrict() As Boolean
        Dim A As Integer
        Dim archNotComp As Integer = 0

        RegisterRestrict = False
        For A = 1 To glScheduleDB.Count - 1
            If glScheduleDB(A).Archived Then archNotComp += 1
        Next

        If Not glData.Registered Then                                                'Can't Autoplay More Than 20% Of The Season If Not Registered 
            If archNotComp > (glScheduleDB.Count - 1) * 0.2 Then RegisterRestrict = True
        End If
    End Function
    ''' <summary>
    ''' Plays games from NextGame until the chosen period ends, the next game is user-controlled or
    ''' already started, STOP is pressed, or Abort is raised.
    ''' </summary>
    Sub AutoPlayGame(ByVal sGameOnly As Boolean, ByVal sDayOnly As Boolean, ByVal sMonthOnly As Boolean, Optional ByVal sWeekOnly As Boolean = False, Optional QP As Boolean = False, Optional sRoundOnly As Boolean = False)
        ' A NextGame past the last index means the season has been played out.
        If glMiscDB.NextGame > glScheduleDB.Count - 1 Then Exit Sub

        Dim A As Integer                                                            'Autoplay The Next Game In The Schedule.....IF CONDITIONS MUST BE SEVERAL THINGS...MUST BE GAME ON SCHEDULE NEXT......
        Dim archNotComp As Integer                                                                       'AUTOPLAY WILL MOVE ONTO NEXT GAME AFTER ONE IS COMPLETEDF
        For A = 1 To glScheduleDB.Count - 1
            If glScheduleDB(A).Archived Then archNotComp += 1
        Next
        glData.APStop = False

        If Not glData.Registered Then                                                'Can't Autoplay More Than 20% Of The Season If Not Registered 
            If archNotComp > (glScheduleDB.Count - 1) * 0.2 Then Exit Sub
        End If

        ' Multi-game runs always stop before a user-controlled team. A single game stops only when
        ' NOAPControl is set.
        If Not sGameOnly Or glUserOptions.NOAPControl Then
            If glTeamsDB(glScheduleDB(glMiscDB.NextGame).Team(0)).ControlNew Then Exit Sub
            If glTeamsDB(glScheduleDB(glMiscDB.NextGame).Team(1)).ControlNew Then Exit Sub
        End If

        If fGAStarted(glMiscDB.NextGame) Then Exit Sub


        glData.AP = True

        If Not sGameOnly Then Call ClearAPButtons()
        ' The first game's day, month and round are captured here, so later games are compared
        ' against where the run began.
        Dim iDay = glScheduleDB(glMiscDB.NextGame).Day
        Dim iMonth = glScheduleDB(glMiscDB.NextGame).Month
        Dim iRound = glScheduleDB(glMiscDB.NextGame).Round

        Dim dt As Boolean = True

        ' Any option forced below must also be saved here and restored after the loop, or autoplay
        ' changes the user's settings permanently.
        Dim SOHold As New c_SeasonOptions
        SOHold.AutoTBC = glSeasonOptions.AutoTBC
        SOHold.TBCArm = glSeasonOptions.TBCArm
        SOHold.ManualSteal = glSeasonOptions.ManualSteal
        SOHold.Pitcher = glSeasonOptions.Pitcher
        SOHold.RerollFielders = glSeasonOptions.RerollFielders
        SOHold.PHCD = glSeasonOptions.PHCD
        SOHold.Col4Pivot = glSeasonOptions.Col4Pivot
        SOHold.Col4Umpire = glSeasonOptions.Col4Umpire

        ' Test mode leaves the options as the user set them.
        If Not glData.Test Then
            glSeasonOptions.AutoTBC = True
            glSeasonOptions.TBCArm = True
            glSeasonOptions.ManualSteal = False
            glSeasonOptions.Pitcher = 0
            glSeasonOptions.RerollFielders = True
            glSeasonOptions.PHCD = False
            glSeasonOptions.Col4Pivot = True
            glSeasonOptions.Col4Umpire = True
        End If


        Do
            Call ClearGameForStart(True, 0)                                         'Reset All & Set lU Box Scores And Such.....
            Call LoadUpGame()                                                       'Reset All Rosters And Lineup Info. And Others....

            Call SetStartingPitchers()                                              'Set Both Starting Pitchers For The Next Game From The Game Lineups Database Or Random Starters...
            ' Cleared before the roster checks so that only this game's setup can stop the run.
            glData.Abort = False

            If glSeasonOptions.Roster25 Then
                Call CheckRostersize(glGA(glData.RTSGame).Team(0).id, glGA(glData.RTSGame).id)         'Must Do This Here To Assign Team As Earlier if RealLU Is Off....
                Call CheckRostersize(glGA(glData.RTSGame).Team(1).id, glGA(glData.RTSGame).id)
            End If

            If glData.Abort Then Exit Do

            Call SetStartingLineups()                                               'Set The Lineup And Field Positions From The Supplied Database...


            If glData.Abort Then
                Exit Do
            Else
                Call SetUpGameRLU()                                                 'Set The Starting Lineup Above In The Game Roster.........  If RealLU Is On Then Setup Rosters....
                glGame(glData.RTSGame).Auto = True

                Call SetNextPitch()

                ' 99 is never reached, so the half-inning stop in AutoPlay does not fire and the
                ' game runs to its end.
                glGame(glData.RTSGame).ForceInn = 99                                '99th Inning To Stop At When The Action At-Bat Looks If A Half Inning Has Increased...
                glGame(glData.RTSGame).ForceTeam = 0

                AutoPlay(QP, False)

                If fBalanceIt() = False And glData.Test Then Call testImbalance()

                glGame(glData.RTSGame).ForceInn = 0                                 'Reset The AI Force Inning So It Doesn't Use It For Later Reference....
                glGame(glData.RTSGame).ForceTeam = 0


                ' Counting the game just played lets the one-fifth limit below stop the run on the
                ' game that crosses it.
                archNotComp += 1 : If QP Then Call UpdateQPDisplay(archNotComp)

                If glData.NeedRestRedo Then Call Game_Playoff_Update.ReDoRest()    'Playoff Rest Days Can Mean We Need To Redo It After Games Are Archive & Next Set Up....

                If Not glData.Registered Then                                       'Can't Autoplay More Than 20% Of The Season If Not Registered 
                    If archNotComp > (glScheduleDB.Count - 1) * 0.2 Then dt = False
                End If

                '                                                                   No Need If/Then Archived/Load Save Because Both Are In Just Above.......
                If glMiscDB.NextGame > glScheduleDB.Count - 1 Then dt = False Else If glScheduleDB(glMiscDB.NextGame).Archived Then dt = False

                If sDayOnly And dt Then If Not glScheduleDB(glMiscDB.NextGame).Day = iDay Then dt = False
                ' Single-game mode always ends after one game.
                If sGameOnly Then dt = False

                ' Stops when the next playable game falls in a different Monday-start week.
                If sWeekOnly And dt Then
                    Dim g1 As Integer = GetWeekNo(glGA(glData.RTSGame).id)          'Week No Of Current Game
                    Dim g2 As Integer                                               'Week No Of First Game In Next 7 Days

                    If glGA(glData.RTSGame).id <> glScheduleDB.Count - 1 Then       'If This Is The Last Game Of The Season, Then Just Keep The Same Number...
                        Dim iG As Integer = glGA(glData.RTSGame).id
                        ' Skips games that are archived or cancelled. It stops at the last index
                        ' even if that game is one of them.
                        Do

                            iG += 1
                            If iG = glScheduleDB.Count - 1 Then Exit Do
                        Loop Until glScheduleDB(iG).Archived = False And glScheduleDB(iG).Cancelled = False

                        g2 = GetWeekNo(iG)
                    Else
                        ' The final game of the season has no successor, so its own week is
                        ' reused.
                        g2 = g1
                    End If

                    If Not g1 = g2 Then dt = False
                End If


                If sMonthOnly And dt Then If Not glScheduleDB(glMiscDB.NextGame).Month = iMonth Then dt = False
                If sRoundOnly And dt Then If Not glScheduleDB(glMiscDB.NextGame).Round = iRound Then dt = False

                If dt Then
                    If glTeamsDB(glScheduleDB(glMiscDB.NextGame).Team(0)).ControlNew Then dt = False           'Check If One Of The CPU Playoff Games Is AP'd And Another Game New Requires Input At The Same Time
                    If glTeamsDB(glScheduleDB(glMiscDB.NextGame).Team(1)).ControlNew Then dt = False
                End If

                If dt Then If fGAStarted(glMiscDB.NextGame) Then dt = False                         'Don't AP Next Game If It Has Been Quickly Set Up....
            End If

            ' APStop is set by the STOP AP button and is checked once per completed game.
            If Not dt Or glData.APStop Then Exit Do                                 'Stop Game If STOP HAS BEEN PUSHED...
        Loop Until glData.Abort


        ' Cleared so that an abort during setup does not carry over into the next run.
        glData.Abort = False
        glSeasonOptions.AutoTBC = SOHold.AutoTBC                                        'Retrun Any Options Set For The QP....
        glSeasonOptions.TBCArm = SOHold.TBCArm
        glSeasonOptions.ManualSteal = SOHold.ManualSteal
        glSeasonOptions.Pitcher = SOHold.Pitcher
        glSeasonOptions.RerollFielders = SOHold.RerollFielders
        glSeasonOptions.PHCD = SOHold.PHCD
        glSeasonOptions.Col4Pivot = SOHold.Col4Pivot
        glSeasonOptions.Col4Umpire = SOHold.Col4Umpire

        Call LoadSaveSeason(False, False)
        Call AddAPButtons()
        ' Cleared before ShowSchedule so the schedule is drawn outside autoplay mode.
        glData.AP = False
        Call ShowSchedule(False, False)

    End Sub

    ''' <summary>
    ''' Weeks begin on Monday, with week 1 containing January 1 (FirstDay rule). A Sunday game and
    ''' the following Monday's game are therefore in different weeks.
    ''' </summary>
    Function GetWeekNo(iSched As Integer) As Integer

        Dim gDt As Date = fGetScheduleDate(iSched)                                      'Date Of Game Selected

        Dim dfi = System.Globalization.DateTimeFormatInfo.CurrentInfo                   'Get Current Culture Date-TimeFormat
        Dim Calendar = dfi.Calendar                                                     'Calendar Of Culture

        GetWeekNo = Calendar.GetWeekOfYear(gDt, System.Globalization.CalendarWeekRule.FirstDay, DayOfWeek.Monday) 'Get Game's week No Of Year

    End Function

    ''' <summary>
    ''' Rebuilds the autoplay and navigation panels. It is called after every run because
    ''' ClearAPButtons empties both.
    ''' </summary>
    Sub AddAPButtons()
        glSeasonW.stk_autoplay.Margin = New Thickness(10, 0, 0, 0)
        With glSeasonW.stk_autoplay.Children
            .Clear()
            Dim maxD As Integer = 3
            ' Tags are "101" to "103". The tab equal to glData.DST is drawn with its colours
            ' swapped.
            For A = 1 To maxD
                Dim x() As String = Split("Replay Daily:Schedule:Team Summary", ":")
                Dim fc As Brush = Brushes.White : Dim bc As Brush = New SolidColorBrush(glColours.Background) : Dim bd As Brush = New SolidColorBrush(glColours.Background)
                If A = glData.DST Then fc = bd : bc = Brushes.White
                .Add(MenuBorder(Format(A + 100, ""), x(A - 1), bd, bc, fc, "", 0))
            Next


            ' No play buttons are shown once the season is over or the unregistered limit is
            ' reached.
            If fSeasonOver() = False And Not RegisterRestrict() Then
                If glInternet.Connected And glInternet.AmIServer Then .Add(AddButton("Internet Game", "Internet", 1, 0, 0, True, False, False, False, 1, False, 0, 1, False, False, False))
                If glRTS.InProgress Then
                    .Add(AddButton("Resume Game Simulcast", "RTS_Resume", 1, 0, 0, True, False, False, False, 1, False, 0, 1, False, False, False))
                Else
                    ' Any game already in progress hides the autoplay buttons, since the run would
                    ' stop on it.
                    If Not fInProgress() Then
                        .Add(AddButton("AP Day", "AP_Day", 1, 0, 0, True, False, False, False, 1, False, 0, 1, False, False, False))
                        .Add(AddButton("AP Week", "AP_Week", 1, 0, 0, True, False, False, False, 1, False, 0, 1, False, False, False))
                        .Add(AddButton("AP Month", "AP_Month", 1, 0, 0, True, False, False, False, 1, False, 0, 1, False, False, False))
                        If glMiscDB.Playoff Then .Add(AddButton("AP Round", "AP_Round", 1, 0, 0, True, False, False, False, 1, False, 0, 1, False, False, False))
                        If glData.Test Then .Add(AddButton("Quick AP", "AP_Quick", 1, 0, 0, True, False, False, False, 1, False, 0, 1, False, False, False))

                        .Add(AddButton("Game Simulcast", "RTS", 1, 0, 0, True, False, False, False, 1, False, 0, 1, False, False, False))

                    End If
                End If

                ' Import is still offered while a game is in progress.
                If fCanImport() Then .Add(AddButton("Import Games", "Import", 1, 0, 0, True, False, False, True, 1, False, 0, 1, False, False, False))

            End If
        End With

        glSeasonW.stk_nav.Margin = New Thickness(0, 0, 10, 0)
        With glSeasonW.stk_nav.Children
            .Clear()
            .Add(AddButton("- Month", "Nav_Minus", 4, 0, 0, True, False, False, False, 1, False, 0, 1, False, False, False))
            .Add(AddButton("Today", "Nav_Today", 4, 0, 0, True, False, False, False, 1, False, 0, 1, False, False, False))
            .Add(AddButton("+ Month", "Nav_Plus", 4, 0, 0, True, False, False, False, 1, False, 0, 1, False, False, False))
        End With

    End Sub
    Function fInProgress() As Boolean
        fInProgress = False
        For A = 1 To glScheduleDB.Count - 1
            If glScheduleDB(A).inProgress Then fInProgress = True : Exit For
        Next
    End Function
    ''' <summary>
    ''' True for an empty schedule.
    ''' </summary>
    Function fSeasonOver() As Boolean
        fSeasonOver = True
        For A = 1 To glScheduleDB.Count - 1
            If Not glScheduleDB(A).Archived Then fSeasonOver = False : Exit For
        Next
    End Function
    ''' <summary>
    ''' While autoplay runs, only STOP and the progress text are shown, and month navigation is
    ''' removed.
    ''' </summary>
    Sub ClearAPButtons()
        With glSeasonW.stk_autoplay.Children
            .Clear()
            .Add(AddButton("STOP AP", "AP_Stop", 1, 0, 0, True, False, False, False, 1, False, 0, 1, False, False, False))
            AddStkTB(glSeasonW.stk_autoplay, "", 0, "K-", "")
        End With

        With glSeasonW.stk_nav.Children
            .Clear()
        End With
    End Sub

    Sub UpdateQPDisplay(iP As Integer)
        Dim stk = glSeasonW.stk_autoplay
        For A = 0 To stk.Children.Count - 1
            ' An exact type match, so subclasses of TextBlock are not used. The first TextBlock
            ' found receives the text.
            If stk.Children(A).GetType.FullName = GetType(TextBlock).FullName Then
                Dim tb As TextBlock = CType(stk.Children(A), TextBlock)
                ' For example " 12 / 162 ".
                tb.Text = " " + Format(iP, "") + " / " + Format(glScheduleDB.Count - 1, "") + " "
                Exit For
            End If
        Next

        DoEvents()
    End Sub

    ''' <summary>
    ''' Hands every decision to the AI for both sides. The loop ends at game over, at an AI-chosen
    ''' stop (ForceInn -99), or at the ForceInn/ForceTeam half-inning.
    ''' </summary>
    Sub AutoPlay(Optional QP As Boolean = False, Optional RTS As Boolean = False)
        glGame(glData.RTSGame).Auto = True

        For A = 0 To 1
            glGame(glData.RTSGame).AutoOptions.AutoReRoll(A) = True
            glGame(glData.RTSGame).AutoOptions.AutoDecide(A) = True
            glGame(glData.RTSGame).AutoOptions.AutoSub(A) = True
            glGame(glData.RTSGame).AutoOptions.AutoAtBat(A) = True
            glGame(glData.RTSGame).Team(A).AutoPlay = True
        Next

        CheckDefaultFielding()              'AUTO ONLY..... CREEPS IN SUMMER IF NOT DONE HERE.......

        Dim [Stop] As Boolean                     'When Stop Is True Then Autoplay The Game Completely Until Half Inning Reached.


        Do
            [Stop] = False
            glGame(glData.RTSGame).Needed = 1                                       'Reset First Needed Dice Roll For Action....
            ' 29 replaces 1 as the first roll needed while a steal is on.
            If glGame(glData.RTSGame).Stealing Then glGame(glData.RTSGame).Needed = 29

            AIPrePitch()                                                            'Done After Use AI Must Use In/Out Subs...

            glGame(glData.RTSGame).Subbing.Start = False                            'VERY NEW FROM 20.02.2022

            CheckPitcherOption()                                                    'Check IF PitcherOption Is Required & Do It....
            Action_Baseball()                                                       'Go To Action Screen And Run Autoplay Update...AI Calls DIce Roll And Action Is Done In One Routine......

            If glRTS.InProgress And RTS Then glRTS.RTSPitches += 1

            If glGame(glData.RTSGame).ForceInn = -99 Then [Stop] = True             'If AI Selected Stop AutoPlaying Game Then Stop Is True.....

            If Not glGA(glData.RTSGame).Over Then SetForNextAction(glRTS.InProgress, [Stop])

            If glGA(glData.RTSGame).inn_2020 = glGame(glData.RTSGame).ForceInn And glGame(glData.RTSGame).Bat = glGame(glData.RTSGame).ForceTeam Then [Stop] = True

            ' Per-stop substitution flags are cleared so the next stretch of play can substitute
            ' again.
            If [Stop] Or glGA(glData.RTSGame).Over Then glGame(glData.RTSGame).Subbing.HaveSubbed = False : glGame(glData.RTSGame).Subbing.HaveAISubbed = False

        Loop Until [Stop] Or glGA(glData.RTSGame).Over

        ' A game left unfinished gets its roll state reset for the next manual action.
        If Not glGA(glData.RTSGame).Over Then
            glGame(glData.RTSGame).Needed = 1
            If glGame(glData.RTSGame).Stealing Then glGame(glData.RTSGame).Needed = 29
        End If

        ' The schedule is only updated for a finished game outside quick play and simulcast.
        If Not QP And Not glRTS.InProgress And glGA(glData.RTSGame).Over Then Call UpdateSchedule(glGA(glData.RTSGame).id)

    End Sub

    ''' <summary>
    ''' Sets up the game for manual play. It returns False and clears Abort if lineup setup aborted.
    ''' </summary>
    Function fQuickSetUp(Optional nG As Integer = 0) As Boolean

        Call ClearGameForStart(True, nG)
        Call LoadUpGame()

        Call SetStartingPitchers()              'Set Both Starting Pitchers For The Next Game From The Game Lineups Database Or Random Starters...
        Call SetStartingLineups()               'Set The Lineup And Field Positions From The Supplied Database...

        fQuickSetUp = False
        If glData.Abort Then
            fQuickSetUp = False
            glData.Abort = False
        Else
            fQuickSetUp = True
            Call SetUpGameRLU()                    'Set The Starting Lineup Above In The Game Roster.........  If RealLU Is On Then Setup Rosters....


            Call SetAutoAIOptions()
            Call CheckDefaultFielding()

            ' Auto is set only around SetNextPitch, so the game is left in manual mode.
            glGame(glData.RTSGame).Auto = True
            Game_Control.SetNextPitch()
            glGame(glData.RTSGame).Auto = False

            ' The game is saved only for the next scheduled game (nG = 0) or during a simulcast.
            If nG = 0 Or glRTS.InProgress Then SaveGame(glGA(glData.RTSGame).id, glData.RTSGame)
        End If
    End Function

End Module
