''' <summary>
''' Resolves rare plays for the current game, glGame(glData.RTSGame). RarePlay and SetRareRoll set
''' up a pending reroll: they give ReRollTeam to the other team (1 - Bat), show a chart page, and
''' leave marker values in NeedReRoll and Needed. Each reroll handler clears NeedReRoll first and
''' reuses any stored nonzero die, drawing from fGetInternetDie only when the stored value is 0. It
''' reports the dice through SetFinalDice, then hands on to ColumnResult, PitchControl or a foul
''' outcome. Column7 sends the three-character base string to one RP routine for each base state.
''' </summary>
Module Engine_RarePlay
    Public Sub RarePlay()
        ' 1 - Bat picks the other team index, e.g. Bat = 0 gives 1.
        glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        If glSeasonOptions.BPE Then
            ShowChartBook("Column3", "5862BP", False)
        Else
            ShowChartBook("Column3", "5862", False)
        End If
        glGame(glData.RTSGame).Needed = 7
        ' These values stay set after this routine returns; every reroll handler below sets
        ' NeedReRoll back to 0 as its first step.
        glGame(glData.RTSGame).pitch.NeedReRoll = 666
    End Sub
    Public Sub SetRareRoll()
        glGame(glData.RTSGame).pitch.HaveReRolled = False
        ' Forces column 7 for this play and clears HaveReRolled, so the rare roll starts from a
        ' fresh reroll state.
        glGame(glData.RTSGame).ThisPBP.Column = 7
        glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        glGame(glData.RTSGame).pitch.NeedReRoll = 999
        ShowChartBook("Column3", "RARE", False)
        glGame(glData.RTSGame).Needed = 40
    End Sub
    Public Sub RarePlayReroll()
        glGame(glData.RTSGame).pitch.NeedReRoll = 0
        ' A stored nonzero die is reused rather than redrawn, so a repeated call for the same play
        ' gives the same outcome.
        If glGame(glData.RTSGame).Dice.RarePlayRoll_Initial = 0 Then glGame(glData.RTSGame).Dice.RarePlayRoll_Initial = fGetInternetDie()
        SetFinalDice(glGame(glData.RTSGame).Dice.RarePlayRoll_Initial, 0, 0, 0)
        ' A 1 is a foul only when BPE or BPRAFT is on; without them it is treated like 3 and 5,
        ' which set up the rare roll. Any other value falls through to ColumnResult.
        Select Case glGame(glData.RTSGame).Dice.RarePlayRoll_Initial
            Case 1
                If glSeasonOptions.BPE Or glSeasonOptions.BPRAFT Then
                    ' The 2D6 foul chart needs both the season option and the park's D26 flag; if
                    ' either is off, the plain Foul chart is shown.
                    If glSeasonOptions.BP2D6 And glGame(glData.RTSGame).Park.D26 Then
                        ShowChartBook("BPE", "Foul2D6", False)
                    Else
                        ShowChartBook("BPE", "Foul", False)
                    End If

                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                    DisplayBallparkV4_New(3)
                    glGame(glData.RTSGame).pitch.NeedReRoll = 88888
                    glGame(glData.RTSGame).Needed = 21
                    PitchControl()
                Else

                    SetRareRoll()
                    PitchControl()
                End If
            Case 3, 5
                SetRareRoll()
                PitchControl()
            Case Else
                glGame(glData.RTSGame).pitch.HaveReRolled = False
                ColumnResult()
        End Select
    End Sub
    Public Sub RarePlayReroll2()
        glGame(glData.RTSGame).pitch.NeedReRoll = 0
        ' Each die is drawn only while its slot is 0, and slot 0 holds the sum, e.g. 4 and 3 give
        ' 7.
        If glGame(glData.RTSGame).Dice.RarePlayRoll(1) = 0 Then glGame(glData.RTSGame).Dice.RarePlayRoll(1) = fGetInternetDie()
        If glGame(glData.RTSGame).Dice.RarePlayRoll(2) = 0 Then glGame(glData.RTSGame).Dice.RarePlayRoll(2) = fGetInternetDie()
        glGame(glData.RTSGame).Dice.RarePlayRoll(0) = glGame(glData.RTSGame).Dice.RarePlayRoll(2) + glGame(glData.RTSGame).Dice.RarePlayRoll(1)
        SetFinalDice(glGame(glData.RTSGame).Dice.RarePlayRoll(1), glGame(glData.RTSGame).Dice.RarePlayRoll(2), 0, 0)

        glGame(glData.RTSGame).pitch.HaveReRolled = False
        glGame(glData.RTSGame).ThisPBP.Column = 7
        ' Both batter flags are set before ColumnResult runs, so ColumnResult sees them for this
        ' column 7 result.
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
        glGame(glData.RTSGame).ThisPBP.BFPBatter = True
        ColumnResult()
    End Sub
    Public Sub Rare_BPE_Reroll2D6()
        glGame(glData.RTSGame).pitch.NeedReRoll = 0
        ' Set to 1 if either die was drawn here rather than reused; SetFinalDice gets the outcome
        ' as its final Boolean argument.
        Dim bGetDice As Integer = 0
        If glGame(glData.RTSGame).Dice.Dice(4) = 0 Then
            bGetDice = 1
            glGame(glData.RTSGame).Dice.Dice(4) = fGetInternetDie()
        End If
        If glGame(glData.RTSGame).Dice.BPE2D6 = 0 Then
            bGetDice = 1
            glGame(glData.RTSGame).Dice.BPE2D6 = fGetInternetDie()
        End If

        SetFinalDice(glGame(glData.RTSGame).Dice.Dice(4), glGame(glData.RTSGame).Dice.BPE2D6, 0, 0, bGetDice = 1)
        ' Dice(4) is read as a tens digit and BPE2D6 as a units digit, e.g. 3 and 5 give 35. Above
        ' Park.FoulNew the play becomes NoActionPitch with both batter flags cleared; at or below
        ' it, it becomes FoulOut with both flags set.
        If glGame(glData.RTSGame).Dice.Dice(4) * 10 + glGame(glData.RTSGame).Dice.BPE2D6 > glGame(glData.RTSGame).Park.FoulNew Then
            HighlightBPE(4)
            ShowChartBook("BPE", "FoulH")
            NoActionPitch()
            glGame(glData.RTSGame).ThisPBP.BFPBatter = False
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
        Else
            HighlightBPE(3)
            ShowChartBook("BPE", "FoulNH")
            ' Dice values 1 and 2 both give fielder 2, and 3 to 6 map to the same number. Any
            ' other value leaves Fielder(1) as it was.
            Select Case glGame(glData.RTSGame).Dice.Dice(3)
                Case 1, 2
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                Case 3
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3
                Case 4
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4
                Case 5
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 5
                Case 6
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6
            End Select
            FoulOut()
            glGame(glData.RTSGame).ThisPBP.BFPBatter = True
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = True

        End If
        ' PitchControl runs after either branch, so the pitch always moves on.
        PitchControl()
    End Sub
    Public Sub Rare_BPE_Reroll()
        glGame(glData.RTSGame).pitch.NeedReRoll = 0
        ' Unlike the 2D6 version, this one compares the single FielderDie with Park.Foul.
        SetFielderDie(False)
        HighlightBPE(glGame(glData.RTSGame).Dice.FielderDie)
        If glGame(glData.RTSGame).Dice.FielderDie > glGame(glData.RTSGame).Park.Foul Then
            ShowChartBook("BPE", "FoulH")
            NoActionPitch()
            glGame(glData.RTSGame).ThisPBP.BFPBatter = False
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
        Else
            ShowChartBook("BPE", "FoulNH")
            Select Case glGame(glData.RTSGame).Dice.Dice(3)
                Case 1, 2
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                Case 3
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3
                Case 4
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4
                Case 5
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 5
                Case 6
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6
            End Select
            FoulOut()
            glGame(glData.RTSGame).ThisPBP.BFPBatter = True
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = True

        End If
        PitchControl()
    End Sub
    ''' <summary>
    ''' Each of the eight base strings calls its own RP routine; a string outside these eight runs
    ''' nothing.
    ''' </summary>
    Public Sub Column7()
        'bases 1-3 roll
        Select Case GetBaseString()
            Case "000"
                RP000()
            Case "100"
                RP100()
            Case "010"
                RP010()
            Case "001"
                RP001()
            Case "110"
                RP110()
            Case "101"
                RP101()
            Case "011"
                RP011()
            Case "111"
                RP111()
        End Select
    End Sub

End Module
