''' <summary>
''' Applies the answer to a pending chart-book option for the current game, glGame(glData.RTSGame),
''' after the choice has been made. In an online game it first sends that choice to the other side
''' when this side owns the option. It then clears the pending-option state and branches on the
''' option code to show the matching chart-book entries. Each branch either settles the play at once
''' on ThisPBP (outs, fielders, base results, hits, steals), sets up a reroll through NeedReRoll,
''' ReRollTeam and ReRollString_New, or hands off to another option code. Last, unless the option
''' team decides automatically, it gives control back to pitching and calls FallThrough when nothing
''' further is pending.
''' </summary>
Module Engine_Chartbook_Options_Finish
    Public Sub FinishOption()
        Dim Opt As Integer = glGame(glData.RTSGame).pitch.CBOption
        If glInternet.Connected Then
            ' The side that owns the option sends the selection made; the other side waits for it
            ' in FallThrough.
            If glGame(glData.RTSGame).pitch.OptionTeam = (1 - glGame(glData.RTSGame).Bat) And AmIFieldingTeam() Then
                ' The message is the "#OPTION:" prefix followed by the selected number formatted
                ' as text, e.g. "#OPTION:2".
                SendMessage("#OPTION:" & Format(glGame(glData.RTSGame).pitch.OptionSelected))
            End If
            If glGame(glData.RTSGame).pitch.OptionTeam = glGame(glData.RTSGame).Bat And AmIBattingTeam() Then
                SendMessage("#OPTION:" & Format(glGame(glData.RTSGame).pitch.OptionSelected))
            End If
        End If
        ' The pending option is cleared before the branches run, not after, so a branch can set
        ' CBOption again to chain to a second option (option 10 sets 18). Clearing it afterwards
        ' would wipe that chain out.
        glGame(glData.RTSGame).pitch.CBOption = 0
        ' The received value and the waiting flag are reset together, so the next option does not
        ' start with a leftover answer or a wait still set.
        glInternet.OptionReceived = 0
        glInternet.WaitOption = False

        ' Across these cases the meaning of OptionSelected is not uniform. In 27, 31, 25, 23 and
        ' 24 the value 2 takes the no-action path, while in 22, 30 and 20 the value 1 does. An
        ' option code that no case matches changes nothing here, but the closing block still runs.
        Select Case Opt
            Case 27
                ' Selection 2 ends the pitch with no action; NoActionPitch is followed by clearing
                ' both batter flags. Any other value starts a reroll of type 35 for the batting
                ' side, with an empty reroll string.
                If glGame(glData.RTSGame).pitch.OptionSelected = 2 Then
                    ShowChartBook("RarePlay110", "080No", False, False)
                    NoActionPitch()
                    glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                    glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                Else
                    ShowChartBook("RarePlay110", "080Bunt", False, False)
                    ' ShowRP6Table is called here with (True, True), while option 23 calls it with
                    ' (True, False).
                    ShowRP6Table(True, True)
                    glGame(glData.RTSGame).pitch.NeedReRoll = 35
                    glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                    ' The reroll string is set to empty here so that no earlier value is left
                    ' behind; branches that do not assign ReRollString_New keep whatever it held
                    ' before.
                    glGame(glData.RTSGame).ReRollString_New = ""
                End If

            Case 22
                ' Selection 1 ends the pitch with no action; any other value sets reroll 6 for the
                ' batting side with the string "Speed:OUT:Safe".
                If glGame(glData.RTSGame).pitch.OptionSelected = 1 Then
                    ShowChartBook("RarePlay001", "040Hold", False, False)
                    NoActionPitch()
                    glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                    glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                Else
                    ShowChartBook("RarePlay001", "040Home", False, False)
                    glGame(glData.RTSGame).pitch.NeedReRoll = 6
                    glGame(glData.RTSGame).ReRollString_New = "Speed:OUT:Safe"
                    glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                End If

            Case 32 'Steal HR Fly
                ' The reroll type is derived from the selection; for example, selection 1 gives
                ' NeedReRoll 4 and RunnerChoice 1. The same number also goes into glComm.Misc,
                ' here "BNS1".
                glGame(glData.RTSGame).pitch.NeedReRoll = glGame(glData.RTSGame).pitch.OptionSelected + 3
                glGame(glData.RTSGame).pitch.RunnerChoice = glGame(glData.RTSGame).pitch.OptionSelected
                glComm.Misc = "BNS" & Format(glGame(glData.RTSGame).pitch.OptionSelected)
                ' The first chart-book key is built from the selection (e.g. "070C1"), and the
                ' fixed "070R" entry is shown after it.
                ShowChartBook("RarePlay111", "070C" & Format(glGame(glData.RTSGame).pitch.OptionSelected), False, False)
                ShowChartBook("RarePlay111", "070R", False, False)
                glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                glGame(glData.RTSGame).ReRollString_New = "Speed:OUT:Safe"

            Case 31 'FW Swing
                ' Selection 2 ends the pitch with no action. Any other value records Fielder(1) =
                ' 9, applies FlyOut, sets BaseResult(3) = 8 and then refreshes the base animation.
                If glGame(glData.RTSGame).pitch.OptionSelected = 2 Then
                    NoActionPitch()
                    glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                    glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                    ShowChartBook("RarePlay111", "060D", False, False)
                Else
                    ShowChartBook("RarePlay111", "060C", False, False)
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9
                    FlyOut()
                    ' BaseResult(3) is set after FlyOut, so it replaces anything FlyOut may have
                    ' written for that slot before CopyBaseAnim reads it.
                    glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
                    CopyBaseAnim(True)
                End If


            Case 30 'Runners Secondary
                ' Selection 1 ends the pitch with no action; any other value sets up reroll 6 for
                ' the batting side with the string "Speed:CS:SB".
                If glGame(glData.RTSGame).pitch.OptionSelected = 1 Then
                    ShowChartBook("RarePlay111", "032Hold", False, False)
                    NoActionPitch()
                    glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                    glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                Else
                    ShowChartBook("RarePlay111", "032Steal", False, False)
                    glGame(glData.RTSGame).pitch.NeedReRoll = 6
                    glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).ReRollString_New = "Speed:CS:SB"
                End If


            Case 29 'SB/CS HR Strike

                ' There are three outcomes here: selection 1 steals from slot 1, selection 2
                ' records a caught stealing, and any other value goes to a die roll.
                If glGame(glData.RTSGame).pitch.OptionSelected = 1 Then

                    ShowChartBook("RarePlay101", "09SB", False, False)
                    Steal(1)
                    glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                    glGame(glData.RTSGame).ThisPBP.ForwardBatter = False

                ElseIf glGame(glData.RTSGame).pitch.OptionSelected = 2 Then
                    ' With two outs a different chart entry, "09220", is shown; the outcome
                    ' written to ThisPBP below is the same either way.
                    If glGame(glData.RTSGame).Outs = 2 Then
                        ShowChartBook("RarePlay101", "09220", False, False)
                    Else
                        ShowChartBook("RarePlay101", "092", False, False)
                    End If
                    ' After CaughtStealing(1), four fielders and BaseResult(3) are written, and
                    ' the Out flags are set so that slot 4 is marked and slot 2 is cleared.
                    CaughtStealing(1)
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                    glGame(glData.RTSGame).ThisPBP.Fielder(3) = 3
                    glGame(glData.RTSGame).ThisPBP.Fielder(4) = 4
                    glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
                    glGame(glData.RTSGame).ThisPBP.NoSteal = 3

                    glGame(glData.RTSGame).ThisPBP.Out(4) = 1
                    glGame(glData.RTSGame).ThisPBP.Out(2) = 0
                    glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                    glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                Else
                    ShowChartBook("RarePlay101", "09H", False, False)
                    ' Only the parity of the die decides the result. An odd roll (e.g. 3) records
                    ' a caught stealing from slot 3 with its fielders and base results; an even
                    ' roll (e.g. 4) calls Steal for slot 3 and then slot 1.
                    Dim X As Integer = fGetInternetDie()
                    If X Mod 2 = 1 Then
                        ShowChartBook("RarePlay101", "09O", False, False)
                        CaughtStealing(3)
                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                        glGame(glData.RTSGame).ThisPBP.Fielder(3) = 2
                        glGame(glData.RTSGame).ThisPBP.Out(1) = 0
                        glGame(glData.RTSGame).ThisPBP.Out(2) = 0
                        glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                        glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 4
                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6

                        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                    Else
                        ShowChartBook("RarePlay101", "09E", False, False)
                        ' Steal(3) is called before Steal(1); the runner in the higher slot is
                        ' moved first.
                        Steal(3)
                        Steal(1)
                        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                    End If
                End If
                ' The base animation is copied once after all three selection paths.
                CopyBaseAnim(True)

            Case 28 'DP Bunt ROE
                ' Selection 1 settles the play at once: two fielders, Result 6, Out(2), and
                ' BaseResult entries for slots 0, 1 and 3. Any other value records an error by
                ' fielder 6 and gives reroll 2 to the fielding side (1 - Bat).
                If glGame(glData.RTSGame).pitch.OptionSelected = 1 Then
                    ShowChartBook("RarePlay101", "070Plate", False, False)
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                    glGame(glData.RTSGame).ThisPBP.Result = 6
                    glGame(glData.RTSGame).ThisPBP.Out(2) = 1

                    glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                    glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                    glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 4
                    CopyBaseAnim(True)
                Else
                    ShowChartBook("RarePlay101", "070DP", False, False)

                    glGame(glData.RTSGame).pitch.ErrorFielder = 6
                    ' ErrorFielder is kept in pitch and copied into ThisPBP, so both places hold
                    ' the same fielder.
                    glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder

                    glGame(glData.RTSGame).pitch.NeedReRoll = 2

                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat

                End If

            Case 25 'Lead F1 / Secondary
                ' Selection 2 ends the pitch with no action; any other value sets reroll 5 for the
                ' batting side with the string "Speed:CS:SB".
                If glGame(glData.RTSGame).pitch.OptionSelected = 2 Then
                    ShowChartBook("RarePlay110", "060Hold", False, False)
                    NoActionPitch()
                    glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                    glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                Else
                    ShowChartBook("RarePlay110", "060Steal", False, False)
                    glGame(glData.RTSGame).pitch.NeedReRoll = 5
                    glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).ReRollString_New = "Speed:CS:SB"
                End If

            Case 26 'Secondary
                If glGame(glData.RTSGame).pitch.OptionSelected = 2 Then
                    ShowChartBook("RarePlay110", "0622", False, False)
                Else
                    ShowChartBook("RarePlay110", "0621", False, False)
                End If
                ' The reroll type depends on the selection and is set whichever chart entry is
                ' shown: selection 1 gives 4, selection 2 gives 5.
                glGame(glData.RTSGame).pitch.NeedReRoll = glGame(glData.RTSGame).pitch.OptionSelected + 3
                glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                glGame(glData.RTSGame).ReRollString_New = "Speed:CS:SB"

            Case 23 'Hit and Run
                ' Selection 2 ends the pitch with no action. Any other value sets reroll 35 and
                ' shows the RP6 table, but does not assign ReRollString_New.
                If glGame(glData.RTSGame).pitch.OptionSelected = 2 Then
                    ShowChartBook("RarePlay001", "060No", False, False)
                    NoActionPitch()
                    glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                    glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                Else
                    ShowChartBook("RarePlay001", "060Yes", False, False)
                    glGame(glData.RTSGame).pitch.NeedReRoll = 35
                    glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                    ShowRP6Table(True, False)
                End If

            Case 24 'HR
                ' Selection 2 ends the pitch with no action; any other value sets reroll 6 for the
                ' batting side with the string "Speed:CS:SB".
                If glGame(glData.RTSGame).pitch.OptionSelected = 2 Then
                    ShowChartBook("RarePlay001", "062No", False, False)
                    NoActionPitch()
                    glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                    glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                Else
                    ShowChartBook("RarePlay001", "062Yes", False, False)
                    glGame(glData.RTSGame).pitch.NeedReRoll = 6
                    glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).ReRollString_New = "Speed:CS:SB"

                End If

            Case 20 '0200
                ' Selection 1 ends the pitch with no action. Any other value applies FlyOut, sets
                ' ThrowHome to 3 and sets Needed to 41 for the next step, with no reroll.
                If glGame(glData.RTSGame).pitch.OptionSelected = 1 Then
                    ShowChartBook("RarePlay001", "02Drop", False, False)
                    NoActionPitch()
                    glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                    glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                Else
                    ShowChartBook("RarePlay001", "02Catch", False, False)
                    FlyOut()
                    glGame(glData.RTSGame).pitch.ThrowHome = 3
                    glGame(glData.RTSGame).Needed = 41
                End If

            Case 21 '0201
                ' Selection 1 sets reroll 6 with the string "Speed:OUT:SF" and ThrowHome 4. Any
                ' other value only shows the hold entry, so the closing block can go on to
                ' FallThrough.
                If glGame(glData.RTSGame).pitch.OptionSelected = 1 Then
                    ShowChartBook("RarePlay001", "02Home", False, False)
                    glGame(glData.RTSGame).pitch.NeedReRoll = 6
                    glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).ReRollString_New = "Speed:OUT:SF"
                    glGame(glData.RTSGame).pitch.ThrowHome = 4
                Else
                    ShowChartBook("RarePlay001", "02Hold", False, False)

                End If

            Case 17
                ' Selection 1 only shows the hold entry. Any other value sets reroll 5 for the
                ' batting side with the string "Speed:OUT:SCORES".
                If glGame(glData.RTSGame).pitch.OptionSelected = 1 Then
                    ShowChartBook("RarePlay010", "090Hold", False, False)
                Else
                    ShowChartBook("RarePlay010", "090Home", False, False)
                    glGame(glData.RTSGame).pitch.NeedReRoll = 5
                    glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).ReRollString_New = "Speed:OUT:SCORES"
                End If

            Case 78 'Col.4

                ' Selection 1 records the out at once with BaseResult entries for slots 2 and 0.
                ' Any other value gives reroll 7 to the fielding side, with the string beginning
                ' "Def".
                If glGame(glData.RTSGame).pitch.OptionSelected = 1 Then
                    ShowChartBook("RarePlay010", "070Batter", False, False)
                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                    glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                    glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
                    glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1

                    CopyBaseAnim(True)
                Else
                    glGame(glData.RTSGame).pitch.NeedReRoll = 7
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).ReRollString_New = "Def:OUT:Safe"
                    ShowChartBook("RarePlay010", "070Runner", False, False)
                End If

            Case 16 'R1 Swing 

                ' Selection 2 records Fielder(2) and gives reroll 8 to the fielding side. Any
                ' other value records a hit through Hit(1, 1).
                If glGame(glData.RTSGame).pitch.OptionSelected = 2 Then
                    ShowChartBook("RarePlay010", "040Runner", False, False)
                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                    glGame(glData.RTSGame).pitch.NeedReRoll = 8
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).ReRollString_New = "Def:RUN:OUT"
                Else
                    ShowChartBook("RarePlay010", "040Batter", False, False)
                    Hit(1, 1)
                    CopyBaseAnim(True)
                End If

            Case 15 'Cut-Off Man

                ' Selection 2 calls Hit(2, 1) and then writes an out with BaseResult(0) = 3 on top
                ' of what Hit set. Any other value sets reroll 4 for the batting side.
                If glGame(glData.RTSGame).pitch.OptionSelected = 2 Then
                    ShowChartBook("RarePlay100", "08Cut", False, False)
                    Hit(2, 1)
                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
                    glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                    glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 3
                    CopyBaseAnim(True)
                Else
                    ShowChartBook("RarePlay100", "08Throw", False, False)
                    glGame(glData.RTSGame).pitch.NeedReRoll = 4
                    glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).ReRollString_New = "Speed:Out:Scores"
                End If


            Case 19
                ' Selection 2 gives reroll 7 to the fielding side and sets Fielder(1) = 2. Any
                ' other value only shows the hold entry.
                If glGame(glData.RTSGame).pitch.OptionSelected = 2 Then
                    ShowChartBook("RarePlay000", "100Roll", False, False)
                    glGame(glData.RTSGame).pitch.NeedReRoll = 7
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).ReRollString_New = "Def:Safe:OUT"
                Else
                    ShowChartBook("RarePlay000", "100Hold", False, False)
                End If

            Case 14
                ' Selection 1 settles the play through SACBatter(True). Any other value sets
                ' reroll 22 for the fielding side without assigning ReRollString_New.
                If glGame(glData.RTSGame).pitch.OptionSelected = 1 Then
                    ShowChartBook("Bunt", "LeadBatter", False, False)
                    SACBatter(True)
                    CopyBaseAnim(True)
                Else
                    ShowChartBook("Bunt", "LeadRunner", False, False)
                    glGame(glData.RTSGame).pitch.NeedReRoll = 22
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                End If

            Case 13

                ' Selection 1 writes the out on the play, with Fielder(1) = 4 and Fielder(2) = 3.
                ' Runners are moved up one only when there are fewer than two outs, but the base
                ' animation is copied either way.
                If glGame(glData.RTSGame).pitch.OptionSelected = 1 Then
                    ShowChartBook("HitandRun", "2223Batter", False, False)
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4
                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                    glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                    glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                    If glGame(glData.RTSGame).Outs < 2 Then AdvanceRunnersChartBook(1)
                    glGame(glData.RTSGame).ThisPBP.Result = 6
                    CopyBaseAnim(False)
                Else
                    ShowChartBook("HitandRun", "2223Force", False, False)
                    glGame(glData.RTSGame).pitch.NeedReRoll = 4
                    glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                End If

            Case 12


                ' This mirrors option 13 except that Fielder(1) is not assigned, so the value
                ' already in ThisPBP stays.
                If glGame(glData.RTSGame).pitch.OptionSelected = 1 Then
                    ShowChartBook("HitandRun", "1518Batter", False, False)
                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                    glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                    glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                    If glGame(glData.RTSGame).Outs < 2 Then AdvanceRunnersChartBook(1)
                    glGame(glData.RTSGame).ThisPBP.Result = 6
                    CopyBaseAnim(False)
                Else
                    ShowChartBook("HitandRun", "1518Force", False, False)
                    glGame(glData.RTSGame).pitch.NeedReRoll = 4
                    glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                End If
            Case 701

                ' The base to steal is taken from the selection: selection 1 gives StealBase 2 and
                ' selection 2 gives 1. Needed 17 and reroll 802 then hand the play on to the next
                ' step.
                glGame(glData.RTSGame).Steal.StealBase = 3 - glGame(glData.RTSGame).pitch.OptionSelected
                glGame(glData.RTSGame).Needed = 17
                glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                glGame(glData.RTSGame).pitch.NeedReRoll = 802

            Case 700
                ' Selection 1 steals at once from base 1 after clearing IsStealing(3). Selections
                ' 2 and 3 set up the same Needed 17 and reroll 802 step as option 701, with
                ' StealBase 3 or 1. Any other value does nothing.
                Select Case glGame(glData.RTSGame).pitch.OptionSelected
                    Case 1
                        glGame(glData.RTSGame).Steal.StealBase = 1
                        glGame(glData.RTSGame).Steal.IsStealing(3) = False
                        ShowChartBook("Steal", "SB", False, False)
                        Steal(glGame(glData.RTSGame).Steal.StealBase)
                        CopyBaseAnim(False)
                    Case 2
                        glGame(glData.RTSGame).Steal.StealBase = 3
                        glGame(glData.RTSGame).Needed = 17
                        glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                        glGame(glData.RTSGame).pitch.NeedReRoll = 802
                    Case 3
                        glGame(glData.RTSGame).Steal.StealBase = 1
                        glGame(glData.RTSGame).Needed = 17
                        glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                        glGame(glData.RTSGame).pitch.NeedReRoll = 802
                End Select

            Case 1 'TBC_New

                ' Selection 1 clears the dice display, shows the new TBC display and sets reroll
                ' 10000 for the batting side. Selection 2 only shows the hold entry.
                Select Case glGame(glData.RTSGame).pitch.OptionSelected
                    Case 1
                        ClearDiceDisplay()
                        DisplayTBCNew(True, 0)
                        glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                        glGame(glData.RTSGame).pitch.NeedReRoll = 10000

                    Case 2
                        ShowChartBook("TBC_New", "TBCHold", False, False)

                End Select

            Case 4 '5357

                ' RunnerChoice works out to the selection itself, since the + 2 is taken off
                ' again; for example, selection 2 gives NeedReRoll 4 and RunnerChoice 2.
                glGame(glData.RTSGame).pitch.NeedReRoll = glGame(glData.RTSGame).pitch.OptionSelected + 2
                glGame(glData.RTSGame).pitch.RunnerChoice = glGame(glData.RTSGame).pitch.NeedReRoll - 2
                glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                Dim X As Integer = glGame(glData.RTSGame).pitch.RunnerChoice - 1
                If X > 0 Then
                    If glGame(glData.RTSGame).Bases(X) = 0 Then
                        X = X
                    End If
                End If
                ' For RunnerChoice 1 with two outs or with bases 1 to 3 all empty, only the
                ' "5357RollB" entry is shown. Otherwise the choice entry is shown first, then the
                ' roll entry.
                If glGame(glData.RTSGame).pitch.RunnerChoice = 1 Then
                    If glGame(glData.RTSGame).Outs = 2 Or glGame(glData.RTSGame).Bases(1) + glGame(glData.RTSGame).Bases(2) + glGame(glData.RTSGame).Bases(3) = 0 Then
                        ShowChartBook("Column3", "5357RollB", False, False)
                    Else
                        ShowChartBook("Column3", "5357ChoiceB", False, False)
                        ShowChartBook("Column3", "5357RollB", False, False)
                    End If
                Else
                    ' For other runner choices, the key carries the number, e.g. "5357Choice2".
                    ShowChartBook("Column3", "5357Choice" & Format(glGame(glData.RTSGame).pitch.RunnerChoice), False, False)
                    ShowChartBook("Column3", "5357Roll", False, False)
                End If

            Case 6 '4044
                ' Selection 1 gives NeedReRoll 4 and the key "4044Roll1"; the "4044RollT" entry
                ' always follows.
                glGame(glData.RTSGame).pitch.NeedReRoll = glGame(glData.RTSGame).pitch.OptionSelected + 3
                glGame(glData.RTSGame).pitch.RunnerChoice = glGame(glData.RTSGame).pitch.OptionSelected
                ShowChartBook("Column4", "4044Roll" & Format(glGame(glData.RTSGame).pitch.RunnerChoice), False, False)
                ShowChartBook("Column4", "4044RollT", False, False)
                glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
            Case 5 'col4opt

                ' The right-hand "=" is a comparison, so Col4Roll becomes True only for selection
                ' 2.
                glGame(glData.RTSGame).pitch.Col4Roll = glGame(glData.RTSGame).pitch.OptionSelected = 2
                If glGame(glData.RTSGame).pitch.Col4Roll Then
                    ShowChartBook("Column4", "Col4OptRoll", False, False)
                Else
                    ShowChartBook("Column4", "Col4OptNoRoll", False, False)
                End If

            Case 1000 'col3

                ' Here the comparison is with 1, so Col3 is True only for selection 1; the
                ' opposite value from option 5.
                glGame(glData.RTSGame).pitch.Col3 = glGame(glData.RTSGame).pitch.OptionSelected = 1
                If glGame(glData.RTSGame).pitch.Col3 Then
                    ShowChartBook("Column3", "Col3OptRoll", False, False)
                Else
                    ShowChartBook("Column3", "Col3OptNoRoll", False, False)
                End If

            Case 3 'Fly
                ' Selection 2 applies FlyOut. Selection 1 sets reroll 2 for the fielding side and
                ' charges the error to ThisPBP.Fielder(1), so that slot must already hold the
                ' fielder before this option is finished. Any other value does nothing.
                Select Case glGame(glData.RTSGame).pitch.OptionSelected
                    Case 2
                        ShowChartBook("Column1", "5660Catch", False, False)
                        FlyOut()
                    Case 1
                        ShowChartBook("Column1", "5660Drop", False, False)

                        glGame(glData.RTSGame).pitch.NeedReRoll = 2
                        glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat

                        glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
                        glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                End Select

            Case 2 'Grounder
                ' Selection 1 only shows the hold entry. Selection 2 sets reroll 3 for the batting
                ' side without assigning ReRollString_New.
                Select Case glGame(glData.RTSGame).pitch.OptionSelected
                    Case 1
                        ShowChartBook("Column1", "5155Hold", False, False)

                    Case 2
                        ShowChartBook("Column1", "5155Go", False, False)
                        glGame(glData.RTSGame).pitch.NeedReRoll = 3

                        glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                End Select

            Case 8
                ' Selection 2 sets reroll 4 for the batting side with the string
                ' "Speed:OUT:Scores". Any other value only shows the hold entry.
                If glGame(glData.RTSGame).pitch.OptionSelected = 2 Then
                    glGame(glData.RTSGame).pitch.NeedReRoll = 4
                    glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).ReRollString_New = "Speed:OUT:Scores"
                    ShowChartBook("Column4HW", "2630SC", False, False)
                Else
                    ShowChartBook("Column4HW", "2630Hold", False, False)
                End If
            Case 77 '062

                ' Both selections set up a reroll for the batting side with the same string. The
                ' type is fixed at 3 for selection 1 and comes from the lead runner otherwise; for
                ' example, a return of 2 from fGetLeadRunner gives 5.
                If glGame(glData.RTSGame).pitch.OptionSelected = 1 Then
                    ShowChartBook("RarePlay100", "062Batter", False, False)
                    glGame(glData.RTSGame).pitch.NeedReRoll = 3
                    glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).ReRollString_New = "Speed:OUT:Single"
                Else
                    glGame(glData.RTSGame).pitch.NeedReRoll = fGetLeadRunner() + 3
                    ShowChartBook("RarePlay100", "062Runner", False, False)
                    glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).ReRollString_New = "Speed:OUT:Single"
                End If

            Case 7 '0711

                ' Selection 2 sets a reroll whose type comes from the lead runner, e.g. 3 + 3 = 6.
                If glGame(glData.RTSGame).pitch.OptionSelected = 2 Then
                    glGame(glData.RTSGame).pitch.NeedReRoll = fGetLeadRunner() + 3
                    glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                    ShowChartBook("Column4IN", "711OPT", False, False)
                Else
                    ' Fielder(2) is picked so that it differs from Fielder(1): it is 1 when
                    ' Fielder(1) is 3 and 3 otherwise.
                    If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Then
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 1
                    Else
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                    End If
                    glGame(glData.RTSGame).ThisPBP.Result = 6
                    glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                    glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                    ShowChartBook("Column4IN", "711Hold", False, False)
                    ' With two outs, both the runner advance and the base animation are skipped
                    ' here, unlike option 13, which copies the animation regardless.
                    If glGame(glData.RTSGame).Outs < 2 Then
                        AdvanceRunnersChartBook(1)
                        CopyBaseAnim(True)
                    End If
                End If

            Case 88 '26

                ' Selection 2 records the out with BaseResult slots 1 and 0, then sets reroll 3
                ' for the batting side with the string "Speed:DP:Safe".
                If glGame(glData.RTSGame).pitch.OptionSelected = 2 Then
                    If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4 Or glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Then
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                    Else
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                    End If
                    glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                    glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                    glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                    glGame(glData.RTSGame).pitch.NeedReRoll = 3
                    glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).ReRollString_New = "Speed:DP:Safe"
                    ShowChartBook("Column4IN", "26HWOPT", False, False)
                Else
                    glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                    Select Case fGetLeadRunner()
                        Case 3
                            glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 4
                            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                        Case 2
                            glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 3
                            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
                        Case 1
                            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                            If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4 Or glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Then
                                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                            Else
                                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                            End If

                    End Select
                    glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                    If glGame(glData.RTSGame).Outs < 2 Then
                        AdvanceRunnersChartBook(1)
                        CopyBaseAnim(False)
                    End If
                    ShowChartBook("Column4IN", "26HWHold", False, False)
                End If

            Case 11
                ' Selection 1 records a hit through Hit(1, 1). Any other value sets reroll 23 for
                ' the batting side.
                If glGame(glData.RTSGame).pitch.OptionSelected = 1 Then
                    Hit(1, 1)
                    ShowChartBook("Column6", "2226NoAdvance", False, False)
                Else
                    glGame(glData.RTSGame).pitch.NeedReRoll = 23
                    ShowChartBook("Column6", "2226Advance", False, False)
                    glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                End If


            Case 10
                ' Selection 2 sets CBOption to 18, which chains straight to a second choice;
                ' because CBOption is no longer 0, the closing block will not call FallThrough.
                ' Any other value sets ThrowSecond 1 and ends there.
                If glGame(glData.RTSGame).pitch.OptionSelected = 2 Then
                    glGame(glData.RTSGame).pitch.ThrowSecond = 2
                    ShowChartBook("Column6", "711AdvanceFirst", False, False)
                    glGame(glData.RTSGame).pitch.CBOption = 18
                Else
                    ShowChartBook("Column6", "711NoAdvance", False, False)
                    glGame(glData.RTSGame).pitch.ThrowSecond = 1
                End If

            Case 18
                ' This is the follow-up that option 10 chains to. Selection 2 sets reroll 5 with
                ' the string "Throw:OUT:Safe" and ThrowHome 2. Any other value sets BaseResult(2)
                ' = 8 and ThrowHome 1.
                If glGame(glData.RTSGame).pitch.OptionSelected = 2 Then
                    ShowChartBook("Column6", "711Roll", False, False)
                    glGame(glData.RTSGame).pitch.NeedReRoll = 5
                    glGame(glData.RTSGame).ReRollString_New = "Throw:OUT:Safe"
                    glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).pitch.ThrowHome = 2
                Else
                    glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8
                    CopyBaseAnim(False)
                    glGame(glData.RTSGame).pitch.ThrowHome = 1
                End If

        End Select

        ' This runs only when the option team is not set to decide automatically; in that case
        ' pitch control is handed back here. FallThrough is called only when no reroll or chained
        ' option was set above; for example, option 21 with selection 2 leaves both at 0 and goes
        ' on.
        If glGame(glData.RTSGame).AutoOptions.AutoDecide(glGame(glData.RTSGame).pitch.OptionTeam) = False Then
            PitchControl(False)
            If glGame(glData.RTSGame).pitch.NeedReRoll = 0 And glGame(glData.RTSGame).pitch.CBOption = 0 Then
                FallThrough()
            End If
        End If

    End Sub

End Module
