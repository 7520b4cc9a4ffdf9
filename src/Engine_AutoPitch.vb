''' <summary>
''' Plays out pitches that the game resolves without the user, chosen by the AutoPitch code on the
''' current game. Auto_Pitch dispatches codes 1 and 2 to forced strikeouts and codes 100 to 102 to
''' scripted rare plays, then always calls PitchControl(False). The rare plays are called again
''' after each re-roll and move through their stages by checking the HaveReRolled and
''' HaveDoubleReRolled flags. Every path that completes a play resets AutoPitch to 0, which ends the
''' sequence.
''' </summary>
Module Engine_AutoPitch
    Public Sub Auto_Pitch()
        Select Case glGame(glData.RTSGame).AutoPitch
            Case 1, 2 : AutoStrike()
            Case 100 : AutoPitch_RareBE4()
            Case 101 : AutoPitch_RareBE8()
            Case 102 : AutoPitch_RareBE10()
        End Select
        PitchControl(False)
    End Sub

    Public Sub AutoStrike()
        ' Counting down makes code 2 give two strikeouts on successive calls (2 to 1, then 1 to
        ' 0).
        glGame(glData.RTSGame).AutoPitch -= 1
        StrikeOut()
        ShowChartBook("RarePlay111", "InZone", False, False)
    End Sub

    Public Sub AutoPitch_RareBE10()
        ' First stage: asks the fielding team (1 - Bat) to re-roll, with fielder 1 marked as the
        ' possible error fielder.
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay000", "101S", False, False)
            With glGame(glData.RTSGame)
                .ThisPBP.Column = 7
                .pitch.NeedReRoll = 2
                .pitch.ErrorFielder = 1
                .pitch.ReRollTeam = 1 - .Bat
                .ThisPBP.ErrorFielder = .pitch.ErrorFielder
                .ReRollString_New = "Error:Error:PO?"
                .ThisPBP.Fielder(1) = 1
            End With
        End If
        ' Second stage, after one re-roll: an error ends the play as result 11 without advancing
        ' the batter; otherwise a further re-roll (code 99) decides a hold or a pickoff.
        If (glGame(glData.RTSGame).pitch.HaveReRolled = True And glGame(glData.RTSGame).pitch.HaveDoubleReRolled = False) Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).pitch.err = True Then
                ShowChartBook("RarePlay000", "101E", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 11 : glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False : glGame(glData.RTSGame).ThisPBP.ForwardBatter = False : glGame(glData.RTSGame).AutoPitch = 0
            Else
                ShowChartBook("RarePlay000", "101NE", False, False)
                glGame(glData.RTSGame).pitch.NeedReRoll = 99
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                glGame(glData.RTSGame).ReRollString_New = "Hold:Safe:PO"
            End If
        End If
        If glGame(glData.RTSGame).pitch.HaveDoubleReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)
            ' Third stage: a fielder die above the pitcher's hold value means no action; an equal
            ' or lower die leads to a pickoff at first base.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetPitcherHold() Then
                ShowChartBook("RarePlay000", "101H", False, False)
                NoActionPitch() : glGame(glData.RTSGame).ThisPBP.BFPBatter = False : glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
            Else
                ShowChartBook("RarePlay000", "101NH", False, False)
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1 : Pickoff(1)
            End If
            glGame(glData.RTSGame).AutoPitch = 0
        End If
    End Sub

    Public Sub AutoPitch_RareBE4()
        ' First call only requests a re-roll by the fielding team; the next call, after
        ' HaveReRolled is set, settles the steal.
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay000", "041S", False, False)
            With glGame(glData.RTSGame)
                .pitch.NeedReRoll = 4
                .pitch.ReRollTeam = 1 - .Bat
                .ReRollString_New = "Speed:CS:SB"
            End With
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            ' A die strictly above the runner's speed is caught stealing, e.g. die 5 against speed
            ' 4; a tie lets the steal succeed.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(1).Speed Then
                ShowChartBook("RarePlay000", "041SH", False, False)
                CaughtStealing(1)
            Else
                ShowChartBook("RarePlay000", "041SNH", False, False) : Steal(1)
            End If
            glGame(glData.RTSGame).AutoPitch = 0
        End If
    End Sub

    Public Sub AutoPitch_RareBE8()
        ' Resolves at once with no re-roll: a hit, then the base animation is copied and the code
        ' is cleared.
        ShowChartBook("RarePlay000", "082Hit", False, False)
        Hit(1, 0)
        CopyBaseAnim(True)
        glGame(glData.RTSGame).AutoPitch = 0
    End Sub

End Module
