''' <summary>
''' Picks a side's starting pitcher from the stored lineup record, falling back to SetAIPitchers
''' when the game number is negative or no roster pitcher matches the recorded starter.
''' </summary>
Module Game_SetLineups
    Sub GetRLUPitcher(sT As Integer)
        If glScheduleDB(glGA(glData.RTSGame).id).Game_No < 0 Then
            Call SetAIPitchers()
        Else

            Dim P, SID As Integer
            ' Each game has two consecutive lineup records, one per side: game 3, side 1 gives SID
            ' = 1 + 4 + 1 = 6.
            SID = 1 + (glGA(glData.RTSGame).id - 1) * 2 + sT

            For P = 1 To glGame(glData.RTSGame).glTeam(sT).PitchRoster.Count - 1
                If glGame(glData.RTSGame).glTeam(sT).PitchRoster(P).id = Val(glRLUDB(SID).StartP) Then
                    glGame(glData.RTSGame).Starters.Pitcher(sT) = P : Exit For
                End If
            Next

            If glGame(glData.RTSGame).Starters.Pitcher(sT) = 0 Then
                Debug.Print(glTeamsDB(glScheduleDB(glGA(glData.RTSGame).id).Team(sT)).Name + "-" + CStr(glScheduleDB(glGA(glData.RTSGame).id).Day) + CStr(glScheduleDB(glGA(glData.RTSGame).id).Month))

                Call SetAIPitchers()
            End If
        End If
    End Sub

End Module
