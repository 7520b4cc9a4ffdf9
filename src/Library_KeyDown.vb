' Routes keyboard input for the main window through one handler, ActualKeyDown, which checks a
' series of global state flags in a fixed order and stops at the first one that claims the key.
' The encyclopedia help toggle and the F12 usage save are checked first; everything after them
' runs only when glData.MainMenu is 100. Past the lock and BlockDice checks, digits 1 to 6 fill
' the next empty die slot of the roll that glGame(glData.RTSGame).Needed selects, and Backspace
' empties the last filled slot. Each change is passed to SetFinalDice, and EnterStopWatch keeps
' timing state across calls so Return can be debounced.
Imports System.Windows
Imports System.Windows.Input

Module Library_KeyDown
    ''' <summary>
    ''' Lives between key presses so Return can measure the gap since the last accepted Return. It
    ''' is started by the first Return and restarted by each later Return that passes the 500 ms
    ''' check.
    ''' </summary>
    Public EnterStopWatch As New Stopwatch
    ''' <summary>
    ''' Sets e.Handled on most paths so the key goes no further. Two paths leave it unset and let
    ''' other handlers see the key: MainMenu not 100, and scenario mode. The encyclopedia and usage
    ''' checks come before the MainMenu test, so they work outside the game screen too.
    ''' </summary>
    Public Sub ActualKeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs)
        If glData.Encyclopedia Then
            ' F1 is taken only in encyclopedia mode. It hides the help grid if it is visible and
            ' otherwise calls ReShowEncHelp, then exits so no later check sees F1.
            If e.Key = Key.F1 Then
                e.Handled = True
                If glEncData.HelpGrid.Visibility = Visibility.Visible Then
                    glEncData.HelpGrid.Visibility = Visibility.Collapsed
                Else
                    ReShowEncHelp()
                End If
                Exit Sub
            End If
        End If

        ' F12 saves only when the usage panel is visible, TeamMenu is 7 and the first batter's
        ' SeasonCode is RAFT. Unlike the F1 branch, a save does not exit, so F12 still runs
        ' through the checks below.
        If glSeasonW.dp_Team_Usage.Visibility = Visibility.Visible Then
            If glData.TeamMenu = 7 Then
                If glBattersDB(1).SeasonCode = "RAFT" Then
                    If e.Key = Key.F12 Then
                        e.Handled = True
                        ' Usage is updated before it is saved, and the message box is shown only
                        ' after both calls return.
                        UpdateTeamUsage()
                        SaveRaftUsage()
                        MsgBox("Usage Saved")
                    End If
                End If
            End If
        End If

        ' All remaining handling applies only when MainMenu is 100. Other menus return here
        ' without marking the key handled.
        If glData.MainMenu <> 100 Then
            Exit Sub
        End If

        ' A pending entrance click outranks everything else: any key performs it.
        If glData.CanEntranceClick Then
            e.Handled = True
            Display_Stadium.ClickEntrance()
            Exit Sub
        End If
        ' While the current game runs on Auto or AutoContinue, keys are swallowed and nothing else
        ' happens.
        If glGame(glData.RTSGame).Auto Or glGame(glData.RTSGame).AutoContinue Then
            e.Handled = True
            Exit Sub
        End If
        ' Ignoring auto-repeat means one held key enters at most one die value, option choice or
        ' Return.
        If e.IsRepeat Then
            e.Handled = True
            Exit Sub
        End If
        ' Scenario mode returns before e.Handled is set, so the key can still reach other
        ' handlers.
        If glData.Scenario Then
            Exit Sub
        End If
        ' From here on, every exit leaves the key marked handled.
        e.Handled = True

        If glData.DoNothing Then
            Exit Sub
        End If

        ' When the game wants typed input, every key goes to InputKey and skips the dice logic.
        ' Shift counts only when it is the sole modifier: Shift+Ctrl does not equal
        ' ModifierKeys.Shift, so False is passed.
        If glGame(glData.RTSGame).Input Then
            Dim shift As Boolean = False
            If Keyboard.Modifiers = ModifierKeys.Shift Then shift = True
            InputKey(e.Key, shift)
            Exit Sub
        End If


        ' Number keys pick an on-screen option only when options are showing and there is no
        ' internet connection. Any other key skips this block and goes on to the normal handling
        ' below.
        If glData.OptionShowing > 0 And Not glInternet.Connected Then
            '35 thru 40
            Select Case e.Key
                Case Key.D1 To Key.D6, Key.NumPad1 To Key.NumPad6
                    Dim choice As Integer = e.Key - 34
                    ' Numpad keys are 75 to 80 in the WPF Key enumeration. For NumPad3 (77), the
                    ' first subtraction gives 43, which is then corrected to 77 - 74 = 3.
                    If e.Key > 74 Then
                        choice = e.Key - 74
                    End If
                    '35 minus 34 = 1, 40 minus 34 = 6
                    If choice > 0 And choice <= glData.OptionShowing Then
                        ' OptionNumbers maps the on-screen position (1 to OptionShowing) to the
                        ' option number stored for the pitch. OptionShowing is reset to 0 before
                        ' ClearOptions and FinishOption run.
                        glGame(glData.RTSGame).pitch.OptionSelected = glData.OptionNumbers(choice)
                        glData.OptionShowing = 0
                        ClearOptions()
                        FinishOption()
                    End If
                    ' The handler exits even when the choice is larger than OptionShowing, so a
                    ' digit pressed while options are showing never reaches dice entry.
                    Exit Sub
            End Select
        End If

        ' Lock, a finished game (glGA Over) or RPO each block every remaining key.
        If glData.Lock Or glGA(glData.RTSGame).Over Or glData.RPO Then
            e.Handled = True
            Exit Sub
        End If

        ' BlockDice gets the last say before Return, Backspace or a digit is processed.
        If BlockDice() Then
            e.Handled = True
            Exit Sub
        End If

        Select Case e.Key
            Case Key.Return
                ' A Return within 500 ms of the last accepted one is dropped without restarting
                ' the watch, so the window is measured from the accepted press. For example,
                ' presses at 0, 300 and 600 ms: the first and third are accepted, the second is
                ' dropped.
                If EnterStopWatch.IsRunning Then
                    If EnterStopWatch.ElapsedMilliseconds < 500 Then
                        e.Handled = True
                        Exit Sub
                    End If
                    EnterStopWatch.Restart()
                Else
                    EnterStopWatch.Start()
                End If
                DoEvents()

                ' Return advances play only offline and only while KeyCount is 0 or 1.
                If glData.KeyCount > 1 Or glInternet.Connected Then
                    e.Handled = True
                    Exit Sub
                End If
                ' Both branches set Lock and reset KeyCount before SetForNextAction. The Lock
                ' check above then rejects later keys until other code clears it. For Needed 9 or
                ' 10, the pitch option highlight is also cleared first, and LockSub is set False
                ' after SetForNextAction returns.
                If glGame(glData.RTSGame).Needed = 9 Or glGame(glData.RTSGame).Needed = 10 Then
                    glData.Lock = True
                    ClearPitchOptionHighlight()
                    SetForNextAction(False)
                    glData.LockSub = False
                    glData.KeyCount = 0
                Else
                    glData.KeyCount = 0
                    glData.Lock = True
                    SetForNextAction(False)

                End If

            ' Backspace, offline only, undoes the last die entered. Slots are checked from last to
            ' first, only the highest filled slot is zeroed, and SetFinalDice is called again with
            ' the same slot set the digit branch uses for that Needed value.
            Case Key.Back
                If Not glInternet.Connected Then
                    Select Case glGame(glData.RTSGame).Needed
                        Case 1 '1
                            ' For a bunt, case 1 uses FielderDie alone. SetFinalDice runs even
                            ' when the slot was already 0.
                            If glGame(glData.RTSGame).ThisPBP.Bunt Then
                                If glGame(glData.RTSGame).Dice.FielderDie > 0 Then
                                    glGame(glData.RTSGame).Dice.FielderDie = 0
                                End If
                                SetFinalDice(glGame(glData.RTSGame).Dice.FielderDie)
                            ElseIf glGame(glData.RTSGame).ReRoll_Col5 And glSeasonOptions.Col5New Then
                                If glGame(glData.RTSGame).Dice.Dice(2) > 0 Then
                                    glGame(glData.RTSGame).Dice.Dice(2) = 0
                                ElseIf glGame(glData.RTSGame).Dice.Dice(1) > 0 Then
                                    glGame(glData.RTSGame).Dice.Dice(1) = 0
                                End If
                                SetFinalDice(glGame(glData.RTSGame).Dice.Dice(1), glGame(glData.RTSGame).Dice.Dice(2))

                            ElseIf iSNotColReroll() Then
                                If glGame(glData.RTSGame).Dice.Dice(3) > 0 Then
                                    glGame(glData.RTSGame).Dice.Dice(3) = 0
                                ElseIf glGame(glData.RTSGame).Dice.Dice(2) > 0 Then
                                    glGame(glData.RTSGame).Dice.Dice(2) = 0
                                ElseIf glGame(glData.RTSGame).Dice.Dice(1) > 0 Then
                                    glGame(glData.RTSGame).Dice.Dice(1) = 0
                                End If
                                SetFinalDice(glGame(glData.RTSGame).Dice.Dice(1), glGame(glData.RTSGame).Dice.Dice(2), glGame(glData.RTSGame).Dice.Dice(3))
                            Else
                                ' The remaining case 1 form uses Dice(3) alone, matching the digit
                                ' branch.
                                If glGame(glData.RTSGame).Dice.Dice(3) > 0 Then
                                    glGame(glData.RTSGame).Dice.Dice(3) = 0
                                End If
                                SetFinalDice(glGame(glData.RTSGame).Dice.Dice(3))
                            End If
                        ' These Needed values share the two Dice_Other slots, cleared second slot
                        ' first.
                        Case 17, 22, 25, 26, 33, 34, 39, 45 '17, 22, 25, 26, 33, 34, 39, 45
                            If glGame(glData.RTSGame).Dice.Dice_Other(2) > 0 Then
                                glGame(glData.RTSGame).Dice.Dice_Other(2) = 0
                            ElseIf glGame(glData.RTSGame).Dice.Dice_Other(1) > 0 Then
                                glGame(glData.RTSGame).Dice.Dice_Other(1) = 0
                            End If
                            SetFinalDice(glGame(glData.RTSGame).Dice.Dice_Other(1), glGame(glData.RTSGame).Dice.Dice_Other(2))
                        ' Case 28 fills ErrorDice(1), ErrorDice(2) and then FielderDie, so
                        ' Backspace clears FielderDie first. All three are redisplayed each time.
                        Case 28 '28
                            If glGame(glData.RTSGame).Dice.FielderDie > 0 Then
                                glGame(glData.RTSGame).Dice.FielderDie = 0
                            ElseIf glGame(glData.RTSGame).Dice.ErrorDice(2) > 0 Then
                                glGame(glData.RTSGame).Dice.ErrorDice(2) = 0
                            ElseIf glGame(glData.RTSGame).Dice.ErrorDice(1) > 0 Then
                                glGame(glData.RTSGame).Dice.ErrorDice(1) = 0
                            End If
                            SetFinalDice(glGame(glData.RTSGame).Dice.ErrorDice(1), glGame(glData.RTSGame).Dice.ErrorDice(2), glGame(glData.RTSGame).Dice.FielderDie)

                        ' These Needed values use the two ErrorDice slots without FielderDie.
                        Case 2, 15, 18, 27, 48 '2, 15, 18, 27, 48
                            If glGame(glData.RTSGame).Dice.ErrorDice(2) > 0 Then
                                glGame(glData.RTSGame).Dice.ErrorDice(2) = 0
                            ElseIf glGame(glData.RTSGame).Dice.ErrorDice(1) > 0 Then
                                glGame(glData.RTSGame).Dice.ErrorDice(1) = 0
                            End If
                            SetFinalDice(glGame(glData.RTSGame).Dice.ErrorDice(1), glGame(glData.RTSGame).Dice.ErrorDice(2))
                        ' Case 40 uses the two RarePlayRoll slots.
                        Case 40 '40
                            If glGame(glData.RTSGame).Dice.RarePlayRoll(2) > 0 Then
                                glGame(glData.RTSGame).Dice.RarePlayRoll(2) = 0
                            ElseIf glGame(glData.RTSGame).Dice.RarePlayRoll(1) > 0 Then
                                glGame(glData.RTSGame).Dice.RarePlayRoll(1) = 0
                            End If
                            SetFinalDice(glGame(glData.RTSGame).Dice.RarePlayRoll(1), glGame(glData.RTSGame).Dice.RarePlayRoll(2))
                        ' Case 7 uses the single RarePlayRoll_Initial slot.
                        Case 7 '7
                            If glGame(glData.RTSGame).Dice.RarePlayRoll_Initial > 0 Then
                                glGame(glData.RTSGame).Dice.RarePlayRoll_Initial = 0
                            End If
                            SetFinalDice(glGame(glData.RTSGame).Dice.RarePlayRoll_Initial)
                        Case 6
                            ' When the park has D26 set and f2D6 returns True, the roll is Dice(4)
                            ' followed by BPE2D6. Otherwise only Dice(4) is used.
                            If glGame(glData.RTSGame).Park.D26 And f2D6(glGame(glData.RTSGame).Park) Then

                                If glGame(glData.RTSGame).Dice.Dice(4) > 0 Then
                                    glGame(glData.RTSGame).Dice.Dice(4) = 0
                                ElseIf glGame(glData.RTSGame).Dice.BPE2D6 > 0 Then
                                    glGame(glData.RTSGame).Dice.BPE2D6 = 0
                                End If
                                SetFinalDice(glGame(glData.RTSGame).Dice.Dice(4), glGame(glData.RTSGame).Dice.BPE2D6)

                            Else
                                ' Here SetFinalDice runs only if a value was actually cleared,
                                ' unlike most other cases, so Backspace on an empty slot changes
                                ' nothing on screen.
                                If glGame(glData.RTSGame).Dice.Dice(4) > 0 Then
                                    glGame(glData.RTSGame).Dice.Dice(4) = 0
                                    SetFinalDice(glGame(glData.RTSGame).Dice.Dice(4))
                                End If
                            End If
                        Case 21
                            ' Case 21 shares the two-die park form with case 6, but its fallback
                            ' uses FielderDie instead of Dice(4).
                            If glGame(glData.RTSGame).Park.D26 And f2D6(glGame(glData.RTSGame).Park) Then
                                If glGame(glData.RTSGame).Dice.Dice(4) > 0 Then
                                    glGame(glData.RTSGame).Dice.Dice(4) = 0
                                ElseIf glGame(glData.RTSGame).Dice.BPE2D6 > 0 Then
                                    glGame(glData.RTSGame).Dice.BPE2D6 = 0
                                End If
                                SetFinalDice(glGame(glData.RTSGame).Dice.Dice(4), glGame(glData.RTSGame).Dice.BPE2D6)
                            Else
                                If glGame(glData.RTSGame).Dice.FielderDie > 0 Then
                                    glGame(glData.RTSGame).Dice.FielderDie = 0
                                    ' 0 is passed directly because FielderDie has just been set to
                                    ' 0.
                                    SetFinalDice(0)
                                End If
                            End If
                        Case Else
                            ' Any other Needed value uses FielderDie alone, redisplayed only when
                            ' something was cleared.
                            If glGame(glData.RTSGame).Dice.FielderDie > 0 Then
                                glGame(glData.RTSGame).Dice.FielderDie = 0
                                SetFinalDice(0)
                            End If
                    End Select
                End If
            ' A digit fills the first empty slot in the roll's order, and a slot holding 0 counts
            ' as empty. Once every slot holds a value, further digits do nothing until Backspace
            ' clears one. Filling the last slot also calls SetForNextAction(False), unless
            ' ConfirmDice is on; in that case Return takes that step.
            Case Key.D1 To Key.D6, Key.NumPad1 To Key.NumPad6
                If Not glInternet.Connected Then
                    ' Same mapping as the option choice above: D4 (38) and NumPad4 (78) both give
                    ' 4.
                    Dim rollNr As Integer = e.Key - 34
                    If e.Key > 74 Then
                        rollNr = e.Key - 74
                    End If
                    Select Case glGame(glData.RTSGame).Needed
                        Case 1 '1
                            If glGame(glData.RTSGame).ThisPBP.Bunt Then
                                ' A bunt fills FielderDie alone. Because a single slot is also the
                                ' last slot, the roll is complete after one digit.
                                If glGame(glData.RTSGame).Dice.FielderDie = 0 Then
                                    glGame(glData.RTSGame).Dice.FielderDie = rollNr
                                    SetFinalDice(glGame(glData.RTSGame).Dice.FielderDie)
                                    If glUserOptions.ConfirmDice = False Then
                                        SetForNextAction(False)
                                    End If
                                End If
                            Else
                                ' Two-die form. For example, pressing 5 then 3 stores Dice(1)=5
                                ' and shows 5 and 0, then stores Dice(2)=3. Without ConfirmDice,
                                ' the second press advances play.
                                If glGame(glData.RTSGame).ReRoll_Col5 And glSeasonOptions.Col5New Then
                                    If glGame(glData.RTSGame).Dice.Dice(1) = 0 Then
                                        glGame(glData.RTSGame).Dice.Dice(1) = rollNr
                                        SetFinalDice(glGame(glData.RTSGame).Dice.Dice(1), glGame(glData.RTSGame).Dice.Dice(2))
                                    ElseIf glGame(glData.RTSGame).Dice.Dice(2) = 0 Then
                                        glGame(glData.RTSGame).Dice.Dice(2) = rollNr
                                        SetFinalDice(glGame(glData.RTSGame).Dice.Dice(1), glGame(glData.RTSGame).Dice.Dice(2))
                                        If glUserOptions.ConfirmDice = False Then
                                            SetForNextAction(False)
                                        End If

                                    End If
                                ElseIf iSNotColReroll() Then
                                    ' Three-die form. Only the press that fills Dice(3) can
                                    ' advance play. Earlier presses just redisplay the partial
                                    ' roll with zeros in the empty slots.
                                    If glGame(glData.RTSGame).Dice.Dice(1) = 0 Then
                                        glGame(glData.RTSGame).Dice.Dice(1) = rollNr
                                        SetFinalDice(glGame(glData.RTSGame).Dice.Dice(1), glGame(glData.RTSGame).Dice.Dice(2), glGame(glData.RTSGame).Dice.Dice(3))
                                    ElseIf glGame(glData.RTSGame).Dice.Dice(2) = 0 Then
                                        glGame(glData.RTSGame).Dice.Dice(2) = rollNr
                                        SetFinalDice(glGame(glData.RTSGame).Dice.Dice(1), glGame(glData.RTSGame).Dice.Dice(2), glGame(glData.RTSGame).Dice.Dice(3))
                                    ElseIf glGame(glData.RTSGame).Dice.Dice(3) = 0 Then
                                        glGame(glData.RTSGame).Dice.Dice(3) = rollNr
                                        SetFinalDice(glGame(glData.RTSGame).Dice.Dice(1), glGame(glData.RTSGame).Dice.Dice(2), glGame(glData.RTSGame).Dice.Dice(3))
                                        If glUserOptions.ConfirmDice = False Then
                                            SetForNextAction(False)
                                        End If

                                    End If

                                Else
                                    ' Writes only Dice(3), matching Backspace, which clears only
                                    ' Dice(3) in this form.
                                    If glGame(glData.RTSGame).Dice.Dice(3) = 0 Then
                                        glGame(glData.RTSGame).Dice.Dice(3) = rollNr
                                        SetFinalDice(glGame(glData.RTSGame).Dice.Dice(3))
                                        If glUserOptions.ConfirmDice = False Then
                                            SetForNextAction(False)
                                        End If
                                    End If
                                End If
                            End If
                        ' Digits accept 39 here, and Backspace clears these same two slots for
                        ' 39 in reverse order.
                        Case 17, 22, 25, 26, 33, 34, 39, 45 '17, 22, 25, 26, 33, 34, 39, 45
                            ' For example, pressing 2 then 6 gives Dice_Other(1)=2 and
                            ' Dice_Other(2)=6. A third digit is ignored because both slots are
                            ' non-zero.
                            If glGame(glData.RTSGame).Dice.Dice_Other(1) = 0 Then
                                glGame(glData.RTSGame).Dice.Dice_Other(1) = rollNr
                                SetFinalDice(glGame(glData.RTSGame).Dice.Dice_Other(1), glGame(glData.RTSGame).Dice.Dice_Other(2))
                            ElseIf glGame(glData.RTSGame).Dice.Dice_Other(2) = 0 Then
                                glGame(glData.RTSGame).Dice.Dice_Other(2) = rollNr
                                SetFinalDice(glGame(glData.RTSGame).Dice.Dice_Other(1), glGame(glData.RTSGame).Dice.Dice_Other(2))
                                If glUserOptions.ConfirmDice = False Then
                                    SetForNextAction(False)
                                End If
                            End If

                        Case 28 '28
                            ' Three slots are filled in order ErrorDice(1), ErrorDice(2),
                            ' FielderDie. All three go to SetFinalDice after every press, so
                            ' partial entries show zeros.
                            If glGame(glData.RTSGame).Dice.ErrorDice(1) = 0 Then
                                glGame(glData.RTSGame).Dice.ErrorDice(1) = rollNr
                                SetFinalDice(glGame(glData.RTSGame).Dice.ErrorDice(1), glGame(glData.RTSGame).Dice.ErrorDice(2), glGame(glData.RTSGame).Dice.FielderDie)
                            ElseIf glGame(glData.RTSGame).Dice.ErrorDice(2) = 0 Then
                                glGame(glData.RTSGame).Dice.ErrorDice(2) = rollNr
                                SetFinalDice(glGame(glData.RTSGame).Dice.ErrorDice(1), glGame(glData.RTSGame).Dice.ErrorDice(2), glGame(glData.RTSGame).Dice.FielderDie)
                            ElseIf glGame(glData.RTSGame).Dice.FielderDie = 0 Then
                                glGame(glData.RTSGame).Dice.FielderDie = rollNr
                                SetFinalDice(glGame(glData.RTSGame).Dice.ErrorDice(1), glGame(glData.RTSGame).Dice.ErrorDice(2), glGame(glData.RTSGame).Dice.FielderDie)
                                If glUserOptions.ConfirmDice = False Then
                                    SetForNextAction(False)
                                End If
                            End If

                        Case 2, 15, 18, 27, 48 '2, 15, 18, 27, 48
                            ' Same two-slot pattern over ErrorDice, with no FielderDie.
                            If glGame(glData.RTSGame).Dice.ErrorDice(1) = 0 Then
                                glGame(glData.RTSGame).Dice.ErrorDice(1) = rollNr
                                SetFinalDice(glGame(glData.RTSGame).Dice.ErrorDice(1), glGame(glData.RTSGame).Dice.ErrorDice(2))
                            ElseIf glGame(glData.RTSGame).Dice.ErrorDice(2) = 0 Then
                                glGame(glData.RTSGame).Dice.ErrorDice(2) = rollNr
                                SetFinalDice(glGame(glData.RTSGame).Dice.ErrorDice(1), glGame(glData.RTSGame).Dice.ErrorDice(2))
                                If glUserOptions.ConfirmDice = False Then
                                    SetForNextAction(False)
                                End If
                            End If

                        Case 7 '7
                            ' A single slot, so the first digit completes the roll.
                            If glGame(glData.RTSGame).Dice.RarePlayRoll_Initial = 0 Then
                                glGame(glData.RTSGame).Dice.RarePlayRoll_Initial = rollNr
                                SetFinalDice(glGame(glData.RTSGame).Dice.RarePlayRoll_Initial)
                                If glUserOptions.ConfirmDice = False Then
                                    SetForNextAction(False)
                                End If
                            End If
                        Case 40 '40
                            ' RarePlayRoll is filled first slot then second. Only the second press
                            ' can advance play.
                            If glGame(glData.RTSGame).Dice.RarePlayRoll(1) = 0 Then
                                glGame(glData.RTSGame).Dice.RarePlayRoll(1) = rollNr
                                SetFinalDice(glGame(glData.RTSGame).Dice.RarePlayRoll(1), glGame(glData.RTSGame).Dice.RarePlayRoll(2))
                            ElseIf glGame(glData.RTSGame).Dice.RarePlayRoll(2) = 0 Then
                                glGame(glData.RTSGame).Dice.RarePlayRoll(2) = rollNr
                                SetFinalDice(glGame(glData.RTSGame).Dice.RarePlayRoll(1), glGame(glData.RTSGame).Dice.RarePlayRoll(2))
                                If glUserOptions.ConfirmDice = False Then
                                    SetForNextAction(False)
                                End If
                            End If

                        Case 6
                            ' The park condition is evaluated on every key press, so it decides
                            ' between the one-die and two-die forms each time. It must agree with
                            ' the Backspace branch, which uses the same test.
                            If glGame(glData.RTSGame).Park.D26 And f2D6(glGame(glData.RTSGame).Park) Then
                                If glGame(glData.RTSGame).Dice.Dice(4) = 0 Then
                                    glGame(glData.RTSGame).Dice.Dice(4) = rollNr
                                    SetFinalDice(glGame(glData.RTSGame).Dice.Dice(4), glGame(glData.RTSGame).Dice.BPE2D6)
                                ElseIf glGame(glData.RTSGame).Dice.BPE2D6 = 0 Then
                                    glGame(glData.RTSGame).Dice.BPE2D6 = rollNr
                                    SetFinalDice(glGame(glData.RTSGame).Dice.Dice(4), glGame(glData.RTSGame).Dice.BPE2D6)
                                    If glUserOptions.ConfirmDice = False Then
                                        SetForNextAction(False)
                                    End If
                                End If
                            Else
                                ' Without the park condition, Dice(4) alone completes the roll.
                                If glGame(glData.RTSGame).Dice.Dice(4) = 0 Then
                                    glGame(glData.RTSGame).Dice.Dice(4) = rollNr
                                    SetFinalDice(glGame(glData.RTSGame).Dice.Dice(4))
                                    If glUserOptions.ConfirmDice = False Then
                                        SetForNextAction(False)
                                    End If
                                End If
                            End If
                        Case 21
                            ' The two-die park form, as in case 6.
                            If glGame(glData.RTSGame).Park.D26 And f2D6(glGame(glData.RTSGame).Park) Then
                                If glGame(glData.RTSGame).Dice.Dice(4) = 0 Then
                                    glGame(glData.RTSGame).Dice.Dice(4) = rollNr
                                    SetFinalDice(glGame(glData.RTSGame).Dice.Dice(4), glGame(glData.RTSGame).Dice.BPE2D6)
                                ElseIf glGame(glData.RTSGame).Dice.BPE2D6 = 0 Then
                                    glGame(glData.RTSGame).Dice.BPE2D6 = rollNr
                                    SetFinalDice(glGame(glData.RTSGame).Dice.Dice(4), glGame(glData.RTSGame).Dice.BPE2D6)
                                    If glUserOptions.ConfirmDice = False Then
                                        SetForNextAction(False)
                                    End If
                                End If
                            Else
                                ' Fallback for case 21 uses FielderDie, as Backspace does.
                                If glGame(glData.RTSGame).Dice.FielderDie = 0 Then
                                    glGame(glData.RTSGame).Dice.FielderDie = rollNr
                                    SetFinalDice(glGame(glData.RTSGame).Dice.FielderDie)
                                    If glUserOptions.ConfirmDice = False Then
                                        SetForNextAction(False)
                                    End If
                                End If
                            End If
                        Case Else
                            ' Every Needed value not listed above takes a single FielderDie value.
                            If glGame(glData.RTSGame).Dice.FielderDie = 0 Then
                                glGame(glData.RTSGame).Dice.FielderDie = rollNr
                                SetFinalDice(glGame(glData.RTSGame).Dice.FielderDie)
                                If glUserOptions.ConfirmDice = False Then
                                    SetForNextAction(False)
                                End If
                            End If
                    End Select
                End If
        End Select
    End Sub
End Module
