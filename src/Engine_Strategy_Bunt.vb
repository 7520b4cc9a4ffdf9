' Resolves a bunt attempt. fBunt lets the AI or the user decide whether to bunt, then picks the
' fielder who handles the ball. If the fielder still has to be rolled, it parks on NeedReRoll 899;
' otherwise it looks up a result code in glBunt and passes it to BuntIt. BuntIt sends codes 1 to
' 16 to the Bunt_* handlers. Most handlers run in two passes: with HaveReRolled False they show a
' chart and set NeedReRoll and ReRollTeam, and on a later call with HaveReRolled True they read
' the new dice and settle the play. All state is shared through glGame(glData.RTSGame), mainly its
' pitch and ThisPBP records.
Imports System.Windows

Module Engine_Strategy_Bunt

    ''' <summary>
    ''' Does the same lookup and dispatch as fBunt's known-fielder branch. Before that it refreshes
    ''' the other dice and clears HaveReRolled and NeedReRoll, so the result comes from a fresh
    ''' roll.
    ''' </summary>
    Public Sub ActualBunt()
        SetOtherDice(False)
        glGame(glData.RTSGame).pitch.HaveReRolled = False
        glGame(glData.RTSGame).pitch.NeedReRoll = 0
        ' Turns the batter's bunt rating r into column 2r-1 of the glBunt table, so rating 3 gives
        ' 1 + 2*2 = 5.
        Dim sSpots As Integer = 1 + (fGetBatterBunt() - 1) * 2
        ' POS 2 is the default. Fielders numbered below 3 skip the adjustment that follows.
        glGame(glData.RTSGame).ThisPBP.POS = 2
        Dim sBuntNext As Boolean = True
        ' For fielder 3 and up, an adjusted infield rating below 2 sets POS to 0 and moves one
        ' column right. For example, spots 5 becomes 6.
        If glGame(glData.RTSGame).ThisPBP.Fielder(1) < 3 Then
        ElseIf fAdjustInf(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(glGame(glData.RTSGame).ThisPBP.Fielder(1))) < 2 Then
            glGame(glData.RTSGame).ThisPBP.POS = 0
            sBuntNext = False
            sSpots = sSpots + 1
        End If
        If glGame(glData.RTSGame).pitch.BuntType = 0 Then glGame(glData.RTSGame).pitch.BuntType = 0
        ' Indexes glBunt by bunt type, the sum of the two other dice minus one, and the column.
        ' Dice of 3 and 4 give row 6.
        glGame(glData.RTSGame).pitch.Result = glBunt(glGame(glData.RTSGame).pitch.BuntType, glGame(glData.RTSGame).Dice.Dice_Other(1) + glGame(glData.RTSGame).Dice.Dice_Other(2) - 1, sSpots)   'Determine the Pitch Result
        ' With BuntHold3, code 10 is read as a plain sacrifice (2) and code 7 as sacrifice plus
        ' error (3). This removes the two outcomes that put out a lead runner.
        If glGame(glData.RTSGame).pitch.BuntHold3 = True Then
            If glGame(glData.RTSGame).pitch.Result = 10 Then glGame(glData.RTSGame).pitch.Result = 2
            If glGame(glData.RTSGame).pitch.Result = 7 Then glGame(glData.RTSGame).pitch.Result = 3
        End If
        ' The bunt display is only shown when a person is following the game. Auto games go
        ' straight to resolution.
        If glGame(glData.RTSGame).Auto = False Then
            sSpots = 1 + (fGetBatterBunt() - 1) * 2
            ShowBunt(2)
        End If
        ' The code is copied into the play record before BuntIt, so the record holds the original
        ' result even if a handler later changes state.
        glGame(glData.RTSGame).ThisPBP.PitchResult = glGame(glData.RTSGame).pitch.Result
        BuntIt()
        PitchControl(False)
    End Sub

    ''' <summary>
    ''' Returns True when a bunt is under way, either waiting on a re-roll or already resolved, and
    ''' False when the batter does not bunt. While it returns True, ThisPBP.Bunt, the batter flags
    ''' and the pitch codes are set up for the bunt.
    ''' </summary>
    Public Function fBunt() As Boolean
        ' A pending re-roll on column 3, 4 or 5 rules out a bunt on this pitch.
        If glGame(glData.RTSGame).ReRoll_Col3 = True Or glGame(glData.RTSGame).ReRoll_Col4 = True Or glGame(glData.RTSGame).ReRoll_Col5 = True Then Return False
        ' In auto play, or when the batting side is automated, DoesAIBunt decides and its choice
        ' is left in ThisPBP.Bunt.
        If glGame(glData.RTSGame).Auto = True Or glGame(glData.RTSGame).AutoContinue = True Or glGame(glData.RTSGame).AutoOptions.AutoAtBat(glGame(glData.RTSGame).Bat) Then
            DoesAIBunt(False, False)
            ' When a person is still watching and has asked to confirm AI bunts, the dice panel is
            ' hidden for the confirm box. The answer stored in glData.AIConfirm replaces the AI's
            ' choice.
            If glGame(glData.RTSGame).Auto = False And glGame(glData.RTSGame).AutoContinue = False Then
                If glGame(glData.RTSGame).ThisPBP.Bunt = True And glUserOptions.AIConfirmBunt = True Then
                    glSeasonW.stk_dice.Visibility = Visibility.Hidden
                    ShowConfirmStrategy(1)
                    glGame(glData.RTSGame).ThisPBP.Bunt = glData.AIConfirm
                End If
            End If
        End If
        If glGame(glData.RTSGame).ThisPBP.Bunt = True Then
            Radio_Bunt()
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
            glGame(glData.RTSGame).ThisPBP.BFPBatter = True
            SetFielderDie(True)
            If glGame(glData.RTSGame).Auto = False And glGame(glData.RTSGame).AutoContinue = False Then
                glSeasonW.stk_dice.Children.Clear()
                glSeasonW.stk_dice.Visibility = Visibility.Visible
            End If
            ' Pitch and bat codes left over from an earlier swing are wiped, so nothing from a
            ' normal at-bat feeds into the bunt result.
            glGame(glData.RTSGame).pitch.PitchCode.LargeW = False
            glGame(glData.RTSGame).pitch.PitchCode.SmallW = False
            glGame(glData.RTSGame).pitch.PitchCode.SmallK = False
            glGame(glData.RTSGame).pitch.PitchCode.Star = False
            glGame(glData.RTSGame).pitch.PitchCode.Raised = 0
            glGame(glData.RTSGame).pitch.BatCode = ""
            glGame(glData.RTSGame).ThisPBP.Column = -1
            ' Fielder(1) = 0 means no fielder has been chosen yet, so one is rolled here before
            ' any result is looked up.
            If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 0 Then
                If glSeasonOptions.RerollFielders = True Then
                    ' Out of 36 outcomes, 1-16 go to fielder 1, 17-21 to fielder 2 and 22-30 to
                    ' fielder 3. Everything else, which is six outcomes if the roll runs to 36,
                    ' goes to fielder 5.
                    glGame(glData.RTSGame).pitch.ReRollFielder = glGame(glData.RTSGame).Dice.RerollFielder36
                    Select Case glGame(glData.RTSGame).pitch.ReRollFielder
                        Case 1 To 16
                            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
                        Case 17 To 21
                            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                        Case 22 To 30
                            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3
                        Case Else
                            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 5
                    End Select
                    ' This separate roll picks who covers on a sacrifice: 1 gives fielder 1, 2-17
                    ' give fielder 3, and any other value gives fielder 4. The Bunt_* handlers put
                    ' this value into Fielder(2) when RerollFielders is on.
                    Select Case glGame(glData.RTSGame).Dice.RerollFielder361
                        Case 1
                            glGame(glData.RTSGame).pitch.CoverFielder = 1
                        Case 2 To 17
                            glGame(glData.RTSGame).pitch.CoverFielder = 3
                        Case Else
                            glGame(glData.RTSGame).pitch.CoverFielder = 4
                    End Select
                Else
                    ' Without re-rolled fielders, the fielder die maps 1-2 to fielder 1, 3-4 to
                    ' fielder 3, 5 to fielder 5 and 6 to fielder 2.
                    Select Case glGame(glData.RTSGame).Dice.FielderDie
                        Case 1, 2
                            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
                        Case 3, 4
                            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3
                        Case 5
                            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 5
                        Case 6
                            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                    End Select
                End If
                ' Marks the bunt as waiting on code 899 and returns True without a result. The
                ' lookup is then left to ActualBunt.
                glGame(glData.RTSGame).pitch.NeedReRoll = 899
                ' InitialChart makes sure the bunt sound and chart play only on the first pass
                ' while the flag stays set. Bunt types other than 1, 2 and 3 show no chart.
                If glGame(glData.RTSGame).pitch.InitialChart = False Then
                    glGame(glData.RTSGame).pitch.InitialChart = True
                    PlaySound_Bunt()
                    Select Case glGame(glData.RTSGame).pitch.BuntType
                        Case 1 : ShowChartBook("General", "BuntHit", False, False)
                        Case 2 : ShowChartBook("General", "Bunt", False, False)
                        Case 3 : ShowChartBook("General", "BuntSqueeze", False, False)
                    End Select
                End If
                PitchControl(False)
                Return True
            Else
                ' The fielder is already known, so the steps here match ActualBunt, except that
                ' the other dice are not refreshed and ShowBunt gets no argument.
                If glGame(glData.RTSGame).pitch.BuntType = 0 Then glGame(glData.RTSGame).pitch.BuntType = 0
                glGame(glData.RTSGame).pitch.HaveReRolled = False
                Dim sSpots As Integer = 1 + (fGetBatterBunt() - 1) * 2
                glGame(glData.RTSGame).ThisPBP.POS = 2
                Dim sBuntNext As Boolean = True
                If glGame(glData.RTSGame).ThisPBP.Fielder(1) < 3 Then
                ElseIf fAdjustInf(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(glGame(glData.RTSGame).ThisPBP.Fielder(1))) < 2 Then
                    glGame(glData.RTSGame).ThisPBP.POS = 0
                    sBuntNext = False
                    sSpots = sSpots + 1
                End If
                glGame(glData.RTSGame).pitch.Result = glBunt(glGame(glData.RTSGame).pitch.BuntType, glGame(glData.RTSGame).Dice.Dice_Other(1) + glGame(glData.RTSGame).Dice.Dice_Other(2) - 1, sSpots)   'Determine the Pitch Result
                If glGame(glData.RTSGame).pitch.BuntHold3 = True Then
                    If glGame(glData.RTSGame).pitch.Result = 10 Then glGame(glData.RTSGame).pitch.Result = 2
                    If glGame(glData.RTSGame).pitch.Result = 7 Then glGame(glData.RTSGame).pitch.Result = 3
                End If
                If glGame(glData.RTSGame).Auto = False Then
                    sSpots = 1 + (fGetBatterBunt() - 1) * 2
                    ShowBunt()
                End If
                glGame(glData.RTSGame).ThisPBP.PitchResult = glGame(glData.RTSGame).pitch.Result
                BuntIt()
                PitchControl(False)
                Return True
            End If
        Else
            ' No bunt: the dice panel is made visible again for a normal pitch and False is
            ' returned.
            If glGame(glData.RTSGame).Auto = False And glGame(glData.RTSGame).AutoContinue = False Then
                glSeasonW.stk_dice.Visibility = Visibility.Visible
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' Drops an infield rating of 1 to 0 when Bases(1) is 0. Every other rating, and a rating of 1
    ''' with a runner on first, is returned as given.
    ''' </summary>
    Public Function fAdjustInf(ByVal sInf As Integer) As Integer
        Dim sNewInf As Integer = sInf
        If sInf = 1 And glGame(glData.RTSGame).Bases(1) = 0 Then sNewInf = 0
        Return sNewInf
    End Function

    ''' <summary>
    ''' Follows BatterUp to a lineup slot, then to the player's Id in glGA batting stats, then to
    ''' that player's Bunt rating on the roster.
    ''' </summary>
    Public Function fGetBatterBunt() As Integer
        Dim sBunt As Integer
        Dim sBatter As Integer
        sBatter = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp
        sBatter = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(sBatter)
        sBatter = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(sBatter).Id
        sBunt = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(sBatter).Bunt
        ' BuntDown, which BuntIt sets after a one-strike foul, adds 1 to the rating with a ceiling
        ' of 5. A rating of 3 becomes 4, and 5 stays 5.
        If glGame(glData.RTSGame).BuntDown = True Then
            sBunt = sBunt + 1
            If sBunt > 5 Then sBunt = 5
        End If
        Return sBunt
    End Function

    ''' <summary>
    ''' Routes a result code to the play that matches it.
    ''' </summary>
    Public Sub BuntIt()
        ' Code 13, a miss, leaves Balls2 and the batter flags alone because Bunt_Miss sets them
        ' itself. Every other code clears Balls2 and marks the batter as moving forward.
        Select Case glGame(glData.RTSGame).pitch.Result
            Case 13
            Case Else
                glGame(glData.RTSGame).Balls2 = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
                glGame(glData.RTSGame).ThisPBP.BFPBatter = True
        End Select
        ' NeedReRoll is cleared before dispatch, so a handler that needs a second roll must set it
        ' again.
        glGame(glData.RTSGame).pitch.NeedReRoll = 0
        Select Case glGame(glData.RTSGame).pitch.Result
            Case 1 : Bunt_1BQ()
            Case 2 : Bunt_SAC()
            Case 3 : Bunt_SACE()
            Case 4 : Bunt_SACH()
            Case 5 : Bunt_E()
            Case 6 : Bunt_Lead()
            Case 7 : Bunt_FCE()
            Case 8 : Bunt_Rundown()
            Case 9 : Bunt_PODP()
            ' Code 10 puts out the lead runner.
            Case 10
                ShowChartBook("Bunt", "FC", False, False)
                PutOutLead()
                CopyBaseAnim(True)
            ' Code 11 throws out the batter at first without moving the runners.
            Case 11
                ShowChartBook("Bunt", "Outat1st", False, False)
                SACBatter(False)
                If glSeasonOptions.RerollFielders = True Then glGame(glData.RTSGame).ThisPBP.Fielder(2) = glGame(glData.RTSGame).pitch.CoverFielder
            Case 12
                ShowChartBook("Bunt", "PopOut", False, False)
                PopOut()
            Case 13 : Bunt_Miss()
            ' Code 14 is a foul. With Strike2 already set it is a strikeout. Otherwise the runners
            ' hold and the pitch counts as no action.
            Case 14
                If glGame(glData.RTSGame).Strike2 = True Then
                    StrikeOut()
                    ShowChartBook("Bunt", "Foul2K2", False, False)
                    glGame(glData.RTSGame).Strike2 = False
                    glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
                    glGame(glData.RTSGame).ThisPBP.BFPBatter = True
                    glGame(glData.RTSGame).Balls2 = False
                    CopyBaseAnim(False)
                Else
                    ShowChartBook("Bunt", "Foul1K", False, False)
                    glGame(glData.RTSGame).pitch.HoldBase = True
                    glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                    glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                    glGame(glData.RTSGame).ThisPBP.Bunt = False
                    NoActionPitch()
                End If
            ' Code 15 acts like 14 on two strikes. Otherwise it also sets Strike2 and BuntDown,
            ' which raises the batter's next bunt rating through fGetBatterBunt.
            Case 15
                If glGame(glData.RTSGame).Strike2 = True Then
                    StrikeOut()
                    ShowChartBook("Bunt", "Foul2K2", False, False)
                    glGame(glData.RTSGame).Strike2 = False
                    glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
                    glGame(glData.RTSGame).ThisPBP.BFPBatter = True
                    glGame(glData.RTSGame).Balls2 = False
                    CopyBaseAnim(False)
                Else
                    ShowChartBook("Bunt", "Foul2K", False, False)
                    NoActionPitch()
                    glGame(glData.RTSGame).pitch.HoldBase = True
                    glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                    glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                    glGame(glData.RTSGame).ThisPBP.Bunt = False
                    glGame(glData.RTSGame).Strike2 = True
                    glGame(glData.RTSGame).BuntDown = True
                End If
            Case 16 : Bunt_Foul()
        End Select
    End Sub

    ''' <summary>
    ''' Rolls nothing itself. It compares the current FielderDie with the chance, and a die above
    ''' the chance means the batter is out. It also sets ThisPBP.Result to 6 whether or not the
    ''' batter is out.
    ''' </summary>
    Public Function fUmpireBatterOut() As Boolean
        Dim sOut As Boolean = False
        ' The chance is batter speed minus 3 plus the fielder's defence, except for fielder 2,
        ' where 6 minus the defence is used. For example, speed 5 with fielder 3 at defence 2
        ' gives 2 + 2 = 4, so a die of 5 or more is an out.
        Dim sChance As Integer = fGetBatterSpeed() - 3
        If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2 Then
            sChance = sChance + (6 - fGetFielderDef(2))
        Else
            sChance = sChance + fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1))
        End If
        glGame(glData.RTSGame).ThisPBP.Result = 6
        If glGame(glData.RTSGame).Dice.FielderDie > sChance Then sOut = True
        Return sOut
    End Function

    ''' <summary>
    ''' Gives the same number as fUmpireBatterOut without reading the die or touching the result.
    ''' Bunt_1BQ and Bunt_SACH use it to settle the play at once when the chance is above 5 or below
    ''' 1.
    ''' </summary>
    Public Function fUmpireBatterOutChance() As Integer
        Dim sChance As Integer = fGetBatterSpeed() - 3
        If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2 Then
            sChance = sChance + (6 - fGetFielderDef(2))
        Else
            sChance = sChance + fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1))
        End If
        Return sChance
    End Function

    ''' <summary>
    ''' An out here shows the chart, calls PutOutLead and refreshes the base animation before
    ''' returning True. Otherwise nothing is changed apart from ThisPBP.Result.
    ''' </summary>
    Public Function fUmpireLeadOut() As Boolean
        Dim sOut As Boolean = False
        glGame(glData.RTSGame).ThisPBP.Result = 6
        If glGame(glData.RTSGame).Dice.FielderDie > fUmpireLeadOutRating() Then
            ShowChartBook("Bunt", "LeadH", False, False)
            sOut = True
            PutOutLead()
            CopyBaseAnim(True)
        End If
        Return sOut
    End Function

    ''' <summary>
    ''' The runner's speed minus 3 plus the same fielder term as the batter check. For example,
    ''' speed 4 with fielder 2 at defence 3 gives 1 + 3 = 4.
    ''' </summary>
    Public Function fUmpireLeadOutRating() As Integer
        Dim sChance As Integer
        Dim sLead As Integer = glGame(glData.RTSGame).pitch.LeadRunner
        ' BuntHold3 keeps the runner on third in place, so the runner from first is always the one
        ' checked.
        If glGame(glData.RTSGame).pitch.BuntHold3 = True Then sLead = 1
        sChance = fGetRunner(sLead).Speed - 3
        If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2 Then
            sChance = sChance + (6 - fGetFielderDef(2))
        Else
            sChance = sChance + fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1))
        End If
        Return sChance
    End Function

    ''' <summary>
    ''' Double-play ending after a pop-out. The lead runner's result is set to his own base number
    ''' and the second out is recorded. Fielder 4 is credited for a runner from first, and fielder 6
    ''' for a runner from second or third.
    ''' </summary>
    Public Sub PutOutLead_DP()
        Dim sLead As Integer = glGame(glData.RTSGame).pitch.LeadRunner
        If glGame(glData.RTSGame).pitch.BuntHold3 = True Then sLead = 1
        Select Case sLead
            Case 1
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
            Case 2, 3
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
        End Select
        glGame(glData.RTSGame).ThisPBP.BaseResult(sLead) = sLead
        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
        CopyBaseAnim(True)
    End Sub

    ''' <summary>
    ''' Uses fGetLeadRunner, not pitch.LeadRunner. The runner is out at the next base:
    ''' BaseResult(lead) is lead + 1.
    ''' </summary>
    Public Sub PutOutLead()
        Dim sLead As Integer = fGetLeadRunner()
        If glGame(glData.RTSGame).pitch.BuntHold3 = True Then sLead = 1
        ' The credit is lead + 3, with two exceptions. Lead 1 is credited to fielder 6 and lead 3
        ' to fielder 2, so lead 2 goes to fielder 5.
        glGame(glData.RTSGame).ThisPBP.Fielder(2) = sLead + 3
        If sLead = 3 Then glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
        If sLead = 1 Then glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
        glGame(glData.RTSGame).ThisPBP.BaseResult(sLead) = sLead + 1
        ' When no handler has set the batter's result yet, the batter gets 5 and the other runners
        ' move up one base. Under BuntHold3 the runner on third is then held.
        If glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 0 Then
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            AdvanceRunnersChartBook(1)
            If glGame(glData.RTSGame).pitch.BuntHold3 Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 0
        End If
        glGame(glData.RTSGame).ThisPBP.Result = 6
        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
        CopyBaseAnim(True)
    End Sub

    ''' <summary>
    ''' The batter is out at first. The credit goes to fielder 4 when fielder 3 made the play and to
    ''' fielder 3 otherwise. sAdvance moves the runners up one base, and BuntHold3 keeps the runner
    ''' on third where he is.
    ''' </summary>
    Public Sub SACBatter(ByVal sAdvance As Boolean)
        If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Then
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
        Else
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
        End If
        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
        If sAdvance = True Then
            AdvanceRunnersChartBook(1)
            If glGame(glData.RTSGame).pitch.BuntHold3 Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 0
        End If
        glGame(glData.RTSGame).ThisPBP.Result = 6
        CopyBaseAnim(True)
    End Sub

    ''' <summary>
    ''' First pass: a chance above 5 gives a single and a chance below 1 gives a batter out, both
    ''' without a roll. Anything in between asks for re-roll 22 by the fielding team.
    ''' </summary>
    Public Sub Bunt_1BQ()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            Dim sChance As Integer = fUmpireBatterOutChance()
            If sChance > 5 Then
                ShowChartBook("Bunt", "1BSafe", False, False)
                ShowBuntUmp(False)
                Hit(1, 0)
                CopyBaseAnim(True)
            ElseIf sChance < 1 Then
                ShowChartBook("Bunt", "1BOut", False, False)
                ShowBuntUmp(False)
                SACBatter(False)
                If glSeasonOptions.RerollFielders = True Then glGame(glData.RTSGame).ThisPBP.Fielder(2) = glGame(glData.RTSGame).pitch.CoverFielder
                CopyBaseAnim(False)
            Else
                glGame(glData.RTSGame).pitch.NeedReRoll = 22
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                ShowChartBook("Bunt", "1B", False, False)
            End If
        End If
        ' On the later call, the fielder die is set again and compared through fUmpireBatterOut.
        ' An out is an out at first with the runners held. Otherwise the batter gets a single.
        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)
            If fUmpireBatterOut() = True Then
                ShowChartBook("Bunt", "1BH", False, False)
                SACBatter(False)
                If glSeasonOptions.RerollFielders = True Then glGame(glData.RTSGame).ThisPBP.Fielder(2) = glGame(glData.RTSGame).pitch.CoverFielder
                CopyBaseAnim(True)
            Else
                ShowChartBook("Bunt", "1BNH", False, False)
                Hit(1, 0)
                CopyBaseAnim(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A straight sacrifice: the batter is out and the runners move up. The cover fielder replaces
    ''' the credited fielder when fielders are re-rolled.
    ''' </summary>
    Public Sub Bunt_SAC()
        ShowChartBook("Bunt", "SAC", False, False)
        SACBatter(True)
        If glGame(glData.RTSGame).pitch.BuntHold3 = True Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 0
        If glSeasonOptions.RerollFielders = True Then glGame(glData.RTSGame).ThisPBP.Fielder(2) = glGame(glData.RTSGame).pitch.CoverFielder
        CopyBaseAnim(True)
    End Sub

    ''' <summary>
    ''' First pass: asks the fielding team for re-roll 2 and records which fielder may make the
    ''' error, on both the pitch and the play record.
    ''' </summary>
    Public Sub Bunt_SACE()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("Bunt", "SAC+E", False, False)
            glGame(glData.RTSGame).pitch.NeedReRoll = 2
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
            glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            ' pitch.err comes back from the re-roll. With an error the result is 11, the runners
            ' move up and the batter gets 5. Without one the play is a normal sacrifice.
            If glGame(glData.RTSGame).pitch.err = True Then
                ShowChartBook("General", "ErrorYes", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 11
                AdvanceRunnersChartBook(1)
                If glGame(glData.RTSGame).pitch.BuntHold3 = True Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 0
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                CopyBaseAnim(True)
            Else
                ShowChartBook("Bunt", "SAC+ENH", False, False)
                SACBatter(True)
                If glGame(glData.RTSGame).pitch.BuntHold3 = True Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 0
                If glSeasonOptions.RerollFielders = True Then glGame(glData.RTSGame).ThisPBP.Fielder(2) = glGame(glData.RTSGame).pitch.CoverFielder
                CopyBaseAnim(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Decided the same way as Bunt_1BQ, except that every out ending also moves the runners up
    ''' with SACBatter(True). Under BuntHold3 the runner on third holds on every ending.
    ''' </summary>
    Public Sub Bunt_SACH()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            Dim sChance As Integer = fUmpireBatterOutChance()
            If sChance > 5 Then
                ShowChartBook("Bunt", "SAC+HSafe", False, False)
                ShowBuntUmp(False)
                Hit(1, 0)
                If glGame(glData.RTSGame).pitch.BuntHold3 = True Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 0
                CopyBaseAnim(True)
            ElseIf sChance < 1 Then
                ShowChartBook("Bunt", "SAC+HOut", False, False)
                ShowBuntUmp(False)
                SACBatter(True)
                If glGame(glData.RTSGame).pitch.BuntHold3 = True Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 0
                If glSeasonOptions.RerollFielders = True Then glGame(glData.RTSGame).ThisPBP.Fielder(2) = glGame(glData.RTSGame).pitch.CoverFielder
                CopyBaseAnim(True)
            Else
                glGame(glData.RTSGame).pitch.NeedReRoll = 22
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                ShowChartBook("Bunt", "SAC+H", False, False)
            End If
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)
            If fUmpireBatterOut() = True Then
                ShowChartBook("Bunt", "1BH", False, False)
                SACBatter(True)
                If glGame(glData.RTSGame).pitch.BuntHold3 = True Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 0
                If glSeasonOptions.RerollFielders = True Then glGame(glData.RTSGame).ThisPBP.Fielder(2) = glGame(glData.RTSGame).pitch.CoverFielder
            Else
                ShowChartBook("Bunt", "1BNH", False, False)
                Hit(1, 0)
                If glGame(glData.RTSGame).pitch.BuntHold3 = True Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 0
            End If
            CopyBaseAnim(True)
        End If
    End Sub

    ''' <summary>
    ''' Error check as in Bunt_SACE. Without an error the batter is out and the runners stay. The
    ''' chart changes only with whether any base is occupied.
    ''' </summary>
    Public Sub Bunt_E()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("Bunt", "E", False, False)
            glGame(glData.RTSGame).pitch.NeedReRoll = 2
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
            glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).pitch.err = True Then
                ShowChartBook("Bunt", "EH", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 11
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                AdvanceRunnersChartBook(1)
                If glGame(glData.RTSGame).pitch.BuntHold3 = True Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 0
                CopyBaseAnim(True)
            Else
                If glGame(glData.RTSGame).Bases(3) + glGame(glData.RTSGame).Bases(1) + glGame(glData.RTSGame).Bases(2) = 0 Then
                    ShowChartBook("Bunt", "ENHS", False, False)
                Else
                    ShowChartBook("Bunt", "ENH", False, False)
                End If
                SACBatter(False)
                If glGame(glData.RTSGame).pitch.BuntHold3 = True Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 0
                If glSeasonOptions.RerollFielders = True Then glGame(glData.RTSGame).ThisPBP.Fielder(2) = glGame(glData.RTSGame).pitch.CoverFielder
                CopyBaseAnim(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' BuntLead marks the play as a throw for the lead runner. The lead runner's rating then picks
    ''' the ending: above 5 gives a sacrifice, 1 to 5 hands over to BuntLead with chart 2, and 0 or
    ''' less puts out the lead runner at once.
    ''' </summary>
    Public Sub Bunt_Lead()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            glGame(glData.RTSGame).pitch.BuntLead = True
            Dim sChance As Integer = fUmpireLeadOutRating()
            Select Case sChance
                Case Is > 5
                    ShowChartBook("Bunt", "Lead6", False, False)
                    SACBatter(True)
                    ShowBuntUmp(False)
                    If glGame(glData.RTSGame).pitch.BuntHold3 = True Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 0
                    If glSeasonOptions.RerollFielders = True Then glGame(glData.RTSGame).ThisPBP.Fielder(2) = glGame(glData.RTSGame).pitch.CoverFielder
                    CopyBaseAnim(True)
                Case Is > 0
                    ShowChartBook("Bunt", "Lead", False, False)
                    glGame(glData.RTSGame).pitch.ChartToShow = 2
                    BuntLead()
                Case Else
                    ShowChartBook("Bunt", "Lead0", False, False)
                    ShowBuntUmp(False)
                    PutOutLead()
            End Select
        End If
        ' On the later call, fUmpireLeadOut handles the out ending itself. If the runner is not
        ' out, the result is 18, everyone moves up and the batter gets 5.
        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If fUmpireLeadOut() = False Then
                ShowChartBook("Bunt", "LeadNH", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 18
                AdvanceRunnersChartBook(1)
                If glGame(glData.RTSGame).pitch.BuntHold3 = True Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 0
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            End If
            CopyBaseAnim(True)
        End If
    End Sub

    ''' <summary>
    ''' Error check as in Bunt_SACE. With an error the result is 11 and NoCol4SH is set. Without one
    ''' the lead runner is put out.
    ''' </summary>
    Public Sub Bunt_FCE()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("Bunt", "FC/E", False, False)
            glGame(glData.RTSGame).pitch.NeedReRoll = 2
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
            glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).pitch.err = True Then
                ShowChartBook("Bunt", "FC/EH", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 11
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                AdvanceRunnersChartBook(1)
                If glGame(glData.RTSGame).pitch.BuntHold3 = True Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 0
                glGame(glData.RTSGame).pitch.NoCol4SH = True
            Else
                ShowChartBook("Bunt", "FC/ENH", False, False)
                PutOutLead()
            End If
            CopyBaseAnim(True)
        End If
    End Sub

    ''' <summary>
    ''' The re-roll code is the lead runner's base plus 3, so a runner on second asks for 5. The
    ''' batting team rolls here.
    ''' </summary>
    Public Sub Bunt_Rundown()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("Bunt", "Rundown", False, False)
            glGame(glData.RTSGame).pitch.NeedReRoll = fGetLeadRunner() + 3
            glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Speed:PO:safe"
        End If
        ' A fielder die above the lead runner's speed means a pickoff at his base, credited to
        ' fielder 1. Otherwise the runners hold and the pitch counts as no action.
        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(fGetLeadRunner).Speed Then
                ShowChartBook("Bunt", "RundownH", False, False)
                PickOffOld(fGetLeadRunner)
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
                CopyBaseAnim(True)
            Else
                ShowChartBook("Bunt", "RundownNH", False, False)
                glGame(glData.RTSGame).pitch.HoldBase = True
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                glGame(glData.RTSGame).ThisPBP.Bunt = False
                NoActionPitch()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The batter's pop-out is recorded at once. The batting team then rolls re-roll 22, which
    ''' decides whether the lead runner is also doubled off. The result is 12 either way.
    ''' </summary>
    Public Sub Bunt_PODP()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("Bunt", "PO-DP", False, False)
            PopOut()
            glGame(glData.RTSGame).pitch.BuntLead = True
            glGame(glData.RTSGame).pitch.NeedReRoll = 22
            glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If fUmpireLeadOut() = True Then
                ShowChartBook("Bunt", "PO-DPH", False, False)
                PutOutLead_DP()
                glGame(glData.RTSGame).ThisPBP.Result = 12
            Else
                ShowChartBook("Bunt", "PO-DPNH", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 12
            End If
            CopyBaseAnim(True)
        End If
    End Sub

    ''' <summary>
    ''' First pass: the batting team rolls re-roll 24. The resolving block runs only after a single
    ''' re-roll, not a double one.
    ''' </summary>
    Public Sub Bunt_Miss()
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("Bunt", "Miss", False, False)
            glGame(glData.RTSGame).pitch.NeedReRoll = 24
            glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled = True And glGame(glData.RTSGame).pitch.HaveDoubleReRolled = False Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)
            ' A fielder die above the bunt rating means a missed pitch. If Balls2 is already set
            ' it is a strikeout; otherwise Balls2 is called and the bunt is dropped. A die at or
            ' below the rating sets up the 802 roll with StealBase 3 and Needed 17.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetBatterBunt() Then
                If glGame(glData.RTSGame).Balls2 = True Then
                    StrikeOut()
                    ShowChartBook("Bunt", "MissHK", False, False)
                    glGame(glData.RTSGame).Balls2 = False
                    glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
                    glGame(glData.RTSGame).ThisPBP.BFPBatter = True
                Else
                    ShowChartBook("Bunt", "MissH", False, False)
                    Balls2()
                    glGame(glData.RTSGame).ThisPBP.Bunt = False
                End If
            Else
                ShowChartBook("Bunt", "MissNH", False, False)
                glGame(glData.RTSGame).Balls2 = False
                ' Resets the reroll state and the bunt's dice so the 802 roll that follows starts
                ' fresh, with fielder 2 and the batting team rolling.
                glGame(glData.RTSGame).pitch.HaveReRolled = False
                glGame(glData.RTSGame).Steal.StealBase = 3
                glGame(glData.RTSGame).Needed = 17
                glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                ClearFieldTable()
                ClearDice()
                glGame(glData.RTSGame).pitch.NeedReRoll = 802
                glGame(glData.RTSGame).ThisPBP.Bunt = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resolves in one call, with no second pass. An even fielder die is a foul: a strikeout with
    ''' two strikes, otherwise a no-action pitch with the runners held. An odd die gives the batter
    ''' a single.
    ''' </summary>
    Public Sub Bunt_Foul()
        ShowChartBook("Bunt", "Foul", False, False)
        ClearDiceDisplay()
        SetFielderDie(False)
        glGame(glData.RTSGame).pitch.NeedReRoll = 0
        If glGame(glData.RTSGame).Dice.FielderDie Mod 2 = 0 Then
            If glGame(glData.RTSGame).Strike2 = True Then
                StrikeOut()
                ShowChartBook("Bunt", "Foul2K2", False, False)
                glGame(glData.RTSGame).Strike2 = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
                glGame(glData.RTSGame).ThisPBP.BFPBatter = True
                glGame(glData.RTSGame).Balls2 = False
                CopyBaseAnim(False)
            Else
                ShowChartBook("Bunt", "FoulE", False, False)
                glGame(glData.RTSGame).pitch.HoldBase = True
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                glGame(glData.RTSGame).ThisPBP.Bunt = False
                NoActionPitch()
            End If
        Else
            ShowChartBook("Bunt", "FoulO", False, False)
            Hit(1, 0)
            If glGame(glData.RTSGame).pitch.BuntHold3 = True Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 0
        End If
        CopyBaseAnim(True)
    End Sub

End Module
