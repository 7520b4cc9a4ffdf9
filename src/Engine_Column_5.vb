''' <summary>
''' Turns a column-5 pitch result number into a play outcome. Column5 first builds a three-character
''' base-occupancy string, then sends each result range to a walk, hit-by-pitch, single, strikeout,
''' ground-out, fly-out or re-roll routine. Every routine reads and writes the current game record
''' glGame(glData.RTSGame) and the shared glComm text fields, and reports through ShowChartBook
''' around calls to the play routines. Col5_6_9 and Col5_46_50 may stop after setting
''' pitch.NeedReRoll and ReRollTeam; on a later call with pitch.HaveReRolled (and, for 46-50,
''' HaveDoubleReRolled) set, they read the new dice instead. IsCol5Alpha follows several walk and
''' hit outcomes to show an extra entry for lettered bat codes.
''' </summary>
Module Engine_Column_5

    Public Sub Column5()
        ' BaseString holds one character per base, 1B to 3B, set to "1" when occupied: runners on
        ' first and third give "101", empty bases stay "000". The sub-routines match on these
        ' exact strings.
        Dim UseCard As Integer, BaseString As String = "000"

        ' UseCard is only passed to Col5_2_5, which fetches the lead runner again itself before
        ' using it in its 2-3-4 branch.
        UseCard = fGetLeadRunner()

        ' The Mid$ statement form overwrites one character of BaseString in place, so its length
        ' stays three.
        If glGame(glData.RTSGame).Bases(1) > 0 Then
            Mid$(BaseString, 1, 1) = "1"
        End If
        If glGame(glData.RTSGame).Bases(2) > 0 Then
            Mid$(BaseString, 2, 1) = "1"
        End If
        If glGame(glData.RTSGame).Bases(3) > 0 Then
            Mid$(BaseString, 3, 1) = "1"
        End If

        ' Both flags are set before the dispatch, so any handler that needs them False must clear
        ' them itself, as the pickoff-error branch of Col5_46_50 does.
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
        glGame(glData.RTSGame).ThisPBP.BFPBatter = True

        ' InitialChart is set before the sound and chart, so a later call for the same pitch, such
        ' as the one after a re-roll, does not replay them. Auto games never show the chart.
        If glGame(glData.RTSGame).pitch.InitialChart = False And glGame(glData.RTSGame).Auto = False Then
            glGame(glData.RTSGame).pitch.InitialChart = True
            PlaySound_Col5()
            ShowInitialChart()
        End If

        If (glGame(glData.RTSGame).pitch.Result > 27 And glGame(glData.RTSGame).pitch.Result < 33) And glSeasonOptions.Col5New Then
        End If

        ' Any result outside 2 to 50 only prints a debug message and leaves the play untouched.
        Select Case glGame(glData.RTSGame).pitch.Result
            Case 2 To 5
                Col5_2_5(BaseString, UseCard)
            Case 6 To 9
                Col5_6_9(BaseString)
            ' Result 10 labels its neighbouring entries as before and after text, then walks the
            ' batter and calls Advance_New for the runners.
            Case 10
                glGame(glData.RTSGame).ChartBookBefore = "2-5- GROUND OUT"
                glGame(glData.RTSGame).ChartBookAfter = "11-14- HIT BY PITCH"
                ShowChartBook("General", "BB", False, False)
                Call BaseOnBalls(False)
                Call Advance_New()
                IsCol5Alpha()
            Case 11 To 14
                glGame(glData.RTSGame).ChartBookBefore = "6-10- BASE ON BALLS"
                glComm.DR = "11-14"
                ShowChartBook("General", "HBP", False, False)
                Call HitByPitch(False)
                IsCol5Alpha()
            ' The batter is injured only when fCanPHBatter allows a pinch hitter. Otherwise the
            ' play is an ordinary hit by pitch.
            Case 15 'Hit by Pitch (injury)
                ShowChartBook("General", "HBP", False, False)
                Call HitByPitch(False)
                If fCanPHBatter() Then
                    InjureBatter()
                    ShowChartBook("Column5", "15I", False, False)
                End If
            Case 16 To 20
                glComm.DR = "16-20"
                ShowChartBook("General", "singleI", False, False)
                Call Hit(1, 0)
                Call CopyBaseAnim(True)
                IsCol5Alpha()
            Case 21 To 27
                glComm.DR = "21-27"
                ShowChartBook("General", "BB", False, False)
                Call BaseOnBalls(False)
                IsCol5Alpha()
            Case 28 To 32
                Col5_28_32(BaseString)
            Case 33 To 37
                StrikeOut()
                ShowChartBook("General", "K", False, False)
            Case 38 To 41
                ShowChartBook("General", "HBP", False, False)
                Call HitByPitch(False)
            Case 42 To 45
                ShowChartBook("General", "BB", False, False)
                Call BaseOnBalls(False)
                IsCol5Alpha()
            Case 46 To 50
                Col5_46_50(BaseString)
            Case Else
                Debug.Print("Col 5 Error")
        End Select
        
    End Sub

    ''' <summary>
    ''' Shows the lettered error entry only when BatCode is a single letter from "a" to "l" by
    ''' string comparison. A manual steal instead clears BatCode, so the lettered result is dropped.
    ''' </summary>
    Public Sub IsCol5Alpha()
        ' only bring up alpha chart if fielding result was shown (left field error and no outs
        If (glGame(glData.RTSGame).pitch.BatCode >= "a" And glGame(glData.RTSGame).pitch.BatCode <= "l") Then
            If fManualSteal() Then
                glGame(glData.RTSGame).pitch.BatCode = ""
            Else
                ' The entry appears only with first and second empty, the batter's BaseResult at 5
                ' and the first-base runner's not at 5. These are the values the walk and hit
                ' routines leave behind.
                If glGame(glData.RTSGame).Bases(1) = 0 _
                        And glGame(glData.RTSGame).Bases(2) = 0 _
                        And glGame(glData.RTSGame).ThisPBP.BaseResult(1) <> 5 _
                        And glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5 Then
                    ' Upper-cased so the chart text shows the letter as a capital. For example,
                    ' "c" becomes "C".
                    glComm.Misc = UCase$(glGame(glData.RTSGame).pitch.BatCode)
                    ShowChartBook("Column5", "AlphaE", False, False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles the ground-out results 2 to 5. sLead is overwritten in the 2-3-4 branch before it is
    ''' read.
    ''' </summary>
    Public Sub Col5_2_5(sBaseString As String, sLead As Integer)
        Dim bAlreadyProcessed As Boolean = False
        
        ' Result 5 with runners only on second and/or third, and none on first, is a walk.
        ' bAlreadyProcessed then skips all the ground-out logic below.
        If glGame(glData.RTSGame).pitch.Result = 5 Then
            Select Case sBaseString
                Case "010", "001", "011"
                    glGame(glData.RTSGame).ChartBookBefore = "2-5- GROUND OUT"
                    ShowChartBook("Column5", "BB", False, False)
                    ShowChartBook("General", "BB", False, False)
                    BaseOnBalls(False)
                    bAlreadyProcessed = True
            End Select
        End If

        If bAlreadyProcessed = False Then
        
            ' Picks the fielder by position in "3465": result 2 reads character 1 ("3"), 3 gives
            ' 4, 4 gives 6 and 5 gives 5.
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = Val(Mid$("3465", glGame(glData.RTSGame).pitch.Result - 1, 1))
            ' A small-k pitch code turns the grounder into a strikeout, but only when someone is
            ' on base.
            If glGame(glData.RTSGame).pitch.PitchCode.SmallK = True And sBaseString <> "000" Then
                StrikeOut()
                glGame(glData.RTSGame).ChartBookBefore = "2-5- GROUND OUT"
                glComm.DR = Format$(glGame(glData.RTSGame).pitch.Result, "")
                ShowChartBook("Column5", "K", False, False)
            Else
                glGame(glData.RTSGame).ChartBookAfter = "6-10- BASE ON BALLS"

                glComm.DirF = fGetFieldPosShort(glGame(glData.RTSGame).ThisPBP.Fielder(1), True)
                ShowChartBook("General", "GB", False, False)
                ' The rating comes from the fielding side, Team(1 - Bat), for the chosen fielder,
                ' adjusted by fAdjustInf. Values 0, 1 and 2 have branches; any other value shows
                ' only the GB entry.
                Select Case fAdjustInf(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(glGame(glData.RTSGame).ThisPBP.Fielder(1)))
                    Case 0 ' ******************************3-5
                        ShowChartBook("Column5", "25BACK", False, False)
                        ' When the fielder is 3 the putout goes to 1, otherwise to 3. The same
                        ' rule recurs in each batter-out branch below.
                        If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Then
                            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 1
                        Else
                            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                        End If
                        ' Batter out: Out(2) records the out and BaseResult(0) = 1 marks the
                        ' batter. CopyBaseAnim runs in this branch only with fewer than two outs,
                        ' since a third out ends the play.
                        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                        glGame(glData.RTSGame).ThisPBP.Result = 6
                        If glGame(glData.RTSGame).Outs < 2 Then
                            Select Case glGame(glData.RTSGame).ThisPBP.Fielder(1)
                                ' For fielders 5 and 6 the runner moves are set directly: a runner
                                ' on third gets result 8, and a lone runner on first gets 6 only
                                ' when second is empty. Other fielders use the chart-book advance.
                                Case 5, 6, 7
                                    If glGame(glData.RTSGame).Bases(2) > 0 Then
                                        ShowChartBook("Column5", "25BACK2", False, False)
                                    End If
                                    If glGame(glData.RTSGame).Bases(3) > 0 Then
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
                                    End If
                                    If glGame(glData.RTSGame).Bases(1) > 0 And glGame(glData.RTSGame).Bases(2) = 0 Then
                                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                                    End If
                                Case Else
                                    Call AdvanceRunnersChartBook(1)
                            End Select

                            Call CopyBaseAnim(False)
                        End If
                    Case 1 '*********************************** 2-3
                        ' POS records which infield depth was used, 1 here and 2 in the next
                        ' branch.
                        glGame(glData.RTSGame).ThisPBP.POS = 1
                        ' A RUNNER ON BASE REACHES AS BATTER IS OOBed BY PLAYER AT
                        ' 3B, SS,  OR  2B
                        ' RUNNER FROM 1B IS Oob, OTHERWISE 1 RUNNER ADVANCES
                        ShowChartBook("Column5", "25HALF", False, False)
                        glGame(glData.RTSGame).ThisPBP.Result = 6
                        ' With a runner on first, that runner is the out (BaseResult(1) = 2) and
                        ' the batter reaches (BaseResult(0) = 5). The relay fielder is 6 for
                        ' fielders 3 or 4, otherwise 4.
                        If glGame(glData.RTSGame).Bases(1) > 0 Then
                            Select Case glGame(glData.RTSGame).ThisPBP.Fielder(1)
                                Case 3, 4
                                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                                Case Else
                                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                            End Select
                            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                            If glGame(glData.RTSGame).Outs < 2 Then
                                Call AdvanceRunnersChartBook(1)
                            End If
                        Else
                            If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Then
                                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 1
                            Else ' no runner on 1B
                                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                            End If
                            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                            If glGame(glData.RTSGame).Outs < 2 Then
                                Call AdvanceRunnersChartBook(1)
                            End If
                        End If

                        ' True is passed here even when the batter was the one put out, unlike the
                        ' 2-3-4 branch, which passes False in that case.
                        Call CopyBaseAnim(True)

                    Case 2 ' **************************************** 2-3-4
                        ' ANY  RUNNERS  ADVANCE ONE BASE,  OTHERWISE BATTER REACHES
                        ' 1B
                        glGame(glData.RTSGame).ThisPBP.POS = 2

                        If glGame(glData.RTSGame).Bases(1) > 0 And glGame(glData.RTSGame).Bases(2) > 0 And glGame(glData.RTSGame).Bases(3) > 0 Then
                            ShowChartBook("Column5", "25INBL", False, False)
                        Else
                            ShowChartBook("Column5", "25IN", False, False)
                        End If
                        ' this field result is redundant. It merely leads to a check on the
                        ' 2-3-4 infield.  instead we should check only for batter out at
                        ' 1B (for LH batter) or 2B (Rh batter) then follow the 'in'
                        ' progression in cards 1-5
                        sLead = fGetLeadRunner()
                        ' The branches below set the outcome by the lead-runner value from
                        ' fGetLeadRunner. Value 0 gets the same batter-out result as empty bases.
                        glGame(glData.RTSGame).ThisPBP.Result = 6
                        If sLead = 0 Then
                            If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Then
                                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 1
                            Else ' no runner on 1B
                                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                            End If
                            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1

                        ElseIf sLead = 1 Then
                            ' no 3B card 5 results
                            ' so the 3B hi chart was showing cards 4 and 5 for the fielding
                            ' not NH runner on 3B OUT at home
                            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                        ElseIf sLead = 2 Then
                            ' RUNNER  ON  3B SCORES, NOT TAGGED IF BATTER AT 1B IS GETS
                            ' OOB.
                            If glGame(glData.RTSGame).Bases(1) > 0 Then
                                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
                                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                            End If
                            If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Then
                                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 1
                            Else
                                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                            End If
                            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                        ElseIf sLead = 3 Then
                            ' With first and second both occupied, the putout goes to 2, the
                            ' runner on third gets 4 and the batter reaches with 5. Any remaining
                            ' runners then advance by chart if fewer than two are out.
                            If glGame(glData.RTSGame).Bases(1) > 0 And glGame(glData.RTSGame).Bases(2) > 0 Then
                                ' RUNNER  ON  HOME  TO 2B ADVANCE, OUT AT 3B IF BATTER  IS
                                ' GETS OOB AT 1B/3B.    BATTER  REACHES  1B IF AT 2B
                                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                                glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 4
                                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                                If glGame(glData.RTSGame).Outs < 2 Then
                                    Call AdvanceRunnersChartBook(1)
                                End If
                            Else 'no runners at 1B/2B ONE BASE
                                If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Then
                                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 1
                                Else
                                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                                End If
                                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                                If glGame(glData.RTSGame).Bases(1) > 0 Then
                                    glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                                End If
                            End If
                        End If

                        ' The flag is True unless the batter was retired (BaseResult(0) = 1). For
                        ' example, a batter out at first passes False.
                        Call CopyBaseAnim(Not glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1)
                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles walk results 6 to 9, including the two-base variant and a pitcher control check that
    ''' may need a re-roll.
    ''' </summary>
    Public Sub Col5_6_9(sBasestring As String)
        Dim bAllowed As Boolean = False
        ' On the call after a re-roll, the first-pass chart and checks are skipped and only the
        ' AfterReRoll block runs.
        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            GoTo AfterReRoll
        End If
        glGame(glData.RTSGame).ChartBookBefore = "2-5- GROUND OUT"

        glGame(glData.RTSGame).ChartBookAfter = "11-14- HIT BY PITCH"

        ' bAllowed marks the cases where the special walk applies. Result 6 needs bases loaded or
        ' a runner only on first, 7 and 8 need bases loaded, and 9 never qualifies.
        Select Case glGame(glData.RTSGame).pitch.Result
            Case 6 'Base on Balls
                If sBasestring = "111" Or sBasestring = "100" Then
                    bAllowed = True
                End If
            Case 7, 8 ' Base on Balls
                If sBasestring = "111" Then
                    bAllowed = True
                End If
        End Select

        'First See if there is control -- B2PA
        If bAllowed = False And (glGame(glData.RTSGame).pitch.PitchCode.Raised > 0 And glGame(glData.RTSGame).Balls2 = False) Then
            ShowChartBook("Column5", "69C", False, False)
            ShowChartBook("Column5", "Control", False, False)
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
            glGame(glData.RTSGame).pitch.NeedReRoll = 17
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        Else
            ' A pending Balls2 flag sends even an allowed case to the regular walk entry. Results
            ' 7 and 8 share the "7-8" label.
            If bAllowed = False Or glGame(glData.RTSGame).Balls2 Then 'Regular BB
                glComm.DR = Format$(glGame(glData.RTSGame).pitch.Result, "")
                Select Case glGame(glData.RTSGame).pitch.Result
                    Case 7, 8
                        glComm.DR = "7-8"
                End Select
                ShowChartBook("General", "BB", False, False)
            Else 'B2PA
                If sBasestring = "111" Then 'Bases loaded
                    glComm.DR = Format$(glGame(glData.RTSGame).pitch.Result, "")
                    Select Case glGame(glData.RTSGame).pitch.Result
                        Case 7, 8
                            glComm.DR = "7-8"
                    End Select
                    ShowChartBook("Column5", "Balls2L", False, False)
                Else
                    ShowChartBook("Column5", "Balls21", False, False)
                End If
            End If

            ' When the special walk is allowed, a pending Balls2 flag is cleared and a plain walk
            ' is taken. Otherwise Balls2 starts the two-base walk.
            If bAllowed = False Then 'Regular BB
                Call BaseOnBalls(False)
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
                IsCol5Alpha()
            Else ' B2PA
                If glGame(glData.RTSGame).Balls2 = True Then
                    glGame(glData.RTSGame).Balls2 = False
                    glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
                    Call BaseOnBalls(False)
                    IsCol5Alpha()
                Else
                    Balls2()
                End If
            End If

        End If

AfterReRoll:

        ' The die must beat the raised value: with Raised 3, a FielderDie of 4 gives the walk and
        ' 3 or less falls back to Balls2. Clearing NeedReRoll first stops another re-roll request.
        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).Dice.FielderDie > glGame(glData.RTSGame).pitch.PitchCode.Raised Then  'HIT BY PITCH
                'Control Check
                ShowChartBook("Column5", "ControlH", False, False)
                Call BaseOnBalls(False)
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
                IsCol5Alpha()
            Else 'Failed Control Roll -- Revert to B2PA
                ShowChartBook("Column5", "ControlNH", False, False)
                Balls2()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles fly-out results 28 to 32, setting the die-roll label and field direction for the
    ''' chart text first.
    ''' </summary>
    Public Sub Col5_28_32(sBaseString As String)
        Select Case glGame(glData.RTSGame).pitch.Result
            Case 28
                glComm.DR = Format$(glGame(glData.RTSGame).pitch.Result, "")
                glComm.DirF = "RIGHT"
            Case 29 To 31
                glComm.DR = "29-31"
                glComm.DirF = "CENTER"
            Case 32
                glComm.DR = Format$(glGame(glData.RTSGame).pitch.Result, "")
                glComm.DirF = "LEFT"
        End Select

        ' As with the grounders, a small-k code with runners on base becomes a strikeout instead
        ' of a fly ball.
        If glGame(glData.RTSGame).pitch.PitchCode.SmallK = True And sBaseString <> "000" Then
            Call StrikeOut()
            glGame(glData.RTSGame).ChartBookBefore = "28-32- FLY OUT - POSSIBLE SAC FLY"
            glComm.DR = "28-32"
            ShowChartBook("General", "smallK", False, False)
        Else
            ' Indexes "98887" by result - 27: 28 gives 9, 29 to 31 give 8 and 32 gives 7. This
            ' matches the RIGHT/CENTER/LEFT labels above.
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = Val(Mid$("98887", glGame(glData.RTSGame).pitch.Result - 27, 1))
            ' bSp is True when BatCode is "^" or "d", and is passed as NewFlyOut's first argument.
            Dim bSp As Boolean = (glGame(glData.RTSGame).pitch.BatCode = "^" Or glGame(glData.RTSGame).pitch.BatCode = "d")
            NewFlyOut(bSp, False, False)
        End If
    End Sub

    ''' <summary>
    ''' Results 46-50 are a fly to 8 with empty bases. With runners on, they become a chain of up to
    ''' three calls, driven by HaveReRolled and HaveDoubleReRolled.
    ''' </summary>
    Public Sub Col5_46_50(sBaseString As String)
        glComm.DR = "46-50"
        glComm.DirF = "CENTER"
        If sBaseString = "000" Then
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
            NewFlyOut(False, False, False)
        Else
            ' First call: show the entry, set Needed and NeedReRoll to 45 for the fielding side,
            ' and return to wait for the dice.
            If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
                ShowChartBook("Column5", "46", False, False)
                glGame(glData.RTSGame).Needed = 45
                glGame(glData.RTSGame).pitch.NeedReRoll = 45
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            ElseIf glGame(glData.RTSGame).pitch.HaveReRolled = True And glGame(glData.RTSGame).pitch.HaveDoubleReRolled = False Then
                glGame(glData.RTSGame).pitch.NeedReRoll = 0
                DisplayActionChart(True, True)
                Select Case glGame(glData.RTSGame).Dice.Dice_Other(0)
                    Case 2, 12
                        glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                        glGame(glData.RTSGame).pitch.NeedReRoll = 43
                        ShowChartBook("Column5", "C5Reroll2ANew", False, False)
                    Case 4, 10
                        glGame(glData.RTSGame).ReRollString_New = "PB:PB:Hold"
                        ShowChartBook("Column5", "C5Reroll3", False, False)
                        glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                        glGame(glData.RTSGame).pitch.NeedReRoll = 42
                    Case 6
                        ' fGetCatcherPB returning -1 is the only case that gives a passed ball on
                        ' a 6, and only when the pitcher's WP rating isn't 0. A WP rating of 0
                        ' always gives a wild pitch.
                        Dim rCatcherPB As Integer = fGetCatcherPB(), bIsNOeC As Boolean = False
                        If rCatcherPB = -1 Then bIsNOeC = True
                        If fGetPitcherWP() = 0 Then
                            ShowChartBook("Column5", "C5RerollWP", False, False)
                            WildPitch()
                        ElseIf bIsNOeC Then
                            ShowChartBook("Column5", "C5RerollPB*", False, False)
                            PassedBall()
                        Else
                            ShowChartBook("Column5", "C5Reroll1", False, False)
                            NoActionPitch()
                        End If
                    Case 5, 7, 8, 9
                        ShowChartBook("Column5", "C5Reroll4", False, False)
                        glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                        glGame(glData.RTSGame).pitch.NeedReRoll = 44
                    Case 11
                        ShowChartBook("Column5", "C5RerollBalk", False, False)
                        glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                        glGame(glData.RTSGame).pitch.NeedReRoll = 46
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

            ' Third call: the Dice_Other(0) value from the second stage picks the rating compared
            ' with the new FielderDie. SetFielderDie is skipped only for the pickoff-error value
            ' 3.
            If glGame(glData.RTSGame).pitch.HaveDoubleReRolled Then
                If Not glGame(glData.RTSGame).Dice.Dice_Other(0) = 3 Then
                    SetFielderDie(False)
                End If
                glGame(glData.RTSGame).pitch.NeedReRoll = 0
                Select Case glGame(glData.RTSGame).Dice.Dice_Other(0)
                    Case 2, 12
                        ' The fielder die must exceed the pitcher's hold rating to stop the
                        ' pickoff. For example, with hold 3, a die of 5 is no action and a die of
                        ' 3 is a pickoff.
                        If glGame(glData.RTSGame).Dice.FielderDie > fGetPitcherHold() Then
                            ShowChartBook("Column5", "C5Reroll2H46", False, False)
                            NoActionPitch()
                        Else
                            ShowChartBook("Column5", "C5Reroll2NH46", False, False)
                            Dim BaseTo As Integer
                            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
                            ' Picks the most advanced occupied base. The base string was not
                            ' "000", so BaseTo is 1, 2 or 3 when the bases match those read at the
                            ' start of Column5.
                            If glGame(glData.RTSGame).Bases(3) > 0 Then
                                BaseTo = 3
                            ElseIf glGame(glData.RTSGame).Bases(2) > 0 Then
                                BaseTo = 2
                            ElseIf glGame(glData.RTSGame).Bases(1) > 0 Then
                                BaseTo = 1
                            End If
                            Call Pickoff(BaseTo)
                        End If
                    Case 4, 10
                        ' Passed ball, wild pitch and balk all follow the same pattern: the die
                        ' must beat the catcher's PB, the pitcher's WP or the season Balk option,
                        ' otherwise the pitch has no action.
                        If glGame(glData.RTSGame).Dice.FielderDie > fGetCatcherPB() Then
                            ShowChartBook("Column5", "C5Reroll3H", False, False)
                            Call PassedBall()
                        Else
                            ShowChartBook("Column5", "C5Reroll3NH", False, False)
                            Call NoActionPitch()
                        End If
                    Case 5, 7, 8, 9
                        If glGame(glData.RTSGame).Dice.FielderDie > fGetPitcherWP() Then
                            ShowChartBook("Column5", "C5Reroll4H", False, False)
                            Call WildPitch()
                        Else
                            ShowChartBook("Column5", "C5Reroll4NH", False, False)
                            Call NoActionPitch()
                        End If
                    Case 11
                        If glGame(glData.RTSGame).Dice.FielderDie > glSeasonOptions.Balk Then
                            ShowChartBook("Column5", "C5RerollBKH", False, False)
                            Call Balk()
                        Else
                            ShowChartBook("Column5", "C5RerollBKNH", False, False)
                            Call NoActionPitch()
                        End If
                    Case 3
                        If glGame(glData.RTSGame).pitch.err Then
                            ShowChartBook("Steal", "POEH", False, False)
                            ' Result 20 with both batter flags False records a pitcher's throwing
                            ' error, not a plate appearance. The flags are cleared again after
                            ' SetThrowError so they end False whatever it sets.
                            glGame(glData.RTSGame).ThisPBP.Result = 20
                            glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                            glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                            SetThrowError()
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
            ' Runs on every path where runners were on, letting the interface process pending
            ' messages after the chart updates.
            DoEvents()
        End If

    End Sub


End Module
