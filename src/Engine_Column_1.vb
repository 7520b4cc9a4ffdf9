''' <summary>
''' Resolves a play-result number from the first result column into changes to the current game's
''' state. Column1 flags the batter and shows the initial chart when needed. It then dispatches on
''' pitch.Result, in bands mostly five wide, to one handler per band; some bands have small-K or
''' strike-zone variants. Each handler writes the outcome into ThisPBP (fielders, outs, per-base
''' BaseResult, Result), calls shared play routines such as Hit, StrikeOut and BaseOnBalls, and
''' picks chart-book text and animation notes. Plays that hinge on a second die run in passes: with
''' pitch.HaveReRolled False they record a provisional result and set NeedReRoll and ReRollTeam, and
''' with HaveReRolled True they clear NeedReRoll and settle the outcome from pitch.err,
''' Dice.FielderDie or the chosen option. The ERA variants add a third pass keyed on
''' HaveDoubleReRolled, and shared state lives in the global glGame, glGA, glComm and glAnim objects
''' indexed by glData.RTSGame.
''' </summary>
Module Engine_Column_1
    ''' <summary>
    ''' Entry point for a first-column result. Both batter flags are set before dispatch, so every
    ''' handler reached from here starts with ForwardBatter and BFPBatter True.
    ''' </summary>
    Public Sub Column1()
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
        glGame(glData.RTSGame).ThisPBP.BFPBatter = True
        ' InitialChart works as a latch: it is set before the sound and chart are shown, so a
        ' later call while it is still True skips them. Automatic games never show them.
        If glGame(glData.RTSGame).pitch.InitialChart = False And Not glGame(glData.RTSGame).Auto Then
            glGame(glData.RTSGame).pitch.InitialChart = True
            PlaySound_Col1()
            ShowInitialChart()
        End If
        ' Result is expected in 2..60, and 7-10 is the only band four wide. A value outside that
        ' range only writes a debug line. Example: Result 33 with LargeStrikeZone set runs
        ' Col1_31_35LSZ, and 38 with the small-K code runs Col1_36_40K.
        Select Case glGame(glData.RTSGame).pitch.Result
            Case 2 To 6
                Col1_2_6()
            Case 7 To 10
                Col1_7_10()
            Case 11 To 15
                Col1_11_15()
            Case 16 To 20
                Col1_16_20()
            Case 21 To 25
                Col1_21_25()
            Case 26 To 30
                Col1_26_30()
            Case 31 To 35
                If glGame(glData.RTSGame).LargeStrikeZone Then Col1_31_35LSZ() Else Col1_31_35()
            Case 36 To 40
                If glGame(glData.RTSGame).pitch.PitchCode.SmallK Then Col1_36_40K() Else Col1_36_40()
            Case 41 To 45
                Col1_41_45()
            Case 46 To 50
                Col1_46_50()
            Case 51 To 55
                Col1_51_55()
            Case 56 To 60
                Col1_56_60()
            Case Else
                Debug.Print("Col 1 Error")
        End Select
    End Sub
    ''' <summary>
    ''' Straight strikeout. ChartBookAfter names the neighbouring 7-10 result for the chart display,
    ''' and DR records the dice range; both are set before ShowChartBook is called.
    ''' </summary>
    Public Sub Col1_2_6()
        StrikeOut()
        glGame(glData.RTSGame).ChartBookAfter = "7-10- POP OUT"
        glComm.DR = "2-6"
        ShowChartBook("General", "K", False, False)
        CopyBaseAnim(False)
    End Sub
    ''' <summary>
    ''' A pop-up unless the pitch carries the small-K code, which turns it into a strikeout. In each
    ''' case ChartBookBefore names the adjacent result on the chart.
    ''' </summary>
    Public Sub Col1_7_10()
        If glGame(glData.RTSGame).pitch.PitchCode.SmallK Then
            glGame(glData.RTSGame).ChartBookBefore = "7-10- POP OUT"
            StrikeOut()
            glComm.DR = "7-10"
            ShowChartBook("General", "smallK", False, False)
        Else
            glGame(glData.RTSGame).ChartBookBefore = "2-6- STRIKE OUT"
            ' The fly-out path is taken only for a "^" bat code with fewer than two outs and a
            ' runner on third; every other case is a pop-out.
            If glGame(glData.RTSGame).pitch.BatCode = "^" And glGame(glData.RTSGame).Outs < 2 And glGame(glData.RTSGame).Bases(3) > 0 Then
                ' Mid takes one character at position Result - 6, so results 7..10 map to
                ' positions 1..4: 7 gives 8, 8 gives 7, 9 gives 8 and 10 gives 9. Val turns that
                ' character into the fielder number.
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = Val(Mid("8789", glGame(glData.RTSGame).pitch.Result - 6, 1))
                NewFlyOut(True, False, False)
            Else
                ' Same indexing on "4563": Result 8 takes the second character, 5, and Result 10
                ' takes 3.
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = Val(Mid("4563", glGame(glData.RTSGame).pitch.Result - 6, 1))
                NewPopOut()
            End If
        End If
        CopyBaseAnim(False)
    End Sub
    ''' <summary>
    ''' Single with Fielder(1) = 8. When fSingleWins is False the runners' outcome is adjusted
    ''' below, and only that branch calls CopyBaseAnim.
    ''' </summary>
    Public Sub Col1_11_15()
        ShowChartBook("General", "single8", False, False)
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
        If fSingleWins(False) Then
            Hit(1, 0)
        Else
            ' With two outs, Hit(1, 1) is used and Out2 is flagged for the first two base entries.
            If glGame(glData.RTSGame).Outs = 2 Then
                Hit(1, 1)
                glGame(glData.RTSGame).pitch.Out2(1) = True
                glGame(glData.RTSGame).pitch.Out2(2) = True
            Else
                Hit(1, 0)
                ' With fewer than two outs, a runner from second whose Speed is above 3 gets
                ' BaseResult 8 and has his pitch Speed forced to 3.
                If fGetRunner(2).Speed > 3 Then
                    glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8
                    glGame(glData.RTSGame).pitch.Speed(2) = 3
                End If
                If fGetRunner(1).Speed > 3 Then
                    ' This check must come after the second-base block, because the BaseResult(2)
                    ' = 8 set there is one of its conditions. A fast runner from first gets
                    ' BaseResult 7 only if second is empty on the play record or its runner took
                    ' that path. Swapping the two blocks changes the result when both runners are
                    ' fast.
                    If glGame(glData.RTSGame).ThisPBP.Base(2) = 0 Or glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8 Then
                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 7
                        glGame(glData.RTSGame).pitch.Speed(1) = 3
                    End If
                End If
            End If
            CopyBaseAnim(True)
        End If
    End Sub
    ''' <summary>
    ''' Infield single. Dice(3) picks a commentary line, and any value outside 1..6 leaves Misc as
    ''' it was. Col1_16_20_Sub1 then records the hit, and once HaveReRolled is True, Col1_16_20_Sub2
    ''' settles the error roll.
    ''' </summary>
    Public Sub Col1_16_20()
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            Select Case glGame(glData.RTSGame).Dice.Dice(3)
                Case 1
                    glComm.Misc = "Slow roller to pitcher"
                Case 2
                    glComm.Misc = "Nubbed in front of catcher"
                Case 3
                    glComm.Misc = "Topped off plate to catcher"
                Case 4
                    glComm.Misc = "In hole at second base"
                Case 5
                    glComm.Misc = "Down the line at third base"
                Case 6
                    glComm.Misc = "Into hole at shortstop"
            End Select
            Col1_16_20_Sub1()
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then Col1_16_20_Sub2()
    End Sub
    ''' <summary>
    ''' Re-roll pass of the infield-error check. It clears the request, then pitch.err chooses
    ''' between the error text with SetThrowError and the no-error text.
    ''' </summary>
    Public Sub Col1_16_20_Sub2()
        glGame(glData.RTSGame).pitch.NeedReRoll = 0
        If glGame(glData.RTSGame).pitch.err Then
            HighLightResult(0)
            ShowChartBook("General", "ErrorYes", False, False)
            glAnim.Notes = "WD1"
            SetThrowError()
        Else
            HighLightResult(1)
            ShowChartBook("General", "ErrorNo", False, False)
        End If
    End Sub
    Public Sub HighLightResult(iw As Integer)
    End Sub
    ''' <summary>
    ''' Records the infield single and, when fSingleWins is False, sets up an error re-roll.
    ''' Fielder(1) is the die value except that 3 becomes 2: die 5 gives fielder 5, and die 3 gives
    ''' fielder 2.
    ''' </summary>
    Public Sub Col1_16_20_Sub1()
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = glGame(glData.RTSGame).Dice.Dice(3)
        If glGame(glData.RTSGame).Dice.Dice(3) = 3 Then glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
        Hit(1, 0)
        glAnim.Notes = "IF1"
        If Not fSingleWins(False) Then
            ShowChartBook("General", "singleIFE", False, False)
            ShowChartBook("Column1", "1620Add", False, False)
            ' ErrorThrow receives True only when the die is 1.
            ErrorThrow(glGame(glData.RTSGame).Dice.Dice(3) = 1)
            ' The error fielder is copied into both pitch and ThisPBP, so the re-roll pass and the
            ' play record name the same fielder.
            glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
            glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
            ' Team is indexed by Bat and 1 - Bat, so 1 - Bat is the side not batting and it makes
            ' the re-roll. NeedReRoll = 2 requests the roll, and ReRollString_New holds its label
            ' text.
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Error:Error:--"
            glGame(glData.RTSGame).pitch.NeedReRoll = 2
        Else
            ShowChartBook("General", "singleIF", False, False)
        End If
        CopyBaseAnim(True)
    End Sub
    ''' <summary>
    ''' Three-pass variant. The first pass records the single and calls SetERAError when the single
    ''' loses. After one re-roll, FielderDie above 4 ends the play with no error, while 4 or less
    ''' re-enters Col1_16_20_Sub1, which sets up a second re-roll. After the double re-roll,
    ''' Col1_16_20_Sub2 settles it. Example: FielderDie 5 shows 1620NoError, and FielderDie 3 runs
    ''' Sub1.
    ''' </summary>
    Public Sub Col1_16_20ERA()
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            If fSingleWins(False) Then
                ShowChartBook("General", "singleIF", False, False)
                Hit(1, 0)
            Else
                ' Only die 3 shows the singleIFE text in this pass; any other die shows no chart
                ' line for the lost single.
                If glGame(glData.RTSGame).Dice.Dice(3) = 3 Then ShowChartBook("General", "singleIFE", False, False)
                Hit(1, 0)
                SetERAError()
            End If
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled And Not glGame(glData.RTSGame).pitch.HaveDoubleReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).Dice.FielderDie > 4 Then
                ShowChartBook("Column1", "1620NoError", False, False)
            Else
                ShowChartBook("Column1", "1620Error", False, False)
                Col1_16_20_Sub1()
            End If
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled And glGame(glData.RTSGame).pitch.HaveDoubleReRolled Then Col1_16_20_Sub2()
    End Sub
    ''' <summary>
    ''' Outfield-single variant with three passes. NeedReRoll = 43 on the first pass requests the
    ''' fielder-die roll, and AnimateRunners is skipped in automatic games.
    ''' </summary>
    Public Sub Col1_21_25ERA()
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            If fSingleWins(False) Then
                ShowChartBook("Column1", "1620GW", False, False)
                Hit(1, 0)
            Else
                ' Dice(3) is taken in pairs, 1-2, 3-4 and 5-6, to choose the chart key. The same
                ' pairing sets the fielder number in the second pass.
                Select Case glGame(glData.RTSGame).Dice.Dice(3)
                    Case 1, 2
                        ShowChartBook("Column1", "212512", False, False)
                    Case 3, 4
                        ShowChartBook("Column1", "212534", False, False)
                    Case 5, 6
                        ShowChartBook("Column1", "212556", False, False)
                End Select
                Hit(1, 0)
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                glGame(glData.RTSGame).pitch.NeedReRoll = 43
                If Not glGame(glData.RTSGame).Auto Then AnimateRunners()
                ShowChartBook("Column1", "2125E", False, False)
            End If
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled And Not glGame(glData.RTSGame).pitch.HaveDoubleReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).Dice.FielderDie > 4 Then
                ShowChartBook("Column1", "1620NoError", False, False)
            Else
                ShowChartBook("Column1", "1620Error", False, False)
                ErrorThrow(False)
                ' 6 + Int((d + 1) / 2) maps die pairs to fielders: d = 1 or 2 gives 7, 3 or 4
                ' gives 8, and 5 or 6 gives 9. "/" is floating division and Int drops the
                ' fraction, so d = 4 gives Int(2.5) = 2, which makes fielder 8.
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6 + Int((glGame(glData.RTSGame).Dice.Dice(3) + 1) / 2)
                glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
                glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                glGame(glData.RTSGame).pitch.NeedReRoll = 2
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            End If
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled And glGame(glData.RTSGame).pitch.HaveDoubleReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).pitch.err Then
                ShowChartBook("General", "ErrorYes", False, False)
                ' The note is built from the fielder number, so fielder 8 gives "TB108S". Both
                ' branches of pitch.err set the same note.
                glAnim.Notes = "TB10" + Format(glGame(glData.RTSGame).ThisPBP.Fielder(1), "") + "S"
                SetThrowError()
            Else
                glAnim.Notes = "TB10" + Format(glGame(glData.RTSGame).ThisPBP.Fielder(1), "") + "S"
                ShowChartBook("General", "ErrorNo", False, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Line-drive single to a fielder picked by the die pairing 1-2 to 7, 3-4 to 8 and 5-6 to 9. A
    ''' lost single sets up an error re-roll by the fielding side. In the pass with HaveReRolled
    ''' True, pitch.err chooses between the bobble note with SetThrowError and the plain single
    ''' note.
    ''' </summary>
    Public Sub Col1_21_25()
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6 + Int((glGame(glData.RTSGame).Dice.Dice(3) + 1) / 2)
            If fSingleWins(False) Then
                ShowChartBook("General", "singleLD", False, False)
                glAnim.Notes = "IF1"
                Hit(1, 0)
            Else
                ShowChartBook("General", "singleLDE", False, False)
                glAnim.Notes = "IFE1"
                Hit(1, 0)
                ShowChartBook("Column1", "2125Add", False, False)
                ErrorThrow(False)
                glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
                glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                glGame(glData.RTSGame).pitch.NeedReRoll = 2
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            End If
            CopyBaseAnim(True)
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).pitch.err Then
                HighLightResult(0)
                ShowChartBook("General", "ErrorYes", False, False)
                glAnim.Notes = "OFBobble"
                SetThrowError()
            Else
                glAnim.Notes = "TB10" + Format(glGame(glData.RTSGame).ThisPBP.Fielder(1), "") + "S"
                HighLightResult(1)
                ShowChartBook("General", "ErrorNo", False, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Single off fielder 1, with Advance_New applied after Hit in both outcomes. In the re-roll
    ''' pass, FielderDie above 4 means no error; otherwise ErrorThrow(True) runs and a second
    ''' re-roll is requested.
    ''' </summary>
    Public Sub Col1_26_30ERA()
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
            If fSingleWins(False) Then
                ShowChartBook("Column1", "2630GW", False, False)
                Hit(1, 0)
                Advance_New()
            Else
                ShowChartBook("Column1", "2630", False, False)
                Hit(1, 0)
                Advance_New()
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                glGame(glData.RTSGame).pitch.NeedReRoll = 43
                If Not glGame(glData.RTSGame).Auto Then AnimateRunners()
                ShowChartBook("Column1", "2630E", False, False)
            End If
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled And Not glGame(glData.RTSGame).pitch.HaveDoubleReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).Dice.FielderDie > 4 Then
                ShowChartBook("Column1", "1620NoError", False, False)
            Else
                ShowChartBook("Column1", "1620Error", False, False)
                ErrorThrow(True)
                glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
                glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                glGame(glData.RTSGame).pitch.NeedReRoll = 2
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            End If
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled And glGame(glData.RTSGame).pitch.HaveDoubleReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).pitch.err Then
                ShowChartBook("General", "ErrorYes", False, False)
                SetThrowError()
            Else
                ShowChartBook("General", "ErrorNo", False, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Ball off fielder 1. In the lost-single branch, ErrorFielder is recorded before Hit and
    ''' ErrorThrow(True), and a re-roll is requested for the fielding side. The re-roll pass calls
    ''' SetThrowError when pitch.err is set.
    ''' </summary>
    Public Sub Col1_26_30()
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
            If fSingleWins(False) Then
                glComm.Misc = "Off Pitcher's glove"
                ShowChartBook("General", "singleIF", False, False)
                glAnim.Notes = "IF1"
                Hit(1, 0)
            Else
                ShowChartBook("Column1", "2630", False, False)
                glAnim.Notes = "IFF1"
                glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
                glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                Hit(1, 0)
                ErrorThrow(True)
                glGame(glData.RTSGame).pitch.NeedReRoll = 2
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            End If
            CopyBaseAnim(True)
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).pitch.err Then
                HighLightResult(0)
                ShowChartBook("General", "ErrorYes", False, False)
                glAnim.Notes = "WD1"
                SetThrowError()
            Else
                HighLightResult(1)
                ShowChartBook("General", "ErrorNo", False, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Large-strike-zone strikeout. Team(Bat).LargeSZ tracks occurrences for the batting team. The
    ''' first occurrence only sets the flag, and a later one ejects the batter when fCanPHBatter
    ''' allows and then clears the flag. If fCanPHBatter returns False the flag stays True, so the
    ''' next occurrence tries again.
    ''' </summary>
    Public Sub Col1_31_35LSZ()
        StrikeOut()
        glGame(glData.RTSGame).ThisPBP.BFPBatter = True
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
        ShowChartBook("General", "K", False, False)
        ShowChartBook("Column1", "3135LSZ", False, False)
        If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).LargeSZ Then
            If fCanPHBatter() Then
                EjectBatter()
                ' When the batter up sits in the DHSlot position, NeedSub is cleared for the
                ' batting team.
                If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).DHSlot Then glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).NeedSub = False
                glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).LargeSZ = False
            End If
        Else
            glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).LargeSZ = True
        End If
    End Sub
    Public Sub Col1_31_35()
        ShowChartBook("General", "BB", False, False)
        BaseOnBalls(False)
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
        CopyBaseAnim(True)
    End Sub
    Public Sub Col1_36_40K()
        StrikeOut()
        glGame(glData.RTSGame).ChartBookBefore = "36-40- GROUND OUT"
        ShowChartBook("General", "smallK", False, False)
    End Sub
    ''' <summary>
    ''' Ground ball. The fielder comes from "54536" at position Result - 35: 36 gives 5, 37 gives 4,
    ''' 38 gives 5, 39 gives 3 and 40 gives 6. fAdjustInf, applied to the fielding team's Infield
    ''' setting for that fielder, selects case 0, 1 or 2. Any other value leaves only the chart line
    ''' and the fielder set.
    ''' </summary>
    Public Sub Col1_36_40()
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = Val(Mid("54536", glGame(glData.RTSGame).pitch.Result - 35, 1))
        GetCommFielder(1)
        glComm.DR = Format(glGame(glData.RTSGame).pitch.Result, "")
        ShowChartBook("General", "GB", False, False)
        Select Case fAdjustInf(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(glGame(glData.RTSGame).ThisPBP.Fielder(1)))
            Case 0
                glGame(glData.RTSGame).ThisPBP.POS = 0
                ' Batter out at first. The second fielder is 3, unless the ball went to fielder 3,
                ' in which case it is 1.
                If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Then glGame(glData.RTSGame).ThisPBP.Fielder(2) = 1 Else glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                glGame(glData.RTSGame).ThisPBP.Result = 6
                ' With two outs, the out at first makes three, so runners are not advanced and
                ' MoveBaseAnim(1) runs instead.
                If glGame(glData.RTSGame).Outs < 2 Then
                    AdvanceRunnersChartBook(1)
                    CopyBaseAnim(False)
                Else
                    MoveBaseAnim(1)
                End If
                glAnim.Notes = "GB10"
                ShowChartBook("Column1", "3640BACK", False, False)
            Case 1
                glGame(glData.RTSGame).ThisPBP.POS = 1
                ShowChartBook("Column1", "3640HALF", False, False)
                ' Case 1 with a runner on first and fewer than two outs is a double play. The
                ' pivot fielder is 6 when the ball went to 3 or 4, and 4 when it went to 5 or 6;
                ' the relay then goes to 3. The runner from first gets BaseResult 2 and the batter
                ' gets 1.
                If glGame(glData.RTSGame).Bases(1) > 0 Then
                    If glGame(glData.RTSGame).Outs < 2 Then
                        Select Case glGame(glData.RTSGame).ThisPBP.Fielder(1)
                            Case 3, 4
                                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                            Case 5, 6
                                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                        End Select
                        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                        glGame(glData.RTSGame).ThisPBP.Fielder(3) = 3
                        glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                        glGame(glData.RTSGame).ThisPBP.Result = 6
                        glAnim.Notes = "DP2110"
                    Else
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                        glGame(glData.RTSGame).ThisPBP.Result = 6
                        glAnim.Notes = "GB10"
                    End If
                    ' Runners advance only while the outs already made plus those recorded on this
                    ' play stay under three. With Out(1) clear, Outs = 0 and the two double-play
                    ' outs give 2, so runners move. Outs = 1 gives 3, so they stay.
                    If glGame(glData.RTSGame).Outs + glGame(glData.RTSGame).ThisPBP.Out(1) + glGame(glData.RTSGame).ThisPBP.Out(2) + glGame(glData.RTSGame).ThisPBP.Out(3) < 3 Then AdvanceRunnersChartBook(1)
                    CopyBaseAnim(False)
                Else
                    ' With nobody on first, this is the same out at first as case 0, including the
                    ' 3640BACK text.
                    glGame(glData.RTSGame).ThisPBP.POS = 0
                    ShowChartBook("Column1", "3640BACK", False, False)
                    If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Then glGame(glData.RTSGame).ThisPBP.Fielder(2) = 1 Else glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                    glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                    glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                    glGame(glData.RTSGame).ThisPBP.Result = 6
                    glAnim.Notes = "GB10"
                    If glGame(glData.RTSGame).Outs < 2 Then
                        AdvanceRunnersChartBook(1)
                        CopyBaseAnim(False)
                    Else
                        MoveBaseAnim(1)
                    End If
                End If
            Case 2
                ' Case 2 throws to the base ahead of the lead runner when a force exists there.
                ' nobtt starts True and is cleared by each branch that records such a force; if
                ' none applies, the batter is put out at first below.
                glGame(glData.RTSGame).ThisPBP.POS = 2
                Dim nobtt As Boolean = True
                Dim leadRunner As Integer = fGetLeadRunner()
                Select Case leadRunner
                    Case 1
                        ShowChartBook("Column1", "3640IN1", False, False)
                        ' Force at second. Fielder 6 takes the throw when the ball went to 3 or 4,
                        ' and fielder 4 otherwise. The batter gets BaseResult 5 and the runner
                        ' from first gets BaseResult 2.
                        If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4 Or glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Then
                            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                        Else
                            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                        End If
                        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                        glGame(glData.RTSGame).ThisPBP.Result = 6
                        glAnim.Notes = "GB21"
                        nobtt = False
                        CopyBaseAnim(True)
                    Case 2
                        ' A lead runner on second is forced only when first is also occupied; the
                        ' throw goes to fielder 5.
                        If glGame(glData.RTSGame).Bases(1) > 0 Then
                            ShowChartBook("Column1", "3640IN2", False, False)
                            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
                            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                            glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 3
                            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                            glGame(glData.RTSGame).ThisPBP.Result = 6
                            nobtt = False
                            glAnim.Notes = "GB32"
                            CopyBaseAnim(True)
                        End If
                    Case 3
                        ' A lead runner on third is forced only when first and second are also
                        ' occupied. The throw goes to fielder 2, and each of the four base entries
                        ' gets a BaseResult.
                        If glGame(glData.RTSGame).Bases(1) > 0 And glGame(glData.RTSGame).Bases(2) > 0 Then
                            ShowChartBook("Column1", "3640IN3", False, False)
                            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                            glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 4
                            glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
                            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                            glGame(glData.RTSGame).ThisPBP.Result = 6
                            glAnim.Notes = "GB43"
                            nobtt = False
                            CopyBaseAnim(True)
                        End If
                End Select
                If nobtt Then
                    ShowChartBook("Column1", "3640IN", False, False)
                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                    glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                    glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                    glGame(glData.RTSGame).ThisPBP.Result = 6
                    glAnim.Notes = "GB10"
                    ' Fallback out at first. The runner on first gets BaseResult 6 when he is not
                    ' the lead runner and second or third is open. The runner on second gets 7
                    ' when the lead runner is neither 2 nor 3.
                    If glGame(glData.RTSGame).Bases(1) > 0 And leadRunner <> 1 And (glGame(glData.RTSGame).Bases(2) = 0 Or glGame(glData.RTSGame).Bases(3) = 0) Then glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                    If glGame(glData.RTSGame).Bases(2) > 0 And leadRunner <> 2 And leadRunner <> 3 Then glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
                    CopyBaseAnim(False)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' With anyone on base, a single that loses becomes Hit(2, 1). With the bases empty, the result
    ''' is a walk.
    ''' </summary>
    Public Sub Col1_41_45()
        If glGame(glData.RTSGame).Bases(1) > 0 Or glGame(glData.RTSGame).Bases(2) > 0 Or glGame(glData.RTSGame).Bases(3) > 0 Then
            If fSingleWins(False) Then
                ShowChartBook("Column1", "4145CHGW", False, False)
                Hit(1, 0)
            Else
                ShowChartBook("Column1", "4145CH", False, False)
                Hit(2, 1)
            End If
        Else
            BaseOnBalls(False)
            ShowChartBook("General", "BB", False, False)
        End If
        CopyBaseAnim(True)
    End Sub
    Public Sub Col1_46_50()
        ' doall is True only when the fielding team has Infield(4) and Infield(6) both equal to 1
        ' and a runner is on first. It changes the ChartBookBefore text and enables the
        ' double-play path below.
        Dim doall As Boolean = False
        If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(4) = 1 And glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(6) = 1 Then doall = glGame(glData.RTSGame).Bases(1) > 0
        If glGame(glData.RTSGame).SmallStrikeZone Then
            If doall Then glGame(glData.RTSGame).ChartBookBefore = "46-50- COMEBACK TO PITCHER" Else glGame(glData.RTSGame).ChartBookBefore = "46-50- STRIKEOUT"
            ShowChartBook("Column1", "4650SSZ", False, False)
            BaseOnBalls(False)
            Advance_New()
            ' Track_SmallStrikeZone counts this pitcher's small-strike-zone walks. The first walk
            ' makes it 1 and nothing more happens. From 2 upward, EjectPitcher runs whenever
            ' fCanReplacePitcher returns True.
            glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).Track_SmallStrikeZone += 1
            If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).Track_SmallStrikeZone > 1 Then If fCanReplacePitcher() Then EjectPitcher()
            CopyBaseAnim(True)
        ElseIf glGame(glData.RTSGame).pitch.PitchCode.SmallK Then
            If doall Then glGame(glData.RTSGame).ChartBookBefore = "46-50- COMEBACK TO PITCHER"
            StrikeOut()
            ShowChartBook("General", "smallK", False, False)
            CopyBaseAnim(False)
        Else
            ' Double-play attempt in two passes. The first pass records the lead out, sets
            ' NeedReRoll = 7 for the fielding side and stores the relay text in ReRollString_New.
            ' When second and third are also occupied, the lead out is at home instead: Fielder(2)
            ' = 2 and the runner from third gets BaseResult 4.
            If doall And glGame(glData.RTSGame).Outs < 2 Then
                If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
                    If glGame(glData.RTSGame).Bases(3) > 0 And glGame(glData.RTSGame).Bases(2) > 0 And glGame(glData.RTSGame).Bases(1) > 0 Then
                        ShowChartBook("Column1", "4650DPBL", False, False)
                    Else
                        ShowChartBook("Column1", "4650DP", False, False)
                    End If
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                    glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                    glGame(glData.RTSGame).ReRollString_New = "Def:1-6-3:1-6"
                    If glGame(glData.RTSGame).Bases(3) > 0 And glGame(glData.RTSGame).Bases(2) > 0 Then
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                        glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 4
                        glAnim.Notes = "D?4310"
                        glGame(glData.RTSGame).ReRollString_New = "Def:1-2-3:1-2"
                    Else
                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                        glAnim.Notes = "D?2110"
                    End If
                    glGame(glData.RTSGame).ThisPBP.Result = 6
                    glGame(glData.RTSGame).pitch.NeedReRoll = 7
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                    CopyBaseAnim(True)
                    MoveBaseAnim(1)
                End If
                If glGame(glData.RTSGame).pitch.HaveReRolled Then
                    glGame(glData.RTSGame).pitch.NeedReRoll = 0
                    glGame(glData.RTSGame).ThisPBP.Fielder(3) = 3
                    ' The relay succeeds when FielderDie exceeds fGetFielderDef(1). With a defence
                    ' value of 3, die 4 completes the double play, while die 3 leaves the batter
                    ' safe (BaseResult 5) and clears Fielder(3).
                    Dim tdef As Integer = fGetFielderDef(1)
                    If glGame(glData.RTSGame).Dice.FielderDie > tdef Then
                        ShowChartBook("Column1", "4650DPH", False, False)
                        HighLightResult(0)
                        glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                        ' After a completed double play, runners advance only from zero outs,
                        ' since one existing out plus the two recorded here makes three.
                        If glGame(glData.RTSGame).Outs = 0 Then AdvanceRunnersChartBook(1)
                        CopyBaseAnim(False)
                    Else
                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                        glGame(glData.RTSGame).ThisPBP.Fielder(3) = 0
                        HighLightResult(1)
                        ShowChartBook("Column1", "4650DPNH", False, False)
                        If glGame(glData.RTSGame).Outs < 2 Then AdvanceRunnersChartBook(1)
                    End If
                    CopyBaseAnim(True)
                End If
            Else
                StrikeOut()
                ShowChartBook("General", "K", False, False)
                CopyBaseAnim(False)
            End If
        End If
    End Sub
    Public Sub Col1_51_55()
        ' With anyone on base the result is a walk. With the bases empty, a single that loses sets
        ' fielder 9 and CBOption = 2. The re-roll pass then acts only when OptionSelected is not
        ' 1, comparing FielderDie with fGetBatterSpeed.
        If glGame(glData.RTSGame).Bases(1) + glGame(glData.RTSGame).Bases(2) + glGame(glData.RTSGame).Bases(3) > 0 Then
            glComm.DR = "51-55"
            BaseOnBalls(False)
            ShowChartBook("General", "BB", False, False)
            CopyBaseAnim(True)
        Else
            If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
                If Not fSingleWins(False) Then
                    ShowChartBook("Column1", "5155Speed", False, False)
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9
                    Hit(1, 0)
                    glGame(glData.RTSGame).pitch.CBOption = 2
                Else
                    ShowChartBook("Column1", "5155SpeedGW", False, False)
                    Hit(1, 0)
                End If
                CopyBaseAnim(True)
            End If
            If glGame(glData.RTSGame).pitch.HaveReRolled Then
                glGame(glData.RTSGame).pitch.NeedReRoll = 0
                If Not glGame(glData.RTSGame).pitch.OptionSelected = 1 Then
                    glGame(glData.RTSGame).pitch.NeedReRoll = 0
                    ' A die at or below the batter's speed stretches the hit to a double. With
                    ' speed 4, die 4 is safe, while die 5 puts the batter out at second (fielder
                    ' 4, BaseResult 2).
                    If glGame(glData.RTSGame).Dice.FielderDie <= fGetBatterSpeed() Then
                        HighLightResult(0)
                        Hit(2, 0)
                        ' When steals are not manual, StealCode(2) is set to "=" here and the
                        ' matching chart text is shown.
                        If Not fManualSteal() Then
                            glGame(glData.RTSGame).Steal.StealCode(2) = "="
                            ShowChartBook("Column1", "5155NH", False, False)
                        Else
                            ShowChartBook("Column1", "5155NHNS", False, False)
                        End If
                    Else
                        HighLightResult(1)
                        ShowChartBook("Column1", "5155H", False, False)
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 2
                    End If
                    CopyBaseAnim(True)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True when manual steals apply. And binds tighter than Or, so the test reads (Not
    ''' ManualSteal And Not Connected) Or AutoAtBat(Bat) Or Auto. Either the season option or an
    ''' internet connection enables manual steals, and an automatic at-bat for the batting side or
    ''' an automatic game disables them. Both And and Or evaluate every operand.
    ''' </summary>
    Public Function fManualSteal() As Boolean
        Dim ts As Boolean = True
        If Not glSeasonOptions.ManualSteal And Not glInternet.Connected Or glGame(glData.RTSGame).AutoOptions.AutoAtBat(glGame(glData.RTSGame).Bat) Or glGame(glData.RTSGame).Auto Then ts = False
        Return ts
    End Function
    ''' <summary>
    ''' Shallow outfield pop. With a runner on first and fewer than two outs, the first pass shows
    ''' the die-specific text, picks the fielder with the 7/8/9 die pairing and calls LetBallDrop.
    ''' The re-roll pass either charges an error to that fielder, with runners advancing and the
    ''' batter safe (Result 11), or records a double play from 4 to 3 (Result 6). Every other case
    ''' is a plain fly out.
    ''' </summary>
    Public Sub Col1_56_60()
        If glGame(glData.RTSGame).pitch.PitchCode.SmallK Then
            glGame(glData.RTSGame).ChartBookBefore = "56-60- SHALLOW POP TO OUTFIELD - Possible DP or ERROR"
            ShowChartBook("Column1", "K", False, False)
            StrikeOut()
        Else
            If glGame(glData.RTSGame).Bases(1) > 0 And glGame(glData.RTSGame).Outs < 2 Then
                If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
                    ' The chart key is "5660" followed by the die, so die 4 gives "56604".
                    ShowChartBook("Column1", "5660" + Format(glGame(glData.RTSGame).Dice.Dice(3), ""), False, False)
                    ShowChartBook("Column1", "5660Opt", False, False)
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6 + Int((glGame(glData.RTSGame).Dice.Dice(3) + 1) / 2)
                    glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
                    glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                    LetBallDrop()
                End If
                If glGame(glData.RTSGame).pitch.HaveReRolled Then
                    glGame(glData.RTSGame).pitch.NeedReRoll = 0
                    If glGame(glData.RTSGame).pitch.err Then
                        ShowChartBook("Column1", "5660E", False, False)
                        PutError(glGame(glData.RTSGame).ThisPBP.Fielder(1))
                        AdvanceRunnersChartBook(1)
                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                        glGame(glData.RTSGame).ThisPBP.Result = 11
                    Else
                        ShowChartBook("Column1", "5660NE", False, False)
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                        glGame(glData.RTSGame).ThisPBP.Fielder(3) = 3
                        glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                        glGame(glData.RTSGame).ThisPBP.Result = 6
                    End If
                End If
            Else
                ShowChartBook("Column1", "5660" + Format(glGame(glData.RTSGame).Dice.Dice(3), ""), False, False)
                FlyOut()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the double-play animation note: "DN" when the batter reached (BaseResult(0) = 5) and
    ''' "DP" otherwise. A suffix follows when Fielder(2) is 2 or 6; any other fielder leaves only
    ''' the prefix. Example: BaseResult(0) = 1 and Fielder(2) = 6 give "DP2110N".
    ''' </summary>
    Public Sub SetDPAnim()
        Dim dp As String = ""
        If glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5 Then dp = "DN" Else dp = "DP"
        Select Case glGame(glData.RTSGame).ThisPBP.Fielder(2)
            Case 2
                dp += "4310N"
            Case 6
                dp += "2110N"
        End Select
        glAnim.Notes = dp
    End Sub
End Module
