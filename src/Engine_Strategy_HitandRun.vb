Imports System.Windows

''' <summary>
''' The hit and run (ThisPBP.HR, chosen with the H&amp;R button when a runner is on first and third
''' is open). The batter swings at the pitch whatever it is while the runners go, so the play is
''' read from the H/R rows of the cards instead of a column: the batter card's H/R value under the
''' second die plus the pitcher card's H/R value under the first die (row A, or row B when the
''' pitcher is tired). The total is resolved on the hit and run chart (PitchResult, column -2):
'''  2-4 double, the runners score; 5-10 single, the runners take an extra base;
'''  11-12 line drive caught, the lead runner doubled off; 13-14 fly out, the runners hold;
'''  15-18 grounder to short and 22-23 grounder to second, where the fielding side chooses to
'''  retire the batter or make the play at second (HRForce15 / HRForce22, finished in
'''  FinishOption 12 / 13, the play at second on the runner's speed roll);
'''  19-21 single through the hole the runner opened; 24-28 long drive for a double, the runners
'''  score; 29 home run; 30-32 foul ball, the runners go back; 33-36 fly out, the runners hold;
'''  37 and up swing and miss, the runners steal (steal action chart), or strike three with two
'''  strikes.
''' A total under 15 always counts as the batter facing the pitcher (FinishPitch, AddBFP).
''' </summary>
Module Engine_Strategy_HitandRun

    ''' <summary>
    ''' PitchBall's step after the bunt: when a hit and run is on, rolls and resolves it and ends
    ''' the pitch (True); otherwise the batter hits away (False).
    ''' </summary>
    Public Function fHR() As Boolean
        ' A pending column reroll blocks the hit and run, as it blocks the bunt.
        If glGame(glData.RTSGame).ReRoll_Col3 = True Or glGame(glData.RTSGame).ReRoll_Col4 = True Or glGame(glData.RTSGame).ReRoll_Col5 = True Then Return False
        If glGame(glData.RTSGame).ThisPBP.HR = False Then Return False
        ' The runners must be able to go: someone on first and third base open.
        If glGame(glData.RTSGame).Bases(1) = 0 Or glGame(glData.RTSGame).Bases(3) > 0 Then
            glGame(glData.RTSGame).ThisPBP.HR = False
            Return False
        End If

        glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
        glGame(glData.RTSGame).ThisPBP.BFPBatter = True
        glGame(glData.RTSGame).pitch.PitchCode.LargeW = False
        glGame(glData.RTSGame).pitch.PitchCode.SmallW = False
        glGame(glData.RTSGame).pitch.PitchCode.SmallK = False
        glGame(glData.RTSGame).pitch.PitchCode.Star = False
        glGame(glData.RTSGame).pitch.PitchCode.Raised = 0
        glGame(glData.RTSGame).pitch.BatCode = ""
        glGame(glData.RTSGame).ThisPBP.Column = -2

        ReplayDice()

        Dim Batter As c_BattersG = fGetBatter(glGame(glData.RTSGame).Bat)
        Dim Pitcher As c_PitchersG = fGetPitcher(1 - glGame(glData.RTSGame).Bat, -1)
        Dim iRow As Integer = 1
        If fGetTired() Then iRow = 2
        glGame(glData.RTSGame).pitch.Bat = Batter.HR(glGame(glData.RTSGame).Dice.Dice(2))
        glGame(glData.RTSGame).pitch.pitch = Pitcher.HR(glGame(glData.RTSGame).Dice.Dice(1), iRow)
        glGame(glData.RTSGame).pitch.Result = glGame(glData.RTSGame).pitch.Bat + glGame(glData.RTSGame).pitch.pitch
        glGame(glData.RTSGame).ThisPBP.PitchResult = glGame(glData.RTSGame).pitch.Result
        glComm.DR = Format(glGame(glData.RTSGame).pitch.Result)

        If glGame(glData.RTSGame).Auto = False Then HighLightCards()
        PlaySound_HR()

        HitandRun()
        PitchControl(False)
        Return True
    End Function

    ''' <summary>
    ''' Resolves the hit and run chart result (pitch.Result). The two grounder rows run in two
    ''' phases like the bunt results: the first hands the choice to the fielding side, and after a
    ''' play at second the runner's speed roll brings the play back here (HaveReRolled) through
    ''' ColumnResult.
    ''' </summary>
    Public Sub HitandRun()
        Dim sKey As String
        Select Case glGame(glData.RTSGame).pitch.Result
            Case Is < 5
                HRHit("0204", 7, 2, 1)

            Case 5 To 10
                HRHit("0510", 9, 1, 1)

            Case 11, 12
                ShowChartBook("HitandRun", "1112", False, False)
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4
                LineOut()
                ' With fewer than two outs the runner, off with the pitch, is doubled off his base.
                If glGame(glData.RTSGame).Outs < 2 Then
                    Dim sLead As Integer = fGetLeadRunner()
                    glGame(glData.RTSGame).ThisPBP.BaseResult(sLead) = sLead
                    glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                    If sLead = 1 Then
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                    Else
                        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                    End If
                End If
                CopyBaseAnim(True)

            Case 13, 14
                ShowChartBook("HitandRun", "1314", False, False)
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
                FlyOut()
                CopyBaseAnim(True)

            Case 15 To 18, 22, 23
                If glGame(glData.RTSGame).pitch.Result < 19 Then
                    sKey = "1518"
                Else
                    sKey = "2223"
                End If
                If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
                    ShowChartBook("HitandRun", sKey, False, False)
                    If sKey = "1518" Then
                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6
                        glGame(glData.RTSGame).pitch.CBOption = 12
                    Else
                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4
                        glGame(glData.RTSGame).pitch.CBOption = 13
                    End If
                    glGame(glData.RTSGame).pitch.OptionTeam = 1 - glGame(glData.RTSGame).Bat
                Else
                    ' The play at second: the runner from first is out when the fielder die
                    ' beats his speed, and the batter is safe on the force; otherwise everyone
                    ' is safe.
                    glGame(glData.RTSGame).pitch.NeedReRoll = 0
                    SetFielderDie(False)
                    If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(1).Speed Then
                        ShowChartBook("HitandRun", sKey & "ForceH", False, False)
                        If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6 Then
                            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                        Else
                            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                        End If
                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
                        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                        AdvanceRunnersChartBook(1)
                        glGame(glData.RTSGame).ThisPBP.Result = PBPType.GO
                    Else
                        ShowChartBook("HitandRun", sKey & "ForceNH", False, False)
                        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                        AdvanceRunnersChartBook(1)
                        glGame(glData.RTSGame).ThisPBP.Result = 18
                    End If
                    CopyBaseAnim(True)
                End If

            Case 19 To 21
                HRHit("1921", 8, 1, 1)

            Case 24 To 28
                HRHit("2428", 9, 2, 1)

            Case 29
                HRHit("29", 8, 4, 0)

            Case 30 To 32
                ' A foul: the runners go back and the batter stays up.
                ShowChartBook("HitandRun", "3032", False, False)
                glGame(glData.RTSGame).pitch.HoldBase = True
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                glGame(glData.RTSGame).ThisPBP.HR = False
                NoActionPitch()

            Case 33 To 36
                ShowChartBook("HitandRun", "3336", False, False)
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7 + (glGame(glData.RTSGame).pitch.Result - 33) Mod 3
                FlyOut()
                CopyBaseAnim(True)

            Case Else
                If glGame(glData.RTSGame).Strike2 = True Then
                    ' Strike three; the runners go back.
                    ShowChartBook("HitandRun", "37K", False, False)
                    StrikeOut()
                    glGame(glData.RTSGame).Strike2 = False
                    glGame(glData.RTSGame).Balls2 = False
                    CopyBaseAnim(False)
                Else
                    ' The batter misses and stays up; the runners are stealing, settled on the
                    ' steal action chart for the lead runner, the others going with him.
                    ShowChartBook("HitandRun", "37", False, False)
                    glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                    glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                    Dim sLead As Integer = fGetLeadRunner()
                    For iBase As Integer = 1 To 2
                        If glGame(glData.RTSGame).Bases(iBase) > 0 Then glGame(glData.RTSGame).Steal.IsStealing(iBase) = True
                    Next
                    glGame(glData.RTSGame).Steal.CanManualSteal(sLead) = True
                    glGame(glData.RTSGame).pitch.HaveReRolled = False
                    glGame(glData.RTSGame).Steal.StealBase = sLead
                    glGame(glData.RTSGame).Needed = 17
                    glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                    glGame(glData.RTSGame).pitch.NeedReRoll = 802
                End If
        End Select
    End Sub

    ''' <summary>A hit on the chart: its chart line, the fielder who plays the ball, Hit(bases, extra).</summary>
    Private Sub HRHit(sKey As String, iFielder As Integer, iHit As Integer, iXtra As Integer)
        ShowChartBook("HitandRun", sKey, False, False)
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = iFielder
        GetCommFielder(1)
        Hit(iHit, iXtra)
        CopyBaseAnim(True)
    End Sub

End Module
