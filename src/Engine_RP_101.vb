''' <summary>
''' Resolves rare-play results from the RarePlay101 chart book. RP101 records the rare-play roll,
''' then picks one handler by that roll (2 to 12) and by the current number of outs. Each handler
''' shows chart text through ShowChartBook and writes the play into the shared
''' glGame(glData.RTSGame).ThisPBP record (result, fielder chain, outs, base results). Some handlers
''' also change pitcher or fielder state, and many end with CopyBaseAnim(True). Handlers that need a
''' second die run in passes keyed on pitch.HaveReRolled: the first pass queues the re-roll through
''' pitch.NeedReRoll, pitch.ReRollTeam and usually ReRollString_New, and a later call with
''' HaveReRolled set clears NeedReRoll and settles the play from Dice.FielderDie or pitch.err; rule
''' 8 adds a third pass on pitch.HaveDoubleReRolled.
''' </summary>
Module Engine_RP_101
    ''' <summary>
    ''' Entry point for the rare-play outcome. It makes no change of its own beyond storing the
    ''' roll; every other effect comes from the handler it picks, and it reads Outs as they stand
    ''' when it is called.
    ''' </summary>
    Public Sub RP101()
        ' The roll is copied into ThisPBP.RPR before dispatch, so RPR is written even when no case
        ' below matches.
        glGame(glData.RTSGame).ThisPBP.RPR = glGame(glData.RTSGame).Dice.RarePlayRoll(0)

        ' A roll outside 2 to 12 matches no case, so nothing else happens. For example, roll 7
        ' with 1 out goes to Rare_101_7_01, and roll 7 with 2 outs goes to Rare_101_7_2.
        Select Case glGame(glData.RTSGame).Dice.RarePlayRoll(0)
            Case 2
                Select Case glGame(glData.RTSGame).Outs
                    Case 0, 1 : rare_101_2_01()
                    ' Case Else sends every out count other than 0 or 1 here, not only 2.
                    Case Else : Rare_101_2_2()
                End Select
            Case 3 : Rare_101_3_02()
            Case 4
                ' The less-than test sends any out count of 2 or more to Rare_101_4_2.
                If glGame(glData.RTSGame).Outs < 2 Then
                    Rare_101_4_01()
                Else
                    Rare_101_4_2()
                End If
            Case 5
                ' For rolls 5, 7, 10, 11 and 12, only the listed out counts call a handler; any
                ' other count calls nothing.
                Select Case glGame(glData.RTSGame).Outs
                    Case 0 : Rare_101_5_0()
                    Case 1 : Rare_101_5_1()
                    Case 2 : Rare_101_5_2()
                End Select
            Case 6 : Rare_101_6_02()
            Case 7
                Select Case glGame(glData.RTSGame).Outs
                    Case 0, 1 : Rare_101_7_01()
                    Case 2 : Rare_101_7_2()
                End Select
            Case 8 : Rare_101_8_02()
            Case 9 : Rare_101_9_02()
            Case 10
                Select Case glGame(glData.RTSGame).Outs
                    Case 0 : rare_101_10_0()
                    Case 1 : Rare_101_10_1()
                    Case 2 : Rare_101_10_2()
                End Select
            Case 11
                Select Case glGame(glData.RTSGame).Outs
                    Case 0, 1 : Rare_101_11_01()
                    Case 2 : Rare_101_11_2()
                End Select
            Case 12
                Select Case glGame(glData.RTSGame).Outs
                    Case 0 : Rare_101_12_0()
                    Case 1 : Rare_101_12_1()
                    Case 2 : Rare_101_12_2()
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Rule 2 with 0 or 1 out. In a dome park only the dome text is shown. Otherwise both teams'
    ''' current pitchers are marked Tired with TempB cleared, the batting team's SitDownPitcher
    ''' entry is set, and each pitcher aged 30 or more is injured if his team has a bullpen pitcher
    ''' left.
    ''' </summary>
    Public Sub rare_101_2_01()
        If glGame(glData.RTSGame).Park.Dome Then
            ShowChartBook("RarePlay000", "020DOME", False, False)
        Else
            ShowChartBook("RarePlay000", "020", False, False)
            ShowChartBook("RarePlay101", "020P", False, False)
            ' Each team's current pitcher is found through glGame's Team(n).PitcherUp, but the
            ' stats changed live in glGA's Team(n).PitchStats.
            glGA(glData.RTSGame).Team(0).PitchStats(glGame(glData.RTSGame).Team(0).PitcherUp).Tired = True
            glGA(glData.RTSGame).Team(1).PitchStats(glGame(glData.RTSGame).Team(1).PitcherUp).Tired = True
            glGA(glData.RTSGame).Team(0).PitchStats(glGame(glData.RTSGame).Team(0).PitcherUp).TempB = False
            glGA(glData.RTSGame).Team(1).PitchStats(glGame(glData.RTSGame).Team(1).PitcherUp).TempB = False
            glGame(glData.RTSGame).SitDownPitcher(glGame(glData.RTSGame).Bat) = True
            ' VB's And evaluates both sides, so fGetPitcherAge runs even when the bullpen is
            ' empty. Team 0 shows the VisP text and team 1 the HomP text before its pitcher is
            ' injured.
            If fGetPitcherAge(0) >= 30 And glGame(glData.RTSGame).Team(0).BullPenPitchers > 0 Then
                ShowChartBook("RarePlay101", "020VisP", False, False)
                InjurePitcher(0)
            End If
            If fGetPitcherAge(1) >= 30 And glGame(glData.RTSGame).Team(1).BullPenPitchers > 0 Then
                ShowChartBook("RarePlay101", "020HomP", False, False)
                InjurePitcher(1)
            End If
        End If

        ' Runs on both the dome and non-dome paths. The two flags are cleared after NoActionPitch,
        ' so they end False whatever NoActionPitch left in them.
        NoActionPitch()
        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
    End Sub
    ''' <summary>
    ''' Rule 2 with 2 or more outs. While fOfficialEnd() is False it does the same as rare_101_2_01,
    ''' except that the injury check is gated on FindEmergencyPitcher instead of the bullpen count.
    ''' Once fOfficialEnd() is True, it ends the game instead.
    ''' </summary>
    Public Sub Rare_101_2_2()
        If glGame(glData.RTSGame).Park.Dome Then
            ShowChartBook("RarePlay000", "020DOME", False, False)
        Else
            If fOfficialEnd() = False Then
                ShowChartBook("RarePlay000", "020", False, False)
                ShowChartBook("RarePlay101", "020P", False, False)
                glGA(glData.RTSGame).Team(0).PitchStats(glGame(glData.RTSGame).Team(0).PitcherUp).Tired = True
                glGA(glData.RTSGame).Team(1).PitchStats(glGame(glData.RTSGame).Team(1).PitcherUp).Tired = True
                glGA(glData.RTSGame).Team(0).PitchStats(glGame(glData.RTSGame).Team(0).PitcherUp).TempB = False
                glGA(glData.RTSGame).Team(1).PitchStats(glGame(glData.RTSGame).Team(1).PitcherUp).TempB = False
                glGame(glData.RTSGame).SitDownPitcher(glGame(glData.RTSGame).Bat) = True
                ' Because And does not short-circuit, FindEmergencyPitcher() is called for each
                ' team on this path even when the pitcher is under 30.
                If fGetPitcherAge(0) >= 30 And FindEmergencyPitcher() Then
                    ShowChartBook("RarePlay101", "020VisP", False, False)
                    InjurePitcher(0)
                End If
                If fGetPitcherAge(1) >= 30 And FindEmergencyPitcher() Then
                    ShowChartBook("RarePlay101", "020HomP", False, False)
                    InjurePitcher(1)
                End If
            Else
                ShowChartBook("RarePlay000", "021", False, False)
                ' Called packs the batting team into the hundreds. For example, inn_2020 = 7 with
                ' Bat = 1 gives 107, and with Bat = 0 gives 7.
                glGA(glData.RTSGame).Called = glGA(glData.RTSGame).inn_2020 + glGame(glData.RTSGame).Bat * 100
                ' Left-on-base is added only while fewer than three outs stand, and then Over is
                ' set.
                If glGame(glData.RTSGame).Outs < 3 Then AddCalledLOB()
                glGA(glData.RTSGame).Over = True
            End If
        End If

        NoActionPitch()
        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
    End Sub
    ''' <summary>
    ''' Rule 3. If a pinch hitter can be used, the batter is injured and the play is recorded.
    ''' Otherwise only the no-injury text and a no-action pitch are recorded.
    ''' </summary>
    Public Sub Rare_101_3_02()
        If fCanPHBatter() Then
            ShowChartBook("RarePlay101", "03", False, False)
            ' The current lineup entry at BatterUp is saved before InjureBatter runs, so
            ' InheritedBatter holds the batter who was up when the play happened.
            glGame(glData.RTSGame).InheritedBatter = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)
            InjureBatter()
            ' Result 24 is written only on the injury path; the other path leaves the result to
            ' NoActionPitch.
            glGame(glData.RTSGame).ThisPBP.Result = 24
            glGame(glData.RTSGame).ThisPBP.BFPBatter = False
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
        Else
            ShowChartBook("RarePlay101", "03NI", False, False)
            NoActionPitch()
            glGame(glData.RTSGame).ThisPBP.BFPBatter = False
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
        End If
    End Sub
    ''' <summary>
    ''' Rule 4 with fewer than two outs. The defense's pitcher is injured if fCanReplacePitcher()
    ''' allows it. Otherwise that pitcher stays in with ForcedB set to -99. Either way the pitch
    ''' counts as no action.
    ''' </summary>
    Public Sub Rare_101_4_01()
        If fCanReplacePitcher() Then
            ShowChartBook("RarePlay101", "040", False, False)
            InjurePitcher(-1)
            NoActionPitch()
            glGame(glData.RTSGame).ThisPBP.BFPBatter = False
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
        Else
            ShowChartBook("RarePlay101", "040NI", False, False)
            ' The defense is 1 - Bat, and its current pitcher is looked up in glGame but marked in
            ' glGA's stats.
            glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).ForcedB = -99
            NoActionPitch()
            glGame(glData.RTSGame).ThisPBP.BFPBatter = False
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
        End If
    End Sub
    ''' <summary>
    ''' Rule 4 with two or more outs, in two passes. The first pass queues re-roll 7 for the
    ''' defense. The second pass compares the fielder die with the rating of fielder 6, then always
    ''' checks for a pitcher injury as rule 4's other handler does.
    ''' </summary>
    Public Sub Rare_101_4_2()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay101", "042", False, False)
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6
            glGame(glData.RTSGame).pitch.NeedReRoll = 7
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            ' Each re-roll label names the rating compared, then the outcome for a die above it,
            ' then the other outcome. The second pass follows that order: a die above the defense
            ' rating takes the OUT branch.
            glGame(glData.RTSGame).ReRollString_New = "Def:OUT:Single"
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)
            ' SetFielderDie(False) is called just before Dice.FielderDie is read. For example,
            ' with a rating of 2, a die of 3 takes the 042H branch and a die of 2 gives a single.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(6) Then
                ShowChartBook("RarePlay101", "042H", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 6
                ' This chain of 1, 6 and 3 replaces the Fielder(1) = 6 written in the first pass.
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                glGame(glData.RTSGame).ThisPBP.Fielder(3) = 3
                glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            Else
                ShowChartBook("RarePlay101", "042NH", False, False)
                Hit(1, 0)
            End If
            CopyBaseAnim(True)
            If fCanReplacePitcher() Then
                ShowChartBook("RarePlay101", "042I", False, False)
                InjurePitcher(-1)
            Else ' no more pitchers
                ShowChartBook("RarePlay101", "042NI", False, False)
                glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).ForcedB = -99
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rule 5 with no outs, settled in one pass. The fielder-7 fly out is recorded, then its base
    ''' results, the second fielder and the second out are set.
    ''' </summary>
    Public Sub Rare_101_5_0()
        ShowChartBook("RarePlay101", "050", False, False)
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7
        ' The BaseResult, Fielder(2) and Out(2) writes come after FlyOut, so they take the place
        ' of whatever FlyOut set in those slots.
        FlyOut()
        glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
        glGame(glData.RTSGame).pitch.NoSF = True
        CopyBaseAnim(True)
    End Sub
    ''' <summary>
    ''' Rule 5 with one out. The fielder-9 fly out, BaseResult(3) and the animation copy all happen
    ''' in the first pass, before the batting team's re-roll 4.
    ''' </summary>
    Public Sub Rare_101_5_1()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay101", "051", False, False)
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9
            FlyOut()
            glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
            glGame(glData.RTSGame).pitch.NeedReRoll = 4
            glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Speed:OUT:Safe"
            CopyBaseAnim(True)
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            ' A die above the speed of fGetRunner(1) adds the out on fielder 3. A lower or equal
            ' die only shows the 051NH text and leaves the first pass's fly out standing.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(1).Speed Then
                ShowChartBook("RarePlay101", "051H", False, False)
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 1
            Else
                ShowChartBook("RarePlay101", "051NH", False, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rule 5 with two outs. The first pass queues re-roll 7 for the defense on fielder 8. The
    ''' second pass compares the new fielder die with fielder 8's rating.
    ''' </summary>
    Public Sub Rare_101_5_2()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay101", "052", False, False)
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
            glGame(glData.RTSGame).pitch.NeedReRoll = 7
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Def:Single:Out"
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(8) Then
                ShowChartBook("RarePlay101", "052H", False, False)
                ' Hit(1, 0) runs first, then Fielder(2), Out(2) and BaseResult(1) are written over
                ' its results. The label's Single outcome therefore still records an out on
                ' fielder 5.
                Hit(1, 0)
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 3
            Else
                ShowChartBook("RarePlay101", "052NH", False, False)
                FlyOut()
            End If
            CopyBaseAnim(True)
        End If
    End Sub
    ''' <summary>
    ''' Rule 6, settled in one pass by the defense's adjusted infield setting for fielder 6. With
    ''' the infield in, the play is an error on 6. With an average infield, it is an out that may
    ''' carry a follow-up play. With the infield back, it is a plain out.
    ''' </summary>
    Public Sub Rare_101_6_02()
        ' Fielder(1) has to be set before the Select, because the Infield array is indexed by it.
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6
        ShowChartBook("RarePlay101", "06", False, False)
        ' If fAdjustInf returns anything other than 0, 1 or 2, no case runs and only the final
        ' CopyBaseAnim happens.
        Select Case fAdjustInf(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(glGame(glData.RTSGame).ThisPBP.Fielder(1)))
            Case 2 'In
                ShowChartBook("RarePlay101", "06IN", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 11
                ' The error is recorded both on pitch and on ThisPBP, and both fields must agree.
                glGame(glData.RTSGame).pitch.err = True
                glGame(glData.RTSGame).pitch.ErrorFielder = 6
                glGame(glData.RTSGame).ThisPBP.ErrorFielder = 6
                glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 7
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 6
            Case 1 ' average
                glGame(glData.RTSGame).ThisPBP.Result = 6
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                ' The bases are copied here before the follow-up changes them, and copied again at
                ' the end of the sub.
                CopyBaseAnim(True)
                If glGame(glData.RTSGame).Outs < 2 Then
                    ' The follow-up runs only with fewer than two outs. A fielder-3 rating of 1
                    ' adds the second out, and any other rating produces a throwing error by
                    ' fielder 4.
                    If fGetFielderDef(3) = 1 Then 'Good Fielder
                        ShowChartBook("RarePlay101", "06HW1", False, False)
                        glGame(glData.RTSGame).ThisPBP.Fielder(3) = 3
                        glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                        If glGame(glData.RTSGame).Outs = 0 Then
                            ' This reuses rule 7's 070NHS text and base result when there are no
                            ' outs.
                            ShowChartBook("RarePlay101", "070NHS", False, False)
                            glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
                        End If
                    Else
                        ShowChartBook("RarePlay101", "06HW", False, False)
                        glGame(glData.RTSGame).pitch.ErrorFielder = 4
                        glGame(glData.RTSGame).ThisPBP.ErrorFielder = 4
                        glGame(glData.RTSGame).ThisPBP.ThrowError = True
                        ' err is held False while FinishPitch(True, False) runs, then set back to
                        ' True so the throw-error steps that follow see an error. Moving the
                        ' restore would change what FinishPitch sees.
                        glGame(glData.RTSGame).pitch.err = False
                        FinishPitch(True, False)
                        glGame(glData.RTSGame).pitch.err = True
                        ' The throw-error fielder must be set before SetUpThrowError. The throw
                        ' base results are written after it, and ErrorFinish(False) closes the
                        ' error.
                        glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(1) = 4
                        SetUpThrowError()
                        glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(3) = 8
                        glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(1) = 6
                        ErrorFinish(False)
                    End If
                Else
                    ShowChartBook("RarePlay101", "06HW2Out", False, False)
                End If
            Case 0 ' Out
                ' The writes match the average case's first ones, but no follow-up play or second
                ' copy is made.
                ShowChartBook("RarePlay101", "06B", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 6
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
        End Select
        CopyBaseAnim(True)
    End Sub
    ''' <summary>
    ''' Rule 7 with 0 or 1 out. The first pass sets CBOption 28 instead of a NeedReRoll number. The
    ''' second pass is settled by pitch.err rather than by a die comparison.
    ''' </summary>
    Public Sub Rare_101_7_01()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay101", "070", False, False)
            glGame(glData.RTSGame).pitch.CBOption = 28
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            glGame(glData.RTSGame).ThisPBP.Result = 6
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
            glGame(glData.RTSGame).ThisPBP.Fielder(3) = 3
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            CopyBaseAnim(True)
            ' With an error, the throw-error sequence runs with the same err toggling around
            ' FinishPitch as rule 6.
            If glGame(glData.RTSGame).pitch.err Then
                ShowChartBook("RarePlay101", "070H", False, False)
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                ' Fielder(3) is cleared because the throw fails, so only fielders 1 and 6 stay in
                ' the chain.
                glGame(glData.RTSGame).ThisPBP.Fielder(3) = 0
                glGame(glData.RTSGame).ThisPBP.ThrowError = True
                glGame(glData.RTSGame).pitch.err = False
                FinishPitch(True, False)
                glGame(glData.RTSGame).pitch.err = True
                ' This takes Fielder(2), which is 6 at this point.
                glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(1) = glGame(glData.RTSGame).ThisPBP.Fielder(2)
                SetUpThrowError()
                glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(3) = 8
                glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(1) = 6
                ErrorFinish(False)
                CopyBaseAnim(True)
            Else
                ShowChartBook("RarePlay101", "070NH", False, False)
                ' Without an error, both Out(2) and Out(3) are set. With no outs, the runner gets
                ' the extra base result.
                glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                If glGame(glData.RTSGame).Outs = 0 Then
                    ShowChartBook("RarePlay101", "070NHS", False, False)
                    glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
                End If
                CopyBaseAnim(True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rule 7 with two outs. The first pass presets fielder 1 as the error fielder and queues the
    ''' defense's re-roll 2 without a label. The second pass is settled by pitch.err.
    ''' </summary>
    Public Sub Rare_101_7_2()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay101", "072", False, False)
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
            glGame(glData.RTSGame).pitch.ErrorFielder = 1
            ' The error fielder is preset on the first pass, so it is already in place when the
            ' error branch runs.
            glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
            glGame(glData.RTSGame).pitch.NeedReRoll = 2
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).pitch.err Then
                ShowChartBook("RarePlay101", "072H", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 11
                ' Rule 7 advances runners with argument 2. The error branches of rule 10 use 1.
                AdvanceRunnersChartBook(2)
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 6
            Else
                ShowChartBook("RarePlay101", "072NH", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 6
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            End If
            CopyBaseAnim(True)
        End If
    End Sub
    ''' <summary>
    ''' Rule 8 with up to three stages. The first stage is settled by the defense's infield setting
    ''' for fielder 4. Of its branches, only an infield that is in, with the single losing, queues
    ''' the batting team's re-roll 4. The second stage may queue re-roll 3. The third stage is keyed
    ''' on HaveDoubleReRolled.
    ''' </summary>
    Public Sub Rare_101_8_02()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay101", "08", False, False)
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4
            Select Case fAdjustInf(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(glGame(glData.RTSGame).ThisPBP.Fielder(1)))
                Case 2 'In
                    ' fSingleWins(False) decides between a plain single and a single followed by a
                    ' speed re-roll.
                    If fSingleWins(False) Then
                        ShowChartBook("RarePlay101", "08INGW", False, False)
                        Hit(1, 0)
                    Else    ' Single loses
                        ShowChartBook("RarePlay101", "08IN", False, False)
                        Hit(1, 0)
                        ' Hit(1, 0) runs first; BaseResult(3) is then written over its value
                        ' before the re-roll is queued.
                        glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
                        glGame(glData.RTSGame).pitch.NeedReRoll = 4
                        glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                        glGame(glData.RTSGame).ReRollString_New = "Speed:OUT:Safe"
                    End If
                    CopyBaseAnim(True)
                Case 1  ' average
                    ShowChartBook("RarePlay101", "08HW", False, False)
                    glGame(glData.RTSGame).ThisPBP.Result = 6
                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                    glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                    glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                    glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                    If glGame(glData.RTSGame).Outs < 2 Then
                        ShowChartBook("RarePlay101", "08HWL2", False, False)
                        glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
                    End If
                    CopyBaseAnim(True)
                Case 0  ' Out
                    ShowChartBook("RarePlay101", "08B", False, False)
                    ' The fielder column is shown only when the game is not in Auto mode.
                    If glGame(glData.RTSGame).Auto = False Then ShowCol4Fielder(False, False, True)
                    ' The fielder must be strictly faster to make the out. For example, fielder
                    ' speed 3 against runner speed 3 gives the 08BNH single.
                    If fGetFielderSpeed(4) > fGetRunner(1).Speed Then
                        ShowChartBook("RarePlay101", "08BH", False, False)
                        glGame(glData.RTSGame).ThisPBP.Result = 6
                        glGame(glData.RTSGame).ThisPBP.Out(1) = 1
                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                    Else    ' hit
                        ShowChartBook("RarePlay101", "08BNH", False, False)
                        Hit(1, 0)
                    End If
                    CopyBaseAnim(True)
            End Select
        End If
        ' The second stage is kept apart from the third by the Not HaveDoubleReRolled test.
        If glGame(glData.RTSGame).pitch.HaveReRolled And Not glGame(glData.RTSGame).pitch.HaveDoubleReRolled Then
            SetFielderDie(False)
            If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(1).Speed Then
                ShowChartBook("RarePlay101", "08INH", False, False)
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 3
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 6
                ' NeedReRoll is cleared only on the out branch. The other branch leaves it at 3,
                ' which queues the double re-roll with the same label.
                glGame(glData.RTSGame).pitch.NeedReRoll = 0
            Else   ' second rearry X
                ShowChartBook("RarePlay101", "08INNH", False, False)
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 7
                glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                glGame(glData.RTSGame).ReRollString_New = "Speed:OUT:Safe"
                glGame(glData.RTSGame).pitch.NeedReRoll = 3
            End If
            CopyBaseAnim(True)
        End If
        If glGame(glData.RTSGame).pitch.HaveDoubleReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)
            ' The third stage compares the die with the batter's speed. A die above it adds the
            ' third out on the chain 8, 5, 4.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetBatterSpeed() Then
                ShowChartBook("RarePlay101", "08INH2", False, False)   ' second single X
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
                glGame(glData.RTSGame).ThisPBP.Fielder(3) = 4
                glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 2
            Else
                ShowChartBook("RarePlay101", "08INNH2", False, False)  ' second single
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 6
            End If
            CopyBaseAnim(True)
        End If
    End Sub
    ''' <summary>
    ''' Rule 9. It shows the two-out text or the standard text, then sets CBOption 29. No re-roll is
    ''' queued and nothing is settled in this sub.
    ''' </summary>
    Public Sub Rare_101_9_02()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            If glGame(glData.RTSGame).Outs = 2 Then
                ShowChartBook("RarePlay101", "0920", False, False)
            Else
                ShowChartBook("RarePlay101", "09", False, False)
            End If
            glGame(glData.RTSGame).pitch.CBOption = 29
        End If
    End Sub
    ''' <summary>
    ''' Rule 10 with no outs. If fSingleWins(False) is True, the play ends at once with the out on
    ''' fielders 4 and 6. Otherwise error fielder 6 is preset and the defense's re-roll 2 is queued,
    ''' and the second pass is settled by pitch.err.
    ''' </summary>
    Public Sub rare_101_10_0()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            If fSingleWins(False) Then
                ShowChartBook("RarePlay101", "100GW", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 6
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
                CopyBaseAnim(True)
            Else
                ShowChartBook("RarePlay101", "100", False, False)
                glGame(glData.RTSGame).pitch.ErrorFielder = 6
                glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                glGame(glData.RTSGame).pitch.NeedReRoll = 2
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            End If
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).pitch.err Then
                ShowChartBook("RarePlay101", "100E", False, False)
                ' The error fielder is set again in the second pass, so it holds even if the value
                ' changed between passes.
                glGame(glData.RTSGame).pitch.ErrorFielder = 6
                glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                glGame(glData.RTSGame).ThisPBP.Result = 11
                AdvanceRunnersChartBook(1)
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            Else
                ShowChartBook("RarePlay101", "100NE", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 6
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            End If
            CopyBaseAnim(True)
        End If
    End Sub
    ''' <summary>
    ''' Rule 10 with one out, the mirror of rare_101_10_0. The fielder order is 6 then 4, the error
    ''' fielder is 4, and the chart keys start with 101.
    ''' </summary>
    Public Sub Rare_101_10_1()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            If fSingleWins(False) Then
                ShowChartBook("RarePlay101", "101GW", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 6
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
                CopyBaseAnim(True)
            Else
                ShowChartBook("RarePlay101", "101", False, False)
                glGame(glData.RTSGame).pitch.ErrorFielder = 4
                glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                glGame(glData.RTSGame).pitch.NeedReRoll = 2
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            End If
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).pitch.err Then
                ShowChartBook("RarePlay101", "101E", False, False)
                glGame(glData.RTSGame).pitch.ErrorFielder = 4
                glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                glGame(glData.RTSGame).ThisPBP.Result = 11
                AdvanceRunnersChartBook(1)
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            Else
                ShowChartBook("RarePlay101", "101NE", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 6
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            End If
            CopyBaseAnim(True)
        End If
    End Sub
    ''' <summary>
    ''' Rule 10 with two outs: a plain Hit(2, 0) with no re-roll.
    ''' </summary>
    Public Sub Rare_101_10_2()
        ShowChartBook("RarePlay101", "102", False, False)
        Hit(2, 0)
        CopyBaseAnim(True)
    End Sub
    ''' <summary>
    ''' Rule 11 with 0 or 1 out. It records the fielder-2 fly out, moves the runner from third only
    ''' when that runner's speed is exactly 5, and then injures or hurts fielder 2.
    ''' </summary>
    Public Sub Rare_101_11_01()
        ShowChartBook("RarePlay101", "110", False, False)
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
        FlyOut()
        ' The test is an exact match, so a speed of 4 gets the 110L5 text and no BaseResult(3).
        If fGetRunner(3).Speed = 5 Then
            glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
            ShowChartBook("RarePlay101", "1105", False, False)
        Else
            ShowChartBook("RarePlay101", "110L5", False, False)
        End If
        ' If the fielder can be replaced, InjureFielder(2) runs before its text is shown.
        ' Otherwise the text is shown first, then HurtFielder(2).
        If fCanReplaceFielder() Then
            InjureFielder(2)
            ShowChartBook("RarePlay101", "110I", False, False)
        Else
            ShowChartBook("RarePlay101", "110NI", False, False)
            HurtFielder(2)
        End If
        CopyBaseAnim(True)
    End Sub
    ''' <summary>
    ''' Rule 11 with two outs. The first pass queues the batting team's re-roll 399 without a label.
    ''' The second pass compares a new fielder die with the batter's speed.
    ''' </summary>
    Public Sub Rare_101_11_2()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay101", "112", False, False)
            glGame(glData.RTSGame).pitch.NeedReRoll = 399
            glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)
            ' Die > speed - 1 is the same as die >= speed. For example, with speed 4 a die of 4
            ' makes the out on the chain 5, 3, and a die of 3 gives a single.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetBatterSpeed() - 1 Then
                ShowChartBook("RarePlay101", "112H", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 6
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 5
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            Else
                ShowChartBook("RarePlay101", "112NH", False, False)
                Hit(1, 0)
            End If
            CopyBaseAnim(True)
        End If
    End Sub
    ''' <summary>
    ''' Rule 12 with no outs: fielder 1 attempts a pickoff, through Pickoff(1).
    ''' </summary>
    Public Sub Rare_101_12_0()
        ShowChartBook("RarePlay101", "120", False, False)
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
        Pickoff(1)
    End Sub
    ''' <summary>
    ''' Rule 12 with one out. The defense's re-roll 15 is queued. The second pass calls
    ''' SetFielderDie(True) and shows the HR table before testing the die. A failed roll is a
    ''' no-action pitch, and a successful one is Hit(4, 0).
    ''' </summary>
    Public Sub Rare_101_12_1()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay101", "121", False, False)
            glGame(glData.RTSGame).pitch.NeedReRoll = 15
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            SetFielderDie(True)
            ShowHRTableNew()
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            Dim SuccessRoll As Boolean
            ' The threshold depends on which side fHome and fVisitor pick. For example, a die of 3
            ' fails for home (it needs over 5), succeeds for visitor (it needs over 1), and fails
            ' otherwise because odd numbers fail.
            If fHome() Then
                SuccessRoll = glGame(glData.RTSGame).Dice.FielderDie > 5
            ElseIf fVisitor() Then
                SuccessRoll = glGame(glData.RTSGame).Dice.FielderDie > 1
            Else
                SuccessRoll = glGame(glData.RTSGame).Dice.FielderDie Mod 2 = 0
            End If
            If SuccessRoll = False Then
                ShowChartBook("RarePlay101", "121O", False, False)
                NoActionPitch()
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
            Else
                ShowChartBook("RarePlay101", "121E", False, False)
                Hit(4, 0)
                CopyBaseAnim(True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rule 12 with two outs. The first pass queues the batting team's re-roll 6 labelled
    ''' Speed:CS:SB. The second pass compares the die with the runner on third's speed.
    ''' </summary>
    Public Sub Rare_101_12_2()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay101", "122", False, False)
            glGame(glData.RTSGame).pitch.NeedReRoll = 6
            glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Speed:CS:SB"
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            ' A die above fGetRunner(3).Speed means caught stealing: for example, speed 4 with a
            ' die of 5. A die of 4 or less means a steal of third, and only the steal path copies
            ' the base animation.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(3).Speed Then
                ShowChartBook("RarePlay101", "122H", False, False)
                CaughtStealing(3)
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
            Else
                ShowChartBook("RarePlay101", "122NH", False, False)
                Steal(3)
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                CopyBaseAnim(True)
            End If
        End If
    End Sub
End Module
