''' <summary>
''' Resolves a play from the column 4 halfway chart. Column4HW reads the current game's
''' pitch.Result, from 2 to 30, and hands it to the handler for its range. Each handler shows
''' chart-book text, fills ThisPBP (Result, the Fielder and Out arrays for each step of the play,
''' and a BaseResult per base with index 0 for the batter) and moves the runners. Some handlers run
''' more than once: the first call sets pitch.NeedReRoll and ReRollTeam, and a later call with
''' pitch.HaveReRolled or HaveDoubleReRolled set reads Dice.FielderDie to finish the play. All of
''' them share the state in glGame(glData.RTSGame), and they usually close with
''' AdvanceRunnersChartBook(1) and CopyBaseAnim, skipped when the outs just recorded end the inning.
''' </summary>
Module Engine_Column_4_Halfway
    ''' <summary>
    ''' Entry point for a column 4 halfway result, called once per pass of a multi-pass play because
    ''' the same pitch.Result routes back to the same handler.
    ''' </summary>
    Public Sub Column4HW()

        Dim new_direction As String = "000"
        Dim lead_runner As Integer = fGetLeadRunner()
        If glGame(glData.RTSGame).Bases(1) > 0 Then Mid(new_direction, 1, 1) = "1"
        If glGame(glData.RTSGame).Bases(2) > 0 Then Mid(new_direction, 2, 1) = "1"
        If glGame(glData.RTSGame).Bases(3) > 0 Then Mid(new_direction, 3, 1) = "1"

        ' Each range maps to exactly one handler. Results 19–25 reuse the shared single routines,
        ' with their range passed as a text label.
        Select Case glGame(glData.RTSGame).pitch.Result
            Case 2 To 5
                Col4HW_2_5()
            Case 6 To 7
                ' The season option Col4Pivot picks the two-pass pivot version of results 6 and 7.
                ' Without it, the play is settled on the first die.
                If glSeasonOptions.Col4Pivot = False Then Col4HW_6_7_NoPivot() Else Col4HW_6_7_Pivot()
            Case 8 To 11
                Col4HW_8_11()
            Case 12 To 16
                Col4HW_12_16()
            Case 17 To 18
                Col4HW_17_18()
            Case 19 To 20
                SingleOffGlove("19-20", False, False)
            Case 21 To 23
                SingleOffGlove("21-23", True, False)
            Case 24 To 25
                SinglePastFielder("2425")
            Case 26 To 30
                Col4HW_26_30()

            ' A result outside 2–30 only prints a debug message, so ThisPBP is left as it was and
            ' no play is recorded.
            Case Else
                Debug.Print("Col 4 Error")
        End Select

    End Sub
#Region "Column 4 Halfway"
    ''' <summary>
    ''' Ground out. With a runner on first and fewer than two outs it becomes a double play.
    ''' Otherwise the batter is out at first.
    ''' </summary>
    Sub Col4HW_2_5()

        glGame(glData.RTSGame).ChartBookAfter = "7-11- GROUND OUT"
        ShowChartBook("Column4HW", "26", False, False)

        glGame(glData.RTSGame).ThisPBP.Result = PBPType.GO

        ' With two outs, the out at first ends the inning. With first empty, there is no force to
        ' turn two. Either way, only the batter is retired, by fielder 3.
        If glGame(glData.RTSGame).Outs = 2 Or glGame(glData.RTSGame).Bases(1) = 0 Then 'outs = 2
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            ' Runners move up one base only if the inning goes on. With two outs, nothing moves.
            If glGame(glData.RTSGame).Outs < 2 Then
                AdvanceRunnersChartBook(1)
                CopyBaseAnim(False)
            End If

        Else
            ' The second fielder depends on who fielded the ball: a first fielder of 3 or 4 throws
            ' to 6, and any other throws to 4.
            If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Or glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4 Then
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
            Else
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
            End If
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
            glGame(glData.RTSGame).ThisPBP.Fielder(3) = 3
            glGame(glData.RTSGame).ThisPBP.Out(3) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            ' The double play adds two outs. With one out already, that is the third out, so
            ' runners advance only when there were none.
            If glGame(glData.RTSGame).Outs = 0 Then
                AdvanceRunnersChartBook(1)
                CopyBaseAnim(False)
            End If
        End If


    End Sub
    ''' <summary>
    ''' Result 6 is the same ground out as 2–5. Result 7 takes the double-play chart, which records
    ''' only the force at second.
    ''' </summary>
    Sub Col4HW_6_7_NoPivot()
        If glGame(glData.RTSGame).pitch.Result = 6 Then '6
            glGame(glData.RTSGame).ChartBookAfter = "7-11- GROUND OUT"
            ShowChartBook("Column4HW", "26", False, False)
            glGame(glData.RTSGame).ThisPBP.Result = PBPType.GO

            If glGame(glData.RTSGame).Outs = 2 Or glGame(glData.RTSGame).Bases(1) = 0 Then 'outs = 2
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                If glGame(glData.RTSGame).Outs < 2 Then
                    AdvanceRunnersChartBook(1)
                    CopyBaseAnim(False)
                End If

            Else
                If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Or glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4 Then
                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                Else
                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                End If
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                glGame(glData.RTSGame).ThisPBP.Fielder(3) = 3
                glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                If glGame(glData.RTSGame).Outs = 0 Then
                    AdvanceRunnersChartBook(1)
                    CopyBaseAnim(False)
                End If
            End If

        Else

            glGame(glData.RTSGame).ThisPBP.Result = PBPType.GO
            glGame(glData.RTSGame).ChartBookBefore = "2-6- GROUND OUT - DOUBLE PLAY"
            ShowChartBook("Column4HW", "711", False, False)
            If glGame(glData.RTSGame).Bases(1) > 0 Then
                ' Only a first fielder of 3 sends the force to 6 here. A first fielder of 4 goes
                ' to 4, unlike the result-6 branch above.
                If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Then
                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                Else
                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                End If
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                ' Only one out is recorded, the runner forced at second. The batter is given
                ' BaseResult 5 rather than being retired.
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                If glGame(glData.RTSGame).Outs < 2 Then
                    AdvanceRunnersChartBook(1)
                    CopyBaseAnim(True)
                End If
            Else
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                If glGame(glData.RTSGame).Outs < 2 Then
                    AdvanceRunnersChartBook(1)
                    CopyBaseAnim(False)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Pivot version of results 6 and 7. A die checked against the pivot fielder's defence decides
    ''' between a double play and a fielder's choice.
    ''' </summary>
    Sub Col4HW_6_7_Pivot()


        ' This routine runs in two passes. The first shows the chart, records the force at second
        ' and requests a reroll when first is occupied and the inning goes on. The pass with
        ' HaveReRolled set chooses between double play and fielder's choice.
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then

            If glGame(glData.RTSGame).pitch.Result = 6 Then '6

                glGame(glData.RTSGame).ChartBookAfter = "7-11- GROUND OUT FORCE"
                ShowChartBook("Column4HW", "26P", False, False)
            Else
                glGame(glData.RTSGame).ChartBookBefore = "2-6- GROUND OUT - DOUBLE PLAY"
                ShowChartBook("Column4HW", "711P", False, False)
            End If

            glGame(glData.RTSGame).ThisPBP.Result = PBPType.GO
            ' With first empty there is no pivot, so the batter is simply out at first and no
            ' reroll is asked for.
            If glGame(glData.RTSGame).Bases(1) = 0 Then
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                If glGame(glData.RTSGame).Outs < 2 Then
                    AdvanceRunnersChartBook(1)
                    CopyBaseAnim(False)
                End If
            Else

                ' Fielded by 3 or 4, the pivot is 6. Fielded by 5 or 6, it is 4. Any other first
                ' fielder leaves Fielder(2) as it was and shows no pivot chart.
                Select Case glGame(glData.RTSGame).ThisPBP.Fielder(1)
                    Case 3, 4
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                        ShowChartBook("Column4HW", "PivotSS", False, False)
                    Case 5, 6
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                        ShowChartBook("Column4HW", "Pivot2B", False, False)
                End Select
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                ' A reroll is needed only if a double play could matter. With two outs, the force
                ' at second ends the inning and the batter is closed out with 5.
                If glGame(glData.RTSGame).Outs < 2 Then
                    glGame(glData.RTSGame).pitch.NeedReRoll = 14
                    ' When Bat is 0 or 1, this gives the other team, so the fielding side makes
                    ' the reroll.
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                Else
                    glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                End If


            End If
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            ' The die must beat this range for the batter to be safe. For example, a pivot defence
            ' of 2 gives a range of 5, so on result 6 a die of 6 is a fielder's choice and 5 or
            ' less is a double play.
            Dim PivotRange As Integer = 7 - fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(2))

            ' Result 7 narrows the range by 2: defence 2 gives a range of 3, so a die of 4 or more
            ' already saves the batter.
            If glGame(glData.RTSGame).pitch.Result = 7 Then PivotRange -= 2
            If glGame(glData.RTSGame).Dice.FielderDie > PivotRange Then
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                ShowChartBook("Column4HW", "PivotFC", False, False)
                AdvanceRunnersChartBook(1)
                CopyBaseAnim(True)
            Else

                ShowChartBook("Column4HW", "PivotDP", False, False)
                glGame(glData.RTSGame).ThisPBP.Fielder(3) = 3
                glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                ' Runners move only when the double play leaves the inning alive, which means
                ' there were no outs before it.
                If glGame(glData.RTSGame).Outs = 0 Then
                    AdvanceRunnersChartBook(1)
                    CopyBaseAnim(False)
                End If
            End If
        End If
    End Sub
    Sub Col4HW_8_11()

        'GB Double Play

        glGame(glData.RTSGame).ThisPBP.Result = PBPType.GO
        glGame(glData.RTSGame).ChartBookBefore = "2-6- GROUND OUT - DOUBLE PLAY"
        ShowChartBook("Column4HW", "711", False, False)
        If glGame(glData.RTSGame).Bases(1) > 0 Then
            If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Then
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
            Else
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
            End If
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            If glGame(glData.RTSGame).Outs < 2 Then
                AdvanceRunnersChartBook(1)
                CopyBaseAnim(True)
            End If
        Else
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            If glGame(glData.RTSGame).Outs < 2 Then
                AdvanceRunnersChartBook(1)
                CopyBaseAnim(False)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Three-pass error variant of 12–16. The first pass sets up the error check, the second
    ''' settles it on FielderDie, and a pass with a double reroll hands off to Col4HW_12_16_Sub1.
    ''' </summary>
    Sub Col4HW_12_16ERA()

        glGame(glData.RTSGame).ThisPBP.Result = PBPType.GO
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("Column4HW", "1216", False, False)
            SetERAError()
        End If
        ' Runs only between the first and second rerolls, so it cannot repeat once
        ' HaveDoubleReRolled is set.
        If glGame(glData.RTSGame).pitch.HaveReRolled = True And glGame(glData.RTSGame).pitch.HaveDoubleReRolled = False Then


            glGame(glData.RTSGame).pitch.NeedReRoll = 0

            ' A die above 4 means no error, and the play becomes a force at second or an out at
            ' first. A die of 4 or less goes to SetERAErrorYES.
            If glGame(glData.RTSGame).Dice.FielderDie > 4 Then
                ShowChartBook("Column1", "1620NoError", False, False)
                If glGame(glData.RTSGame).Bases(1) > 0 Then
                    If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4 Or glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Then
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                    Else
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                    End If
                    glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                    glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                    glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                Else
                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                    glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                    glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                End If

                If glGame(glData.RTSGame).Outs < 2 Then
                    AdvanceRunnersChartBook(1)
                    ' This path moves runners with Advance_New instead of CopyBaseAnim.
                    Advance_New()
                End If
            Else
                SetERAErrorYES()
            End If

        End If

        ' After the double reroll, the error outcome is finished by the shared Sub1 logic.
        If glGame(glData.RTSGame).pitch.HaveReRolled = True And glGame(glData.RTSGame).pitch.HaveDoubleReRolled = True Then

            Col4HW_12_16_Sub1()

        End If
    End Sub
    ''' <summary>
    ''' On the first pass, StandardError is started with the label "12-16". On the reroll pass, Sub1
    ''' resolves the outcome.
    ''' </summary>
    Sub Col4HW_12_16()
        glGame(glData.RTSGame).ThisPBP.Result = PBPType.GO
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            glComm.DR = "12-16"
            StandardError(False)
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            Col4HW_12_16_Sub1()


        End If
    End Sub
    ''' <summary>
    ''' Finishes a 12–16 ground ball from pitch.err: either an error that puts everyone on base, or
    ''' a force or out at first without an error.
    ''' </summary>
    Sub Col4HW_12_16_Sub1()
        glGame(glData.RTSGame).pitch.NeedReRoll = 0

        ' On an error, every runner moves up one, the batter gets BaseResult 5, and no out is
        ' recorded. Exit Sub keeps the no-error path from overwriting that.
        If glGame(glData.RTSGame).pitch.err = True Then
            glGame(glData.RTSGame).ThisPBP.Result = PBPType.E
            AdvanceRunnersChartBook(1)
            ShowChartBook("General", "ErrorYes", False, False)
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            CopyBaseAnim(True)
            Exit Sub
        End If

        ShowChartBook("General", "ErrorNo", False, False)
        If glGame(glData.RTSGame).Bases(1) > 0 Then
            If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4 Or glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Then
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
            Else
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
            End If
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
        Else
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
        End If

        ' With two outs, the out just recorded ends the inning, so runners are not advanced.
        If glGame(glData.RTSGame).Outs < 2 Then
            AdvanceRunnersChartBook(1)
            CopyBaseAnim(True)
        End If

    End Sub
    ''' <summary>
    ''' Results 17–18 are resolved as a standard ground out.
    ''' </summary>
    Sub Col4HW_17_18()
        StandardGO(False, False)

    End Sub
    ''' <summary>
    ''' Up to three passes. The first asks for a defensive reroll. The second reads FielderDie
    ''' against the first fielder's defence to choose between an out and a hit. A pass with a double
    ''' reroll resolves a runner sent home from first.
    ''' </summary>
    Sub Col4HW_26_30()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("Column4HW", "2630", False, False)
            glGame(glData.RTSGame).pitch.NeedReRoll = 7
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            ' The reroll text labels the two outcomes the defensive die picks between, an out or a
            ' double.
            glGame(glData.RTSGame).ReRollString_New = "Def" & ":" & "OUT" & ":" & "Double"
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True And glGame(glData.RTSGame).pitch.HaveDoubleReRolled = False Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            ' A die above the fielder's defence gives the out. For example, with defence 3, a die
            ' of 4 or more is an out and 3 or less is a hit.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then
                glGame(glData.RTSGame).ThisPBP.Result = PBPType.GO
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                ' If fielder 5 makes the play with a runner on second, that runner is retired at
                ' third (BaseResult(2) = 3), and the batter keeps BaseResult 5.
                If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 5 And glGame(glData.RTSGame).Bases(2) > 0 Then
                    ShowChartBook("Column4HW", "2630O3", False, False)
                    glGame(glData.RTSGame).ThisPBP.Out(1) = 1
                    glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 3
                Else
                    ShowChartBook("Column4HW", "2630O", False, False)
                    ' With first empty, the batter's BaseResult of 5 set above is replaced by 1,
                    ' an out at first.
                    If glGame(glData.RTSGame).Bases(1) = 0 Then
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                    Else
                        If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Then
                            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                        Else
                            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                        End If

                        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                    End If
                End If

                ' Runners advance only when the single out recorded here does not end the inning.
                If glGame(glData.RTSGame).Outs < 2 Then
                    AdvanceRunnersChartBook(1)
                    CopyBaseAnim(True)
                End If

            Else
                ' When fSingleWins is true, the hit is a single rather than the double named in
                ' the reroll text.
                If fSingleWins(False) = True Then
                    ShowChartBook("Column4HW", "2630GWS", False, False)
                    Hit(1, 0)
                    CopyBaseAnim(True)
                Else
                    Hit(2, 0)
                    ShowChartBook("Column4HW", "2630S", False, False)
                    CopyBaseAnim(True)
                    ' On a double with a runner on first, fDoubleWins decides whether that runner
                    ' stops. If it returns false, ScoreFrom1st offers the send home, which the
                    ' double-reroll pass below resolves.
                    If glGame(glData.RTSGame).Bases(1) > 0 And fDoubleWins() = False Then
                        ShowChartBook("Column4HW", "2630OPT", False, False)
                        ScoreFrom1st()
                    End If
                End If
            End If

        End If

        ' This check does not look at HaveReRolled, so it runs whenever the double reroll is set,
        ' after the second pass has been skipped.
        If glGame(glData.RTSGame).pitch.HaveDoubleReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0

            ' The runner from first is thrown out when the die beats his Speed. For example, with
            ' Speed 4, a die of 5 or more is an out.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(1).Speed Then
                ShowChartBook("Column4HW", "2630OPTO", False, False)
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 4
                ' The throw starts from fielder 9 if 3 fielded the ball, and from 7 otherwise.
                ' Fielder 2 then records the out.
                Select Case glGame(glData.RTSGame).ThisPBP.Fielder(1)
                    Case 3
                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9
                    Case Else
                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7
                End Select
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            Else
                ' When the die does not beat his Speed, the runner from first gets BaseResult 8
                ' and no out is recorded.
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 8
                ShowChartBook("Column4HW", "2630OPTS", False, False)

            End If
            ' Both outcomes of the send home are animated here, once the runner's BaseResult is
            ' set.
            CopyBaseAnim(False)

        End If
    End Sub
#End Region

End Module
