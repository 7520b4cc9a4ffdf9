' Resolves a third-base-coach play for the batting team. ThirdBaseCoach picks which runner the
' play applies to, then either queues an automatic roll or sets CBOption, and TBC_Roll resolves
' the play against a chart string from glTBC chosen by runner speed, fielder arm and play mode.
' TBC_Roll runs in two passes keyed on pitch.HaveReRolled: the first reads the chart digit for the
' dice total, lets AdjustTBCResult downgrade it and applies the lead runner's result; the second
' uses a fielder die to settle trailing runners, an error or a cutoff throw. All state is shared
' through glGame(glData.RTSGame), chiefly ThisPBP.BaseResult, ThisPBP.Fielder and the pitch fields
' TBCRunner, TBCResult, xbcutoff and NeedReRoll. DisplayTBCNew and ShowTBCAdvance draw the chart
' and the trailing-runner panel on the field canvas, and fGetFielderArmTBC supplies the adjusted
' arm that both the roll and the display use.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Engine_ThirdBaseCoach
    ''' <summary>
    ''' Sets pitch.TBCRunner to the base index of the runner the play concerns, and marks the
    ''' batting team as the one holding the option, before any roll is made.
    ''' </summary>
    Sub ThirdBaseCoach()
        glGame(glData.RTSGame).pitch.OptionTeam = glGame(glData.RTSGame).Bat
        ' For Result 1 or 5, the runner is 3 when third is occupied or Column is 7, and Column 7
        ' then overrides it to 2. If neither holds, TBCRunner keeps whatever value it already had.
        If ((glGame(glData.RTSGame).ThisPBP.Result = 1) Or (glGame(glData.RTSGame).ThisPBP.Result = 5)) Then
            If ((glGame(glData.RTSGame).ThisPBP.Base(3) > 0) Or (glGame(glData.RTSGame).ThisPBP.Column = 7)) Then
                glGame(glData.RTSGame).pitch.TBCRunner = 3
                If (glGame(glData.RTSGame).ThisPBP.Column = 7) Then glGame(glData.RTSGame).pitch.TBCRunner = 2
            End If
        Else
            ' For other results, the runner on second is preferred over the runner on first, and
            ' each is taken only while its BaseResult is below 8. When both tests fail, TBCRunner
            ' is left unchanged.
            If ((glGame(glData.RTSGame).ThisPBP.Base(2) > 0) And (glGame(glData.RTSGame).ThisPBP.BaseResult(2) < 8)) Then
                glGame(glData.RTSGame).pitch.TBCRunner = 2
            ElseIf ((glGame(glData.RTSGame).ThisPBP.Base(1) > 0) And (glGame(glData.RTSGame).ThisPBP.BaseResult(1) < 8)) Then
                glGame(glData.RTSGame).pitch.TBCRunner = 1
            End If
        End If
        glGame(glData.RTSGame).pitch.ChartToShow = 1

        ' Automatic play, either season-wide or chosen by the batting team, queues re-roll code
        ' 10000 for the batting team. Otherwise the code sets CBOption to 1 and queues no re-roll.
        If glSeasonOptions.AutoTBC = True Or (glGame(glData.RTSGame).AutoOptions.AutoDecide(glGame(glData.RTSGame).Bat) = True) Then
            ClearDiceDisplay()
            glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).pitch.NeedReRoll = 10000
        Else
            glGame(glData.RTSGame).pitch.CBOption = 1
        End If
    End Sub

    ''' <summary>
    ''' Downgrades a rolled TBCResult of 2, 3 or 4 to 1 in certain situations, leaving 5 and 6
    ''' untouched. It must run after the chart digit is read and before TBC_Roll dispatches on it.
    ''' </summary>
    Sub AdjustTBCResult()
        Select Case glGame(glData.RTSGame).ThisPBP.Result
            Case 1, 5
                Select Case glGame(glData.RTSGame).pitch.TBCResult
                    Case 2, 3, 4
                        ' Checks the live glGame.Bases rather than ThisPBP.Base. With first and
                        ' second both empty, a 2, 3 or 4 becomes 1.
                        If glGame(glData.RTSGame).Bases(1) = 0 And glGame(glData.RTSGame).Bases(2) = 0 Then
                            glGame(glData.RTSGame).pitch.TBCResult = 1
                        End If
                End Select
        End Select

        If (glGame(glData.RTSGame).ThisPBP.Result = 7) Then
            ' When fDoubleWins (for Result 7) or fTripleWins (for Result 8) returns True, outcomes
            ' 2, 3 and 4 collapse to 1.
            If fDoubleWins() = True Then
                Select Case glGame(glData.RTSGame).pitch.TBCResult
                    Case 2, 3, 4
                        glGame(glData.RTSGame).pitch.TBCResult = 1
                End Select
            End If
        End If
        If (glGame(glData.RTSGame).ThisPBP.Result = 8) Then
            If fTripleWins() = True Then
                Select Case glGame(glData.RTSGame).pitch.TBCResult
                    Case 2, 3, 4
                        glGame(glData.RTSGame).pitch.TBCResult = 1
                End Select
            End If
        End If
        ' For Column 7 only 2 and 4 are downgraded, so a 3 still reaches the error branch in
        ' TBC_Roll.
        If glGame(glData.RTSGame).ThisPBP.Column = 7 Then
            Select Case glGame(glData.RTSGame).pitch.TBCResult
                Case 2, 4
                    glGame(glData.RTSGame).pitch.TBCResult = 1
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Resolves the play in two calls. The first call (HaveReRolled False) reads the chart and
    ''' applies the lead runner's outcome, and may queue a follow-up through NeedReRoll. The second
    ''' call settles that follow-up using a fielder die. Both passes end in PitchControl(False).
    ''' </summary>
    Sub TBC_Roll()
        Dim TBCModify As Integer
        Dim PlayModify As Integer
        Dim ResultFromCB As String
        Dim DidError As Boolean
        ' Cleared first, so only the outcome branches below can leave a follow-up queued.
        glGame(glData.RTSGame).pitch.NeedReRoll = 0
        ' Setting the flag before anything else ensures the next call takes the second-pass
        ' branch.
        If (glGame(glData.RTSGame).pitch.HaveReRolled = False) Then
            glGame(glData.RTSGame).pitch.HaveReRolled = True
            SetOtherDice(False)
            DisplayTBCNew(True, glGame(glData.RTSGame).Dice.Dice_Other(0))
            ' DoEvents processes pending window messages so the chart just added can draw before
            ' the result charts are shown.
            DoEvents()
            'Calculate TBC modifier
            TBCModify = 4 + (fGetRunner(glGame(glData.RTSGame).pitch.TBCRunner).Speed - fGetFielderArmTBC(glGame(glData.RTSGame).ThisPBP.Fielder(1)))
            'Calculate Play modifier
            PlayModify = 0
            ' The chart index is TBCModify plus a play offset of 27 when AutoTBC is off, or Mode
            ' times 9 (0, 9 or 18 for Mode 0–2) when it is on. For example, speed 3 against a TBC
            ' arm of 2 gives TBCModify 4+1=5, so the manual index is 32 and the Mode 2 index is
            ' 23.
            If glSeasonOptions.AutoTBC = False Then
                PlayModify = PlayModify + 27
            Else
                PlayModify = PlayModify + (glGame(glData.RTSGame).Mode(glGame(glData.RTSGame).Bat) * 9)
            End If
            ResultFromCB = glTBC(PlayModify + TBCModify)
            ' The dice total selects one character of the chart string: a total of 7 reads
            ' position 6, which DisplayTBCNew shows as row "7". Totals must be 2 or more for a
            ' valid Mid start. A non-digit or a digit outside 1–6 gives a value that matches no
            ' case below, so nothing is applied.
            glGame(glData.RTSGame).pitch.TBCResult = Val(Mid(ResultFromCB, glGame(glData.RTSGame).Dice.Dice_Other(0) - 1, 1))
            AdjustTBCResult()
            Select Case glGame(glData.RTSGame).pitch.TBCResult
                Case 1
                    '3B Coach is Safe
                    ShowChartBook("TBC_New", "XB", False, False)
                    TBCRunnerSafe()
                Case 2
                    '3B Coach is Safe + Trail Runner
                    ShowChartBook("TBC_New", "XB+", False, False)
                    TBCRunnerSafe()
                    TBCTrailingAdvance()
                ' The runner is credited as safe first, then the throwing fielder (Fielder(1)) is
                ' recorded as ErrorFielder in both the pitch and the play record. Re-roll code 302
                ' is then queued for the fielding team, 1 - Bat.
                Case 3
                    TBCRunnerSafe()
                    ShowChartBook("TBC_New", "XB+E", False, False)
                    ShowChartBook("General", "ErrorThrow", False, False)
                    glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
                    glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                    glGame(glData.RTSGame).pitch.NeedReRoll = 302
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                ' The runner is safe and Fielder(2) starts as 6; GetCutOffFielder may replace it
                ' in the second pass. The batting team gets a "Speed:OUT:Safe" re-roll with Needed
                ' 35.
                Case 4
                    ShowChartBook("TBC_New", "XB+Cutoff", False, False)
                    TBCRunnerSafe()
                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                    glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).ReRollString_New = "Speed:OUT:Safe"
                    glGame(glData.RTSGame).Needed = 35
                    ' The re-roll code depends on the lead runner and the nearest occupied
                    ' trailing base. With runner 3, second occupied gives 5 and first only gives
                    ' 4. With runner 2, the code is 4 if first is occupied and 3 if not, and
                    ' runner 1 always gives 3. Runner 3 with first and second both empty leaves
                    ' NeedReRoll at 0, so no second pass is queued.
                    Select Case glGame(glData.RTSGame).pitch.TBCRunner
                        Case 3
                            If fOccupied(2) = True Then
                                glGame(glData.RTSGame).pitch.NeedReRoll = 5
                            ElseIf fOccupied(1) = True Then
                                glGame(glData.RTSGame).pitch.NeedReRoll = 4
                            End If
                        Case 2
                            If fOccupied(1) = True Then
                                glGame(glData.RTSGame).pitch.NeedReRoll = 4
                            Else
                                glGame(glData.RTSGame).pitch.NeedReRoll = 3
                            End If
                        Case 1
                            glGame(glData.RTSGame).pitch.NeedReRoll = 3
                    End Select
                ' Outcome 5 records the out and may chain into a trailing-runner check; outcome 6
                ' only shows the hold chart and changes no base result.
                Case 5
                    TBCRunnerOut()
                Case 6
                    ShowChartBook("TBC_New", "TBCHold", False, False)
            End Select
        Else
            ' Second pass: resolves whatever the first pass queued, according to the TBCResult it
            ' left behind.
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            Select Case glGame(glData.RTSGame).pitch.TBCResult
                ' Outcomes 2 and 5 both arrive here through TBCTrailingAdvance. One fielder die is
                ' set and then compared against each trailing runner's speed.
                Case 2, 5
                    DidError = False
                    SetFielderDie(False)
                    ' The batter's tie rule depends on CB2014. For example, a batter speed of 4
                    ' against a die of 4 sets DidError without CB2014 but not with it.
                    If glSeasonOptions.CB2014 = False Then
                        If fGetBatterSpeed() >= glGame(glData.RTSGame).Dice.FielderDie Then DidError = True
                    Else
                        If fGetBatterSpeed() > glGame(glData.RTSGame).Dice.FielderDie Then DidError = True
                    End If
                    Select Case glGame(glData.RTSGame).pitch.TBCRunner
                        ' With runner 3, the runner on second is checked first, and a runner on
                        ' first is tested only if the runner on second advanced. When second is
                        ' empty, the runner on first is tested alone. An unset result (0) takes a
                        ' default code, and an existing code is raised by one.
                        Case 3
                            If glGame(glData.RTSGame).Bases(2) > 0 Then
                                If fGetRunner(2).Speed >= glGame(glData.RTSGame).Dice.FielderDie Then
                                    If glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 0 Then
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
                                    Else
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(2) += 1
                                    End If
                                    If glGame(glData.RTSGame).Bases(1) > 0 Then
                                        If fGetRunner(1).Speed >= glGame(glData.RTSGame).Dice.FielderDie Then
                                            If glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 0 Then
                                                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                                            Else
                                                glGame(glData.RTSGame).ThisPBP.BaseResult(1) += 1
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                If glGame(glData.RTSGame).Bases(1) > 0 Then
                                    If fGetRunner(1).Speed >= glGame(glData.RTSGame).Dice.FielderDie Then
                                        If glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 0 Then
                                            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                                        Else
                                            glGame(glData.RTSGame).ThisPBP.BaseResult(1) += 1
                                        End If
                                    End If
                                End If
                            End If
                        ' The runner on first advances on speed >= die. The batter's own +1 then
                        ' needs a strictly greater speed, whatever CB2014 is set to.
                        Case 2
                            If fOccupied(1) = True Then
                                If fGetRunner(1).Speed >= glGame(glData.RTSGame).Dice.FielderDie Then
                                    If glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 0 Then
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                                    Else
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = glGame(glData.RTSGame).ThisPBP.BaseResult(1) + 1
                                    End If
                                    If fGetBatterSpeed() > glGame(glData.RTSGame).Dice.FielderDie Then
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = glGame(glData.RTSGame).ThisPBP.BaseResult(0) + 1
                                    End If
                                End If
                            End If
                            ' If DidError is set, the batter's result is then overwritten with 7
                            ' for Result 8 or 6 otherwise. This is skipped when the runner on
                            ' first already holds that same code, and it can replace the +1 given
                            ' just above.
                            If glGame(glData.RTSGame).ThisPBP.Result = 8 Then
                                If glGame(glData.RTSGame).ThisPBP.BaseResult(1) <> 7 Then
                                    If DidError = True Then
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 7
                                    End If
                                End If
                            Else
                                If glGame(glData.RTSGame).ThisPBP.BaseResult(1) <> 6 Then
                                    If DidError = True Then
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 6
                                    End If
                                End If
                            End If
                        ' With runner 1 there is no runner on first to move, so only the batter
                        ' overwrite applies.
                        Case 1
                            If glGame(glData.RTSGame).ThisPBP.Result = 8 Then
                                If glGame(glData.RTSGame).ThisPBP.BaseResult(1) <> 7 Then
                                    If DidError = True Then
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 7
                                    End If
                                End If
                            Else
                                If glGame(glData.RTSGame).ThisPBP.BaseResult(1) <> 6 Then
                                    If DidError = True Then
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 6
                                    End If
                                End If
                            End If
                    End Select
                    ' Refreshes the base animation from the updated BaseResult values.
                    CopyBaseAnim(True)
                ' Outcome 3 rolls for a throwing error on the ErrorFielder recorded in the first
                ' pass, and SetThrowError is called only when pitch.err comes back True.
                Case 3
                    ErrorRoll("TBC")
                    If glGame(glData.RTSGame).pitch.err = True Then
                        ShowChartBook("General", "ErrorYes", False, False)
                        SetThrowError()
                    Else
                        ShowChartBook("General", "ErrorNo", False, False)
                    End If
                    CopyBaseAnim(True)
                ' Outcome 4 tests only the nearest trailing runner: second, else first, else the
                ' batter, depending on the lead runner.
                Case 4
                    Dim DidOut As Boolean = False
                    SetFielderDie(False)
                    Select Case glGame(glData.RTSGame).pitch.TBCRunner
                        Case 3
                            If glGame(glData.RTSGame).Bases(2) > 0 Then
                                ' The runner is out only when the die is strictly greater than his
                                ' speed, so a tie keeps him safe. For example, a die of 5 against
                                ' speed 5 gives a safe result.
                                If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(2).Speed Then
                                    DidOut = True
                                    ' An unset code takes a fixed value (3 for second, 2 for
                                    ' first, 1 for the batter), and an existing code is lowered by
                                    ' 3. The resulting code is the ThrowBase that GetCutOffFielder
                                    ' uses, and Out(3) records the third out slot of the play.
                                    If glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 0 Then
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 3
                                    Else
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(2) = glGame(glData.RTSGame).ThisPBP.BaseResult(2) - 3
                                    End If
                                    ' GetCutOffFielder also reads pitch.xbcutoff, which
                                    ' TBCRunnerSafe set in the first pass, so that first-pass step
                                    ' must have run.
                                    GetCutOffFielder(glGame(glData.RTSGame).ThisPBP.BaseResult(2))
                                    glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                                Else
                                    If glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 0 Then
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
                                    Else
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(2) = glGame(glData.RTSGame).ThisPBP.BaseResult(2) + 1
                                    End If
                                End If
                            ElseIf glGame(glData.RTSGame).Bases(1) > 0 Then
                                If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(1).Speed Then
                                    DidOut = True
                                    If glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 0 Then
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                                    Else
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = glGame(glData.RTSGame).ThisPBP.BaseResult(1) - 3
                                    End If
                                    GetCutOffFielder(glGame(glData.RTSGame).ThisPBP.BaseResult(1))
                                    glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                                Else
                                    If glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 0 Then
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                                    Else
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = glGame(glData.RTSGame).ThisPBP.BaseResult(1) + 1
                                    End If
                                End If
                            End If
                        Case 2
                            If glGame(glData.RTSGame).Bases(1) > 0 Then
                                If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(1).Speed Then
                                    DidOut = True
                                    If glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 0 Then
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                                    Else
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = glGame(glData.RTSGame).ThisPBP.BaseResult(1) - 3
                                    End If
                                    GetCutOffFielder(glGame(glData.RTSGame).ThisPBP.BaseResult(1))
                                    glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                                Else
                                    If glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 0 Then
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                                    Else
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = glGame(glData.RTSGame).ThisPBP.BaseResult(1) + 1
                                    End If
                                End If
                            Else
                                ' With runner 2 and first empty, the batter is the trailing
                                ' runner: out sets code 1 (or lowers it by 3), and safe sets 5 (or
                                ' raises it by one).
                                If glGame(glData.RTSGame).Dice.FielderDie > fGetBatterSpeed() Then
                                    DidOut = True
                                    If glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 0 Then
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                                    Else
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = glGame(glData.RTSGame).ThisPBP.BaseResult(0) - 3
                                    End If
                                    GetCutOffFielder(glGame(glData.RTSGame).ThisPBP.BaseResult(0))
                                    glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                                Else
                                    If glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 0 Then
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                                    Else
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = glGame(glData.RTSGame).ThisPBP.BaseResult(0) + 1
                                    End If
                                End If
                            End If
                        Case 1
                            If glGame(glData.RTSGame).Dice.FielderDie > fGetBatterSpeed() Then
                                DidOut = True
                                If glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 0 Then
                                    glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                                Else
                                    glGame(glData.RTSGame).ThisPBP.BaseResult(0) = glGame(glData.RTSGame).ThisPBP.BaseResult(0) - 3
                                End If
                                GetCutOffFielder(glGame(glData.RTSGame).ThisPBP.BaseResult(0))
                                glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                            Else
                                If glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 0 Then
                                    glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                                Else
                                    glGame(glData.RTSGame).ThisPBP.BaseResult(0) = glGame(glData.RTSGame).ThisPBP.BaseResult(0) + 1
                                End If
                            End If
                    End Select
                    ' The chart shown depends on whether any out was recorded in this pass.
                    CopyBaseAnim(True)
                    If DidOut = True Then
                        ShowChartBook("TBC_New", "TBCXB+CutoffH", False, False)
                    Else
                        ShowChartBook("TBC_New", "TBCXB+CutoffNH", False, False)
                    End If
            End Select
        End If
        ' Called at the end of both passes, including when no outcome case matched.
        PitchControl(False)
    End Sub

    ''' <summary>
    ''' Sets the relay fielders Fielder(2) and Fielder(3) from the pair (xbcutoff, ThrowBase). A
    ''' pair without a case leaves both unchanged, so Fielder(2) keeps the 6 assigned in the first
    ''' pass. For example, xbcutoff 2 with ThrowBase 1 gives 6 and 3.
    ''' </summary>
    Sub GetCutOffFielder(ByVal ThrowBase As Integer)
        Select Case glGame(glData.RTSGame).pitch.xbcutoff
            Case 3
                Select Case ThrowBase
                    Case 3
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
                        glGame(glData.RTSGame).ThisPBP.Fielder(3) = 6
                    Case 2
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
                        glGame(glData.RTSGame).ThisPBP.Fielder(3) = 4
                        ' When Fielder(1) is 9, Fielder(2) becomes 3 instead of 5 in this one
                        ' combination.
                        If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9 Then
                            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                        End If
                    Case 1
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
                        glGame(glData.RTSGame).ThisPBP.Fielder(3) = 3
                End Select
            Case 2
                Select Case ThrowBase
                    Case 2
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                        glGame(glData.RTSGame).ThisPBP.Fielder(3) = 4
                    Case 1
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                        glGame(glData.RTSGame).ThisPBP.Fielder(3) = 3
                End Select
            Case 1
                Select Case ThrowBase
                    Case 1
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                        glGame(glData.RTSGame).ThisPBP.Fielder(3) = 3
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Queues a trailing-runner roll (code 36, batting team) if the batter or any occupied base has
    ''' a BaseResult of 0, 5, 6 or 7.
    ''' </summary>
    Sub TBCTrailingAdvance()
        'Check to see if we need a trail runner check
        Dim TrailingRunner As Integer = 0
        For i = 0 To 3
            ' Slot 0 is always tested, so the count is zero only when the batter's code is outside
            ' 0, 5, 6 and 7. The lead runner counts too if its code is 7, which is the value
            ' TBCRunnerSafe forces for Column 7.
            If glGame(glData.RTSGame).Bases(i) > 0 Or i = 0 Then
                Select Case glGame(glData.RTSGame).ThisPBP.BaseResult(i)
                    Case 0, 5, 6, 7
                        TrailingRunner += 1
                End Select
            End If
        Next
        If TrailingRunner > 0 Then
            ' The 2014 chart variant is used only for outcome 2 with CB2014 on. Calls from
            ' TBCRunnerOut, with outcome 5, always use the standard chart.
            Select Case glGame(glData.RTSGame).pitch.TBCResult
                Case 2
                    If glSeasonOptions.CB2014 = False Then
                        ShowChartBook("TBC_New", "Trailreroll", False, False)
                    Else
                        ShowChartBook("TBC_New", "Trailreroll2014", False, False)
                    End If
                Case Else
                    ShowChartBook("TBC_New", "Trailreroll", False, False)
            End Select
            glGame(glData.RTSGame).pitch.NeedReRoll = 36
            glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
        End If
    End Sub

    ''' <summary>
    ''' Credits the lead runner: an unset code becomes 8, and any other code is raised by one,
    ''' capped at 8. Column 7 forces the code to 7 regardless.
    ''' </summary>
    Sub TBCRunnerSafe()
        If glGame(glData.RTSGame).ThisPBP.BaseResult(glGame(glData.RTSGame).pitch.TBCRunner) = 0 Then
            glGame(glData.RTSGame).ThisPBP.BaseResult(glGame(glData.RTSGame).pitch.TBCRunner) = 8
        Else
            glGame(glData.RTSGame).ThisPBP.BaseResult(glGame(glData.RTSGame).pitch.TBCRunner) = glGame(glData.RTSGame).ThisPBP.BaseResult(glGame(glData.RTSGame).pitch.TBCRunner) + 1
        End If
        If glGame(glData.RTSGame).ThisPBP.BaseResult(glGame(glData.RTSGame).pitch.TBCRunner) > 8 Then glGame(glData.RTSGame).ThisPBP.BaseResult(glGame(glData.RTSGame).pitch.TBCRunner) = 8
        If glGame(glData.RTSGame).ThisPBP.Column = 7 Then glGame(glData.RTSGame).ThisPBP.BaseResult(glGame(glData.RTSGame).pitch.TBCRunner) = 7
        ' xbcutoff is the final code minus 5, giving 3 for 8, 2 for 7 and 1 for 6.
        ' GetCutOffFielder later reads this value.
        glGame(glData.RTSGame).pitch.xbcutoff = (glGame(glData.RTSGame).ThisPBP.BaseResult(glGame(glData.RTSGame).pitch.TBCRunner) - 5)
        CopyBaseAnim(True)
    End Sub

    ''' <summary>
    ''' Records the lead runner as out (Out(2) = 1), sets Fielder(2) by the resulting code and may
    ''' chain into a trailing-runner check.
    ''' </summary>
    Sub TBCRunnerOut()
        ShowChartBook("TBC_New", "OUT", False, False)
        ' An unset code becomes TBCRunner + 1, and an existing code other than 8 is lowered by 3,
        ' while 8 is kept. For example, runner 2 with code 0 ends at 3, which sets Fielder(2) to
        ' 5.
        If glGame(glData.RTSGame).ThisPBP.BaseResult(glGame(glData.RTSGame).pitch.TBCRunner) = 0 Then
            glGame(glData.RTSGame).ThisPBP.BaseResult(glGame(glData.RTSGame).pitch.TBCRunner) = glGame(glData.RTSGame).pitch.TBCRunner + 1
        ElseIf glGame(glData.RTSGame).ThisPBP.BaseResult(glGame(glData.RTSGame).pitch.TBCRunner) <> 8 Then
            glGame(glData.RTSGame).ThisPBP.BaseResult(glGame(glData.RTSGame).pitch.TBCRunner) = glGame(glData.RTSGame).ThisPBP.BaseResult(glGame(glData.RTSGame).pitch.TBCRunner) - 3
        End If
        If glGame(glData.RTSGame).ThisPBP.BaseResult(glGame(glData.RTSGame).pitch.TBCRunner) > 8 Then glGame(glData.RTSGame).ThisPBP.BaseResult(glGame(glData.RTSGame).pitch.TBCRunner) = 8
        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
        Select Case glGame(glData.RTSGame).ThisPBP.BaseResult(glGame(glData.RTSGame).pitch.TBCRunner)
            Case 2
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
            Case 3
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
            Case 4
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
        End Select
        ' A trailing check follows for Result 7 or 8 with fewer than 2 outs, and for any other
        ' result only with 0 outs.
        Dim DoNextTrail As Boolean = False
        Select Case glGame(glData.RTSGame).ThisPBP.Result
            Case 7, 8
                If glGame(glData.RTSGame).Outs < 2 Then DoNextTrail = True
            Case Else
                If glGame(glData.RTSGame).Outs = 0 Then DoNextTrail = True
        End Select
        CopyBaseAnim(True)
        If DoNextTrail = True Then TBCTrailingAdvance()
    End Sub

    ''' <summary>
    ''' Draws the chart for the current runner and fielder at the bottom-right of the field canvas,
    ''' skipped in auto games. Dice is the rolled total, and a value of 0 highlights no row.
    ''' </summary>
    Sub DisplayTBCNew(ByVal bShowDice As Boolean, ByVal Dice As Integer)
        If glGame(glData.RTSGame).Auto = True Then Exit Sub
        Dim TBCGrid As New Grid
        TBCGrid.Background = New SolidColorBrush(Colors.White)
        Dim fntSize As Single = GetFontSize(10, False)
        Dim cellHeight As Single = glSeasonW.ActualHeight / 50
        ' 17 rows of one cell height each, except row 2, which is double height for the
        ' fielder/runner block, for a total of 18 cells.
        For i = 0 To 16
            TBCGrid.RowDefinitions.Add(New RowDefinition())
            TBCGrid.RowDefinitions(i).Height = New GridLength(cellHeight)
            If i = 2 Then TBCGrid.RowDefinitions(i).Height = New GridLength(cellHeight * 2)
        Next
        For i As Integer = 0 To 1
            TBCGrid.ColumnDefinitions.Add(New ColumnDefinition())
        Next
        ' The two column widths, 2% and 6.5% of the window width, add up to the 8.5% GridWidth
        ' used for placement.
        TBCGrid.ColumnDefinitions(0).Width = New GridLength(glSeasonW.ActualWidth * 0.02)
        TBCGrid.ColumnDefinitions(1).Width = New GridLength(glSeasonW.ActualWidth * 0.065)

        Dim GridWidth As Single = (glSeasonW.ActualWidth * 0.085)
        ' 18 cell heights, matching the row total above, so the grid fits exactly in GridHeight.
        Dim GridHeight As Single = glSeasonW.ActualHeight / 50 * 18
        Dim GridBorder As Color = Colors.Black
        Dim GridBG As Color = Colors.White
        Dim TBCtext As String = ""
        ' Repeats TBC_Roll's chart-index formula, so the two must be kept in step or the display
        ' will show a different row from the one that was rolled.
        Dim TBCModify As Integer = 4 + (fGetRunner(glGame(glData.RTSGame).pitch.TBCRunner).Speed - fGetFielderArmTBC(glGame(glData.RTSGame).ThisPBP.Fielder(1)))
        Dim PlayModify As Integer = 0
        Dim RunnerSpeed As Integer = fGetRunner(glGame(glData.RTSGame).pitch.TBCRunner).Speed
        Dim FielderArm As Integer = fGetFielderArm(glGame(glData.RTSGame).ThisPBP.Fielder(1))
        ' The bonus is the adjusted arm minus the raw arm, and it includes any clamp to 1–5.
        Dim FielderBonus As Integer = fGetFielderArmTBC(glGame(glData.RTSGame).ThisPBP.Fielder(1)) - FielderArm
        If glSeasonOptions.AutoTBC = False Then
            PlayModify = PlayModify + 27
        Else
            PlayModify = PlayModify + (glGame(glData.RTSGame).Mode(glGame(glData.RTSGame).Bat) * 9)
        End If
        TBCtext = glTBC(PlayModify + TBCModify)
        AddTB(TBCGrid, "THIRD BASE COACH", fntSize, 0, 0, Colors.Black, "CB", 1, 4, 0, 0, "", False)
        If glSeasonOptions.AutoTBC = False Then
            AddTB(TBCGrid, "STANDARD", fntSize, 1, 0, Colors.Black, "CI", 1, 4, 0, 0, "", False)
        Else
            ' Mode 0, 1 and 2 pick the three names in order; any other Mode value would fall
            ' outside the array.
            Dim PlayNames = Split("NORMAL" & "*" & "GO FOR IT" & "*" & "PLAY SAFE", "*")
            AddTB(TBCGrid, PlayNames(glGame(glData.RTSGame).Mode(glGame(glData.RTSGame).Bat)), fntSize, 1, 0, Colors.Black, "CI", 1, 4, 0, 0, "", False)
        End If

        Dim FielderGrid As New Grid
        FielderGrid.RowDefinitions.Add(New RowDefinition())
        FielderGrid.RowDefinitions.Add(New RowDefinition())
        FielderGrid.ColumnDefinitions.Add(New ColumnDefinition())
        FielderGrid.ColumnDefinitions.Add(New ColumnDefinition())
        FielderGrid.ColumnDefinitions.Add(New ColumnDefinition())
        FielderGrid.ColumnDefinitions(0).Width = New GridLength(glSeasonW.ActualWidth * 0.02)
        FielderGrid.ColumnDefinitions(1).Width = New GridLength(glSeasonW.ActualWidth * 0.035)
        FielderGrid.ColumnDefinitions(2).Width = New GridLength(glSeasonW.ActualWidth * 0.03)
        ' Nested grid placed in the double-height row 2, holding the runner line in row 0 and the
        ' fielder line in row 1.
        Grid.SetRow(FielderGrid, 2)
        Grid.SetColumnSpan(FielderGrid, 3)
        TBCGrid.Children.Add(FielderGrid)


        AddTB(FielderGrid, fGetFieldPosShort(glGame(glData.RTSGame).ThisPBP.Fielder(1), True), fntSize, 1, 0, Colors.Black, "CB", 1, 1, 0, 0, "", False)
        AddTB(FielderGrid, "Arm", fntSize, 1, 1, Colors.Black, "C", 1, 1, 0, 0, "", False)
        ' The raw arm is followed by a signed bonus, for example "3+1" or "3-1", and nothing is
        ' added when the bonus is zero.
        Dim strToAdd As String = "" & Format(FielderArm, "")
        If FielderBonus > 0 Then
            strToAdd = strToAdd & "+" & Format(FielderBonus, "")
        ElseIf FielderBonus < 0 Then
            strToAdd = strToAdd & Format(FielderBonus, "")
        End If
        AddTB(FielderGrid, strToAdd, fntSize + 2, 1, 2, Colors.Black, "CB", 1, 1, 0, 0, "", False)


        Dim BaseCovered As Integer = glAnim.WhereBase(glGame(glData.RTSGame).pitch.TBCRunner)
        AddTB(FielderGrid, "B" & Format(BaseCovered, ""), fntSize, 0, 0, Colors.Black, "CB", 1, 1, 0, 0, "", False)
        AddTB(FielderGrid, "Speed", fntSize, 0, 1, Colors.Black, "C", 1, 1, 0, 0, "", False)
        AddTB(FielderGrid, Format(RunnerSpeed, ""), fntSize + 2, 0, 2, Colors.Black, "CB", 1, 1, 0, 0, "", False)

        ' The net value is speed minus adjusted arm, without the +4 used in the index.
        AddTB(TBCGrid, Format(fGetRunner(glGame(glData.RTSGame).pitch.TBCRunner).Speed - fGetFielderArmTBC(glGame(glData.RTSGame).ThisPBP.Fielder(1)), ""), fntSize, 3, 1, Colors.Black, "CI", 1, 1, 0, 0, "", False)

        ' Chart position i is shown in grid row i+3 and labelled with dice total i+1, covering
        ' totals 2 to 12.
        For i = 1 To 11
            Dim Result As Integer = Val(Mid(TBCtext, i, 1))
            Dim ResultStr As String = ""
            Dim BGColor As Color = Colors.Transparent
            Dim TextColor As Color = Colors.Black
            Select Case Result
                Case 1
                    ResultStr = "XB"
                    BGColor = Color.FromRgb(26, 189, 25)
                Case 2
                    ResultStr = "XB+"
                    BGColor = Color.FromRgb(26, 189, 25)
                Case 3
                    ResultStr = "XB+E"
                    BGColor = Color.FromRgb(26, 189, 25)
                Case 4
                    ResultStr = "XB/Cutoff"
                    BGColor = Colors.Yellow
                Case 5
                    ResultStr = "OUT"
                    BGColor = Color.FromRgb(241, 35, 39)
                ' HOLD keeps a transparent background.
                Case 6
                    ResultStr = "HOLD"
            End Select
            Dim UsingLine As String = ""
            ' Once a roll is known, every row except the rolled one (Dice - 1 = i) gets "="
            ' appended to its style code. When Dice is 0, no row is marked.
            If Dice > 0 Then
                If Dice - 1 <> i Then
                    UsingLine = "="
                End If
            End If
            AddBorder(TBCGrid, i + 3, 0, Colors.Black, Colors.Transparent, 1, 1, 1, "ML")
            AddTB(TBCGrid, Format(i + 1, ""), fntSize, i + 3, 0, Colors.Black, "C", 1, 1, 0, 0, "", False)
            AddBorder(TBCGrid, i + 3, 1, Colors.Black, BGColor, 1, 1, 1, "MR" & UsingLine)
            AddTB(TBCGrid, " " & ResultStr & " ", fntSize, i + 3, 1, TextColor, "CB" & UsingLine, 1, 1, 0, 0, "", False)
        Next


        ' The dice strip fills rows 15–16, and the individual dice faces are set only once a total
        ' exists.
        If bShowDice = True Then
            Dim DiceStack As New StackPanel
            DiceStack.Orientation = Orientation.Horizontal
            DiceStack.Height = cellHeight * 2
            DiceStack.HorizontalAlignment = HorizontalAlignment.Center
            Grid.SetRow(DiceStack, 15)
            Grid.SetColumn(DiceStack, 0)
            Grid.SetRowSpan(DiceStack, 2)
            Grid.SetColumnSpan(DiceStack, 2)
            SetARAWDice(DiceStack, cellHeight * 1.8, True)
            TBCGrid.Children.Add(DiceStack)
            If glGame(glData.RTSGame).Dice.Dice_Other(0) > 0 Then
                SetFinalDice(glGame(glData.RTSGame).Dice.Dice_Other(1), glGame(glData.RTSGame).Dice.Dice_Other(2), 0, 0, False)
            End If
        End If

        ' Anchored so that the grid's right and bottom edges sit at the canvas edges, with a 1%
        ' extra lift on the top.
        TBCGrid.SetValue(Canvas.LeftProperty, glSeasonW.cnvField.ActualWidth - (GridWidth * 1) + (glSeasonW.ActualWidth * 0))
        TBCGrid.SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualHeight - (GridHeight * 1.01) + (glSeasonW.ActualWidth * 0))
        glSeasonW.cnvField.Children.Add(TBCGrid)
    End Sub
    ''' <summary>
    ''' Shows the trailing-runner panel over fielder box 1's position, with dice in its grid,
    ''' skipped in auto games.
    ''' </summary>
    Sub ShowTBCAdvance()
        If glGame(glData.RTSGame).Auto = True Then Exit Sub
        Dim DisplayTeam As Integer = glGame(glData.RTSGame).Bat
        ClearDiceDisplay()
        Dim ConRow As Single = (glSeasonW.ActualHeight / 35)
        Dim ConCol As Single = (glSeasonW.ActualWidth / 28)


        'USE ROSTER FIELDER AS BASE TO PLACE
        Dim Fd_Border As New Border
        ' Appends "1" to FieldShow and hides fielder box FS_1 and its text, whose centre becomes
        ' the panel's anchor.
        glGame(glData.RTSGame).pitch.FieldShow &= Format(1, "")
        Fd_Border = glSeasonW.FindName("FS_" & Format(1, ""))
        glSeasonW.FindName("tNFS_" & Format(1, "")).visibility = Visibility.Hidden

        Fd_Border.Visibility = Visibility.Hidden
        ' The anchor is the centre of the hidden box, taken from its canvas position plus half its
        ' size.
        Dim LeftNow As Single = Fd_Border.GetValue(Canvas.LeftProperty) + (Fd_Border.Width / 2)
        Dim TopNow As Single = Fd_Border.GetValue(Canvas.TopProperty) + (Fd_Border.Height / 2)


        Dim BR As String = glGame(glData.RTSGame).ReRollString_New
        Dim Arr = Split(BR, ":")
        ' A semi-transparent panel with a white border; it is added to the canvas first and filled
        ' afterwards.
        Dim TBC As New Border
        glSeasonW.cnvField.Children.Add(TBC)
        TBC.BorderBrush = Brushes.White
        TBC.BorderThickness = New Thickness(2)
        TBC.Background = New SolidColorBrush(Colors.Black)
        TBC.Background.Opacity = 0.3
        Dim Con As New Grid
        TBC.Child = Con
        For iLoop = 0 To 3
            Dim rDefinitionRC As New RowDefinition
            rDefinitionRC.Height = New GridLength(ConRow)
            Con.RowDefinitions.Add(rDefinitionRC)
        Next
        For iLoop = 0 To 1
            Dim rDefinitionCC As New ColumnDefinition
            rDefinitionCC.Width = New GridLength(ConCol)
            Con.ColumnDefinitions.Add(rDefinitionCC)
        Next
        Dim Advancement As String = ""
        Dim DieLoopStart As Integer = 0
        Dim DieStack As New StackPanel
        DieStack.Orientation = Orientation.Horizontal
        DieStack.Height = ConRow
        DieStack.HorizontalAlignment = HorizontalAlignment.Center
        Grid.SetRow(DieStack, 2)
        Grid.SetColumn(DieStack, 1)
        SetABDice(DieStack, ConRow, False, False)
        Con.Children.Add(DieStack)
        AddGridTB(Con, "Trailing Runners", Brushes.White, 0, 0, "CB", 11, 1, 2, "", "")
        AddGridTB(Con, "Speed", Brushes.White, 1, 0, "CB", 10, 1, 1, "", "")
        AddGridTB(Con, ">=", Brushes.White, 2, 0, "CB", 10, 1, 1, "", "")
        AddGridTB(Con, "Advance", Brushes.White, 1, 1, "CB", 10, 1, 1, "", "")
        AddGridTB(Con, "Hold", Brushes.White, 3, 1, "CB", 10, 1, 1, "", "")


        ' The panel is two columns wide and four rows tall, so offsetting by one column and two
        ' rows centres it on the anchor.
        TBC.SetValue(Canvas.LeftProperty, (LeftNow - (ConCol * 1)) + (glSeasonW.ActualHeight * 0))
        TBC.SetValue(Canvas.TopProperty, (TopNow - (ConRow * 2) + (glSeasonW.ActualHeight * 0)))
        TBC.Tag = "Fielder"
        Panel.SetZIndex(TBC, 4)
        ' BPTop is placed 4.2 rows below the panel top, just under its bottom edge.
        glData.BPTop = TBC.GetValue(Canvas.TopProperty) + (ConRow * 4.2)
    End Sub
    ''' <summary>
    ''' Returns the fielding team's arm rating at position sPos, adjusted for the play, clamped to
    ''' 1–5.
    ''' </summary>
    Function fGetFielderArmTBC(ByVal sPos As Integer) As Integer
        Dim iTm As Integer
        Dim IDS As Integer
        Dim IdYou As Integer
        Dim Arm As Integer
        ' The fielding team is 1 - Bat, which assumes the team indices are 0 and 1. The position
        ' maps to a lineup slot, then to a player id, then to that player's arm at this position.
        iTm = 1 - glGame(glData.RTSGame).Bat
        IDS = glGame(glData.RTSGame).Team(iTm).Field(sPos)
        IdYou = glGA(glData.RTSGame).Team(iTm).BatStats(IDS).id
        Arm = glGame(glData.RTSGame).glTeam(iTm).BatRoster(IdYou).Fielding(sPos).Arm
        ' With the TBCArm option on, the arm shifts by one for particular combinations of Result,
        ' TBCRunner and sPos; Result 6 and all other combinations keep it unchanged.
        If glSeasonOptions.TBCArm = True Then
            Select Case glGame(glData.RTSGame).ThisPBP.Result
                Case 1, 5
                    Select Case sPos
                        Case 8
                            Arm -= 1
                    End Select
                Case 7
                    Select Case glGame(glData.RTSGame).pitch.TBCRunner
                        Case 1
                            Select Case sPos
                                Case 7
                                    'DOUBLE
                                    Arm += 1
                                Case 9
                                    Arm -= 1
                            End Select
                        Case 2
                            Select Case sPos
                                Case 8
                                    'DOUBLE
                                    Arm -= 1
                            End Select
                    End Select
                Case 8
                    Select Case glGame(glData.RTSGame).pitch.TBCRunner
                        Case 1
                            Select Case sPos
                                Case 8
                                    'TRIPLE
                                    Arm -= 1
                            End Select
                    End Select
                Case 6
            End Select
        End If

        ' This test reads pitch.Result rather than ThisPBP.Result: a value of 4–6 with Column 3
        ' adds one.
        If glGame(glData.RTSGame).pitch.Result > 3 And glGame(glData.RTSGame).pitch.Result < 7 Then
            If glGame(glData.RTSGame).ThisPBP.Column = 3 Then Arm += 1
        End If
        ' The clamp keeps the value in 1–5, so an arm of 5 raised to 6 returns 5 and the
        ' speed-minus-arm term never falls below speed minus 5.
        If Arm < 1 Then Arm = 1
        If Arm > 5 Then Arm = 5
        Return Arm
    End Function
End Module
