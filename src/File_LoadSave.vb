''' <summary>
''' Handles save, load and undo files for games in progress, along with option loading and one-off
''' data corrections. Game state lives in the shared arrays glGA and glGame. These are indexed by an
''' RTS slot, often glData.RTSGame. Every save writes a _GA file and a _Game file, named from the
''' season folder and the four-digit game id. SaveUndo keeps up to nine rotating per-at-bat
''' snapshots plus half-inning snapshots, LoadUndo picks one, LoadUndoFile consumes it, and
''' ClearUndo or KillGame wipe them. Fix2021Pitchers edits the in-memory pitcher, batter, UID,
''' conference and team tables in place, so it depends on those tables being loaded first.
''' </summary>
Module File_LoadSave
    ''' <summary>
    ''' Corrects specific records in the loaded pitcher, batter and UID tables, then sets 2021 DH
    ''' flags. Every loop starts at index 1, so entry 0 of each list is never touched. Each
    ''' correction matches on last name (sName) plus first name (cName), sometimes also on year,
    ''' raft flag or season code, so a record whose names differ in any way is left alone.
    ''' </summary>
    Public Sub Fix2021Pitchers()
        'Fix 2021 Database renames and such

        For p As Integer = 1 To glPitchersDB.Count - 1
            ' Rafted pitchers get per-player relief-bonus overrides of 0 or 9. Where a Relief = 8
            ' test is added, the bonus is cleared only when the pitcher has that relief rating.
            If glPitchersDB(p).bRaft = True Then

                If glPitchersDB(p).sName = "Feliz" Then
                    If glPitchersDB(p).cName = "Neftali" Then
                        With glPitchersDB(p)
                            .ReliefBonus = 9
                        End With
                    End If
                End If

                If glPitchersDB(p).sName = "Burnett" Then
                    If glPitchersDB(p).cName = "A.J." Then
                        With glPitchersDB(p)
                            ' Real_S and Real_T get the same value at index 8, then
                            ' FixSinglePitcherStats runs on the same index p, after both arrays
                            ' hold the new value.
                            .Stats.Real_S(8) = 459
                            .Stats.Real_T(8) = 459
                        End With
                        FixSinglePitcherStats(p)
                    End If
                End If

                If glPitchersDB(p).sName = "Martinez" Then
                    If glPitchersDB(p).cName = "Pedro" Then
                        If glPitchersDB(p).Relief = 8 Then
                            glPitchersDB(p).ReliefBonus = 0
                        End If
                    End If
                End If

                If glPitchersDB(p).sName = "Jenkins" Then
                    If glPitchersDB(p).cName = "Fergie" Then
                        If glPitchersDB(p).Relief = 8 Then
                            glPitchersDB(p).ReliefBonus = 0
                        End If
                    End If
                End If

                If glPitchersDB(p).sName = "Ford" Then
                    If glPitchersDB(p).cName = "Whitey" Then
                        glPitchersDB(p).ReliefBonus = 0
                    End If
                End If

                If glPitchersDB(p).sName = "Rivera" Then
                    If glPitchersDB(p).cName = "Mariano" Then
                        glPitchersDB(p).ReliefBonus = 9
                    End If
                End If

                If glPitchersDB(p).sName = "Eckersley" Then
                    If glPitchersDB(p).cName = "Dennis" Then
                        glPitchersDB(p).ReliefBonus = 9
                    End If
                End If

                If glPitchersDB(p).sName = "Diaz" Then
                    If glPitchersDB(p).cName = "Edwin" Then
                        glPitchersDB(p).ReliefBonus = 9
                    End If
                End If

                If glPitchersDB(p).sName = "Hough" Then
                    If glPitchersDB(p).cName = "Charlie" Then
                        glPitchersDB(p).ReliefBonus = 0
                    End If
                End If

                If glPitchersDB(p).sName = "Sasaki" Then
                    If glPitchersDB(p).cName = "Kazuhiro" Then
                        glPitchersDB(p).ReliefBonus = 9
                    End If
                End If

                If glPitchersDB(p).sName = "Key" Then
                    If glPitchersDB(p).cName = "Jimmy" Then
                        glPitchersDB(p).ReliefBonus = 0
                    End If
                End If

                If glPitchersDB(p).sName = "Henke" Then
                    If glPitchersDB(p).cName = "Tom" Then
                        glPitchersDB(p).ReliefBonus = 9
                    End If
                End If

            End If

            If glPitchersDB(p).cName = "Wandy" Then
                p = p
            End If

            ' Collapses a two-initial first name that has a space after the first period. "J. D."
            ' has ". " at positions 2-3 and "." at 5, so Left 2 gives "J." and Right(5-3) gives
            ' "D.", producing "J.D.".
            If glPitchersDB(p).Year = 2021 Or glPitchersDB(p).bRaft = True Then
                If Mid(glPitchersDB(p).cName, 2, 2) = ". " And Mid(glPitchersDB(p).cName, 5, 1) = "." Then
                    Dim sName As String = Left(glPitchersDB(p).cName, 2)
                    sName = sName & Right(glPitchersDB(p).cName, Len(glPitchersDB(p).cName) - 3)
                    glPitchersDB(p).cName = sName
                End If
            End If

            ' These corrections apply to every 2021 pitcher, rafted or not: BF is set to 2 for two
            ' pitchers and a third is handed to FixWebb.
            If glPitchersDB(p).Year = 2021 Then

                If glPitchersDB(p).sName = "Jackson" Then
                    If glPitchersDB(p).cName = "Jay" Then
                        glPitchersDB(p).BF = 2
                    End If
                End If

                If glPitchersDB(p).sName = "Sanchez" Then
                    If glPitchersDB(p).cName = "Cristopher" Then
                        glPitchersDB(p).BF = 2
                    End If
                End If

                If glPitchersDB(p).sName = "Webb" Then
                    If glPitchersDB(p).cName = "Logan" Then
                        FixWebb()
                    End If
                End If

            End If

            ' Runs after the period collapse above, so "J.D." no longer has a space at position 2
            ' and stays as it is. A name like "J D" becomes "J" plus Right(3-2) = "D", giving
            ' "JD".
            If glPitchersDB(p).bRaft = True Then
                If glPitchersDB(p).sName = "Putz" Then
                    p = p
                End If
                'Fix Raft Middle Initials
                If Mid(glPitchersDB(p).cName, 2, 1) = " " Then
                    Dim sName As String = Left(glPitchersDB(p).cName, 1)
                    sName = sName & Right(glPitchersDB(p).cName, Len(glPitchersDB(p).cName) - 2)
                    glPitchersDB(p).cName = sName
                End If

            End If

        Next

        ' Batter corrections follow the same pattern as the pitcher loop, but rafted batters are
        ' identified by SeasonCode = "RAFT" rather than a flag.
        For b As Integer = 1 To glBattersDB.Count - 1

            If glBattersDB(b).cName = "Wandy" Then
                b = b
            End If

            ' Rewrites several cells of one 1951 batter's result tables, editing Matrix, Matrix1,
            ' MatrixRL and MatrixBP together for the same cells.
            If glBattersDB(b).cName = "Mike" Then
                If glBattersDB(b).sName = "Goliat" Then
                    If glBattersDB(b).Year = 1951 Then
                        With glBattersDB(b)
                            .Matrix1(2, 1) = "^"
                            .Matrix(1, 2) = 21
                            .Matrix1(1, 2) = ""
                            .Matrix(2, 6) = 8
                            .MatrixRL(2, 6) = 0
                            .Matrix(6, 6) = 9
                            .MatrixRL(6, 6) = 0
                            .MatrixBP(2, 6) = 1
                        End With
                    End If
                End If
            End If

            If glBattersDB(b).cName = "Jay" Then
                If glBattersDB(b).sName = "Buhner" Then
                    If glBattersDB(b).SeasonCode = "RAFT" Then
                        With glBattersDB(b)
                            ' FError and FError_Base are always set to the same value, and the Def
                            ' change is mirrored in both Stats.RealF_T and Stats.RealF_S at row 1
                            ' for that position.
                            .Fielding(7).Arm = 3
                            .Fielding(7).FError = 46
                            .Fielding(7).FError_Base = 46
                            .Fielding(8).FError = 11
                            .Fielding(8).FError_Base = 11
                            .Fielding(7).Def = 2
                            .Stats.RealF_T(1, 7) = 2
                            .Stats.RealF_S(1, 7) = 2
                        End With
                    End If
                End If
            End If

            If glBattersDB(b).cName = "Carl" Then
                If glBattersDB(b).sName = "Yastrzemski" Then
                    If glBattersDB(b).SeasonCode = "RAFT" Then
                        With glBattersDB(b)
                            .Fielding(9).Arm = 2
                            .Fielding(9).FError = 65
                            .Fielding(9).FError_Base = 65
                            .Fielding(9).Def = 2
                            .Stats.RealF_T(1, 9) = 1
                            .Stats.RealF_S(1, 9) = 1
                        End With
                    End If
                End If
            End If

            If glBattersDB(b).cName = "Shoeless Joe" Then
                If glBattersDB(b).sName = "Jackson" Then
                    If glBattersDB(b).SeasonCode = "RAFT" Then
                        ' Shortens one rafted batter's first name; the suffix renames below change
                        ' last names instead.
                        glBattersDB(b).cName = "Joe"
                    End If
                End If
            End If

            If glBattersDB(b).cName = "Cal" Then
                If glBattersDB(b).sName = "Ripken" Then
                    If glBattersDB(b).SeasonCode = "RAFT" Then
                        glBattersDB(b).sName = "Ripken Jr."
                    End If
                End If
            End If

            If glBattersDB(b).cName = "Ken" Then
                ' Team > 0 is checked before indexing glTeamsDB, so a batter with no team is
                ' skipped. The team's short name then chooses between the "Jr." and "Sr." suffix
                ' for two batters who share a name.
                If glBattersDB(b).Team > 0 Then
                    If glTeamsDB(glBattersDB(b).Team).sName = "SEA" Then
                        If glBattersDB(b).sName = "Griffey" Then
                            If glBattersDB(b).SeasonCode = "RAFT" Then
                                glBattersDB(b).sName = "Griffey Jr."
                            End If
                        End If
                    End If
                End If
            End If

            If glBattersDB(b).cName = "Ken" Then
                If glBattersDB(b).Team > 0 Then
                    If glTeamsDB(glBattersDB(b).Team).sName = "CIN" Then
                        If glBattersDB(b).sName = "Griffey" Then
                            If glBattersDB(b).SeasonCode = "RAFT" Then
                                glBattersDB(b).sName = "Griffey Sr."
                            End If
                        End If
                    End If
                End If
            End If

            ' Applies the same period collapse as for pitchers to 2021 or rafted batters. The
            ' space collapse is limited to rafted batters and runs afterward.
            If glBattersDB(b).Year = 2021 Or glBattersDB(b).SeasonCode = "RAFT" Then
                If glBattersDB(b).sName = "Putz" Then
                    b = b
                End If

                If Mid(glBattersDB(b).cName, 2, 2) = ". " And Mid(glBattersDB(b).cName, 5, 1) = "." Then
                    Dim sName As String = Left(glBattersDB(b).cName, 2)
                    sName = sName & Right(glBattersDB(b).cName, Len(glBattersDB(b).cName) - 3)
                    glBattersDB(b).cName = sName
                End If

                If glBattersDB(b).SeasonCode = "RAFT" Then
                    'Fix Raft Middle Initials
                    If Mid(glBattersDB(b).cName, 2, 1) = " " Then
                        Dim sName As String = Left(glBattersDB(b).cName, 1)
                        sName = sName & Right(glBattersDB(b).cName, Len(glBattersDB(b).cName) - 2)
                        glBattersDB(b).cName = sName
                    End If
                End If

            End If

        Next

        ' 2021 UID records get one first-name rename and the period collapse described for
        ' pitchers; other years are untouched.
        For u As Integer = 1 To glUIDDB.Count - 1
            If glUIDDB(u).Year = 2021 Then
                If glUIDDB(u).cName = "Enrique" Then
                    If glUIDDB(u).sName = "Hernandez" Then
                        glUIDDB(u).cName = "Kike"
                    End If
                End If
                'Fix Raft Middle Initials
                If Mid(glUIDDB(u).cName, 2, 2) = ". " And Mid(glUIDDB(u).cName, 5, 1) = "." Then
                    Dim sName As String = Left(glUIDDB(u).cName, 2)
                    sName = sName & Right(glUIDDB(u).cName, Len(glUIDDB(u).cName) - 3)
                    glUIDDB(u).cName = sName
                End If
                'Fix Raft Middle Initials
                If Mid(glUIDDB(u).cName, 2, 2) = ". " And Mid(glUIDDB(u).cName, 5, 1) = "." Then
                    Dim sName As String = Left(glUIDDB(u).cName, 2)
                    sName = sName & Right(glUIDDB(u).cName, Len(glUIDDB(u).cName) - 3)
                    glUIDDB(u).cName = sName
                End If
            End If
        Next

        'DH 2021
        '2020 is a Setup Year (No DH)
        '2021 Standardize AL=1, NL=0 on 2021 Teams
        If glYear = "2021" Then
            glConfDB(2).DH = 0
        End If

        ' Teams marked ManualDH, or not from 2021, keep their DH setting. Otherwise conference 2
        ' teams lose the DH. When the season DH option equals 1, the listed team names also lose
        ' it, whatever their conference.
        For t As Integer = 1 To glTeamsDB.Count - 1
            With glTeamsDB(t)
                If .ManualDH = True Then Continue For
                If .Year <> 2021 Then Continue For
                If .Conf = 2 Then .DH = 0
                If glSeasonOptions.DH = 1 Then
                    Select Case .Name
                        Case "Arizona", "Atlanta", "Chicago (N)", "Cincinnati", "Colorado", "Miami", "Los Angeles (N)", "Milwaukee", _
                            "New York (N)", "Philadelphia", "Pittsburgh", "San Diego", "San Francisco", "St Louis", "Washington"
                            .DH = 0
                    End Select
                End If
            End With

        Next

    End Sub

    ''' <summary>
    ''' Fills glUserOptions from the first source found: first the user-path XML, then an older copy
    ''' under My Documents. If neither exists, the current in-memory object is written to the user
    ''' path and read back.
    ''' </summary>
    Public Sub LoadUserOptions()
        ' Load up Options
        'ok, I have to have options.... where do I put them????

        Dim fCnt As Integer = 0
        Dim sPath As String = glUserPath & "Data\UserOptions.xml"
        ' fCnt records the last stage reached, so the failure messages below can report where
        ' loading stopped.
        fCnt = 1
        OutputUO("Looking for " & sPath)
        Try
            If My.Computer.FileSystem.FileExists(sPath) Then
                fCnt = 2
                'I have one, load it
                DeSerializeXml(glUserOptions, sPath)
                OutputUO("Loaded " & sPath)
            Else
                fCnt = 3
                'Do I have Old Options?
                Dim sPath2 As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\LansaDex\Baseball\Data\UserOptions.xml"
                OutputUO("Looking For " & sPath2)
                If My.Computer.FileSystem.FileExists(sPath2) Then
                    fCnt = 4
                    DeSerializeXml(glUserOptions, sPath2)
                    OutputUO("Found " & sPath2)
                Else
                    OutputUO("Need to Reset Options and Save to  " & sPath)
                    ' NO Options at all - Write a New one
                    fCnt = 5
                    ' Writing the in-memory object and reading it straight back leaves
                    ' glUserOptions matching what is now on disk.
                    SerializeXml(glUserOptions, sPath)
                    DeSerializeXml(glUserOptions, sPath)
                End If
            End If
        Catch
            ' Any exception in the loading steps resets glUserOptions to a new c_UserOptions, then
            ' saves and reloads it. If that also throws, "Fail at Inner" shows the stage. "Fail at
            ' UO" is shown in either case once the reset attempt ends.
            Try
                OutputUO("Error - ResetOptions and Save to  " & sPath)
                fCnt = 100
                glUserOptions = New c_UserOptions()
                fCnt = 101
                SerializeXml(glUserOptions, sPath)
                fCnt = 102
                DeSerializeXml(glUserOptions, sPath)
            Catch
                MsgBox("Fail at Inner " & fCnt)
            End Try
            MsgBox("Fail at UO " & fCnt)
        End Try

        ' Commercials is forced off after every path, including a failed load, so no saved value
        ' for it survives loading.
        glUserOptions.Commercials = False

    End Sub

    ''' <summary>
    ''' Reads the single AI options file from the program data path. If it is missing, the current
    ''' glAIOptions object is written there first and read back.
    ''' </summary>
    Public Sub LoadAIOptions()
        'load up aioptions...one for now, there may only be 1
        Dim sPath As String = glPath & "Data\AI\AIOptions.xml"

        If My.Computer.FileSystem.FileExists(sPath) Then
            DeSerializeXml(glAIOptions, sPath)
        Else
            'Create new options file if it ain't there
            SerializeXml(glAIOptions, sPath)
            DeSerializeXml(glAIOptions, sPath)
        End If
    End Sub

    ''' <summary>
    ''' Checks for the in-progress _GA save of a game id. Right("0000" &amp; id, 4) pads 37 to
    ''' "0037", and ids above 9999 keep only their last four digits, so 12345 becomes "2345".
    ''' </summary>
    Public Function fGAStarted(ByVal sID As Integer) As Boolean
        Return IO.File.Exists(glUserPath & "Seasons\" & glYear & "\Savegame\" & Right("0000" & Format(sID, ""), 4) & "_GA.sav")
    End Function

    ''' <summary>
    ''' Same check as fGAStarted, but for the game number held in glMiscDB.NextGame.
    ''' </summary>
    Public Function iSSaveGame() As Boolean
        Dim sPath As String
        'ok..is it even a clean save yet, wait a second, its a clean GA save

        sPath = glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glMiscDB.NextGame, ""), 4) & "_GA.sav"
        Return IO.File.Exists(sPath)

    End Function

    ''' <summary>
    ''' Restores both halves of a saved game into slot RTS. The two files are read independently, so
    ''' they must come from the same SaveGame call.
    ''' </summary>
    Public Sub LoadGame(ByVal sID As Integer, Optional ByVal RTS As Integer = 0)

        DeSerializeBinary(glGA(RTS), glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(sID, ""), 4) & "_GA.sav")
        DeSerializeBinary(glGame(RTS), glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(sID, ""), 4) & "_Game.sav")

        ' A save with NoInns of 0 is treated as a nine-inning game.
        If glGA(RTS).NoInns = 0 Then glGA(RTS).NoInns = 9

        'Need to Mend PitcherX #####
        'West Coast Tracker......
        Dim sSteal As c_Steal = New c_Steal
        For i As Integer = 0 To 3
            sSteal.BlockSteal(i) = glGame(RTS).Steal.BlockSteal(i)
            sSteal.CanManualSteal(i) = glGame(RTS).Steal.CanManualSteal(i)
            sSteal.IsStealing(i) = glGame(RTS).Steal.IsStealing(i)
            sSteal.StealCode(i) = glGame(RTS).Steal.StealCode(i)
        Next
        sSteal.CanCancel1st = glGame(RTS).Steal.CanCancel1st
        sSteal.JumpBase = glGame(RTS).Steal.JumpBase
        sSteal.StealBase = glGame(RTS).Steal.StealBase

        glGame(RTS).Steal = New c_Steal
        With glGame(RTS).Steal
            For i As Integer = 0 To 3
                .BlockSteal(i) = sSteal.BlockSteal(i)
                .CanManualSteal(i) = sSteal.CanManualSteal(i)
                .IsStealing(i) = sSteal.IsStealing(i)
                .StealCode(i) = sSteal.StealCode(i)
            Next
            .CanCancel1st = sSteal.CanCancel1st
            .JumpBase = sSteal.JumpBase
            .StealBase = sSteal.StealBase
        End With

        '###########################################################################################
        'Also, holding on to pitcherx
        glGame(RTS).pitch.AminStarted = False
        ' AminStarted was cleared just above. With the Undo season option on, Input is cleared
        ' too, as LoadUndoFile does after an undo.
        If glSeasonOptions.Undo Then glGame(RTS).Input = False

    End Sub


    ''' <summary>
    ''' Snapshots slot RTS to _Sub files, deleting the old pair first. LoadPreSub reads the same
    ''' names back and KillGame removes them.
    ''' </summary>
    Public Sub SavePreSub(ByVal RTS As Integer)
        KillFile(glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(RTS).id, ""), 4) & "_GA_Sub.sav")
        KillFile(glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(RTS).id, ""), 4) & "_Game_Sub.sav")

        SerializeBinary(glGA(RTS), glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(RTS).id, ""), 4) & "_GA_Sub.sav")
        SerializeBinary(glGame(RTS), glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(RTS).id, ""), 4) & "_Game_Sub.sav")

    End Sub

    ''' <summary>
    ''' Same pattern as SavePreSub but always for slot 0, writing _Undo files that LoadScoreUndo
    ''' restores.
    ''' </summary>
    Public Sub SaveScoreUndo()
        'Undo for one save during Team/Line ups

        KillFile(glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(0).id, ""), 4) & "_GA_Undo.sav")
        KillFile(glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(0).id, ""), 4) & "_Game_Undo.sav")

        SerializeBinary(glGA(0), glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(0).id, ""), 4) & "_GA_Undo.sav")
        SerializeBinary(glGame(0), glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(0).id, ""), 4) & "_Game_Undo.sav")

    End Sub

    Public Sub LoadScoreUndo()

        DeSerializeBinary(glGA(0), glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(0).id, ""), 4) & "_GA_Undo.sav")
        DeSerializeBinary(glGame(0), glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(0).id, ""), 4) & "_Game_Undo.sav")


    End Sub

    ''' <summary>
    ''' Writes the AI snapshot pair for slot RTS, which LoadPreAI restores.
    ''' </summary>
    Public Sub SavePreAI(ByVal RTS As Integer)
        KillFile(glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(RTS).id, ""), 4) & "_GA_AI.sav")
        KillFile(glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(RTS).id, ""), 4) & "_Game_AI.sav")

        SerializeBinary(glGA(RTS), glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(RTS).id, ""), 4) & "_GA_AI.sav")
        SerializeBinary(glGame(RTS), glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(RTS).id, ""), 4) & "_Game_AI.sav")

    End Sub

    ''' <summary>
    ''' The file name is built from glGA(RTS).id before loading, so the slot must still hold the
    ''' same game id it had when SavePreAI ran.
    ''' </summary>
    Public Sub LoadPreAI(ByVal RTS As Integer)
        'Undo for one save during Team/Line ups
        DeSerializeBinary(glGA(RTS), glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(RTS).id, ""), 4) & "_GA_AI.sav")
        DeSerializeBinary(glGame(RTS), glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(RTS).id, ""), 4) & "_Game_AI.sav")

    End Sub

    ''' <summary>
    ''' Restores the _Sub pair written by SavePreSub, again naming the files from the id currently
    ''' in slot RTS.
    ''' </summary>
    Public Sub LoadPreSub(ByVal RTS As Integer)
        'Undo for one save during Team/Line ups

        DeSerializeBinary(glGA(RTS), glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(RTS).id, ""), 4) & "_GA_Sub.sav")
        DeSerializeBinary(glGame(RTS), glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(RTS).id, ""), 4) & "_Game_Sub.sav")

    End Sub


    ''' <summary>
    ''' Writes the main save pair under the given sID rather than glGA(RTS).id; LoadGame reads the
    ''' same names.
    ''' </summary>
    Public Sub SaveGame(ByVal sID As Integer, ByVal RTS As Integer)
        'Need to Mend PitcherX #####

        SerializeBinary(glGA(RTS), glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(sID, ""), 4) & "_GA.sav")
        SerializeBinary(glGame(RTS), glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(sID, ""), 4) & "_Game.sav")

    End Sub

    ''' <summary>
    ''' Saves slot 0 under its own id, then calls UpdateScheduleSave(0).
    ''' </summary>
    Public Sub SaveInternetGame()
        SerializeBinary(glGA(0), glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(0).id, ""), 4) & "_GA.sav")
        SerializeBinary(glGame(0), glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(0).id, ""), 4) & "_Game.sav")
        UpdateScheduleSave(0)
    End Sub

    ''' <summary>
    ''' Restores an undo snapshot for the game in glData.RTSGame. With sInn False it takes the
    ''' highest-numbered at-bat slot. With sInn True it searches back for a half-inning file and
    ''' then clears the at-bat slots. After loading it updates input flags, redraws the at-bat
    ''' display and rebuilds the chartbook from the restored play-by-play.
    ''' </summary>
    Public Sub LoadUndo(Optional ByVal sInn As Boolean = False)


        CreateDir(glUserPath & "seasons\" & glYear & "\undo")

        Dim t As String = ""
        Dim iFile As Integer = 0
        If sInn = True Then
            'If Last Half was Empty, then go back
            Dim iInn As Integer = glGA(glData.RTSGame).inn_2020


            Dim sInnHalf As String = ""
            If glGame(glData.RTSGame).Bat = 0 Then sInnHalf = "T" Else sInnHalf = "B"

            Dim bfilefound As Boolean = False

            ' Searches backward from the current half: a missing bottom moves to the top of the
            ' same inning, and a missing top moves to the bottom of the previous inning. From B5
            ' the names tried are B5, T5, B4, T4 and so on. The loop stops when iInn reaches 0,
            ' leaving bfilefound False.
            Do
                t = glUserPath & "seasons\" & glYear & "\Undo\" & Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4) & sInnHalf & Format(iInn, "")

                If IO.File.Exists(t & "_GA.und") Then
                    bfilefound = True
                Else
                    If sInnHalf = "T" Then iInn -= 1
                    If sInnHalf = "B" Then sInnHalf = "T" Else sInnHalf = "B"
                End If
            Loop While bfilefound = False And iInn <> 0


            If bfilefound = True Then
                Dim sFileMove As String

                ' Because t exists at this point, every per-at-bat slot 9 down to 1 is deleted.
                ' Later at-bat undos therefore cannot step back past the restored half-inning.
                For i As Integer = 9 To 1 Step -1
                    sFileMove = glUserPath & "seasons\" & glYear & "\Undo\" & Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4) & Format(i, "")


                    If IO.File.Exists(t & "_GA.und") Then
                        KillFile(sFileMove & "_GA.und")
                        KillFile(sFileMove & "_Game.und")
                    End If

                Next
            Else
                'No Undo File Can Be Loaded
                t = ""
                Exit Sub
            End If

        Else
            'Find If there Is An Undo File
            Dim sFileFound As String
            ' The highest existing slot is the most recent, because SaveUndo fills slots from 1
            ' upward.
            For i As Integer = 9 To 1 Step -1
                sFileFound = glUserPath & "seasons\" & glYear & "\Undo\" & Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4) & Format(i, "")
                If IO.File.Exists(sFileFound & "_GA.und") Then
                    iFile = i
                    Exit For
                End If
            Next
            If iFile = 0 Then
                'No Undo file Found
                Exit Sub
            End If

            t = glUserPath & "seasons\" & glYear & "\undo\" & Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4) & Format(iFile, "")

            ' The chosen path is checked once more; if its _GA file is gone, nothing is loaded.
            If IO.File.Exists(t & "_GA.und") = False Then
                'Leave it......somethings wrong with the file...be safe
                Exit Sub
            End If


        End If

        LoadUndoFile(t)

        ' With the Undo option on, LoadUndoFile has already cleared Input and CanUndo is cleared
        ' here. Otherwise Input is set, which lets the chartbook rebuild below run.
        If glSeasonOptions.Undo Then
            glGame(glData.RTSGame).CanUndo = False
        Else
            glGame(glData.RTSGame).Input = True
        End If

        SetInField()

        DisplayNewAB(False, False, False)

        ' The chartbook is always emptied, but it is refilled only when Input is True.
        glSeasonW.stk_Chartbook.Children.Clear()

        If glGame(glData.RTSGame).Input = True Then

            'Load Up Scores UP TO CUR INN/ABHALF
            Dim iPBP As Integer = 0

            ' Replays entries 1 to Count-2, leaving out the last entry; only rows with Column 0
            ' produce text.
            For i As Integer = 1 To glGA(glData.RTSGame).PBP.Count - 2
                With glGA(glData.RTSGame).PBP(i)
                    Dim t3 As String = ""

                    If .Column = 0 Then

                        t3 = "[I" & fGetScoring_Long(i, False)
                        If .NewOut = 3 Then t3 &= ". End of Inning"
                        ChartBookComm_New(t3 & "T0")
                        ' After a third out in an unfinished game, a divider names the next half.
                        ' A row with BatTeam 0 is followed by the bottom of the same inning;
                        ' otherwise it is followed by the top of inning Inns+1.
                        If .NewOut = 3 And glGA(glData.RTSGame).Over = False Then
                            Dim tw As String = "Top of the " & fGetTH(.Inns + 1)
                            If glGA(glData.RTSGame).PBP(i).BatTeam = 0 Then
                                tw = "Bottom of the " & fGetTH(.Inns)
                            End If
                            ChartBookComm_New("[D" & tw & "- - - - - - - - - - -T0")
                        End If

                    End If

                End With
            Next

        End If

    End Sub

    ''' <summary>
    ''' Records an undo point for the game in glData.RTSGame, skipped for auto-played games. It
    ''' writes the next free at-bat slot from 1 to 9. At the start of the game or a new half-inning
    ''' it also writes a half-inning file for LoadUndo(True) to find.
    ''' </summary>
    Public Sub SaveUndo()
        If glGame(glData.RTSGame).Auto = True Then Exit Sub

        Dim t As String
        Dim iFile As Integer
        Dim tDice(3) As Integer
        Dim s As String
        Dim d As String


        ' Dice 1 to 3 are zeroed for the snapshot and restored at the end, so a restored game
        ' carries no rolled dice.
        For i As Integer = 1 To 3
            tDice(i) = glGame(glData.RTSGame).Dice.Dice(i)
            glGame(glData.RTSGame).Dice.Dice(i) = 0
        Next

        ' OldBases(0) takes the current batter from the batting team's lineup and 1 to 3 take the
        ' runners, so the snapshot records who was up and who was on base.
        glGame(glData.RTSGame).OldBases(0) = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)
        glGame(glData.RTSGame).OldBases(1) = glGame(glData.RTSGame).Bases(1)
        glGame(glData.RTSGame).OldBases(2) = glGame(glData.RTSGame).Bases(2)
        glGame(glData.RTSGame).OldBases(3) = glGame(glData.RTSGame).Bases(3)

        'mark to move forward
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
        glGame(glData.RTSGame).ThisPBP.BFPBatter = True

        CreateDir(glUserPath & "seasons\" & glYear & "\Undo")

        'get next empty file
        For i As Integer = 1 To 9
            ' The first slot without a _GA.und file is used, so slots fill from 1 upward.
            t = glUserPath & "seasons\" & glYear & "\Undo\" & Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4) & Format(i, "")

            If IO.File.Exists(t & "_GA.und") = False Then
                iFile = i
                Exit For
            End If

        Next

        ' When all nine slots are full, slot 1 is deleted, files 2 to 9 are copied down one place,
        ' and the new snapshot goes into 9. Old 2 becomes 1 and old 9 becomes 8, so the oldest
        ' at-bat is dropped.
        If iFile = 0 Then
            t = glUserPath & "seasons\" & glYear & "\Undo\" & Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4) & "1_GA"
            KillFile(t & ".und")

            t = glUserPath & "seasons\" & glYear & "\Undo\" & Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4) & "1_Game"
            KillFile(t & ".und")

            'Move all Down 1, Then save for 9
            For i As Integer = 2 To 9
                s = glUserPath & "seasons\" & glYear & "\Undo\" & Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4) & Format(i, "")
                d = glUserPath & "seasons\" & glYear & "\Undo\" & Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4) & Format(i - 1, "")

                System.IO.File.Copy(s & "_GA.und", d & "_GA.und", True)
                System.IO.File.Copy(s & "_Game.und", d & "_Game.und", True)
            Next


            iFile = 9
        End If


        SaveUndo(Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4) & Format(iFile, ""))

        ' A PBP count of 2 is treated as the start of the game and also saved as "T1", the one
        ' undo file LoadUndoFile keeps after loading.
        If glGA(glData.RTSGame).PBP.Count = 2 Then
            SaveUndo(Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4) & "T1")
        Else

            'Create a Scores file if needed
            'If PBP is New Inn, then save out file before inn started
            If glGame(glData.RTSGame).ThisPBP.BatTeam = glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 2).BatTeam Then
            Else
                'It is a new inning, save the undo for the half
                s = Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4)
                ' When the current batting team differs from the PBP entry at Count-2, a new half
                ' has begun. A file named T or B plus inn_2020 is saved, e.g. "0037B5" for the
                ' bottom of the fifth in game 37.
                Select Case glGame(glData.RTSGame).ThisPBP.BatTeam
                    Case 0
                        s = s & "T" & Format(glGA(glData.RTSGame).inn_2020, "")
                    Case 1
                        s = s & "B" & Format(glGA(glData.RTSGame).inn_2020, "")
                End Select
                SaveUndo(s)

            End If

        End If

        For i As Integer = 1 To 3
            glGame(glData.RTSGame).Dice.Dice(i) = tDice(i)
        Next

    End Sub


    ''' <summary>
    ''' Writes both snapshot files for slot glData.RTSGame under the name sF, deleting each old file
    ''' first.
    ''' </summary>
    Public Sub SaveUndo(ByVal sF As String)
        'Game Does not include Teams and Batter/Pitcher lists
        Dim t As String = glUserPath & "seasons\" & glYear & "\Undo\" & sF & "_GA.und"
        KillFile(t)
        SerializeBinary(glGA(glData.RTSGame), t)

        t = glUserPath & "seasons\" & glYear & "\Undo\" & sF & "_Game.und"
        KillFile(t)
        SerializeBinary(glGame(glData.RTSGame), t)

    End Sub

    ''' <summary>
    ''' sF is the full path without its suffix. Loaded files are deleted so each undo is used once,
    ''' except names ending in "T1", which stay so the game start can be restored again.
    ''' </summary>
    Public Sub LoadUndoFile(ByVal sF As String)
        'Game Does not include Teams and Batter/Pitcher lists
        DeSerializeBinary(glGA(glData.RTSGame), sF & "_GA.und")
        If Right(sF, 2) <> "T1" Then
            KillFile(sF & "_GA.und")
        End If

        DeSerializeBinary(glGame(glData.RTSGame), sF & "_Game.und")
        If Right(sF, 2) <> "T1" Then
            KillFile(sF & "_Game.und")
        End If
        'West Coast Tracker......
        If glSeasonOptions.Undo Then glGame(glData.RTSGame).Input = False
    End Sub

    ''' <summary>
    ''' Deletes every .und file whose name starts with the game's four-digit id, covering both
    ''' numbered slots and half-inning files.
    ''' </summary>
    Public Sub ClearUndo()

        For Each f As String In IO.Directory.GetFiles(glUserPath & "\Seasons\" & glYear & "\undo\", Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4) & "*.und")
            KillFile(f)
        Next

    End Sub

    ''' <summary>
    ''' Removes every save snapshot for the game in glData.RTSGame (main, sub, AI and undo pairs),
    ''' then all of its .und files.
    ''' </summary>
    Public Sub KillGame()

        KillFile(glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4) & "_GA.sav")
        KillFile(glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4) & "_Game.sav")
        KillFile(glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4) & "_Game_Sub.sav")
        KillFile(glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4) & "_Ga_Sub.sav")
        KillFile(glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4) & "_Game_AI.sav")
        KillFile(glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4) & "_Ga_AI.sav")
        KillFile(glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4) & "_Game_Undo.sav")
        KillFile(glUserPath & "\Seasons\" & glYear & "\SaveGame\" & Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4) & "_Ga_Undo.sav")


        For Each f As String In IO.Directory.GetFiles(glUserPath & "\Seasons\" & glYear & "\undo\", Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4) & "*.und")
            KillFile(f)
        Next

    End Sub

    ''' <summary>
    ''' Loads a finished game's box score for schedule id iID into slot RTS. It first tries the
    ''' exact file name built from year, padded id, both team names and both scores. Failing that,
    ''' it takes any .bo4 whose name begins with the year and padded id. Returns True only when a
    ''' file was loaded.
    ''' </summary>
    Public Function fLoad_GA(ByVal iID As Integer, Optional ByVal RTS As Integer = 0, Optional ByVal ClearG As Boolean = True) As Boolean

        fLoad_GA = False
        Dim sID As String
        sID = glYear & Right("0000" & Format(iID, ""), 4)


        ' The exact name has the form "<year><0000id>-<team0> <score0> <team1> <score1>"; year
        ' 2021 with id 37 gives a name starting "20210037-".
        sID = sID & "-" & Trim(glTeamsDB(glScheduleDB(iID).Team(0)).Name) & " " & Format(glScheduleDB(iID).Score(0, 0), "")
        sID = sID & " " & Trim(glTeamsDB(glScheduleDB(iID).Team(1)).Name) & " " & Format(glScheduleDB(iID).Score(0, 1), "")


        If IO.File.Exists(glUserPath & "\Seasons\" & glYear & "\Boxscores\" & sID & ".bo4") Then
            ' When ClearG is True the slot is cleared first and glData.RTSGame is reset to 0.
            If ClearG = True Then ClearGameForStart(False, RTS) : glData.RTSGame = 0
            Load_GA_New(glUserPath & "\Seasons\" & glYear & "\Boxscores\" & sID & ".bo4", RTS)
            fLoad_GA = True
        Else
            sID = glYear & Right("0000" & Format(iID, ""), 4)
            ' Dir with a wildcard returns the first matching file name or an empty string, so a
            ' box score saved with different names or scores is still found by its prefix.
            Dim TempF As String = Dir(glUserPath & "\Seasons\" & glYear & "\Boxscores\" & sID & "*.bo4", vbNormal)
            If TempF <> "" Then
                If ClearG = True Then ClearGameForStart(False, RTS) : glData.RTSGame = 0
                Load_GA_New(glUserPath & "\Seasons\" & glYear & "\Boxscores\" & TempF, RTS)
                fLoad_GA = True
            End If

        End If

        If fLoad_GA = True Then
            If glGA(RTS).NoInns = 0 Then glGA(RTS).NoInns = 9
        End If

    End Function

    ''' <summary>
    ''' Same two-step lookup as fLoad_GA but without loading. It ends with the default False when
    ''' neither name matches.
    ''' </summary>
    Public Function fIS_GA(ByVal iID As Integer) As Boolean

        fIS_GA = False
        Dim sID As String
        sID = glYear & Right("0000" & Format(iID, ""), 4)


        sID = sID & "-" & Trim(glTeamsDB(glScheduleDB(iID).Team(0)).Name) & " " & Format(glScheduleDB(iID).Score(0, 0), "")
        sID = sID & " " & Trim(glTeamsDB(glScheduleDB(iID).Team(1)).Name) & " " & Format(glScheduleDB(iID).Score(0, 1), "")

        If IO.File.Exists(glUserPath & "\Seasons\" & glYear & "\Boxscores\" & sID & ".bo4") Then
            Return True
        Else
            sID = glYear & Right("0000" & Format(iID, ""), 4)
            Dim TempF As String = Dir(glUserPath & "\Seasons\" & glYear & "\Boxscores\" & sID & "*.bo4", vbNormal)
            If TempF <> "" Then
                Return True
            End If

        End If

    End Function

    ''' <summary>
    ''' Older lookup that tries only the exact name with the .box extension and reads it directly
    ''' with DeSerializeBinary, with no prefix fallback and no NoInns default.
    ''' </summary>
    Public Function fLoad_GAOld(ByVal iID As Integer, ByVal RTS As Integer, ByVal ClearG As Boolean) As Boolean

        fLoad_GAOld = False
        Dim sID As String
        sID = glYear & Right("0000" & Format(iID, ""), 4)


        sID = sID & "-" & Trim(glTeamsDB(glScheduleDB(iID).Team(0)).Name) & " " & Format(glScheduleDB(iID).Score(0, 0), "")
        sID = sID & " " & Trim(glTeamsDB(glScheduleDB(iID).Team(1)).Name) & " " & Format(glScheduleDB(iID).Score(0, 1), "")


        If IO.File.Exists(glUserPath & "\Seasons\" & glYear & "\Boxscores\" & sID & ".box") Then
            If ClearG = True Then ClearGameForStart(False, RTS) : glData.RTSGame = 0
            DeSerializeBinary(glGA(RTS), glUserPath & "\Seasons\" & glYear & "\Boxscores\" & sID & ".box")
            fLoad_GAOld = True
        End If

    End Function

End Module
