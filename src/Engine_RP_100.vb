''' <summary>
''' Resolves one rare-play result: RP100 draws a roll, then runs the handler that matches the roll
''' and, for most rolls, the current out count. Every handler writes its outcome into the shared
''' play-by-play record (glGame(...).ThisPBP) and the pitch state, and shows chart-book entries as
''' it goes. Many handlers work in two passes. On a call where pitch.HaveReRolled is False, they set
''' up a re-roll through NeedReRoll or CBOption, ReRollTeam and ReRollString_New. The outcome is
''' decided only on a call where HaveReRolled is True, when NeedReRoll is reset to 0 and
''' SetFielderDie supplies the die compared against a rating. Values stored on the first pass, such
''' as ThisPBP.Fielder, must survive until the second.
''' </summary>
Module Engine_RP_100
    ''' <summary>
    ''' Picks the handler from the rare-play roll and the current out count. Neither the outer nor
    ''' the inner Select Case has a Case Else, so a roll outside 2 to 12, or an out count a branch
    ''' does not list, changes nothing here.
    ''' </summary>
    Sub RP100()

        ' The roll is kept in ThisPBP.RPR, so the play record shows which rare play occurred.
        glGame(glData.RTSGame).ThisPBP.RPR = glGame(glData.RTSGame).Dice.RarePlayRoll(0)

        Select Case glGame(glData.RTSGame).ThisPBP.RPR
            Case 2
                Rare_100_2_02()
            Case 3
                Rare_100_3_02()
            Case 4
                ' Rolls 4 and 6 test Outs < 2 rather than listing cases, so any count below two
                ' takes the first handler.
                If glGame(glData.RTSGame).Outs < 2 Then
                    Rare_100_4_01()
                Else
                    Rare_100_4_2()
                End If
            Case 5
                Select Case glGame(glData.RTSGame).Outs
                    Case 0, 1
                        Rare_100_5_01()
                    Case 2
                        Rare_100_5_2()
                End Select
            Case 6
                If glGame(glData.RTSGame).Outs < 2 Then
                    Rare_100_6_01()
                Else
                    Rare_100_6_2()
                End If
            Case 7
                Select Case glGame(glData.RTSGame).Outs
                    Case 0
                        Rare_100_7_0()
                    Case 1
                        Rare_100_7_1()
                    Case 2
                        Rare_100_7_2()
                End Select
            Case 8
                Rare_100_8_02()
            Case 9
                Select Case glGame(glData.RTSGame).Outs
                    Case 0, 1
                        Rare_100_9_01()
                    Case 2
                        Rare_100_9_2()
                End Select
            Case 10
                Select Case glGame(glData.RTSGame).Outs
                    Case 0
                        Rare_100_10_0()
                    Case 1
                        Rare_100_10_1()
                    Case 2
                        Rare_100_10_2()
                End Select
            Case 11
                Rare_100_11_02()
            Case 12
                Select Case glGame(glData.RTSGame).Outs
                    Case 0
                        Rare_100_12_0()
                    Case 1
                        rare_100_12_1()
                    Case 2
                        rare_100_12_2()
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Roll 2 covers three cases. In a domed park it only shows the dome chart entry. When
    ''' fOfficialEnd is True, it draws two internet dice, and a matching pair calls the game.
    ''' Otherwise it sets CalledDoubles. All three paths finish as a pitch with no action.
    ''' </summary>
    Sub Rare_100_2_02()

        Dim AllDie(1) As Integer

        If glGame(glData.RTSGame).Park.Dome = True Then
            ShowChartBook("RarePlay000", "020DOME", False, False)
        ElseIf fOfficialEnd() = True Then
            AllDie(0) = fGetInternetDie()
            AllDie(1) = fGetInternetDie()

            ' Only doubles call the game. A pair of 3 and 3 ends it, while 3 and 4 falls to the
            ' not-called branch.
            If AllDie(0) = AllDie(1) Then
                ShowChartBook("RarePlay100", "02Called", False, False)

                ' Called packs the batting side and the inning into one number. For example,
                ' inn_2020 = 7 with Bat = 1 gives 7 + 100 = 107, and with Bat = 0 it gives 7.
                glGA(glData.RTSGame).Called = glGA(glData.RTSGame).inn_2020 + glGame(glData.RTSGame).Bat * 100

                AddCalledLOB()
                glGA(glData.RTSGame).Over = True
            Else
                ShowChartBook("RarePlay100", "02NotCalled", False, False)

                ' CalledDoubles is set both when the doubles roll fails and when fOfficialEnd is
                ' False.
                glGame(glData.RTSGame).CalledDoubles = True
            End If
        Else
            ShowChartBook("RarePlay100", "02NotCalled", False, False)

            glGame(glData.RTSGame).CalledDoubles = True
        End If

        ' This runs after every branch, so the batter neither reaches base nor moves forward on
        ' this result.
        NoActionPitch()
        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
    End Sub
    Sub Rare_100_3_02()
        ' First pass: records the wild pitch and asks the side not batting for a re-roll. With Bat
        ' = 0, ReRollTeam is 1, and with Bat = 1 it is 0.
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay100", "03", False, False)

            Engine_Results.WildPitch()

            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
            glGame(glData.RTSGame).pitch.NeedReRoll = 7
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Def:Error:OUT"

            CopyBaseAnim(False)

            ShowChartBook("RarePlay100", "03R", False, False)
        End If

        ' Second pass: a fielder die above the defence rating of ThisPBP.Fielder(1), which the
        ' first pass set to 2, becomes a throwing error. Any other die, ties included, records an
        ' out on the runner.
        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0

            SetFielderDie(False)

            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then
                ShowChartBook("RarePlay100", "03H", False, False)

                glGame(glData.RTSGame).ThisPBP.ThrowError = True

                ' pitch.err is cleared for FinishPitch and then set again, so FinishPitch closes
                ' the pitch without an error and SetUpThrowError sees err as True.
                glGame(glData.RTSGame).pitch.err = False
                FinishPitch(True, False)
                glGame(glData.RTSGame).pitch.err = True

                SetUpThrowError()

                glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(1) = 2

                ' The runner on second races the arm of fielder 8, and only a strictly faster
                ' runner gets ThrowBaseResult 8. For example, speed 5 against arm 4 gives 8, and
                ' speed 4 against arm 4 gives 7.
                If fGetRunner(2).Speed > fGetFielderArm(8) Then
                    ShowChartBook("RarePlay100", "03S", False, False)

                    glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(2) = 8
                Else
                    ShowChartBook("RarePlay100", "03NS", False, False)

                    glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(2) = 7
                End If

                CopyBaseAnim(False)

                ErrorFinish(False)
            Else
                ShowChartBook("RarePlay100", "03NH", False, False)

                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
            End If
        End If
    End Sub
    ''' <summary>
    ''' With fewer than two outs, the strikeout is followed by a second out recorded on the play,
    ''' with Result 25.
    ''' </summary>
    Sub Rare_100_4_01()
        StrikeOut()

        ShowChartBook("RarePlay100", "040", False, False)

        glGame(glData.RTSGame).ThisPBP.Result = 25
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 1
    End Sub
    ''' <summary>
    ''' With two outs, the batter strikes out. The batter is also ejected, but only if the batting
    ''' team still has a pinch hitter. If the batter is in the pitcher's slot, the team must also
    ''' have a bullpen pitcher.
    ''' </summary>
    Sub Rare_100_4_2()

        ' BNum is the lineup entry for the batter up. It indexes BatStats for the ejection and for
        ' the roster ID that is passed to AddPBPEjection.
        Dim BNum As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)
        Dim PinchHittersLeft As Boolean = False

        If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot Then
            If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BullPenPitchers > 0 Then
                If fGetNoPinchHitters(glGame(glData.RTSGame).Bat) > 0 Then PinchHittersLeft = True
            End If
        Else
            If fGetNoPinchHitters(glGame(glData.RTSGame).Bat) > 0 Then PinchHittersLeft = True
        End If

        If PinchHittersLeft = True Then
            StrikeOut()

            ShowChartBook("RarePlay100", "042E", False, False)

            glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(BNum).Ejected = True
            ' A batter in the pitcher's slot is also the pitcher, so the pitching line of
            ' PitcherUp is marked ejected as well.
            If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot Then glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).Ejected = True

            AddPBPEjection(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(BNum).ID).ID, 0, glGame(glData.RTSGame).Bat)

            ' A substitute is required unless the ejected batter holds the DH slot. In that case
            ' NeedSub is explicitly set to False.
            If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp <> glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).DHSlot Then
                glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).NeedSub = True
            Else
                glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).NeedSub = False
            End If
        Else
            StrikeOut()

            ShowChartBook("RarePlay100", "042", False, False)
        End If
    End Sub
    ''' <summary>
    ''' The steal is recorded first, then fielder 8's arm is compared with the runner on first. Only
    ''' a strictly stronger arm records the out. A tie, such as arm 4 against speed 4, becomes a
    ''' throwing error by the catcher.
    ''' </summary>
    Sub Rare_100_5_01()
        Steal(1)

        ShowChartBook("RarePlay100", "050", False, False)

        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False

        If fGetFielderArm(8) > fGetRunner(1).Speed Then
            ShowChartBook("RarePlay100", "050H", False, False)

            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 3
        Else
            ShowChartBook("RarePlay100", "050NH", False, False)

            glGame(glData.RTSGame).ThisPBP.ThrowError = True

            ' FinishPitch runs with err False and err is set True afterwards, following the same
            ' order as the throwing error in Rare_100_3_02.
            glGame(glData.RTSGame).pitch.err = False
            FinishPitch(True, False)
            glGame(glData.RTSGame).pitch.err = True

            SetUpThrowError()

            glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(1) = 2

            glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(2) = 7

            ErrorFinish(False)
        End If
    End Sub
    Sub Rare_100_5_2()
        ShowChartBook("RarePlay100", "052", False, False)

        ' One internet die decides the outcome: an even value, such as 4, is a strikeout and an
        ' odd value, such as 3, is a walk.
        If fGetInternetDie() Mod 2 = 0 Then
            StrikeOut()

            ShowChartBook("RarePlay100", "052E", False, False)
        Else
            ShowChartBook("RarePlay100", "052O", False, False)

            BaseOnBalls(False)

            CopyBaseAnim(True)
        End If

    End Sub
    ''' <summary>
    ''' First pass: records an out at ThisPBP.Out(1) with Result 5 and fielder 1, then requests a
    ''' re-roll for the side not batting.
    ''' </summary>
    Sub Rare_100_6_01()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay100", "060New", False, False)

            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
            glGame(glData.RTSGame).pitch.NeedReRoll = 7
            glGame(glData.RTSGame).ThisPBP.Result = 5
            glGame(glData.RTSGame).ThisPBP.Out(1) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Def:DP:Safe"
        End If

        ' Second pass: a fielder die above fielder 1's defence rating adds a second out at Out(2),
        ' turning the play into a double play. Any other die leaves the single out from the first
        ' pass.
        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0

            SetFielderDie(False)

            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then
                ShowChartBook("RarePlay100", "060NewH", False, False)

                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 1
            Else
                ShowChartBook("RarePlay100", "060NewNH", False, False)
            End If
        End If
    End Sub
    Sub Rare_100_6_2()
        ' This is set before the pass check, so fielder 5 is in place on both calls.
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 5

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay100", "062", False, False)

            ' This pass requests a choice through CBOption rather than NeedReRoll. The choice is
            ' read back as pitch.OptionSelected on the second pass.
            glGame(glData.RTSGame).pitch.CBOption = 77
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)

            ' OptionSelected 1 puts the fielder die against the batter's speed. Any other value
            ' puts it against the runner on first. In either contest a strictly higher die records
            ' the out, and a tie gives a single.
            If glGame(glData.RTSGame).pitch.OptionSelected = 1 Then
                If glGame(glData.RTSGame).Dice.FielderDie > fGetBatterSpeed() Then
                    ShowChartBook("RarePlay100", "062BatterH", False, False)

                    glGame(glData.RTSGame).ThisPBP.Result = 6
                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                    glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                    glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                    glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                Else
                    ShowChartBook("RarePlay100", "062BatterNH", False, False)

                    Hit(1, 0)
                End If

                CopyBaseAnim(True)
            Else
                If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(1).Speed Then
                    ShowChartBook("RarePlay100", "062RunnerH", False, False)

                    glGame(glData.RTSGame).ThisPBP.Result = 6
                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                    glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                    glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                    glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                Else
                    ShowChartBook("RarePlay100", "062RunnerNH", False, False)

                    Hit(1, 0)
                End If

                CopyBaseAnim(True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The first pass names fielder 6 as the possible error fielder and copies it into ThisPBP. The
    ''' second pass decides by pitch.err as it stands on that call, not by a die drawn here. An
    ''' error advances runners one base, and no error records the out.
    ''' </summary>
    Sub Rare_100_7_0()
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay100", "070", False, False)

            glGame(glData.RTSGame).pitch.ErrorFielder = 6
            glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
            glGame(glData.RTSGame).pitch.NeedReRoll = 2
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        End If

        ' Fielder(2) is assigned only on the first pass, so this branch relies on ThisPBP keeping
        ' it between calls.
        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0

            If glGame(glData.RTSGame).pitch.err = True Then
                ShowChartBook("RarePlay100", "070E", False, False)

                glGame(glData.RTSGame).ThisPBP.Result = 11

                Engine_Chartbook_Results.AdvanceRunnersChartBook(1)

                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            Else
                ShowChartBook("RarePlay100", "070NE", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 6
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            End If

            CopyBaseAnim(True)
        End If
    End Sub
    ''' <summary>
    ''' Same two-pass flow as Rare_100_7_0, with the fielder roles swapped: fielder 6 is the primary
    ''' and fielder 4 is both the error fielder and Fielder(2).
    ''' </summary>
    Sub Rare_100_7_1()
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay100", "071", False, False)

            glGame(glData.RTSGame).pitch.ErrorFielder = 4
            glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
            glGame(glData.RTSGame).pitch.NeedReRoll = 2
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0

            If glGame(glData.RTSGame).pitch.err = True Then
                ShowChartBook("RarePlay100", "071E", False, False)

                glGame(glData.RTSGame).ThisPBP.Result = 11

                Engine_Chartbook_Results.AdvanceRunnersChartBook(1)

                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            Else
                ShowChartBook("RarePlay100", "071NE", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 6
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            End If

            CopyBaseAnim(True)
        End If
    End Sub
    ''' <summary>
    ''' The die is compared with the defence of Fielder(2), which only the first pass sets to 4. A
    ''' higher die records the out. Any other die, ties included, charges an error to fielder 5 and
    ''' advances runners one base.
    ''' </summary>
    Sub Rare_100_7_2()
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 5

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay100", "072", False, False)

            glGame(glData.RTSGame).pitch.NeedReRoll = 8
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Def:OUT:Safe"
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0

            SetFielderDie(False)

            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(2)) Then
                ShowChartBook("RarePlay100", "072H", False, False)

                glGame(glData.RTSGame).ThisPBP.Result = 6
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            Else
                ShowChartBook("RarePlay100", "072NH", False, False)

                glGame(glData.RTSGame).ThisPBP.Result = 11

                ' err is set before AdvanceRunnersChartBook is called, and the error fielder is
                ' recorded after it.
                glGame(glData.RTSGame).pitch.err = True
                Engine_Chartbook_Results.AdvanceRunnersChartBook(1)

                glGame(glData.RTSGame).pitch.ErrorFielder = 5
                glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder

                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            End If

            CopyBaseAnim(True)
        End If
    End Sub
    ''' <summary>
    ''' The fielder is picked from the digit string "798" by out count. Outs 0 gives 7, outs 1 gives
    ''' 9 and outs 2 gives 8. Because the index is 1 + Outs, an out count outside 0 to 2 would not
    ''' pick one of these digits.
    ''' </summary>
    Sub Rare_100_8_02()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then

            glGame(glData.RTSGame).ThisPBP.Fielder(1) = CInt(Val(Mid("798", 1 + glGame(glData.RTSGame).Outs, 1)))
            glComm.DirF = UCase(fGetFieldPos(glGame(glData.RTSGame).ThisPBP.Fielder(1)))

            ShowChartBook("RarePlay100", "08", False, False)

            glGame(glData.RTSGame).pitch.CBOption = 15
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0

            SetFielderDie(False)
            ' A die strictly above the runner's speed gives a double with the runner out, and any
            ' other die gives Hit(2, 1). BaseResult(0) is set to 7 in both cases.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(1).Speed Then
                ShowChartBook("RarePlay100", "08H", False, False)

                Hit(2, 0)
                CopyBaseAnim(True)

                ' These out fields are written after Hit and CopyBaseAnim, so within this routine
                ' they are the final values for the play.
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 4
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 7
            Else
                ShowChartBook("RarePlay100", "08NH", False, False)

                Hit(2, 1)

                CopyBaseAnim(True)

                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 7
            End If
        End If
    End Sub
    ''' <summary>
    ''' A single is recorded first, then an out on ThisPBP.Out(1) is written over it. The values
    ''' written last stand for this routine.
    ''' </summary>
    Sub Rare_100_9_01()
        ShowChartBook("RarePlay100", "090", False, False)

        Hit(1, 0)
        CopyBaseAnim(True)
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4
        glGame(glData.RTSGame).ThisPBP.Out(1) = 1
        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
    End Sub
    Sub Rare_100_9_2()
        ShowChartBook("RarePlay100", "092", False, False)

        Hit(1, 0)
        CopyBaseAnim(True)
    End Sub
    ''' <summary>
    ''' One internet die decides the outcome: an odd value, such as 5, is a successful steal. An
    ''' even value, such as 2, is built by hand as a failed steal with Result 17, NoSteal 1 and the
    ''' out placed in Out(4).
    ''' </summary>
    Sub Rare_100_10_0()
        ShowChartBook("RarePlay100", "100", False, False)

        Dim Die As Integer = fGetInternetDie()

        If Die Mod 2 = 1 Then
            ShowChartBook("RarePlay100", "100H", False, False)

            Steal(1)

            glGame(glData.RTSGame).ThisPBP.BFPBatter = False
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
        Else
            ShowChartBook("RarePlay100", "100NH", False, False)

            glGame(glData.RTSGame).ThisPBP.Steal = True
            glGame(glData.RTSGame).ThisPBP.Result = 17

            glGame(glData.RTSGame).ThisPBP.NoSteal = 1

            ' Out(1) and Out(2) are cleared explicitly so that only Out(4) carries the out.
            glGame(glData.RTSGame).ThisPBP.Out(1) = 0
            glGame(glData.RTSGame).ThisPBP.Out(2) = 0

            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
            glGame(glData.RTSGame).ThisPBP.Fielder(3) = 6
            glGame(glData.RTSGame).ThisPBP.Fielder(4) = 3

            glGame(glData.RTSGame).ThisPBP.Out(4) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2

            glGame(glData.RTSGame).ThisPBP.BFPBatter = False
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
        End If
    End Sub
    ''' <summary>
    ''' Second pass: a fielder die strictly above the pitcher's hold rating is a balk. Any other
    ''' die, such as 3 against a hold of 3, is a pickoff from fielder 1 to fielder 3.
    ''' </summary>
    Sub Rare_100_10_1()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay100", "101", False, False)

            glGame(glData.RTSGame).pitch.NeedReRoll = 40
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Hold:Balk:PO"
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)

            If glGame(glData.RTSGame).Dice.FielderDie > fGetPitcherHold() Then
                ShowChartBook("RarePlay100", "101H", False, False)

                Balk()
            Else
                ShowChartBook("RarePlay100", "101NH", False, False)

                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
                Pickoff(1)
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
            End If
        End If
    End Sub
    ''' <summary>
    ''' Second pass: the die is compared with the defence of fielder 2, passed as a literal 2 and
    ''' matching the Fielder(1) set on the first pass. A higher die is a pitch with no action, and a
    ''' lower or equal die is a pickoff by the catcher.
    ''' </summary>
    Sub Rare_100_10_2()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay100", "102", False, False)

            glGame(glData.RTSGame).pitch.NeedReRoll = 7
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Def:Safe:PO"
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)

            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(2) Then
                ShowChartBook("RarePlay100", "102H", False, False)

                NoActionPitch()

                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
            Else
                ShowChartBook("RarePlay100", "102NH", False, False)

                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                Pickoff(1)
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
            End If
        End If
    End Sub
    ''' <summary>
    ''' The chart keys are built from the out count. For example, outs 1 gives "111", then "111H" or
    ''' "111NH". Format with an empty pattern turns Outs into its plain digits.
    ''' </summary>
    Sub Rare_100_11_02()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay100", "11" & Format(glGame(glData.RTSGame).Outs, ""), False, False)

            ' At most one home-field chart is added, and the home check takes precedence over the
            ' visitor check.
            If fHomePlus() = True Then
                ShowChartBook("RarePlayHFA", "DefHPlus", False, False)
            ElseIf fVisitorPlus() = True Then
                ShowChartBook("RarePlayHFA", "DefVPlus", False, False)
            End If

            glGame(glData.RTSGame).pitch.NeedReRoll = 7
            ' The fielder comes from the string "654" by out count. Outs 0 gives 6, outs 1 gives 5
            ' and outs 2 gives 4.
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = CInt(Val(Mid("654", 1 + glGame(glData.RTSGame).Outs, 1)))
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Def:Out:---"
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)

            ' A die above that fielder's defence records an out, either a foul out at 0 or 2 outs
            ' or a pop out at 1 out. Otherwise the pitch has no action.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then
                ShowChartBook("RarePlay100", "11" & Format(glGame(glData.RTSGame).Outs, "") & "H", False, False)

                Select Case glGame(glData.RTSGame).Outs
                    Case 0, 2
                        FoulOut()
                    Case 1
                        PopOut()
                End Select
            Else
                ShowChartBook("RarePlay100", "11" & Format(glGame(glData.RTSGame).Outs, "") & "NH", False, False)

                NoActionPitch()

                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
            End If

        End If
    End Sub
    ''' <summary>
    ''' One internet die decides the outcome: an odd value, such as 1, is a pitch with no action,
    ''' and an even value, such as 6, is a strikeout.
    ''' </summary>
    Sub Rare_100_12_0()
        ShowChartBook("RarePlay100", "120", False, False)

        Dim Die As Integer = fGetInternetDie()
        If Die Mod 2 = 1 Then
            ShowChartBook("RarePlay100", "120O", False, False)

            NoActionPitch()

            glGame(glData.RTSGame).ThisPBP.BFPBatter = False
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
        Else
            StrikeOut()

            ShowChartBook("RarePlay100", "120E", False, False)
        End If
    End Sub
    ''' <summary>
    ''' This handler does not set ReRollString_New. On the second pass, SetFielderDie is called with
    ''' True and the home-run table is shown before the die is judged.
    ''' </summary>
    Sub rare_100_12_1()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay100", "121", False, False)

            glGame(glData.RTSGame).pitch.NeedReRoll = 15
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            SetFielderDie(True)
            ShowHRTableNew()
            glGame(glData.RTSGame).pitch.NeedReRoll = 0

            Dim HR As Boolean = False

            ' The home-run threshold depends on which side fHome or fVisitor favours. For home,
            ' the die must exceed 5. For visitor, it must exceed 1. Otherwise the die must be
            ' even. For example, a die of 3 is no home run under the home rule, a home run under
            ' the visitor rule and no home run under the even rule.
            If fHome() = True Then
                HR = (glGame(glData.RTSGame).Dice.FielderDie > 5)
            ElseIf fVisitor() = True Then
                HR = (glGame(glData.RTSGame).Dice.FielderDie > 1)
            Else
                HR = (glGame(glData.RTSGame).Dice.FielderDie Mod 2 = 0)
            End If

            If HR = False Then
                ShowChartBook("RarePlay100", "121O", False, False)

                NoActionPitch()

                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
            Else
                ShowChartBook("RarePlay100", "121E", False, False)

                Hit(4, 0)
                CopyBaseAnim(True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' With two outs, roll 12 is always recorded as Hit(2, 1), with no die or re-roll.
    ''' </summary>
    Sub rare_100_12_2()
        ShowChartBook("RarePlay100", "122", False, False)

        Hit(2, 1)
        CopyBaseAnim(True)
    End Sub

End Module
