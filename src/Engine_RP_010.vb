''' <summary>
''' Resolves one rare-play outcome. RP010 reads the first rare-play roll and the outs count, then
''' hands off to one handler for each roll and outs case. Each handler shows a chart-book entry,
''' writes the play into the shared ThisPBP record (fielders, outs, base results, result code) and
''' calls shared routines such as Hit, FlyOut or NoActionPitch, usually ending with CopyBaseAnim.
''' Many handlers run in two passes over repeated calls. While pitch.HaveReRolled is false they show
''' the prompt and set NeedReRoll, ReRollTeam and the re-roll string; once it is true they clear
''' NeedReRoll, roll the fielder die and compare it with a rating. All state lives in the glGame
''' entry selected by glData.RTSGame.
''' </summary>
Module Engine_RP_010
    ''' <summary>
    ''' A roll outside 2 to 12 matches no case and does nothing. Where outs are matched with Select
    ''' Case, an outs value other than 0, 1 or 2 also does nothing, while the cases that test Outs
    ''' &lt; 2 send any value of 2 or more to the two-out handler.
    ''' </summary>
    Public Sub RP010()
        ' Slot 0 of the rare-play roll is kept on ThisPBP.RPR, and the branch below reads that
        ' copy rather than the dice.
        glGame(glData.RTSGame).ThisPBP.RPR = glGame(glData.RTSGame).Dice.RarePlayRoll(0)
        Select Case glGame(glData.RTSGame).ThisPBP.RPR
            Case 2
                Rare_010_2_02()
            Case 3
                If glGame(glData.RTSGame).Outs < 2 Then
                    Rare_010_3_01()
                Else
                    Rare_010_3_2()
                End If
            Case 4
                Select Case glGame(glData.RTSGame).Outs
                    Case 0, 1
                        Rare_010_4_01()
                    Case 2
                        Rare_010_4_2()
                End Select
            Case 5
                Select Case glGame(glData.RTSGame).Outs
                    Case 0, 1
                        Rare_010_5_01()
                    Case 2
                        Rare_010_5_2()
                End Select
            Case 6
                If glGame(glData.RTSGame).Outs < 2 Then
                    Rare_010_6_01()
                Else
                    Rare_010_6_2()
                End If
            Case 7
                Select Case glGame(glData.RTSGame).Outs
                    Case 0, 1
                        Rare_010_7_01()
                    Case 2
                        Rare_010_7_2()
                End Select
            Case 8
                If glGame(glData.RTSGame).Outs < 2 Then
                    Rare_010_8_01()
                Else
                    Rare_010_8_2()
                End If
            Case 9
                Select Case glGame(glData.RTSGame).Outs
                    Case 0
                        Rare_010_9_0()
                    Case 1
                        rare_010_9_1()
                    Case 2
                        Rare_010_9_2()
                End Select
            Case 10
                ' Roll 10 uses one handler for every outs count; the handler does not look at
                ' Outs.
                Rare_010_10_02()
            Case 11
                Select Case glGame(glData.RTSGame).Outs
                    Case 0
                        rare_010_11_0()
                    Case 1
                        Rare_010_11_1()
                    Case 2
                        rare_010_11_2()
                End Select
            Case 12
                Select Case glGame(glData.RTSGame).Outs
                    Case 0
                        'Chart book modified to handle this new way.
                        Rare_010_12_0_New()
                    Case 1
                        'Chart book modified to handle this new way.
                        rare_010_12_1_New()
                    Case 2
                        Rare_000_12_2()
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' In a dome every outs value shows the same "020DOME" entry and leaves Wind unchanged. Outside
    ''' a dome the outs pick both the entry and the Wind value: 0 gives -1, 1 gives 1 and 2 gives
    ''' -2.
    ''' </summary>
    Sub Rare_010_2_02()
        Select Case glGame(glData.RTSGame).Outs
            Case 0
                If glGame(glData.RTSGame).Park.Dome Then
                    ShowChartBook("RarePlay010", "020DOME")
                Else
                    ShowChartBook("RarePlay010", "020")
                    glGame(glData.RTSGame).Wind = -1
                End If
            Case 1
                If glGame(glData.RTSGame).Park.Dome Then
                    ShowChartBook("RarePlay010", "020DOME")
                Else
                    ShowChartBook("RarePlay010", "021")
                    glGame(glData.RTSGame).Wind = 1
                End If
            Case 2
                If glGame(glData.RTSGame).Park.Dome Then
                    ShowChartBook("RarePlay010", "020DOME")
                Else
                    ShowChartBook("RarePlay010", "022")
                    glGame(glData.RTSGame).Wind = -2
                End If
        End Select
        ' Whatever was shown, and even for an outs value outside 0..2 that skipped every chart,
        ' the pitch ends with no action and the batter flags are cleared after NoActionPitch.
        NoActionPitch()
        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
    End Sub

    ''' <summary>
    ''' Compares the speed of the runner on second with the pitcher's hold. Only a strictly greater
    ''' speed steals, so a tie is caught stealing; for example, speed 3 against hold 3 goes to
    ''' "030CS". Only the steal branch refreshes the base animation.
    ''' </summary>
    Sub Rare_010_3_01()
        If fGetRunner(2).Speed > fGetPitcherHold() Then
            ShowChartBook("RarePlay010", "030S")
            Steal(2)
            glGame(glData.RTSGame).ThisPBP.BFPBatter = False
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
            CopyBaseAnim(True)
        Else
            ShowChartBook("RarePlay010", "030CS")
            CaughtStealing(2)
            glGame(glData.RTSGame).ThisPBP.BFPBatter = False
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
        End If
    End Sub

    ''' <summary>
    ''' First pass shows "032", adds a home-field entry when fHomePlus or fVisitorPlus holds
    ''' (fHomePlus is checked first), names fielder 3 and asks the defense (1 - Bat) for re-roll 7.
    ''' </summary>
    Sub Rare_010_3_2()
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            ShowChartBook("RarePlay010", "032")
            If fHomePlus() Then
                ShowChartBook("RarePlayHFA", "DefHPlus")
            ElseIf fVisitorPlus() Then
                ShowChartBook("RarePlayHFA", "DefVPlus")
            End If
            ' The re-roll string is set together with NeedReRoll and ReRollTeam; the second pass
            ' sets NeedReRoll back to 0 before resolving.
            glGame(glData.RTSGame).ReRollString_New = "Def:OUT:---"
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3
            glGame(glData.RTSGame).pitch.NeedReRoll = 7
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        End If
        ' This is a separate If rather than an Else. The first block does not set HaveReRolled, so
        ' one call runs at most one pass unless a routine it calls changes that flag.
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie()
            ' A fielder die strictly above fielder 3's defense gives FoulOut. A tie or lower ends
            ' the pitch with no action and clears the batter flags.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(3) Then
                ShowChartBook("RarePlay010", "032H")
                FoulOut()
            Else
                ShowChartBook("RarePlay010", "032NH")
                NoActionPitch()
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fielder(1) = 9 - Outs, so no outs names fielder 9 and one out names fielder 8. glComm.DirF
    ''' holds that fielder's position name in upper case for the chart entry.
    ''' </summary>
    Sub Rare_010_4_01()
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9 - glGame(glData.RTSGame).Outs
            glComm.DirF = UCase(fGetFieldPos(glGame(glData.RTSGame).ThisPBP.Fielder(1)))
            ShowChartBook("RarePlay010", "040")
            ' This pass sets CBOption 16 and no NeedReRoll, so the second pass depends on
            ' HaveReRolled being set by other code.
            glGame(glData.RTSGame).pitch.CBOption = 16
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie()
            ' A die above fielder 2's defense gives Hit(1,1). Otherwise Hit(1,0) is recorded with
            ' fielder 2 taking an out at Out(2) and BaseResult(2) = 4. Both outcomes set
            ' BaseResult(0) = 6.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(2) Then
                ShowChartBook("RarePlay010", "040H")
                Hit(1, 1)
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 6
            Else
                ShowChartBook("RarePlay010", "040NH")
                Hit(1, 0)
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 4
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 6
            End If
            CopyBaseAnim(True)
        End If
    End Sub

    ''' <summary>
    ''' Up to three passes, keyed on HaveReRolled and HaveDoubleReRolled. When fDoubleWins holds,
    ''' the first pass records Hit(1,1) and jumps past the re-roll setup to CopyBaseAnim, so no
    ''' re-roll is requested.
    ''' </summary>
    Sub Rare_010_4_2()
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            'Game winning situation
            If fDoubleWins() Then
                ShowChartBook("RarePlay010", "042GW")
                Hit(1, 1)
                GoTo SkipDoubleGWHit
            End If

            ' Fielder 7 is both the play fielder and pitch.ErrorFielder. Hit(2,0) is recorded
            ' before the defense gets re-roll 2.
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7
            glGame(glData.RTSGame).pitch.ErrorFielder = 7
            ShowChartBook("RarePlay010", "042")

            Hit(2, 0)
            glGame(glData.RTSGame).pitch.NeedReRoll = 2
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        SkipDoubleGWHit:
            CopyBaseAnim(True)
            'Error / Hit Look team
        End If
        ' The second pass branches on pitch.err, which this handler does not set on the first
        ' pass. With err set it shows two entries and asks the defense for a second re-roll, 21,
        ' tested later against fielder 7's arm. Without it, fielders 4, 5 and 6 are recorded with
        ' Out(4) = 1 and BaseResult(0) = 2.
        If glGame(glData.RTSGame).pitch.HaveReRolled And Not glGame(glData.RTSGame).pitch.HaveDoubleReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).pitch.err Then
                ShowChartBook("RarePlay010", "042H")
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 7
                ShowChartBook("RarePlay010", "042HX")
                glGame(glData.RTSGame).pitch.NeedReRoll = 21
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                glGame(glData.RTSGame).ReRollString_New = "Arm:RUN:OUT"
            Else
                ShowChartBook("RarePlay010", "042NH")
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                glGame(glData.RTSGame).ThisPBP.Fielder(3) = 5
                glGame(glData.RTSGame).ThisPBP.Fielder(4) = 6
                glGame(glData.RTSGame).ThisPBP.Out(4) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 2
            End If
            CopyBaseAnim(True)
        End If
        ' Third pass: a fielder die strictly above fielder 7's arm takes "042H2"; a tie or lower
        ' takes "042NH2".
        If glGame(glData.RTSGame).pitch.HaveDoubleReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie()
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderArm(7) Then
                ShowChartBook("RarePlay010", "042H2")
                glGame(glData.RTSGame).ThisPBP.ThrowError = True
                ' pitch.err is cleared only around FinishPitch(True) and set back before
                ' SetUpThrowError. As a result FinishPitch sees err as False, while the
                ' throw-error setup and ErrorFinish see it as True.
                glGame(glData.RTSGame).pitch.err = False
                FinishPitch(True)
                glGame(glData.RTSGame).pitch.err = True
                SetUpThrowError()
                ' ThrowErrorFielder(1) copies Fielder(1) as the first pass left it, which is 7.
                glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(1) = glGame(glData.RTSGame).ThisPBP.Fielder(1)
                glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(3) = 8
                CopyBaseAnim(True)
                ErrorFinish()
            Else
                ShowChartBook("RarePlay010", "042NH2")
                glGame(glData.RTSGame).ThisPBP.ThrowError = True
                glGame(glData.RTSGame).pitch.err = False
                FinishPitch(True)
                glGame(glData.RTSGame).pitch.err = True
                SetUpThrowError()
                ' This copy is taken before Fielder(1) is written again for the 7-6-2 chain. The
                ' out goes to Out(3) with ThrowBaseResult(3) = 4, and ErrorFinish receives True
                ' here, unlike in the other branch.
                glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(1) = glGame(glData.RTSGame).ThisPBP.Fielder(1)
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                glGame(glData.RTSGame).ThisPBP.Fielder(3) = 2
                glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(3) = 4
                CopyBaseAnim(True)
                ErrorFinish(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' In VB, Not binds looser than =, so the test is Not (Def(6) = 1). Any rating other than 1 at
    ''' fielder 6 gives a single with BaseResult(2) = 0. A rating of exactly 1 records fielders 6
    ''' then 3 with Out(2) = 1 and Result 6, then checks fielder 3.
    ''' </summary>
    Sub Rare_010_5_01()
        If Not fGetFielderDef(6) = 1 Then
            ShowChartBook("RarePlay010", "050")
            Hit(1, 0)
            glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 0
            CopyBaseAnim(True)
        Else
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            glGame(glData.RTSGame).ThisPBP.Result = 6
            ' A fielder 3 defense below 3 (for example 2) adds a second out through fielder 5,
            ' with BaseResult(2) = 3. A rating of 3 or higher becomes a throwing error charged to
            ' fielder 3.
            If fGetFielderDef(3) < 3 Then
                ShowChartBook("RarePlay010", "050NE")
                glGame(glData.RTSGame).ThisPBP.Fielder(3) = 5
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 3
                glGame(glData.RTSGame).ThisPBP.Out(3) = 1
            Else
                ShowChartBook("RarePlay010", "050E")

                glGame(glData.RTSGame).ThisPBP.ThrowError = True
                ' Uses the same err toggle around FinishPitch(True) as the two-out roll-4 handler.
                ' Here ThrowErrorFielder(1) is set before SetUpThrowError, and ErrorFinish runs
                ' before CopyBaseAnim.
                glGame(glData.RTSGame).pitch.err = False
                FinishPitch(True)
                glGame(glData.RTSGame).pitch.err = True
                glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(1) = 3
                SetUpThrowError()
                glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(2) = 8
                ErrorFinish()
                CopyBaseAnim(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' First pass records a wild pitch and gives re-roll 5 to the batting team (ReRollTeam = Bat,
    ''' not 1 - Bat).
    ''' </summary>
    Sub Rare_010_5_2()
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            ShowChartBook("RarePlay010", "052")
            WildPitch()
            glGame(glData.RTSGame).pitch.NeedReRoll = 5
            glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Speed:OUT:RUN"
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie()
            glGame(glData.RTSGame).ThisPBP.BFPBatter = False
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
            ' The die must beat the runner's speed. For example, with speed 3 a die of 4 takes
            ' "052H" and records the runner out through fielders 2 and 1, while a die of 3 ties
            ' and sets BaseResult(2) = 8. The batter flags are cleared before the branch in both
            ' outcomes.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(2).Speed Then
                ShowChartBook("RarePlay010", "052H")
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 4
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 1
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            Else
                ShowChartBook("RarePlay010", "052NH")
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8
            End If
            CopyBaseAnim(True)
        End If
    End Sub

    ''' <summary>
    ''' The outs pick the chart entry (0 gives "060", otherwise "061") and the fielder: 8 + Outs
    ''' gives fielder 8 with no outs and fielder 9 with one out.
    ''' </summary>
    Sub Rare_010_6_01()
        If glGame(glData.RTSGame).Outs = 0 Then
            ShowChartBook("RarePlay010", "060")
        Else
            ShowChartBook("RarePlay010", "061")
        End If
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8 + glGame(glData.RTSGame).Outs
        FlyOut()
        ' All three rare-play roll slots are set to 0 after FlyOut and before ThirdBaseCoach, so
        ' ThirdBaseCoach runs with every slot at 0.
        glGame(glData.RTSGame).Dice.RarePlayRoll(0) = 0
        glGame(glData.RTSGame).Dice.RarePlayRoll(1) = 0
        glGame(glData.RTSGame).Dice.RarePlayRoll(2) = 0
        ThirdBaseCoach()
    End Sub

    ''' <summary>
    ''' Names fielder 6 with Misc "FNS6" unless fielder 4's defense is strictly lower, in which case
    ''' it names fielder 4 with "FNS4"; a tie stays with 6. Hit(1,0) is recorded at once and the
    ''' defense gets re-roll 7.
    ''' </summary>
    Sub Rare_010_6_2()
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6
            glComm.Misc = "FNS6"
            If fGetFielderDef(4) < fGetFielderDef(6) Then
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4
                glComm.Misc = "FNS4"
            End If
            ShowChartBook("RarePlay010", "062")
            Hit(1, 0)
            glGame(glData.RTSGame).pitch.NeedReRoll = 7
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Def:Hold:Score"
            CopyBaseAnim(True)
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie()
            ' Resolution reads the defense of whichever fielder the first pass stored in
            ' Fielder(1), so that value must survive between calls. Example: Def(4) = 2 and Def(6)
            ' = 4 picks fielder 4. A die of 3 then beats 2 and shows "062H" with the single
            ' unchanged, while a die of 2 sets BaseResult(2) = 8.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then
                ShowChartBook("RarePlay010", "062H")
            Else
                ShowChartBook("RarePlay010", "062NH")
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8
            End If
            CopyBaseAnim(True)
        End If
    End Sub

    ''' <summary>
    ''' First pass only names fielder 6, sets Result 6 and sets CBOption 78. Like the one-out roll-4
    ''' handler, it requests no re-roll itself.
    ''' </summary>
    Sub Rare_010_7_01()
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6
            glGame(glData.RTSGame).ThisPBP.Result = 6
            ShowChartBook("RarePlay010", "070")
            glGame(glData.RTSGame).pitch.CBOption = 78
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie()
            ' Both outcomes set BaseResult(0) = 5. A die above fielder 6's defense keeps Result 6
            ' and adds an out through fielder 5 at Out(2). Otherwise the runner gets BaseResult(2)
            ' = 7 and Result becomes 18.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(6) Then
                ShowChartBook("RarePlay010", "070H")
                glGame(glData.RTSGame).ThisPBP.Result = 6
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 3
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            Else
                ShowChartBook("RarePlay010", "070NH")
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                glGame(glData.RTSGame).ThisPBP.Result = 18
            End If
            CopyBaseAnim(True)
        End If
    End Sub

    ''' <summary>
    ''' NeedReRoll 5 is set before Hit(1,0) and CopyBaseAnim, and the batting team gets the re-roll,
    ''' as in the two-out roll-5 handler.
    ''' </summary>
    Sub Rare_010_7_2()
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            ShowChartBook("RarePlay010", "072")
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
            glGame(glData.RTSGame).ThisPBP.Fielder(3) = 2
            glGame(glData.RTSGame).pitch.NeedReRoll = 5
            Hit(1, 0)
            CopyBaseAnim(True)
            glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Speed:OUT:RUN"
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie()
            ' A die above the runner's speed sets Out(3) = 1 and BaseResult(2) = 4 on the chain of
            ' fielders 4, 3 and 2 named in the first pass. A tie or lower gives BaseResult(2) = 8.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(2).Speed Then
                ShowChartBook("RarePlay010", "072H")
                glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 4
            Else
                ShowChartBook("RarePlay010", "072NH")
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8
            End If
            CopyBaseAnim(True)
        End If
    End Sub

    ''' <summary>
    ''' Single pass with no re-roll. Fielder(1) = 9 - Outs (9 with no outs, 8 with one), then
    ''' Hit(1,0) with fielder 2 taking an out at Out(2), the same record as the no-hit outcome of
    ''' the one-out roll-4 handler.
    ''' </summary>
    Sub Rare_010_8_01()
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9 - glGame(glData.RTSGame).Outs
        If glGame(glData.RTSGame).Outs = 0 Then
            ShowChartBook("RarePlay010", "080")
        Else
            ShowChartBook("RarePlay010", "081")
        End If
        Hit(1, 0)
        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
        glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 4
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 6
        CopyBaseAnim(True)
    End Sub

    ''' <summary>
    ''' Reached with two or more outs, so at two outs Fielder(1) is 7. Records Hit(1,1) with the out
    ''' at Out(3) through fielders 2 and 4, and BaseResult(0) = 2.
    ''' </summary>
    Sub Rare_010_8_2()
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9 - glGame(glData.RTSGame).Outs
        ShowChartBook("RarePlay010", "082")
        Hit(1, 1)
        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
        glGame(glData.RTSGame).ThisPBP.Fielder(3) = 4
        glGame(glData.RTSGame).ThisPBP.Out(3) = 1
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 2
        CopyBaseAnim(True)
    End Sub

    ''' <summary>
    ''' First pass records a fly to fielder 8 with BaseResult(2) = 7, sets CBOption 17 and calls
    ''' HoldOrHome; it sets no NeedReRoll.
    ''' </summary>
    Sub Rare_010_9_0()
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            ShowChartBook("RarePlay010", "090")
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
            FlyOut()
            glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
            CopyBaseAnim(True)
            glGame(glData.RTSGame).pitch.CBOption = 17
            HoldOrHome()
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie()
            ' A die above the runner's speed records an out at Out(3) through fielders 4 and 2
            ' with BaseResult(2) = 4. Otherwise BaseResult(2) = 8.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(2).Speed Then
                ShowChartBook("RarePlay010", "090H")
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                glGame(glData.RTSGame).ThisPBP.Fielder(3) = 2
                glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 4
            Else
                ShowChartBook("RarePlay010", "090NH")
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8
            End If
            CopyBaseAnim(True)
        End If
    End Sub

    ''' <summary>
    ''' With fDoubleWins true, the first pass records Hit(2,0) and jumps to CopyBaseAnim without
    ''' requesting a re-roll. Otherwise fielders 8 and 4 are named and the defense gets re-roll 8.
    ''' The label is local to this Sub, so the same name in the two-out handler does not clash.
    ''' </summary>
    Sub rare_010_9_1()
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            'Game winning situation
            If fDoubleWins() Then
                ShowChartBook("RarePlay010", "091GW")
                Hit(2, 0)
                GoTo SkipSingleGWHit
            End If

            ShowChartBook("RarePlay010", "091")
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
            glGame(glData.RTSGame).pitch.NeedReRoll = 8
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Def:OUT:RUN"
        SkipSingleGWHit:
            CopyBaseAnim(True)
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie()
            ' Fielder 4's defense decides. A die above it gives Hit(3,0) with Out(3) through
            ' fielder 2 and BaseResult(0) = 4; a tie or lower gives Hit(4,0).
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(4) Then
                ShowChartBook("RarePlay010", "091H")
                Hit(3, 0)
                glGame(glData.RTSGame).ThisPBP.Fielder(3) = 2
                glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 4
            Else
                ShowChartBook("RarePlay010", "091NH")
                Hit(4, 0)
            End If
            CopyBaseAnim(True)
        End If
    End Sub

    ''' <summary>
    ''' Follows the one-out handler step for step and shows the same "091GW" entry in the
    ''' game-winning case, but names fielder 6 and tests fielder 6's defense.
    ''' </summary>
    Sub Rare_010_9_2()
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            'Game winning situation
            If fDoubleWins() Then
                ShowChartBook("RarePlay010", "091GW")
                Hit(2, 0)
                GoTo SkipSingleGWHit
            End If

            ShowChartBook("RarePlay010", "092")
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
            glGame(glData.RTSGame).pitch.NeedReRoll = 8
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Def:OUT:RUN"
        SkipSingleGWHit:
            CopyBaseAnim(True)
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie()
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(6) Then
                ShowChartBook("RarePlay010", "092H")
                Hit(3, 0)
                glGame(glData.RTSGame).ThisPBP.Fielder(3) = 2
                glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 4
            Else
                ShowChartBook("RarePlay010", "092NH")
                Hit(4, 0)
            End If
            CopyBaseAnim(True)
        End If
    End Sub

    ''' <summary>
    ''' Both paths show "10" first, then the parity of fGetInternetDie decides. An odd die (for
    ''' example 3, since 3 Mod 2 = 1) is a pickoff at second from fielder 1 to fielder 4. An even
    ''' die (for example 4) charges an error to fielder 1.
    ''' </summary>
    Sub Rare_010_10_02()
        ShowChartBook("RarePlay010", "10")
        Dim PitchOut% = fGetInternetDie()
        If PitchOut Mod 2 = 1 Then
            ShowChartBook("RarePlay010", "10O")
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
            Pickoff(2)
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
            glGame(glData.RTSGame).ThisPBP.BFPBatter = False
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
        Else
            ShowChartBook("RarePlay010", "10E")
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
            ' The error fielder is stored on both pitch and ThisPBP. Result 11 and err = True mark
            ' the error, and the runner on second gets BaseResult(2) = 7.
            glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
            glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
            glGame(glData.RTSGame).ThisPBP.Result = 11
            glGame(glData.RTSGame).pitch.err = True
            glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
            glGame(glData.RTSGame).ThisPBP.BFPBatter = False
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
            CopyBaseAnim(True)
        End If
    End Sub

    ''' <summary>
    ''' Compares runner speed with fielder 2's defense. Only a strictly faster runner gives a wild
    ''' pitch; a tie or slower marks a steal with Result 17 and records the runner out through
    ''' fielders 2 and 5. CopyBaseAnim runs in both cases.
    ''' </summary>
    Sub rare_010_11_0()
        ShowChartBook("RarePlay010", "110")

        If fGetRunner(2).Speed > fGetFielderDef(2) Then
            ShowChartBook("RarePlay010", "110H")
            WildPitch()
        Else
            ShowChartBook("RarePlay010", "110NH")
            glGame(glData.RTSGame).ThisPBP.Steal = True
            glGame(glData.RTSGame).ThisPBP.Result = 17
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
            glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 3
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BFPBatter = False
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
        End If
        CopyBaseAnim(True)
    End Sub

    ''' <summary>
    ''' Matches the no-out handler, except that the faster-runner branch calls PassedBall instead of
    ''' WildPitch.
    ''' </summary>
    Sub Rare_010_11_1()
        ShowChartBook("RarePlay010", "111")
        If fGetRunner(2).Speed > fGetFielderDef(2) Then
            ShowChartBook("RarePlay010", "111H")
            PassedBall()
        Else
            ShowChartBook("RarePlay010", "111NH")
            glGame(glData.RTSGame).ThisPBP.Steal = True
            glGame(glData.RTSGame).ThisPBP.Result = 17
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
            glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 3
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BFPBatter = False
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
        End If
        CopyBaseAnim(True)
    End Sub

    Sub rare_010_11_2()
        ' First pass gives the batting team re-roll 34.
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            ShowChartBook("RarePlay010", "112")
            glGame(glData.RTSGame).pitch.NeedReRoll = 34 'bunt
            glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Bunt:Safe:Out"
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie()
            ' A die above the batter's bunt rating gives a single. Otherwise Result 6 is recorded
            ' with fielders 5 then 3, Out(2) = 1 and BaseResult(0) = 1. Only the single branch
            ' refreshes the base animation.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetBatterBunt() Then
                ShowChartBook("RarePlay010", "112H")
                Hit(1, 0)
                CopyBaseAnim(True)
            Else
                ShowChartBook("RarePlay010", "112NH")
                glGame(glData.RTSGame).ThisPBP.Result = 6
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 5
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            End If
        End If
    End Sub

    Sub Rare_010_12_0_OLD()
        ShowChartBook("RarePlay010", "120")
        ' Parity of fGetInternetDie decides: an odd value ends the pitch with no action, an even
        ' value records Hit(4,0). CopyBaseAnim runs either way.
        Dim PitchOut% = fGetInternetDie()
        If PitchOut Mod 2 = 1 Then
            ShowChartBook("RarePlay010", "120O")

            NoActionPitch() 'This order is bad
            glGame(glData.RTSGame).ThisPBP.BFPBatter = False 'should move both above below the next. 
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
        Else
            ShowChartBook("RarePlay010", "120E")
            Hit(4, 0)
        End If
        CopyBaseAnim(True)
    End Sub

    Sub rare_010_12_1_New()
        ' First pass asks the defense for re-roll 15.
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            ShowChartBook("RarePlay010", "121")
            glGame(glData.RTSGame).pitch.NeedReRoll = 15
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            ' Second pass rolls the fielder die with SetFielderDie(True) and shows the new
            ' home-run table before deciding.
            SetFielderDie(True)
            ShowHRTableNew()
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            Dim HomeTeamHits As Boolean = False
            ' The threshold depends on fHome and fVisitor, checked in that order. Under fHome the
            ' die must exceed 5, under fVisitor it must exceed 1, and with neither an even die
            ' counts. Example: a die of 4 gives no hit under fHome, a hit under fVisitor, and a
            ' hit with neither, since 4 Mod 2 = 0.
            If fHome() Then
                HomeTeamHits = glGame(glData.RTSGame).Dice.FielderDie > 5
            ElseIf fVisitor() Then
                HomeTeamHits = glGame(glData.RTSGame).Dice.FielderDie > 1
            Else
                HomeTeamHits = glGame(glData.RTSGame).Dice.FielderDie Mod 2 = 0
            End If
            ' A false flag reuses the "120O" no-action entry. A true flag reuses "120E" with
            ' Hit(4,0), and only that branch calls CopyBaseAnim.
            If Not HomeTeamHits Then
                ShowChartBook("RarePlay010", "120O")
                NoActionPitch() 'This order is bad
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False 'should move both above below the next. 
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
            Else
                ShowChartBook("RarePlay010", "120E")
                Hit(4, 0)
                CopyBaseAnim(True)
            End If

        End If
    End Sub


    ''' <summary>
    ''' Shows "121Old", ends the pitch with no action, clears the batter flags and then sets
    ''' SmallStrikeZone.
    ''' </summary>
    Sub Rare_010_12_12_OLD()
        ShowChartBook("RarePlay010", "121Old")
        NoActionPitch() 'This order is bad
        glGame(glData.RTSGame).ThisPBP.BFPBatter = False 'should move both above below the next. 
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
        glGame(glData.RTSGame).SmallStrikeZone = True
    End Sub
    Sub Rare_010_12_0_New()
        ' Bat = 1 draws three values from fRand(6). Each draw retries until it is not 4.
        If glGame(glData.RTSGame).Bat = 1 Then
            ShowChartBook("RarePlay010", "120_NewV")
            'HOLD RESULTS CODE
            Dim Defense As Integer = 1 - glGame(glData.RTSGame).Bat
            ' The hold string is stored against the defending team's pitcher on the mound, indexed
            ' by PitcherUp.
            Dim OnMound As Integer = glGame(glData.RTSGame).Team(Defense).PitcherUp
            'Setting up logic for Results.  1 gets a 2, 3 gets a 5, and either a 4 or 6 results in home team getting a FA result.
            Dim NewDice(3) As Integer
            Do
                NewDice(1) = CInt(fRand(6))
            Loop While NewDice(1) = 4 'Binary is 0,1,2,3,5 Not 4

            ' Each later draw also rejects any value already taken, so the three values end up
            ' distinct.
            Do
                NewDice(2) = CInt(fRand(6))
            Loop While NewDice(2) = NewDice(1) Or NewDice(2) = 4

            Do
                NewDice(3) = CInt(fRand(6))
            Loop While NewDice(3) = NewDice(1) Or NewDice(2) = NewDice(3) Or NewDice(3) = 4

            ' A bubble sort puts slots 1 to 3 in ascending order. Swapped is set True at the start
            ' of each pass and False when a pair is exchanged, so the loop repeats until a pass
            ' makes no exchange.
            Dim Swapped As Boolean = False
            Do
                Swapped = True
                ' Example: draws 5, 1, 3 become 1, 3, 5 after one pass with exchanges and one pass
                ' without. Misc then reads "1, 3 and 5" and MoundTroubleString reads "135".
                For I As Integer = 1 To 2
                    If NewDice(I) > NewDice(I + 1) Then
                        Dim Hold As Integer = NewDice(I)
                        Swapped = False
                        NewDice(I) = NewDice(I + 1)
                        NewDice(I + 1) = Hold
                    End If
                Next
            Loop While Not Swapped
            'Misc String is the String that gets display in the charts
            glComm.Misc = CStr(NewDice(1)) & ", " & CStr(NewDice(2)) & " and " & CStr(NewDice(3))
            'MoundTroubleString has the integer number representation of the hold to enable the results code to run this result
            glGA(glData.RTSGame).Team(Defense).PitchStats(OnMound).MoundTroubleString = CStr(NewDice(1)) & CStr(NewDice(2)) & CStr(NewDice(3))
        Else
            ' The other side shows only "120_NewH". Both branches then end the pitch with no
            ' action and clear the batter flags.
            ShowChartBook("RarePlay010", "120_NewH")
        End If
        NoActionPitch() 'This order is bad
        glGame(glData.RTSGame).ThisPBP.BFPBatter = False 'should move both above below the next. 
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
    End Sub
End Module
