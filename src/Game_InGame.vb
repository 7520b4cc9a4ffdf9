''' <summary>
''' Credits a double play to the fielding side, the team opposite Bat. Each distinct position among
''' the play's first five fielders counts once, guarded by a nine-flag string. It counts for the
''' player stationed there, by position and in total, and for the team's per-position row; the team
''' total rises once per play.
''' </summary>
Module Game_InGame
    Public Sub PutFielderDP()
        Dim ThisTeam, x, xF, xFP As Integer
        Dim AlreadyIn As String = "000000000"
        For x = 1 To 5
            If glGame.Item(glData.RTSGame).ThisPBP.Fielder(x) > 0 Then
                If Mid(AlreadyIn, glGame.Item(glData.RTSGame).ThisPBP.Fielder(x), 1) = "0" Then
                    Mid$(AlreadyIn, glGame.Item(glData.RTSGame).ThisPBP.Fielder(x), 1) = "1"
                    ThisTeam = 1 - glGame.Item(glData.RTSGame).Bat
                    xF = glGame.Item(glData.RTSGame).ThisPBP.Fielder(x)
                    xFP = glGame.Item(glData.RTSGame).Team(ThisTeam).Field(xF)
                    glGA.Item(glData.RTSGame).Team(ThisTeam).BatStats(xFP).Field.DP(xF) += 1
                    glGA.Item(glData.RTSGame).Team(ThisTeam).BatStats(xFP).Field.DP(0) += 1
                    glGA.Item(glData.RTSGame).Team(ThisTeam).BatStats(0).Field.DP(xF) += 1
                End If
            End If
        Next
        glGA.Item(glData.RTSGame).Team(ThisTeam).BatStats(0).Field.DP(0) += 1
    End Sub
End Module
