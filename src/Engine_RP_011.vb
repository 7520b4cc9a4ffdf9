''' <summary>
''' Resolves one rare-play result from the current game's combined rare-play roll and number of
''' outs. RP011 stores the roll on the play-by-play record and calls exactly one Rare_011_* handler,
''' or none if the roll or outs match no case. Each handler shows chart text through ShowChartBook,
''' writes fielders, outs and base results into glGame(glData.RTSGame).ThisPBP, and calls shared
''' outcome routines such as Hit, StrikeOut, FlyOut or BaseOnBalls, mostly ending with CopyBaseAnim.
''' Many handlers run in two passes chosen by pitch.HaveReRolled: the first asks the fielding team
''' (1 - Bat) for a reroll through pitch.NeedReRoll and returns, and the second clears NeedReRoll
''' and settles the play from the new dice. Rare_011_9_01 adds a third pass keyed on
''' pitch.HaveDoubleReRolled, so every handler must be safe to enter more than once for the same
''' play.
''' </summary>
Module Engine_RP_011
    ' Indexes into Dice.RarePlayRoll and Dice.ErrorDice: 0 holds the combined roll, 1 and 2 the single dice.
    Private Const DIE1 As Integer = 0
    Private Const DIE2 As Integer = 1
    Private Const DIE3 As Integer = 2
    ' Values of glGame().Outs.
    Private Const NO_OUTS As Integer = 0
    Private Const ONEOUT As Integer = 1
    Private Const TWOOUTS As Integer = 2
    ' pitch.NeedReRoll 0 asks for no further roll.
    Private Const NO_REROLL As Integer = 0

    ''' <summary>
    ''' Entry point for this rare play; dispatches on the combined roll first, then on outs, and
    ''' needs Dice.RarePlayRoll and Outs to be set before it is called.
    ''' </summary>
    Public Sub RP011()

        ' The roll is saved to the play-by-play before dispatch, so RPR holds it even when no
        ' handler runs.
        glGame(glData.RTSGame).ThisPBP.RPR = glGame(glData.RTSGame).Dice.RarePlayRoll(DIE1)

        ' Only rolls 2 through 12 have a Case; any other value falls through with nothing done
        ' beyond the RPR copy above.
        Select Case glGame(glData.RTSGame).Dice.RarePlayRoll(DIE1)
            Case 2
                ' Inner Select blocks have no Case Else, so an Outs value other than 0, 1 or 2
                ' leaves the play unresolved.
                Select Case glGame(glData.RTSGame).Outs
                    Case NO_OUTS
                        Rare_011_2_0()
                    Case ONEOUT
                        Rare_011_2_1()
                    Case TWOOUTS
                        Rare_011_2_2()
                End Select
            Case 3
                ' Less than two outs covers both 0 and 1, so both counts share one handler here.
                If glGame(glData.RTSGame).Outs < TWOOUTS Then
                    Rare_011_3_01()
                Else    'TWOOUTS
                    Rare_011_3_2()
                End If

            Case 4
                Select Case glGame(glData.RTSGame).Outs
                    Case NO_OUTS
                        Rare_011_4_0()
                    Case ONEOUT, TWOOUTS
                        Rare_011_4_12()
                End Select
            Case 5
                ' A roll of 5 is the one case that ignores the number of outs.
                Rare_011_5_02()
            Case 6
                Select Case glGame(glData.RTSGame).Outs
                    Case TWOOUTS
                        Rare_011_6_2()
                    Case NO_OUTS, ONEOUT
                        Rare_011_6_01()
                End Select

            Case 7
                Select Case glGame(glData.RTSGame).Outs
                    Case TWOOUTS
                        Rare_011_7_2()
                    Case NO_OUTS, ONEOUT
                        Rare_011_7_01()
                End Select


            Case 8
                Select Case glGame(glData.RTSGame).Outs
                    Case TWOOUTS
                        Rare_011_8_2()
                    Case NO_OUTS, ONEOUT
                        Rare_011_8_01()
                End Select
            Case 9
                Select Case glGame(glData.RTSGame).Outs
                    Case TWOOUTS
                        Rare_011_9_2()
                    Case NO_OUTS, ONEOUT
                        Rare_011_9_01()
                End Select
            Case 10
                Select Case glGame(glData.RTSGame).Outs
                    Case TWOOUTS
                        Rare_011_10_2()
                    Case NO_OUTS, ONEOUT
                        Rare_011_10_01()
                End Select
            Case 11
                Select Case glGame(glData.RTSGame).Outs
                    Case TWOOUTS
                        Rare_011_11_2()
                    Case NO_OUTS, ONEOUT
                        Rare_011_11_01()
                End Select
            Case 12
                Select Case glGame(glData.RTSGame).Outs
                    Case TWOOUTS
                        Rare_011_12_2()
                    Case NO_OUTS, ONEOUT
                        Rare_011_12_01()
                End Select

        End Select

    End Sub

    ''' <summary>
    ''' Walk with no outs; BaseResult(3) and (2) are written after BaseOnBalls, so they replace
    ''' whatever values the walk put there and must stay below that call.
    ''' </summary>
    Public Sub Rare_011_2_0()

        ShowChartBook("RarePlay011", "020", False, False)

        BaseOnBalls(False)

        glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
        glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7

        CopyBaseAnim(True)

    End Sub

    Public Sub Rare_011_2_1()

        ' fSingleWins(False) picks between two chart texts and between Hit(1, 0) and Hit(1, 1);
        ' CopyBaseAnim runs after either branch.
        If fSingleWins(False) Then

            ShowChartBook("RarePlay011", "021GW", False, False)

            Hit(1, 0)

        Else

            ShowChartBook("RarePlay011", "021", False, False)

            Hit(1, 1)

        End If

        CopyBaseAnim(True)

    End Sub

    ''' <summary>
    ''' Strikeout with two outs; shows its text and records the strikeout with no further base
    ''' changes.
    ''' </summary>
    Public Sub Rare_011_2_2()

        ShowChartBook("RarePlay011", "022", False, False)

        StrikeOut()

    End Sub

    Public Sub Rare_011_3_01()

        ShowChartBook("RarePlay011", "030", False, False)

        ' After the no-action pitch, BFPBatter and ForwardBatter are cleared, so the pitch does
        ' not count as the batter's plate appearance or move the batting order on.
        NoActionPitch()

        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False

        ' With a replacement available fielder 2 goes through InjureFielder; otherwise the same
        ' fielder goes through HurtFielder and the other chart text is shown.
        If fCanReplaceFielder() Then

            ShowChartBook("RarePlay011", "030I", False, False)

            InjureFielder(2)

        Else

            ShowChartBook("RarePlay011", "030NI", False, False)

            HurtFielder(2)

        End If


    End Sub

    Public Sub Rare_011_3_2()

        ' The strikeout is recorded before the ejection check, so it stands whether or not
        ' fCanPHBatter allows the batter to be ejected.
        StrikeOut()

        If fCanPHBatter() Then

            ShowChartBook("RarePlay011", "032E", False, False)

            EjectBatter()

        Else

            ShowChartBook("RarePlay011", "032NE", False, False)

        End If

    End Sub

    Public Sub Rare_011_4_0()

        ' Same strikeout-then-ejection order as Rare_011_3_2, with different chart texts.
        StrikeOut()

        If fCanPHBatter() Then

            ShowChartBook("RarePlay011", "040E", False, False)

            EjectBatter()

            ' When the ejected batter was in the DH slot, NeedSub is cleared for the batting team
            ' right after EjectBatter.
            If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).DHSlot Then glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).NeedSub = False

        Else

            ShowChartBook("RarePlay011", "040NE", False, False)

        End If


    End Sub

    Public Sub Rare_011_4_12()

        ' Fielder 2 is ejected only when fCanReplaceFielder allows it, but the walk and base
        ' animation below happen in both branches.
        If fCanReplaceFielder() Then

            ShowChartBook("RarePlay011", "041E", False, False)

            EjectFielder(2)

        Else

            ShowChartBook("RarePlay011", "041NE", False, False)

        End If
        BaseOnBalls(False)
        CopyBaseAnim(True)

    End Sub

    Public Sub Rare_011_5_02()

        ShowChartBook("RarePlay011", "05", False, False)

        ' The parity of fGetInternetDie chooses the branch: an odd value such as 3 records the
        ' batter out with fielder 2 credited, and an even value such as 4 gives a pitch with no
        ' action.
        Dim Dig As Integer = fGetInternetDie()
        If Dig Mod 2 = 1 Then

            ' This branch sets Result, BaseResult(0), Fielder(1) and Out(1) directly and calls no
            ' outcome routine or CopyBaseAnim.
            glGame(glData.RTSGame).ThisPBP.Result = 26
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
            glGame(glData.RTSGame).ThisPBP.Out(1) = 1

            ShowChartBook("RarePlay011", "05O", False, False)

        Else
            ShowChartBook("RarePlay011", "05E", False, False)

            NoActionPitch()
            glGame(glData.RTSGame).ThisPBP.BFPBatter = False
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = False

        End If

    End Sub

    Public Sub Rare_011_6_01()

        ShowChartBook("RarePlay011", "060", False, False)

        ' After the single, BaseResult(2) and BaseResult(3) are set to 0; these writes must follow
        ' Hit or Hit would overwrite them.
        Hit(1, 0)
        glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 0
        glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 0

        CopyBaseAnim(True)

    End Sub
    Public Sub Rare_011_6_2()

        ' When fSingleWins(False) is true StandardSingle handles the play, and CopyBaseAnim is
        ' called only in the other branch.
        If fSingleWins(False) Then

            StandardSingle(1, False, False, False)

        Else

            ShowChartBook("RarePlay011", "062", False, False)

            ' The losing branch builds the whole play by hand: Result 6, fielders 5 then 4, an out
            ' at second, and set values for the batter and the runners on second and third.
            glGame(glData.RTSGame).ThisPBP.Result = 6
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 5
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 2
            glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8

            CopyBaseAnim(True)

        End If

    End Sub

    Public Sub Rare_011_7_01()

        ' The fielder is 8 minus outs, so 8 with no outs and 7 with one out; DirF and Misc below
        ' are derived from the same number.
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = (8 - glGame(glData.RTSGame).Outs)

        glComm.DirF = UCase(fGetFieldPos(8 - glGame(glData.RTSGame).Outs))
        glComm.Misc = "FNS" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1))

        If fSingleWins(False) Then
            ShowChartBook("RarePlay011", "070GW", False, False)
            Hit(1, 0)
        Else

            ShowChartBook("RarePlay011", "070", False, False)

            Hit(1, 0)
            ' The fielder's arm and the second-base runner's speed are read after Hit(1, 0) has
            ' run.
            Dim OnThirdArm As Integer = fGetFielderArm(glGame(glData.RTSGame).ThisPBP.Fielder(1))
            Dim OnSecondSpeed As Integer = fGetRunner(2).Speed

            ' The fielder card is shown only when the game is not in Auto mode; the comparison
            ' below runs either way.
            If glGame(glData.RTSGame).Auto = False Then ShowCol4Fielder(False, True, False)

            ' Only a strictly faster runner gets the first result; a tie, such as speed 4 against
            ' arm 4, falls to the branch that marks the runner out with fielder 2 credited.
            If OnSecondSpeed > OnThirdArm Then
                ShowChartBook("RarePlay011", "070H", False, False)
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8
            Else
                ShowChartBook("RarePlay011", "070NH", False, False)
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 4
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
            End If
            ' BaseResult(0) is set to 6 in both speed branches, after Hit has already run.
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 6

        End If
        CopyBaseAnim(True)

    End Sub

    Public Sub Rare_011_7_2()

        If fSingleWins(False) Then
            ShowChartBook("RarePlay011", "072GW", False, False)
            Hit(1, 0)
        Else


            ShowChartBook("RarePlay011", "072", False, False)
            ' Hit(1, 1) is recorded first, then the play is rewritten with fielder 9,
            ' BaseResult(0) 1 and an out at second with fielder 3 credited.
            Hit(1, 1)

            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3

        End If
        CopyBaseAnim(True)

    End Sub

    ''' <summary>
    ''' Two-pass handler: the first pass records a line out to fielder 5 and asks the fielding team
    ''' for a reroll of kind 2; the second pass acts on pitch.err from that reroll.
    ''' </summary>
    Public Sub Rare_011_8_01()

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then

            ShowChartBook("RarePlay011", "080", False, False)
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 5

            LineOut()

            ' Fielder(1) is copied into both pitch.ErrorFielder and ThisPBP.ErrorFielder so the
            ' reroll is tied to this fielder.
            glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
            glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
            glGame(glData.RTSGame).pitch.NeedReRoll = 2
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat

        End If

        ' This is a separate If rather than an Else, so the pass taken depends on HaveReRolled as
        ' it stands when this line is reached.
        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then

            glGame(glData.RTSGame).pitch.NeedReRoll = NO_REROLL

            If glGame(glData.RTSGame).pitch.err = True Then

                ShowChartBook("RarePlay011", "080H", False, False)

                glGame(glData.RTSGame).ThisPBP.ThrowError = True
                ' pitch.err is false while FinishPitch(True, False) runs and is set back to true
                ' right after, before the throw error is set up.
                glGame(glData.RTSGame).pitch.err = False

                FinishPitch(True, False)

                glGame(glData.RTSGame).pitch.err = True
                glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(1) = glGame(glData.RTSGame).ThisPBP.Fielder(1)

                SetUpThrowError()

                ' ThrowBaseResult values are written after SetUpThrowError, and ErrorFinish runs
                ' after the base animation has been copied.
                glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(3) = 8
                glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(2) = 7

                CopyBaseAnim(True)

                ErrorFinish(False)

            Else

                ShowChartBook("RarePlay011", "080NH", False, False)

            End If

        End If

    End Sub

    ''' <summary>
    ''' First pass credits fielders 4 and 3 and asks the fielding team for a reroll of kind 8; the
    ''' second pass settles the play against fielder 3's defence.
    ''' </summary>
    Public Sub Rare_011_8_2()

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then

            ShowChartBook("RarePlay011", "082", False, False)

            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3

            glGame(glData.RTSGame).pitch.NeedReRoll = 8
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat

        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then

            glGame(glData.RTSGame).pitch.NeedReRoll = NO_REROLL

            SetFielderDie(False)

            ' A fielder die above fGetFielderDef(3) gives Result 6 with an out at second; equal or
            ' lower gives a single. With a rating of 5, a die of 6 takes the first branch and a
            ' die of 5 the second.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(3) Then
                ShowChartBook("RarePlay011", "082H", False, False)

                glGame(glData.RTSGame).ThisPBP.Result = 6
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1

            Else
                ShowChartBook("RarePlay011", "082NH", False, False)

                Hit(1, 0)

            End If
            CopyBaseAnim(True)
        End If

    End Sub

    Public Sub Rare_011_9_01()

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then

            ' The fielder is 7 plus twice the outs, so 7 with no outs and 9 with one out; DirF,
            ' Misc and DR use the same number.
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7 + (glGame(glData.RTSGame).Outs * 2)
            glComm.DirF = UCase(fGetFieldPos(7 + (glGame(glData.RTSGame).Outs * 2)))
            glComm.Misc = "FN" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1))
            glComm.DR = "FNS" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1))

            ShowChartBook("RarePlay011", "090", False, False)

            FlyOut()

            glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
            glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
            glGame(glData.RTSGame).pitch.NeedReRoll = 2
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat

        End If

        ' Pass two runs only after the first reroll and before any second one; pass three below
        ' takes over once HaveDoubleReRolled is true.
        If glGame(glData.RTSGame).pitch.HaveReRolled = True And glGame(glData.RTSGame).pitch.HaveDoubleReRolled = False Then

            glGame(glData.RTSGame).pitch.NeedReRoll = NO_REROLL

            If glGame(glData.RTSGame).pitch.err = True Then

                ShowChartBook("RarePlay011", "090H", False, False)

                glGame(glData.RTSGame).ThisPBP.ThrowError = True
                glGame(glData.RTSGame).pitch.err = False

                ' Result is 11 only while FinishPitch(False, False) runs; afterwards Outs is
                ' lowered by one and Result is set to 1. Pass three raises Outs by one again, so
                ' these two steps must stay paired.
                glGame(glData.RTSGame).ThisPBP.Result = 11

                FinishPitch(False, False)

                glGame(glData.RTSGame).Outs = glGame(glData.RTSGame).Outs - 1

                glGame(glData.RTSGame).ThisPBP.Result = 1

                glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(1) = glGame(glData.RTSGame).ThisPBP.Fielder(1)

                SetUpThrowError()

                glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(2) = 7
                glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(3) = 8

                ' After the throw error is set up, the error fielder is switched to fielder 1 for
                ' both the pitch and the play record.
                glGame(glData.RTSGame).pitch.ErrorFielder = 1
                glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder

                ' If the single does not win, a second reroll of kind 2 is requested and the error
                ' dice, err and Over are reset so the next roll starts clean; otherwise the error
                ' is finished now and err is set back to true.
                If fSingleWins(False) = False Then

                    glGame(glData.RTSGame).pitch.NeedReRoll = 2
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat

                    glGame(glData.RTSGame).Dice.ErrorDice(DIE1) = 0
                    glGame(glData.RTSGame).Dice.ErrorDice(DIE2) = 0
                    glGame(glData.RTSGame).Dice.ErrorDice(DIE3) = 0
                    glGame(glData.RTSGame).pitch.err = False
                    glGame(glData.RTSGame).pitch.Over = False

                Else

                    ErrorFinish(False)
                    glGame(glData.RTSGame).pitch.err = True
                    ' BaseResult(3) is set to -1 only after ErrorFinish has run.
                    glGame(glData.RTSGame).ThisPBP.BaseResult(3) = -1


                End If

                CopyBaseAnim(True)

            Else

                ShowChartBook("RarePlay011", "090NH", False, False)

            End If

        End If

        If glGame(glData.RTSGame).pitch.HaveDoubleReRolled = True Then

            glGame(glData.RTSGame).pitch.NeedReRoll = NO_REROLL
            ' Outs gets back the one taken away in pass two.
            glGame(glData.RTSGame).Outs = glGame(glData.RTSGame).Outs + 1

            ' ThrowErrorFielder(1) is kept in ExtraFielder and zeroed while ErrorFinish runs, then
            ' restored in both branches below, so ErrorFinish sees only the second throw's
            ' fielder.
            Dim ExtraFielder As Integer = glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(1)
            glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(1) = 0

            If glGame(glData.RTSGame).pitch.err = True Then

                ShowChartBook("RarePlay011", "090H2", False, False)

                glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(2) = 1

                glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(2) = 8

                ErrorFinish(False)

                glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(1) = ExtraFielder

                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = -1
                glGame(glData.RTSGame).ThisPBP.BaseResult(3) = -1


            Else

                ' pitch.err is set to true here even though no error happened on this reroll.
                glGame(glData.RTSGame).pitch.err = True

                ShowChartBook("RarePlay011", "090NH2", False, False)

                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                glGame(glData.RTSGame).ThisPBP.Fielder(3) = 1
                ' Out(1) is zero while ErrorFinish and FielderStats run and becomes 1 only after
                ' FielderStats; moving it earlier changes what those calls see.
                glGame(glData.RTSGame).ThisPBP.Out(1) = 0
                glGame(glData.RTSGame).ThisPBP.Out(3) = 1

                glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(2) = 4

                ErrorFinish(False)

                glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(1) = ExtraFielder

                FielderStats()
                glGame(glData.RTSGame).ThisPBP.Out(1) = 1


                ' Both branches of pass three set BaseResult(2) and BaseResult(3) to -1 before the
                ' final CopyBaseAnim.
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = -1
                glGame(glData.RTSGame).ThisPBP.BaseResult(3) = -1

            End If

            CopyBaseAnim(True)

        End If

    End Sub

    Public Sub Rare_011_9_2()

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then

            ShowChartBook("RarePlay011", "092", False, False)
            ' HFA chart text is shown for home or visitor; if neither function is true no HFA text
            ' is shown, and the reroll is requested anyway.
            If fHome() Then
                ShowChartBook("RarePlayHFA", "DefH", False, False)
            ElseIf fVisitor() Then
                ShowChartBook("RarePlayHFA", "DefV", False, False)
            End If

            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8

            ' Reroll kind 7 is requested for the fielding team, with ReRollString_New giving the
            ' labels for the reroll.
            glGame(glData.RTSGame).pitch.NeedReRoll = 7
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Def:Single:OUT"


        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then

            glGame(glData.RTSGame).pitch.NeedReRoll = NO_REROLL

            SetFielderDie(False)

            ' A fielder die above fielder 8's defence gives a single; equal or lower gives a line
            ' out. In the single branch, when fSingleWins(False) is false, the runner from second
            ' is put out at home with fielder 2 credited.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(8) Then

                If fSingleWins(False) Then

                    ShowChartBook("RarePlay011", "092HGW", False, False)

                    Hit(1, 0)

                Else

                    ShowChartBook("RarePlay011", "092H", False, False)

                    Hit(1, 0)
                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                    glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                    glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 4

                End If

            Else

                ShowChartBook("RarePlay011", "092NH", False, False)

                LineOut()

            End If

            CopyBaseAnim(True)

        End If

    End Sub

    Public Sub Rare_011_10_01()

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then

            ' The fielder is 6 minus twice the outs, so 6 with no outs and 4 with one out.
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6 - (glGame(glData.RTSGame).Outs * 2)
            glComm.DirF = UCase(fGetFieldPos(glGame(glData.RTSGame).ThisPBP.Fielder(1)))
            glComm.Misc = "FN" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1))
            glComm.DR = "FNS" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1))

            ShowChartBook("RarePlay011", "100", False, False)

            glGame(glData.RTSGame).pitch.NeedReRoll = 7
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat

        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then

            glGame(glData.RTSGame).pitch.NeedReRoll = NO_REROLL

            SetFielderDie(False)

            ' Three-way test against the fielder's defence: higher gives a line out, lower gives a
            ' hit whose Hit arguments depend on fSingleWins, and equal gives Hit(1, 0). With a
            ' rating of 4, dice of 5, 3 and 4 take the three branches in that order.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then

                ShowChartBook("RarePlay011", "100H", False, False)

                LineOut()

            ElseIf glGame(glData.RTSGame).Dice.FielderDie < fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then

                If fSingleWins(False) Then

                    ShowChartBook("RarePlay011", "100LGW", False, False)

                    Hit(1, 0)

                Else

                    ShowChartBook("RarePlay011", "100L", False, False)

                    Hit(1, 1)

                End If

            Else

                ShowChartBook("RarePlay011", "100E", False, False)

                Hit(1, 0)

            End If

            CopyBaseAnim(True)

        End If

    End Sub

    ''' <summary>
    ''' Same two-pass pattern as Rare_011_10_01 but always with fielder 3.
    ''' </summary>
    Public Sub Rare_011_10_2()

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then

            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3

            ShowChartBook("RarePlay011", "102", False, False)

            glGame(glData.RTSGame).pitch.NeedReRoll = 7
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat

        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then

            glGame(glData.RTSGame).pitch.NeedReRoll = NO_REROLL

            SetFielderDie(False)

            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then

                ShowChartBook("RarePlay011", "102H", False, False)

                LineOut()

            ElseIf glGame(glData.RTSGame).Dice.FielderDie < fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then


                ' On a lower die a won single gives Hit(1, 0), otherwise Hit(2, 0), the only
                ' two-base hit in this group.
                If fSingleWins(False) Then

                    ShowChartBook("RarePlay011", "102LGW", False, False)
                    Hit(1, 0)

                Else
                    ShowChartBook("RarePlay011", "102L", False, False)
                    Hit(2, 0)

                End If

            Else

                ShowChartBook("RarePlay011", "102E", False, False)

                Hit(1, 0)

            End If

            CopyBaseAnim(True)

        End If

    End Sub

    Public Sub Rare_011_11_01()

        ' Runs in one call with no reroll; the fielder is 7 plus twice the outs, giving 7 or 9.
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7 + (glGame(glData.RTSGame).Outs * 2)
        glComm.DirF = UCase(fGetFieldPos(glGame(glData.RTSGame).ThisPBP.Fielder(1)))
        glComm.Misc = "FN" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1))
        glComm.DR = "FNS" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1))

        ShowChartBook("RarePlay011", "110", False, False)

        If glGame(glData.RTSGame).Auto = False Then ShowCol4Fielder(False, True, False)
        FlyOut()

        ' The third-base runner's speed is compared with the fielder's arm: faster gives one
        ' result for the runner, slower puts him out with fielder 2 credited, and a tie is settled
        ' by the parity of fGetInternetDie.
        If fGetRunner(3).Speed > fGetFielderArm(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then

            ShowChartBook("RarePlay011", "110H", False, False)

            glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8

        ElseIf fGetRunner(3).Speed < fGetFielderArm(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then

            ShowChartBook("RarePlay011", "110L", False, False)

            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 4

        Else

            ShowChartBook("RarePlay011", "110E", False, False)

            ' On a tie an odd internet die, such as 5, gives the out and an even one, such as 2,
            ' gives the same result as a faster runner.
            Dim Dig As Integer = fGetInternetDie()
            If Dig Mod 2 = 1 Then

                ShowChartBook("RarePlay011", "110O", False, False)

                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 4

            Else

                ShowChartBook("RarePlay011", "110Ev", False, False)
                glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8

            End If

        End If

        CopyBaseAnim(True)
    End Sub

    ''' <summary>
    ''' First pass credits fielder 2 and requests reroll kind 18; the second pass compares the
    ''' fielder die with fGetCatcherPB rather than a fielding rating.
    ''' </summary>
    Public Sub Rare_011_11_2()

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then

            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2

            ShowChartBook("RarePlay011", "112", False, False)

            glGame(glData.RTSGame).pitch.NeedReRoll = 18
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "PB:WP:--"


        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then

            glGame(glData.RTSGame).pitch.NeedReRoll = NO_REROLL

            SetFielderDie(False)

            ' A fielder die above the catcher's value gives a wild pitch and the only
            ' CopyBaseAnim(False) in this module; equal or lower gives a pitch with no action that
            ' does not count against the batter.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetCatcherPB() Then
                ShowChartBook("RarePlay011", "112H", False, False)

                WildPitch()
                CopyBaseAnim(False)

            Else

                ShowChartBook("RarePlay011", "112NH", False, False)

                NoActionPitch()
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False

            End If

        End If

    End Sub

    Public Sub Rare_011_12_01()

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then

            ' DirF is literal text here: LEFT FIELD with no outs and RIGHT FIELD with one out,
            ' matching fielder 7 or 9 from the formula below.
            glComm.DirF = "LEFT FIELD"
            If glGame(glData.RTSGame).Outs = ONEOUT Then glComm.DirF = "RIGHT FIELD"

            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7 + (glGame(glData.RTSGame).Outs * 2)
            glComm.Misc = "FN" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1))
            glComm.DR = "FNS" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1))
            ShowChartBook("RarePlay011", "120", False, False)

            If fHome() Then
                ShowChartBook("RarePlayHFA", "DefH", False, False)
            ElseIf fVisitor() Then
                ShowChartBook("RarePlayHFA", "DefV", False, False)
            End If

            glGame(glData.RTSGame).pitch.NeedReRoll = 7
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Def:HIT:OUT"


        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then

            glGame(glData.RTSGame).pitch.NeedReRoll = NO_REROLL

            SetFielderDie(False)

            ' Here a higher die favours the batter, the reverse of Rare_011_10_01: higher gives
            ' Hit(4, 0), equal tries a single, then a double, then falls back to Hit(3, 0), and
            ' lower gives a fly out.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then
                ShowChartBook("RarePlay011", "120H", False, False)
                Hit(4, 0)

            ElseIf glGame(glData.RTSGame).Dice.FielderDie = fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then

                If fSingleWins(False) Then
                    ShowChartBook("RarePlay011", "120EGWS", False, False)
                    Hit(1, 0)

                ElseIf fDoubleWins() Then

                    ShowChartBook("RarePlay011", "120EGWD", False, False)
                    Hit(2, 0)

                Else

                    ShowChartBook("RarePlay011", "120E", False, False)
                    Hit(3, 0)

                End If

            Else

                ShowChartBook("RarePlay011", "120L", False, False)

                FlyOut()
                ' After the fly out, BaseResult(2) and BaseResult(3) are written with set values,
                ' overriding what FlyOut wrote.
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
                glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8

            End If

            CopyBaseAnim(True)

        End If

    End Sub

    ''' <summary>
    ''' Two-pass handler for two outs with fielder 8; the second pass compares with
    ''' fGetFielderDef(8), the same fielder set in Fielder(1).
    ''' </summary>
    Public Sub Rare_011_12_2()

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then

            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
            ShowChartBook("RarePlay011", "122", False, False)

            If fHome() Then
                ShowChartBook("RarePlayHFA", "DefH", False, False)
            ElseIf fVisitor() Then
                ShowChartBook("RarePlayHFA", "DefV", False, False)
            End If

            glGame(glData.RTSGame).pitch.NeedReRoll = 7
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat

            glGame(glData.RTSGame).ReRollString_New = "Def:HIT:OUT"


        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then

            glGame(glData.RTSGame).pitch.NeedReRoll = NO_REROLL

            SetFielderDie(False)

            ' Same three-way test as Rare_011_12_01; with a rating of 3, a die of 4 gives Hit(4,
            ' 0), a die of 3 goes to the single-or-double checks, and a die of 2 gives a plain fly
            ' out with no base changes written afterwards.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(8) Then
                ShowChartBook("RarePlay011", "122H", False, False)
                Hit(4, 0)

            ElseIf glGame(glData.RTSGame).Dice.FielderDie = fGetFielderDef(8) Then

                If fSingleWins(False) Then

                    ShowChartBook("RarePlay011", "122EGWS", False, False)

                    Hit(1, 0)

                ElseIf fDoubleWins() Then
                    ShowChartBook("RarePlay011", "122EGWD", False, False)
                    Hit(2, 0)

                Else
                    ShowChartBook("RarePlay011", "122E", False, False)
                    Hit(3, 0)

                End If

            Else

                ShowChartBook("RarePlay011", "122L", False, False)

                FlyOut()

            End If

            CopyBaseAnim(True)

        End If

    End Sub

End Module
