''' <summary>
''' Resolves column 4 results for the current pitch, plus two single variants. Column4 routes
''' pitch.Result as follows: 1 to 30 go to the back, halfway or in handler by the fielding side's
''' infield setting at the first fielder's position; 31 to 34 are popouts; 35 to 39 are singles
''' through the infield; 40 to 44 are fielder's choice. A 40 to 44 play may need a second pass,
''' after a reroll, in which the fielder die is compared with a runner's speed. SingleOffGlove and
''' SinglePastFielder fill glComm, show the general single page and choose a Hit call depending on
''' fSingleWins.
''' </summary>
Module Engine_Column_4
    '*****************************************************************************************************************************************************
    'This module decides what type of play is being run and passes it on to the play type function.
    '*****************************************************************************************************************************************************
    Sub Column4()
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
        glGame(glData.RTSGame).ThisPBP.BFPBatter = True
        ' The initial chart, the column 4 sound and the fielder page are shown at most once per
        ' pitch, guarded by InitialChart, and never in automatic games.
        If glGame(glData.RTSGame).pitch.InitialChart = False And glGame(glData.RTSGame).Auto = False Then
            glGame(glData.RTSGame).pitch.InitialChart = True
            Anim_Comm.ShowInitialChart()
            Sound_Chartbook.PlaySound_Col4()
            Anim_Comm.ShowChartBook("Column4", "Fielder" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1)))
            Anim_Comm.ShowChartBook("General", "4")
        End If
        Select Case glGame(glData.RTSGame).pitch.Result
            Case 1 To 30 'Grounders
                ' The infield setting is read from the fielding side, Team(1 - Bat), at the first
                ' fielder's position, and POS stores the same 0, 1 or 2 value. Any other setting
                ' runs no handler.
                Select Case glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(glGame(glData.RTSGame).ThisPBP.Fielder(1))
                    Case 0 'Back
                        glGame(glData.RTSGame).ThisPBP.POS = 0
                        Engine_Column_4_Back.Column4Back()
                    Case 1 'Halfway
                        glGame(glData.RTSGame).ThisPBP.POS = 1
                        Engine_Column_4_Halfway.Column4HW()
                    Case 2 'In
                        glGame(glData.RTSGame).ThisPBP.POS = 2
                        Engine_Column_4_IN.Column4IN()
                End Select
            Case 31 To 34 'Popouts
                NewPopOut()
                Exit Sub
            Case 35 To 39 'Singles thru infield
                glComm.DR = "35-39" : glComm.Misc = "through infield"
                ' When fSingleWins(False) returns True, the play is a plain single. Otherwise
                ' runners go two bases and inn_2020 decides what follows: below 8, the 3539S page
                ' is shown and StealCode(1) becomes "cs" unless fManualSteal returns True; at 8 or
                ' above, the animation fires and Col4Roll asks for a further roll.
                If fSingleWins(False) = True Then
                    Engine_Results.StandardSingle(0) 'Single Firstbase
                Else
                    Engine_Results.StandardSingle(1) 'Single - Runners go two bases
                    If glGA(glData.RTSGame).inn_2020 < 8 Then
                        Anim_Comm.ShowChartBook("Column4", "3539S")
                    Else
                        Anim_Comm.ShowChartBook("Column4", "3539Roll")
                    End If
                    If glGA(glData.RTSGame).inn_2020 < 8 Then
                        If fManualSteal() = False Then glGame(glData.RTSGame).Steal.StealCode(1) = "cs"
                    Else
                        Engine_FinishPitch.FireAnimation()
                        Col4Roll()
                    End If
                End If
            Case 40 To 44 'FC
                'Single over IF (x-if) Or RO-3  
                If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(glGame(glData.RTSGame).ThisPBP.Fielder(1)) = 2 And glSeasonOptions.CB2014 = True Then
                    glComm.DR = "40-44" : glComm.Misc = "over infield"
                    Engine_Results.StandardSingle(0)
                    Exit Sub
                End If
                ' The fielder's choice runs in two passes. With HaveReRolled False the line-out is
                ' set up and any reroll is requested; with HaveReRolled True the reroll result is
                ' applied.
                If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
                    NewLineOut()
                    'FC - RO-3 only allowed, if there is only one runner in BP or someone needs to be forced out (Pop/LO with runner on base)
                    If glGame(glData.RTSGame).Outs < 2 And (glGame(glData.RTSGame).Bases(1) + glGame(glData.RTSGame).Bases(2) + glGame(glData.RTSGame).Bases(3)) > 0 Then
                        Dim BaseCount As Integer = 0, BaseOccupied As Integer = 0
                        For n = 1 To 3
                            If glGame(glData.RTSGame).Bases(n) > 0 Then
                                BaseCount += 1 : BaseOccupied = n
                            End If
                        Next
                        If BaseCount > 1 Then
                            Anim_Comm.ShowChartBook("Column4", "4044")
                            SetFieldersChoice()
                        Else
                            glGame(glData.RTSGame).pitch.NeedReRoll = BaseOccupied + 3
                            glGame(glData.RTSGame).pitch.RunnerChoice = BaseOccupied
                            Anim_Comm.ShowChartBook("Column4", "4044Roll" & Format(glGame(glData.RTSGame).pitch.RunnerChoice))
                            Anim_Comm.ShowChartBook("Column4", "4044RollT")
                            glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                        End If
                    End If
                End If
                If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
                    Display_Dice.SetFielderDie()
                    glGame(glData.RTSGame).pitch.NeedReRoll = 0
                    ' The chosen runner is out only when the fielder die is greater than that
                    ' runner's Speed. A die equal to or below Speed only shows the 4044S page.
                    If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(glGame(glData.RTSGame).pitch.RunnerChoice).Speed Then
                        Anim_Comm.ShowChartBook("Column4", "4044O")
                        'Runner is out
                        Select Case glGame(glData.RTSGame).pitch.RunnerChoice
                            ' The out is recorded on the runner's own base. The second fielder is
                            ' 3 for a runner on first and 5 for third; for second it is 6 when the
                            ' first fielder was 3 or 4, and 4 otherwise.
                            Case 1  '1st batter
                                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                                glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 1
                                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                            Case 2  '2nd batter
                                If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Or glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4 Then
                                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
                                Else
                                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
                                End If
                                glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 2
                                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                            Case 3  '3rd batter
                                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
                                glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 3
                                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                        End Select
                    Else
                        Anim_Comm.ShowChartBook("Column4", "4044S")
                    End If
                End If

            Case Else
                Debug.Print("Col 4 Error")
        End Select

    End Sub

    ''' <summary>
    ''' With otherAdvance, fSingleWins chooses between Hit(1, 0) and Hit(1, 1); without it, Hit(1,
    ''' 0) is used. With Advance, a runner on second gets BaseResult(2) = 8 whenever fSingleWins
    ''' returns False. CopyBaseAnim runs last, after every base result is set.
    ''' </summary>
    Sub SingleOffGlove(DR As String, Optional Advance As Boolean = False, Optional otherAdvance As Boolean = False)
        glComm.Misc = "off fielder's glove" : glComm.DR = DR
        Anim_Comm.ShowChartBook("General", "singlemisc")
        If otherAdvance = True Then
            If fSingleWins(False) = True Then
                Hit(1, 0)
            Else
                Hit(1, 1)
            End If
        Else
            Hit(1, 0)
        End If

        If Advance = True Then
            If glGame(glData.RTSGame).Bases(2) > 0 And fSingleWins(False) = False Then glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8
        End If
        CopyBaseAnim(True)
    End Sub
    ''' <summary>
    ''' Works like SingleOffGlove with otherAdvance on and Advance off, but stores the "past
    ''' fielder" text instead.
    ''' </summary>
    Sub SinglePastFielder(DR As String)
        glComm.Misc = "past fielder" : glComm.DR = DR
        Anim_Comm.ShowChartBook("General", "singlemisc")
        If fSingleWins(False) = True Then Hit(1, 0) Else Hit(1, 1)
        CopyBaseAnim(True)
    End Sub
End Module
