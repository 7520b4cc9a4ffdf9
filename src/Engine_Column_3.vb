''' <summary>
''' Resolves a pitch that lands in the third column of the chart. Column3 sends pitch.Result (2 to
''' 75) to one handler per range. Most handlers write the play into the shared ThisPBP record
''' (fielders, outs, base results), set commentary and chart-book text, and show chart-book entries.
''' All state is read from glGame(glData.RTSGame), so Bases, Outs and Bat are seen as they stood
''' before the play. The DP and 53–62 handlers are called again across rerolls: the first pass sets
''' pitch.NeedReRoll, ReRollTeam and ReRollString_New, and a later pass with pitch.HaveReRolled (and
''' HaveDoubleReRolled) set settles the outcome from the die.
''' </summary>
Module Engine_Column_3
    Public Sub Column3()
        ' Both flags are set for every result before dispatch, even one that falls to Case Else.
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
        glGame(glData.RTSGame).ThisPBP.BFPBatter = True

        ' The initial chart and sound appear once, never in auto play. InitialChart is set first,
        ' so a later call stays silent until something clears the flag.
        If Not glGame(glData.RTSGame).pitch.InitialChart And Not glGame(glData.RTSGame).Auto Then
            glGame(glData.RTSGame).pitch.InitialChart = True

            ShowInitialChart()
            PlaySound_Col3()
        End If


        ' The ranges cover 2 through 75 with no gaps, and 16 has its own case. A value outside
        ' them, such as 1 or 76, only prints a debug line and leaves ThisPBP with just the two
        ' flags.
        Select Case glGame(glData.RTSGame).pitch.Result
            Case 2, 3
                Col3_1_3()
            Case 4 To 6
                Col3_4_6()
            Case 7 To 10
                Col3_7_10()
            Case 11 To 15
                Col3_11_15()
            Case 16
                Col3_16()
            Case 17 To 19
                Col3_17_19()
            Case 20 To 24
                Col3_20_24()
            Case 25 To 29
                Col3_25_29()
            Case 30 To 33
                Col3_30_33()
            Case 34 To 37
                Col3_34_37()
            Case 38 To 42
                Col3_38_42()
            Case 43 To 47
                Col3_43_47()
            Case 48 To 52
                Col3_48_52()
            Case 53 To 62
                Col3_53_62()
            Case 63 To 67
                Col3_63_67()
            Case 68 To 71
                Col3_68_71()
            Case 72 To 75
                Col3_72_75()
            Case Else
                Debug.Print("Col 3 Error")  ' should never happen
        End Select

    End Sub

    Public Sub GetTBCFielder()


        ' The roll is stored in pitch.ReRollFielder even when the batter hand is neither 1 nor 2.
        ' In that case Fielder(1) keeps whatever the caller set.
        glGame(glData.RTSGame).pitch.ReRollFielder = glGame(glData.RTSGame).Dice.RerollFielder36

        ' Both hands use the same split: 1–12 left, 13–24 center, anything higher right. A roll of
        ' 20, for example, gives fielder 8.
        Select Case fGetBatterHand()
            Case 1
                Select Case glGame(glData.RTSGame).pitch.ReRollFielder
                    Case 1 To 12
                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7  ' Lf single
                    Case 13 To 24
                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8  ' Cf single
                    Case Else
                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9  ' Rf single
                End Select

            Case 2
                Select Case glGame(glData.RTSGame).pitch.ReRollFielder
                    Case 1 To 12
                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7  ' Lf single
                    Case 13 To 24
                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8  ' Cf single
                    Case Else
                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9  ' Rf single
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Same flow as Col3_1_3, but it shows the CB2014 chart entry and mirrors the first fielder.
    ''' Result 2 gives Fielder(1)=2 and result 3 gives 1, where Col3_1_3 gives 1 and 2. Column3 does
    ''' not dispatch to it.
    ''' </summary>
    Public Sub Col3_1_3_CB2014()
        Dim fldr As Integer
        ' NoMore stays True only when a lead runner exists with fewer than two outs but the
        ' trailing runners the branch needs are missing. That play then falls to the out at first
        ' below.
        Dim NoMore As Boolean = True

        ShowChartBook("Column3", Format(glGame(glData.RTSGame).pitch.Result) & "CB2014", False)
        glGame(glData.RTSGame).ThisPBP.Result = 6
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4 - glGame(glData.RTSGame).pitch.Result

        fldr = fGetLeadRunner()
        ' With the bases empty or two outs, the batter is out at first and no runner is put out.
        If fldr = 0 Or glGame(glData.RTSGame).Outs = 2 Then
            ShowChartBook("Column3", "23Bat", False)
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            glGame(glData.RTSGame).ThisPBP.Result = 6
            NoMore = False
        ElseIf fldr = 1 Then
            ShowChartBook("Column3", "231st", False)
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2      ' runner from first out at second
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            glGame(glData.RTSGame).ThisPBP.Result = 6
            NoMore = False
        ElseIf fldr = 2 Then
            ' A play on the lead runner at third base's predecessor needs a runner on first as
            ' well; without one, NoMore keeps the default out at first.
            If glGame(glData.RTSGame).Bases(1) > 0 Then
                ShowChartBook("Column3", "232nd", False)
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 3
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5

                glGame(glData.RTSGame).ThisPBP.Result = 6

                NoMore = False
            End If
        ElseIf fldr = 3 Then
            ' The play at the plate needs both first and second occupied, so every base is forced.
            ' With first or second empty, this branch is skipped.
            If glGame(glData.RTSGame).Bases(1) > 0 And glGame(glData.RTSGame).Bases(2) > 0 Then
                ShowChartBook("Column3", "233rd", False)
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 4
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5

                glGame(glData.RTSGame).ThisPBP.Result = 6

                NoMore = False
            End If
        End If

        If NoMore Then
            ShowChartBook("Column3", "23Bat", False)

            ' A runner on first is marked out at second unless he is the lead runner or second and
            ' third are both occupied. For example, runners on first and third give
            ' BaseResult(1)=6.
            If glGame(glData.RTSGame).Bases(1) > 0 And fldr <> 1 Then
                If glGame(glData.RTSGame).Bases(2) = 0 Or glGame(glData.RTSGame).Bases(3) = 0 Then
                    glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6      ' runner from first out at second
                End If
            End If

            If glGame(glData.RTSGame).Bases(2) > 0 Then
                If fldr <> 2 And fldr <> 3 Then
                    glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
                End If
            End If

            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            glGame(glData.RTSGame).ThisPBP.Result = 6
        ElseIf glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5 And glGame(glData.RTSGame).Outs = 2 Then

            ShowChartBook("Column3", "23Batsafe", False)

        End If

        ' Runs on every path, after all BaseResult entries for the play have been written.
        CopyBaseAnim()
    End Sub

    Public Sub Col3_1_3()
        Dim fldr As Integer, NoMore As Boolean = True

        ShowChartBook("Column3", Format(glGame(glData.RTSGame).pitch.Result))
        glGame(glData.RTSGame).ThisPBP.Result = 6
        ' The first fielder comes from the roll itself: result 2 gives fielder 1 and result 3
        ' gives fielder 2.
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = glGame(glData.RTSGame).pitch.Result - 1

        fldr = fGetLeadRunner()
        ' Apart from the chart entry and the first fielder, the branches below match
        ' Col3_1_3_CB2014 line for line. A change to the force logic must be made in both.
        If fldr = 0 Or glGame(glData.RTSGame).Outs = 2 Then
            ShowChartBook("Column3", "23Bat", False)
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            glGame(glData.RTSGame).ThisPBP.Result = 6
            NoMore = False
        ElseIf fldr = 1 Then
            ShowChartBook("Column3", "231st", False)
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2      ' runner from first out at second
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            glGame(glData.RTSGame).ThisPBP.Result = 6
            NoMore = False
        ElseIf fldr = 2 Then
            If glGame(glData.RTSGame).Bases(1) > 0 Then
                ShowChartBook("Column3", "232nd", False)
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 3
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5

                glGame(glData.RTSGame).ThisPBP.Result = 6

                NoMore = False
            End If
        ElseIf fldr = 3 Then
            If glGame(glData.RTSGame).Bases(1) > 0 And glGame(glData.RTSGame).Bases(2) > 0 Then
                ShowChartBook("Column3", "233rd", False)
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 4
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5

                glGame(glData.RTSGame).ThisPBP.Result = 6

                NoMore = False
            End If
        End If

        ' Fallback out at first, used when the lead runner's force cannot be made.
        If NoMore Then
            ShowChartBook("Column3", "23Bat", False)

            If glGame(glData.RTSGame).Bases(1) > 0 And fldr <> 1 Then
                If glGame(glData.RTSGame).Bases(2) = 0 Or glGame(glData.RTSGame).Bases(3) = 0 Then
                    glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6      ' runner from first out at second
                End If
            End If

            If glGame(glData.RTSGame).Bases(2) > 0 Then
                If fldr <> 2 And fldr <> 3 Then
                    glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
                End If
            End If

            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            glGame(glData.RTSGame).ThisPBP.Result = 6
        ElseIf glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5 And glGame(glData.RTSGame).Outs = 2 Then

            ShowChartBook("Column3", "23Batsafe", False)

        End If

        CopyBaseAnim()

    End Sub

    Public Sub Col3_4_6()
        ' Fielder(1) is chosen only when it is still 0, so a fielder already in ThisPBP is kept.
        ' Mid picks by Result−3: 4→9, 5→7, 6→8.
        If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 0 Then
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = Val(Mid("978", glGame(glData.RTSGame).pitch.Result - 3, 1))
            If glSeasonOptions.RerollFielders Then GetTBCFielder()
        End If
        NewFlyOut(False, True)

        ' The tag-up decision runs only after NewFlyOut has recorded the catch, with a runner on
        ' third and fewer than two outs.
        If glGame(glData.RTSGame).Outs < 2 And glGame(glData.RTSGame).Bases(3) > 0 Then
            ShowChartBook("TBC_New", "TBCSFP")
            ThirdBaseCoach()
        End If
    End Sub

    Public Sub Col3_7_10()
        glGame(glData.RTSGame).ChartBookBefore = "2-6- OUT"
        ' Unlike 4–6, this always overwrites Fielder(1). Mid by Result−6: 7→7, 8→8, 9→9, 10→9.
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = Val(Mid("7899", glGame(glData.RTSGame).pitch.Result - 6, 1))
        If glSeasonOptions.RerollFielders Then GetTBCFielder()

        ' Runs after the optional reroll so the commentary names the final fielder.
        GetCommFielder(1)

        StandardSingle(0, False)
        ' The coach decision is offered only when the single does not already settle the runners
        ' and a runner is on first or second.
        If Not fSingleWins() Then
            If glGame(glData.RTSGame).Bases(2) > 0 Or glGame(glData.RTSGame).Bases(1) > 0 Then
                ShowChartBook("TBC_New", "TBC")
                ThirdBaseCoach()
            End If
        End If
    End Sub

    Public Sub Col3_11_15()
        glGame(glData.RTSGame).ChartBookAfter = "16-19- DOUBLE/TRIPLE"
        ' No reroll here, so infield fielders stay as chosen. Mid by Result−10: 11→3, 12→3, 13→6,
        ' 14→5, 15→4.
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = Val(Mid("33654", glGame(glData.RTSGame).pitch.Result - 10, 1))

        NewLineOut()
    End Sub

    Public Sub Col3_16()
        glGame(glData.RTSGame).ChartBookBefore = "11-15- LINE OUT"
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
        glComm.Misc = "to [DRIGHT CENTER"


        ' Single16 records that a single or double already settled the play. Bad, an Integer,
        ' holds −1 once assigned True and is tested as nonzero.
        Dim Single16 As Boolean = False
        Dim Bad As Integer = 0

        If fSingleWins() Then
            StandardSingle(0, False, True)
            Single16 = True
        ElseIf fDoubleWins() Then
            StandardDouble(0, False, True)
            Single16 = True
        ElseIf glGame(glData.RTSGame).Outs = 1 Then
            If fGetFielderArm(8) = 5 Then
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
                glComm.Misc = "Center"
                Bad = True
            ElseIf fGetFielderArm(9) = 5 Then
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9
                glComm.Misc = "Right"
                Bad = True
            End If
        End If

        ' Zero or two outs, or no arm rated 5, falls through to a triple. In each branch
        ' glComm.Misc replaces the opening "to [DRIGHT CENTER" text.
        If Bad Then
            Hit(2, 1)
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 3
            ShowChartBook("Column3", "16Out", False)
        ElseIf Not Single16 Then
            glComm.Misc = "to right-center"
            StandardTriple()
            Call CopyBaseAnim()
        End If
    End Sub

    Public Sub Col3_17_19()
        glGame(glData.RTSGame).ChartBookBefore = "11-15- LINE OUT"
        ' Mid by Result−16: 17→8, 18→7, 19→9. The commentary below is set after the optional
        ' reroll, so it follows the final fielder.
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = Val(Mid("879", glGame(glData.RTSGame).pitch.Result - 16, 1))
        If glSeasonOptions.RerollFielders Then GetTBCFielder()
        Select Case glGame(glData.RTSGame).ThisPBP.Fielder(1)
            Case 7 : glComm.Misc = "DOWN LF LINE"
            Case 8 : glComm.Misc = "TO CF GAP"
            Case 9 : glComm.Misc = "DOWN RF LINE"
        End Select

        If fSingleWins() Then
            StandardSingle()
        Else
            StandardDouble(0, False, True)
            CopyBaseAnim()
            ' After the double is animated, the coach decides about a runner from first unless
            ' fDoubleWins already settles the play.
            If glGame(glData.RTSGame).Bases(1) > 0 And Not fDoubleWins() Then
                ShowChartBook("TBC_New", "TBC")
                ThirdBaseCoach()
            End If
        End If
    End Sub

    Public Sub Col3_20_24()
        ' Mid by Result−19: 20→9, 21→8, 22→8, 23→8, 24→7.
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = Val(Mid("98887", glGame(glData.RTSGame).pitch.Result - 19, 1))
        If glSeasonOptions.RerollFielders Then GetTBCFielder()
        NewFlyOut()

        If glGame(glData.RTSGame).Outs < 2 And glGame(glData.RTSGame).Bases(3) > 0 Then
            ShowChartBook("TBC_New", "TBCSF")    ' Tag with TBC
            ThirdBaseCoach()
        End If
    End Sub

    ''' <summary>
    ''' No fielder is set here, and the "up the middle" text is used by both single paths.
    ''' </summary>
    Public Sub Col3_25_29()
        glComm.Misc = "up the middle"
        If fSingleWins() Then
            StandardSingle(, , True)
        Else
            StandardSingle(1, , True)
            ' When the single does not win, inn_2020 above 6 (the seventh inning on) shows 2529B
            ' and sets CBOption to 1000. Earlier innings set pitch.Col3 instead.
            If glGA(glData.RTSGame).inn_2020 > 6 Then
                ShowChartBook("Column3", "2529B", False)
                glGame(glData.RTSGame).pitch.CBOption = 1000
            Else
                glGame(glData.RTSGame).pitch.Col3 = True
            End If
        End If
    End Sub

    Public Sub Col3_30_33()
        glGame(glData.RTSGame).ChartBookAfter = "34-37- DOUBLE"
        ' Mid by Result−29: 30→7, 31→7, 32→9, 33→8.
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = Val(Mid("7798", glGame(glData.RTSGame).pitch.Result - 29, 1))
        If glSeasonOptions.RerollFielders Then GetTBCFielder()

        NewLineOut()

        ' The same sacrifice-fly coach check as 20–24, made after NewLineOut records the catch.
        If glGame(glData.RTSGame).Outs < 2 And glGame(glData.RTSGame).Bases(3) > 0 Then
            ShowChartBook("TBC_New", "TBCSF")     ' Tag with TBC
            ThirdBaseCoach()
        End If
    End Sub

    Public Sub Col3_34_37()
        ' Mid by Result−33: 34→9, 35→8, 36→7, 37→7. DirF is read only after GetCommFielder(1) has
        ' run for the final Fielder(1).
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = Val(Mid("9877", glGame(glData.RTSGame).pitch.Result - 33, 1))
        If glSeasonOptions.RerollFielders Then GetTBCFielder()
        GetCommFielder(1)
        glGame(glData.RTSGame).ChartBookBefore = "30-33- LINE OUT"
        glComm.Misc = "to " & glComm.DirF
        If fSingleWins() Then
            StandardSingle(,, True)
        Else
            StandardDouble(0, False, True)

            ' Unlike 17–19, the double path here makes no extra CopyBaseAnim call before the coach
            ' decision.
            If glGame(glData.RTSGame).Bases(1) > 0 And Not fDoubleWins() Then
                ShowChartBook("TBC_New", "TBC")
                ThirdBaseCoach()
            End If


        End If

    End Sub

    Public Sub Col3_38_42()
        ' The strikeout is recorded before its chart entry is shown.
        StrikeOut()
        ShowChartBook("General", "K", False)
    End Sub

    Public Sub Col3_43_47()
        Dim P As Integer
        Dim Hand As Integer

        ' P is resolved to the pitcher's id but is not read afterwards. Only Hand steers the
        ' result.
        P = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
        P = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(P).id


        ' check for legit DP opportunity

        '****************
        ' Do TBCum stuff
        Hand = fGetPitcherHand_New(0)

        If Hand = 2 Then ' RH Pitcher on LH Batter(Push Single)
            Col3_43_52_S(43)
        Else
            'Do DP stuff
            Col3_43_52_DP(43)
        End If
    End Sub

    ''' <summary>
    ''' iW 43 gives the left-field version. Any other value, as 48 is passed, gives right field and
    ''' the LHP chart texts.
    ''' </summary>
    Public Sub Col3_43_52_S(ByVal iW As Integer)
        If iW = 43 Then

            ' The "after" text names the double-play line only when a runner on second and fewer
            ' than two outs make one possible.
            If glGame(glData.RTSGame).Bases(2) > 0 And glGame(glData.RTSGame).Outs < 2 Then
                glGame(glData.RTSGame).ChartBookAfter = "vs RHP - LINE OUT DOUBLE PLAY"
            Else
                glGame(glData.RTSGame).ChartBookAfter = "vs RHP - LINE OUT"
            End If
            If Not glSeasonOptions.CB2014 Then ShowChartBook("Column3", "4347", False)
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7
            If fSingleWins() Then
                StandardSingle()
            Else
                StandardSingle(1)
                If glGame(glData.RTSGame).Bases(1) > 0 Then
                    ' When the single does not win, a runner on first with Speed below 3 gets
                    ' BaseResult(1)=6. That is the code used elsewhere here for the runner from
                    ' first out at second. Speed 2 qualifies; speed 3 does not.
                    If fGetRunner(1).Speed < 3 Then
                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                        ' The runner's animation speed is overridden, and CopyBaseAnim runs a
                        ' second time after StandardSingle(1) so the out replaces the single's
                        ' advance.
                        glGame(glData.RTSGame).pitch.Speed(1) = -3
                        CopyBaseAnim()
                    End If
                End If
            End If
        Else
            If glGame(glData.RTSGame).Bases(2) > 0 And glGame(glData.RTSGame).Outs < 2 Then
                glGame(glData.RTSGame).ChartBookAfter = "vs LHP - LINE OUT DOUBLE PLAY"
            Else
                glGame(glData.RTSGame).ChartBookAfter = "vs LHP - LINE OUT"
            End If
            If Not glSeasonOptions.CB2014 Then ShowChartBook("Column3", "4852", False)
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9
            If fSingleWins() Then
                StandardSingle()
            Else
                StandardSingle(1)
                If glGame(glData.RTSGame).Bases(1) > 0 Then
                    If fGetRunner(1).Speed < 3 Then
                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                        glGame(glData.RTSGame).pitch.Speed(1) = -3
                        CopyBaseAnim()
                    End If
                End If
            End If
        End If

    End Sub

    Public Sub Col3_43_52_DP(ByVal iW As Integer)
        ' The line out is recorded only on the first pass. The rerolled pass relies on Fielder(1)
        ' left in ThisPBP by that pass: 6 for iW 43, 4 otherwise.
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            If iW = 43 Then
                glGame(glData.RTSGame).ChartBookAfter = "vs LHP - SINGLE"
                ShowChartBook("Column3", "4347O", False)
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6
            Else
                glGame(glData.RTSGame).ChartBookAfter = "vs RHP - SINGLE"
                ShowChartBook("Column3", "4852O", False)
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4
            End If
            LineOut()
        End If

        ' Without a runner on second and fewer than two outs, the play stays a plain line out.
        If glGame(glData.RTSGame).Bases(2) > 0 And glGame(glData.RTSGame).Outs < 2 Then ' if 2B occupied
            ' Column result is S43(S48) (DP)
            ' Begin DP process
            If glSeasonOptions.CB2014 Then ' New 2014 CB Procedure
                ' Dp only rolled on Hook Fielders
                If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
                    ShowChartBook("Column3", "4352PDP", False)
                    ' The first CB2014 pass only requests a reroll, made by the fielding team, and
                    ' returns. The double play is settled when this sub runs again with
                    ' HaveReRolled set.
                    glGame(glData.RTSGame).pitch.NeedReRoll = 7
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat  ' batting team won the bad choice roll
                                                                                              ' the defense gets to reroll
                    glGame(glData.RTSGame).ReRollString_New = "Def:DP:No DP"

                Else
                    glGame(glData.RTSGame).pitch.NeedReRoll = 0
                    SetFielderDie()
                    ' The relay fielder mirrors the catcher across the bag: 6 gives 4 and 4 gives
                    ' 6.
                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 10 - glGame(glData.RTSGame).ThisPBP.Fielder(1)
                    ' The double play happens only when the die strictly beats the fielder's
                    ' rating. A die of 4 against 3 turns it, while 3 against 3 does not.
                    If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then
                        ShowChartBook("Column3", "4352YDP", False)
                        ShowChartBook("Column3", "4352DP", False)
                        glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 2
                        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                    Else
                        ShowChartBook("Column3", "4352NDP", False)
                    End If
                End If

            Else ' old chart book procedure
                ' The pre-2014 procedure turns the double play whenever the runner on second is
                ' there with fewer than two outs.
                ShowChartBook("Column3", "4352DP", False)
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 10 - glGame(glData.RTSGame).ThisPBP.Fielder(1)
                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 2
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            End If
        End If
    End Sub

    Public Sub Col3_48_52()
        Dim P As Integer
        Dim Hand As Integer

        P = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
        P = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(P).id


        ' check for legit DP opportunity

        '****************
        ' Do TBCum stuff
        Hand = fGetPitcherHand_New(0)
        If Hand = 1 Then ' LH Pitcher on RH Batter(Push Single)
            Col3_43_52_S(48)
        Else
            'Do DP stuff
            Col3_43_52_DP(48)
        End If
    End Sub

    Public Sub Col3_53_62()
        If Not glGame(glData.RTSGame).pitch.HaveReRolled Then
            ' With two outs or the bases empty, only the batter can be the runner. The batting
            ' team then rerolls with RunnerChoice preset to 1. Otherwise CBOption 4 is set and no
            ' reroll is requested here.
            If glGame(glData.RTSGame).Outs = 2 Or _
             glGame(glData.RTSGame).Bases(1) + glGame(glData.RTSGame).Bases(2) + _
             glGame(glData.RTSGame).Bases(3) = 0 Then
                ShowChartBook("Column3", "5357B", False)
                ShowChartBook("Column3", "5357RollB", False)
                glGame(glData.RTSGame).pitch.NeedReRoll = 3
                glGame(glData.RTSGame).pitch.RunnerChoice = 1
                glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                glGame(glData.RTSGame).ReRollString_New = "Speed:OUT:Single"
            Else
                ShowChartBook("Column3", "5357", False)
                glGame(glData.RTSGame).pitch.CBOption = 4
            End If
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled And Not glGame(glData.RTSGame).pitch.HaveDoubleReRolled Then

            glGame(glData.RTSGame).pitch.NeedReRoll = 0

            ' RunnerChoice 1 is the batter. Choices 2–4 map to the runners on bases 1–3 through
            ' RunnerChoice−1.
            Dim RunnerSpeed As Integer = fGetBatterSpeed()
            If glGame(glData.RTSGame).pitch.RunnerChoice <> 1 Then
                RunnerSpeed = fGetRunner(glGame(glData.RTSGame).pitch.RunnerChoice - 1).Speed
            End If

            Dim rc As Integer = glGame(glData.RTSGame).pitch.RunnerChoice - 1
            If rc > 0 Then
                If glGame(glData.RTSGame).Bases(rc) = 0 Then
                    rc = rc
                End If
            End If

            ' The die must exceed the runner's speed for an out. For example, choice 3 with die 5
            ' against speed 4 puts the runner from second out with Fielder(2)=5.
            If glGame(glData.RTSGame).Dice.FielderDie > RunnerSpeed Then
                glGame(glData.RTSGame).ThisPBP.Result = 6 'gMisplay
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                ShowChartBook("Column3", "5357O", False)

                Select Case glGame(glData.RTSGame).pitch.RunnerChoice
                    Case 1       'batter
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                    Case 2       'first
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                    Case 3       'second
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
                        glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 3
                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                    Case 4       'third
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                        glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 4
                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                End Select
                ' With fewer than two outs the other runners still advance. CopyBaseAnim gets True
                ' unless the batter was the runner put out.
                If glGame(glData.RTSGame).Outs < 2 Then
                    AdvanceRunnersChartBook(1)
                    CopyBaseAnim(glGame(glData.RTSGame).pitch.RunnerChoice <> 1)
                End If

            Else
                ShowChartBook("Column3", "5357S", False)
                Hit(1)

                CopyBaseAnim()

                ' An error chance arises only on a die of exactly 1 against a runner faster than
                ' 3, outside CB2014, and when the single does not settle things. The pitcher is
                ' charged and the defense rolls again.
                If glGame(glData.RTSGame).Dice.FielderDie = 1 Then
                    If RunnerSpeed > 3 Then
                        If Not fSingleWins() And Not glSeasonOptions.CB2014 Then
                            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
                            glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
                            glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                            ShowChartBook("Column3", "5357E", False)
                            glGame(glData.RTSGame).pitch.NeedReRoll = 2
                            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                        End If
                    End If
                End If

            End If
        End If

        ' Third pass: the error roll is settled from pitch.err. SetThrowError runs only when the
        ' error stands.
        If glGame(glData.RTSGame).pitch.HaveDoubleReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0

            If glGame(glData.RTSGame).pitch.err Then
                ShowChartBook("General", "ErrorYes")
                SetThrowError()

            Else
                ShowChartBook("General", "ErrorNo")
            End If
        End If

    End Sub

    Public Sub Col3_63_67()
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
        ShowChartBook("Column3", "6367NEW")

        ' The ball always goes to center. Hit(1, 1) replaces the plain single whenever fSingleWins
        ' is false.
        If fSingleWins() Then
            Hit(1)
        Else
            Hit(1, 1)
        End If

        CopyBaseAnim()

    End Sub

    Public Sub Col3_68_71()
        glGame(glData.RTSGame).ChartBookAfter = "72-75- TRIPLE"
        ' The first baseman is set before NewPopOut records the out.
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3
        NewPopOut()

    End Sub
    Public Sub Col3_72_75()
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7

        glGame(glData.RTSGame).ChartBookBefore = "68-71- POP OUT"
        glComm.Misc = "[Dinto the gap"
        ' Checked in order: a winning single first, then a winning double, and a triple otherwise,
        ' all with the gap commentary set above.
        If fSingleWins() Then
            StandardSingle()
        ElseIf fDoubleWins() Then
            StandardDouble(0, False, True)
        Else
            StandardTriple()
        End If
    End Sub

End Module
