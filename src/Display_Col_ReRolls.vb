''' <summary>
''' Settles the follow-up dice outcomes for pitch chart columns 3, 4 and 5, updating the shared
''' record glGame(glData.RTSGame) and showing the matching chart page. Column 5 works across two
''' calls. The first call, with pitch.HaveReRolled False, reads the dice and either settles the play
''' at once or leaves a pending code in pitch.NeedReRoll, with the fielding side in
''' pitch.ReRollTeam. A later call, with HaveReRolled True, compares the fielder die against a
''' rating and settles the play. The face or sum that picked the branch is kept in game state
''' between the two calls so the second call branches the same way. The ShowCol5 helpers set up the
''' dice display and target for those pending rolls, while columns 3 and 4 settle in a single call.
''' </summary>
Module Display_Col_ReRolls

    ''' <summary>
    ''' Single-die column 5, where Dice(3) picks the case; when the season option Col5New is set,
    ''' the work goes to ReRoll_Col5_New and nothing else runs here. The codes 42, 43 and 44 left in
    ''' NeedReRoll tell the second call which pending roll to settle.
    ''' </summary>
    Public Sub ReRoll_Col5()

        If glSeasonOptions.Col5New Then
            ReRoll_Col5_New()
            Exit Sub
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            DoEvents()
            ' Cleared before the switch so that branches which settle at once leave no pending
            ' reroll; only the deferring branches write a new code.
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            ShowColRerollTableNew(5)
            ' Saved so the second call branches on this same face, because Dice(3) may hold a new
            ' value by then.
            glGame(glData.RTSGame).ReRoll_Blue = glGame(glData.RTSGame).Dice.Dice(3)
            If iSNotColReroll() = False Then
                TestNewFreeze(34, -99)
            End If

            Select Case glGame(glData.RTSGame).Dice.Dice(3)
                Case 1
                    ' Face 1 opens a pickoff chance only with no outs and second base empty; in
                    ' any other state the pitch has no effect.
                    If glGame(glData.RTSGame).Outs = 0 And glGame(glData.RTSGame).Bases(2) = 0 Then
                        ' 1 - Bat swaps 0 and 1, so the reroll belongs to the fielding team rather
                        ' than the batting team.
                        glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                        glGame(glData.RTSGame).pitch.NeedReRoll = 43
                        ShowChartBook("Column5", "C5Reroll2A", False, False)
                    Else
                        ShowChartBook("Column5", "C5Reroll1", False, False)
                        NoActionPitch()
                    End If
                Case 2
                    ' The catcher passed-ball rating splits three ways. A rating of 6 means
                    ' nothing happens, and a rating below 1 (including -1) means an immediate
                    ' passed ball. A rating from 1 to 5 defers with code 42; with a rating of 3, a
                    ' later fielder die of 4 or more gives a passed ball.
                    If fGetCatcherPB() = 6 Then
                        ShowChartBook("Column5", "C5Reroll1", False, False)
                        NoActionPitch()
                    Else
                        If fGetCatcherPB() < 1 Then
                            ShowChartBook("Column5", "C5RerollPB", False, False)
                            PassedBall()
                        Else
                            glGame(glData.RTSGame).ReRollString_New = "PB:PB:Hold"
                            ShowChartBook("Column5", "C5Reroll3", False, False)
                            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                            glGame(glData.RTSGame).pitch.NeedReRoll = 42
                        End If
                    End If
                Case 3
                    ' A catcher rating of -1 is the only value that turns this face into a passed
                    ' ball. Even then the pitcher's wild-pitch rating is checked first, and a
                    ' rating of 0 gives a wild pitch instead.
                    Dim pb As Integer = fGetCatcherPB()
                    Dim fb As Boolean = False
                    If pb = -1 Then
                        fb = True
                    End If

                    If fGetPitcherWP() = 0 Then
                        ShowChartBook("Column5", "C5RerollWP", False, False)
                        WildPitch()
                    Else
                        If fb = True Then
                            ShowChartBook("Column5", "C5RerollPB*", False, False)
                            PassedBall()
                        Else
                            ShowChartBook("Column5", "C5Reroll1", False, False)
                            NoActionPitch()
                        End If
                    End If
                Case 4, 5, 6
                    ' Same three-way split on the pitcher's wild-pitch rating: 6 never gives a
                    ' wild pitch, 0 always does, and 1 to 5 defers with code 44.
                    If fGetPitcherWP() = 6 Then
                        ShowChartBook("Column5", "C5Reroll1", False, False)
                        NoActionPitch()
                    Else
                        If fGetPitcherWP() = 0 Then
                            ShowChartBook("Column5", "C5RerollWP", False, False)
                            WildPitch()
                        Else
                            ShowChartBook("Column5", "C5Reroll4", False, False)
                            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                            glGame(glData.RTSGame).pitch.NeedReRoll = 44
                        End If
                    End If
            End Select
            CopyBaseAnim(False)
        End If
        ' Second stage: a fresh fielder die is set, then compared with a rating. Only a die
        ' strictly greater than the rating takes the first branch, so a die equal to the rating
        ' falls to the Else side.
        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            TestFreeze("3rd time")

            SetFielderDie(False)
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            DoEvents()
            ' Branches on the face saved in ReRoll_Blue, not on the current Dice(3).
            Select Case glGame(glData.RTSGame).ReRoll_Blue
                Case 1
                    ' A fielder die above the pitcher's hold rating shows no action. A die at or
                    ' below it credits the pitcher as fielder and tries a pickoff at first; with a
                    ' hold of 4, a die of 4 picks off and a die of 5 does not.
                    If glGame(glData.RTSGame).Dice.FielderDie > fGetPitcherHold() Then
                        ShowChartBook("Column5", "C5Reroll2H", False, False)
                        NoActionPitch()
                    Else
                        ShowChartBook("Column5", "C5Reroll2NH", False, False)
                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
                        Pickoff(1)
                    End If

                Case 2
                    If glGame(glData.RTSGame).Dice.FielderDie > fGetCatcherPB() Then
                        ShowChartBook("Column5", "C5Reroll3H", False, False)
                        PassedBall()
                    Else
                        ' A fielder die of 1 on the no-passed-ball side adds one to the glTestBalk
                        ' counter.
                        If glGame(glData.RTSGame).Dice.FielderDie = 1 Then
                            glTestBalk = glTestBalk + 1
                        End If
                        ShowChartBook("Column5", "C5Reroll3NH", False, False)
                        NoActionPitch()
                    End If
                Case 4, 5, 6
                    ' With a wild-pitch rating of 2, a fielder die of 3 gives a wild pitch and a
                    ' die of 2 gives no action.
                    If glGame(glData.RTSGame).Dice.FielderDie > fGetPitcherWP() Then
                        ShowChartBook("Column5", "C5Reroll4H", False, False)
                        WildPitch()
                    Else
                        ShowChartBook("Column5", "C5Reroll4NH", False, False)
                        NoActionPitch()
                    End If
            End Select
            CopyBaseAnim(False)
        End If
        DoEvents()
        If iSNotColReroll() = False Then
            TestNewFreeze(35, -99)
        End If
        TestFreeze("Col 5 Needed=" & Format(glGame(glData.RTSGame).Needed, ""))
        TestFreeze("Col 5 Reroll=" & Format(glGame(glData.RTSGame).pitch.NeedReRoll, ""))
        TestFreeze("To Pitch Control")
    End Sub

    ''' <summary>
    ''' Two-dice column 5: the sum of Dice(1) and Dice(2) picks the case and is stored in
    ''' Dice_Other(0) so the second call can reuse it. Sum 6 is the only case that settles at once;
    ''' every other listed sum defers to a fielder-die roll.
    ''' </summary>
    Public Sub ReRoll_Col5_New()


        Debug.Print("VC Col5 " & glGame(glData.RTSGame).VC)
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then


            DoEvents()
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            ' The cases cover sums 2 through 12. A value outside them leaves NeedReRoll at 0 with
            ' only the action chart shown.
            glGame(glData.RTSGame).Dice.Dice_Other(0) = glGame(glData.RTSGame).Dice.Dice(1) + glGame(glData.RTSGame).Dice.Dice(2)
            DisplayActionChart(True, False)
            ' Pending codes by sum: 43 for 2 and 12 (pickoff test), 42 for 4 and 10 (passed-ball
            ' test), 44 for 5, 7, 8 and 9 (wild-pitch test), 46 for 11 (balk test) and 48 for 3.
            Select Case glGame(glData.RTSGame).Dice.Dice_Other(0)

                Case 2
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).pitch.NeedReRoll = 43
                    ShowChartBook("Column5", "C5Reroll2ANew", False, False)

                Case 12
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).pitch.NeedReRoll = 43
                    ShowChartBook("Column5", "C5Reroll2ANew", False, False)

                Case 4
                    glGame(glData.RTSGame).ReRollString_New = "PB:PB:Hold"
                    ShowChartBook("Column5", "C5Reroll3", False, False)
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).pitch.NeedReRoll = 42

                Case 10
                    glGame(glData.RTSGame).ReRollString_New = "PB:PB:Hold"
                    ShowChartBook("Column5", "C5Reroll3", False, False)
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).pitch.NeedReRoll = 42

                ' Sum 6 settles now with the same wild-pitch-first, then catcher -1, logic as face
                ' 3 of the single-die path.
                Case 6
                    Dim pb As Integer = fGetCatcherPB()
                    Dim fb As Boolean = False
                    If pb = -1 Then
                        fb = True
                    End If

                    If fGetPitcherWP() = 0 Then
                        ShowChartBook("Column5", "C5RerollWP", False, False)
                        WildPitch()
                    Else
                        If fb = True Then
                            ShowChartBook("Column5", "C5RerollPB*", False, False)
                            PassedBall()
                        Else
                            ShowChartBook("Column5", "C5Reroll1", False, False)
                            NoActionPitch()
                        End If
                    End If

                Case 5
                    ShowChartBook("Column5", "C5Reroll4", False, False)
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).pitch.NeedReRoll = 44

                Case 11
                    ShowChartBook("Column5", "C5RerollBalk", False, False)
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).pitch.NeedReRoll = 46
                Case 7
                    ShowChartBook("Column5", "C5Reroll4", False, False)
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).pitch.NeedReRoll = 44
                Case 8
                    ShowChartBook("Column5", "C5Reroll4", False, False)
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).pitch.NeedReRoll = 44
                Case 9
                    ShowChartBook("Column5", "C5Reroll4", False, False)
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).pitch.NeedReRoll = 44
                ' Sum 3 names the pitcher (position 1) as fielder and as error fielder, in both
                ' the pitch and play records, before the reroll. Its second stage reads pitch.err
                ' instead of a fielder die.
                Case 3
                    ShowChartBook("Steal", "POE", False, False)
                    glGame(glData.RTSGame).pitch.NeedReRoll = 301
                    glGame(glData.RTSGame).pitch.NeedReRoll = 48
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
                    glGame(glData.RTSGame).pitch.ErrorFielder = 1
                    glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
            End Select

            CopyBaseAnim(False)
        End If


        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            ' Sum 3 keeps the current fielder die because its outcome turns on pitch.err.
            If glGame(glData.RTSGame).Dice.Dice_Other(0) <> 3 Then
                SetFielderDie(False)
            End If
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            DoEvents()
            Select Case glGame(glData.RTSGame).Dice.Dice_Other(0)
                Case 2
                    ' Same hold test as face 1 of the single-die path, but the pickoff goes to the
                    ' lead runner: third if occupied, else second, else first. With runners on
                    ' first and third Pickoff(3) is called, and with the bases empty NewBase stays
                    ' 0.
                    If glGame(glData.RTSGame).Dice.FielderDie > fGetPitcherHold() Then 'pickoff opportunity
                        ShowChartBook("Column5", "C5Reroll2H46", False, False)
                        NoActionPitch()
                    Else
                        ShowChartBook("Column5", "C5Reroll2NH46", False, False)
                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
                        Dim NewBase As Integer = 0
                        If glGame(glData.RTSGame).Bases(3) > 0 Then
                            NewBase = 3
                        ElseIf glGame(glData.RTSGame).Bases(2) > 0 Then
                            NewBase = 2
                        ElseIf glGame(glData.RTSGame).Bases(1) > 0 Then
                            NewBase = 1
                        End If
                        Pickoff(NewBase)
                    End If
                Case 12
                    ' Sum 12 repeats the sum 2 logic line for line.
                    If glGame(glData.RTSGame).Dice.FielderDie > fGetPitcherHold() Then 'pickoff opportunity
                        ShowChartBook("Column5", "C5Reroll2H46", False, False)
                        NoActionPitch()
                    Else
                        ShowChartBook("Column5", "C5Reroll2NH46", False, False)
                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
                        Dim NewBase As Integer = 0
                        If glGame(glData.RTSGame).Bases(3) > 0 Then
                            NewBase = 3
                        ElseIf glGame(glData.RTSGame).Bases(2) > 0 Then
                            NewBase = 2
                        ElseIf glGame(glData.RTSGame).Bases(1) > 0 Then
                            NewBase = 1
                        End If
                        Pickoff(NewBase)
                    End If
                Case 4
                    ' For sums 4 and 10, a fielder die above the catcher passed-ball rating gives
                    ' a passed ball; no glTestBalk count is kept on this path.
                    If glGame(glData.RTSGame).Dice.FielderDie > fGetCatcherPB() Then
                        ShowChartBook("Column5", "C5Reroll3H", False, False)
                        PassedBall()
                    Else
                        ShowChartBook("Column5", "C5Reroll3NH", False, False)
                        NoActionPitch()
                    End If

                Case 10
                    If glGame(glData.RTSGame).Dice.FielderDie > fGetCatcherPB() Then
                        ShowChartBook("Column5", "C5Reroll3H", False, False)
                        PassedBall()
                    Else
                        ShowChartBook("Column5", "C5Reroll3NH", False, False)
                        NoActionPitch()
                    End If
                Case 5
                    ' Sums 5, 7, 8 and 9 each repeat the same wild-pitch test against the
                    ' pitcher's rating.
                    If glGame(glData.RTSGame).Dice.FielderDie > fGetPitcherWP() Then
                        ShowChartBook("Column5", "C5Reroll4H", False, False)
                        WildPitch()
                    Else
                        ShowChartBook("Column5", "C5Reroll4NH", False, False)
                        NoActionPitch()
                    End If
                Case 7
                    If glGame(glData.RTSGame).Dice.FielderDie > fGetPitcherWP() Then
                        ShowChartBook("Column5", "C5Reroll4H", False, False)
                        WildPitch()
                    Else
                        ShowChartBook("Column5", "C5Reroll4NH", False, False)
                        NoActionPitch()
                    End If
                Case 8
                    If glGame(glData.RTSGame).Dice.FielderDie > fGetPitcherWP() Then
                        ShowChartBook("Column5", "C5Reroll4H", False, False)
                        WildPitch()
                    Else
                        ShowChartBook("Column5", "C5Reroll4NH", False, False)
                        NoActionPitch()
                    End If
                Case 9
                    If glGame(glData.RTSGame).Dice.FielderDie > fGetPitcherWP() Then
                        ShowChartBook("Column5", "C5Reroll4H", False, False)
                        WildPitch()
                    Else
                        ShowChartBook("Column5", "C5Reroll4NH", False, False)
                        NoActionPitch()
                    End If
                Case 11
                    ' The threshold here is the season Balk option rather than a player rating; a
                    ' die above it calls Balk.
                    If glGame(glData.RTSGame).Dice.FielderDie > glSeasonOptions.Balk Then
                        ShowChartBook("Column5", "C5RerollBKH", False, False)
                        Balk()
                    Else
                        ShowChartBook("Column5", "C5RerollBKNH", False, False)
                        NoActionPitch()
                    End If
                Case 3
                    ' When pitch.err is set, the play result becomes 20 and a throwing error is
                    ' applied; otherwise the pitch has no effect.
                    If glGame(glData.RTSGame).pitch.err Then
                        ShowChartBook("Steal", "POEH", False, False)
                        glGame(glData.RTSGame).ThisPBP.Result = 20
                        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                        SetThrowError()
                        ' BFPBatter and ForwardBatter are cleared again after SetThrowError, so
                        ' both are False when this branch ends, whatever that call sets.
                        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                        CopyBaseAnim(False)
                    Else
                        ShowChartBook("Steal", "POENH", False, False)
                        NoActionPitch()
                    End If

            End Select
            CopyBaseAnim(False)
        End If
        DoEvents()

    End Sub


    ''' <summary>
    ''' Sets up the wild-pitch roll: labels the outcomes "WP:WP:Hold", passes the pitcher's
    ''' wild-pitch rating to ShowDiceVeryNew and sets Needed to 3.
    ''' </summary>
    Public Sub ShowCol5WildPitch()
        glGame(glData.RTSGame).ReRollString_New = "WP:WP:Hold"
        Dim newdie As Integer = fGetPitcherWP()
        ShowDiceVeryNew(1, "AB", newdie, True)
        glGame(glData.RTSGame).Needed = 3
        DoEvents()
    End Sub

    ''' <summary>
    ''' Same setup as the wild-pitch roll, but the target passed to ShowDiceVeryNew is the season
    ''' Balk option.
    ''' </summary>
    Public Sub ShowCol5Balk()
        glGame(glData.RTSGame).ReRollString_New = "BK:BK:Hold"
        Dim newdie As Integer = glSeasonOptions.Balk
        ShowDiceVeryNew(1, "AB", newdie, True)
        glGame(glData.RTSGame).Needed = 3
        DoEvents()
    End Sub

    ''' <summary>
    ''' Same as ShowCol5Balk except that Needed is left unchanged.
    ''' </summary>
    Public Sub ShowStealBalk()
        glGame(glData.RTSGame).ReRollString_New = "BK:BK:Hold"
        Dim newdie As Integer = glSeasonOptions.Balk
        ShowDiceVeryNew(1, "AB", newdie, True)
        DoEvents()
    End Sub

    ''' <summary>
    ''' Passes 2 as the first argument along with the catcher passed-ball rating. It sets no label
    ''' string, so the earlier one stays, such as "PB:PB:Hold" from the code-42 branches.
    ''' </summary>
    Public Sub ShowCol5PassedBall()
        ShowDiceVeryNew(2, "AB", fGetCatcherPB(), True)
        glGame(glData.RTSGame).Needed = 3
        DoEvents()
    End Sub

    ''' <summary>
    ''' Pickoff setup: passes the pitcher hold rating as the target, with outcome labels
    ''' "Hold:Safe:PO".
    ''' </summary>
    Public Sub ShowCol5Pickoff()
        glGame(glData.RTSGame).ReRollString_New = "Hold:Safe:PO"
        ShowDiceVeryNew(1, "AB", fGetPitcherHold(), True)
        glGame(glData.RTSGame).Needed = 3
        DoEvents()
    End Sub


    ''' <summary>
    ''' Column 4 settles in one call from Dice(3): face 1 is a balk, 2 a passed ball, 3 a wild
    ''' pitch, and 4 to 6 caught stealing at 1. Each action runs before its chart page is shown.
    ''' </summary>
    Public Sub ReRoll_Col4()
        ShowColRerollTableNew(4)
        glGame(glData.RTSGame).pitch.NeedReRoll = 0
        Select Case glGame(glData.RTSGame).Dice.Dice(3)
            Case 1
                Balk()
                ShowChartBook("Column4", "C4ReRoll1", False, False)
            Case 2
                PassedBall()
                ShowChartBook("Column4", "C4ReRoll2", False, False)
            Case 3
                WildPitch()
                ShowChartBook("Column4", "C4ReRoll3", False, False)
            Case 4, 5, 6
                CaughtStealing(1)
                ShowChartBook("Column4", "C4ReRoll4", False, False)
        End Select
        CopyBaseAnim(False)
    End Sub

    Public Sub ReRoll_Col3()
        ShowColRerollTableNew(3)
        glGame(glData.RTSGame).pitch.NeedReRoll = 0
        ' With CB2014 set, the result is always caught stealing, whatever Dice(3) shows. Otherwise
        ' faces 1 and 2 give a wild pitch and any other face gives caught stealing.
        If glSeasonOptions.CB2014 Then
            CaughtStealing(1)
            ShowChartBook("Column3", "Col3RerollCS", False, False)
        Else
            Select Case glGame(glData.RTSGame).Dice.Dice(3)
                Case 1, 2
                    WildPitch()
                    ShowChartBook("Column3", "Col3RerollWP", False, False)
                    CopyBaseAnim(False)
                Case Else
                    CaughtStealing(1)
                    ShowChartBook("Column3", "Col3RerollCS", False, False)
            End Select
        End If
    End Sub


End Module
