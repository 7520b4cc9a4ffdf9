' Saves and loads an encyclopedia as a set of binary files, one per global collection. The files
' live in a folder named after the trimmed encyclopedia name under the user's encyclopedia
' directory. The encyclopedia user options are kept separately as XML. LSBinary handles both
' directions: the save routines pass False and the load routine passes True, each with the same
' file name per collection. A wait cursor covers the full save and the full load.
Imports System.IO
Imports System.Windows.Input

Module Enc_LoadSave

    ''' <summary>
    ''' Writes only the glEncyclopedia file and leaves every other collection file as it is.
    ''' </summary>
    Public Sub SaveEncOptions()
        Dim sv As String
        sv = glUserPath & "encyclopedia\" & Trim(glData.Encname) & "\"
        ' Creating the folder first lets a new encyclopedia name be saved.
        If Not Directory.Exists(sv) Then CreateDir(sv)
        LSBinary(glEncyclopedia, sv & "Encyclopedia.re4", False)
    End Sub
    Public Sub SaveEnc()

        Mouse.OverrideCursor = Cursors.Wait
        Dim sv As String
        sv = glUserPath & "encyclopedia\" & Trim(glData.Encname) & "\"
        If Not Directory.Exists(sv) Then CreateDir(sv)
        LSBinary(glEncyclopedia, sv & "Encyclopedia.re4", False)
        LSBinary(glEncFranchise, sv & "Franchise.re4", False)
        LSBinary(glEncTeams, sv & "Teams.re4", False)
        LSBinary(glEncUID, sv & "UID.re4", False)
        ' glEncManager goes to Mgr.re4 while glEncStatsM goes to Manager.re4. These pairings must
        ' match those in LoadEncyclopedia, or the collections would be read from the wrong files.
        LSBinary(glEncManager, sv & "Mgr.re4", False)

        LSBinary(glEncStatsM, sv & "Manager.re4", False)

        LSBinary(glEncStatsP_B, sv & "Player_B.re4", False)
        LSBinary(glEncStatsPT_B, sv & "Player_BT.re4", False)
        LSBinary(glEncStatsPY_B, sv & "Player_BY.re4", False)
        LSBinary(glEncStatsT_B, sv & "Team_B.re4", False)


        LSBinary(glEncParks, sv & "Parks.re4", False)

        LSBinary(glEncPlayerSort, sv & "PlayerSort.re4", False)

        LSBinary(glEncStatsP_P, sv & "Player_P.re4", False)
        LSBinary(glEncStatsPT_P, sv & "Player_PT.re4", False)
        LSBinary(glEncStatsPY_P, sv & "Player_PY.re4", False)
        LSBinary(glEncStatsT_P, sv & "Team_P.re4", False)

        LSBinary(glEncStatsP_F, sv & "Player_F.re4", False)
        LSBinary(glEncStatsPT_F, sv & "Player_FT.re4", False)
        LSBinary(glEncStatsPY_F, sv & "Player_FY.re4", False)

        LSBinary(glEncGames, sv & "Games.re4", False)
        LSBinary(glEncHitStreaks, sv & "HitStreaks.re4", False)
        LSBinary(glEncHighlights, sv & "Highlights.re4", False)
        LSBinary(glEncAwards, sv & "Awards.re4", False)
        Mouse.OverrideCursor = Nothing
    End Sub

    ''' <summary>
    ''' Unlike the save routines, this does not create the folder, so the files are expected to
    ''' already exist.
    ''' </summary>
    Public Sub LoadEncyclopedia()
        Mouse.OverrideCursor = Cursors.Wait
        Dim sv As String
        sv = glUserPath & "encyclopedia\" & Trim(glData.Encname) & "\"

        LSBinary(glEncyclopedia, sv & "Encyclopedia.re4", True)
        LSBinary(glEncFranchise, sv & "Franchise.re4", True)
        LSBinary(glEncTeams, sv & "Teams.re4", True)
        LSBinary(glEncUID, sv & "UID.re4", True)
        LSBinary(glEncManager, sv & "Mgr.re4", True)

        LSBinary(glEncStatsM, sv & "Manager.re4", True)

        LSBinary(glEncStatsP_B, sv & "Player_B.re4", True)
        LSBinary(glEncStatsPT_B, sv & "Player_BT.re4", True)
        LSBinary(glEncStatsPY_B, sv & "Player_BY.re4", True)
        LSBinary(glEncStatsT_B, sv & "Team_B.re4", True)

        LSBinary(glEncParks, sv & "Parks.re4", True)

        ' Prints each loaded park's two names and its city to the debug output without changing
        ' the data.
        For i As Integer = 0 To glEncParks.Count - 1
            Debug.Print(glEncParks(i).PName(0) & "," & glEncParks(i).PName(1) & "," & glEncParks(i).City)
        Next

        LSBinary(glEncPlayerSort, sv & "PlayerSort.re4", True)

        LSBinary(glEncStatsP_P, sv & "Player_P.re4", True)
        LSBinary(glEncStatsPT_P, sv & "Player_PT.re4", True)
        LSBinary(glEncStatsPY_P, sv & "Player_PY.re4", True)
        LSBinary(glEncStatsT_P, sv & "Team_P.re4", True)

        LSBinary(glEncStatsP_F, sv & "Player_F.re4", True)
        LSBinary(glEncStatsPT_F, sv & "Player_FT.re4", True)
        LSBinary(glEncStatsPY_F, sv & "Player_FY.re4", True)

        LSBinary(glEncGames, sv & "Games.re4", True)
        LSBinary(glEncHighlights, sv & "Highlights.re4", True)
        LSBinary(glEncHitStreaks, sv & "HitStreaks.re4", True)
        LSBinary(glEncAwards, sv & "Awards.re4", True)

        Mouse.OverrideCursor = Nothing
    End Sub

    ''' <summary>
    ''' If EncUserOptions.xml is missing, the current options are written and read back so that the
    ''' file exists afterwards. Any failure replaces the options with a new c_EncUserOptions and
    ''' overwrites the file with it.
    ''' </summary>
    Public Sub LoadEncUserOptions()
        Dim defName As String = glUserPath & "Data\EncUserOptions.xml"
        Try
            If My.Computer.FileSystem.FileExists(defName) Then
                DeSerializeXml(glEncUserOptions, defName)
            Else
                SerializeXml(glEncUserOptions, defName)
                DeSerializeXml(glEncUserOptions, defName)
            End If
        Catch
            glEncUserOptions = New c_EncUserOptions
            SerializeXml(glEncUserOptions, defName)
        End Try

    End Sub

    ''' <summary>
    ''' Overwrites EncUserOptions.xml with the current glEncUserOptions.
    ''' </summary>
    Public Sub SaveEncUserOptions()
        Dim defName As String
        defName = glUserPath & "Data\EncUserOptions.xml"
        SerializeXml(glEncUserOptions, defName)
    End Sub

End Module
