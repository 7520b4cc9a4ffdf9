''' <summary>
''' Resolves one rare-play roll for the game at glGame(glData.RTSGame). RP110 stores
''' Dice.RarePlayRoll(0) in ThisPBP.RPR and uses that roll (2 to 12) together with the current Outs
''' to pick one handler. Each handler writes its outcome into the shared ThisPBP record (Result,
''' Fielder, Out, BaseResult, ErrorFielder) and the pitch state. It shows chart pages through
''' Anim_Comm.ShowChartBook using a page code, and most handlers end with CopyBaseAnim(True). Many
''' handlers run in passes: while pitch.HaveReRolled is False they record a partial play and ask for
''' another roll through pitch.NeedReRoll, ReRollTeam and ReRollString_New, or through
''' pitch.CBOption. A later entry, with HaveReRolled (and in some handlers HaveDoubleReRolled) set,
''' compares Dice.FielderDie with a player rating to finish the play.
''' </summary>
Module Engine_RP_110
    ''' <summary>
    ''' Rolls outside 2 to 12 match no Case, so no handler runs. Under rolls 2, 5, 6, 7, 8, 9, 10
    ''' and 12 the Outs values are listed explicitly, so an unlisted value such as 3 also runs no
    ''' handler. Rolls 4 and 11 use a catch-all for Outs, and roll 3 ignores Outs.
    ''' </summary>
    Public Sub RP110()
        ' RPR is written before any handler runs, so the play record keeps the raw roll even when
        ' no handler matches.
        glGame(glData.RTSGame).ThisPBP.RPR = glGame(glData.RTSGame).Dice.RarePlayRoll(0)

        ' Example: roll 5 with one out matches Case 5 and then Case 0, 1, which runs
        ' Rare_110_5_01; roll 5 with two outs runs Rare_110_5_2.
        Select Case glGame(glData.RTSGame).Dice.RarePlayRoll(0)
            Case 2
                Select Case glGame(glData.RTSGame).Outs
                    Case 0 : Rare_110_2_0()
                    Case 1 : Rare_110_2_1()
                    Case 2 : Rare_110_2_2()
                End Select
            Case 3 : Rare_110_3_02()
            Case 4
                Select Case glGame(glData.RTSGame).Outs
                    Case 0 : Rare_110_4_0()
                    ' Case Else sends every Outs value except 0 to Rare_110_4_12, including any
                    ' value above 2.
                    Case Else : Rare_110_4_12()
                End Select
            Case 5
                Select Case glGame(glData.RTSGame).Outs
                    Case 0, 1 : Rare_110_5_01()
                    Case 2 : Rare_110_5_2()
                End Select
            Case 6
                Select Case glGame(glData.RTSGame).Outs
                    Case 0, 1 : Rare_110_6_01()
                    Case 2 : Rare_110_6_2()
                End Select
            Case 7
                Select Case glGame(glData.RTSGame).Outs
                    Case 0, 1 : Rare_110_7_01()
                    Case 2 : Rare_110_7_2()
                End Select
            Case 8
                Select Case glGame(glData.RTSGame).Outs
                    Case 0, 1 : Rare_110_8_01()
                    Case 2 : Rare_110_8_2()
                End Select
            Case 9
                Select Case glGame(glData.RTSGame).Outs
                    Case 0 : Rare_110_9_0()
                    Case 1 : Rare_110_9_1()
                    Case 2 : Rare_110_9_2()
                End Select
            Case 10
                Select Case glGame(glData.RTSGame).Outs
                    Case 0, 1 : Rare_110_10_01()
                    Case 2 : Rare_110_10_2()
                End Select
            Case 11
                Select Case glGame(glData.RTSGame).Outs
                    ' Is < 2 takes 0 and 1 and Case Else takes everything else, so roll 11 always
                    ' runs one of its two handlers.
                    Case Is < 2 : rare_110_11_01()
                    Case Else : rare_110_11_2()
                End Select
            Case 12
                Select Case glGame(glData.RTSGame).Outs
                    Case 0 : Rare_110_12_0()
                    Case 1 : Rare_110_12_1()
                    Case 2 : Rare_110_12_2()
                End Select
        End Select


    End Sub


    ''' <summary>
    ''' Two-pass play. The first pass records fielders 5 then 4 with out flags in slots 1 and 2,
    ''' then asks team 1 - Bat for re-roll code 8. The second pass settles BaseResult(0) by
    ''' comparing the die with fielder 4's defense rating, and only the high branch adds a third out
    ''' entry.
    ''' </summary>
    Public Sub Rare_110_2_0()

        'With OUT changed to ERROR
        'IH Fielder= 5

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            Anim_Comm.ShowChartBook("RarePlay110", "020", False, False)

            glGame(glData.RTSGame).ThisPBP.Result = 6
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 5
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
            glGame(glData.RTSGame).ThisPBP.Out(1) = 1
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 3
            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2

            glGame(glData.RTSGame).pitch.NeedReRoll = 8
            ' 1 - Bat flips 0 and 1, so the re-roll goes to the team not at bat.
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Def:OUT:Safe"
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then

            ' The pending request is cleared before the outcome is applied, and this pass sets no
            ' new code, so the play ends here.
            glGame(glData.RTSGame).pitch.NeedReRoll = False
            ' Called immediately before Dice.FielderDie is read; the comparison uses whatever
            ' value it leaves there.
            SetFielderDie(False)
            ' The die must be strictly greater. Example: die 4 against a rating of 4 takes the
            ' 020NH branch and sets BaseResult(0) to 5 instead of adding the slot-3 out.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(4) Then
                Anim_Comm.ShowChartBook("RarePlay110", "020H", False, False)
                glGame(glData.RTSGame).ThisPBP.Fielder(3) = 3
                glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            Else
                Anim_Comm.ShowChartBook("RarePlay110", "020NH", False, False)
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            End If
            ' Reached only on the second pass; the first pass makes no CopyBaseAnim call.
            CopyBaseAnim(True)
        End If
    End Sub


    ''' <summary>
    ''' Two-pass steal decided by a re-roll from team Bat (code 5). The second pass reads
    ''' Dice.FielderDie as it already stands, because this method does not call SetFielderDie.
    ''' </summary>
    Public Sub Rare_110_2_1()

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            Anim_Comm.ShowChartBook("RarePlay110", "021", False, False)

            glGame(glData.RTSGame).pitch.NeedReRoll = 5
            glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Speed:CS:SB"
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = False
            ' A die above the speed of fGetRunner(2) gives CaughtStealing(2), and an equal or
            ' lower die gives Steal(2). Example: speed 3 with die 3 takes the Steal branch.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(2).Speed Then
                Anim_Comm.ShowChartBook("RarePlay110", "021H", False, False)
                CaughtStealing(2)
                ' Both outcomes clear BFPBatter and ForwardBatter. The steal outcomes of
                ' Rare_110_6_01 and Rare_110_6_2 and the no-action branch of Rare_110_12_2 clear
                ' the same pair.
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
            Else
                Anim_Comm.ShowChartBook("RarePlay110", "021NH", False, False)
                Steal(2)
                ' Only the steal branch calls CopyBaseAnim here; the caught-stealing branch does
                ' not call it.
                CopyBaseAnim(True)
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' Single pass with no re-roll. A single is recorded with fielder 8, and then the speed of
    ''' fGetRunner(2) is matched against fielder 8's arm. A faster runner sets BaseResult(2) to 8,
    ''' and a slower one takes an out in slot 2 with fielder 2. A tie is settled by the parity of
    ''' fGetInternetDie().
    ''' </summary>
    Public Sub Rare_110_2_2()

        'With OUT changed to ERROR
        'Single to RF
        'R2t Throw:Safe:Out, Double to RF
        'R2ts Throw:Double, Triple, Even:Error, Out & Single

        Anim_Comm.ShowChartBook("RarePlay110", "022", False, False)

        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
        ' The column display is shown only outside Auto mode; the recorded play does not depend on
        ' it.
        If glGame(glData.RTSGame).Auto = False Then
            ShowCol4Fielder(False, True, False)
        End If
        ' The single is applied and animated before the throw is judged. The throw branches then
        ' overwrite BaseResult entries, and the final CopyBaseAnim carries those changes.
        Hit(1, 0)
        CopyBaseAnim(True)
        FireAnimation()

        If fGetRunner(2).Speed > fGetFielderArm(8) Then
            Anim_Comm.ShowChartBook("RarePlay110", "022H", False, False)
            glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8
        ElseIf fGetRunner(2).Speed < fGetFielderArm(8) Then
            Anim_Comm.ShowChartBook("RarePlay110", "022L", False, False)
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 4
        Else
            Anim_Comm.ShowChartBook("RarePlay110", "022E", False, False)

            ' Tie example with speed 3 and arm 3: an internet die of 7 gives 7 Mod 2 = 1, which is
            ' page 022O and the slot-2 out. A die of 4 gives 0 and falls to Case Else, which sets
            ' all three BaseResult slots.
            Select Case fGetInternetDie() Mod 2
                Case 1
                    Anim_Comm.ShowChartBook("RarePlay110", "022O", False, False)

                    ' Fielder(1) already holds 8 from the start of the method, so this assignment
                    ' leaves it unchanged.
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                    glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                    glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 4
                Case Else
                    Anim_Comm.ShowChartBook("RarePlay110", "022E2", False, False)
                    glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8
                    glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 7
                    glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 6
            End Select

        End If

        CopyBaseAnim(True)
    End Sub


    ''' <summary>
    ''' Single pass with ejections. The method first derives two flags, RunnerTeam and BattingTeam,
    ''' and writes a fixed play into ThisPBP. It then uses the pair of flags to choose one of four
    ''' chart pages and which players, if any, are ejected.
    ''' </summary>
    Public Sub Rare_110_3_02()

        'Runner Batter Stays In.
        'H result Pitcher = Single to LF, Batter = Single to RF, Third= Safe
        '5=5, 4 , 3, Batter dbl to pitcher, Pitcher Chooses batter to bat, batter face 4,5,6
        '8=5, 4, 3, BF 4, 5, 6, Batter Choose Pitcher to resume his position, 1,2,3
        '9=5, 4, 3, BF 4, 5, 6, BF 1,2,3
        '10= 5,4,3, Pitcher face 1,2,3
        '11= 5, 4, 3, BF 1,2,3
        '12= 5, 4, 3, 3rd base coach face 1,2,3

        'Select team to Pick Player
        'Base Runner.
        Dim RunnerTeam As Boolean
        'Batting TEam.
        Dim BattingTeam As Boolean

        ' If the runner at Bases(1) is not a pitcher, RunnerTeam needs at least one pinch hitter
        ' on team Bat. If the runner is a pitcher, it needs FindEmergencyPitcher to return True
        ' and team Bat to have no pinch hitters. FindEmergencyPitcher is called only in that
        ' pitcher branch.
        If fRunnerIsPitcher(1) = False Then
            If fGetNoPinchHitters(glGame(glData.RTSGame).Bat) > 0 Then
                RunnerTeam = True
            End If
        Else
            If AI_SubPitcher.FindEmergencyPitcher = True Then
                If fGetNoPinchHitters(glGame(glData.RTSGame).Bat) = 0 Then
                    RunnerTeam = True
                End If
            End If
        End If
        ' BattingTeam comes from the pinch-hitter count of team 1 - Bat, the team whose Field(4)
        ' player can be ejected below.
        If fGetNoPinchHitters(1 - glGame(glData.RTSGame).Bat) > 0 Then
            BattingTeam = True
        End If


        ' The play itself is recorded identically whatever the ejection outcome.
        glGame(glData.RTSGame).ThisPBP.Result = 6
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6
        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
        glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5

        ' Four outcomes follow. Both flags give page 03E and ejections on both teams. RunnerTeam
        ' alone gives 03B. BattingTeam alone gives 03F. Neither flag gives 03NE with no ejection.
        If RunnerTeam = True And BattingTeam = True Then
            Anim_Comm.ShowChartBook("RarePlay110", "03E", False, False)
            ' Bases(1) serves as the BatStats index for team Bat, and the same index picks the
            ' roster ID passed to AddPBPEjection.
            glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Bases(1)).Ejected = True
            If fRunnerIsPitcher(1) = True Then
                ' A runner who is a pitcher is also marked ejected in PitchStats at team Bat's
                ' PitcherUp index.
                glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).Ejected = True
            End If
            Engine_Injury.AddPBPEjection(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Bases(1)).id).ID, 0, glGame(glData.RTSGame).Bat)
            ' NeedSub is set on each team that has a player ejected in this branch.
            glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).NeedSub = True

            ' tp is the BatStats index stored in Field(4) of team 1 - Bat.
            Dim tp As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(4)
            glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(tp).Ejected = True
            Engine_Injury.AddPBPEjection(glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(tp).id).ID, 0, 1 - glGame(glData.RTSGame).Bat)
            glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).NeedSub = True

        ElseIf RunnerTeam = True Then
            Anim_Comm.ShowChartBook("RarePlay110", "03B", False, False)
            glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Bases(1)).Ejected = True
            If fRunnerIsPitcher(1) = True Then
                glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).Ejected = True
            End If
            Engine_Injury.AddPBPEjection(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Bases(1)).id).ID, 0, glGame(glData.RTSGame).Bat)
            glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).NeedSub = True


        ElseIf BattingTeam = True Then
            Anim_Comm.ShowChartBook("RarePlay110", "03F", False, False)
            Dim tp As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(4)
            glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(tp).Ejected = True
            Engine_Injury.AddPBPEjection(glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(tp).id).ID, 0, 1 - glGame(glData.RTSGame).Bat)
            glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).NeedSub = True

        Else
            Anim_Comm.ShowChartBook("RarePlay110", "03NE", False, False)
        End If

        ' Runs for all four outcomes, including the one with no ejection.
        CopyBaseAnim(True)
    End Sub


    ''' <summary>
    ''' Single pass with one fixed layout: three fielders and out flags in slots 1, 2 and 3. There
    ''' is no die, no rating and no CopyBaseAnim call.
    ''' </summary>
    Public Sub Rare_110_4_0()

        'Single 3rd no error outs at home
        'Safe at home
        'Double, No safe at home
        'Triple Followed by out at home

        Anim_Comm.ShowChartBook("RarePlay110", "040", False, False)

        glGame(glData.RTSGame).ThisPBP.Result = 5
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6
        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
        glGame(glData.RTSGame).ThisPBP.Fielder(3) = 3
        glGame(glData.RTSGame).ThisPBP.Out(1) = 1
        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
        glGame(glData.RTSGame).ThisPBP.Out(3) = 1
        glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 2
        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 1
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1

    End Sub


    ''' <summary>
    ''' Three-pass play. Pass one makes fielder 2 the error fielder and asks team 1 - Bat for code
    ''' 2. Pass two reads pitch.err: if it is set, Result becomes 11 and a second re-roll (code 25)
    ''' follows; if not, the play ends in PassedBall. Pass three judges a throw against fielder 7's
    ''' arm.
    ''' </summary>
    Public Sub Rare_110_4_12()

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then

            Anim_Comm.ShowChartBook("RarePlay110", "041", False, False)
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
            ' ErrorFielder is copied into both pitch and ThisPBP so the two values match.
            glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
            glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
            glGame(glData.RTSGame).pitch.NeedReRoll = 2
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        End If

        ' The HaveDoubleReRolled = False test stops this block from running again on the third
        ' entry if HaveReRolled is still True.
        If glGame(glData.RTSGame).pitch.HaveReRolled = True And glGame(glData.RTSGame).pitch.HaveDoubleReRolled = False Then
            ' The request is cleared first, so after this pass NeedReRoll is nonzero only when
            ' pitch.err was True and code 25 was set below.
            glGame(glData.RTSGame).pitch.NeedReRoll = False
            If glGame(glData.RTSGame).pitch.err = True Then
                Anim_Comm.ShowChartBook("RarePlay110", "041H", False, False)

                glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
                glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                glGame(glData.RTSGame).ThisPBP.Result = 11
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 7
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6

                glGame(glData.RTSGame).pitch.NeedReRoll = 25
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                glGame(glData.RTSGame).ReRollString_New = "Arm:Safe:OUT"

                Anim_Comm.ShowChartBook("RarePlay110", "041H1", False, False)

            Else
                Anim_Comm.ShowChartBook("RarePlay110", "041NH", False, False)
                PassedBall()
                CopyBaseAnim(True)
            End If
        End If

        ' On the third pass, Result is set to 35 and PutPassedBall(2) runs before the throw is
        ' decided, and both batter flags are cleared.
        If glGame(glData.RTSGame).pitch.HaveDoubleReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = False
            glGame(glData.RTSGame).ThisPBP.BFPBatter = False
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = False

            glGame(glData.RTSGame).ThisPBP.Result = 35
            PutPassedBall(2)
            SetFielderDie(False)
            ' Example with arm 3: die 5 gives page 041H2 and BaseResult(1) of 7. Die 3 gives
            ' 041NH2, with BaseResult(1) set to 3 and an out in slot 2 by fielders 7 and 5.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderArm(7) Then
                Anim_Comm.ShowChartBook("RarePlay110", "041H2", False, False)
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 7
            Else
                Anim_Comm.ShowChartBook("RarePlay110", "041NH2", False, False)
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 3
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            End If
            CopyBaseAnim(True)
        End If


    End Sub


    ''' <summary>
    ''' Up to three passes. Pass one records a single and, unless fSingleWins is True, sets
    ''' BaseResult(2) to 8 and asks team Bat for code 4. Pass two tests the speed of fGetRunner(1)
    ''' and may ask for code 3. Pass three tests the batter's speed.
    ''' </summary>
    Public Sub Rare_110_5_01()

        'Roll Single
        'Runner Safe thrown Out
        'Runner Out throwm Safe
        'Runner out thrown out throw Out & Single
        ''SINGLE  

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ' This handler is reached only with 0 or 1 out, so 8 + Outs is 8 or 9. The later
            ' passes use the same sum as Fielder(1).
            glComm.DirF = UCase(fGetFieldPos(8 + glGame(glData.RTSGame).Outs))
            ' When fSingleWins is True no re-roll is requested, so the play ends after this pass
            ' as a plain single.
            If fSingleWins(False) = True Then
                Anim_Comm.ShowChartBook("RarePlay110", "050GW", False, False)
                Hit(1, 0)
            Else
                Anim_Comm.ShowChartBook("RarePlay110", "050", False, False)
                Hit(1, 0)
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8
                glGame(glData.RTSGame).pitch.NeedReRoll = 4
                glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                glGame(glData.RTSGame).ReRollString_New = "Speed:OUT:Safe"
            End If
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True And glGame(glData.RTSGame).pitch.HaveDoubleReRolled = False Then
            glGame(glData.RTSGame).pitch.NeedReRoll = False
            SetFielderDie(False)
            ' Example with speed 4: die 5 records an out in slot 2 with fielder 5 and sets
            ' BaseResult(1) to 3. Die 4 sets BaseResult(1) to 7 and requests a second re-roll.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(1).Speed Then
                Anim_Comm.ShowChartBook("RarePlay110", "050H", False, False)
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8 + glGame(glData.RTSGame).Outs
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 3

            Else
                Anim_Comm.ShowChartBook("RarePlay110", "050NH", False, False)
                ' NeedReRoll was cleared a few lines above; setting 3 here requests the roll read
                ' in the HaveDoubleReRolled block.
                glGame(glData.RTSGame).pitch.NeedReRoll = 3
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 7
                glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                glGame(glData.RTSGame).ReRollString_New = "Speed:OUT:Safe"
            End If
        End If

        If glGame(glData.RTSGame).pitch.HaveDoubleReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = False
            SetFielderDie(False)
            ' A die above fGetBatterSpeed records an out in slot 3 through fielders 6 and 4, with
            ' BaseResult(0) set to 2. Otherwise BaseResult(0) becomes 6.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetBatterSpeed() Then
                Anim_Comm.ShowChartBook("RarePlay110", "050H2", False, False)
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8 + glGame(glData.RTSGame).Outs
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                glGame(glData.RTSGame).ThisPBP.Fielder(3) = 4
                glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 2
            Else
                Anim_Comm.ShowChartBook("RarePlay110", "050NH2", False, False)
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 6
            End If
        End If

        ' Sits outside every If, so it runs at the end of each pass, including the first.
        CopyBaseAnim(True)
    End Sub


    ''' <summary>
    ''' Two passes, used with two outs. A single is recorded, and unless fSingleWins is True, team
    ''' Bat re-rolls (code 5) against the speed of fGetRunner(2).
    ''' </summary>
    Public Sub Rare_110_5_2()

        '2nd & 3rd result
        'Safe Out & Single
        'Out Safe & Out

        'Single to CF
        'Throw to Second
        'Rare Safe Out
        'Rare Out Out
        'Same every way.
        'Single
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            If fSingleWins(False) = True Then
                Anim_Comm.ShowChartBook("RarePlay110", "052GW", False, False)
                Hit(1, 0)
            Else
                Anim_Comm.ShowChartBook("RarePlay110", "052", False, False)
                Hit(1, 0)
                glGame(glData.RTSGame).pitch.NeedReRoll = 5
                glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                glGame(glData.RTSGame).ReRollString_New = "Speed:OUT:Safe"
            End If
            ' Pass one copies the single to the animation; pass two copies again after the throw
            ' result.
            CopyBaseAnim(True)
        End If
        'Throw
        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = False
            SetFielderDie(False)
            ' A die above the speed records an out in slot 2 by fielders 7 and 2, with
            ' BaseResult(2) set to 4. Otherwise the out goes to slot 3 with pitch.OUT3 set, and
            ' BaseResult 0, 1 and 2 become 2, 7 and 8.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(2).Speed Then
                Anim_Comm.ShowChartBook("RarePlay110", "052H", False, False)
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 4
            Else
                Anim_Comm.ShowChartBook("RarePlay110", "052NH", False, False)
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                glGame(glData.RTSGame).ThisPBP.Fielder(3) = 6
                glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                glGame(glData.RTSGame).pitch.OUT3 = True
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 2
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 7
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8

            End If

            CopyBaseAnim(True)
        End If

    End Sub


    ''' <summary>
    ''' Pass one shows page 060 and sets pitch.CBOption to 25, with no NeedReRoll code. Pass two
    ''' marks the play as a steal and compares Dice.FielderDie, which this method does not refresh,
    ''' with the speed of fGetRunner(2).
    ''' </summary>
    Public Sub Rare_110_6_01()

        'Rearange Chartbook
        'R1 Double Steal
        'R1 Triple rolled FOURTH ROW
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            Anim_Comm.ShowChartBook("RarePlay110", "060", False, False)
            glGame(glData.RTSGame).pitch.CBOption = 25 '/Triple R1
        End If

        ' Set on every entry, outside both If blocks, and always to team Bat.
        glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = False
            glGame(glData.RTSGame).ThisPBP.Steal = True
            ' Example with speed 3: die 4 gives CaughtStealing(2) and die 3 gives Steal(2). Both
            ' branches set BaseResult(1) to 6 and clear the batter flags.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(2).Speed Then
                Anim_Comm.ShowChartBook("RarePlay110", "060H", False, False)

                CaughtStealing(2)
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
            Else
                Anim_Comm.ShowChartBook("RarePlay110", "060NH", False, False)
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False

                Steal(2)
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
            End If
            CopyBaseAnim(True)
        End If

    End Sub

    ''' <summary>
    ''' Follows the same pattern as Rare_110_6_01 with CBOption 26. Pass two uses
    ''' pitch.OptionSelected as the fGetRunner index for the speed test and for CaughtStealing.
    ''' </summary>
    Public Sub Rare_110_6_2()
        'rearance Chartbook, Triple R2
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            Anim_Comm.ShowChartBook("RarePlay110", "062", False, False)
            glGame(glData.RTSGame).pitch.CBOption = 26 'Triple R2
        End If
        glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = False
            ' Format with an empty pattern gives the plain number, so an OptionSelected of 3 sets
            ' Misc to BN3.
            glComm.Misc = "BN" & Format(glGame(glData.RTSGame).pitch.OptionSelected, "")
            glGame(glData.RTSGame).ThisPBP.Steal = True
            If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(glGame(glData.RTSGame).pitch.OptionSelected).Speed Then
                Anim_Comm.ShowChartBook("RarePlay110", "062H", False, False)

                CaughtStealing(glGame(glData.RTSGame).pitch.OptionSelected)
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
            Else
                Anim_Comm.ShowChartBook("RarePlay110", "062NH", False, False)

                Steal(2)

                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
            End If
            CopyBaseAnim(True)
        End If

    End Sub


    ''' <summary>
    ''' Single pass with no re-roll. Fielder 5's defense rating alone picks one of four fixed
    ''' layouts, and that rating is also written to glComm.Misc as text.
    ''' </summary>
    Public Sub Rare_110_7_01()
        'Single 3rd, Not follow
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 5
        glGame(glData.RTSGame).ThisPBP.Result = 6
        Anim_Comm.ShowChartBook("RarePlay110", "070", False, False)
        glComm.Misc = Format(fGetFielderDef(5), "")
        ' Ratings 1, 2 and 3 each have a page, and any other value, such as 0 or 4, takes Case
        ' Else with page 0704. Ratings 1 and 2 flag outs in slots 1 and 2, rating 3 in slots 2 and
        ' 3, and Case Else in slot 2 only.
        Select Case fGetFielderDef(5)
            Case 1
                Anim_Comm.ShowChartBook("RarePlay110", "0701", False, False)
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                glGame(glData.RTSGame).ThisPBP.Out(1) = 1
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 3
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            Case 2
                Anim_Comm.ShowChartBook("RarePlay110", "0702", False, False)
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                glGame(glData.RTSGame).ThisPBP.Out(1) = 1
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 3
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            Case 3
                Anim_Comm.ShowChartBook("RarePlay110", "0703", False, False)
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                glGame(glData.RTSGame).ThisPBP.Fielder(3) = 3
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            Case Else
                Anim_Comm.ShowChartBook("RarePlay110", "0704", False, False)
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
        End Select
        CopyBaseAnim(True)
    End Sub


    Public Sub Rare_110_7_2()
        'Force Triple
        Anim_Comm.ShowChartBook("RarePlay110", "072", False, False)
        ' Result 18 and all three BaseResult slots are set directly, with no rating or die
        ' involved.
        glGame(glData.RTSGame).ThisPBP.Result = 18
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
        glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7

        CopyBaseAnim(True)
    End Sub

    ''' <summary>
    ''' Pass one sets CBOption 27 and shows page 080. Pass two records a bunt with fielder 1 and
    ''' lets a fresh FielderDie pick the outcome.
    ''' </summary>
    Public Sub Rare_110_8_01()
        'Rearange Chartbook
        'Safety Bunt    
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            Anim_Comm.ShowChartBook("RarePlay110", "080", False, False)
            glGame(glData.RTSGame).pitch.CBOption = 27
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = False
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
            SetFielderDie(False)
            ShowRP6Table(True, True)
            glGame(glData.RTSGame).ThisPBP.Bunt = True
            ' Dice 1, 2, 3 and 5 call SACBatter(True). Die 4 sets Result 6 with an out in slot 2
            ' by fielders 1 and 5. Die 6 gives Hit(1, 0). Any other value matches no Case, so only
            ' the final CopyBaseAnim runs.
            Select Case glGame(glData.RTSGame).Dice.FielderDie
                Case 1, 2, 3, 5
                    Anim_Comm.ShowChartBook("RarePlay110", "0801235", False, False)

                    SACBatter(True)

                Case 4
                    glGame(glData.RTSGame).ThisPBP.Result = 6
                    Anim_Comm.ShowChartBook("RarePlay110", "0804", False, False)
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
                    glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                    glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                    glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                    glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 3
                Case 6
                    Anim_Comm.ShowChartBook("RarePlay110", "0806", False, False)
                    Hit(1, 0)
            End Select
            CopyBaseAnim(True)
        End If
    End Sub

    ''' <summary>
    ''' Single pass. Unless fSingleWins is True, a single is recorded and the speed of
    ''' fGetRunner(2), lowered by at most one, is matched against fielder 9's arm.
    ''' </summary>
    Public Sub Rare_110_8_2()

        'Single C
        'Runner Safe Throw Safe
        'Runner out, throw safe &out
        Dim th As Integer = 0
        If fSingleWins(False) = True Then
            Anim_Comm.ShowChartBook("RarePlay110", "082GW", False, False)
            Hit(1, 0)
        Else
            Anim_Comm.ShowChartBook("RarePlay110", "082", False, False)
            th = fGetRunner(2).Speed

            ' The ElseIf chain applies at most one reduction, from the first true test among
            ' pitcher hold 5, fielder 6 defense 1 and fielder 4 defense 1. Example: speed 4 with
            ' hold 5 gives th 3, so arm 4 beats it and records the slot-2 out. Without the
            ' reduction, arm 4 against 4 is not greater.
            If fGetPitcherHold() = 5 Then
                th -= 1
                Anim_Comm.ShowChartBook("RarePlay110", "082P", False, False)
            ElseIf fGetFielderDef(6) = 1 Then
                Anim_Comm.ShowChartBook("RarePlay110", "082SS", False, False)
                th -= 1
            ElseIf fGetFielderDef(4) = 1 Then
                Anim_Comm.ShowChartBook("RarePlay110", "0822B", False, False)
                th -= 1
            End If

            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9
            ' Unlike Rare_110_2_2 and Rare_110_12_0, this call runs whatever the Auto setting.
            ShowCol4Fielder(False, True, False)
            Hit(1, 0)
            CopyBaseAnim(True)
            FireAnimation()
            ' The arm must be strictly greater than th; on a tie, BaseResult(2) becomes 8 and
            ' BaseResult(1) becomes 7.
            If fGetFielderArm(9) > th Then
                Anim_Comm.ShowChartBook("RarePlay110", "082H", False, False)
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 4
            Else
                Anim_Comm.ShowChartBook("RarePlay110", "082NH", False, False)
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 7

            End If
        End If
        ' Also runs after the fSingleWins branch, which has no other CopyBaseAnim call.
        CopyBaseAnim(True)
    End Sub

    ''' <summary>
    ''' Three passes with no CopyBaseAnim call. A line out to fielder 7 is followed by an arm
    ''' re-roll (code 21) from team 1 - Bat. A die not above that arm records an out in slot 2 and
    ''' hands team Bat a speed re-roll (code 4).
    ''' </summary>
    Public Sub Rare_110_9_0()


        'Line out Left PU
        'RW With Error=Pop Out
        'Advance Out Double,OUT or Safe

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            Anim_Comm.ShowChartBook("RarePlay110", "090", False, False)
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7
            LineOut()
            glGame(glData.RTSGame).pitch.NeedReRoll = 21
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Arm:Safe:OUT"
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True And glGame(glData.RTSGame).pitch.HaveDoubleReRolled = False Then
            glGame(glData.RTSGame).pitch.NeedReRoll = False
            SetFielderDie(False)
            ' A die above fielder 7's arm ends the play on page 090H with nothing else changed.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderArm(7) Then
                Anim_Comm.ShowChartBook("RarePlay110", "090H", False, False)
            Else
                Anim_Comm.ShowChartBook("RarePlay110", "090NH", False, False)
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 2
                glGame(glData.RTSGame).pitch.NeedReRoll = 4
                glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                glGame(glData.RTSGame).ReRollString_New = "Speed:OUT:Safe"
            End If
        End If
        If glGame(glData.RTSGame).pitch.HaveDoubleReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = False
            SetFielderDie(False)
            ' Example with speed 2: die 3 gives page 090H2, an out in slot 3 with fielder 3, and
            ' BaseResult(1) of 1. Die 2 gives 090NH2 with no further change.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(1).Speed Then
                Anim_Comm.ShowChartBook("RarePlay110", "090H2", False, False)
                glGame(glData.RTSGame).ThisPBP.Fielder(3) = 3
                glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 1
            Else
                Anim_Comm.ShowChartBook("RarePlay110", "090NH2", False, False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Two passes with no CopyBaseAnim call. Team 1 - Bat re-rolls (code 7), and the die is
    ''' compared three ways with fielder 1's defense rating.
    ''' </summary>
    Public Sub Rare_110_9_1()
        'Strkeout
        'Strikeout RM
        'At 1st Def:Out Throw:DP,
        'Def Even Roll Out At first reroll Arm:Safe:Out
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            Anim_Comm.ShowChartBook("RarePlay110", "091", False, False)
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
            glGame(glData.RTSGame).pitch.NeedReRoll = 7
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Def:DP:OUT"
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = False
            SetFielderDie(False)
            ' Above the rating gives outs in slots 2 and 3 by fielders 6 and 3. Equal gives one
            ' out in slot 2 by fielder 6 with BaseResult(0) of 5. Below gives one out in slot 2 by
            ' fielder 3. Example with rating 3: die 4 gives 091H, die 3 gives 091E, die 2 gives
            ' 091L.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(1) Then
                Anim_Comm.ShowChartBook("RarePlay110", "091H", False, False)

                glGame(glData.RTSGame).ThisPBP.Result = 6
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                glGame(glData.RTSGame).ThisPBP.Fielder(3) = 3
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
            ElseIf glGame(glData.RTSGame).Dice.FielderDie = fGetFielderDef(1) Then
                Anim_Comm.ShowChartBook("RarePlay110", "091E", False, False)

                glGame(glData.RTSGame).ThisPBP.Result = 6
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
            Else
                Anim_Comm.ShowChartBook("RarePlay110", "091L", False, False)

                glGame(glData.RTSGame).ThisPBP.Result = 6
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
            End If
        End If
    End Sub

    ''' <summary>
    ''' Up to three passes, with every re-roll made by team 1 - Bat. Code 7 tests fielder 1's
    ''' defense. A die not above it leads to code 8, which tests fielder 3's defense on the third
    ''' pass.
    ''' </summary>
    Public Sub Rare_110_9_2()
        'Strikeout
        'At 1st OUT OR DOUBLE PLAY:Derende
        'At 1st OUT OR Error:Throw
        'F allowed:Solo Double Play
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            Anim_Comm.ShowChartBook("RarePlay110", "092", False, False)
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
            glGame(glData.RTSGame).pitch.NeedReRoll = 7
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Def:OUT:Error?"
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True And glGame(glData.RTSGame).pitch.HaveDoubleReRolled = False Then
            glGame(glData.RTSGame).pitch.NeedReRoll = False
            SetFielderDie(False)
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(1) Then
                Anim_Comm.ShowChartBook("RarePlay110", "092H", False, False)

                glGame(glData.RTSGame).ThisPBP.Result = 6 'out
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            Else
                Anim_Comm.ShowChartBook("RarePlay110", "092NH", False, False)
                ' Fielder(2) is set to 3 before the second re-roll and is left as is by both
                ' third-pass outcomes.
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3

                glGame(glData.RTSGame).pitch.NeedReRoll = 8
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                glGame(glData.RTSGame).ReRollString_New = "Def:OUT:ERROR"

            End If
        End If

        If glGame(glData.RTSGame).pitch.HaveDoubleReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = False
            SetFielderDie(False)
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(3) Then
                Anim_Comm.ShowChartBook("RarePlay110", "092H2", False, False)

                glGame(glData.RTSGame).ThisPBP.Result = 6 'out
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            Else
                Anim_Comm.ShowChartBook("RarePlay110", "092NH2", False, False)
                ' Besides Result 11, this branch sets pitch.err and writes 1 into both
                ' ErrorFielder copies. It is the only place in this method that calls
                ' CopyBaseAnim.
                glGame(glData.RTSGame).ThisPBP.Result = 11 'Error
                glGame(glData.RTSGame).pitch.err = True
                glGame(glData.RTSGame).pitch.ErrorFielder = 1
                glGame(glData.RTSGame).ThisPBP.ErrorFielder = 1

                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
                CopyBaseAnim(True)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Single pass with a fixed layout for 0 or 1 out. Page 1000 is added only with no outs, and
    ''' the recorded play is the same either way.
    ''' </summary>
    Public Sub Rare_110_10_01()
        '3-6-4 DP
        Anim_Comm.ShowChartBook("RarePlay110", "100", False, False)
        glGame(glData.RTSGame).ThisPBP.Result = 6
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6
        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
        glGame(glData.RTSGame).ThisPBP.Fielder(3) = 3
        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
        glGame(glData.RTSGame).ThisPBP.Out(3) = 1
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
        If glGame(glData.RTSGame).Outs = 0 Then
            Anim_Comm.ShowChartBook("RarePlay110", "1000", False, False)
        End If
        CopyBaseAnim(True)
    End Sub


    ''' <summary>
    ''' Two passes. Fielder 6 becomes the error fielder and code 2 is requested of team 1 - Bat, the
    ''' same pairing Rare_110_4_12 uses before reading pitch.err. Pass two branches on pitch.err.
    ''' </summary>
    Public Sub Rare_110_10_2()
        '3-6-E2
        'OUT At first Throw Did pull Pop Out?
        'Pull Pop Out
        'Other player Even Error
        glGame(glData.RTSGame).ThisPBP.Result = 6

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then

            Anim_Comm.ShowChartBook("RarePlay110", "102", False, False)
            glGame(glData.RTSGame).pitch.NeedReRoll = 2
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6
            glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
            glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = False
            If glGame(glData.RTSGame).pitch.err = True Then
                Anim_Comm.ShowChartBook("RarePlay110", "102E", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 11
                ' The error branch advances runners through AdvanceRunnersChartBook(1) and then
                ' sets BaseResult(0) to 5. The other branch records an out in slot 2 by fielder 3,
                ' with BaseResult(0) of 1.
                AdvanceRunnersChartBook(1)
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            Else
                Anim_Comm.ShowChartBook("RarePlay110", "102NE", False, False)
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            End If

            CopyBaseAnim(True)
        End If

    End Sub


    Public Sub rare_110_11_01()
        'Double play result
        Anim_Comm.ShowChartBook("RarePlay110", "110", False, False)
        ' A fixed layout: one out in slot 2 by fielders 8 and 6, with BaseResult 0, 1 and 2 set to
        ' 5, 2 and 7.
        glGame(glData.RTSGame).ThisPBP.Result = 6
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6

        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
        glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
        CopyBaseAnim(True)
    End Sub


    ''' <summary>
    ''' Two passes. The re-roll from team 1 - Bat (code 7) is compared with fielder 6's defense: a
    ''' die above it gives LineOut, and otherwise the play becomes Hit(1, 1).
    ''' </summary>
    Public Sub rare_110_11_2()
        'Force Pop Out?
        'Out Double
        'Out Single
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            Anim_Comm.ShowChartBook("RarePlay110", "112", False, False)
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6
            glGame(glData.RTSGame).pitch.NeedReRoll = 7
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Def:OUT:Single"
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = False
            SetFielderDie(False)
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(6) Then
                Anim_Comm.ShowChartBook("RarePlay110", "112H", False, False)

                ' This branch makes no CopyBaseAnim call; only the hit branch does.
                LineOut()
            Else
                Anim_Comm.ShowChartBook("RarePlay110", "112NH", False, False)
                Hit(1, 1)
                CopyBaseAnim(True)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Single pass with no CopyBaseAnim call. After LineOut with fielder 9, fielder 9's arm is
    ''' compared with the speed of fGetRunner(1).
    ''' </summary>
    Public Sub Rare_110_12_0()
        'Line Out Left PU, Center Fielder can Throw but safe arm wins
        Anim_Comm.ShowChartBook("RarePlay110", "120", False, False)
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9
        If glGame(glData.RTSGame).Auto = False Then
            ShowCol4Fielder(False, True, False)
        End If
        LineOut()
        ' Example: arm 4 against speed 3 gives page 120H, an out in slot 2 with fielder 3, and
        ' BaseResult(1) of 1. Arm 3 against speed 3 gives 120NH with no change.
        If fGetFielderArm(9) > fGetRunner(1).Speed Then
            Anim_Comm.ShowChartBook("RarePlay110", "120H", False, False)
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 1

        Else
            Anim_Comm.ShowChartBook("RarePlay110", "120NH", False, False)

        End If
    End Sub


    Public Sub Rare_110_12_1()

        'Single RF 1
        'Runner Safe SAfe
        'Runner out Safe
        If fSingleWins(False) = True Then
            Anim_Comm.ShowChartBook("RarePlay110", "121GW", False, False)
            Hit(1, 0)
        Else
            Anim_Comm.ShowChartBook("RarePlay110", "121", False, False)
            Hit(1, 1)
        End If
        CopyBaseAnim(True)
    End Sub

    ''' <summary>
    ''' Two passes. Team 1 - Bat re-rolls (code 15), and then SetFielderDie(True) and ShowHRTableNew
    ''' run before a die test whose threshold depends on fHome and fVisitor.
    ''' </summary>
    Public Sub Rare_110_12_2()

        'Home Run If Pitcher=ODD
        'Visitor = Under
        '1,2

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            Anim_Comm.ShowChartBook("RarePlay110", "122", False, False)
            glGame(glData.RTSGame).pitch.NeedReRoll = 15
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            SetFielderDie(True)
            ShowHRTableNew()
            glGame(glData.RTSGame).pitch.NeedReRoll = False
            Dim ToBed As Boolean = False
            ' fHome is tested first, so it wins if both tests would be True. Home needs a die
            ' above 5, visitor a die above 1, and otherwise the die must be even. Examples: home
            ' with die 6 gives Hit(4, 0), home with die 5 gives NoActionPitch, and neither with
            ' die 3 gives NoActionPitch.
            If fHome() Then
                ToBed = (glGame(glData.RTSGame).Dice.FielderDie > 5)
            ElseIf fVisitor() Then
                ToBed = (glGame(glData.RTSGame).Dice.FielderDie > 1)
            Else
                ToBed = (glGame(glData.RTSGame).Dice.FielderDie Mod 2 = 0)
            End If

            If ToBed = False Then
                Anim_Comm.ShowChartBook("RarePlay110", "122O", False, False)
                ' The no-action branch clears both batter flags and makes no CopyBaseAnim call;
                ' the Hit branch calls it.
                NoActionPitch()
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
            Else
                Anim_Comm.ShowChartBook("RarePlay110", "122E", False, False)
                Hit(4, 0)
                CopyBaseAnim(True)
            End If
        End If
    End Sub

End Module
