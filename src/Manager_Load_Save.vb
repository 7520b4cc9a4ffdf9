''' <summary>
''' Saves and restores one team's manager data as a binary .mgr file under the current season
''' folder. The file is named from glYear, the team's year and its trimmed name, and the team's
''' lineup is kept in a separate _LU.xml file. SaveManager_V4 gathers the team profile and its
''' players' profiles into a c_Manager. LoadManager_V4 reads one back and puts each profile onto the
''' matching player by UIDS.
''' </summary>
Module Manager_Load_Save
    Public Sub SaveManager_V4(ByVal iT As Integer)
        CreateDir(glUserPath & "seasons\" & glYear & "\SavedLU\")
        CreateDir(glUserPath & "seasons\" & glYear & "\Managers\")
        Dim g As New c_Manager
        
        With glTeamsDB(iT)
            g.Team = .Profile
            
            ' Index 0 of both player lists is skipped. UIDS is copied onto every player's profile,
            ' not only this team's, so each saved profile carries the identifier that
            ' LoadManager_V4 matches on.
            For i = 1 To glBattersDB.Count - 1
                glBattersDB(i).Profile.UIDS = glBattersDB(i).UIDS
                If glBattersDB(i).Team = iT Then g.Batter.Add(glBattersDB(i).Profile)
            Next
            For i = 1 To glPitchersDB.Count - 1
                glPitchersDB(i).Profile.UIDS = glPitchersDB(i).UIDS
                If glPitchersDB(i).Team = iT Then g.Pitcher.Add(glPitchersDB(i).Profile)
            Next

            ' Check for and load latest Lineup XML
            Dim sf As String = glUserPath & "seasons\" & glYear & "\SavedLU\" & Format(.Year) & "_" & Trim(.Name) & "_LU.xml"
            If System.IO.File.Exists(sf) = True Then
                LSXml(g.LU, sf, True)
            End If

            ' The lineup read above, if there is one, is stored inside the binary file together
            ' with the profiles.
            LSBinary(g, glUserPath & "seasons\" & glYear & "\Managers\" & glYear & "_" & Format(.Year) & "_" & Trim(.Name) & ".mgr")
        End With
    End Sub
    
    Public Sub LoadManager_V4(ByVal iT As Integer)
        CreateDir(glUserPath & "seasons\" & glYear & "\SavedLU\")
        CreateDir(glUserPath & "seasons\" & glYear & "\Managers\")
        Dim Manager As New c_Manager
        
        With glTeamsDB(iT)

            Dim ss As String = glUserPath & "seasons\" & glYear & "\Managers\" & glYear & "_" & Format(.Year) & "_" & Trim(.Name) & ".mgr"
            ' With no saved file nothing is loaded, and the team's current profiles stay as they
            ' are.
            If Not System.IO.File.Exists(ss) Then
                Exit Sub
            End If

            LSBinary(Manager, glUserPath & "seasons\" & glYear & "\Managers\" & glYear & "_" & Format(.Year) & "_" & Trim(.Name) & ".mgr", True)
    
            Dim sf As String = glUserPath & "seasons\" & glYear & "\SavedLU\" & Format(.Year) & "_" & Trim(.Name) & "_LU.xml"
    
            LSXml(Manager.LU, sf, False)
        End With

        glTeamsDB(iT).Profile = Manager.Team
        
        ' Each saved batter goes to the first batter of team iT with the same UIDS. Saved entries
        ' with no match are dropped, and players not in the file keep their profiles. Pitchers
        ' below follow the same rule.
        For i = 0 To Manager.Batter.Count - 1
            For ib = 1 To glBattersDB.Count - 1
                If glBattersDB(ib).Team = iT Then
                    If glBattersDB(ib).UIDS = Manager.Batter(i).UIDS Then
                        glBattersDB(ib).Profile = Manager.Batter(i)
                        Exit For
                    End If
                End If
            Next
        Next
        
        For i = 0 To Manager.Pitcher.Count - 1
            For ip = 1 To glPitchersDB.Count - 1
                If glPitchersDB(ip).Team = iT Then
                    If glPitchersDB(ip).UIDS = Manager.Pitcher(i).UIDS Then
                        glPitchersDB(ip).Profile = Manager.Pitcher(i)
                        Exit For
                    End If
                End If
            Next
        Next
    End Sub
End Module
