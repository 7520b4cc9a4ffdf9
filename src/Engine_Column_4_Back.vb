''' <summary>
''' Resolves a play result on the "Column4Back" chart for the current game,
''' `glGame(glData.RTSGame)`. `Column4Back` picks a handler by the range of `pitch.Result`. Handlers
''' either fill in `ThisPBP` directly or call shared helpers such as `StandardGO`, `StandardSingle`
''' and `StandardError`. Handlers that need another die roll run twice. The first call, with
''' `HaveReRolled` False, shows the chart, stores a reroll code in `NeedReRoll` and hands the roll
''' to `1 - Bat` (0 becomes 1, 1 becomes 0). The second call, with `HaveReRolled` True, clears
''' `NeedReRoll`, reads the new dice and applies the outcome.
''' </summary>
Module Engine_Column_4_Back

    Public Sub Column4Back()
        Dim sRunners As String

        sRunners = ""
        sRunners = "000"

        Dim iLeadRunner As Integer
        iLeadRunner = fGetLeadRunner()

        If glGame(glData.RTSGame).Bases(1) > 0 Then
            Mid(sRunners, 1, 1) = "1"
        End If

        If glGame(glData.RTSGame).Bases(2) > 0 Then
            Mid(sRunners, 2, 1) = "1"
        End If

        If glGame(glData.RTSGame).Bases(3) > 0 Then
            Mid(sRunners, 3, 1) = "1"
        End If

        ' Each range of result values has its own handler; a result such as 1 or 31 falls to Case
        ' Else, which only prints a debug message and changes no play state.
        Select Case glGame(glData.RTSGame).pitch.Result
            Case 2 To 11
                Col4B_2_11()
            Case 12 To 16
                Col4B_12_16()
            Case 17 To 19
                Col4B_17_19()
            Case 20
                Col4B_20()
            Case 21
                Col4B_21()
            Case 22 To 23
                Col4B_22_23()
            Case 24 To 25
                Col4B_24_25()
            Case 26 To 30
                Col4B_26_30()
            Case Else
                Debug.Print("Col 4 Error")

        End Select
    End Sub

    ''' <summary>
    ''' A plain ground out, then trimmed by fielder: with fielder 6 and first base empty, the runner
    ''' from second keeps his base; with fielder 5, runners on second and third hold unless first
    ''' and second are both occupied.
    ''' </summary>
    Public Sub Col4B_2_11()
        StandardGO()

        Select Case glGame(glData.RTSGame).ThisPBP.Fielder(1)
            Case 6
                If glGame(glData.RTSGame).Bases(1) = 0 Then
                    glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 0
                End If
            Case 5
                If glGame(glData.RTSGame).Bases(1) > 0 And glGame(glData.RTSGame).Bases(2) > 0 Then

                Else
                    glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 0
                    glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 0
                End If
        End Select

        ' Runs after the trimming, so the copied base state includes the cleared entries.
        CopyBaseAnim()
    End Sub

    ''' <summary>
    ''' Three-stage version of 12-16. The first stage asks for reroll 43. The second stage, after
    ''' one reroll, reads `FielderDie`. The third stage, after a double reroll, settles the error
    ''' through `Col4B_12_16Sub2`. On the first call the stage 2 and 3 blocks are skipped because
    ''' `HaveReRolled` is still False.
    ''' </summary>
    Public Sub Col4B_12_16ERA()
        glGame(glData.RTSGame).ThisPBP.Result = 6

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("Column4Back", "1216")

            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).pitch.NeedReRoll = 43

            ShowChartBook("Column1", "1620E")

        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True And glGame(glData.RTSGame).pitch.HaveDoubleReRolled = False Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0

            ' A fielder die of 5 or 6 means no error: the batter is out with fielder 3 credited,
            ' and runners move up one base only with fewer than two outs.
            If glGame(glData.RTSGame).Dice.FielderDie > 4 Then
                ShowChartBook("Column1", "1620NoError")

                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                If (glGame(glData.RTSGame).Outs < 2) Then
                    AdvanceRunnersChartBook(1)
                End If
            Else
                ShowChartBook("Column1", "1620Error")

                Col4B_12_16Sub1()
            End If


        End If


        If glGame(glData.RTSGame).pitch.HaveReRolled = True And glGame(glData.RTSGame).pitch.HaveDoubleReRolled = True Then
            Col4B_12_16Sub2()
        End If


    End Sub

    ''' <summary>
    ''' Two-pass error check: `Col4B_12_16Sub1` sets up the error roll, and `Col4B_12_16Sub2`
    ''' settles it once the reroll is in.
    ''' </summary>
    Public Sub Col4B_12_16()
        glGame(glData.RTSGame).ThisPBP.Result = 6

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            Col4B_12_16Sub1()
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            Col4B_12_16Sub2()
        End If


    End Sub

    Public Sub Col4B_12_16Sub1()
        glComm.DR = "12-16"

        StandardError()

    End Sub

    ''' <summary>
    ''' Settles the 12-16 error roll and records the outcome in `ThisPBP`, then copies the base
    ''' state with True.
    ''' </summary>
    Public Sub Col4B_12_16Sub2()

        glGame(glData.RTSGame).pitch.NeedReRoll = 0

        ' On an error the result becomes 11. A fielder die of 6 gives two bases (`BaseResult(0)` =
        ' 6) unless `fSingleWins` is True; every other die gives one base (`BaseResult(0)` = 5).
        If glGame(glData.RTSGame).pitch.err Then
            glGame(glData.RTSGame).ThisPBP.Result = 11

            ' A runner on third with fewer than two outs sets `NoCol4E`, which this module only
            ' sets and never reads.
            If glGame(glData.RTSGame).ThisPBP.Base(3) > 0 And glGame(glData.RTSGame).Outs < 2 Then
                glGame(glData.RTSGame).pitch.NoCol4E = True
            End If

            If glGame(glData.RTSGame).Dice.FielderDie = 6 And fSingleWins() = False Then
                ShowChartBook("Column4", "ErrorYes2")
                AdvanceRunnersChartBook(2)

                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 6

            Else
                ShowChartBook("General", "ErrorYes")
                AdvanceRunnersChartBook(1)

                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            End If


        Else
            ' No error: batter out with fielder 3 credited. The out is not yet counted in `Outs`,
            ' so "< 2" tests the outs before this play.
            ShowChartBook("General", "ErrorNo")

            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            If (glGame(glData.RTSGame).Outs < 2) Then
                AdvanceRunnersChartBook(1)
            End If


        End If

        CopyBaseAnim(True)

    End Sub

    Public Sub Col4B_17_19()
        glGame(glData.RTSGame).ChartBookAfter = "20-25- SINGLE"
        glComm.DR = "17-19"

        ' Ground out; the single chart text is shown afterwards through `ChartBookAfter`.
        StandardGO(False)

    End Sub

    Public Sub Col4B_20()
        ' With neither the umpire option nor the park-factor option on, 20 is just a ground out
        ' with no reroll.
        If glSeasonOptions.Col4Umpire = False And glSeasonOptions.BPRAFT = False Then
            glGame(glData.RTSGame).ChartBookBefore = "20-25- SINGLE"
            StandardGO()
            Exit Sub
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            glGame(glData.RTSGame).ChartBookBefore = "20-25- SINGLE"
            Anim_Comm.ShowChartBook("Column4Back", "20")
            Anim_Comm.ShowChartBook("Column4Back", "1BUmpire")
            glGame(glData.RTSGame).pitch.NeedReRoll = 16
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            Show1BUmpireTableNew()

            glGame(glData.RTSGame).pitch.NeedReRoll = 0

            Dim iUmp As Integer
            ' Row 12 is the default table. A park row replaces it only when the season option and
            ' the park flag are both on.
            iUmp = 12
            If glSeasonOptions.BPRAFT And glGame(glData.RTSGame).Park.bRAFT Then
                iUmp = glGame(glData.RTSGame).Park.RAFT_Col4
            End If

            Dim pOut As Integer
            ' The fielder die picks the column. A zero entry means the batter is out at first; any
            ' other value is a single.
            pOut = glRaftTables(iUmp, glGame(glData.RTSGame).Dice.FielderDie)

            If pOut = 0 Then
                StandardGO(False, True)
                Exit Sub
            End If


            StandardSingle(0, False, False, True)

        End If

    End Sub

    Public Sub Col4B_21()
        ' Without either option, 21 is a single off the glove, unlike 20, which defaults to a
        ' ground out.
        If glSeasonOptions.Col4Umpire = False And glSeasonOptions.BPRAFT = False Then
            glGame(glData.RTSGame).ChartBookBefore = "20-25- SINGLE"
            glComm.Misc = "off fielder's glove"
            StandardSingle(0, False, True, False)
            Exit Sub
        End If


        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            glGame(glData.RTSGame).ChartBookBefore = "20-25- SINGLE"
            Anim_Comm.ShowChartBook("Column4Back", "21")
            Anim_Comm.ShowChartBook("Column4Back", "1BUmpire")
            glGame(glData.RTSGame).pitch.NeedReRoll = 16
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            Show1BUmpireTableNew()

            glGame(glData.RTSGame).pitch.NeedReRoll = 0

            Dim iUmp As Integer
            iUmp = 12
            If glSeasonOptions.BPRAFT And glGame(glData.RTSGame).Park.bRAFT Then
                iUmp = glGame(glData.RTSGame).Park.RAFT_Col4
            End If

            Dim pOut As Integer
            ' Same lookup as 20, but shifted six columns: a fielder die of 3 reads column 9, so 21
            ' uses the second half of the row.
            pOut = glRaftTables(iUmp, glGame(glData.RTSGame).Dice.FielderDie + 6)

            If pOut = 0 Then
                StandardGO(False, True)
                Exit Sub
            End If


            StandardSingle(0, False, False, True)
        End If

    End Sub

    ''' <summary>
    ''' Shows the ground-out chart text first, then resolves as a single off the glove.
    ''' </summary>
    Public Sub Col4B_22_23()
        glGame(glData.RTSGame).ChartBookBefore = "17-20- GROUND OUT"

        SingleOffGlove("22-23")
    End Sub

    Public Sub Col4B_24_25()
        glGame(glData.RTSGame).ChartBookBefore = "17-20- GROUND OUT"

        SinglePastFielder("24-25")

    End Sub

    Public Sub Col4B_26_30()
        ' First pass: reroll 50 asks the defence for two dice, and both must beat the fielder's
        ' defence rating.
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("Column4Back", "2630")

            glGame(glData.RTSGame).pitch.NeedReRoll = 50
            glGame(glData.RTSGame).ReRollString_New = "Def:OUT:Single:(Both Higher)"
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat

        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0

            Dim pDef As Integer

            pDef = fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1))

            ' Both dice must exceed `pDef`. For example, with `pDef` 3, dice 4 and 5 give an out,
            ' while 4 and 3 give a single.
            If glGame(glData.RTSGame).Dice.Dice_Other(1) > pDef And glGame(glData.RTSGame).Dice.Dice_Other(2) > pDef Then

                glGame(glData.RTSGame).ThisPBP.Bunt = True
                glGame(glData.RTSGame).ThisPBP.Result = 6
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                ShowChartBook("Column4Back", "2630O")

                ' With one out and a runner only on second, `NoCol4SH` is set before the runners
                ' are advanced.
                If glGame(glData.RTSGame).Outs = 1 Then
                    If glGame(glData.RTSGame).Bases(1) = 0 Then
                        If glGame(glData.RTSGame).Bases(2) > 0 Then
                            If glGame(glData.RTSGame).Bases(3) = 0 Then
                                glGame(glData.RTSGame).pitch.NoCol4SH = True

                            End If
                        End If

                    End If
                End If


                ' The out is recorded in `ThisPBP.Out` but not yet added to `Outs`, so runners
                ' advance one base only when there were fewer than two outs before the play.
                If (glGame(glData.RTSGame).Outs < 2) Then
                    AdvanceRunnersChartBook(1)
                End If


                CopyBaseAnim()
            Else
                ' Otherwise the batter gets a single, still marked as a bunt, and the base state
                ' is copied with True as in the error path.
                ShowChartBook("Column4Back", "2630S")
                glGame(glData.RTSGame).ThisPBP.Bunt = True
                Hit(1)
                CopyBaseAnim(True)
            End If



        End If

    End Sub

End Module
