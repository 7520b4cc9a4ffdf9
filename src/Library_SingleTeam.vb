''' <summary>
''' Packages teams from the loaded databases into c_SingleTeam objects and saves each with LSBinary
''' as a .rst file in the user's Teams folder. Each export rebuilds the shared global glST, calls
''' SetRealTotals first, then copies the team record, the park it points to, and the batters and
''' pitchers whose Team field equals that team's index.
''' </summary>
Module Library_SingleTeam
    Public Sub ExportSingleTeam()
        Dim dbw As Integer

        glST = New c_SingleTeam

        SetRealTotals()
        glST.Team = glTeamsDB(1)
        glST.Park = glParkDB(glTeamsDB(1).Park)

        ' Both database loops run from 1 to Count - 1, so entry 0 is never exported.
        For dbw = 1 To glBattersDB.Count - 1
            If glBattersDB(dbw).Team = 1 Then
                glST.Batter.Add(glBattersDB(dbw))
            End If
        Next
        For dbw = 1 To glPitchersDB.Count - 1
            If glPitchersDB(dbw).Team = 1 Then
                glST.Pitcher.Add(glPitchersDB(dbw))
            End If
        Next

        LSBinary(glST, glUserPath & "Teams\" & glTeamsDB(1).Name & ".rst", False)
    End Sub
    Public Sub ExportAllTeams()
        Dim t As Integer
        Dim dbw As Integer
        Dim fn As String

        For t = 1 To glTeamsDB.Count - 1
            glST = New c_SingleTeam

            SetRealTotals()
            glST.Team = glTeamsDB(t)
            glST.Park = glParkDB(glTeamsDB(t).Park)

            For dbw = 1 To glBattersDB.Count - 1
                If glBattersDB(dbw).Team = t Then
                    glST.Batter.Add(glBattersDB(dbw))
                End If
            Next
            For dbw = 1 To glPitchersDB.Count - 1
                If glPitchersDB(dbw).Team = t Then
                    glST.Pitcher.Add(glPitchersDB(dbw))
                End If
            Next

            ' Prefixing the Year keeps teams that share a name in different seasons in separate
            ' files, unlike ExportSingleTeam, which uses the name alone.
            fn = glTeamsDB(t).Year & "_" & glTeamsDB(t).Name
            LSBinary(glST, glUserPath & "Teams\" & fn & ".rst", False)
        Next
    End Sub
End Module
