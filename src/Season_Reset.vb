' Resets a season so it can be replayed from its first game, clearing both the in-memory databases
' and the generated files, and then saves the result. ResetSeason drives the whole sequence. It
' clears stats, standings and teams, reapplies card data, renumbers players and optionally wipes
' usage profiles. It then trims the schedule and playoff games, deletes generated folders,
' rebuilds the per-team game index and recomputes adjusted totals and usage before saving. Every
' routine here works on shared global collections (glBattersDB, glPitchersDB, glTeamsDB,
' glScheduleDB, glUIDDB), so the order of calls matters: several steps read what an earlier one
' rebuilt. Most loops start at 1 because entry 0 of these collections is skipped as a placeholder.
Imports System.IO

Module Season_Reset
#Region "RESET SEASON"
    ''' <summary>
    ''' Clears the season's generated HTML tree using paths built from glUserPath and glYear. Each
    ''' subfolder, including the nested assets folders, is passed to RemoveFiles on its own line.
    ''' </summary>
    Public Sub KillHTML(sYear As String, Optional bNoCSV As Boolean = False)
        'REMOVE ANY HTML FILES THAT WERE SAVED
        RemoveFiles(glUserPath & "HTML\" & glYear)
        RemoveFiles(glUserPath & "HTML\" & glYear & "\boxscores")
        RemoveFiles(glUserPath & "HTML\" & glYear & "\boxscores\assets")
        RemoveFiles(glUserPath & "HTML\" & glYear & "\reports")
        RemoveFiles(glUserPath & "HTML\" & glYear & "\reports\assets")
        RemoveFiles(glUserPath & "HTML\" & glYear & "\reports\assets\assets")
        RemoveFiles(glUserPath & "HTML\" & glYear & "\statistics")
        RemoveFiles(glUserPath & "HTML\" & glYear & "\statistics\assets")
        RemoveFiles(glUserPath & "HTML\" & glYear & "\playersb")
        RemoveFiles(glUserPath & "HTML\" & glYear & "\playersp")
        RemoveFiles(glUserPath & "HTML\" & glYear & "\players")
        RemoveFiles(glUserPath & "HTML\" & glYear & "\players\assets")
        RemoveFiles(glUserPath & "HTML\" & glYear & "\teams")
        RemoveFiles(glUserPath & "HTML\" & glYear & "\teams\assets")

        'REMOVE TEXT FILES THAT WERE SAVED
        If bNoCSV = False Then
            ' With bNoCSV left False, as ResetDirs passes it, the Text and CSV exports for the
            ' year are removed too; True keeps them.
            RemoveFiles(glUserPath & "Text\" & glYear)
            RemoveFiles(glUserPath & "CSV\" & glYear)
        End If
    End Sub

    ''' <summary>
    ''' bRefresh True marks a partial refresh: box scores and import files are kept. The
    ''' Managers_V3, Undo, SaveGame, Test and ProfileCheck folders and the HTML output are cleared
    ''' in every case.
    ''' </summary>
    Public Sub ResetDirs(bRefresh As Boolean)
        'REMOVE ANY MANAGERS FILES
        RemoveFiles(glUserPath & "Managers_V3")

        'KILL IMPORT FILES IF SET IN OPTIONS+++
        If bRefresh = False Then
            ' Box scores are removed only on a full reset; import files are removed only when the
            ' Delete_Import option is also set.
            RemoveFiles(glUserPath & "seasons\" & glYear & "\Boxscores")
            If glSeasonOptions.Delete_Import = True Then RemoveFiles(glUserPath & "seasons\" & glYear & "\Import")
        End If

        'KILL UNDO AND SAVE GAME
        RemoveFiles(glUserPath & "seasons\" & glYear & "\Undo")
        RemoveFiles(glUserPath & "seasons\" & glYear & "\SaveGame")
        RemoveFiles(glUserPath & "seasons\" & glYear & "\Test")
        'generated for roster now
        CreateDir(glUserPath & "Seasons\" & glYear & "\ProfileCheck")
        ' CreateDir runs before the clear so the ProfileCheck folder is present after a reset
        ' whether or not it existed before.
        RemoveFiles(glUserPath & "seasons\" & glYear & "\ProfileCheck")
        ' Always passes False, so a reset also wipes the Text and CSV exports along with the HTML.
        KillHTML(glYear, False)
    End Sub

    'SORT AND RE-DO EVERYTHING WE CAN TO CLEAN UP AFTER RESEASON
    Public Sub ResetSeason(Optional ByVal bRefresh As Boolean = False)
        ' Order matters throughout this routine. Stats, standings and teams are cleared first. The
        ' schedule is then trimmed, and SetTeamGames rebuilds glTeamGamesDB from the trimmed
        ' schedule; the adjusted-total and usage code further down reads Games(0) from that index.
        ' bRefresh True keeps imported data and, together with Roster25, skips the array and usage
        ' rebuilds.
        Dim i As Integer

        glData.InputTB.Text = "Resetting Season"
        ' DoEvents lets the status text repaint during the long reset. ClearStandings must run
        ' before ClearTeams, because ClearTeams writes L10 and DivPos into the glStandingsDB and
        ' glStandingsDB_C entries that ClearStandings has just recreated.
        DoEvents()
        'CLEAR OUT LOGS AND LOGSTATS
        'NOTE: Waht about the PLD Log?
        ClearStats()
        'CLEAR MANAGERIAL RECORDS
        ClearStandings()
        'REMOVE ALL CA'S AND CANCELLED GAMES
        'DONE BY LOAD & SAVE
        'CLEAR OUT ODR AND LINEUPS
        ClearTeams()

        ' Copies the current card data (fielding, charts, speed and similar) back onto the player
        ' records before the profiles and usage are rebuilt from them.
        SplitCards()

        'Make sure game numbers of UIDs match count of UIDs and players database
        For i = 1 To glBattersDB.Count - 1
            ' Makes each player's id equal its position in the collection, so a batter stored at
            ' index 5 ends up with id 5 and ids can be used directly as indexes.
            glBattersDB(i).id = i
        Next
        For i = 1 To glPitchersDB.Count - 1
            glPitchersDB(i).id = i
        Next

        ' Clears the forfeit flag so the new run does not inherit it.
        glSeasonOptions.bForFeited = False

        'CLEAR OUT PROFILES
        If glSeasonOptions.Keep_Profiles = False And bRefresh = False Or glData.Fix1983 = True Then
            ' And binds tighter than Or, so profiles are rebuilt when (Keep_Profiles is off and
            ' this is not a refresh) or whenever Fix1983 is set. Fix1983 True forces the rebuild
            ' even on a refresh.
            Dim tmp As Integer
            Dim l As Integer
            Dim iID As Integer
            Dim ssoldPA As Integer
            ' Eleven slots, 0 to 10, matching the ScaleFG entries that are saved and restored
            ' below.
            Dim soldFG(10) As Integer
            Dim siold_ip As Integer
            Dim sold_gs As Integer
            'CLEAR BAT PROFILES
            For l = 1 To glBattersDB.Count - 1
                ' Only ID, ScalePA and the ScaleFG usage targets survive. They are copied out
                ' before the profile object is replaced and written back afterward, so everything
                ' else in the profile returns to the defaults of a new c_ProfileB_DB. CInt rounds
                ' the stored values to whole numbers.
                iID = glBattersDB(l).Profile.ID
                ssoldPA = CInt(glBattersDB(l).Profile.ScalePA)
                For tmp = 0 To 10
                    soldFG(tmp) = CInt(glBattersDB(l).Profile.ScaleFG(tmp))
                Next

                glBattersDB(l).Profile = New c_ProfileB_DB

                glBattersDB(l).Profile.ScalePA = ssoldPA
                glBattersDB(l).Profile.ID = iID

                For tmp = 0 To 10
                    glBattersDB(l).Profile.ScaleFG(tmp) = soldFG(tmp)
                Next

            Next l

            'CLEAR PITCH PROFILES
            For l = 1 To glPitchersDB.Count - 1
                ' Pitcher profiles keep only ScaleIP, ScaleGS and ID. All other profile fields
                ' come back at their new-object defaults.
                siold_ip = CInt(glPitchersDB(l).Profile.ScaleIP)
                sold_gs = CInt(glPitchersDB(l).Profile.ScaleGS)
                iID = glPitchersDB(l).Profile.ID

                glPitchersDB(l).Profile = New c_ProfileP_DB

                glPitchersDB(l).Profile.ScaleIP = siold_ip
                glPitchersDB(l).Profile.ScaleGS = sold_gs
                glPitchersDB(l).Profile.ID = iID
            Next

            ' Zeroes the team-level pinch-hit, pinch-run and intentional-walk profile settings and
            ' turns profile use off, matching the wiped player profiles.
            For i = 1 To glTeamsDB.Count - 1
                glTeamsDB(i).Profile.PHProfile = 0
                glTeamsDB(i).Profile.PRProfile = 0
                glTeamsDB(i).Profile.IBBProfile = 0
                glTeamsDB(i).Profile.UseDefprofile = False
                glTeamsDB(i).Profile.UseProfile = False
            Next
        End If

        'RE-ORDER THE TEAM LISTS
        With glData
            ' The loop counter is glData.Team itself, so ReDoTeamLists, which takes no argument,
            ' rebuilds the list for the team number stored there.
            For .Team = 1 To glTeamsDB.Count - 1
                ReDoTeamLists()
            Next

        End With
        'Load schedule_generated if it exists.
        If File.Exists(glUserPath & "\Seasons\" & glYear & "\Schedule_Generated.txt") = True Then
            ' A generated schedule file, when present, is imported before the schedule is cleared,
            ' so its games go through the same result reset and trimming as the others.
            glData.InputTB.Text = "Importing Schedule"
            DoEvents()
            ActuallyImportSchedule()
        End If

        glData.InputTB.Text = "General Reset"
        DoEvents()
        'CLEAR OUT UIDS
        ClearUID()
        'REMOVE ANY CREATED BOXSCORES; IF REMAKING SEASON
        ClearSchedule(bRefresh)

        ' Runs after ClearSchedule and removes the playoff rounds. Only after both have trimmed
        ' the schedule does SetTeamGames index it, so the per-team game lists match the final
        ' schedule.
        ClearPlayoff()
        ' Passes bRefresh through, so a refresh also keeps box-score and import folders on disk.
        ResetDirs(bRefresh)
        'REMOVE TEAM GAMES
        SetTeamGames()

        'added to ensure there are 201 dim
        For i = 1 To glPitchersDB.Count - 1
            ' Makes sure each pitcher has the per-game arrays: 201 slots (0 to 200) for starts and
            ' fatigue, and 203 by 2 for injuries. Arrays that already exist are left as they are
            ' here.
            If IsNothing(glPitchersDB(i).Profile.Starter) Then glPitchersDB(i).Profile.Starter = New Integer(200) {}
            If IsNothing(glPitchersDB(i).Profile.FAT_Relief) Then glPitchersDB(i).Profile.FAT_Relief = New Integer(200) {}
            If IsNothing(glPitchersDB(i).Profile.FAT_Starter) Then glPitchersDB(i).Profile.FAT_Starter = New Integer(200) {}
            If IsNothing(glPitchersDB(i).Profile.INJ) Then glPitchersDB(i).Profile.INJ = New Integer(202, 1) {}
        Next

        ' Boolean And: this block is skipped only when both bRefresh and Roster25 are True. For
        ' example, a refresh with Roster25 off still runs it.
        If (bRefresh And glSeasonOptions.Roster25) = False Then
            'added to ensure there are 201 dim
            For i = 1 To glPitchersDB.Count - 1
                ' The Starter array keeps its contents only when Keep_Starts is on and the array
                ' exists. The fatigue and injury arrays are always reallocated, which zeroes them.
                If glSeasonOptions.Keep_Starts = False Or IsNothing(glPitchersDB(i).Profile.Starter) Then
                    glPitchersDB(i).Profile.Starter = New Integer(200) {}
                End If
                glPitchersDB(i).Profile.FAT_Relief = New Integer(200) {}
                glPitchersDB(i).Profile.FAT_Starter = New Integer(200) {}
                glPitchersDB(i).Profile.INJ = New Integer(202, 1) {}
            Next

            For i = 1 To glBattersDB.Count - 1
                ' Batters get a fresh, zeroed injury array for every game slot as well.
                glBattersDB(i).Profile.INJ = New Integer(202, 1) {}
            Next

        End If

        'SORTED STATSB + STATSP BACK INTO LOGS BY REMAKING THE LOG
        glLogB_Index.Clear()
        ' Both index logs are emptied and then refilled below with one 200-entry c_Stats1_COL per
        ' UID, starting at index 0, so their positions line up with glUIDDB.
        glLogP_Index.Clear()

        'Need to clear the index profile, and resize it to 200 around.

        For i = 0 To glUIDDB.Count - 1
            Dim tmpLOG As New c_Stats1_COL(200)
            glLogB_Index.Add(tmpLOG)
            ' A separate instance is created for the pitcher list so the two logs never share one
            ' object.
            tmpLOG = New c_Stats1_COL(200)
            glLogP_Index.Add(tmpLOG)
        Next

        If bRefresh Then
        Else
        End If

        ' Same condition as above: skipped only for a refresh with Roster25 on.
        If (bRefresh And glSeasonOptions.Roster25) = False Then 'roestr 25 does not reset, there is no update to odr and this is set. 
            'added to fix issue for current season 
            'kills all experience
            For i = 1 To glBattersDB.Count - 1
                ' Resets the DH count for every batter, including those with no team.
                glBattersDB(i).AsDH = 0 'added for cards entered bact into the database. 
                If glBattersDB(i).Team > 0 Then
                    ' Games(0) is the team's scheduled game count that SetTeamGames has just
                    ' rebuilt.
                    Dim sTGames As Integer = glTeamGamesDB(glBattersDB(i).Team).Games(0)
                    Dim sGames As Integer = glBattersDB(i).Games
                    If sGames > 0 Then
                        ' Scales the batter's real total to the team's schedule length. For
                        ' example, 600 with 150 player games and 162 team games gives 600 / 150 *
                        ' 162 = 648. With zero games the raw total is used. Players with Team 0
                        ' are skipped.
                        glBattersDB(i).ADJ_AB = glBattersDB(i).Stats.Real_T(18) / sGames * sTGames
                    Else
                        glBattersDB(i).ADJ_AB = glBattersDB(i).Stats.Real_T(18)
                    End If
                End If
            Next
            For i = 1 To glPitchersDB.Count - 1
                If glPitchersDB(i).Team > 0 Then
                    Dim sTGames As Integer = glTeamGamesDB(glPitchersDB(i).Team).Games(0)
                    Dim sGames As Integer = glPitchersDB(i).Games
                    If sGames > 0 Then
                        ' Same scaling for starts (Real_T(4)) and innings (Real_T(8)). For
                        ' example, 32 starts over 160 games on a 162-game team gives 32.4 before
                        ' it is stored in ADJ_GS.
                        glPitchersDB(i).ADJ_GS = glPitchersDB(i).Stats.Real_T(4) / sGames * sTGames
                        glPitchersDB(i).ADJ_IP = glPitchersDB(i).Stats.Real_T(8) / sGames * sTGames
                    Else
                        glPitchersDB(i).ADJ_GS = glPitchersDB(i).Stats.Real_T(4)
                        glPitchersDB(i).ADJ_IP = glPitchersDB(i).Stats.Real_T(8)
                    End If
                End If
            Next

            glData.InputTB.Text = "Setting Player Usage"
            DoEvents()
            ' Keep_Starts is passed through so injury setup can respect preserved start arrays.
            SetInj(glSeasonOptions.Keep_Starts)

            ' Play restarts from the first scheduled game.
            glMiscDB.NextGame = 1

            'MUST FIX SO RESETROSTER NOT CREATE ANOTHER ROTATION
            If glSeasonOptions.Reset_Usage Then
                'SET ALL PITCHERS TO AVERAGE USAGE
                ResetUsage()
                'IF RAFTTOP, SET PITCHERS TO APPROPRIATE RAFTS BASED ON RAFTUSAGE.TXT
                If glSeasonOptions.RAFTTop Then
                    ' With RAFTTop on, the saved usage files take priority. fLoadRaftUsage returns
                    ' False when either of its files is missing, and only then is SetRAFTTop run,
                    ' provided RAFTUsage.txt exists. Without RAFTTop, fLoadRaftUsage is called
                    ' just for its effect: any saved line overwrites the averages ResetUsage has
                    ' just set, and players with no saved line keep those averages.
                    If fLoadRaftUsage() = False Then
                        If File.Exists(glUserPath & "Seasons\" & glYear & "\RAFTUsage.txt") = True Then
                            SetRAFTTop()
                        End If
                    End If
                Else
                    'LOAD USAGE, IF NOT EXISTS, DEFAULT TO AVG
                    'BAT AND PITCH SEPARATELY
                    fLoadRaftUsage()
                End If
            End If
            ' Count > 1 means the schedule holds at least one game beyond the placeholder entry.
            ' Because the surrounding block excludes refresh combined with Roster25, reaching this
            ' point with Roster25 on means a full reset.
            If glSeasonOptions.Roster25 And glScheduleDB.Count > 1 Then 'only when season has been resolved. 
                ClearRoster25()

                'Create and set ODR
                For i = 1 To glTeamsDB.Count - 1
                    ' Each team gets its order set and its roster injuries applied before
                    ' SetRoster25 builds the rosters in one call.
                    SetODR(i, 1)
                    Set25Inj(i)
                Next
                ' A single call after the loop sets up the rosters for all teams together.
                SetRoster25(0, 1)
            End If

        End If


        'SAVE THE RESET SEASON
        glData.InputTB.Text = "Saving Season"
        DoEvents()
        ' The save runs after every reset step, so it writes the cleared state. glRTS is recreated
        ' afterward, as ClearStats also did earlier in the reset.
        LoadSaveSeason(False, False)

        'CLEAR OUT RTS TO START WITH NEW SEASON UP TO DATE
        glRTS = New c_RTSDB()

    End Sub


    ''' <summary>
    ''' Writes two comma-separated files in collection order. The batter file has one line per
    ''' batter: UIDS followed by ScaleFG(0) through ScaleFG(10), twelve fields in all. The pitcher
    ''' file has UIDS, ScaleGS and StarterP. fLoadRaftUsage reads them back with the same layout,
    ''' matching on UIDS.
    ''' </summary>
    Public Sub SaveRaftUsage()
        Dim sFileName As String = glUserPath & "Seasons\" & glYear & "\RAFTUsageNEWB.txt"
        KillFile(sFileName)

        ' The old file is deleted first; FileMode.Create then starts a new, empty file.
        Dim fs As FileStream = New FileStream(sFileName, FileMode.Create)
        Dim m_streamWriter As StreamWriter = New StreamWriter(fs)
        Dim i As Integer

        For i = 1 To glBattersDB.Count - 1
            With glBattersDB(i)
                ' Example line layout: UIDS, then the total, then the ten position values, for
                ' example "UIDS,140,0,120,0,20,0,0,0,0,0,0".
                Dim sLine As String = .UIDS
                For t = 0 To 10
                    sLine = sLine & "," & .Profile.ScaleFG(t)
                Next
                m_streamWriter.WriteLine(sLine)
            End With
        Next

        ' The writer is closed before its stream so buffered lines are flushed to the file.
        m_streamWriter.Close()
        fs.Close()

        ' The same variables are reused for the pitcher file, with the same delete-then-create
        ' sequence.
        sFileName = glUserPath & "Seasons\" & glYear & "\RAFTUsageNEWP.txt"
        KillFile(sFileName)

        fs = New FileStream(sFileName, FileMode.Create)
        m_streamWriter = New StreamWriter(fs)

        For i = 1 To glPitchersDB.Count - 1
            With glPitchersDB(i)
                Dim sLine As String = .UIDS

                sLine = sLine & "," & .Profile.ScaleGS
                sLine = sLine & "," & .Profile.StarterP
                m_streamWriter.WriteLine(sLine)
            End With
        Next

        m_streamWriter.Close()
        fs.Close()

    End Sub

    ''' <summary>
    ''' Returns True only when both files exist and were read; a missing batter file leaves
    ''' everything unchanged. Each line is matched against UIDS by exact string comparison. Only the
    ''' first matching player is updated, and lines whose UID matches nobody are ignored. Every line
    ''' needs all of its fields, twelve for batters and three for pitchers, because the parse
    ''' indexes them directly.
    ''' </summary>
    Public Function fLoadRaftUsage() As Boolean
        Dim sFileName As String = glUserPath & "Seasons\" & glYear & "\RAFTUsageNEWB.txt"

        ' Return 0 converts to False for the Boolean result.
        If File.Exists(sFileName) = False Then Return 0

        Dim sLine As String
        Dim sParse As String()

        Dim fs As FileStream = New FileStream(sFileName, FileMode.Open)
        Dim m_streamWriter As StreamReader = New StreamReader(fs)
        Dim i As Integer
        Dim l As Integer

        With m_streamWriter
            Do Until .EndOfStream
                sLine = .ReadLine()
                sParse = Split(sLine, ",")
                With glBattersDB
                    For l = 1 To glBattersDB.Count - 1
                        With glBattersDB(l)
                            ' Lookup is a linear scan per line, so the cost grows with lines times
                            ' players.
                            If sParse(0) = .UIDS Then
                                For i = 0 To 10
                                    ' Val reads the leading number of each field; an empty or
                                    ' non-numeric field becomes 0.
                                    .Profile.ScaleFG(i) = Val(sParse(i + 1))
                                Next
                                Exit For
                            End If
                        End With
                    Next
                End With
            Loop
        End With

        m_streamWriter.Close()
        fs.Close()

        sFileName = glUserPath & "Seasons\" & glYear & "\RAFTUsageNEWP.txt"

        ' When only the pitcher file is missing, the batter values have already been applied
        ' before False is returned. ResetSeason then falls through to SetRAFTTop, which rewrites
        ' the batters listed in RAFTUsage.txt.
        If File.Exists(sFileName) = False Then Return 0

        fs = New FileStream(sFileName, FileMode.Open)
        m_streamWriter = New StreamReader(fs)

        With m_streamWriter
            Do Until .EndOfStream
                sLine = .ReadLine()
                sParse = Split(sLine, ",")
                With glPitchersDB
                    For l = 1 To glPitchersDB.Count - 1
                        With glPitchersDB(l)
                            If sParse(0) = .UIDS Then

                                ' Field 1 is the start count and field 2 the starter slot,
                                ' matching what SaveRaftUsage writes.
                                .Profile.ScaleGS = Val(sParse(1))
                                .Profile.StarterP = Val(sParse(2))
                                Exit For
                            End If
                        End With
                    Next
                End With
            Loop
        End With

        m_streamWriter.Close()
        fs.Close()
        ' Reached only after both files have been read.
        Return True
    End Function

    ''' <summary>
    ''' Builds usage from RAFTUsage.txt, whose lines hold a UID, a primary position (field 1), one
    ''' or two secondary position digits (field 2) and a starter slot (field 3). The file is read in
    ''' three passes: primary positions, then secondary ones, then pitcher starts. Between the
    ''' second and third passes, each position is topped up toward 162 team games. aTeamPos keeps
    ''' the games already assigned per team and position, so later assignments only take what is
    ''' left of the 162. The result is saved through SaveManager_V4 for every team.
    ''' </summary>
    Public Sub SetRAFTTop()
        If File.Exists(glUserPath & "Seasons\" & glYear & "\RAFTUsage.txt") = False Then Return
        Dim fs As FileStream = New FileStream(glUserPath & "Seasons\" & glYear & "\RAFTUsage.txt", FileMode.Open)
        Dim m_streamWriter As StreamReader = New StreamReader(fs)
        Dim i As Integer
        Dim l As Integer
        Dim sParse As String()
        Dim sLine As String
        ' Object elements start as Nothing, which late-bound addition treats as zero. Rows are
        ' team numbers, and columns 0 to 10 are positions.
        Dim aTeamPos(glTeamsDB.Count - 1, 10) As Object

        With m_streamWriter
            'RUN THROUGH RAFTUSAGE_NEW AND SET BATTERS TO RAFT 1 FOR EACH TEAM
            Do Until .EndOfStream
                sLine = .ReadLine()
                sParse = Split(sLine, ",")

                For i = 1 To glBattersDB.Count - 1
                    With glBattersDB(i)
                        If .UIDS = sParse(0) Then
                            'initialize the 162 games to zero.
                            For l = 0 To 10
                                ' Only batters listed in the file are zeroed; batters not in the
                                ' file keep their current ScaleFG values.
                                .Profile.ScaleFG(l) = 0
                            Next
                            'set raft 1 position to 80% of his lineupg and use it to update the games limit. 
                            If Val(sParse(1)) > 0 Then
                                ' The primary position gets 80% of the batter's lineup games,
                                ' rounded. For example, LineupG(0,0) = 150 gives 120, which also
                                ' becomes the total ScaleFG(0) and is added to the team's tally
                                ' for that position. A primary value of 0 or less leaves the
                                ' batter at zero everywhere.
                                .Profile.ScaleFG(Val(sParse(1))) = Math.Round(.Stats.LineupG(0, 0) * 0.8, 0)
                                .Profile.ScaleFG(0) = .Profile.ScaleFG(Val(sParse(1)))
                                aTeamPos(.Team, Val(sParse(1))) += .Profile.ScaleFG(0) 'added for best of
                            End If
                            Exit For
                        End If
                    End With
                Next
            Loop
        End With

        'NOW ITERATE THE SECOND COLUMN AND ADJUST OTHER PLAYERS
        m_streamWriter.Close()
        fs.Close()

        fs = New FileStream(glUserPath & "Seasons\" & glYear & "\RAFTUsage.txt", FileMode.Open)
        m_streamWriter = New StreamReader(fs)
        Dim eGames As Integer

        With m_streamWriter
            Do Until .EndOfStream
                sLine = .ReadLine()
                sParse = Split(sLine, ",")
                For i = 1 To glBattersDB.Count - 1
                    With glBattersDB(i)
                        If .UIDS = sParse(0) Then
                            ' A secondary position gets whatever the position still lacks out of
                            ' 162. It is capped so the batter's total never exceeds his lineup
                            ' games.
                            If Val(sParse(2)) > 0 Then
                                If Val(sParse(2)) < 11 Then
                                    eGames = 162 - aTeamPos(.Team, Val(sParse(2)))
                                    ' For example, if a position already has 100 games and the
                                    ' batter has 150 lineup games with 120 assigned, the shortfall
                                    ' of 62 is cut to 30.
                                    If eGames + .Profile.ScaleFG(0) > .Stats.LineupG(0, 0) Then eGames = .Stats.LineupG(0, 0) - .Profile.ScaleFG(0)
                                    .Profile.ScaleFG(Val(sParse(2))) = eGames
                                    .Profile.ScaleFG(0) += eGames
                                    aTeamPos(.Team, Val(sParse(2))) += eGames 'added for best of
                                Else
                                    ' A value of 11 or more names two positions, read as its first
                                    ' and last digits. For example, "37" means positions 3 and 7;
                                    ' any middle digit is not read.
                                    Dim field1 As Integer = Val(Microsoft.VisualBasic.Left(sParse(2), 1))
                                    eGames = 162 - aTeamPos(.Team, field1)
                                    If eGames + .Profile.ScaleFG(0) > .Stats.LineupG(0, 0) Then eGames = .Stats.LineupG(0, 0) - .Profile.ScaleFG(0)
                                    .Profile.ScaleFG(field1) = eGames
                                    .Profile.ScaleFG(0) += eGames
                                    aTeamPos(.Team, field1) += eGames 'added for best of

                                    Dim field2 As Integer = Val(Microsoft.VisualBasic.Right(sParse(2), 1))
                                    ' A trailing 0 stands for position 10, so "20" means positions
                                    ' 2 and 10. The value "10" alone stays in the single-position
                                    ' branch above.
                                    If field2 = 0 Then field2 = 10
                                    eGames = 162 - aTeamPos(.Team, field2)
                                    If eGames + .Profile.ScaleFG(0) > .Stats.LineupG(0, 0) Then eGames = .Stats.LineupG(0, 0) - .Profile.ScaleFG(0)
                                    .Profile.ScaleFG(field2) = eGames
                                    .Profile.ScaleFG(0) += eGames
                                    aTeamPos(.Team, field2) += eGames 'added for best of
                                End If
                            End If
                            Exit For
                        End If
                    End With
                Next
            Loop
        End With

        m_streamWriter.Close()
        fs.Close()

        'VERIFY THAT ALL POSITIONS ARE FILLED IF NOT, GIVE TO BEST AVAILBLE PLAYER NOW USING TEAMPOS
        For i = 1 To glTeamsDB.Count - 1
            ' For each team and position 1 to 10, adds up the assigned games. If the sum is not
            ' 162, the difference goes to batters who already play that position, in collection
            ' order. Each one takes at most his free games, meaning lineup games minus his
            ' assigned total.
            For x = 1 To 10
                Dim cGames As Integer = 0
                For l = 1 To glBattersDB.Count - 1
                    With glBattersDB(l)
                        If .Team = i Then
                            cGames += .Profile.ScaleFG(x)
                        End If
                    End With
                Next
                ' When the sum is above 162, mGames is negative. The first holder with free games
                ' then has the excess subtracted, because FreePos is clamped down to mGames. For
                ' example, 167 assigned gives mGames = -5, and that player loses 5.
                If cGames <> 162 Then
                    Dim mGames As Integer = 162 - cGames
                    If glTeamsDB(i).Name = "San Francisco" And x = 3 Then x = x

                    For l = 1 To glBattersDB.Count - 1
                        With glBattersDB(l)
                            If .Team = i Then
                                If .Profile.ScaleFG(x) > 0 Then
                                    ' Free games are what remain of the batter's lineup games
                                    ' after the usage already assigned to him.
                                    Dim FreePos As Integer = glBattersDB(l).Stats.LineupG(0, 0) - glBattersDB(l).Profile.ScaleFG(0)
                                    If FreePos > 0 Then
                                        If FreePos > mGames Then FreePos = mGames
                                        .Profile.ScaleFG(x) += FreePos
                                        .Profile.ScaleFG(0) += FreePos
                                        mGames -= FreePos
                                        ' Writes each transfer to the debug output for checking
                                        ' team totals.
                                        Debug.Print(glTeamsDB(i).Name & " POS " & x & " " & .sName & " + " & FreePos & " to " & .Profile.ScaleFG(x))
                                    End If
                                End If
                            End If
                        End With
                    Next
                End If
            Next
        Next

        ' Third pass over the same file, now matched against pitchers by UIDS, so one file can
        ' hold both batter and pitcher rows. Field 3 must be present on every line.
        fs = New FileStream(glUserPath & "Seasons\" & glYear & "\RAFTUsage.txt", FileMode.Open)
        m_streamWriter = New StreamReader(fs)
        Dim dPos As Double

        With m_streamWriter
            Do Until .EndOfStream
                sLine = .ReadLine()
                sParse = Split(sLine, ",")
                For i = 1 To glPitchersDB.Count - 1
                    With glPitchersDB(i)
                        If .UIDS = sParse(0) Then

                            ' A starter slot of 0 gives no starts and leaves StarterP unchanged.
                            ' Slots 1 and 2 get 33 starts and any other slot gets 32, and the slot
                            ' number is stored in StarterP.
                            If Val(sParse(3)) = 0 Then
                                .Profile.ScaleGS = 0
                            Else
                                dPos = Val(sParse(3))
                                If dPos = 1 Or dPos = 2 Then
                                    .Profile.ScaleGS = 33
                                Else
                                    .Profile.ScaleGS = 32
                                End If
                                .Profile.StarterP = Val(sParse(3))
                            End If
                            Exit For
                        End If
                    End With
                Next
            Loop
        End With

        m_streamWriter.Close()
        fs.Close()

        Dim w As Integer
        ' Turns profile use on for every team and saves each team's manager data so the new usage
        ' takes effect.
        For w = 1 To glTeamsDB.Count - 1 'GBLSAVE IS NOT SORTED CORRECTLY.
            glTeamsDB(w).Profile.UseProfile = True
            SaveManager_V4(w)
        Next
    End Sub

    Public Sub ResetRosters()

        ' Only applies with Roster25 on and a schedule that has games; teams with ControlNew set
        ' are left alone.
        If glSeasonOptions.Roster25 = True And glScheduleDB.Count > 1 Then
            For i = 1 To glTeamsDB.Count - 1
                If glTeamsDB(i).ControlNew = False Then ResetRoster25Trade(i)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Counts, for each player, the team's scheduled games (slots 1 to 200) on which the player's
    ''' INJ(x, 0) is non-zero. For example, 10 such games on a 162-game schedule gives an InjRating
    ''' of 10. It needs glTeamGamesDB built by SetTeamGames and INJ arrays with at least 201 rows.
    ''' Players with Team 0 use the team-0 entry that SetTeamGames also creates.
    ''' </summary>
    Public Sub SetAvailability()
        Dim l As Integer
        Dim x As Integer

        For l = 1 To glBattersDB.Count - 1
            glBattersDB(l).InjRating = 0
            For x = 1 To 200
                ' Games(x) holds a schedule index, which starts at 1, so a value above 0 means the
                ' team has a game in that slot.
                If glTeamGamesDB(glBattersDB(l).Team).Games(x) > 0 Then
                    If glBattersDB(l).Profile.INJ(x, 0) <> 0 Then
                        glBattersDB(l).InjRating += 1
                    End If
                End If
            Next x
        Next l

        ' Same count for pitchers, using their own injury arrays.
        For l = 1 To glPitchersDB.Count - 1
            glPitchersDB(l).InjRating = 0
            For x = 1 To 200
                If glTeamGamesDB(glPitchersDB(l).Team).Games(x) > 0 Then
                    If glPitchersDB(l).Profile.INJ(x, 0) <> 0 Then
                        glPitchersDB(l).InjRating += 1
                    End If
                End If
            Next x
        Next l
    End Sub

    ''' <summary>
    ''' Does nothing unless a playoff has been set up. Otherwise it restores the playoff team slots
    ''' 1 to 62 from their saved originals and drops scheduled games in rounds after StartRound.
    ''' </summary>
    Public Sub ClearPlayoff()
        Dim p As Integer
        Dim s As Integer

        'CLEAR OUT PLAYOFF IF IT EXISTS
        If glMiscDB.Playoff = True Then

            'RESET POTEAMS TO ORIGINAL VALUES PRIOR TO GENERATION
            For p = 1 To 62
                glPlayoff.POTeams(p) = glPlayoff.POTeamsOriginal(p)
            Next p

            ' Walking backward means RemoveAt never shifts an entry that is still to be checked.
            For s = glScheduleDB.Count - 1 To 1 Step -1
                If glScheduleDB(s).Round > glPlayoff.StartRound Then
                    glScheduleDB.RemoveAt(s)
                End If
            Next s
        End If
    End Sub
    'RESET STANDINGS
    Public Sub ClearStandings()
        ' Rebuilds the standings as blank records. The second list, glStandingsDB_C, is filled
        ' only when some scheduled game has type 2.
        Dim StandingsDB As c_StandingsDB
        glStandingsDB.Clear()
        glStandingsDB_C.Clear()

        'CREATE EMPTY RECORD FOR EACH TEAM
        Dim bDualLeague As Boolean = False
        ' One type-2 game anywhere in the schedule is enough to build the second set of standings.
        For i = 1 To glScheduleDB.Count - 1
            If glScheduleDB(i).type = 2 Then
                bDualLeague = True
                Exit For
            End If
        Next
        'ADD AN EMPTY STANDINGS FOR EACH TEAM FOR FED LEAGUE
        ' AS WELL AS NL/AL IF NEEDED.
        For i = 0 To glTeamsDB.Count - 1
            ' Filling from index 0 makes each team's standings index equal its team number.
            StandingsDB = New c_StandingsDB
            glStandingsDB.Add(StandingsDB)
            If bDualLeague = True Then
                StandingsDB = New c_StandingsDB
                glStandingsDB_C.Add(StandingsDB)
            End If
        Next
    End Sub
    'CLEAR UIDS
    Public Sub ClearUID()
        ' Zeroes every per-UID tally (bat, pitch, fielding and the per-team split arrays) from
        ' index 1 on.
        With glUIDDB

            For c = 1 To glUIDDB.Count - 1
                .Item(c).BatID = 0
                .Item(c).PitchID = 0

                For t = 0 To 9
                    .Item(c).FieldID(t) = 0
                Next

                For x = 0 To 5
                    .Item(c).TeamBT(x) = 0
                    .Item(c).TeamBS(x) = 0
                    .Item(c).TeamPT(x) = 0
                    .Item(c).TeamPS(x) = 0

                    For t = 0 To 9
                        .Item(c).TeamFT(x, t) = 0
                        .Item(c).TeamFS(x, t) = 0
                    Next
                Next
                ' Resets the per-game string to 200 '0' characters, one for each game slot.
                .Item(c).Games = New String("0"c, 200)
            Next

        End With

    End Sub

    'CLEAR TEAMS
    Public Sub ClearTeams()
        ' Clears lineups 1 to 4 and the starter slots 0 to 5, blanks L10, and renumbers DivPos by
        ' team order within each division. It writes into glStandingsDB, so ClearStandings must
        ' already have created an entry for every team.
        Dim DivCounter(glDivDB.Count - 1) As Integer
        With glTeamsDB

            For c = 1 To glTeamsDB.Count - 1
                .Item(c).Lineups(1) = 0
                .Item(c).Lineups(2) = 0
                .Item(c).Lineups(3) = 0
                .Item(c).Lineups(4) = 0
                glStandingsDB(c).L10 = ""
                'sets divpos
                DivCounter(.Item(c).Div) += 1
                ' The first team found in a division gets 1, the next 2, and so on. For example,
                ' teams 1 and 2 in division 1 and team 3 in division 2 get 1, 2 and 1.
                glStandingsDB(c).DivPos = DivCounter(.Item(c).Div)
                ' With Champ on, the second standings list gets the same position, so it must hold
                ' an entry for each team.
                If glSeasonOptions.Champ = True Then glStandingsDB_C(c).DivPos = DivCounter(.Item(c).Div)

                For T2 = 0 To 5
                    .Item(c).Starters(T2) = 0
                Next
            Next
        End With
    End Sub

    'CLEAR STATS
    Public Sub ClearStats()
        ' Empties and re-creates the stat containers. Game logs, index logs and hit-streak rows
        ' are made one per UID and team logs one per team, each starting at index 0.
        Dim X As Integer

        glGameLog_P.Clear()
        glGameLog_B.Clear()

        'RESIZE AND RE-WRITES POSITION 1 VALUES FOR LOGS
        For X = 0 To glUIDDB.Count - 1
            ' A fresh object is made for each list entry so no two UIDs share a game log.
            Dim tGamesB As New c_TGames_COL
            glGameLog_B.Add(tGamesB)

            Dim tGamesP As New c_TGames_COL
            glGameLog_P.Add(tGamesP)
        Next

        'RESIZE AND RE-WRITE GLTGBDB
        glTGBDB.Clear()
        ' One 10 by 200 team game-stat block for each team.
        For X = 0 To glTeamsDB.Count - 1
            Dim tGamesB_COL As New c_Stats2_COL(10, 200)
            glTGBDB.Add(tGamesB_COL)
        Next
        'RESET TSTATS
        'FOR BATTING STATS
        glTStatsB.Clear()
        glTStatsP.Clear()
        glTStatsF.Clear()
        glPStatsB.Clear()
        glPStatsP.Clear()
        glPStatsF.Clear()

        'FOR OPPONENT BATTING STATS
        glPTStatsB.Clear()
        glPTStatsP.Clear()
        glPTStatsF.Clear()

        glLogB.Clear()
        glLogP.Clear()

        'created to handle LG stats
        glLogB.Add(New c_Stats1_COL(65))
        ' Each log gets a single 65-wide entry at index 0, which holds league-level totals.
        glLogP.Add(New c_Stats1_COL(65))

        'ADDS TLADD, PLADD, AND OLADD WHEN DUALING LEAGUES EXIST
        Dim newStats3_COL As New c_Stats3_COL(45, 2, glConfDB.Count - 1)
        ' The upper bound is glTeamsDB.Count itself, inclusive, so these three lists hold Count +
        ' 1 entries.
        For X = 0 To glTeamsDB.Count()
            newStats3_COL = New c_Stats3_COL(45, 2, glConfDB.Count - 1)
            glTStatsB.Add(newStats3_COL)
            newStats3_COL = New c_Stats3_COL(45, 2, glConfDB.Count - 1)
            glTStatsP.Add(newStats3_COL)
            newStats3_COL = New c_Stats3_COL(25, glConfDB.Count - 1, 9)
            glTStatsF.Add(newStats3_COL)
        Next
        'FOR PLADD TO SORT ALL ADDITIONAL STATS, ADDS AN ARRAY POSITION
        newStats3_COL = New c_Stats3_COL(45, 2, glConfDB.Count - 1)
        ' The player-level and opponent lists each get a single entry whose size depends on the
        ' number of conferences.
        glPStatsB.Add(newStats3_COL)
        newStats3_COL = New c_Stats3_COL(45, 2, glConfDB.Count - 1)
        glPStatsP.Add(newStats3_COL)
        Dim statsC2Col As New c_Stats2_COL(25, glConfDB.Count - 1)
        glPStatsF.Add(statsC2Col)
        newStats3_COL = New c_Stats3_COL(45, 2, glConfDB.Count - 1)
        glPTStatsB.Add(newStats3_COL)
        newStats3_COL = New c_Stats3_COL(45, 2, glConfDB.Count - 1)
        glPTStatsP.Add(newStats3_COL)
        statsC2Col = New c_Stats2_COL(25, glConfDB.Count - 1)
        glPTStatsF.Add(statsC2Col)
        glRTS = New c_RTSDB

        'CREATE HITSTREAK DB
        glHighlightsDB.Clear()
        glBatStreaksDB.Clear()
        ' Four counters per UID hold the batting streak data.
        For X = 0 To glUIDDB.Count - 1
            Dim c1_Col As New c_Stats1_COL(4)
            glBatStreaksDB.Add(c1_Col)
        Next X

    End Sub

    'CLEAR SCHEDULE
    Public Sub ClearSchedule(ByVal bRefresh As Boolean)
        ' Clears the results of every scheduled game (scores, pitchers of record, MVP, flags) and
        ' marks each game scorable. On a full reset it also drops the trailing run of games with
        ' negative Game_No.
        With glScheduleDB
            For X = 1 To glScheduleDB.Count - 1
                .Item(X).HRString = ""
                .Item(X).MVPString = ""
                .Item(X).inn = 0

                For Y = 0 To 9
                    .Item(X).Score(Y, 0) = 0
                    .Item(X).Score(Y, 1) = 0
                Next

                .Item(X).Archived = False
                .Item(X).inProgress = False
                .Item(X).Entered = False
                .Item(X).Cancelled = False
                .Item(X).CanScore = True
                .Item(X).Called = 0
                .Item(X).wp = 0
                .Item(X).LP = 0
                .Item(X).sP = 0
                .Item(X).WPWin = 0
                .Item(X).LPWin = 0
                .Item(X).SPS = 0
                .Item(X).WPLoss = 0
                .Item(X).LPLoss = 0
                .Item(X).BestPlay = 0
                .Item(X).BestPlayNo = 0
                .Item(X).FanRating = 0
                .Item(X).GameLength = 0
                .Item(X).MVP = 0
                .Item(X).MVPTeam = 0
                .Item(X).TeamRecord(0, 0) = 0
                .Item(X).TeamRecord(1, 0) = 0
                .Item(X).TeamRecord(2, 0) = 0
                .Item(X).TeamRecord(0, 1) = 0
                .Item(X).TeamRecord(1, 1) = 0
                .Item(X).TeamRecord(2, 1) = 0
            Next
            ' Removal walks back from the end and stops at the first game whose Game_No is not
            ' negative. For example, a schedule ending 160, 161, -1, -2 loses the last two games;
            ' negative games placed earlier are kept.
            If bRefresh = False Then
                'REMOVE GENERATED GAMES AND ASSOCIATED DATA FOR NEW SEASON IF NOT PARTIAL
                For X = glScheduleDB.Count - 1 To 1 Step -1
                    If glScheduleDB(X).Game_No < 0 Then
                        .RemoveAt(X)
                    Else
                        Exit For
                    End If
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Builds the per-team game index. Games(0) is the team's game count, and Games(1..n) hold
    ''' schedule indexes in schedule order.
    ''' </summary>
    Public Sub SetTeamGames()
        glTeamGamesDB.Clear()
        'TO FIX MISSING INFO DUE TO INCORRECT FEED OF SCHEDULE
        '- ADDED WHEN CUSTOM SCHEDULE CREATED FOR EPL
        For X = 1 To glScheduleDB.Count - 1
            If glScheduleDB(X).Team(0) > 14 Then
            End If
            If glScheduleDB(X).Team(1) > 14 Then
            End If
        Next

        ' Lists are created from index 0, so each team's list sits at its team number.
        For Y = 0 To glTeamsDB.Count - 1
            Dim tmpCol As New c_TGames_COL
            glTeamGamesDB.Add(tmpCol)
        Next

        Dim iCter(glTeamsDB.Count - 1) As Integer

        ' Each game is added to both its teams. For example, if schedule game 1 is team 3 against
        ' team 5, both teams get Games(1) = 1 and a count of 1.
        For X = 1 To glScheduleDB.Count - 1
            For Y = 0 To 1
                iCter(glScheduleDB(X).Team(Y)) += 1
                ' iCter holds each team's next free slot, so games fill slots 1, 2, 3 and so on in
                ' the order they appear in the schedule.
                glTeamGamesDB(glScheduleDB(X).Team(Y)).Games(iCter(glScheduleDB(X).Team(Y))) = X
                glTeamGamesDB(glScheduleDB(X).Team(Y)).Games(0) += 1

            Next
        Next
    End Sub

    ''' <summary>
    ''' Sets default usage targets from each player's real stats, skipping players on teams marked
    ''' Drafted. The scale factor is TradePct / 100 when TradePct is positive, and 1 otherwise.
    ''' </summary>
    Public Sub ResetUsage()
        Dim xP As Integer
        Dim cPA As Single
        Dim LOUIS As Single
        Dim team As Integer
        'BATTERS

        Dim Continue_Rtn As Boolean

        For xP = 1 To glBattersDB.Count - 1
            Continue_Rtn = True
            team = glBattersDB(xP).Team
            ' The range check keeps the Drafted lookup inside glTeamsDB. Players with Team 0 or an
            ' out-of-range team are always processed.
            If team > 0 And team <= glTeamsDB.Count - 1 Then If glTeamsDB(team).Drafted Then Continue_Rtn = False
            If Continue_Rtn Then

                'SET PA TO ZERO BASED UPON TRADEPCT
                glBattersDB(xP).Profile.ScaleFG(0) = 0
                cPA = 1
                ' For example, TradePct 50 gives a factor of 0.5.
                If glBattersDB(xP).TradePct > 0 Then
                    cPA = CSng(glBattersDB(xP).TradePct / 100)
                End If

                If glBattersDB(xP).Games = 0 Then
                    LOUIS = 1 'to account for spring training, team date file has not been made.
                Else
                    LOUIS = CSng(162 / glBattersDB(xP).Games)
                End If
                ' LOUIS is forced to 1 after it is computed, so the games-based value has no
                ' effect on cPA.
                LOUIS = 1 'stop recreating new profile each season based upon experience. 
                cPA = cPA * LOUIS

                'SET PA TO ACTUAL LINEUPG/TEAMGAMES * TRADE%
                For t = 2 To 10
                    ' Positions 2 to 10 are set and summed into ScaleFG(0); ScaleFG(1) is not
                    ' touched here. Int truncates, so 141 lineup games at 0.5 give 70.
                    glBattersDB(xP).Profile.ScaleFG(t) = Int(glBattersDB(xP).Stats.LineupG(t, 0) * cPA)
                    glBattersDB(xP).Profile.ScaleFG(0) += Int(glBattersDB(xP).Stats.LineupG(t, 0) * cPA)
                Next

                ' The plate-appearance target uses the same factor on Real_T(18).
                glBattersDB(xP).Profile.ScalePA = Int(glBattersDB(xP).Stats.Real_T(18) * cPA)

            End If

        Next

        'PITCHERS = SAME AS BAT EXCEPT < 1= 1, BECAUSE DON'T WANT 0 RESERVE IN BULLPEN
        For xP = 1 To glPitchersDB.Count - 1
            Continue_Rtn = True
            team = glPitchersDB(xP).Team
            If team > 0 And team <= glTeamsDB.Count - 1 Then If glTeamsDB(team).Drafted Then Continue_Rtn = False

            If Continue_Rtn Then
                cPA = 1
                If glPitchersDB(xP).TradePct > 0 Then
                    cPA = CSng(glPitchersDB(xP).TradePct / 100)
                End If
                If glPitchersDB(xP).Games = 0 Then
                    LOUIS = 1 'to account for spring training, team date file has not been made.
                Else
                    LOUIS = CSng(162 / glPitchersDB(xP).Games)
                End If
                LOUIS = 1
                cPA = cPA * LOUIS
                ' Pitchers get start and inning targets from Real_T(4) and Real_T(8) with the same
                ' truncating scale.
                glPitchersDB(xP).Profile.ScaleGS = Int(glPitchersDB(xP).Stats.Real_T(4) * cPA)
                glPitchersDB(xP).Profile.ScaleIP = Int(glPitchersDB(xP).Stats.Real_T(8) * cPA)

            End If

        Next

    End Sub

    'MOVES DUAL FIELDING/HITTING CARDS INTO CORRECT HITTING VERSION
    Public Sub SplitCards()

        'FIRST THE BATTERS
        If glBatCardsDB.Count > 0 Then
            ' A card applies only when its Team matches the SplitCards mode: Team 0 when split
            ' cards are off, and a non-zero Team when they are on. There is no Exit For, so every
            ' database row with the same trimmed UIDS and Year (and, with split cards, the same
            ' team) receives the card.
            For r = 0 To glBatCardsDB.Count - 1
                Dim Rd As c_BattersDB = glBatCardsDB(r)

                'CHECK THAT APPROPRIATE CARD TATES (TEAM = 0) IF NO SPLITCARDS
                ' OR (TEAM <> 0) IF SPLITCARDS.
                Dim bTeam As Boolean = False
                ' These two tests choose which cards are used at all in the current mode.
                If Rd.Team = 0 And glSeasonOptions.SplitCards = False Then
                    bTeam = True
                End If
                If Rd.Team <> 0 And glSeasonOptions.SplitCards = True Then
                    bTeam = True
                End If
                If bTeam = True Then

                    For r1 = 1 To glBattersDB.Count - 1
                        ' The UIDs are trimmed before comparison, so trailing spaces in either
                        ' value do not prevent a match.
                        If Trim(glBattersDB(r1).UIDS) = Trim(Rd.UIDS) And glBattersDB(r1).Year = Rd.Year Then

                            'CHECK THAT APPROPRATE TEAM MATCHED
                            bTeam = False
                            If glSeasonOptions.SplitCards = False And Rd.Team = 0 Then
                                bTeam = True
                            End If
                            ' With split cards on, the player's team must equal the card's team,
                            ' which ties each split card to one stint.
                            If glSeasonOptions.SplitCards = True And glBattersDB(r1).Team = Rd.Team Then
                                bTeam = True
                            End If
                            If bTeam = True Then
                                glBattersDB(r1).Bats = Rd.Bats
                                glBattersDB(r1).Bunt = Rd.Bunt
                                ' Real_T(38) records whether the player's data came from a split
                                ' card (1) or from the full-season card (0).
                                If glSeasonOptions.SplitCards = True Then
                                    glBattersDB(r1).Stats.Real_T(38) = 1
                                Else
                                    glBattersDB(r1).Stats.Real_T(38) = 0
                                End If

                                'ADD CHECK SO TEAM IS CORREECT.
                                For F1 = 0 To 9
                                    glBattersDB(r1).Fielding(F1) = Rd.Fielding(F1)
                                    ' A zero base error value is filled from the copied error
                                    ' value, so FError_Base is never left at 0 when the card has
                                    ' an error rating.
                                    If glBattersDB(r1).Fielding(F1).FError_Base = 0 Then glBattersDB(r1).Fielding(F1).FError_Base = glBattersDB(r1).Fielding(F1).FError
                                Next F1

                                'NOTE TEAM REPLACEMENTS ON TEAM CONSOLIDATIONS
                                If Trim(glBattersDB(r1).UIDS) = "madlobi01" And glBattersDB(r1).Year = 1979 Then
                                    ' For one hard-coded UIDS and year, when the card's team is
                                    ' 20, the fielding ratings at positions 3 and 4 are zeroed
                                    ' after the copy.
                                    Select Case Rd.Team
                                        Case 20
                                            glBattersDB(r1).Fielding(3).Def = 0
                                            glBattersDB(r1).Fielding(3).FError = 0
                                            glBattersDB(r1).Fielding(4).Def = 0
                                            glBattersDB(r1).Fielding(4).FError = 0
                                    End Select
                                End If

                                For f2 = 0 To 6
                                    glBattersDB(r1).HR(f2) = Rd.HR(f2)
                                Next f2
                                'added to stop chart file from loading. 
                                For f3 = 0 To 6
                                    For f4 = 0 To 6
                                        ' Jump, Speed and Steal are single values, so writing them
                                        ' inside the matrix loop gives the same result as writing
                                        ' them once.
                                        glBattersDB(r1).Jump = Rd.Jump
                                        glBattersDB(r1).Matrix(f3, f4) = Rd.Matrix(f3, f4)
                                        glBattersDB(r1).Matrix1(f3, f4) = Rd.Matrix1(f3, f4)
                                        glBattersDB(r1).MatrixBP(f3, f4) = Rd.MatrixBP(f3, f4)
                                        glBattersDB(r1).MatrixRL(f3, f4) = Rd.MatrixRL(f3, f4)
                                        glBattersDB(r1).Speed = Rd.Speed
                                        glBattersDB(r1).Steal = Rd.Steal
                                    Next f4
                                Next f3
                            End If
                        End If
                    Next
                End If
            Next r
        End If

        'THEN THE PITCHERS
        If glPitchCardsDB.Count > 0 Then
            ' Pitcher cards are chosen and matched by the same Team, UIDS and Year rules as
            ' batters, and every matching row is updated.
            For r1 = 0 To glPitchCardsDB.Count - 1

                Dim RdP As c_PitchersDB = glPitchCardsDB(r1)

                'CHECK THAT APPROPRIATE CARD TATES (TEAM = 0) IF NO SPLITCARDS
                ' OR (TEAM <> 0) IF SPLITCARDS.
                Dim bTeam1 As Boolean = False
                If RdP.Team = 0 And glSeasonOptions.SplitCards = False Then
                    bTeam1 = True
                End If
                If RdP.Team <> 0 And glSeasonOptions.SplitCards = True Then
                    bTeam1 = True
                End If
                If bTeam1 = True Then


                    For r2 = 1 To glPitchersDB.Count - 1
                        ' Trimmed UIDS plus Year identify the pitcher; the team check follows.
                        If Trim(glPitchersDB(r2).UIDS) = Trim(RdP.UIDS) And glPitchersDB(r2).Year = RdP.Year Then
                            'CHECK THAT APPROPRATE TEAM MATCHED
                            bTeam1 = False
                            If glSeasonOptions.SplitCards = False And RdP.Team = 0 Then
                                bTeam1 = True
                            End If
                            If glSeasonOptions.SplitCards = True And glPitchersDB(r2).Team = RdP.Team Then
                                bTeam1 = True
                            End If
                            If bTeam1 = True Then

                                ' The split-card flag is stored in Real_T(38), as for batters.
                                If glSeasonOptions.SplitCards = True Then
                                    glPitchersDB(r2).Stats.Real_T(38) = 1
                                Else
                                    glPitchersDB(r2).Stats.Real_T(38) = 0
                                End If

                                glPitchersDB(r2).BatHand = RdP.BatHand
                                glPitchersDB(r2).Bunt = RdP.Bunt
                                glPitchersDB(r2).BCard = RdP.BCard
                                glPitchersDB(r2).BF = RdP.BF

                                'NETER EXCLUDE EXIST

                                glPitchersDB(r2).Fielding = RdP.Fielding
                                ' Fills a zero base error value from the copied error value.
                                If glPitchersDB(r2).Fielding.FError_Base = 0 Then glPitchersDB(r2).Fielding.FError_Base = glPitchersDB(r2).Fielding.FError


                                glPitchersDB(r2).Hold = RdP.Hold
                                For f1 = 0 To 6
                                    For f4 = 0 To 2
                                        glPitchersDB(r2).HR(f1, f4) = RdP.HR(f1, f4)
                                    Next f4
                                Next f1

                                'Added to match POL and front defense.  

                                glPitchersDB(r2).Jump = RdP.Jump
                                glPitchersDB(r2).Relief = RdP.Relief
                                glPitchersDB(r2).ReliefBonus = RdP.ReliefBonus
                                glPitchersDB(r2).RRLL = RdP.RRLL
                                glPitchersDB(r2).GBFB = RdP.GBFB
                                glPitchersDB(r2).Start = RdP.Start
                                glPitchersDB(r2).StartBonus = RdP.StartBonus

                                glPitchersDB(r2).Speed = RdP.Speed
                                glPitchersDB(r2).Steal = RdP.Steal
                                glPitchersDB(r2).Throws = RdP.Throws
                                ' The hard-coded overrides below run after Relief and the other
                                ' card values are copied, so they replace the card's values for
                                ' those specific UIDS and years.
                                glPitchersDB(r2).wp = RdP.wp
                                '0.27 familiar add to solve CD player position issue
                                If Trim(glPitchersDB(r2).UIDS) = "masonro01" And glPitchersDB(r2).Year = 1993 Then
                                    glPitchersDB(r2).Relief = 4
                                End If
                                'added for changeups to sole catcher issue with traxexc
                                If Trim(glPitchersDB(r2).UIDS) = "masonro01" And glPitchersDB(r2).Year = 1993 Then
                                    glPitchersDB(r2).Relief = 4
                                End If
                                If Trim(glPitchersDB(r2).UIDS) = "whitsed01" And glPitchersDB(r2).Year = 1979 Then
                                    ' For this pitcher the card's team (0, 20 or 22) chooses the
                                    ' EH and BFBoost values.
                                    Select Case RdP.Team
                                        Case 0
                                            glPitchersDB(r2).EH = 1
                                            glPitchersDB(r2).BFBoost = 4
                                        Case 20
                                            glPitchersDB(r2).EH = 0
                                            glPitchersDB(r2).BFBoost = 0
                                        Case 22
                                            glPitchersDB(r2).EH = 1
                                            glPitchersDB(r2).BFBoost = 3
                                    End Select
                                End If

                                'changes relief role based upon cap era. 
                                If Trim(glPitchersDB(r2).UIDS) = "scottti01" And glPitchersDB(r2).Year = 1993 Then
                                    ' Relief role chosen by the card's team for one UIDS and year.
                                    Select Case RdP.Team
                                        Case 0
                                            glPitchersDB(r2).Relief = 4
                                        Case 28
                                            glPitchersDB(r2).Relief = 5
                                        Case 16
                                            glPitchersDB(r2).Relief = 3
                                    End Select
                                End If

                                ' Both 7 by 7 charts are copied element by element from the card.
                                For f2 = 0 To 6
                                    For f3 = 0 To 6
                                        glPitchersDB(r2).Matrix(f2, f3) = RdP.Matrix(f2, f3)
                                        glPitchersDB(r2).Matrix1(f2, f3) = RdP.Matrix1(f2, f3)
                                    Next f3
                                Next f2
                            End If
                        End If
                    Next
                End If
            Next
        End If


    End Sub

    'UPDATES RATES, PROFILE, AND CHART ON NEW CARD LOAD
    Public Sub CheckBatSplit(ByVal sRos As Integer, ByVal sYear As String)
        'FIRST THE BATTERS
        If glBatCardsDB.Count > 0 Then

            ' Same card rules as SplitCards but for one batter at index sRos. Every matching card
            ' is applied in turn, so when several match, the last one in glBatCardsDB wins.
            For r = 0 To glBatCardsDB.Count - 1

                Dim Rd As c_BattersDB = glBatCardsDB(r)
                'CHECK THAT APPROPRIATE CARD TATES (TEAM = 0) IF NO SPLITCARDS
                ' OR (TEAM <> 0) IF SPLITCARDS.
                Dim bTeam As Boolean = False
                If Rd.Team = 0 And glSeasonOptions.SplitCards = False Then
                    bTeam = True
                End If
                If Rd.Team <> 0 And glSeasonOptions.SplitCards = True Then
                    bTeam = True
                End If
                If bTeam = True Then

                    ' The player must match the card on trimmed UIDS and Year before the team
                    ' check is made.
                    If Trim(glBattersDB(sRos).UIDS) = Trim(Rd.UIDS) And glBattersDB(sRos).Year = Rd.Year Then

                        'CHECK THAT APPROPRATE TEAM MATCHED
                        bTeam = False
                        If glSeasonOptions.SplitCards = False And Rd.Team = 0 Then
                            bTeam = True
                        End If
                        If glSeasonOptions.SplitCards = True And glBattersDB(sRos).Team = Rd.Team Then
                            bTeam = True
                        End If
                        If bTeam = True Then
                            glBattersDB(sRos).Bats = Rd.Bats
                            glBattersDB(sRos).Bunt = Rd.Bunt
                            If glSeasonOptions.SplitCards = True Then
                                glBattersDB(sRos).Stats.Real_T(38) = 1
                            Else
                                glBattersDB(sRos).Stats.Real_T(38) = 0
                            End If

                            'ADD CHECK SO TEAM IS CORREECT.
                            For F1 = 0 To 9
                                glBattersDB(sRos).Fielding(F1) = Rd.Fielding(F1)
                                'KEEPS 1893 HOWELJA01 FROM CONVERTING ERROR TO NONE AND THEN LOADING TO BASE, TRY ONE MORE TIME. 
                                If glBattersDB(sRos).Fielding(F1).FError_Base = 0 Then glBattersDB(sRos).Fielding(F1).FError_Base = glBattersDB(sRos).Fielding(F1).FError

                            Next F1
                            'added to stop chart file from loading.
                            For f1 = 0 To 6
                                ' Copies the HR values and then the charts, which puts the card's
                                ' chart data on the player directly.
                                glBattersDB(sRos).HR(f1) = Rd.HR(f1)
                            Next f1
                            For f3 = 0 To 6
                                For f4 = 0 To 6
                                    glBattersDB(sRos).Jump = Rd.Jump
                                    glBattersDB(sRos).Matrix(f3, f4) = Rd.Matrix(f3, f4)
                                    glBattersDB(sRos).Matrix1(f3, f4) = Rd.Matrix1(f3, f4)
                                    glBattersDB(sRos).MatrixBP(f3, f4) = Rd.MatrixBP(f3, f4)
                                    glBattersDB(sRos).MatrixRL(f3, f4) = Rd.MatrixRL(f3, f4)
                                    glBattersDB(sRos).Speed = Rd.Speed
                                    glBattersDB(sRos).Steal = Rd.Steal
                                Next f4
                            Next f3
                        End If
                    End If
                End If
            Next r

        End If

    End Sub
    'THEN THE PITCHERS
    Public Sub CheckPitchSplit(ByVal sRos As Integer, ByVal sYear As String)

        ' Same card rules as SplitCards for the pitcher at index sRos, with no early exit, so the
        ' last matching card is the one that stays.
        If glPitchCardsDB.Count > 0 Then
            For r = 0 To glPitchCardsDB.Count - 1

                Dim Rd As c_PitchersDB = glPitchCardsDB(r)
                'CHECK THAT APPROPRIATE CARD TATES (TEAM = 0) IF NO SPLITCARDS
                ' OR (TEAM <> 0) IF SPLITCARDS.
                Dim bTeam As Boolean = False
                If Rd.Team = 0 And glSeasonOptions.SplitCards = False Then
                    bTeam = True
                End If
                If Rd.Team <> 0 And glSeasonOptions.SplitCards = True Then
                    bTeam = True
                End If
                If bTeam = True Then

                    ' Matching uses trimmed UIDS and Year, as in the batter version.
                    If Trim(glPitchersDB(sRos).UIDS) = Trim(Rd.UIDS) And glPitchersDB(sRos).Year = Rd.Year Then
                        'CHECK THAT APPROPRATE TEAM MATCHED
                        bTeam = False
                        If glSeasonOptions.SplitCards = False And Rd.Team = 0 Then
                            bTeam = True
                        End If
                        If glSeasonOptions.SplitCards = True And glPitchersDB(sRos).Team = Rd.Team Then
                            bTeam = True
                        End If
                        If bTeam = True Then
                            glPitchersDB(sRos).BatHand = Rd.BatHand
                            glPitchersDB(sRos).Bunt = Rd.Bunt
                            glPitchersDB(sRos).BCard = Rd.BCard
                            glPitchersDB(sRos).BF = Rd.BF

                            If glSeasonOptions.SplitCards = True Then
                                glPitchersDB(sRos).Stats.Real_T(38) = 1
                            Else
                                glPitchersDB(sRos).Stats.Real_T(38) = 0
                            End If
                            'NETER EXCLUDE EXIST

                            glPitchersDB(sRos).Fielding = Rd.Fielding
                            glPitchersDB(sRos).Hold = Rd.Hold
                            If glPitchersDB(sRos).Fielding.FError_Base = 0 Then glPitchersDB(sRos).Fielding.FError_Base = glPitchersDB(sRos).Fielding.FError

                            For f1 = 0 To 6
                                For f4 = 0 To 2
                                    glPitchersDB(sRos).HR(f1, f4) = Rd.HR(f1, f4)
                                Next f4
                            Next f1
                            'added to stop chart file from loading. 
                            glPitchersDB(sRos).Jump = Rd.Jump

                            ' Relief and start ratings are copied before the overrides below,
                            ' which can replace Relief.
                            glPitchersDB(sRos).Relief = Rd.Relief
                            glPitchersDB(sRos).ReliefBonus = Rd.ReliefBonus
                            glPitchersDB(sRos).Start = Rd.Start
                            glPitchersDB(sRos).StartBonus = Rd.StartBonus

                            glPitchersDB(sRos).Speed = Rd.Speed
                            glPitchersDB(sRos).Steal = Rd.Steal
                            glPitchersDB(sRos).Throws = Rd.Throws
                            glPitchersDB(sRos).wp = Rd.wp
                            glPitchersDB(sRos).RRLL = Rd.RRLL
                            glPitchersDB(sRos).GBFB = Rd.GBFB

                            'Added to match POL and front defense.  

                            'for changeups to sole catcher issue with traxexc
                            If Trim(glPitchersDB(sRos).UIDS) = "masonro01" And glPitchersDB(sRos).Year = 1993 Then
                                glPitchersDB(sRos).Relief = 4
                            End If
                            'for 1993 changeups double reliever issue
                            If Trim(glPitchersDB(sRos).UIDS) = "sandesc01" And glPitchersDB(sRos).Year = 1993 Then
                                ' Here the overrides are keyed on the player's own Team, not the
                                ' card's team as in SplitCards. With split cards off, a player on
                                ' a non-zero team therefore does not hit Case 0.
                                Select Case glPitchersDB(sRos).Team
                                    Case 0
                                        glPitchersDB(sRos).Relief = 8
                                    Case 23
                                        glPitchersDB(sRos).Relief = 7
                                End Select
                            End If
                            'changes relief role based upon cap era. 
                            If Trim(glPitchersDB(sRos).UIDS) = "scottti01" And glPitchersDB(sRos).Year = 1993 Then
                                ' Relief role chosen by the player's team for one UIDS and year.
                                Select Case glPitchersDB(sRos).Team
                                    Case 0
                                        glPitchersDB(sRos).Relief = 4
                                    Case 28
                                        glPitchersDB(sRos).Relief = 5
                                    Case 16
                                        glPitchersDB(sRos).Relief = 3
                                End Select
                            End If

                            For f2 = 0 To 6
                                For f3 = 0 To 6
                                    glPitchersDB(sRos).Matrix(f2, f3) = Rd.Matrix(f2, f3)
                                    glPitchersDB(sRos).Matrix1(f2, f3) = Rd.Matrix1(f2, f3)
                                Next f3
                            Next f2
                        End If
                    End If
                End If
            Next
        End If

    End Sub
#End Region
End Module
