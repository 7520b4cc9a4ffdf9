''' <summary>
''' Resolves the Split Personalities rare-play card. RP001 reads the rare-play roll and the current
''' outs, then hands off to one sub-chart routine for each roll and outs combination. Each routine
''' shows chart-book entries under the "RarePlay001" key and writes the outcome into the current
''' game's ThisPBP record, calling shared play helpers such as Hit, FlyOut, WildPitch or
''' NoActionPitch. Several routines run in two or three passes. The first pass, with
''' pitch.HaveReRolled false, shows the prompt and sets NeedReRoll or CBOption, and for NeedReRoll
''' also ReRollTeam. A later pass with HaveReRolled set clears NeedReRoll and resolves the play from
''' Dice.FielderDie. Coin tosses use the parity of fGetInternetDie, and many outcomes end with
''' CopyBaseAnim.
''' </summary>
Module Engine_RP_001
    ''' <summary>
    ''' Picks one sub-chart from the rare-play roll and the outs count. For example, a roll of 4
    ''' with 1 out goes to Rare_001_3_01 because Outs &lt; 2. A roll outside 2 to 12 runs no
    ''' sub-chart, and so does an outs value that a nested Select does not list.
    ''' </summary>
    Public Sub RP001()
        '  Function for the 02 : Split_Personalities Card

        '   Determine which of the sub-charts applies.
        glGame(glData.RTSGame).ThisPBP.RPR = glGame(glData.RTSGame).Dice.RarePlayRoll(0)
        ' The roll is first stored in ThisPBP.RPR, so the play record keeps which row of the card
        ' applied, and is then read again here to branch.
        Select Case glGame(glData.RTSGame).Dice.RarePlayRoll(0)
            Case 2
                Select Case glGame(glData.RTSGame).Outs
                    Case 0, 1
                        Rare_001_2_01()
                    Case 2
                        Rare_001_2_2()
                End Select
            ' Roll 3 ignores the outs count and calls Rare_010_12_12_OLD.
            Case 3 : Rare_010_12_12_OLD()
                'OK
            Case 4 'OK
                ' Roll 4 uses a less-than test rather than a Select. Any outs value below 2 goes
                ' to the 01 routine and everything else goes to the 2 routine.
                If glGame(glData.RTSGame).Outs < 2 Then
                    Rare_001_3_01()
                Else
                    Rare_001_3_2()
                End If
            Case 5
                Select Case glGame(glData.RTSGame).Outs
                    Case 0, 1
                        Rare_001_5_01()
                    Case 2
                        Rare_001_5_2()
                End Select
            ' Rolls 6, 9 and 10 each call a single routine whatever the outs; Rare_001_6_02 and
            ' Rare_001_9_02 check Outs themselves.
            Case 6 'OK
                Rare_001_6_02()
            Case 7
                Select Case glGame(glData.RTSGame).Outs
                    Case 0, 1
                        Rare_001_7_01()
                    Case 2
                        Rare_001_7_2()
                End Select
            ' Rolls 8, 11 and 12 give each of 0, 1 and 2 outs its own routine.
            Case 8
                Select Case glGame(glData.RTSGame).Outs
                    Case 0
                        Rare_001_8_0()
                    Case 1
                        Rare_001_8_1()
                    Case 2
                        rare_001_8_2()
                End Select
            Case 9 : Rare_001_9_02()
                ' OK
            Case 10 : Rare_001_10_02()
                'OK
            Case 11
                Select Case glGame(glData.RTSGame).Outs
                    Case 0
                        Rare_001_11_0()
                    Case 1
                        Rare_001_11_1()
                    Case 2
                        Rare_001_11_2()
                End Select
            Case 12
                Select Case glGame(glData.RTSGame).Outs
                    Case 0
                        Rare_001_12_0()
                    Case 1
                        Rare_001_12_1()
                    Case 2
                        Rare_001_12_2()
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Runs in stages driven by pitch.ThrowHome and pitch.HaveReRolled. ThrowHome 0 only shows the
    ''' prompt and sets CBOption 20. ThrowHome 3 before any re-roll sets CBOption 21 and calls
    ''' TagUp. ThrowHome 4 after the re-roll decides the runner on third. The fielder is 6 - 2*Outs,
    ''' so 0 outs gives fielder 6 and 1 out gives fielder 4.
    ''' </summary>
    Public Sub Rare_001_2_01()
        'OK
        '   Function for Split_Personalities sub-chart '02' '01'
        '   First chance to ReRoll.

        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6 - glGame(glData.RTSGame).Outs * 2
        If glGame(glData.RTSGame).pitch.ThrowHome = 0 Then
            ' The chart key appends the outs, giving "020" or "021".
            ShowChartBook("RarePlay001", "02" & Format(glGame(glData.RTSGame).Outs), False, False)
            glGame(glData.RTSGame).pitch.CBOption = 20
        Else
            If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
                If glGame(glData.RTSGame).pitch.ThrowHome = 3 Then
                    glGame(glData.RTSGame).pitch.CBOption = 21
                    TagUp()
                End If
            End If
            If glGame(glData.RTSGame).pitch.ThrowHome = 4 Then
                If glGame(glData.RTSGame).pitch.HaveReRolled Then
                    ' NeedReRoll is cleared before the outcome is written, marking the re-roll as
                    ' used.
                    glGame(glData.RTSGame).pitch.NeedReRoll = 0
                    ' The runner on third is compared with the fielder die. With speed 4, a die of
                    ' 5 puts him out, with fielder 2 taking the second out and BaseResult(3) 4. A
                    ' die of 4 or less gives him BaseResult(3) 8.
                    If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(3).Speed Then
                        ShowChartBook("RarePlay001", "02H", False, False)
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                        glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 4
                    Else
                        ShowChartBook("RarePlay001", "02NH", False, False)
                        glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
                        CopyBaseAnim(False)
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Coin toss on fGetInternetDie parity. A die of 3 is odd and gives a pitch with no action; a
    ''' die of 4 is even and gives Hit(4, 0).
    ''' </summary>
    Public Sub Rare_001_2_2()
        'OK
        ' Function for Split_Personalities sub-chart '02' '2'
        ShowChartBook("RarePlay001", "022", False, False)

        Dim Die As Integer = fGetInternetDie()
        If Die Mod 2 = 1 Then
            ShowChartBook("RarePlay001", "022O", False, False)
            ' BFPBatter and ForwardBatter are cleared after NoActionPitch, the same pairing used
            ' with each no-action outcome in this module.
            NoActionPitch()
            glGame(glData.RTSGame).ThisPBP.BFPBatter = False
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
        Else
            ShowChartBook("RarePlay001", "022E", False, False)
            Hit(4, 0)
            CopyBaseAnim(True)
        End If
    End Sub
    ''' <summary>
    ''' The fielder is 5, and his defense rating picks the row. Rating 1 or 2 is a line out with the
    ''' runner from third also retired by fielder 5. Rating 3 is a ground out with a second out by
    ''' fielder 3. Any other rating, for example 4, is an error charged to fielder 5, with Result 11
    ''' and BaseResult(0) 5.
    ''' </summary>
    Public Sub Rare_001_3_01()
        'OK
        ' Function for Split_Personalities sub-chart '03' '01'
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 5
        ' fGetFielderDef(5) is called twice: once to put the rating text in glComm.Misc before any
        ' chart is shown, and once for the Select.
        glComm.Misc = Format(fGetFielderDef(5))
        Select Case fGetFielderDef(5)
            Case 1, 2
                ShowChartBook("RarePlay001", "0301", False, False)
                LineOut()
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 3
            Case 3
                ShowChartBook("RarePlay001", "0303", False, False)
                GroundOut()
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            Case Else
                ShowChartBook("RarePlay001", "0304", False, False)
                ' The error fielder is written to both pitch and ThisPBP and pitch.err is raised,
                ' so both records carry the error.
                glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
                glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                glGame(glData.RTSGame).pitch.err = True
                glGame(glData.RTSGame).ThisPBP.Result = 11
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                CopyBaseAnim(True)
        End Select
    End Sub
    ''' <summary>
    ''' With two outs the play is a single. BaseResult(3) is written after Hit(1, 0), so 0 replaces
    ''' any value Hit gave the runner on third.
    ''' </summary>
    Public Sub Rare_001_3_2()
        'OK
        ' Function for Split_Personalities sub-chart '03' '2'
        ShowChartBook("RarePlay001", "032", False, False)
        Hit(1, 0)
        glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 0
        CopyBaseAnim(True)
    End Sub
    ''' <summary>
    ''' The first pass shows the prompt and sets CBOption 22 rather than NeedReRoll. Once
    ''' HaveReRolled is set, the runner on third is compared with FielderDie. A die above his speed
    ''' gives CaughtStealing(3), with fielder 1 as second fielder and the batter flags cleared.
    ''' Otherwise the result is WildPitch.
    ''' </summary>
    Public Sub Rare_001_4_0()
        '   Function for Split_Personalities sub-chart '04' '0'
        '   First chance to re-roll to determine if the runner breaks early
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            ShowChartBook("RarePlay001", "040", False, False)
            glGame(glData.RTSGame).pitch.CBOption = 22
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(3).Speed Then
                ShowChartBook("RarePlay001", "040H", False, False)
                CaughtStealing(3)
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 1
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
            Else
                ShowChartBook("RarePlay001", "040NH", False, False)
                WildPitch()
                CopyBaseAnim(False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The first pass requests re-roll 19 for the fielding team and sets ReRollString_New. The
    ''' second pass compares FielderDie with fGetPitcherWP(). For example, with a rating of 3, a die
    ''' of 5 gives WildPitch, while a die of 3 is not greater and gives a pitch with no action.
    ''' </summary>
    Public Sub rare_001_4_1()
        '   Function for Split_Personalities sub-chart '04' '1'
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            ShowChartBook("RarePlay001", "041", False, False)
            glGame(glData.RTSGame).pitch.NeedReRoll = 19
            glGame(glData.RTSGame).ReRollString_New = "WP:WP:---"
            ' 1 - Bat flips team index 0 and 1, so the re-roll goes to the side opposite the
            ' batting team.
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).Dice.FielderDie > fGetPitcherWP() Then
                ShowChartBook("RarePlay001", "041H", False, False)
                WildPitch()
                CopyBaseAnim(True)
            Else
                ShowChartBook("RarePlay001", "041NH", False, False)
                NoActionPitch()
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Has the same two-pass shape as rare_001_4_1, using re-roll 18 and the rating from
    ''' fGetCatcherPB(). A die above that rating is PassedBall; otherwise the pitch has no action.
    ''' </summary>
    Public Sub Rare_001_4_2()
        '   Function for Split_Personalities sub-chart '04' '2'
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            ShowChartBook("RarePlay001", "042", False, False)
            glGame(glData.RTSGame).pitch.NeedReRoll = 18
            glGame(glData.RTSGame).ReRollString_New = "PB:PB:---"
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).Dice.FielderDie > fGetCatcherPB() Then
                ShowChartBook("RarePlay001", "042H", False, False)
                PassedBall()
                CopyBaseAnim(False)
            Else
                ShowChartBook("RarePlay001", "042NH", False, False)
                NoActionPitch()
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' The catcher's (fielder 2) defense rating decides. Ratings 0 to 2 give a plain strikeout.
    ''' Ratings 3 to 6 give a strikeout with Result set to 25 and the runner from third also retired
    ''' by fielder 5.
    ''' </summary>
    Public Sub Rare_001_5_01()
        '   Function for Split_Personalities sub-chart '05' '01'
        glComm.Misc = Format(fGetFielderDef(2))
        Select Case fGetFielderDef(2)
            Case 0, 1, 2
                StrikeOut()
                ShowChartBook("RarePlay001", "050", False, False)
            Case 3, 4, 5, 6
                StrikeOut()
                ShowChartBook("RarePlay001", "050DP", False, False)
                ' Result is written after StrikeOut, so 25 replaces any Result that StrikeOut
                ' recorded.
                glGame(glData.RTSGame).ThisPBP.Result = 25
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 3
        End Select
    End Sub
    ''' <summary>
    ''' Runs in three passes keyed on HaveReRolled and HaveDoubleReRolled. The first pass makes
    ''' fielder 3 both the fielder and the error fielder and requests re-roll 2. After the first
    ''' re-roll, pitch.err chooses between an error on the batter (which asks for another re-roll)
    ''' and a strikeout. After the second re-roll, err chooses between a throwing error and the
    ''' runner from third being put out.
    ''' </summary>
    Public Sub Rare_001_5_2()
        '   Function for Split_Personalities sub-chart '05' '2'
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            ShowChartBook("RarePlay001", "052", False, False)
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3
            glGame(glData.RTSGame).pitch.NeedReRoll = 2
            glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
            glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        End If

        ' The And Not guard keeps this branch from running again on the third pass, when both
        ' flags are set.
        If glGame(glData.RTSGame).pitch.HaveReRolled And Not glGame(glData.RTSGame).pitch.HaveDoubleReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).pitch.err Then
                ShowChartBook("RarePlay001", "052H", False, False)
                ' NeedReRoll goes back to 2 right after being cleared, which requests the second
                ' re-roll. ErrorDice are zeroed and err is cleared so the next pass starts without
                ' an error.
                glGame(glData.RTSGame).pitch.NeedReRoll = 2
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                glGame(glData.RTSGame).Dice.ErrorDice(1) = 0
                glGame(glData.RTSGame).Dice.ErrorDice(2) = 0
                glGame(glData.RTSGame).ThisPBP.Result = 11
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                glGame(glData.RTSGame).pitch.err = False
                CopyBaseAnim(True)
            Else
                StrikeOut()
                ShowChartBook("RarePlay001", "052NH", False, False)
            End If
        End If
        ' err is read again here. The previous pass left it False, so the error branch runs only
        ' if err is true again on this pass.
        If glGame(glData.RTSGame).pitch.HaveDoubleReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).pitch.err Then
                ShowChartBook("RarePlay001", "052H2", False, False)
                glGame(glData.RTSGame).ThisPBP.ThrowError = True
                glGame(glData.RTSGame).pitch.err = False
                ' err is dropped to False around FinishPitch and raised again afterwards.
                ' FinishPitch therefore completes the play without the error, while
                ' SetUpThrowError and ErrorFinish still see err True.
                FinishPitch(True, False)
                glGame(glData.RTSGame).pitch.err = True
                glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(1) = glGame(glData.RTSGame).ThisPBP.Fielder(1)
                SetUpThrowError()
                ' The ThrowBaseResult values for bases 1 and 3 are written after SetUpThrowError,
                ' so they replace anything it set, and ErrorFinish runs last.
                glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(1) = 6
                glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(3) = 8
                ErrorFinish(False)
                CopyBaseAnim(True)
            Else
                ShowChartBook("RarePlay001", "052NH2", False, False)
                ' Without an error, the catcher (fielder 2) takes a second out on the runner from
                ' third, with BaseResult(3) 4.
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 4
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fewer than two outs gives the bunt table (CBOption 23); two outs gives a steal attempt by
    ''' the runner on third (CBOption 24). After the re-roll, SetFielderDie(False) runs before
    ''' FielderDie is read.
    ''' </summary>
    Public Sub Rare_001_6_02()
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            If glGame(glData.RTSGame).Outs < 2 Then
                ShowChartBook("RarePlay001", "060", False, False)
                glGame(glData.RTSGame).pitch.CBOption = 23
            Else
                ShowChartBook("RarePlay001", "062", False, False)
                glGame(glData.RTSGame).pitch.CBOption = 24
            End If
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)
            ' Outs is tested again on this pass, so it must not change between the prompt and the
            ' re-roll for the branch to match the chart shown.
            If glGame(glData.RTSGame).Outs < 2 Then 'sacrifice bunt
                glGame(glData.RTSGame).ThisPBP.Bunt = True
                ShowRP6Table(True, False)
                ' Bunt die: 1, 3 or 5 is a sacrifice fielded by the catcher. 2 sets Result 6, with
                ' fielder 5 fielding and fielder 2 retiring the runner from third. 4 is a foul out
                ' with the runner also out by fielder 5. 6 is a single.
                Select Case glGame(glData.RTSGame).Dice.FielderDie
                    Case 1, 3, 5 ' sac bunt
                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                        SACBatter(True)
                        ShowChartBook("RarePlay001", "060135", False, False)
                        CopyBaseAnim(True)
                    Case 2
                        glGame(glData.RTSGame).ThisPBP.Result = 6
                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 5
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                        glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 4
                        ShowChartBook("RarePlay001", "0602", False, False)
                    Case 4 'foul out
                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                        FoulOut()
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
                        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                        glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 3
                        ShowChartBook("RarePlay001", "0604", False, False)
                    Case 6 ' Single
                        Hit(1, 0)
                        ShowChartBook("RarePlay001", "0606", False, False)
                        CopyBaseAnim(True)
                End Select
            Else 'steal
                glGame(glData.RTSGame).ThisPBP.Steal = True
                ' Steal: a die above the speed of the runner on third is CaughtStealing(3),
                ' otherwise Steal(3). With speed 5, a die of 6 catches him and a 5 does not.
                If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(3).Speed Then
                    ShowChartBook("RarePlay001", "062H", False, False)
                    CaughtStealing(3)
                Else
                    ShowChartBook("RarePlay001", "062NH", False, False)
                    Steal(3)
                    CopyBaseAnim(True)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fly ball to left with 0 outs or to right with 1 out; the fielder number is 7 + 2*Outs,
    ''' giving 7 or 9. The batter flies out in every branch. The fielder's arm against the speed of
    ''' the runner on third decides the runner's fate, and a tie goes to a coin toss.
    ''' </summary>
    Public Sub Rare_001_7_01()
        ' Function for the '07' '01'

        ' Get Fielder
        Select Case glGame(glData.RTSGame).Outs
            ' The direction and code strings are set before the first chart is shown. Only outs 0
            ' and 1 are listed, matching the two values RP001 sends here.
            Case 0
                glComm.DirF = "LEFT"
                glComm.Misc = "[BFN7"
                glComm.DR = "[BFNS7"
            Case 1
                glComm.DirF = "RIGHT"
                glComm.Misc = "[BFN9"
                glComm.DR = "[BFNS9"
        End Select

        ShowChartBook("RarePlay001", "070", False, False)

        'Determine fielder.  LF or RF.
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7 + glGame(glData.RTSGame).Outs * 2

        ' The arm is read after Fielder(1) is set, because fGetFielderArm takes that fielder
        ' number.
        Dim FielderArm As Integer = fGetFielderArm(glGame(glData.RTSGame).ThisPBP.Fielder(1))
        Dim RunnerSpeed As Integer = fGetRunner(3).Speed
        If Not glGame(glData.RTSGame).Auto Then ShowCol4Fielder(False, True, False)

        ' Example: arm 5 against speed 3 gives a second out by the catcher. Arm 3 against speed 5
        ' gives the runner BaseResult(3) 8. Arm 4 against speed 4 goes to the coin toss.
        If FielderArm > RunnerSpeed Then ' Does lose out
            ShowChartBook("RarePlay001", "070L", False, False)
            FlyOut()
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
            glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 4

        ElseIf FielderArm < RunnerSpeed Then ' Does runner advance
            ShowChartBook("RarePlay001", "070H", False, False)
            FlyOut()
            glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
            CopyBaseAnim(False)

        Else ' Equal - out outfielder, coin toss
            ShowChartBook("RarePlay001", "070E", False, False)

            'Coin toss
            Dim Die As Integer = fGetInternetDie()
            ' An odd toss is the out, as in the other coin tosses here except rare_001_8_2.
            If Die Mod 2 = 1 Then ' OUT
                ShowChartBook("RarePlay001", "070O", False, False)
                FlyOut()
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 4
            Else 'hit
                ShowChartBook("RarePlay001", "070E2", False, False)
                FlyOut()
                glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
            End If
        End If
    End Sub
    ''' <summary>
    ''' The center fielder (8) plays the ball. The first pass requests re-roll 7 for the fielding
    ''' team with ReRollString_New "Def:Single:OUT". The second pass compares FielderDie with his
    ''' defense rating: a die of 4 against rating 3 is a single, and a die of 3 or less is a fly
    ''' out.
    ''' </summary>
    Public Sub Rare_001_7_2()
        ' Function for the '07' '02'
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            ShowChartBook("RarePlay001", "072", False, False)
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8

            ' Setup re-roll
            glGame(glData.RTSGame).pitch.NeedReRoll = 7
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Def:Single:OUT"

        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            ' Handle Re-Roll
            glGame(glData.RTSGame).pitch.NeedReRoll = 0

            ' Find out if HIT or OUT
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(8) Then
                ShowChartBook("RarePlay001", "072H", False, False)
                Hit(1, 0)
                CopyBaseAnim(True)
            Else
                ShowChartBook("RarePlay001", "072NH", False, False)
                FlyOut()
            End If

        End If

    End Sub
    ''' <summary>
    ''' The batter flies out to center in every branch; runner speed against the center fielder's
    ''' arm then decides. Higher speed gives the runner BaseResult(3) 8. Lower speed adds an out by
    ''' the catcher. A tie is a coin toss, where odd gives the double out and even the advance.
    ''' </summary>
    Public Sub Rare_001_8_0()
        ' Function for the 08 '0' chart
        ShowChartBook("RarePlay001", "080", False, False)

        ' Fielder is centerfielder
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8

        ' assume always out
        FlyOut()

        ' FlyOut has already been recorded, so each branch below only adds the fate of the runner
        ' on third.
        Dim RunnerSpeed As Integer = fGetRunner(3).Speed
        Dim FielderArm As Integer = fGetFielderArm(8)
        ' ShowCol4Fielder is shown only when the game is not on Auto; the outcome is computed
        ' either way.
        If Not glGame(glData.RTSGame).Auto Then ShowCol4Fielder(False, True, False)

        If RunnerSpeed > FielderArm Then
            ShowChartBook("RarePlay001", "080H", False, False)
            glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
        ElseIf RunnerSpeed < FielderArm Then
            ShowChartBook("RarePlay001", "080L", False, False)
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 4
        Else
            ShowChartBook("RarePlay001", "080E", False, False)
            'Coin toss
            Dim Die As Integer = fGetInternetDie()
            If Die Mod 2 = 1 Then ' Runner held, double out
                ShowChartBook("RarePlay001", "080O", False, False)
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 4
            Else ' Runner advances
                ShowChartBook("RarePlay001", "080H", False, False)
                glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
                CopyBaseAnim(True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fly out to center, then a coin toss with no ratings involved. Odd also retires the runner
    ''' from third, with fielder 5 taking the second out and NoAssist set. Even gives the runner
    ''' BaseResult(3) 8.
    ''' </summary>
    Public Sub Rare_001_8_1()
        'OK
        ' Function for the 08 '1' chart
        ShowChartBook("RarePlay001", "081", False, False)

        ' Fielder is centerfielder
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8

        ' assume always out
        FlyOut()

        Dim Die As Integer = fGetInternetDie()
        If Die Mod 2 = 1 Then ' out and advance runner two bases
            ShowChartBook("RarePlay001", "081O", False, False)
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 3
            ' NoAssist is set on the game object rather than on ThisPBP.
            glGame(glData.RTSGame).NoAssist = True
        Else 'runner advances as far as he wants
            ShowChartBook("RarePlay001", "081E", False, False)
            glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
            CopyBaseAnim(True)
        End If
    End Sub
    ''' <summary>
    ''' Coin toss with the parity reversed from the other tosses here: an even die is the strikeout
    ''' and an odd die is a walk via BaseOnBalls(False). A die of 2 strikes out; a die of 5 walks.
    ''' </summary>
    Public Sub rare_001_8_2()
        ShowChartBook("RarePlay001", "082", False, False)

        Dim Die As Integer = fGetInternetDie()
        If Die Mod 2 = 0 Then
            StrikeOut()
            ShowChartBook("RarePlay001", "082E", False, False)
        Else
            ShowChartBook("RarePlay001", "082O", False, False)
            BaseOnBalls(False)
            CopyBaseAnim(True)
        End If
    End Sub
    ''' <summary>
    ''' Single to outfielder 7 + Outs, which is left, center or right for 0, 1 or 2 outs. If
    ''' fSingleWins(False) is true, the play stays a single. Otherwise the single is recorded and
    ''' animated first, and then the batter tries to stretch it.
    ''' </summary>
    Public Sub Rare_001_9_02()
        ' Function for the 09 '02' chart
        ' Get fielder identity
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7 + glGame(glData.RTSGame).Outs
        Select Case glGame(glData.RTSGame).Outs
            Case 0
                glComm.DirF = "LEFT"
                glComm.Misc = "[BFNS7"
            Case 1
                glComm.DirF = "CENTER"
                glComm.Misc = "[BFNS8"
            Case 2
                glComm.DirF = "RIGHT"
                glComm.Misc = "[BFNS9"
        End Select

        If fSingleWins(False) Then
            ShowChartBook("RarePlay001", "09GW", False, False)
            Hit(1, 0)
        Else
            ShowChartBook("RarePlay001", "09", False, False)
            If Not glGame(glData.RTSGame).Auto Then ShowCol4Fielder(False, True, False)
            Hit(1, 0)
            CopyBaseAnim(True)
            FireAnimation()
            ' The batter's speed is compared with the arm of the same fielder. Example: speed 5
            ' against arm 4 takes Hit(2, 0). Speed 4 against arm 4 is not greater, so the batter
            ' is out, with fielder 4 taking the out and BaseResult(0) 2.
            If fGetBatterSpeed() > fGetFielderArm(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then
                ShowChartBook("RarePlay001", "09H", False, False)
                Hit(2, 0)
            Else
                ShowChartBook("RarePlay001", "09NH", False, False)
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 2
            End If
        End If
        ' This CopyBaseAnim runs on both paths. On the stretch path it follows the one already
        ' made after the single, so the final outcome is animated as well.
        CopyBaseAnim(True)
    End Sub
    ''' <summary>
    ''' Pitch with no action. LargeStrikeZone is set on the game object rather than on ThisPBP.
    ''' </summary>
    Public Sub Rare_001_10_02()
        ShowChartBook("RarePlay001", "10", False, False)
        NoActionPitch()
        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False

        ' Turn on large strike zone for pitcher team rolls
        glGame(glData.RTSGame).LargeStrikeZone = True

    End Sub
    ''' <summary>
    ''' Wild pitch in every case. When fSingleWins(False) is false, the fielding team's catcher also
    ''' loses his defense rating.
    ''' </summary>
    Public Sub Rare_001_11_0()
        'OK
        ' Gain one base on WP, can be PR
        If fSingleWins(False) Then
            ShowChartBook("RarePlay001", "110GW", False, False)
            WildPitch()
        Else
            ShowChartBook("RarePlay001", "110", False, False)
            WildPitch()

            'take out catcher defense
            Dim CaughtSlot As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(2)
            ' Field(2) gives the catcher's BatStats slot. With MissedGames on, Missed is set to 1
            ' only if it is still 0, so a larger value is kept.
            If glSeasonOptions.MissedGames Then
                If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(CaughtSlot).Missed = 0 Then glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(CaughtSlot).Missed = 1
            End If
            ' CaughtSlot is reused to hold the BatStats id, which indexes BatRoster. That roster
            ' entry's position-2 Def is then set to 1.
            CaughtSlot = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(CaughtSlot).id
            glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(CaughtSlot).Fielding(2).Def = 1

        End If
        CopyBaseAnim(True)
    End Sub
    ''' <summary>
    ''' Passed ball in every case. When fSingleWins(False) is false and fGetNoPinchHitters for the
    ''' batting team is not 0, the batting-team BatStats entry indexed by Bases(3) is marked Injured
    ''' and NeedSub is raised. With no pinch hitters, only the 111NI chart is shown.
    ''' </summary>
    Public Sub Rare_001_11_1()
        'OK
        ' Gain one base as WP but can also have a PB
        PassedBall()
        If fSingleWins(False) Then
            ShowChartBook("RarePlay001", "111GW", False, False)
        Else
            If fGetNoPinchHitters(glGame(glData.RTSGame).Bat) = 0 Then
                ShowChartBook("RarePlay001", "111NI", False, False)
            Else
                ShowChartBook("RarePlay001", "111", False, False)

                'take out catcher
                glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Bases(3)).Injured = True
                glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).NeedSub = True

            End If
        End If
        CopyBaseAnim(True)
    End Sub
    ''' <summary>
    ''' Balk in every case. When fSingleWins(False) is false, the pitcher is ejected only if
    ''' FindEmergencyPitcher() returns True; otherwise only the 112NE chart is shown.
    ''' </summary>
    Public Sub Rare_001_11_2()
        'OK
        Balk()
        If fSingleWins(False) Then
            ShowChartBook("RarePlay001", "112GW", False, False)
        Else
            If Not FindEmergencyPitcher() Then
                ShowChartBook("RarePlay001", "112NE", False, False)
            Else
                ShowChartBook("RarePlay001", "112", False, False)
                EjectPitcher()
            End If
        End If
        CopyBaseAnim(True)
    End Sub
    ''' <summary>
    ''' Pitch with no action, then the same ejection test as Rare_001_11_2 but without the
    ''' fSingleWins check: EjectPitcher runs only when FindEmergencyPitcher() returns True.
    ''' </summary>
    Public Sub Rare_001_12_0()
        'OK
        NoActionPitch()
        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
        If Not FindEmergencyPitcher() Then
            ShowChartBook("RarePlay001", "120NE", False, False)
        Else
            ShowChartBook("RarePlay001", "120", False, False)
            EjectPitcher()
        End If
    End Sub
    ''' <summary>
    ''' The first pass requests re-roll 15 for the fielding team. The second pass calls
    ''' SetFielderDie(True) and shows the HR table, then picks a threshold by whichever of fHome and
    ''' fVisitor holds, testing fHome first.
    ''' </summary>
    Public Sub Rare_001_12_1()
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            ShowChartBook("RarePlay001", "121", False, False)
            glGame(glData.RTSGame).pitch.NeedReRoll = 15
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            SetFielderDie(True)
            ShowHRTableNew()
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            Dim Home As Boolean = False
            ' Example with a die of 4: under fHome the batter needs more than 5, so the pitch has
            ' no action. Under fVisitor more than 1 is enough, giving Hit(4, 0). With neither, 4
            ' is even, which also gives Hit(4, 0).
            If fHome() Then
                Home = glGame(glData.RTSGame).Dice.FielderDie > 5
            ElseIf fVisitor() Then
                Home = glGame(glData.RTSGame).Dice.FielderDie > 1
            Else
                Home = glGame(glData.RTSGame).Dice.FielderDie Mod 2 = 0
            End If
            If Not Home Then
                ShowChartBook("RarePlay001", "121O", False, False)
                NoActionPitch()
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
            Else
                ShowChartBook("RarePlay001", "121E", False, False)
                Hit(4, 0)
                CopyBaseAnim(True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Decides whether the batter can be ejected, then tosses a coin. If the batter up is in the
    ''' pitcher slot, both an emergency pitcher and a pinch hitter are needed; otherwise a pinch
    ''' hitter alone is enough. Without that, the play is a single.
    ''' </summary>
    Public Sub Rare_001_12_2()
        Dim CanEject As Boolean = False
        If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot Then
            If FindEmergencyPitcher() Then
                If fGetNoPinchHitters(glGame(glData.RTSGame).Bat) > 0 Then
                    CanEject = True
                End If
            End If
        Else
            If fGetNoPinchHitters(glGame(glData.RTSGame).Bat) > 0 Then
                CanEject = True
            End If
        End If

        If Not CanEject Then
            ShowChartBook("RarePlay001", "122NE", False, False)
            Hit(1, 0)
            CopyBaseAnim(True)
        Else
            ShowChartBook("RarePlay001", "122", False, False)

            ' Coin toss
            Dim Die As Integer = fGetInternetDie()
            ' An odd toss ejects the batter: Result 21, with the catcher (fielder 2) recording the
            ' out and BaseResult(0) 1. An even toss is a single.
            If Die Mod 2 = 1 Then ' OUT
                ShowChartBook("RarePlay001", "122O", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 21
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                glGame(glData.RTSGame).ThisPBP.Out(1) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1

                ' Lineup maps the BatterUp order slot to a BatStats index. That entry's id then
                ' selects the BatRoster entry whose ID goes to AddPBPEjection.
                Dim BatterUp As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)
                glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(BatterUp).Ejected = True
                ' When the batter is in the pitcher slot, the PitcherUp entry in PitchStats is
                ' marked Ejected too, so both stat lines show the ejection.
                If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot Then
                    glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).Ejected = True
                End If
                AddPBPEjection(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(BatterUp).id).ID, 0, glGame(glData.RTSGame).Bat)
                ' NeedSub is raised unless the batter up is in the DH slot, where it is set to
                ' False explicitly.
                If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp <> glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).DHSlot Then
                    glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).NeedSub = True
                Else
                    glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).NeedSub = False
                End If
            Else ' Single
                ShowChartBook("RarePlay001", "122E", False, False)
                Hit(1, 0)

            End If

        End If

    End Sub
End Module
