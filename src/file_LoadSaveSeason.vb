' Loads or saves one season's whole data set, moving each global table to or from a file in the
' user's seasons folder for glYear. The bLoad flag sets the direction of every LSBinary and LSxml
' call, so one list of paths serves both. A save first works out from the schedule whether the
' season is finished and records that in glSeasonStatus. A plain load then corrects batter,
' pitcher, team, park and card records, reruns derived calculations gated by option flags or
' counters compared with glData, and pads per-player logs up to the UID count. A load from the
' draft skips the corrections and only refreshes derived values.
Imports System.Windows.Input

Partial Module file_LoadSaveSeason

    ''' <summary>
    ''' bLoad defaults to False, so a bare call saves; bFromDraft only changes behaviour when bLoad
    ''' is also True, where it selects the shorter refresh path. Nothing is returned: results land
    ''' in the global tables and glSeasonOptions. The wait cursor set below is cleared again at the
    ''' end of both the draft path and the general path.
    ''' </summary>
    Public Sub LoadSaveSeason(Optional bLoad As Boolean = False, Optional bFromDraft As Boolean = False)
        ' iBreak is a progress marker: stages assign it increasing numbers as the routine
        ' advances, so its value shows which stage was reached last. It does not change what gets
        ' loaded or saved.
        Dim iBreak = 0

        ' The "Single Team Draft" value of glYear takes an empty branch. No folders are made, no
        ' files are read or written, and the cursor is left alone.
        If glYear = "Single Team Draft" Then

        Else

            ' SetSeasonDirs receives the raw glYear before any path in this routine is built from
            ' it, so whatever it prepares is in place before the first file call.
            SetSeasonDirs(glYear)

            ' The wait cursor stays overridden for the whole file pass and for the corrections
            ' that follow. It is reset to Nothing at the end of the draft path and at the end of
            ' the general path.
            Mouse.OverrideCursor = Cursors.Wait

            ' Base folder for the season files. glYear is trimmed and a trailing backslash added
            ' so file names can be appended directly; with glYear "1969" the path is glUserPath &
            ' "seasons\1969\". This variable is later moved into the Stats subfolder, so the order
            ' of the calls below decides which folder each file uses.
            Dim sDir As String = glUserPath & "seasons\" & Trim(glYear) & "\"
            ' Creating the season folder first lets a save of a new season write its files without
            ' failing on a missing directory.
            If Not System.IO.Directory.Exists(sDir) Then

                CreateDir(sDir)

            End If

            iBreak = 1

            ' Only a save recomputes whether the season is over; a load keeps the Finished value
            ' read from SeasonOptions.xml. Finished is set to 2 up front and lowered to 1 by the
            ' first schedule entry that is neither cancelled nor archived.
            If bLoad = False Then
                glSeasonOptions.Finished = 2

                ' Starts at index 1 and leaves element 0 out, the same convention as the other
                ' collection loops here. With entries 1 to 3 archived and entry 4 neither
                ' cancelled nor archived, Finished becomes 1 at i = 4 and the loop exits. If no
                ' entry qualifies, Finished stays 2.
                For i = 1 To glScheduleDB.Count - 1

                    With glScheduleDB(i)

                        If .Cancelled = False Then

                            If .Archived = False Then

                                glSeasonOptions.Finished = 1
                                Exit For

                            End If

                        End If

                    End With

                Next

                ' Finds glYear in the season list and stores its status. The test does not depend
                ' on n, so every matching entry would get the same value; Exit For only shortens
                ' the scan when the result is False.
                For n = 0 To glSeasons.Count - 1

                    If glSeasons(n) = glYear Then

                        ' A True status needs three things at once: no playoff in progress, not an
                        ' exhibition season, and Finished = 2 from the loop above. A season whose
                        ' regular schedule is done but whose playoff flag is set therefore stays
                        ' False.
                        If glMiscDB.Playoff = False And glSeasonOptions.Exhibition = False And glSeasonOptions.Finished = 2 Then

                            glSeasonStatus(n) = True

                        Else

                            glSeasonStatus(n) = False
                            Exit For

                        End If

                    End If

                Next

            End If

            ' The four subfolders are requested on every call, load or save, before any season
            ' file is touched.
            CreateDir(glUserPath & "seasons\" & Trim(glYear) & "\" & "SavedLU")
            CreateDir(glUserPath & "seasons\" & Trim(glYear) & "\" & "Savegame")
            CreateDir(glUserPath & "seasons\" & Trim(glYear) & "\" & "Import")
            CreateDir(glUserPath & "seasons\" & Trim(glYear) & "\" & "Test")
            ' Each LSBinary and LSxml call takes the target object, the full path and the
            ' direction flag, so one statement either reads or writes. Misc comes first because
            ' its Playoff flag decides below whether Playoff.rep is handled at all.
            LSBinary(glMiscDB, sDir & "Misc.re4", bLoad)

            ' Season options are handled right after Misc. On a load, the Draft, Champ, TradeFix,
            ' Fix and counter fields tested further down then reflect the stored file rather than
            ' whatever was in memory before.
            LSxml(glSeasonOptions, sDir & "SeasonOptions.xml", bLoad)

            ' After a load, a stored Boost_Factor of 0 is treated as unset and replaced with 1. On
            ' a save the value is written as it stands.
            If bLoad = True And glSeasonOptions.Boost_Factor = 0 Then glSeasonOptions.Boost_Factor = 1

            iBreak = 3
            ' On a save this runs after the options have already been written, so the file just
            ' written keeps the earlier BFBoost_Hook value while memory now holds False. On a load
            ' the stored value is discarded.
            glSeasonOptions.BFBoost_Hook = False

            iBreak = 4
            ' Core tables go through in a fixed order: batters, pitchers, conferences, divisions,
            ' schedule, teams and UIDs, all in the season folder. On a save, the schedule written
            ' here is the same one the finished check above just scanned.
            LSBinary(glBattersDB, sDir & "Batters.re4", bLoad)

            iBreak = 5
            LSBinary(glPitchersDB, sDir & "Pitchers.re4", bLoad)

            iBreak = 6
            LSBinary(glConfDB, sDir & "Conf.re4", bLoad)

            iBreak = 7
            LSBinary(glDivDB, sDir & "Div.re4", bLoad)

            iBreak = 8
            LSBinary(glScheduleDB, sDir & "Schedule.re4", bLoad)

            iBreak = 9
            iBreak = 9
            LSBinary(glTeamsDB, sDir & "Teams.re4", bLoad)

            iBreak = 10
            LSBinary(glUIDDB, sDir & "UID.re4", bLoad)

            iBreak = 11

            ' Playoff.rep is touched only while glMiscDB.Playoff is True. On a load that is the
            ' flag just read from Misc.re4, so a season with no playoff never reads the file and
            ' glPlayoff keeps whatever it already held in memory.
            If glMiscDB.Playoff Then

                LSBinary(glPlayoff, sDir & "Playoff.rep", bLoad)

            End If

            iBreak = 12

            ' The draft file is handled unevenly. A load reads Draft.re4 only when it exists. A
            ' save writes it when the Draft option is on and otherwise deletes it, so a later load
            ' of a non-draft season finds no leftover file and leaves glDraft untouched.
            If bLoad = True Then

                If System.IO.File.Exists(sDir & "Draft.re4") = True Then
                    LSBinary(glDraft, sDir & "Draft.re4", True)
                End If

            Else

                If glSeasonOptions.Draft Then

                    LSBinary(glDraft, sDir & "Draft.re4", False)

                Else

                    KillFile(sDir & "Draft.re4")

                End If

            End If

            iBreak = 13
            ' Batter and pitcher card tables follow the draft step, in the season folder.
            LSBinary(glBatCardsDB, sDir & "BatCards.re4", bLoad)

            iBreak = 14
            LSBinary(glPitchCardsDB, sDir & "PitchCards.re4", bLoad)

            iBreak = 15
            ' Four tables are stored as XML rather than binary: ODR, LUR, trades and transactions.
            ' The trade and transaction lists are patched by index near the end of a plain load.
            LSxml(glODRDB, sDir & "ODR.xml", bLoad)

            iBreak = 16
            LSxml(glRLUDB, sDir & "LUR.xml", bLoad)

            iBreak = 17
            LSxml(glTradesDB, sDir & "Trades.xml", bLoad)

            iBreak = 18
            LSxml(glTransactionsDB, sDir & "Transactions.xml", bLoad)

            iBreak = 19

            ' From here on sDir points at the Stats subfolder, so every relative file name that
            ' follows lands there. Later writes of SeasonOptions.xml rebuild their path from
            ' glUserPath instead of using sDir, which is why they still reach the season folder.
            sDir = sDir & "Stats\"

            If Not System.IO.Directory.Exists(sDir) Then

                CreateDir(sDir)

            End If

            iBreak = 20

            ' Nine statistics tables: three groups, each split into B, P and F files, all in
            ' Stats.
            LSBinary(glPStatsB, sDir & "PStatsB.re4", bLoad)
            LSBinary(glPStatsP, sDir & "PStatsP.re4", bLoad)
            LSBinary(glPStatsF, sDir & "PStatsF.re4", bLoad)
            LSBinary(glPTStatsB, sDir & "PTStatsB.re4", bLoad)
            LSBinary(glPTStatsP, sDir & "PTStatsP.re4", bLoad)
            LSBinary(glPTStatsF, sDir & "PTStatsF.re4", bLoad)
            LSBinary(glTStatsB, sDir & "TStatsB.re4", bLoad)
            LSBinary(glTStatsP, sDir & "TStatsP.re4", bLoad)
            LSBinary(glTStatsF, sDir & "TStatsF.re4", bLoad)

            iBreak = 21

            ' Per-player logs with their index tables, then streaks, game logs, highlights, team
            ' games and standings. On a plain load, the two index tables and the two game logs are
            ' padded afterwards until they match the UID count.
            LSBinary(glLogB, sDir & "LogB.re4", bLoad)
            LSBinary(glLogB_Index, sDir & "LogB_Index.re4", bLoad)
            LSBinary(glLogP, sDir & "LogP.re4", bLoad)
            LSBinary(glLogP_Index, sDir & "LogP_Index.re4", bLoad)
            LSBinary(glBatStreaksDB, sDir & "BatStreaks.re4", bLoad)

            LSBinary(glGameLog_B, sDir & "GameLogB.re4", bLoad)
            LSBinary(glGameLog_P, sDir & "GameLogP.re4", bLoad)
            LSBinary(glHighlightsDB, sDir & "Highlights.re4", bLoad)

            LSBinary(glTeamGamesDB, sDir & "TeamGames.re4", bLoad)
            LSBinary(glTGBDB, sDir & "TeamGB.re4", bLoad)

            LSBinary(glRTS, sDir & "RTS.re4", bLoad)

            LSBinary(glStandingsDB, sDir & "Standings.re4", bLoad)

            iBreak = 22
            ' Champion standings are handled when the file already exists or Champ is on. A load
            ' therefore reads an existing file even with Champ off, and a save keeps rewriting the
            ' file once it exists.
            If System.IO.File.Exists(sDir & "Standings_C.re4") = True Or glSeasonOptions.Champ = True Then

                LSBinary(glStandingsDB_C, sDir & "Standings_C.re4", bLoad)

            End If

            ' One-time step in either direction: FixTrades runs, TradeFix becomes True, and the
            ' options are written straight away. On a save, this second write is what puts the new
            ' flag on disk, because SeasonOptions.xml was already written earlier in the call
            ' without it.
            If glSeasonOptions.TradeFix = False Then

                FixTrades()
                glSeasonOptions.TradeFix = True

                LSxml(glSeasonOptions, glUserPath & "seasons\" & Trim(glYear) & "\" & "SeasonOptions.xml", False)

            End If

            ' Prints each team name to the debug output; no data changes here.
            For i = 1 To glTeamsDB.Count - 1

                Debug.Print(glTeamsDB(i).Name)

            Next

            ' Fix2022 and the two gated calls below run on loads and saves alike whenever their
            ' option flag is still False. This routine does not set those three flags itself.
            If glSeasonOptions.Fix2022 = False Then
                Fix2022()
            End If

            iBreak = 23
            ' Runs once the team table is in memory for this pass.
            PutColors()

            iBreak = 24
            ' Parks go through their own routine with the same direction flag. On a load this must
            ' come before the park correction loops further down, which read and rewrite glParkDB.
            LSParks(bLoad)

            iBreak = 25
            If glSeasonOptions.Fix1941P = False Then

                Fix1941P()

            End If

            If glSeasonOptions.Fix1950 = False Then

                FixDP1950()

            End If

            ' Called on every pass, load or save, after the season files and parks.
            SaveSchedule()

            iBreak = 26

            ' These two years get closer usage recalculated on every call, independent of the
            ' CloserCount counter used elsewhere.
            If glYear = "2006" Then

                SetCloserUsage()

            End If

            If glYear = "1982" Then

                SetCloserUsage()

            End If

            ' Draft path, taken only by a load started from the draft. It refreshes cross players
            ' and derived values and skips every record correction that the general load applies.
            If bFromDraft And bLoad = True Then

                SetCrossPlayers()

                ' Counter gate: the season stores the last glData counter it was brought up to
                ' date with. With a stored CloserCount of 3 and a glData.CloserCount of 4,
                ' SetCloserUsage runs and the stored value becomes 4. The next load finds the two
                ' equal and skips the call. The WAR and PV gates below work the same way.
                If (glSeasonOptions.CloserCount = glData.CloserCount) = False Then

                    SetCloserUsage()
                    glSeasonOptions.CloserCount = glData.CloserCount

                End If

                If (glSeasonOptions.WARCount = glData.WARCount) = False Then

                    GetWAR()
                    glSeasonOptions.WARCount = glData.WARCount

                End If

                ' On this path SetPV is gated by its counter, while the general load path calls it
                ' unconditionally.
                If (glSeasonOptions.PVCount = glData.PVCount) = False Then

                    SetPV()
                    glSeasonOptions.PVCount = glData.PVCount

                End If

                SortTeamNames()

                ' Cursor reset for the draft path. This path does not set Keep_Profiles or
                ' glData.Team, which the general path does at its end.
                Mouse.OverrideCursor = Nothing

            Else

                ' Plain load: every record correction and recalculation below happens only here. A
                ' save also enters this Else branch but skips straight to the closing steps.
                If bLoad Then

                    iBreak = 27

                    ' For this season every batter gets the same season code and the DH option is
                    ' set to 1. The next block does the same for the following edition without
                    ' touching DH.
                    If glYear = "Memorable Matchups VI" Then

                        glSeasonOptions.DH = 1

                        For p = 1 To glBattersDB.Count - 1

                            glBattersDB(p).SeasonCode = "MM6"

                        Next

                    End If

                    If glYear = "Memorable Matchups VII" Then

                        For p = 1 To glBattersDB.Count - 1

                            glBattersDB(p).SeasonCode = "MM7"

                        Next
                    End If

                    ' Reading Setup8(1) throws when Setup8 is Nothing or has fewer than two
                    ' elements. The handler then gives all three setup arrays a fresh zeroed
                    ' six-element array (indexes 0 to 5). Setup9 and Setup10 are replaced based on
                    ' the Setup8 check alone.
                    For i = 1 To glTeamsDB.Count - 1

                        Try

                            Dim j = glTeamsDB(i).Setup8(1)

                        Catch ex As Exception

                            glTeamsDB(i).Setup8 = New Integer(5) {}
                            glTeamsDB(i).Setup9 = New Integer(5) {}
                            glTeamsDB(i).Setup10 = New Integer(5) {}

                        End Try

                    Next

                    iBreak = 28

                    ' The schedule start date is recomputed on each load from the next game to be
                    ' played rather than taken from the stored value.
                    glMiscDB.dScheduleStartDate = fGetScheduleDate(glMiscDB.NextGame)

                    FixRF9()

                    If glYear = "1930" Then

                        FixSBCS1930()

                    End If

                    ' SplitBracket is copied into the playoff only when a playoff is active.
                    ' Nothing here clears it on glPlayoff when the option is off.
                    If glSeasonOptions.SplitBracket = True And glMiscDB.Playoff = True Then

                        glPlayoff.SplitBracket = True

                    End If

                    If glYear = "1928" Then

                        SetRealUIDNames()

                    End If

                    ExportKC()

                    ' FixBalks is gated by its options flag, and that flag is not set in this
                    ' routine.
                    If glSeasonOptions.FixBalks = False Then
                        FixBalks()
                    End If

                    iBreak = 29

                    If glYear = "2020" Then

                        Fix2020Season()

                    End If

                    iBreak = 30

                    ' Runs on every plain load, whatever the season.
                    Fix2021Pitchers()

                    iBreak = 31

                    '*******Temp Batter Fixes for Raft*******

                    For i = 1 To glBattersDB.Count - 1

                        ' Batter correction pass. Each block is an independent test on exact name
                        ' fields plus a season code or year, and one record can match several
                        ' blocks. A rename changes what later blocks in the same pass compare
                        ' against: once cName is rewritten, no later test on the old first name
                        ' can match that record.
                        If glBattersDB(i).cName = "Shoeless Joe" Then

                            If glBattersDB(i).sName = "Jackson" Then

                                If glBattersDB(i).SeasonCode = "RAFT" Then

                                    glBattersDB(i).cName = "Joe"

                                End If

                            End If

                        End If

                        If glBattersDB(i).cName = "Cal" Then

                            If glBattersDB(i).sName = "Ripken" Then

                                If glBattersDB(i).SeasonCode = "RAFT" Then

                                    glBattersDB(i).sName = "Ripken Jr."

                                End If

                            End If

                        End If

                        ' Team > 0 is tested before glTeamsDB is indexed, so only batters with a
                        ' team index above 0 have their team looked up. The team name is what
                        ' tells the two same-named players apart; the next block matches the other
                        ' team and gives a different suffix.
                        If glBattersDB(i).cName = "Ken" And glBattersDB(i).Team > 0 Then
                            If glTeamsDB(glBattersDB(i).Team).Name = "SEA" Then
                                If glBattersDB(i).sName = "Griffey" Then

                                    If glBattersDB(i).SeasonCode = "RAFT" Then

                                        glBattersDB(i).sName = "Griffey Jr."

                                    End If

                                End If

                            End If

                        End If

                        If glBattersDB(i).cName = "Ken" And glBattersDB(i).Team > 0 Then
                            If glTeamsDB(glBattersDB(i).Team).Name = "CIN" Then
                                If glBattersDB(i).sName = "Griffey" Then

                                    If glBattersDB(i).SeasonCode = "RAFT" Then

                                        glBattersDB(i).sName = "Griffey Sr."

                                    End If

                                End If

                            End If

                        End If

                        ' Here the year, not the season code, narrows the match, so the rename
                        ' applies in any season that contains that year's card.
                        If glBattersDB(i).cName = "Enrique" Then

                            If glBattersDB(i).sName = "Hernandez" Then

                                If glBattersDB(i).Year = 2021 Then

                                    glBattersDB(i).cName = "Kike"

                                End If

                            End If

                        End If

                        If glBattersDB(i).cName = "Dee" Then

                            If glBattersDB(i).sName = "Gordon" Then

                                If glBattersDB(i).Year = 2020 Then

                                    glBattersDB(i).sName = "Strange-Gordon"

                                End If

                            End If

                        End If

                        'SET CHAMBLISS AS LEFTY
                        If glBattersDB(i).cName = "Chris" Then

                            If glBattersDB(i).sName = "Chambliss" Then

                                If glBattersDB(i).Year = 1977 Then

                                    With glBattersDB(i)

                                        ' Overwrites five individual cells of the batter's card
                                        ' matrices and leaves every other cell as loaded.
                                        .Matrix(5, 4) = 18
                                        .MatrixBP(5, 3) = 1
                                        .MatrixBP(6, 2) = 1
                                        .MatrixBP(6, 6) = 1
                                        .Matrix1(6, 2) = 3

                                    End With

                                End If

                            End If

                        End If

                        If glBattersDB(i).cName = "Matt" Then

                            If glBattersDB(i).sName = "Batts" Then

                                If glBattersDB(i).Year = 1951 Then

                                    With glBattersDB(i)

                                        ' This block and the next two each set a single Fielding
                                        ' entry field for one player-year.
                                        .Fielding(2).Arm = -1

                                    End With

                                End If

                            End If

                        End If

                        If glBattersDB(i).cName = "Sal" Then

                            If glBattersDB(i).sName = "Yvars" Then

                                If glBattersDB(i).Year = 1951 Then

                                    With glBattersDB(i)

                                        .Fielding(2).Arm = -1

                                    End With

                                End If

                            End If

                        End If

                        If glBattersDB(i).cName = "Chico" Then

                            If glBattersDB(i).sName = "Carrasquel" Then

                                If glBattersDB(i).Year = 1951 Then

                                    With glBattersDB(i)

                                        .Fielding(6).Def = 1

                                    End With

                                End If

                            End If

                        End If

                        If glBattersDB(i).cName = "Matt" Then

                            If glBattersDB(i).sName = "Olson" Then

                                If glBattersDB(i).Year = 2020 Then

                                    With glBattersDB(i)

                                        .Fielding(3).Def = 1

                                    End With

                                End If

                            End If

                        End If

                        'FIX EDUARDO RODRIGUEZ 2nd RKIES
                        If glBattersDB(i).cName = "Eduardo" Then

                            If glBattersDB(i).sName = "Rodriguez" Then

                                If glBattersDB(i).Year = 1977 Then

                                    With glBattersDB(i)

                                        .Bats = 1

                                    End With

                                End If

                            End If

                        End If

                        If glBattersDB(i).cName = "Lance" Then

                            If glBattersDB(i).sName = "McCullers Jr." Then

                                If glBattersDB(i).Year = 2020 Then

                                    With glBattersDB(i)

                                        .Bats = 2

                                    End With

                                End If

                            End If

                        End If

                        If glBattersDB(i).cName = "Rey" Then

                            If glBattersDB(i).sName = "Ordonez" Then

                                If glBattersDB(i).Year = 1999 Then

                                    With glBattersDB(i)

                                        .Fielding(6).Def = 1

                                    End With

                                End If

                            End If

                        End If

                        ' Matches on surname and year only, so any batter with that surname in
                        ' that year gets Speed 2. The pitcher loop repeats the same test.
                        If glBattersDB(i).sName = "Colavito" Then

                            If glBattersDB(i).Year = 1958 Then

                                With glBattersDB(i)

                                    .Speed = 2

                                End With

                            End If

                        End If

                        If glBattersDB(i).sName = "De Jesus" Then

                            If glBattersDB(i).Year = 1980 Then

                                ' FixDeJesus receives the batter index, unlike the inline blocks
                                ' around it, so it works on record i.
                                FixDeJesus(i)

                            End If

                        End If

                        'Get rid of negative AVG for Otto Lopez
                        If glBattersDB(i).sName = "Lopez" Then

                            If glBattersDB(i).cName = "Otto" Then

                                If glBattersDB(i).Year = 2024 Then

                                    With glBattersDB(i)

                                        ' Rewrites this player-year's real fielding table. Column
                                        ' 0 of rows 1 to 11 is first cleared in both RealF_T and
                                        ' RealF_S, so the additions that follow start from zero.
                                        ' RealF_T and RealF_S receive identical values throughout.
                                        For ii = 1 To 11

                                            .Stats.RealF_T(ii, 0) = 0
                                            .Stats.RealF_S(ii, 0) = 0

                                        Next

                                        Dim sStrings As String()

                                        ' Each string holds a column number first and eleven row
                                        ' values after it. "4,103,850.1,172,..." writes 103 into
                                        ' row 1, 850.1 into row 2 and 172 into row 3 of column 4,
                                        ' and adds each value into column 0. The five strings fill
                                        ' columns 4, 5, 8, 7 and 6 in that order.
                                        sStrings = Split("4,103,850.1,172,260,5,54,,0.989,4.19,4.57,95", ",")

                                        Dim index As Integer

                                        index = Val(sStrings(0))

                                        ' The same four assignments run for every row: the column
                                        ' gets the value in both arrays, and column 0 accumulates
                                        ' it. After all five strings, column 0 holds the row
                                        ' totals. Row 1 sums 103 + 6 + 1 + 2 + 8 = 120, row 3 sums
                                        ' 172 + 1 + 0 + 0 + 8 = 181, and row 4 sums 260 + 6 + 0 +
                                        ' 0 + 15 = 281.
                                        For ii = 1 To 11

                                            .Stats.RealF_S(ii, index) = Val(sStrings(ii))
                                            .Stats.RealF_T(ii, index) = Val(sStrings(ii))
                                            .Stats.RealF_S(ii, 0) += Val(sStrings(ii))
                                            .Stats.RealF_T(ii, 0) += Val(sStrings(ii))

                                        Next

                                        sStrings = Split("5,6,37,1,6,1,0,,0.875,1.17,1.7,4", ",")

                                        index = Val(sStrings(0))

                                        For ii = 1 To 11

                                            .Stats.RealF_S(ii, index) = Val(sStrings(ii))
                                            .Stats.RealF_T(ii, index) = Val(sStrings(ii))
                                            .Stats.RealF_S(ii, 0) += Val(sStrings(ii))
                                            .Stats.RealF_T(ii, 0) += Val(sStrings(ii))

                                        Next

                                        sStrings = Split("8,1,3,0,0,0,0,,0,0,0,0", ",")

                                        index = Val(sStrings(0))

                                        For ii = 1 To 11

                                            .Stats.RealF_S(ii, index) = Val(sStrings(ii))
                                            .Stats.RealF_T(ii, index) = Val(sStrings(ii))
                                            .Stats.RealF_S(ii, 0) += Val(sStrings(ii))
                                            .Stats.RealF_T(ii, 0) += Val(sStrings(ii))

                                        Next

                                        sStrings = Split("7,2,7,0,0,0,0,,0,0,0,1", ",")

                                        index = Val(sStrings(0))

                                        For ii = 1 To 11

                                            .Stats.RealF_S(ii, index) = Val(sStrings(ii))
                                            .Stats.RealF_T(ii, index) = Val(sStrings(ii))
                                            .Stats.RealF_S(ii, 0) += Val(sStrings(ii))
                                            .Stats.RealF_T(ii, 0) += Val(sStrings(ii))

                                        Next

                                        sStrings = Split("6,8,52,8,15,2,1,,0.92,2.88,3.98,6", ",")

                                        index = Val(sStrings(0))

                                        For ii = 1 To 11

                                            .Stats.RealF_S(ii, index) = Val(sStrings(ii))
                                            .Stats.RealF_T(ii, index) = Val(sStrings(ii))
                                            .Stats.RealF_S(ii, 0) += Val(sStrings(ii))
                                            .Stats.RealF_T(ii, 0) += Val(sStrings(ii))

                                        Next

                                        ' Rows 8 to 10 of column 0 are not kept as sums of the
                                        ' per-column values; they are recomputed from the summed
                                        ' rows. Row 9 = (row 3 + row 4) / row 1 = (181 + 281) /
                                        ' 120 = 3.85.
                                        .Stats.RealF_S(9, 0) = (.Stats.RealF_S(3, 0) + .Stats.RealF_S(4, 0)) / .Stats.RealF_S(1, 0)
                                        .Stats.RealF_T(9, 0) = .Stats.RealF_S(9, 0)

                                        ' Row 10 = 9 × (row 3 + row 4) / (row 2 / 3) / 3. Row 2
                                        ' sums 850.1 + 37 + 3 + 7 + 52 = 949.1, so the result is 9
                                        ' × 462 / 316.37 / 3 ≈ 4.38.
                                        .Stats.RealF_S(10, 0) = 9 * (.Stats.RealF_S(3, 0) + .Stats.RealF_S(4, 0)) / (.Stats.RealF_S(2, 0) / 3) / 3
                                        .Stats.RealF_T(10, 0) = .Stats.RealF_S(10, 0)

                                        ' Row 8 = (row 3 + row 4) / (row 3 + row 5 + row 4). Row 5
                                        ' sums 5 + 1 + 0 + 0 + 2 = 8, giving 462 / 470 ≈ 0.983.
                                        ' RealF_T copies each result so the two arrays stay equal.
                                        .Stats.RealF_S(8, 0) = (.Stats.RealF_S(3, 0) + .Stats.RealF_S(4, 0)) / (.Stats.RealF_S(3, 0) + .Stats.RealF_S(5, 0) + .Stats.RealF_S(4, 0))
                                        .Stats.RealF_T(8, 0) = .Stats.RealF_S(8, 0)

                                    End With

                                End If

                            End If

                        End If

                        'FIX ESTEURY RUIZ FIELDING AND RTSStars
                        If glBattersDB(i).cName = "Esteury" Then

                            If glBattersDB(i).sName = "Ruiz" Then

                                If glBattersDB(i).Year = 2023 Then

                                    With glBattersDB(i)

                                        ' Three cells of the card matrix are set to fixed values
                                        ' for one player-year; the next block does the same for
                                        ' another player-year.
                                        .Matrix(1, 1) = 2
                                        .Matrix(2, 1) = 3
                                        .Matrix(2, 2) = 11

                                    End With

                                End If

                            End If

                        End If

                        'Fix Nick Allen fielding, rtsstars and lineups
                        If glBattersDB(i).cName = "Nick" Then

                            If glBattersDB(i).sName = "Allen" Then

                                If glBattersDB(i).Year = 2023 Then

                                    With glBattersDB(i)

                                        .Matrix(1, 1) = 15
                                        .Matrix(2, 2) = 1
                                        .Matrix(3, 2) = 2

                                    End With

                                End If

                            End If

                        End If

                        'FIX Fielding
                        If glBattersDB(i).cName = "Jeff" Then

                            If glBattersDB(i).sName = "Heath" Then

                                If glBattersDB(i).Year = 1948 Then

                                    With glBattersDB(i)

                                        ' Moves the whole Fielding(8) entry to Fielding(9) and
                                        ' clears slot 8. The Arm > 0 guard stops a repeat load,
                                        ' where slot 8 is already cleared, from copying zeros over
                                        ' the moved data in slot 9.
                                        If .Fielding(8).Arm > 0 Then

                                            .Fielding(9).Arm = .Fielding(8).Arm
                                            .Fielding(9).Def = .Fielding(8).Def
                                            .Fielding(9).Fav = .Fielding(8).Fav
                                            .Fielding(9).FError = .Fielding(8).FError
                                            .Fielding(9).FError_Base = .Fielding(8).FError_Base

                                            .Fielding(8).Arm = 0
                                            .Fielding(8).Def = 0
                                            .Fielding(8).Fav = False
                                            .Fielding(8).FError = 0
                                            .Fielding(8).FError_Base = 0

                                        End If

                                    End With

                                End If

                            End If

                        End If

                    Next

                    iBreak = 32
                    ' Team names are set and the PB and EH imports run after the batter pass and
                    ' before the team-level edits.
                    SetTempTeamNames()
                    ImportPB()
                    ImportEH()

                    ' Team-level edits matched on team name and year: two division strings and one
                    ' short name.
                    For i = 1 To glTeamsDB.Count - 1

                        With glTeamsDB(i)

                            If .Name = "St Louis (A)" And .Year = 1928 Then
                                .DivString = "3rd AL"
                            End If

                            If .Name = "Pittsburgh" And .Year = 1946 Then
                                .DivString = "7th NL"
                            End If

                            If .Name = "Pittsburgh (NNL)" And .Year = 1935 Then
                                .sName = "PCR"
                            End If

                        End With

                    Next

                    For i = 1 To glTeamsDB.Count - 1

                        With glTeamsDB(i)

                            If .Name = "San Diego" And .Year = 2020 Then

                                ' ColorFix is one flag shared with the later Kansas City and St
                                ' Louis colour blocks. Whichever colour block runs first in a load
                                ' sets it, and the others are skipped from then on. The colour
                                ' values are fixed RGB triples.
                                If glSeasonOptions.ColorFix = False Then
                                    .BackColour(0) = RGB(47, 36, 29)
                                    .HighColour(0) = RGB(255, 196, 37)

                                    .ForeColour(1) = RGB(47, 36, 29)
                                    .HighColour(1) = RGB(255, 196, 37)

                                    glSeasonOptions.ColorFix = True
                                End If

                            End If

                        End With

                    Next

                    ' ExportCG and SetCrossPlayers run after the batter and team edits, so they
                    ' see the corrected names.
                    ExportCG()

                    SetCrossPlayers()

                    iBreak = 33
                    For i = 1 To glPitchersDB.Count - 1

                        ' A pitcher loaded without a profile receives an empty c_ProfileP_DB, so
                        ' later code that reads Profile does not meet Nothing.
                        If IsNothing(glPitchersDB(i).Profile) Then

                            glPitchersDB(i).Profile = New c_ProfileP_DB

                        End If

                        'SET LANCE MCCULLERS to START AND RELIEVER
                        If glPitchersDB(i).cName = "Lance" Then

                            If glPitchersDB(i).sName = "McCullers Jr." Then

                                If glPitchersDB(i).Year = 2020 Then

                                    With glPitchersDB(i)

                                        .Throws = 1
                                        .BatHand = 2

                                    End With

                                End If

                            End If

                        End If

                        If glPitchersDB(i).Year = 1946 Then

                            With glPitchersDB(i)

                                ' For one season, the value in Real_T(2) and Real_S(2) is set by
                                ' full name, keeping both arrays equal. One case sets 2 and then
                                ' changes it to 4 when the pitcher's team short name matches, so
                                ' the same name can get different values on different teams.
                                Select Case (.cName & " " & .sName)
                                    Case Is = "Harry Brecheen"
                                        .Stats.Real_T(2) = 15
                                        .Stats.Real_S(2) = 15
                                    Case Is = "Al Brazle"
                                        .Stats.Real_T(2) = 10
                                        .Stats.Real_S(2) = 10
                                    Case Is = "Murry Dickson"
                                        .Stats.Real_T(2) = 6
                                        .Stats.Real_S(2) = 6

                                    Case Is = "Ken Burkhart"
                                        .Stats.Real_T(2) = 3
                                        .Stats.Real_S(2) = 3
                                    Case Is = "Red Barrett"
                                        .Stats.Real_T(2) = 2
                                        .Stats.Real_S(2) = 2
                                    Case Is = "Red Munger"
                                        .Stats.Real_T(2) = 2
                                        .Stats.Real_S(2) = 2
                                    Case Is = "Howie Krist"
                                        .Stats.Real_T(2) = 2
                                        .Stats.Real_S(2) = 2
                                    Case Is = "Blix Donnelly"
                                        .Stats.Real_T(2) = 2
                                        .Stats.Real_S(2) = 2
                                        If glTeamsDB(.Team).sName = "PHI" Then
                                            .Stats.Real_T(2) = 4
                                            .Stats.Real_S(2) = 4
                                        End If

                                    Case Is = "Mickey Harris"
                                        .Stats.Real_T(2) = 9
                                        .Stats.Real_S(2) = 9
                                    Case Is = "Tex Hughson"
                                        .Stats.Real_T(2) = 11
                                        .Stats.Real_S(2) = 11
                                    Case Is = "Joe Dobson"
                                        .Stats.Real_T(2) = 7
                                        .Stats.Real_S(2) = 7
                                    Case Is = "Dave Ferriss"
                                        .Stats.Real_T(2) = 6
                                        .Stats.Real_S(2) = 6
                                    Case Is = "Jim Bagby"
                                        .Stats.Real_T(2) = 6
                                        .Stats.Real_S(2) = 6
                                    Case Is = "Earl Johnson"
                                        .Stats.Real_T(2) = 4
                                        .Stats.Real_S(2) = 4
                                    Case Is = "Bob Klinger"
                                        .Stats.Real_T(2) = 2
                                        .Stats.Real_S(2) = 2
                                End Select

                            End With

                        End If

                        If glPitchersDB(i).cName = "Fred" Then

                            If glPitchersDB(i).sName = "Martin" Then

                                If glPitchersDB(i).Year = 1946 Then

                                    With glPitchersDB(i)

                                        ' Runs after the Select above, so a named pitcher already
                                        ' holds its listed value and no longer reads 31. The
                                        ' general sweep below then turns any remaining 31 in that
                                        ' season into 1 and prints the name to the debug output.
                                        If .Stats.Real_T(2) = 31 Then

                                            .Stats.Real_T(2) = 1
                                            .Stats.Real_S(2) = 1

                                        End If

                                    End With

                                End If

                            End If

                        End If

                        If glPitchersDB(i).Year = 1946 Then

                            With glPitchersDB(i)

                                If .Stats.Real_T(2) = 31 Then

                                    Debug.Print(.cName & " " & .sName)

                                    .Stats.Real_T(2) = 1
                                    .Stats.Real_S(2) = 1

                                End If

                            End With

                        End If

                        'SET LANCE MCCULLERS to START AND RELIEVER
                        If glPitchersDB(i).cName = "Lance" Then

                            If glPitchersDB(i).sName = "McCullers Jr." Then

                                If glPitchersDB(i).Year = 2020 Then

                                    With glPitchersDB(i)

                                        .Throws = 1
                                        .BatHand = 2

                                    End With

                                End If

                            End If

                        End If

                        'SET LOGAN ALLEN AS RELIEVER
                        If glPitchersDB(i).cName = "Logan" Then

                            If glPitchersDB(i).sName = "Allen" Then

                                If glPitchersDB(i).Year = 2020 Then

                                    With glPitchersDB(i)

                                        .Relief = 15

                                    End With

                                End If

                            End If

                        End If

                        'SET CHRIS RUSIN as RELIEVER
                        If glPitchersDB(i).cName = "Chris" Then

                            If glPitchersDB(i).sName = "Rusin" Then

                                If glPitchersDB(i).Year = 2020 Then

                                    With glPitchersDB(i)

                                        .Relief = 15

                                    End With

                                End If

                            End If

                        End If

                        'SET KITTREDGE for 0 BF
                        If glPitchersDB(i).cName = "Andrew" Then

                            If glPitchersDB(i).sName = "Kittredge" Then

                                If glPitchersDB(i).Year = 2020 Then

                                    With glPitchersDB(i)

                                        ' BF for this pitcher-year is forced to 0 on every load.
                                        .BF = 0

                                    End With

                                End If

                            End If

                        End If

                        'J.R. Richard BFBoost
                        If glPitchersDB(i).cName = "J.R." Then

                            If glPitchersDB(i).sName = "Richard" Then

                                If glPitchersDB(i).Year = 1979 Then

                                    With glPitchersDB(i)

                                        .BFBoost = 1

                                    End With

                                End If

                            End If

                        End If

                        'FIX EDUARDO RODRIGUEZ 2nd RKIES
                        If glPitchersDB(i).cName = "Eduardo" Then

                            If glPitchersDB(i).sName = "Rodriguez" Then

                                If glPitchersDB(i).Year = 1977 Then

                                    With glPitchersDB(i)

                                        .Throws = 1
                                        .BatHand = 1

                                    End With

                                End If

                            End If

                        End If

                        If glPitchersDB(i).Year = "2019" Then

                            If glPitchersDB(i).sName = "Smith" Then

                                If glPitchersDB(i).cName = "Josh D." Then

                                    glPitchersDB(i).Throws = 2
                                    glPitchersDB(i).BatHand = 2

                                End If

                            End If

                        End If

                        If glPitchersDB(i).Year = "2016" Then

                            If glPitchersDB(i).sName = "Rzepczynski" Then

                                If glPitchersDB(i).cName = "Marc" Then

                                    glPitchersDB(i).Matrix1(4, 6) = 4
                                    glPitchersDB(i).Matrix(4, 6) = 1

                                End If

                            End If
                        End If

                        If glPitchersDB(i).sName = "Colavito" Then

                            If glPitchersDB(i).Year = 1958 Then

                                With glPitchersDB(i)

                                    .Speed = 2

                                End With

                            End If

                        End If

                        If glPitchersDB(i).Year = "2012" Then

                            If glPitchersDB(i).sName = "Perez" Then

                                If glPitchersDB(i).cName = "Martin" Then

                                    ' The team name check separates the target pitcher from others
                                    ' with the same name and year. Start, StartBonus, Relief and
                                    ' BF are replaced together.
                                    If glTeamsDB(glPitchersDB(i).Team).Name = "Texas" Then

                                        glPitchersDB(i).Start = 5
                                        glPitchersDB(i).StartBonus = 3
                                        glPitchersDB(i).Relief = 11
                                        glPitchersDB(i).BF = 19

                                    End If

                                End If

                            End If

                        End If

                        ' Every pitcher in the listed years first has Switch cleared. Then one
                        ' surname gets Throws 2 and Switch True, so after the pass that surname is
                        ' the only switch pitcher in those seasons.
                        If glPitchersDB(i).Year = "2015" Or glPitchersDB(i).Year = "2016" Or glPitchersDB(i).Year = "2016" Then

                            glPitchersDB(i).Switch = False

                            If glPitchersDB(i).sName = "Venditte" Then

                                glPitchersDB(i).Throws = 2
                                glPitchersDB(i).Switch = True

                            End If

                        End If

                    Next

                    ' Pitcher-hitter flags, real totals and Fix1956 run once the pitcher pass is
                    ' complete, so they work from corrected records.
                    SetPitcherHitter()
                    SetRealTotals()
                    Fix1956()

                    iBreak = 24
                    ' Same counter gate as on the draft path: SetTeamSliders, SetCloserUsage and
                    ' GetWAR run only when the stored counter differs from glData's, and the
                    ' counter is then copied across.
                    If (glSeasonOptions.SliderCount = glData.SliderCount) = False Then
                        SetTeamSliders()
                        glSeasonOptions.SliderCount = glData.SliderCount
                    End If

                    If (glSeasonOptions.CloserCount = glData.CloserCount) = False Then
                        SetCloserUsage()
                        glSeasonOptions.CloserCount = glData.CloserCount
                    End If

                    If (glSeasonOptions.WARCount = glData.WARCount) = False Then
                        GetWAR()
                        glSeasonOptions.WARCount = glData.WARCount
                    End If

                    ' SetPV is called on every plain load here; some seasons get a second call
                    ' after the team pass below.
                    SetPV()

                    iBreak = 25
                    ' Set1976CloserUsage runs once, and its flag is set immediately, so later
                    ' loads skip it once the options are saved.
                    If glSeasonOptions.Closer1976 = False Then

                        Set1976CloserUsage()
                        glSeasonOptions.Closer1976 = True

                    End If

                    ' GetNewPitcher runs once for non-draft seasons. The options are written to
                    ' disk at once, so the NewPitcher flag persists even if the season is never
                    ' saved afterwards.
                    If glSeasonOptions.NewPitcher = False And glSeasonOptions.Draft = False Then

                        GetNewPitcher()

                        glSeasonOptions.NewPitcher = True

                        LSxml(glSeasonOptions, glUserPath & "seasons\" & Trim(glYear) & "\" & "SeasonOptions.xml", False)

                    End If

                    ' The flag is set before SetPlayoffRoster runs, and only while a playoff is
                    ' active.
                    If glMiscDB.Playoff = True And glSeasonOptions.PlayoffFix = False Then

                        glSeasonOptions.PlayoffFix = True

                        SetPlayoffRoster()

                    End If

                    ' Park correction pass. Periods are stripped from each primary park name
                    ' first, so every name test below compares against the stripped form; a stored
                    ' name with periods no longer equals its dotted spelling.
                    For i = 1 To glParkDB.Count - 1

                        glParkDB(i).PName(0) = Replace(glParkDB(i).PName(0), ".", "")

                        If glParkDB(i).Year = "1968" Then

                            If glParkDB(i).City = "San Francisco" Then

                                glParkDB(i).PName(0) = "Candlestick Park"

                                glParkDB(i).Col3New(1) = 23
                                glParkDB(i).Col3New(2) = 35
                                glParkDB(i).Col3New(3) = 46
                                glParkDB(i).Col3New(4) = 56
                                glParkDB(i).Col3New(5) = 65
                                glParkDB(i).Col3New(6) = 66

                            End If

                        End If

                        ' The Select has a single Case, so other years of this park are left
                        ' unchanged.
                        If glParkDB(i).PName(0) = "Royals Stadium" Then

                            Select Case glParkDB(i).Year
                                Case Is = 1990

                                    glParkDB(i).Col6RNew(1) = 33
                                    glParkDB(i).Col6RNew(2) = 51
                                    glParkDB(i).Col6RNew(3) = 61
                                    glParkDB(i).Col6RNew(4) = 64
                                    glParkDB(i).Col6RNew(5) = 65
                                    glParkDB(i).Col6RNew(6) = 66

                            End Select

                        End If

                        If glParkDB(i).PName(0) = "Steinbrenner Field" Then

                            Select Case glParkDB(i).Year
                                Case Is = 2025

                                    glParkDB(i).Dome = False

                            End Select

                        End If

                        If glParkDB(i).Year = "1985" Then

                            If glParkDB(i).PName(0) = "Exhibitiion Stadium" Then

                                glParkDB(i).PName(0) = "Exhibition Stadium"

                            End If

                        End If

                        If glParkDB(i).Year = "1991" Then

                            If glParkDB(i).City = "Toronto" Then

                                glParkDB(i).Col6RNew(6) = 66

                            End If

                        End If

                        If glParkDB(i).Year = "1977" Then

                            If glParkDB(i).PName(0) = "Kingdome" Then

                                glParkDB(i).Dome = True

                            End If

                            If glParkDB(i).PName(0) = "Arlington Stadium" Then

                                glParkDB(i).Dome = False

                            End If

                            If glParkDB(i).PName(0) = "Exhibition Stadium" Then

                                glParkDB(i).Dome = False

                            End If

                        End If

                        ' Overwrites this park's Col2, Col3, Col6L and Col6R tables and their New
                        ' counterparts. Foul is set to 3 and then to 36 within the same block, so
                        ' 36 is the value that remains.
                        If glParkDB(i).Year = "1985" Then

                            If glParkDB(i).City = "Toronto" Then

                                glParkDB(i).PName(0) = "Exhibition Stadium"
                                glParkDB(i).Col2(1) = 1
                                glParkDB(i).Col2(2) = 2
                                glParkDB(i).Col2(3) = 3
                                glParkDB(i).Col2(4) = 3
                                glParkDB(i).Col2(5) = 4
                                glParkDB(i).Col2(6) = 5
                                glParkDB(i).Col3(1) = 1
                                glParkDB(i).Col3(2) = 2
                                glParkDB(i).Col3(3) = 3
                                glParkDB(i).Col3(4) = 4
                                glParkDB(i).Col3(5) = 5
                                glParkDB(i).Col3(6) = 5
                                glParkDB(i).Col6L(1) = 7
                                glParkDB(i).Col6L(2) = 8
                                glParkDB(i).Col6L(3) = 8
                                glParkDB(i).Col6L(4) = 9
                                glParkDB(i).Col6L(5) = 10
                                glParkDB(i).Col6L(6) = 10
                                glParkDB(i).Col6R(1) = 7
                                glParkDB(i).Col6R(2) = 7
                                glParkDB(i).Col6R(3) = 8
                                glParkDB(i).Col6R(4) = 9
                                glParkDB(i).Col6R(5) = 10
                                glParkDB(i).Col6R(6) = 10
                                glParkDB(i).Foul = 3

                                glParkDB(i).D26 = True

                                glParkDB(i).Col2New(1) = 21
                                glParkDB(i).Col2New(2) = 34
                                glParkDB(i).Col2New(3) = 46
                                glParkDB(i).Col2New(4) = 62
                                glParkDB(i).Col2New(5) = 66
                                glParkDB(i).Col3New(1) = 14
                                glParkDB(i).Col3New(2) = 24
                                glParkDB(i).Col3New(3) = 35
                                glParkDB(i).Col3New(4) = 46
                                glParkDB(i).Col3New(5) = 56
                                glParkDB(i).Col3New(6) = 66
                                glParkDB(i).Col6LNew(1) = 14
                                glParkDB(i).Col6LNew(2) = 23
                                glParkDB(i).Col6LNew(3) = 35
                                glParkDB(i).Col6LNew(4) = 46
                                glParkDB(i).Col6LNew(5) = 61
                                glParkDB(i).Col6LNew(6) = 66

                                glParkDB(i).Col6RNew(1) = 14
                                glParkDB(i).Col6RNew(2) = 24
                                glParkDB(i).Col6RNew(3) = 36
                                glParkDB(i).Col6RNew(4) = 51
                                glParkDB(i).Col6RNew(5) = 61
                                glParkDB(i).Col6RNew(6) = 66

                                glParkDB(i).Foul = 36

                            End If

                        End If

                        ' Renames can chain within one pass. A "Parc Jarry" record becomes "Jarry
                        ' Park" here; a 1978 one then becomes "Olympic Stadium" at the Jarry Park
                        ' test below, and the Montreal Olympic Stadium test sets Dome True, all in
                        ' the same iteration.
                        If glParkDB(i).PName(0) = "Parc Jarry" Then

                            glParkDB(i).PName(0) = "Jarry Park"

                        End If

                        ' Because Year is changed here, later tests in this iteration see 1972,
                        ' not 1966.
                        If glParkDB(i).PName(0) = "Three Rivers Stadium" Then

                            If glParkDB(i).Year = 1966 Then

                                glParkDB(i).Year = 1972

                            End If

                        End If

                        If glParkDB(i).PName(0) = "San Diego Stadium" Then

                            If glParkDB(i).Year = 1967 Then

                                glParkDB(i).Year = 1972

                            End If
                        End If

                        If glParkDB(i).PName(0) = "Atlanta Stadium" Then

                            Select Case glParkDB(i).Year
                                Case Is = 1984

                                    glParkDB(i).PName(0) = "Fulton County Stadium"

                            End Select

                        End If

                        If glParkDB(i).PName(0) = "Oakland County Coliseum" Then

                            Select Case glParkDB(i).Year
                                Case Is = 1970, 1974

                                    glParkDB(i).PName(0) = "Oakland Coliseum"

                            End Select

                        End If

                        If glParkDB(i).PName(0) = "Royals Stadium" Then

                            Select Case glParkDB(i).Year
                                Case Is = 1970

                                    glParkDB(i).PName(0) = "KC Municipal Stadium"

                            End Select
                        End If

                        ' Two years of the same name map to different names; other years keep the
                        ' name.
                        If glParkDB(i).PName(0) = "Atlanta County Stadium" Then

                            Select Case glParkDB(i).Year

                                Case Is = 1975

                                    glParkDB(i).PName(0) = "Atlanta Stadium"

                                Case Is = 1985

                                    glParkDB(i).PName(0) = "Fulton County Stadium"

                            End Select

                        End If

                        If glParkDB(i).PName(0) = "Atlanta-Fulton County Stadium" Then

                            glParkDB(i).PName(0) = "Fulton County Stadium"

                        End If

                        'Rename globe life
                        If glParkDB(i).PName(0) = "Globe Life Park in Arlington" Then

                            glParkDB(i).PName(0) = "Globe Life Park"

                        End If

                        If glParkDB(i).PName(0) = "Jarry Park" Then

                            If glParkDB(i).Year = 1978 Then

                                glParkDB(i).PName(0) = "Olympic Stadium"

                            End If

                        End If

                        If glParkDB(i).PName(0) = "West Side Park" Then

                            glParkDB(i).PName(0) = "West Side Grounds"

                        End If

                        ' This rename runs after the earlier year-based test on its target name,
                        ' so a record renamed here only meets that test on the next load.
                        If glParkDB(i).PName(0) = "Oakland-Alameda County Coliseum" Then

                            glParkDB(i).PName(0) = "Oakland County Coliseum"

                        End If

                        If glParkDB(i).PName(0) = "Royals Stadium" Then

                            Select Case glParkDB(i).Year
                                Case Is = 1970

                                    glParkDB(i).PName(0) = "KC Municipal Stadium"

                            End Select

                        End If

                        ' Every park record for 1941 gets D26 set, whatever its name.
                        If glParkDB(i).Year = 1941 Then

                            glParkDB(i).D26 = True

                        End If

                        If glParkDB(i).Year = "2001" Then

                            If glParkDB(i).City = "Oakland" Then

                                glParkDB(i).PName(0) = "Oakland Coliseum"

                            End If

                        End If

                        If glParkDB(i).Year = "2001" Then

                            If glParkDB(i).City = "Arizona" Then

                                glParkDB(i).PName(0) = "Bank One Ballpark"

                            End If

                        End If

                        If glParkDB(i).Year = "1985" Then

                            If glParkDB(i).City = "Baltimore" Then

                                glParkDB(i).PName(0) = "Memorial Stadium"
                            End If

                        End If

                        If glParkDB(i).Year = "1985" Then

                            If glParkDB(i).City = "Kansas City" Then

                                glParkDB(i).PName(0) = "Royals Stadium"
                            End If

                        End If

                        If glParkDB(i).Year = "1985" Then

                            If glParkDB(i).City = "Toronto" Then

                                glParkDB(i).PName(0) = "Exhibition Stadium"
                            End If

                        End If

                        If glParkDB(i).PName(0) = "Olympic Stadium" Then

                            If glParkDB(i).City = "Montreal" Then

                                glParkDB(i).Dome = True

                            End If

                        End If

                        ' For this park in 1956, the Col6L and Col6R tables are replaced
                        ' wholesale; the next block does the same for another park.
                        If glParkDB(i).PName(0) = "Crosley Field" Then

                            Select Case glParkDB(i).Year
                                Case Is = 1956

                                    glParkDB(i).Col6L(1) = 9
                                    glParkDB(i).Col6L(2) = 10
                                    glParkDB(i).Col6L(3) = 10
                                    glParkDB(i).Col6L(4) = 10
                                    glParkDB(i).Col6L(5) = 11
                                    glParkDB(i).Col6L(6) = 11
                                    glParkDB(i).Col6R(1) = 10
                                    glParkDB(i).Col6R(2) = 10
                                    glParkDB(i).Col6R(3) = 9
                                    glParkDB(i).Col6R(4) = 8
                                    glParkDB(i).Col6R(5) = 8
                                    glParkDB(i).Col6R(6) = 7

                            End Select

                        End If

                        If glParkDB(i).PName(0) = "Connie Mack Stadium" Then

                            Select Case glParkDB(i).Year
                                Case Is = 1956

                                    glParkDB(i).Col6L(1) = 6
                                    glParkDB(i).Col6L(2) = 6
                                    glParkDB(i).Col6L(3) = 6
                                    glParkDB(i).Col6L(4) = 7
                                    glParkDB(i).Col6L(5) = 7
                                    glParkDB(i).Col6L(6) = 8
                                    glParkDB(i).Col6R(1) = 11
                                    glParkDB(i).Col6R(2) = 11
                                    glParkDB(i).Col6R(3) = 10
                                    glParkDB(i).Col6R(4) = 8
                                    glParkDB(i).Col6R(5) = 8
                                    glParkDB(i).Col6R(6) = 7

                            End Select

                        End If

                        ' Three checks for 1961. The first two map a Los Angeles record under
                        ' either of two names to a single name. The third maps a Chicago record
                        ' that carries the Los Angeles name back to the plain name.
                        If glParkDB(i).Year = 1961 Then

                            If glParkDB(i).PName(0) = "Wrigley Field (LA)" Then

                                If glParkDB(i).City = "Los Angeles" Then

                                    glParkDB(i).PName(0) = "LA Wrigley Field"

                                End If

                            End If

                            If glParkDB(i).PName(0) = "Wrigley Field" Then

                                If glParkDB(i).City = "Los Angeles" Then

                                    glParkDB(i).PName(0) = "LA Wrigley Field"

                                End If

                            End If

                            If glParkDB(i).PName(0) = "Wrigley Field (LA)" Then

                                If glParkDB(i).City = "Chicago" Then

                                    glParkDB(i).PName(0) = "Wrigley Field"

                                End If

                            End If

                        End If

                    Next

                    iBreak = 26

                    ' Fix1970DD runs on every plain load. Of the gated calls below, only Fix2015
                    ' and FixAll have their flags set in this routine.
                    Fix1970DD()

                    If glSeasonOptions.Fix1985 = False Then

                        Fix1985()

                    End If

                    If glSeasonOptions.Fix2018 = False Then

                        Fix2018()

                    End If

                    If glSeasonOptions.Fix2021 = False Then

                        Fix2021()

                    End If

                    If glSeasonOptions.Fix1969 = False Then

                        Fix1969()

                    End If

                    If glSeasonOptions.Fix2015 = False Then

                        Fix2015()
                        glSeasonOptions.Fix2015 = True

                    End If

                    If glSeasonOptions.FixAll = False Then

                        FixAll()
                        glSeasonOptions.FixAll = True

                    End If

                    For i = 1 To glPitchersDB.Count - 1

                        ' c refers to pitcher i. For two pitcher-years, one fielding error value
                        ' is assigned to both FError and FError_Base; the batter pass below gives
                        ' the same players matching values in Fielding(1). Trim lets names stored
                        ' with padding still match.
                        Dim c = glPitchersDB(i)

                        If Trim(c.cName) = "Johnny" And Trim(c.sName) = "O'Brien" Then

                            If c.Year = 1957 Then

                                c.Fielding.FError = 11
                                c.Fielding.FError_Base = 11

                            End If

                        End If

                        If Trim(c.cName) = "Jim" And Trim(c.sName) = "Rooker" Then

                            If c.Year = 1979 Then

                                c.Fielding.FError = 16
                                c.Fielding.FError_Base = 16

                            End If

                        End If

                    Next

                    iBreak = 27

                    ' For "1938DD", the division names and short names in slots 1 and 2 are copied
                    ' from the conferences.
                    If glYear = "1938DD" Then

                        For i = 1 To 2

                            glDivDB(i).Name = glConfDB(i).Name
                            glDivDB(i).sName = glConfDB(i).sName

                        Next

                    End If

                    ' Second batter pass. Names are trimmed before comparison here, so names
                    ' stored with surrounding spaces still match.
                    For i = 1 To glBattersDB.Count - 1

                        With glBattersDB(i)

                            If .Year = 2019 Then

                                If .sName = "Smith" Then

                                    If .cName = "Josh D." Then

                                        .Bats = 2

                                    End If

                                End If

                            End If

                            If Trim(.cName) = "Vada" And Trim(.sName) = "Pinson" Then

                                If .Year = 1972 Then

                                    .Matrix(1, 3) = 31

                                    .Matrix1(1, 3) = ""
                                    .Matrix1(2, 3) = ""

                                    .Matrix1(2, 5) = ""
                                    .Matrix1(3, 5) = "*"

                                    .Matrix(2, 6) = 16
                                    .MatrixRL(2, 6) = 8

                                End If

                            End If

                            If Trim(.cName) = "Oneil" And Trim(.sName) = "Cruz" Then

                                If .Year = 2022 Then

                                    .Bats = 2

                                    .Matrix(6, 3) = 47

                                    .Matrix1(1, 5) = ""
                                    .Matrix1(3, 5) = "*"
                                    .Matrix(4, 6) = 16
                                    .MatrixRL(4, 6) = 11
                                    .Matrix(6, 6) = 10
                                    .Matrix1(6, 6) = "*"

                                End If

                            End If

                            If Trim(.sName) = "Wisdom" Then

                                If .Year = 2019 Then

                                    .Fielding(5).Def = 4

                                End If

                            End If

                            If Trim(.cName) = "Don" And Trim(.sName) = "Kessinger" Then

                                If .Year = 1971 Then

                                    .Matrix1(2, 2) = ""
                                    .Matrix1(6, 4) = "+"

                                End If

                            End If

                            If Trim(.cName) = "Mickey" And Trim(.sName) = "Cochrane" Then

                                If .Year = 1928 Then

                                    .Matrix(1, 2) = 39
                                    .Matrix1(1, 2) = 3

                                End If

                            End If

                            If Trim(.cName) = "Lance" And Trim(.sName) = "Richbourg" Then

                                If .Year = 1928 Then

                                    .Matrix(1, 2) = 39
                                    .Matrix1(1, 2) = 1

                                End If

                            End If

                            If Trim(.cName) = "Frank" And Trim(.sName) = "Robinson" Then

                                If .Year = 1976 Then

                                    ' Fix1976 takes no argument: it is triggered from this
                                    ' batter's test but is not handed record i.
                                    Fix1976()

                                End If

                            End If

                            If Trim(.cName) = "Herb" And Trim(.sName) = "Washington" Then

                                If .Year = 1974 Then

                                    ' Clears ScaleFG and FieldG for indexes 0 to 10 and three
                                    ' LineupG cells in row 10, leaving this player-year with no
                                    ' fielding games recorded.
                                    For r = 0 To 10

                                        .Profile.ScaleFG(r) = 0
                                        .Stats.FieldG(r) = 0

                                    Next

                                    .Stats.LineupG(10, 0) = 0
                                    .Stats.LineupG(10, 1) = 0
                                    .Stats.LineupG(10, 2) = 0

                                End If

                            End If

                            If Trim(.cName) = "Rich" And Trim(.sName) = "Gedman" Then

                                If .Year = 1986 Then

                                    ' Requires name, year and season code together, so the same
                                    ' card in other seasons is left alone.
                                    If .SeasonCode = "1980DD" Then

                                        .Matrix(6, 5) = 1
                                        .Matrix1(4, 5) = "^"

                                    End If

                                End If

                            End If

                            If Trim(.cName) = "Rimp" And Trim(.sName) = "Lanier" Then

                                If .Year = 1971 Then

                                    .Speed = 4

                                End If

                            End If

                            If Trim(.cName) = "Cleon" And Trim(.sName) = "Jones" Then

                                If .Year = 1969 Then

                                    .MatrixBP(1, 3) = 1
                                    .MatrixBP(6, 2) = 1
                                    .MatrixBP(6, 6) = 1

                                    .Matrix(2, 6) = 11
                                    .Matrix(6, 6) = 9

                                End If

                            End If

                            If Trim(.cName) = "Coco" And Trim(.sName) = "Crisp" Then

                                If .Year = 2014 Then

                                    .Fielding(8).Arm = 1

                                End If

                            End If

                            If Trim(.cName) = "Sonny" And Trim(.sName) = "Jackson" Then

                                If .Year = 1968 Then

                                    .Speed = 4

                                End If

                            End If

                            If Trim(.cName) = "Al" And Trim(.sName) = "Weis" Then

                                If .Year = 1969 Then

                                    .Bats = 1

                                    .Matrix(1, 1) = 1
                                    .Matrix(2, 1) = 1
                                    .Matrix(4, 1) = 3
                                    .Matrix(5, 1) = 4

                                    .Matrix(3, 2) = 1

                                    .Matrix(2, 3) = 2
                                    .Matrix1(2, 3) = "*"
                                    .Matrix(6, 3) = 42

                                    .Matrix(2, 4) = 2
                                    .Matrix(4, 4) = 17
                                    .Matrix(5, 4) = 18
                                    .Matrix(6, 4) = 5

                                    .Matrix(1, 5) = 27
                                    .Matrix(6, 5) = 1

                                End If

                            End If

                            If Trim(.cName) = "Lou" And Trim(.sName) = "Brock" Then

                                If .Year = 1969 Then

                                    .Matrix(2, 1) = 1

                                    .Matrix(3, 2) = 1
                                    .Matrix(4, 2) = 1
                                    .Matrix1(4, 2) = ""
                                    .Matrix(5, 2) = 4
                                    .Matrix1(6, 2) = 4

                                    .Matrix(2, 3) = 2
                                    .MatrixBP(2, 3) = 1

                                    .Matrix(1, 4) = 16
                                    .Matrix(2, 4) = 6
                                    .Matrix(4, 4) = 4
                                    .Matrix(6, 4) = 6

                                    .Matrix1(1, 5) = "*"

                                    .Matrix1(2, 6) = "*"
                                    .Matrix(5, 6) = 31

                                End If

                            End If

                            If Trim(.cName) = "Johnny" And Trim(.sName) = "O'Brien" Then

                                If .Year = 1957 Then

                                    .Fielding(1).FError = 11
                                    .Fielding(1).FError_Base = 11
                                    .Fielding(1).Def = 4

                                End If

                            End If

                            If Trim(.cName) = "Jim" And Trim(.sName) = "Rooker" Then

                                If .Year = 1979 Then

                                    .Fielding(1).FError = 16
                                    .Fielding(1).FError_Base = 16

                                End If

                            End If

                            If Trim(.cName) = "Sammy" And Trim(.sName) = "Byrd" Then

                                If .Year = 1934 Then

                                    .Fielding(9).Def = 4

                                End If

                            End If

                            'Rod Carew fields 3B
                            If Trim(.cName) = "Rod" And Trim(.sName) = "Carew" Then

                                If .Year = 1969 Then

                                    .Matrix1(2, 6) = ""
                                    .Matrix1(3, 3) = "**"
                                    .Matrix1(6, 6) = ""

                                End If

                            End If

                            'Add Pitcher Moves to Jerry McNertney
                            If Trim(.cName) = "Jerry" And Trim(.sName) = "McNertney" Then

                                If .Year = 1969 Then

                                    .MatrixRL(2, 6) = 59
                                    .MatrixRL(4, 6) = 0

                                    .MatrixBP(1, 3) = 1
                                    .MatrixBP(2, 3) = 0

                                End If

                            End If

                            'REMOVE RAFT BATSTER
                            If Trim(.cName) = "Tommy" And Trim(.sName) = "Davis" Then

                                If .Year = 1969 Then

                                    .MatrixBP(5, 3) = 1
                                    .MatrixBP(1, 3) = 0

                                End If

                            End If

                            'REMOVE RAFT BATSTER
                            If Trim(.cName) = "Tony" And Trim(.sName) = "Conigliaro" Then

                                If .Year = 1969 Then

                                    .Matrix1(6, 2) = "3"
                                    .MatrixBP(6, 2) = 1
                                    .MatrixBP(3, 3) = 1

                                End If

                            End If

                        End With

                    Next

                    ' Second park pass. Two 1969 parks get all four column tables and Foul
                    ' replaced, followed by single-field changes for other parks and city labels.
                    For i = 1 To glParkDB.Count - 1

                        If glParkDB(i).Year = 1969 Then

                            'fix for Sicks
                            If glParkDB(i).PName(0) = "Sick's Stadium" Then

                                With glParkDB(i)

                                    .Col2(1) = 1
                                    .Col2(2) = 2
                                    .Col2(3) = 3
                                    .Col2(4) = 4
                                    .Col2(5) = 4
                                    .Col2(6) = 5

                                    .Col3(1) = 2
                                    .Col3(2) = 3
                                    .Col3(3) = 3
                                    .Col3(4) = 4
                                    .Col3(5) = 5
                                    .Col3(6) = 5

                                    .Col6L(1) = 7
                                    .Col6L(2) = 8
                                    .Col6L(3) = 9
                                    .Col6L(4) = 9
                                    .Col6L(5) = 10
                                    .Col6L(6) = 10

                                    .Col6R(1) = 11
                                    .Col6R(2) = 10
                                    .Col6R(3) = 9
                                    .Col6R(4) = 9
                                    .Col6R(5) = 8
                                    .Col6R(6) = 7

                                    .Foul = 0

                                End With

                            End If

                            'fix County STADIUM
                            If glParkDB(i).PName(0) = "County Stadium" Then

                                With glParkDB(i)

                                    .Col2(1) = 1
                                    .Col2(2) = 1
                                    .Col2(3) = 2
                                    .Col2(4) = 2
                                    .Col2(5) = 3
                                    .Col2(6) = 4

                                    .Col3(1) = 1
                                    .Col3(2) = 1
                                    .Col3(3) = 2
                                    .Col3(4) = 3
                                    .Col3(5) = 4
                                    .Col3(6) = 5

                                    .Col6L(1) = 6
                                    .Col6L(2) = 7
                                    .Col6L(3) = 7
                                    .Col6L(4) = 9
                                    .Col6L(5) = 9
                                    .Col6L(6) = 10

                                    .Col6R(1) = 10
                                    .Col6R(2) = 10
                                    .Col6R(3) = 9
                                    .Col6R(4) = 9
                                    .Col6R(5) = 8
                                    .Col6R(6) = 7

                                    .Foul = 3

                                End With

                            End If

                        End If

                        If glParkDB(i).PName(0) = "Yankee Stadium" Then
                            If glParkDB(i).Year = 1927 Then
                                glParkDB(i).Foul = 4
                            End If
                        End If

                        If glParkDB(i).PName(0) = "Oakland Coliseum" Then
                            If glParkDB(i).Year = 1984 Then
                                glParkDB(i).Foul = 6

                            End If

                        End If

                        If glParkDB(i).PName(0) = "Yankee Stadium" Then
                            If glParkDB(i).Year = 2012 Then
                                ' Any Col6L or Col6R value of 44 in positions 1 to 6 becomes 11,
                                ' and other values are kept. For example, {7, 8, 44, 9, 10, 44}
                                ' becomes {7, 8, 11, 9, 10, 11}.
                                For j = 1 To 6
                                    If glParkDB(i).Col6L(j) = 44 Then
                                        glParkDB(i).Col6L(j) = 11
                                    End If
                                Next
                                For j = 1 To 6
                                    If glParkDB(i).Col6R(j) = 44 Then
                                        glParkDB(i).Col6R(j) = 11
                                    End If
                                Next
                            End If
                        End If

                        ' The city label renames run in this order. A "Toronto2" record therefore
                        ' becomes "Toronto1" on this load and only becomes "Toronto" on the next,
                        ' since the Toronto1 test has already run by then.
                        If glParkDB(i).City = "St Louis1" Then

                            glParkDB(i).City = "St Louis"

                        End If

                        If glParkDB(i).City = "Toronto1" Then

                            glParkDB(i).City = "Toronto"

                        End If

                        If glParkDB(i).City = "Toronto2" Then

                            glParkDB(i).City = "Toronto1"

                        End If

                    Next

                    iBreak = 28

                    ' FixZeroError runs here and again after the card and team steps near the end
                    ' of the load.
                    Fix1970()
                    FixZeroError()

                    KillLUDat()

                    If glYear = "1935 NNL" Then

                        LegacyUsage1935()

                    End If

                    iBreak = 29

                    For i = 1 To glBattersDB.Count - 1

                        If glBattersDB(i).Year = 1980 Then

                            If glBattersDB(i).sName = "Kelly" Then

                                If glBattersDB(i).cName = "Pat" Then

                                    glBattersDB(i).cName = "Pat F."

                                End If

                            End If

                        End If

                        If glBattersDB(i).Year = 1938 Then

                            If glBattersDB(i).sName = "Hack" Then

                                If glBattersDB(i).cName = "Stan" Then

                                    glBattersDB(i).Fielding(5).Def = 1

                                End If

                            End If

                        End If

                        If glBattersDB(i).Year = 1928 Then

                            If glBattersDB(i).sName = "Gray" Then

                                If glBattersDB(i).cName = "Dolly" Then

                                    glBattersDB(i).cName = "Sam"

                                End If

                            End If

                        End If

                        If glBattersDB(i).Year = 1973 Then

                            If glBattersDB(i).sName = "Otis" Then

                                If glBattersDB(i).cName = "Amos" Then

                                    glBattersDB(i).Fielding(8).Def = 4

                                End If

                            End If

                        End If

                        If glBattersDB(i).Year = 1923 Then

                            ' This block and the matching pitcher and UID blocks match on the id
                            ' plus the year, and set both name fields the same way in all three
                            ' tables.
                            If glBattersDB(i).UIDS = "torricr01" Then

                                glBattersDB(i).sName = "Torriente"
                                glBattersDB(i).cName = "Cristobal"

                            End If

                        End If

                    Next

                    For i = 1 To glPitchersDB.Count - 1

                        If glPitchersDB(i).Year = 1923 Then

                            If glPitchersDB(i).UIDS = "torricr01" Then

                                glPitchersDB(i).sName = "Torriente"
                                glPitchersDB(i).cName = "Cristobal"

                            End If

                        End If

                        If glPitchersDB(i).Year = 1974 Then

                            If glPitchersDB(i).sName = "Fingers" Then

                                glPitchersDB(i).ReliefBonus = 9

                            End If

                        End If

                    Next

                    ' Scans for the first batter with season code "DBDD". If one is found, FixDBDD
                    ' is called once and the scan stops. The DBDDFix flag is only read here, never
                    ' set.
                    If glSeasonOptions.DBDDFix = False Then

                        For i = 1 To glBattersDB.Count - 1

                            If glBattersDB(i).SeasonCode = "DBDD" Then

                                FixDBDD()

                                Exit For

                            End If

                        Next

                    End If

                    For i = 1 To glTeamsDB.Count - 1

                        If glTeamsDB(i).Name = "Miami" And glTeamsDB(i).Year = 3000 Then

                            glTeamsDB(i).Manager(1) = "Jack McKeon"

                        End If

                        If glTeamsDB(i).Name = "New York (A)" And glTeamsDB(i).Year = 1954 Then

                            glTeamsDB(i).Manager(1) = "Casey Stengel"

                        End If

                        If glTeamsDB(i).Name = "Kansas City" And glTeamsDB(i).Year = 1938 Then

                            glTeamsDB(i).Manager(1) = "Andy Cooper"

                        End If

                        If glTeamsDB(i).Name = "Atlanta" And (glTeamsDB(i).Year = 1973 Or glTeamsDB(i).Year = 1974) Then

                            glTeamsDB(i).Manager(1) = "Eddie Mathews"

                        End If

                        If glTeamsDB(i).Name = "Philadelphia" And glTeamsDB(i).Year = 2011 Then

                            glTeamsDB(i).ManagerW(1) = 102
                            glTeamsDB(i).ManagerL(1) = 60

                            glTeamsDB(i).W = 102
                            glTeamsDB(i).l = 60
                        End If

                        If glTeamsDB(i).Name = "Washington" And glTeamsDB(i).Year = 1970 Then

                            glTeamsDB(i).DivString = "6th AL East"

                        End If

                        If glTeamsDB(i).Name = "Chicago (N)" And glTeamsDB(i).Year = 1930 Then

                            glTeamsDB(i).ManagerW(1) = 86
                            glTeamsDB(i).ManagerL(1) = 64

                            glTeamsDB(i).ManagerW(2) = 4
                            glTeamsDB(i).ManagerL(2) = 0

                            glTeamsDB(i).Manager(2) = "Rogers Hornsby"

                        End If

                        If glTeamsDB(i).Manager(1) = "Buck Rogers" And glTeamsDB(i).Year = 1991 Then

                            glTeamsDB(i).Manager(1) = "Buck Rodgers"

                        End If

                        If glTeamsDB(i).Manager(1) = "Jimmy Williams" And glTeamsDB(i).Year = 1986 Then

                            glTeamsDB(i).Manager(1) = "Jimy Williams"

                        End If

                        If glTeamsDB(i).Manager(1) = "Charlie Finley" And glTeamsDB(i).Year = 1970 Then

                            glTeamsDB(i).Manager(1) = "John McNamara"

                        End If

                        ' Fix Ryne Sandberg
                        If glTeamsDB(i).Manager(1) = "Ryan Sandberg" Then

                            glTeamsDB(i).Manager(1) = "Ryne Sandberg"

                        End If

                        ' Kansas City colours change for every year except 1938, gated by the
                        ' shared ColorFix flag. The integers are packed colour values written as
                        ' they stand.
                        If glTeamsDB(i).Name = "Kansas City" Then

                            If glSeasonOptions.ColorFix = False And glTeamsDB(i).Year <> 1938 Then

                                glTeamsDB(i).ForeColour(0) = 16777215
                                glTeamsDB(i).BackColour(0) = 7810048
                                glTeamsDB(i).HighColour(0) = 7810048

                                glTeamsDB(i).ForeColour(1) = 7810048
                                glTeamsDB(i).BackColour(1) = 16777215
                                glTeamsDB(i).HighColour(1) = 7810048

                                glSeasonOptions.ColorFix = True

                            End If

                        End If

                        If glTeamsDB(i).Name = "St Louis (A)" And (glTeamsDB(i).Year = 1928 Or glTeamsDB(i).Year = 1930) Then

                            If glSeasonOptions.ColorFix = False Then

                                glTeamsDB(i).ForeColour(0) = 16777215
                                glTeamsDB(i).BackColour(0) = 1911887
                                glTeamsDB(i).HighColour(0) = 1911887

                                glTeamsDB(i).ForeColour(1) = 1911887
                                glTeamsDB(i).BackColour(1) = 14803425
                                glTeamsDB(i).HighColour(1) = 1911887

                                glSeasonOptions.ColorFix = True

                            End If

                        End If

                    Next

                    ' These four years get SetPV a second time, after the team edits above.
                    If glYear = "2018" Or glYear = "1974" Or glYear = "2019" Or glYear = "2020" Then

                        SetPV()

                    End If

                    ' Applies to the UID table the same name changes that the batter and pitcher
                    ' passes made, keeping the three tables consistent.
                    For i = 1 To glUIDDB.Count - 1

                        If glUIDDB(i).Year = 1928 Then

                            If glUIDDB(i).sName = "Gray" Then

                                If glUIDDB(i).cName = "Dolly" Then

                                    glUIDDB(i).cName = "Sam"

                                End If

                            End If

                        End If

                        If glUIDDB(i).Year = 1980 Then

                            If glUIDDB(i).sName = "Kelly" Then

                                If glUIDDB(i).cName = "Pat" Then

                                    glUIDDB(i).cName = "Pat F."

                                End If

                            End If

                        End If

                        If glUIDDB(i).Year = 1923 Then

                            If glUIDDB(i).UID = "torricr01" Then

                                glUIDDB(i).sName = "Torriente"
                                glUIDDB(i).cName = "Cristobal"

                            End If

                        End If

                    Next

                    For i = 1 To glBattersDB.Count - 1

                        If glBattersDB(i).Year = 1935 Then

                            If glBattersDB(i).sName = "Bankhead" Then

                                If glBattersDB(i).cName = "Sam" Then

                                    glBattersDB(i).Speed = 4

                                End If

                            End If

                            If glBattersDB(i).sName = "Bond" Then

                                If glBattersDB(i).cName = "Ted" Then

                                    glBattersDB(i).Speed = 4

                                End If

                            End If

                            If glBattersDB(i).sName = "Crutchfield" Then

                                If glBattersDB(i).cName = "Jimmie" Then

                                    glBattersDB(i).Speed = 5

                                End If

                            End If

                            If glBattersDB(i).sName = "Gibson" Then

                                If glBattersDB(i).cName = "Josh" Then

                                    glBattersDB(i).Speed = 3

                                End If

                            End If

                        End If

                        If glBattersDB(i).Year = 2011 Then

                            If glBattersDB(i).sName = "Johnson" Then

                                If glBattersDB(i).cName = "Kelly" Then

                                    ' The error value 55 is written only when the fielding rating
                                    ' is 3 and no error value is set yet, so an existing non-zero
                                    ' value is kept.
                                    If glBattersDB(i).Fielding(4).Def = 3 Then

                                        If glBattersDB(i).Fielding(4).FError = 0 Then

                                            glBattersDB(i).Fielding(4).FError = 55
                                            glBattersDB(i).Fielding(4).FError_Base = 55

                                        End If

                                    End If

                                End If

                            End If

                            If glBattersDB(i).sName = "Furcal" Then

                                If glBattersDB(i).cName = "Rafael" Then

                                    If glBattersDB(i).Fielding(6).Def = 2 Then

                                        If glBattersDB(i).Fielding(6).FError = 0 Then

                                            glBattersDB(i).Fielding(6).FError = 42
                                            glBattersDB(i).Fielding(6).FError_Base = 42

                                        End If

                                    End If

                                End If

                            End If

                        End If

                    Next

                    For i = 1 To glPitchersDB.Count - 1

                        If glPitchersDB(i).Year = 1922 Then

                            If glPitchersDB(i).sName = "Davis" Then

                                If glPitchersDB(i).cName = "Dixie" Then

                                    glPitchersDB(i).EH = 1
                                    glPitchersDB(i).BF = 29

                                End If

                            End If

                        End If

                    Next

                    ' These flags record during the pitcher pass which seasons are present. Each
                    ' season routine below then runs at most once after the loop, however many
                    ' pitchers match.
                    Dim bFix1941 = False
                    Dim bFix2024 = False
                    Dim bFix2023 = False

                    For i = 1 To glPitchersDB.Count - 1

                        If glPitchersDB(i).Year = 1941 Then

                            If glPitchersDB(i).sName = "Earley" Then

                                If glPitchersDB(i).cName = "Tom" Then

                                    glPitchersDB(i).Start = 8
                                    glPitchersDB(i).StartBonus = 6
                                    glPitchersDB(i).ReliefBonus = 8
                                    glPitchersDB(i).Relief = 6
                                    glPitchersDB(i).BF = 31
                                    glPitchersDB(i).BFBoost = 1
                                    glPitchersDB(i).EH = 2

                                End If

                            End If

                            If glPitchersDB(i).sName = "Carpenter" Then

                                If glPitchersDB(i).cName = "Bob" Then

                                    glPitchersDB(i).Start = 6
                                    glPitchersDB(i).StartBonus = 6
                                    glPitchersDB(i).ReliefBonus = 7
                                    glPitchersDB(i).Relief = 5
                                    glPitchersDB(i).BF = 25
                                    glPitchersDB(i).BFBoost = 1
                                    glPitchersDB(i).EH = 3

                                End If

                            End If

                        End If

                        If glPitchersDB(i).Year = 1928 Then

                            If glPitchersDB(i).sName = "Gray" Then

                                If glPitchersDB(i).cName = "Dolly" Then

                                    glPitchersDB(i).cName = "Sam"

                                End If

                            End If

                        End If

                        If glPitchersDB(i).Year = 1941 Then
                            bFix1941 = True
                        End If

                        If glPitchersDB(i).Year = 2024 Then
                            bFix2024 = True
                        End If

                        If glPitchersDB(i).Year = 2023 Then
                            bFix2023 = True
                        End If

                        If glPitchersDB(i).Year = 1927 Then

                            If glPitchersDB(i).sName = "Bush" Then

                                If glPitchersDB(i).cName = "Joe" Then

                                    glPitchersDB(i).Start = 3
                                    glPitchersDB(i).BF = 12

                                End If

                            End If

                        End If

                    Next

                    iBreak = 30

                    If bFix1941 Then
                        Fix1941Pitchers()
                    End If

                    If bFix2024 Then
                        Fix2024Pitchers()
                    End If

                    If bFix2023 Then
                        Fix2023Pitchers()
                    End If

                    If glSeasonOptions.Fix2024Fielding = False Then
                        Fix2024Fielding()
                    End If

                    Fix2025Fielding()

                    Fix1981Batting()
                    SetRealPitcherTeamTotals()

                    SortTeamNames()
                    SortParkNames()

                    iBreak = 31

                    ' Create new logs for NEW players (for commish and FC leagues))
                    ' This includes fixing the gamelogs for Index of 0 that definitly don't exist.

                    If glLogP_Index.Count - 1 < glUIDDB.Count - 1 Then

                        ' Pads the pitcher log index table until its last index equals the UID
                        ' table's. The If above guarantees the table starts shorter, so the Do
                        ' loop can add first and test afterwards. With 501 UIDs and 498 index
                        ' entries, three new c_Stats1_COL(200) objects are added. The next blocks
                        ' pad the batter index and both game logs the same way.
                        Do

                            glLogP_Index.Add(New c_Stats1_COL(200))

                        Loop While ((glLogP_Index.Count - 1) = glUIDDB.Count - 1) = False

                    End If

                    If glLogB_Index.Count - 1 < glUIDDB.Count - 1 Then

                        Do

                            glLogB_Index.Add(New c_Stats1_COL(200))

                        Loop While ((glLogB_Index.Count - 1) = glUIDDB.Count - 1) = False

                    End If

                    If glGameLog_B.Count - 1 < glUIDDB.Count - 1 Then

                        Do

                            glGameLog_B.Add(New c_TGames_COL)

                        Loop While ((glGameLog_B.Count - 1) = glUIDDB.Count - 1) = False

                    End If

                    If glGameLog_P.Count - 1 < glUIDDB.Count - 1 Then

                        Do

                            glGameLog_P.Add(New c_TGames_COL)

                        Loop While ((glGameLog_P.Count - 1) = glUIDDB.Count - 1) = False

                    End If

                    If glGameLog_B.Count - 1 < glUIDDB.Count - 1 Then

                        Do

                            glGameLog_B.Add(New c_TGames_COL)

                        Loop While ((glGameLog_B.Count - 1) = glUIDDB.Count - 1) = False

                    End If

                    ' UIDs are reset only after the log tables have been brought up to the UID
                    ' count.
                    ResetUIDs()

                    ' Manager names and won-lost splits for three team-years, each applied only
                    ' when Manager(1) still holds the expected stored name.
                    For i = 1 To glTeamsDB.Count - 1

                        If glTeamsDB(i).Year = 1960 Then
                            If glTeamsDB(i).Name = "Philadelphia (N)" Then
                                If glTeamsDB(i).Manager(1) = "Eddie Sawyer" Then

                                    glTeamsDB(i).Manager(2) = "Andy Cohen"
                                    glTeamsDB(i).Manager(3) = "Gene Mauch"

                                    glTeamsDB(i).ManagerW(1) = 0
                                    glTeamsDB(i).ManagerW(2) = 1
                                    glTeamsDB(i).ManagerW(3) = 58

                                    glTeamsDB(i).ManagerL(1) = 1
                                    glTeamsDB(i).ManagerL(2) = 0
                                    glTeamsDB(i).ManagerL(3) = 94

                                End If
                            End If
                        End If

                        If glTeamsDB(i).Year = 2013 Then
                            If glTeamsDB(i).Name = "Seattle" Then
                                If glTeamsDB(i).Manager(1) = "Eric Wedge" Then

                                    glTeamsDB(i).Manager(2) = "Robby Thompson"
                                    glTeamsDB(i).Manager(3) = "Eric Wedge"

                                    glTeamsDB(i).ManagerW(1) = 46
                                    glTeamsDB(i).ManagerW(2) = 13
                                    glTeamsDB(i).ManagerW(3) = 12

                                    glTeamsDB(i).ManagerL(1) = 52
                                    glTeamsDB(i).ManagerL(2) = 15
                                    glTeamsDB(i).ManagerL(3) = 24

                                End If
                            End If
                        End If
                        'fix stanky name for 1967 Philadelphia
                        If glTeamsDB(i).Year = 1967 Then
                            If glTeamsDB(i).Name = "Philadelphia (N)" Then
                                If glTeamsDB(i).Manager(1) = "Eddie Stankey" Then

                                    glTeamsDB(i).Manager(1) = "Eddie Stanky"

                                End If
                            End If
                        End If
                    Next

                    ' Team element 0 gets Real_P(25) = (Real_P(12) + Real_P(9)) / (Real_P(8) / 3).
                    ' The step is skipped when Real_P(8) is 0, which avoids dividing by zero. With
                    ' values 1400, 500 and 4374, the result is 1900 / 1458 ≈ 1.30.
                    With glTeamsDB(0)
                        If .Real_P(8) > 0 Then
                            .Real_P(25) = (.Real_P(12) + .Real_P(9)) / (.Real_P(8) / 3) ' Pitcher's WARP
                        End If
                    End With

                    ' One-time card refresh. When program data holds pitcher cards for this year
                    ' and PitcherCardsNew is False, the user's card file is deleted, replaced with
                    ' a copy, loaded, patched, saved back and split, and the flag is set. When
                    ' glYear needs no trimming, this path differs from the PitchCards.re4 loaded
                    ' earlier only in letter case, which Windows paths ignore, so the in-memory
                    ' cards are replaced.
                    If System.IO.File.Exists(glPath & "data\pitchercards\" & glYear & "_pitchcards.re4") And glSeasonOptions.PitcherCardsNew = False Then

                        KillFile(glUserPath & "seasons\" & glYear & "\pitchcards.re4")
                        System.IO.File.Copy(glPath & "data\pitchercards\" & glYear & "_pitchcards.re4", glUserPath & "seasons\" & glYear & "\pitchcards.re4")

                        LSBinary(glPitchCardsDB, glUserPath & "seasons\" & glYear & "\pitchcards.re4", True)

                        For a = 1 To glPitchCardsDB.Count - 1

                            For b = 1 To 6

                                ' In columns 1 to 6, a row-0 value that reads as 0 is filled from
                                ' row 6, in both Matrix and Matrix1.
                                If Val(glPitchCardsDB(a).Matrix(0, b)) = 0 Then

                                    glPitchCardsDB(a).Matrix(0, b) = glPitchCardsDB(a).Matrix(6, b)
                                    glPitchCardsDB(a).Matrix1(0, b) = glPitchCardsDB(a).Matrix1(6, b)

                                End If

                            Next

                            ' A row-6 value in column 3 above 10 is split by its first and last
                            ' digits: 37 formats as "37", row 6 keeps 3 and row 0 gets 7. This
                            ' runs after the row-0 fill, so for column 3 its row-0 value wins.
                            If glPitchCardsDB(a).Matrix(6, 3) > 10 Then

                                Dim sTemp As String

                                sTemp = Format(glPitchCardsDB(a).Matrix(6, 3))

                                glPitchCardsDB(a).Matrix(6, 3) = Val(Left(sTemp, 1))

                                glPitchCardsDB(a).Matrix(0, 3) = Val(Right(sTemp, 1))

                            End If

                        Next

                        LSBinary(glPitchCardsDB, glUserPath & "seasons\" & glYear & "\pitchcards.re4", False)

                        SplitCards()

                        glSeasonOptions.PitcherCardsNew = True

                    End If

                    ' For one pitcher id in one year, the card's team index is swapped: 28 becomes
                    ' 12 and 15 becomes 23. The next block maps the other id the opposite way, 12
                    ' to 28 and 23 to 15.
                    For i = 1 To glPitchCardsDB.Count - 1

                        If Trim(glPitchCardsDB(i).UIDS) = "sandesc01" And glPitchCardsDB(i).Year = 1993 Then

                            Select Case glPitchCardsDB(i).Team

                                Case Is = 28

                                    glPitchCardsDB(i).Team = 12

                                Case Is = 15

                                    glPitchCardsDB(i).Team = 23

                            End Select

                        End If

                        If Trim(glPitchCardsDB(i).UIDS) = "masonro01" And glPitchCardsDB(i).Year = 1993 Then

                            Select Case glPitchCardsDB(i).Team

                                Case Is = 12

                                    glPitchCardsDB(i).Team = 28

                                Case Is = 23

                                    glPitchCardsDB(i).Team = 15

                            End Select

                        End If

                    Next

                    iBreak = 32

                    ' SplitCards runs on every plain load, so it runs a second time when the card
                    ' refresh above has already run.
                    SplitCards()

                    For i = 1 To glTeamsDB.Count - 1

                        ' Converts the old Control number to ControlNew once: Control 1 gives True
                        ' and any other value gives False. Control is then set to 999, so the
                        ' conversion is skipped on later loads.
                        If glTeamsDB(i).Control <> 999 Then

                            glTeamsDB(i).ControlNew = glTeamsDB(i).Control = 1
                            glTeamsDB(i).Control = 999

                        End If

                        ' Checks Manager indexes 0 to 2 for one stored spelling and replaces it.
                        For n = 0 To 2

                            If glTeamsDB(i).Manager(n) = "Casey Stengal" Then

                                glTeamsDB(i).Manager(n) = "Casey Stengel"

                            End If

                        Next

                    Next

                    If glSeasonOptions.Draft = False Then

                        SetErrorBands()

                    End If

                    FixZeroError()

                    FixPitcherStats()

                    ' Index guards before fixed positions: Count > 110 makes index 108 valid, and
                    ' Count > 184 makes index 184 valid. Each entry is changed only when its UID
                    ' and team both match.
                    If glTradesDB.Count > 110 Then

                        If glTradesDB(108).UID = "jacobsp01" Then

                            If glTradesDB(108).Team = 13 Then

                                glTradesDB(108).Trans = 0

                            End If

                        End If

                    End If

                    If glTransactionsDB.Count > 184 Then

                        If glTransactionsDB(184).UID = "jacobsp01" Then

                            If glTransactionsDB(184).Team = 13 Then

                                glTransactionsDB(184).TType = 0

                            End If

                        End If

                    End If

                    iBreak = 34

                    ' An RL0 of 0 means the relief settings were never set, so a season with a
                    ' non-zero RL0 keeps its stored values. The listed years get their own set of
                    ' values, and all other years get the Case Else values.
                    If glSeasonOptions.RL0 = 0 Then

                        Select Case glYear

                            Case "1960"

                                glSeasonOptions.RL0 = 28 'Freq for First ML
                                glSeasonOptions.RL1 = 25 'Freq for First MR
                                glSeasonOptions.RL2 = 40 'Freq for Last MR
                                glSeasonOptions.RLD1 = 19
                                glSeasonOptions.RLD2 = 1
                                glSeasonOptions.RLM1 = 5
                                glSeasonOptions.RLM2 = 9

                            Case "1964"

                                glSeasonOptions.RL0 = 28
                                glSeasonOptions.RL1 = 25
                                glSeasonOptions.RL2 = 40
                                glSeasonOptions.RLD1 = 14 'Change on left
                                glSeasonOptions.RLD2 = 1
                                glSeasonOptions.RLM1 = 5
                                glSeasonOptions.RLM2 = 9 'Change on left

                            Case "1965"

                                glSeasonOptions.RL0 = 28
                                glSeasonOptions.RL1 = 25
                                glSeasonOptions.RL2 = 40
                                glSeasonOptions.RLD1 = 13 'Change on left
                                glSeasonOptions.RLD2 = 1
                                glSeasonOptions.RLM1 = 5
                                glSeasonOptions.RLM2 = 9 'Change on left

                            Case "1967"

                                glSeasonOptions.RL0 = 28
                                glSeasonOptions.RL1 = 25
                                glSeasonOptions.RL2 = 40
                                glSeasonOptions.RLD1 = 11 'Change on left
                                glSeasonOptions.RLD2 = 1
                                glSeasonOptions.RLM1 = 5
                                glSeasonOptions.RLM2 = 9 'Change on left

                            Case Else

                                glSeasonOptions.RL0 = 25
                                glSeasonOptions.RL1 = 40
                                glSeasonOptions.RL2 = 0
                                glSeasonOptions.RLD1 = 1 'Change on left
                                glSeasonOptions.RLD2 = 0
                                glSeasonOptions.RLM1 = 9
                                glSeasonOptions.RLM2 = 0

                        End Select

                        Select Case glYear

                            ' Roster25P is set to 10 for these season codes and to 11 for the
                            ' rest, but only when RL0 was 0.
                            Case "1908", "DBDD", "1923NNL", "1940DD", "1956", "1960", "1964", "1965", "1967", "1971", "1975"

                                glSeasonOptions.Roster25P = 10

                            Case Else

                                glSeasonOptions.Roster25P = 11

                        End Select

                    End If

                End If

                iBreak = 35

                ' Fix1972Parks runs last on a plain load, after both park passes.
                If bLoad Then

                    Fix1972Parks()

                End If

                ' Reached by both a plain load and a save: profiles are kept, glData.Team is reset
                ' to 0 and the cursor is restored.
                glSeasonOptions.Keep_Profiles = True

                glData.Team = 0

                Mouse.OverrideCursor = Nothing

            End If

        End If

    End Sub

End Module
