''' <summary>
''' Resolves a play-result roll for column 6 of the pitch chart. Column6 dispatches on pitch.Result
''' (2 to 65) to a handler for each range, and each handler writes to the shared game
''' glGame(glData.RTSGame): fielders, outs and base results in ThisPBP, commentary in glComm, and
''' chart-book entries through ShowChartBook. Several handlers run in two or three passes. A first
''' call records a provisional hit and sets NeedReRoll and ReRollTeam. Later calls, made with the
''' same Result once HaveReRolled or HaveDoubleReRolled is set, read FielderDie or Dice_Other to
''' settle the play, so pass order is decided by those flags.
''' </summary>
Module Engine_Column_6
    Public Sub Column6()
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
        glGame(glData.RTSGame).ThisPBP.BFPBatter = True
        Dim s As String = GetBaseString()
        Dim Lead As Integer = fGetLeadRunner()
        ' The initial chart and its sounds appear once per pitch and only in non-auto games.
        ' Setting InitialChart before showing them means a re-entry after a reroll skips this
        ' block.
        If glGame(glData.RTSGame).pitch.InitialChart = False And glGame(glData.RTSGame).Auto = False Then
            glGame(glData.RTSGame).pitch.InitialChart = True
            PlaySound_Col6()
            PlaySound_Col6()
            ShowInitialChart()
        End If

        'IPHR
        Select Case glGame(glData.RTSGame).pitch.Result
            ' Each range below goes to its own handler. A Result outside 2 to 65 only prints a
            ' debug message and records nothing.
            Case 2 To 6
                Col6_2_6()
            Case 7 To 10
                Col6_7_11()
            Case 11 To 12
                'HOME RUN
                If glSeasonOptions.Col6HR = False And glSeasonOptions.BPRAFT = False Then

                    Select Case glGame(glData.RTSGame).pitch.Result
                        Case 11
                            'single

                            Col6_7_11()
                        Case 12
                            Col6_12_16()
                        Case Else
                            glData.RTSGame = glData.RTSGame

                    End Select
                Else
                    ' CB2014_Col6 moves through states: 0 means the park reroll has not been asked
                    ' for, 1 means the reroll is pending, and after the reroll it holds the
                    ' settled 11 or 12. Any later entry then goes straight to the matching handler
                    ' through the cases 11 and 12 below.
                    Select Case glGame(glData.RTSGame).pitch.CB2014_Col6

                        Case 0
                            ShowChartBook("Column6", "C6HR", False, False)
                            ' The reroll is assigned to the batting team (Bat). The handlers
                            ' further down pass 1 - Bat to give a reroll to the other team.
                            glGame(glData.RTSGame).pitch.NeedReRoll = 144
                            glGame(glData.RTSGame).pitch.CB2014_Col6 = 1
                            glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat

                        Case 1
                            ' A FielderDie already present is kept, and only a zero die is
                            ' fetched. It is cleared again after the table lookup, so the next
                            ' reroll starts fresh.
                            If glGame(glData.RTSGame).Dice.FielderDie = 0 Then glGame(glData.RTSGame).Dice.FielderDie = fGetInternetDie()
                            glGame(glData.RTSGame).pitch.NeedReRoll = 0
                            glGame(glData.RTSGame).pitch.HaveReRolled = False
                            ' Setting CB2014_Col6 to Result here stores the current 11 or 12 as
                            ' the default. The table lookups below can switch it to the other
                            ' value.
                            glGame(glData.RTSGame).pitch.CB2014_Col6 = glGame(glData.RTSGame).pitch.Result
                            Select Case glGame(glData.RTSGame).pitch.Result
                                Case 11
                                    ' R is the row of glRaftTables. Row 12 is used unless the park
                                    ' supplies its own column-6 rows.
                                    Dim R As Integer = 12    '4
                                    Dim RHB As Boolean = False
                                    If fGetBatterHand() = eBatterHand.Left Then RHB = True
                                    ' Park rows apply only when both the season option and the
                                    ' park's bRAFT flag are on. The park row is then chosen by the
                                    ' batter's hand.
                                    If glSeasonOptions.BPRAFT = True And glGame(glData.RTSGame).Park.bRAFT = True Then
                                        R = glGame(glData.RTSGame).Park.RAFT_Col6_LHB
                                        If fGetBatterHand() = eBatterHand.Left Then R = glGame(glData.RTSGame).Park.RAFT_Col6_RHB
                                    End If
                                    ' For result 11 the table column is FielderDie + 12; for
                                    ' example, a die of 3 reads column 15. A table value of 1
                                    ' upgrades the play to 12, which goes to the home-run handler.
                                    Dim D As Integer = glRaftTables(R, (glGame(glData.RTSGame).Dice.FielderDie + 12))
                                    If D = 1 Then
                                        glGame(glData.RTSGame).pitch.CB2014_Col6 = 12
                                        glGame(glData.RTSGame).pitch.Result = 12
                                    End If
                                Case 12
                                    Dim R As Integer = 12   '4
                                    Dim RHB As Boolean = False
                                    If fGetBatterHand() = eBatterHand.Left Then RHB = True
                                    If glSeasonOptions.BPRAFT = True And glGame(glData.RTSGame).Park.bRAFT = True Then
                                        R = glGame(glData.RTSGame).Park.RAFT_Col6_LHB
                                        If fGetBatterHand() = eBatterHand.Left Then R = glGame(glData.RTSGame).Park.RAFT_Col6_RHB
                                    End If
                                    ' For result 12 the column is FielderDie + 18; for example, a
                                    ' die of 4 reads column 22. A table value of 0 downgrades the
                                    ' play to 11, which becomes a single.
                                    Dim D As Integer = glRaftTables(R, (glGame(glData.RTSGame).Dice.FielderDie + 18))
                                    If D = 0 Then
                                        glGame(glData.RTSGame).pitch.CB2014_Col6 = 11
                                        glGame(glData.RTSGame).pitch.Result = 11
                                    End If
                                Case Else

                                    glGame(glData.RTSGame).pitch.NeedReRoll = glGame(glData.RTSGame).pitch.NeedReRoll
                            End Select
                            glGame(glData.RTSGame).Dice.FielderDie = 0
                            ' This dispatches on the settled value. HaveReRolled was cleared
                            ' above, so the chosen handler runs its first pass rather than its
                            ' reroll pass.
                            Select Case glGame(glData.RTSGame).pitch.CB2014_Col6
                                Case 11
                                    Col6_7_11()
                                Case 12
                                    Col6_12_16()
                                Case Else
                                    'resume
                                    glData.RTSGame = glData.RTSGame
                            End Select
                        ' This case is reached on re-entry after the park reroll has already been
                        ' settled to 11.
                        Case 11
                            'single

                            Col6_7_11()
                        Case 12
                            Col6_12_16()
                        Case Else
                            glData.RTSGame = glData.RTSGame

                    End Select

                End If

            Case 13 To 16
                Col6_12_16()
            Case 17 To 21
                Col6_17_21()
            Case 22 To 26
                Col6_22_26()
            Case 27 To 31
                ' Range 27 to 31 is a single to center. The first argument passed to
                ' StandardSingle is 0 when fSingleWins holds and 1 otherwise.
                glComm.DR = "27-31"
                glComm.Misc = "to Center Field"

                If fSingleWins(False) = True Then
                    StandardSingle(0, False, True, False)
                Else
                    StandardSingle(1, False, True, False)
                End If
            Case 32 To 33
                Col6_32_33()
            Case 34 To 36
                Col6_34_36()
            Case 37 To 41
                StrikeOut()
                ShowChartBook("General", "K", False, False)
            Case 42 To 46
                Col6_42_46()
            Case 47 To 51
                Col6_47_51()
            Case 52 To 56
                Col6_52_56()
            Case 57 To 60
                Col6_57_60()
            Case 61 To 65
                Col6_61_65()
            Case Else
                Debug.Print("Col 6 Error")
        End Select
    End Sub

    ''' <summary>
    ''' Sets the commentary for result 32 (third base) or 33 (second base). Any other Result leaves
    ''' glComm unchanged, but the shared 3233 chart entry is still shown.
    ''' </summary>
    Public Sub FindC63233()
        Select Case glGame(glData.RTSGame).pitch.Result
            Case 32
                glComm.DR = "32"
                glComm.DirF = "THIRD BASE"
            Case 33
                glComm.DR = "33"
                glComm.DirF = "SECOND BASE"
            Case Else

        End Select
        ShowChartBook("Column6", "3233", False, False)

    End Sub

    ''' <summary>
    ''' Sets the commentary for 34 (center), 35 (left) or 36 (right), then shows the shared 3436
    ''' chart entry. The directions match the fielders that Col6_34_36 picks for the same results.
    ''' </summary>
    Public Sub FindC63436()
        Select Case glGame(glData.RTSGame).pitch.Result
            Case 34
                glComm.DR = "34"
                glComm.DirF = "CENTER"
            Case 35
                glComm.DR = "35"
                glComm.DirF = "LEFT"
            Case 36
                glComm.DR = "36"
                glComm.DirF = "RIGHT"
            Case Else

        End Select
        ShowChartBook("Column6", "3436", False, False)

    End Sub

    ''' <summary>
    ''' The first pass runs only if no reroll has happened and no throw decision has been recorded.
    ''' This lets the later blocks handle the throw and reroll outcomes without recording the single
    ''' again.
    ''' </summary>
    Public Sub Col6_7_11()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False And glGame(glData.RTSGame).pitch.ThrowHome = 0 And glGame(glData.RTSGame).pitch.ThrowSecond = 0 Then
            ' The fielder is picked by position in "77889" at index Result - 6: 7 and 8 give 7
            ' (left), 9 and 10 give 8 (center), and 11 gives 9 (right). Col6_12_16 sets Result to
            ' 9 before calling here, which gives a center-field single.
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = Val(Mid("77889", glGame(glData.RTSGame).pitch.Result - 6, 1))

            Select Case glGame(glData.RTSGame).pitch.Result
                Case 7, 8
                    glComm.DR = "7-8"
                    glComm.DirF = "LEFT FIELD"
                Case 9, 10
                    glComm.DR = "9-10"
                    glComm.DirF = "CENTER FIELD"
                Case 11
                    glComm.DR = "11"
                    glComm.DirF = "RIGHT FIELD"
                Case Else
                    glComm.DR = "11"
            End Select
            ' ChartBookAfter carries the text of the next chart range, 12 to 16, for display after
            ' this result.
            glGame(glData.RTSGame).ChartBookAfter = "12-16- HOME RUN"

            If glGame(glData.RTSGame).pitch.WindEffect = -1 Then ShowChartBook("Column6", "Windin", False, False)
            If glGame(glData.RTSGame).pitch.WindEffect = 1 Then ShowChartBook("Column6", "Windout", False, False)

            ' fSingleWins gives a plain single. Otherwise, with two outs StandardSingle gets 1
            ' instead of 0. With fewer outs and a runner at Bases(2), CBOption 10 offers the
            ' optional-advance chart.
            If fSingleWins(False) = True Then
                StandardSingle(0, False, False, False)
            ElseIf glGame(glData.RTSGame).Outs = 2 Then
                StandardSingle(1, False, False, False)
            Else
                StandardSingle(0, False, False, False)

                'Runner On Third Optional advance
                If glGame(glData.RTSGame).Bases(2) > 0 Then
                    ShowChartBook("Column6", "711Opt", False, False)
                    glGame(glData.RTSGame).pitch.CBOption = 10
                End If

            End If
        End If

        ' The throw branch applies only when Bases(2) is occupied, ThrowSecond is 2 and ThrowHome
        ' is 1. The runner from Bases(2) then gets result 8, and a runner from Bases(1), if
        ' present, gets 6.
        If glGame(glData.RTSGame).Bases(2) > 0 Then

            If glGame(glData.RTSGame).pitch.ThrowSecond = 2 Then

                'Throw to Second
                'Runner Thrown Out
                If glGame(glData.RTSGame).pitch.ThrowHome = 1 Then
                    'Throw to Home
                    glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8
                    ShowChartBook("Column6", "711NT2", False, False)

                    'Throw Wild
                    If glGame(glData.RTSGame).Bases(1) > 0 Then
                        ShowChartBook("Column6", "711NT1", False, False)
                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                    End If

                    CopyBaseAnim(True)
                End If
            End If
        End If

        ' The reroll pass compares FielderDie with the speed of the runner at Bases(2). With speed
        ' 3, a die of 4 puts him out at position 2 (Out(2) = 1, BaseResult 4), and a die of 3 or
        ' less lets him score (BaseResult 8).
        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            ' Throw OK
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            glGame(glData.RTSGame).pitch.OptionSelected = 0
            If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(2).Speed Then
                ShowChartBook("Column6", "711O", False, False)
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 4
            Else
                ShowChartBook("Column6", "711S", False, False)
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8
            End If
            ' A trailing runner from Bases(1) gets BaseResult 7 when a throw home was chosen.
            ' Otherwise he gets 6 and the hold chart is shown.
            If glGame(glData.RTSGame).Bases(1) > 0 Then
                'runner advance to third
                If glGame(glData.RTSGame).pitch.ThrowHome <> 0 Then
                    glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 7
                Else
                    glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                    ShowChartBook("Column6", "711Hold", False, False)
                End If
            End If
            CopyBaseAnim(False)

        End If

    End Sub

    ''' <summary>
    ''' Range 2 to 6 is a hit into the corner. fSingleWins is checked first, so it yields a single
    ''' whatever fDoubleWins returns. Otherwise it is a double if fDoubleWins holds, or else a
    ''' triple.
    ''' </summary>
    Public Sub Col6_2_6()
        glComm.DR = "2-6"
        glComm.Misc = "into corner"
        If fSingleWins(False) = True Then
            StandardSingle(0, False, True, False)
        Else
            If fDoubleWins() = True Then
                StandardDouble(0, False, True)
            Else
                glComm.DirF = "INTO CORNER"
                ShowChartBook("General", "triple", False, False)
                Hit(3, 0)
                CopyBaseAnim(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The first pass runs only when no reroll has happened. Column6 clears HaveReRolled before
    ''' dispatching after the park reroll, so a play settled to 12 always arrives here.
    ''' </summary>
    Public Sub Col6_12_16()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            glGame(glData.RTSGame).ChartBookBefore = "7-11- SINGLE"
            If glGame(glData.RTSGame).pitch.WindEffect = -1 Then ShowChartBook("Column6", "Windin", False, False)
            If glGame(glData.RTSGame).pitch.WindEffect = 1 Then ShowChartBook("Column6", "Windout", False, False)
            ' When the pitch code has Raised above 0, no hit is recorded yet. The home-run charts
            ' are shown, Fielder(1) is set to 1, and the fielding team (1 - Bat) gets a reroll
            ' under code 20.
            If glGame(glData.RTSGame).pitch.PitchCode.Raised > 0 Then
                'HR if raised
                Select Case glGame(glData.RTSGame).pitch.Result
                    Case 12, 15, 16
                        ' The chart key is the result followed by H, for example "15H" for result
                        ' 15. Results 13 and 14 share the key "1314H".
                        ShowChartBook("Column6", Format(glGame(glData.RTSGame).pitch.Result) & "H", False, False)
                    Case 13, 14
                        ShowChartBook("Column6", "1314H", False, False)
                End Select
                ShowChartBook("Column6", "HR", False, False)

                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
                glGame(glData.RTSGame).pitch.NeedReRoll = 20
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            Else
                'not Raised
                Select Case glGame(glData.RTSGame).pitch.Result
                    Case 12, 15, 16
                        ShowChartBook("Column6", Format(glGame(glData.RTSGame).pitch.Result), False, False)
                    Case 13, 14
                        ShowChartBook("Column6", "1314", False, False)
                End Select
                ' Without a raised pitch code, the result is an immediate home run: Hit(4, 0),
                ' then the base animation.
                Hit(4, 0)
                CopyBaseAnim(True)
            End If
        End If

        ' The reroll pass compares FielderDie with Raised. With Raised 2, a die of 3 is a home
        ' run, and a die of 2 turns the play into result 9.
        If glGame(glData.RTSGame).pitch.HaveReRolled = True And glGame(glData.RTSGame).pitch.HaveDoubleReRolled = False Then
            'HR if card is higher than reroll
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).Dice.FielderDie > glGame(glData.RTSGame).pitch.PitchCode.Raised Then
                'Hitter homers
                ShowChartBook("Column6", "HRH", False, False)
                Hit(4, 0)
                CopyBaseAnim(True)
            Else
                'Otherwise, new chart 9
                glGame(glData.RTSGame).pitch.Result = 9
                glGame(glData.RTSGame).pitch.HaveReRolled = False
                'now treat as a new chart
                Col6_7_11()

            End If
        End If
    End Sub

    Public Sub Col6_17_21()

        ' SmallK on the pitch code turns the deep fly into a strikeout. Advance_New then runs
        ' after the strikeout is recorded.
        If glGame(glData.RTSGame).pitch.PitchCode.SmallK = True Then
            glComm.DirF = "17-21"
            StrikeOut()
            glGame(glData.RTSGame).ChartBookBefore = "17-21-DEEP FLY OUT - SAC FLY"
            ShowChartBook("Column6", "K", False, False)
            Advance_New()
        Else
            Select Case glGame(glData.RTSGame).pitch.Result
                Case 17, 18
                    glComm.DR = "17-18"
                Case 19, 20
                    glComm.DR = "19-20"
                Case 21
                    glComm.DR = "21"
            End Select

            ' The fielder comes from "77998" at index Result - 16: 17 and 18 give 7, 19 and 20
            ' give 9, and 21 gives 8 (center).
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = Val(Mid("77998", glGame(glData.RTSGame).pitch.Result - 16, 1))
            ' With two outs the fly is just the third out, and no runner advances are set.
            If glGame(glData.RTSGame).Outs = 2 Then
                NewFlyOut(False, False, True)
            Else
                ' With fewer than two outs, a runner at Bases(3) tags and scores (BaseResult 8).
                ' For results 19 to 21, a runner at Bases(2) also moves up (BaseResult 7).
                NewFlyOut(glGame(glData.RTSGame).Bases(3) > 0, False, True)
                If glGame(glData.RTSGame).Bases(3) > 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
                If glGame(glData.RTSGame).pitch.Result > 18 Then
                    If glGame(glData.RTSGame).Bases(2) > 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
                End If
                ' On result 21 the runner at Bases(1) advances only if his speed is strictly above
                ' the center fielder's arm. With arm 3, speed 4 advances and speed 3 stays, and an
                ' advancing runner's pitch speed is set to that arm value.
                If glGame(glData.RTSGame).pitch.Result = 21 Then
                    'reroll runner speed for runner on first
                    If glGame(glData.RTSGame).Bases(1) > 0 Then
                        If fGetRunner(1).Speed > fGetFielderArm(8) Then
                            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                            glGame(glData.RTSGame).pitch.Speed(1) = fGetFielderArm(8)
                            ShowChartBook("Column6", "21Advance", False, False)
                        End If
                    End If
                End If
                CopyBaseAnim(False)
            End If
        End If
    End Sub

    Public Sub Col6_22_26()

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ' The fielder is 6 + Int((Dice(3) + 1) / 2). Dice(3) values 1 and 2 give 7, 3 and 4
            ' give 8, and 5 and 6 give 9, so the outfielder is picked evenly by this die.
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6 + Int((glGame(glData.RTSGame).Dice.Dice(3) + 1) / 2)
            glComm.DirF = UCase(fGetFieldPos(glGame(glData.RTSGame).ThisPBP.Fielder(1)))
            ShowChartBook("Column6", "2226", False, False)
            If fSingleWins(False) = True Then
                Hit(1, 0)
                CopyBaseAnim(True)

                '  Roll Again
            Else
                Hit(1, 1)
                CopyBaseAnim(True)
                If fDoubleWins() = False Then
                    ShowChartBook("Column6", "2226Opt", False, False)
                    glGame(glData.RTSGame).pitch.CBOption = 11
                End If
            End If
        End If

        ' The reroll pass reads two values. Dice_Other(1) from 1 to 4 always gives a double. On 5
        ' or 6, Dice_Other(2) decides whether the batter is thrown out at second (Fielder(2) = 4,
        ' BaseResult(0) = 2).
        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            'check re roll
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            ShowBatterDoubleTableNew(True)
            Select Case glGame(glData.RTSGame).Dice.Dice_Other(1)
                Case 1 To 4
                    Hit(2, 0)
                    CopyBaseAnim(True)
                    ShowChartBook("Column6", "2226S", False, False)
                ' On 5 the batter is out when Dice_Other(2) is strictly above his speed. With
                ' speed 3, a 4 is an out and a 3 is a double.
                Case 5
                    If glGame(glData.RTSGame).Dice.Dice_Other(2) > fGetBatterSpeed() Then
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 2
                        'OUT
                        ShowChartBook("Column6", "2226O", False, False)
                    Else
                        Hit(2, 0)
                        ShowChartBook("Column6", "2226S", False, False)
                    End If
                    CopyBaseAnim(True)
                ' On 6 the fielder's arm decides, and ties go to the fielder. With arm 4, a 4 is
                ' an out and a 5 is a double.
                Case 6
                    If glGame(glData.RTSGame).Dice.Dice_Other(2) <= fGetFielderArm(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 2
                        'OUT
                        ShowChartBook("Column6", "2226O", False, False)
                    Else
                        Hit(2, 0)
                        ShowChartBook("Column6", "2226S", False, False)
                    End If
                    CopyBaseAnim(True)
            End Select
        End If
    End Sub

    Public Sub Col6_32_33()
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = Val(Mid("54", glGame(glData.RTSGame).pitch.Result - 31, 1))
        If glGame(glData.RTSGame).pitch.PitchCode.SmallK = False Then
            NewPopOut()
        Else
            glComm.DirF = "32-33"
            StrikeOut()
            glGame(glData.RTSGame).ChartBookBefore = "32-33- POP OUT"
            ShowChartBook("General", "smallK", False, False)
        End If

    End Sub

    Public Sub Col6_34_36()
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = Val(Mid("879", glGame(glData.RTSGame).pitch.Result - 33, 1))
        If glGame(glData.RTSGame).pitch.PitchCode.SmallK = False Then
            NewFlyOut(False, True, False)
        Else
            glComm.DirF = "34-36"
            StrikeOut()
            glGame(glData.RTSGame).ChartBookBefore = "34-36- SHORT FLY OUT"
            ShowChartBook("General", "smallK", False, False)
        End If

    End Sub

    ''' <summary>
    ''' With RerollFielders on, RerollFielder6 values 1 to 3 send the ball to left, 4 and 5 to
    ''' center, and 6 to right. This block runs on every pass, so the same fielder is judged only
    ''' while RerollFielder6 stays unchanged between passes.
    ''' </summary>
    Public Sub Col6_42_46()
        If glSeasonOptions.RerollFielders = True Then
            glGame(glData.RTSGame).pitch.ReRollFielder = glGame(glData.RTSGame).Dice.RerollFielder6
            glComm.DR = "42-46"
            Select Case glGame(glData.RTSGame).pitch.ReRollFielder
                Case 1 To 3
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7
                    glComm.DirF = "LEFT"
                Case 4, 5
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
                    glComm.DirF = "CENTER"
                Case 6
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9
                    glComm.DirF = "RIGHT"
            End Select
        Else
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7
            glComm.DirF = "LEFT"
        End If
        ' On the first pass, a failed fSingleWins records a single. The fielding team then gets a
        ' reroll under code 7, which can upgrade it to a double.
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            If fSingleWins(False) = True Then
                StandardSingle(0, False, False, False)
            Else
                ShowChartBook("Column6", "4256", False, False)
                Hit(1, 0)
                CopyBaseAnim(True)
                glGame(glData.RTSGame).pitch.NeedReRoll = 7
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                glGame(glData.RTSGame).ReRollString_New = "Def:DOUBLE:Single"
            End If
        End If
        ' The second pass runs only before a double reroll. FielderDie above the fielder's Def
        ' makes it a double; for example, with Def 2 a die of 3 is a double and a die of 2 leaves
        ' the single.
        If glGame(glData.RTSGame).pitch.HaveReRolled = True And glGame(glData.RTSGame).pitch.HaveDoubleReRolled = False Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then
                ShowChartBook("Column6", "4246-D", False, False)
                Hit(2, 0)
                CopyBaseAnim(True)
                ' After a double with a runner at Bases(1), and fDoubleWins false, a further
                ' reroll under code 21 decides whether that runner scores or holds.
                If glGame(glData.RTSGame).Bases(1) > 0 And fDoubleWins() = False Then
                    glGame(glData.RTSGame).pitch.NeedReRoll = 21
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).ReRollString_New = "Arm:Scores:Hold"
                    ShowChartBook("Column6", "4246-1st", False, False)
                End If
            Else
                ShowChartBook("Column6", "4246-HoldS", False, False)
            End If
        End If
        ' The third pass compares FielderDie with the fielder's arm. A higher die holds the runner
        ' (BaseResult 8); otherwise the runner scores, and his base result keeps the value set by
        ' the double.
        If glGame(glData.RTSGame).pitch.HaveDoubleReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderArm(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then
                'Runner holds
                ShowChartBook("Column6", "4246-1stS", False, False)
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 8
            Else
                'Runner scores
                ShowChartBook("Column6", "4246-1stH", False, False)
            End If
            CopyBaseAnim(True)
        End If
    End Sub

    ''' <summary>
    ''' RerollFielders favours center here: 1 gives left, 2 to 5 center and 6 right, and center is
    ''' also the default. The reroll label in the first pass names a double or a triple, depending
    ''' on fDoubleWins.
    ''' </summary>
    Public Sub Col6_47_51()
        If glSeasonOptions.RerollFielders = True Then
            glGame(glData.RTSGame).pitch.ReRollFielder = glGame(glData.RTSGame).Dice.RerollFielder6
            glComm.DR = "47-51"
            Select Case glGame(glData.RTSGame).pitch.ReRollFielder
                Case 1
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7
                    glComm.DirF = "LEFT"
                Case 2 To 5
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
                    glComm.DirF = "CENTER"
                Case 6
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9
                    glComm.DirF = "RIGHT"
            End Select
        Else
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
            glComm.DirF = "CENTER"
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            If fSingleWins(False) = True Then
                StandardSingle(0, False, False, False)
            Else
                ShowChartBook("Column6", "4256", False, False)
                Hit(1, 0)
                CopyBaseAnim(True)
                glGame(glData.RTSGame).pitch.NeedReRoll = 7
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                If fDoubleWins() = True Then
                    glGame(glData.RTSGame).ReRollString_New = "Def:DOUBLE:Single"
                Else
                    glGame(glData.RTSGame).ReRollString_New = "Def:Triple:Single"
                End If

            End If
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled = True And glGame(glData.RTSGame).pitch.HaveDoubleReRolled = False Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            ' On the second pass, beating the fielder's Def gives a double when fDoubleWins holds
            ' and a triple otherwise. A triple stands when fTripleWins holds; if not, a code-21
            ' reroll decides an inside-the-park home run or a hold.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then
                If fDoubleWins() = True Then

                    ShowChartBook("Column6", "4751-GWD", False, False)
                    Hit(2, 0)
                    CopyBaseAnim(True)
                Else
                    Hit(3, 0)
                    CopyBaseAnim(True)
                    If fTripleWins() = True Then
                        ShowChartBook("Column6", "4751GWT", False, False)
                    Else
                        ShowChartBook("Column6", "4751T", False, False)
                        glGame(glData.RTSGame).pitch.NeedReRoll = 21
                        glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                        glGame(glData.RTSGame).ReRollString_New = "Arm:IPHR:Hold"
                    End If
                End If
            Else
                ShowChartBook("Column6", "4751-S", False, False)
            End If

        End If
        ' On the third pass, FielderDie above the arm turns the triple into Hit(4, 0); for
        ' example, with arm 3 a die of 4 is a home run. Otherwise the batter holds at third.
        If glGame(glData.RTSGame).pitch.HaveDoubleReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderArm(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then
                'Runner scores
                ShowChartBook("Column6", "4751-HR", False, False)
                Hit(4, 0)
                CopyBaseAnim(True)

            Else
                'Runner Holds
                ShowChartBook("Column6", "4751-TH", False, False)
            End If

        End If
    End Sub

    ''' <summary>
    ''' RerollFielders favours right here: 1 gives left, 2 and 3 center, 4 to 6 right, and right is
    ''' also the default.
    ''' </summary>
    Public Sub Col6_52_56()
        If glSeasonOptions.RerollFielders = True Then
            glGame(glData.RTSGame).pitch.ReRollFielder = glGame(glData.RTSGame).Dice.RerollFielder6
            glComm.DR = "52-56"
            Select Case glGame(glData.RTSGame).pitch.ReRollFielder
                Case 1
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7
                    glComm.DirF = "LEFT"
                Case 2, 3
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
                    glComm.DirF = "CENTER"
                Case 4 To 6
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9
                    glComm.DirF = "RIGHT"
            End Select
        Else
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9
            glComm.DirF = "RIGHT"
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            If fSingleWins(False) = True Then
                StandardSingle(0, False, False, False)
            Else
                ShowChartBook("Column6", "4256", False, False)
                Hit(1, 0)
                CopyBaseAnim(True)
                glGame(glData.RTSGame).pitch.NeedReRoll = 7
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                glGame(glData.RTSGame).ReRollString_New = "Def:DOUBLE:Single"

            End If
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled = True And glGame(glData.RTSGame).pitch.HaveDoubleReRolled = False Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            ' Unlike the two handlers above, this one calls SetFielderDie(False) before reading
            ' FielderDie, in both the second and third passes.
            SetFielderDie(False)
            ' Beating the fielder's Def records a double. If fDoubleWins is false, a code-21
            ' reroll follows, which can stretch the double into a triple.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then
                Hit(2, 0)
                CopyBaseAnim(True)
                If fDoubleWins() Then
                    'Result is GW Double

                    ShowChartBook("Column6", "5256-GWD", False, False)

                Else
                    'Reroll to see if batter is thrown out at third
                    glGame(glData.RTSGame).pitch.NeedReRoll = 21
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).ReRollString_New = "Def:TRIPLE:Double"

                    ShowChartBook("Column6", "5256-D", False, False)
                End If

            Else
                'Single

                ShowChartBook("Column6", "5256-S", False, False)
            End If
        End If

        If glGame(glData.RTSGame).pitch.HaveDoubleReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)
            ' FielderDie above the fielder's arm records a triple. Otherwise the batter holds at
            ' second with the double already recorded.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderArm(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then
                Hit(3, 0)
                CopyBaseAnim(True)
                'Triple

                ShowChartBook("Column6", "5256-T", False, False)
            Else
                ShowChartBook("Column6", "5256-DH", False, False)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Range 57 to 60 is always a single to left. The extra runner handling applies only when a
    ''' runner is at Bases(2) and fSingleWins is false.
    ''' </summary>
    Public Sub Col6_57_60()
        glGame(glData.RTSGame).ChartBookAfter = "61-65- DOUBLE"
        glComm.Misc = "to LF"
        glComm.DR = "57-60"
        StandardSingle(0, False, True, False)
        If glGame(glData.RTSGame).Bases(2) > 0 And fSingleWins(False) = False Then

            ' A speed-5 runner at Bases(2) gets BaseResult 8, and his pitch speed ends at 4.
            If fGetRunner(2).Speed = 5 Then
                glGame(glData.RTSGame).pitch.Speed(2) = 5
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8
                glGame(glData.RTSGame).pitch.Speed(2) = 4
            End If

            ' With two outs, any runner at Bases(2) with speed above 2 is flagged in Out2 and his
            ' speed ends at 2. This block runs after the speed-5 one and overwrites its speed; for
            ' example, a speed-5 runner with two outs ends with speed 2 and Out2 set.
            If glGame(glData.RTSGame).Outs = 2 Then
                'out
                If fGetRunner(2).Speed > 2 Then
                    glGame(glData.RTSGame).pitch.Speed(2) = 5
                    glGame(glData.RTSGame).pitch.Out2(2) = True
                    glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8
                    glGame(glData.RTSGame).pitch.Speed(2) = 2
                End If
            End If
        End If
        ' The base animation is copied whichever branch ran, so the single from StandardSingle is
        ' always animated.
        CopyBaseAnim(True)
    End Sub

    Public Sub Col6_61_65()
        glGame(glData.RTSGame).ChartBookBefore = "57-60- SINGLE"
        glComm.Misc = "into the corner"
        glComm.DR = "61-65"
        ' A single when fSingleWins holds, otherwise a double. The runner check below applies only
        ' to the double.
        If fSingleWins(False) = True Then
            StandardSingle(0, False, True, False)
        Else
            StandardDouble(0, False, True)
            ' With a runner at Bases(1), two outs and fDoubleWins false, a runner faster than 3 is
            ' sent home and flagged in Out2 with his speed set to 3. A speed-3 runner is left to
            ' StandardDouble's own result, and only this branch re-copies the animation.
            If glGame(glData.RTSGame).Bases(1) > 0 And glGame(glData.RTSGame).Outs = 2 And fDoubleWins() = False Then
                If fGetRunner(1).Speed > 3 Then
                    glGame(glData.RTSGame).pitch.Speed(1) = 5
                    glGame(glData.RTSGame).pitch.Out2(1) = True
                    glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 8
                    glGame(glData.RTSGame).pitch.Speed(1) = 3
                    glGame(glData.RTSGame).pitch.Out2(1) = True
                    CopyBaseAnim(True)
                End If
            End If
        End If

    End Sub


End Module
