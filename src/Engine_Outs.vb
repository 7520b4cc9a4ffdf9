''' <summary>
''' Settles two standard play results, a ground-ball out and a fielding error. Each shows its chart
''' entry first, then writes the result into the current game's play record and pitch state for
''' later steps to read.
''' </summary>
Module Engine_Outs
    Public Sub StandardGO(Optional NoChange As Boolean = False, Optional Ump As Boolean = False)
        If Ump Then
            ShowChartBook("General", "StandardGOUmp", False, False)
        Else
            ShowChartBook("General", "StandardGO", False, False)
        End If
        glGame(glData.RTSGame).ThisPBP.Result = Results_Constants.GB
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = Base_Constants.GBOut

        glGame(glData.RTSGame).ThisPBP.Fielder(2) = Fielder_Constants.GB
        ' A ground-ball code already in the first fielder slot turns the play into a double play,
        ' unless the caller passes NoChange.
        If glGame(glData.RTSGame).ThisPBP.Fielder(1) = Fielder_Constants.GB And Not NoChange Then
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = Fielder_Constants.DP
        End If
        glGame(glData.RTSGame).ThisPBP.Out(2) = 1  ' This is not right...There could be two outs here.

        ' Runners are moved only when fewer than two outs were on the board before this out.
        If glGame(glData.RTSGame).Outs < 2 Then AdvanceRunnersChartBook(1)
        CopyBaseAnim(False)
    End Sub
    Public Sub StandardError(Optional Small6 As Boolean = False)  'Diamond form
        ShowChartBook("General", "ErrorStandard", False, False)
        ErrorThrow(False)
        glGame(glData.RTSGame).pitch.NeedReRoll = Re_RollConstant.ReRollError
        If Small6 Then glGame(glData.RTSGame).pitch.NeedReRoll = 402
        ' The re-roll goes to the fielding side, the team not at bat. The erring fielder comes
        ' from the first fielder slot and is copied into both the pitch and the play record.
        glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
        glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
    End Sub
End Module
