' Recomputes derived fielding figures and league totals for teams and batters, applies per-season
' corrections read from comma-separated files under data\fix, and runs the conversion of an older
' exported season archive into a new season folder. Team index 0 and column 0 of the per-position
' arrays hold totals, and several routines clear or rebuild them from indexes 1 and up, so they
' must run after the per-entry values are set. GetDP is the shared reader for the DP correction
' files and is called both by FixDP1950 and by FixFielding before each team's figures are derived.
' ConvertV3 runs the legacy converters in a fixed order, then applies the 1960 correction and
' rebuilds the team 0 total. LegacyUsageRAFT overwrites batter and pitcher usage from one
' correction file, reading it in two passes.
Imports System.Windows.Controls

Partial Module Legacy_ConvertV3

    ''' <summary>
    ''' Looks up the team in DPFix_&lt;year&gt;.txt and stores field 2 of its line in Real_F(6, 0).
    ''' The year is glYear unless bT is True, in which case the team's own Year picks the file. The
    ''' team name is matched against field 1, a line whose field 0 is &lt;END&gt; stops the scan,
    ''' and a missing file leaves the value unchanged.
    ''' </summary>
    Public Sub GetDP(sT As Integer, Optional bT As Boolean = False)
        Dim sDate As String = glYear
        If bT = True Then sDate = Format$(glTeamsDB(sT).Year)

        If Not IO.File.Exists(glPath & "data\fix\DPFix_" & sDate & ".txt") Then Exit Sub
        Dim fs As IO.FileStream = Nothing
        fs = New IO.FileStream(glPath & "data\fix\DPFix_" & sDate & ".txt", IO.FileMode.OpenOrCreate, IO.FileAccess.Read)
        Dim sR As New IO.StreamReader(fs)
        Dim Temp() As String
        Do
            Temp = Split(sR.ReadLine, ",")
            ' Lines with fewer than two fields are skipped. On a match, Temp(0) is set to <END> so
            ' the loop stops at the first matching team instead of reading the rest of the file.
            If Temp(0) <> "<END>" AndAlso UBound(Temp) >= 1 Then
                If Temp(1) = Trim(glTeamsDB(sT).Name) Then
                    glTeamsDB(sT).Real_F(6, 0) = Val(Temp(2))
                    Temp(0) = "<END>"
                End If
            End If
        Loop Until Temp(0) = "<END>" Or sR.EndOfStream

        fs.Close()
        sR.Close()
    End Sub

    ''' <summary>
    ''' Passes bT so each 1950 team's own year selects the file, then rebuilds team 0 as the sum of
    ''' all other teams, since GetDP only updates individual teams.
    ''' </summary>
    Public Sub FixDP1950()
        glSeasonOptions.Fix1950 = True
        For i = 1 To glTeamsDB.Count - 1
            If glTeamsDB(i).Year = 1950 Then GetDP(i, True)
        Next
        glTeamsDB(0).Real_F(6, 0) = 0
        For t = 1 To glTeamsDB.Count - 1
            glTeamsDB(0).Real_F(6, 0) += glTeamsDB(t).Real_F(6, 0)
        Next
    End Sub

    Public Sub FixFielding()
        ' A 1908 season keeps its loaded fielding figures, and 1908 batters are skipped the same
        ' way below.
        If glYear = "1908" Then Exit Sub
        Dim t, j As Integer
        Dim temp, fld, chc As Single
        For t = 1 To glTeamsDB.Count - 1
            ' GetDP runs first, so Real_F(6, 0) comes from the correction file whenever a line
            ' matches the team.
            GetDP(t)

            For j = 0 To 9
                ' Row 15 is rows 3 + 4 + 5 for each column, and row 16 is row 15 over row 1, times
                ' 9 for position columns 1 to 9 but not column 0. Example: rows 3, 4, 5 of 20, 5,
                ' 2 give 27, and with row 1 at 27, column 0 gets 1 while column 3 gets 9. A zero
                ' row 1 leaves row 16 as it was.
                glTeamsDB(t).Real_F(15, j) = glTeamsDB(t).Real_F(3, j) + glTeamsDB(t).Real_F(4, j) + glTeamsDB(t).Real_F(5, j)
                fld = glTeamsDB(t).Real_F(15, j) : chc = glTeamsDB(t).Real_F(1, j)

                Dim mlt As Integer = 1
                If j <> 0 Then mlt = 9
                If chc > 0 Then glTeamsDB(t).Real_F(16, j) = (fld / chc) * mlt
            Next
        Next

        For t = 1 To glBattersDB.Count - 1
            If glBattersDB(t).Year = 1908 Then Continue For

            ' Column 0 of rows 1 to 20 is cleared so the totals loop below can accumulate into it.
            ' The Single counter is converted to an index on each access.
            For temp = 1 To 20
                glBattersDB(t).Stats.RealF_T(temp, 0) = 0
            Next

            ' Per-position rows 15 and 16 are derived in both RealF_T and RealF_S, with no
            ' multiplier, unlike the team figures.
            For j = 1 To 9
                glBattersDB(t).Stats.RealF_T(15, j) = glBattersDB(t).Stats.RealF_T(3, j) + glBattersDB(t).Stats.RealF_T(4, j) + glBattersDB(t).Stats.RealF_T(5, j)
                fld = glBattersDB(t).Stats.RealF_T(15, j) : chc = glBattersDB(t).Stats.RealF_T(1, j)
                If chc > 0 Then
                    glBattersDB(t).Stats.RealF_T(16, j) = fld / chc
                End If

                glBattersDB(t).Stats.RealF_S(15, j) = glBattersDB(t).Stats.RealF_S(3, j) + glBattersDB(t).Stats.RealF_S(4, j) + glBattersDB(t).Stats.RealF_S(5, j)
                fld = glBattersDB(t).Stats.RealF_S(15, j) : chc = glBattersDB(t).Stats.RealF_S(1, j)
                If chc > 0 Then
                    glBattersDB(t).Stats.RealF_S(16, j) = fld / chc
                End If
            Next

            ' Only RealF_T column 0 is rebuilt from positions 1 to 9. RealF_S column 0 keeps
            ' whatever it already held and is used as is further down.
            For temp = 1 To 20
                For j = 1 To 9
                    glBattersDB(t).Stats.RealF_T(temp, 0) = glBattersDB(t).Stats.RealF_T(temp, 0) + glBattersDB(t).Stats.RealF_T(temp, j)
                Next
            Next
            ' Column 0 ratios are recomputed from the summed counts. Row 8 is (row 3 + row 4) over
            ' (rows 3 + 4 + 5), row 9 is the same numerator over row 1, row 10 is over row 2 times
            ' 9, and row 16 is row 15 over row 1. Example: rows 3, 4, 5 of 200, 50, 10 give row 15
            ' = 260 and row 8 ≈ 0.9615. When a denominator is zero, the value summed above stays.
            fld = glBattersDB(t).Stats.RealF_T(3, 0) + glBattersDB(t).Stats.RealF_T(4, 0)
            chc = fld + glBattersDB(t).Stats.RealF_T(5, 0)
            glBattersDB(t).Stats.RealF_T(15, 0) = chc
            If chc > 0 Then glBattersDB(t).Stats.RealF_T(8, 0) = fld / chc
            fld = glBattersDB(t).Stats.RealF_T(3, 0) + glBattersDB(t).Stats.RealF_T(4, 0)
            chc = glBattersDB(t).Stats.RealF_T(1, 0)
            If chc > 0 Then glBattersDB(t).Stats.RealF_T(9, 0) = fld / chc
            fld = glBattersDB(t).Stats.RealF_T(3, 0) + glBattersDB(t).Stats.RealF_T(4, 0)
            chc = glBattersDB(t).Stats.RealF_T(2, 0)
            If chc > 0 Then glBattersDB(t).Stats.RealF_T(10, 0) = fld / chc * 9
            fld = glBattersDB(t).Stats.RealF_T(15, 0) : chc = glBattersDB(t).Stats.RealF_T(1, 0)
            If chc > 0 Then
                glBattersDB(t).Stats.RealF_T(16, 0) = fld / chc
            End If

            ' Same column 0 derivation as above, applied to RealF_S.
            fld = glBattersDB(t).Stats.RealF_S(3, 0) + glBattersDB(t).Stats.RealF_S(4, 0)
            chc = fld + glBattersDB(t).Stats.RealF_S(5, 0)
            glBattersDB(t).Stats.RealF_S(15, 0) = chc
            If chc > 0 Then glBattersDB(t).Stats.RealF_S(8, 0) = fld / chc
            fld = glBattersDB(t).Stats.RealF_S(3, 0) + glBattersDB(t).Stats.RealF_S(4, 0)
            chc = glBattersDB(t).Stats.RealF_S(1, 0)
            If chc > 0 Then glBattersDB(t).Stats.RealF_S(9, 0) = fld / chc
            fld = glBattersDB(t).Stats.RealF_S(3, 0) + glBattersDB(t).Stats.RealF_S(4, 0)
            chc = glBattersDB(t).Stats.RealF_S(2, 0)
            If chc > 0 Then glBattersDB(t).Stats.RealF_S(10, 0) = fld / chc * 9
            fld = glBattersDB(t).Stats.RealF_S(15, 0) : chc = glBattersDB(t).Stats.RealF_S(1, 0)
            If chc > 0 Then
                glBattersDB(t).Stats.RealF_S(16, 0) = fld / chc
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds rows 13 and 14 of column 0 for every team, including index 0, by adding column 2 of
    ''' each batter's RealF_T to both the batter's team and team 0. Clearing first keeps repeated
    ''' calls from double counting.
    ''' </summary>
    Public Sub FixSBCS1930()
        Dim t, j As Integer
        For t = 0 To glTeamsDB.Count - 1
            glTeamsDB(t).Real_F(13, 0) = 0
            glTeamsDB(t).Real_F(14, 0) = 0
        Next

        For t = 1 To glBattersDB.Count - 1
            ' glBattersDB(t).Team is used directly as an index into glTeamsDB, so it has to be a
            ' valid team index.
            glTeamsDB(glBattersDB(t).Team).Real_F(13, 0) += glBattersDB(t).Stats.RealF_T(13, 2)
            glTeamsDB(0).Real_F(13, 0) += glBattersDB(t).Stats.RealF_T(13, 2)
            glTeamsDB(glBattersDB(t).Team).Real_F(14, 0) += glBattersDB(t).Stats.RealF_T(14, 2)
            glTeamsDB(0).Real_F(14, 0) += glBattersDB(t).Stats.RealF_T(14, 2)
        Next
    End Sub

    ''' <summary>
    ''' Copies column 1 of rows 13 and 14 into column 0 for each team from index 1; team 0 is left
    ''' as it is.
    ''' </summary>
    Public Sub FixSBCS()
        Dim t, j As Integer
        For t = 1 To glTeamsDB.Count - 1
            glTeamsDB(t).Real_F(13, 0) = glTeamsDB(t).Real_F(13, 1)
            glTeamsDB(t).Real_F(14, 0) = glTeamsDB(t).Real_F(14, 1)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the season folder for glYear from Import_V3\&lt;year&gt;_exp.cnv. The existing
    ''' season directory is deleted, the archive is unzipped, and each exported file under Export_V4
    ''' is converted in turn while TB shows progress.
    ''' </summary>
    Public Sub ConvertV3(ByVal TB As TextBlock)
        TB.Text = "Unzipping..." & glYear
        ' DoEvents lets the status text repaint between steps, since the work runs synchronously.
        DoEvents()
        DeleteDirectory(glUserPath & "\Seasons\" & glYear)
        Display_MainScreen.UnZipFile(glUserPath & "\Import_V3\" & glYear & "_exp.cnv", glUserPath & "\seasons\" & glYear)

        CreateDir(glUserPath & "\seasons\" & glYear & "\boxscores")
        CreateDir(glUserPath & "\seasons\" & glYear & "\Managers")
        CreateDir(glUserPath & "\seasons\" & glYear & "\Undo")

        TB.Text = "Converting Season Data..."
        glSeasonOptions = New c_SeasonOptions

        ' StatNos.txt must exist in the unzipped Export_V4 folder, because FileMode.Open throws
        ' otherwise. Its first six lines are read as numbers into mStatsNO(1) to mStatsNO(6)
        ' before any converter runs.
        Dim fs As IO.FileStream = New IO.FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\StatNos.txt", IO.FileMode.Open, IO.FileAccess.Read)
        Dim sR As New IO.StreamReader(fs)

        For k = 1 To 6
            mStatsNO(k) = Val(sR.ReadLine)
        Next

        sR.Close()
        fs.Close()
        sR = Nothing : fs = Nothing
        DoEvents()

        LegacyConvert_Misc()

        TB.Text = "Converting Batter File..."
        DoEvents()
        LegacyConvertBatters(False)

        TB.Text = "Converting Pitcher File..."
        DoEvents()
        LegacyConvertPitchers(False)

        TB.Text = "Converting Pitcher File..."
        DoEvents()
        LegacyConvertTeams()

        TB.Text = "Converting ID File..."
        DoEvents()
        LegacyConvertUID()

        TB.Text = "Converting Transaction File..."
        DoEvents()
        LegacyConvertTrans()

        TB.Text = "Converting Trades File..."
        DoEvents()
        LegacyConvertTrades()

        TB.Text = "Converting Schedule File..."
        DoEvents()
        LegacyConvertSchedule()

        ' Schedule type, round and as-played files are optional and are converted only when
        ' present. An as-scheduled file only changes the status text.
        If IO.File.Exists(glUserPath & "Seasons\" & glYear & "\Export_V4\ScheduleT.txt") Then LegacyConvertScheduleType()
        If IO.File.Exists(glUserPath & "Seasons\" & glYear & "\Export_V4\ScheduleR.txt") Then LegacyConvertScheduleRound()
        If IO.File.Exists(glUserPath & "Seasons\" & glYear & "\Export_V4\Schedule_AP.txt") Then
            TB.Text = "Converting As Played Schedule..."
            DoEvents()
            LegacyConvertSchedule_AP()
        End If
        If IO.File.Exists(glUserPath & "Seasons\" & glYear & "\Export_V4\Schedule_AS.txt") Then
            TB.Text = "Converting As Scheduled Schedule..."
            DoEvents()
        End If

        TB.Text = "Converting Ballpark File..."
        DoEvents()
        LegacyConvertBallparks(False)

        TB.Text = "Converting Team Specific Players..."
        DoEvents()
        LegacyConvertBatters_Team()
        LegacyConvertPitchers_Team()

        TB.Text = "Converting Opening Day Rosters..."
        DoEvents()
        LegacyConvertODR()

        TB.Text = "Converting Real Lineups..."
        DoEvents()
        LegacyConvertRLU()

        TB.Text = "Converting Season Structure..."
        DoEvents()
        LegacyConvertConf()
        LegacyConvertDiv()
        LegacyConvertSeasonoptions()

        TB.Text = "Saving Files..."
        DoEvents()
        SaveInitialFiles()

        TB.Text = "Resetting Season..."
        DoEvents()

        LegacyConvertPlayoff()
        LegacyReset()
        SortTeamNames()

        SetNewSeasonStuff()

        ' Each .cnv file in Export_V4 is passed by name to ConvertBoxScore. The status updates on
        ' the first file and on every hundredth (1, 100, 200 …) of UBound + 1 files.
        Dim files() As String = IO.Directory.GetFiles(glUserPath & "Seasons\" & glYear & "\Export_V4", "*.cnv")
        Dim file As String = ""
        Dim cntr As Integer = 0
        Dim fInfo As IO.FileInfo
        For Each file In files
            fInfo = New IO.FileInfo(file)
            cntr += 1
            If cntr Mod 100 = 0 Or cntr = 1 Then
                TB.Text = "Converting Box " & Format$(cntr) & " of " & Format$(UBound(files) + 1)
                DoEvents()
            End If
            ConvertBoxScore(fInfo.Name)
        Next

        TB.Text = "Final Stuff..."
        DoEvents()
        LegacyConvertTeamLU()
        LegacyConvertInj_B()
        LegacyConvertInj_P()

        LegacyConvertTeamStats()
        LegacyConvertPlayerStats()
        LegacyConvertPlayerTeamStats()

        ImportEH()

        SetClosers()
        SetRealTotals()

        TB.Text = "Removing files..."
        DoEvents()

        ' The title image is copied up into the season folder before Export_V4 and its contents
        ' are removed.
        If IO.File.Exists(glUserPath & "Seasons\" & glYear & "\Export_V4\" & glYear & "_Title.jpg") Then
            IO.File.Copy(glUserPath & "Seasons\" & glYear & "\Export_V4\" & glYear & "_Title.jpg", glUserPath & "Seasons\" & glYear & "\" & glYear & "_Title.jpg")
        End If

        RemoveFiles(glUserPath & "Seasons\" & glYear & "\Export_V4")
        DeleteDirectory(glUserPath & "Seasons\" & glYear & "\Export_V4")

        ' Champ is set if any schedule entry from index 1 has the Champ type; the scan stops at
        ' the first one.
        For i = 1 To glScheduleDB.Count - 1
            If glScheduleDB(i).type = e_GameType.Champ Then
                glSeasonOptions.Champ = True
                Exit For
            End If
        Next



        ' For 1960 teams, the DP value is reloaded from DPFix_1960.txt. Its lines put the team
        ' name in field 0 and the value in field 1, unlike the layout GetDP reads. Every matching
        ' line assigns, so the last match wins.
        For t = 1 To glTeamsDB.Count - 1
            If glTeamsDB(t).Year = 1960 Then
                Dim fName As String = glPath & "data\fix\DPFix_1960.txt"
                If IO.File.Exists(fName) Then
                    Dim fs1 As New IO.FileStream(fName, IO.FileMode.Open, IO.FileAccess.Read)
                    Dim sR1 As New IO.StreamReader(fs1)
                    Do Until sR1.EndOfStream
                        Dim temp() As String = Split(sR1.ReadLine, ",")
                        If Trim(temp(0)) = Trim(glTeamsDB(t).Name) Then glTeamsDB(t).Real_F(6, 0) = Val(temp(1))
                    Loop

                    sR1.Close()
                    fs1.Close : sR1.Dispose() : fs1.Dispose()

                End If
            End If
        Next

        ' Team 0 is rebuilt as the sum of row 6 column 0 over all other teams, after the 1960 fix,
        ' so the total reflects the corrected values.
        glTeamsDB(0).Real_F(6, 0) = 0
        For t = 1 To glTeamsDB.Count - 1
            glTeamsDB(0).Real_F(6, 0) += glTeamsDB(t).Real_F(6, 0)
        Next

        LoadSaveSeason(False, False)

    End Sub

    ''' <summary>
    ''' Rebuilds batter usage from RAFTUsage.txt. Each line holds a UID in field 0, a multiplier in
    ''' field 1, nine lineup counts in fields 2 to 10, ten position game counts in fields 11 to 20
    ''' and WAR in field 21. A second pass reads pitcher WAR and counts from fields 22 to 28 of the
    ''' same lines.
    ''' </summary>
    Public Sub LegacyUsageRAFT()
        If Not IO.File.Exists(glPath & "Data\fix\RAFTUsage.txt") Then Exit Sub

        Dim fs As IO.FileStream = Nothing
        fs = New IO.FileStream(glPath & "Data\fix\RAFTUsage.txt", IO.FileMode.Open, IO.FileAccess.Read)
        Dim sR = New IO.StreamReader(fs)

        Dim bat As c_BattersDB

        ' Rows 0 to 20, columns 0 to 10, of RealF_T and RealF_S are zeroed for all batters first,
        ' so a batter without a matching line ends up with no fielding figures.
        For i = 1 To glBattersDB.Count - 1
            For j = 0 To 20
                For k = 0 To 10
                    glBattersDB(i).Stats.RealF_T(j, k) = 0
                    glBattersDB(i).Stats.RealF_S(j, k) = 0

                Next
            Next

        Next

        Do Until sR.EndOfStream
            Dim temp() As String = Split(sR.ReadLine, ",")

            For i = 1 To glBattersDB.Count - 1
                bat = glBattersDB(i)

                ' Every batter whose UIDS matches is updated, so batters sharing a UID all receive
                ' the same line.
                If bat.UIDS = temp(0) Then

                    ' Slot 0 is summed below, so it is cleared first.
                    bat.Stats.FieldG(0) = 0
                    For j = 0 To 2
                        bat.Stats.LineupG(0, j) = 0 : bat.Stats.LineupG_S(0, j) = 0 : bat.Stats.Lineup(0, j) = 0
                    Next
                    For j = 1 To 10
                        bat.Stats.FieldG(j) = Val(temp(10 + j))
                        bat.Stats.FieldG(0) += Val(temp(10 + j))
                        ' Position 10 counts only toward FieldG and the lineup arrays, because the
                        ' RealF rows use columns 1 to 9. Column 0 of rows 1 and 11 is accumulated
                        ' in RealF_T only.
                        If j < 10 Then
                            bat.Stats.RealF_S(1, j) = Val(temp(10 + j))
                            bat.Stats.RealF_T(1, j) = Val(temp(10 + j))
                            bat.Stats.RealF_T(1, 0) += Val(temp(10 + j))
                            bat.Stats.RealF_S(11, j) = Val(temp(10 + j))
                            bat.Stats.RealF_T(11, j) = Val(temp(10 + j))
                            bat.Stats.RealF_T(11, 0) += Val(temp(10 + j))
                        End If

                        bat.Stats.LineupG(j, 0) = Val(temp(10 + j))
                        bat.Stats.LineupG(0, 0) += Val(temp(10 + j))
                        ' Column 1 is the count times the field 1 multiplier, rounded by
                        ' Math.Round's default half-to-even rule, and column 2 is the remainder.
                        ' Example: 40 games at 0.6 give 24 and 16, while 45 at 0.5 give 22 and 23.
                        ' Row 0, column 2 is recomputed on each pass, so it ends as the difference
                        ' of the totals.
                        bat.Stats.LineupG(j, 1) = Math.Round(Val(temp(10 + j)) * Val(temp(1)), 0)
                        bat.Stats.LineupG(0, 1) += Math.Round(Val(temp(10 + j)) * Val(temp(1)), 0)
                        bat.Stats.LineupG(j, 2) = bat.Stats.LineupG(j, 0) - bat.Stats.LineupG(j, 1)
                        bat.Stats.LineupG(0, 2) = bat.Stats.LineupG(0, 0) - bat.Stats.LineupG(0, 1)

                        bat.Stats.LineupG_S(j, 0) = Val(temp(10 + j))
                        bat.Stats.LineupG_S(0, 0) += Val(temp(10 + j))
                        bat.Stats.LineupG_S(j, 1) = Math.Round(Val(temp(10 + j)) * Val(temp(1)), 0)
                        bat.Stats.LineupG_S(0, 1) += Math.Round(Val(temp(10 + j)) * Val(temp(1)), 0)
                        bat.Stats.LineupG_S(j, 2) = bat.Stats.LineupG_S(j, 0) - bat.Stats.LineupG_S(j, 1)
                        bat.Stats.LineupG_S(0, 2) = bat.Stats.LineupG_S(0, 0) - bat.Stats.LineupG_S(0, 1)

                    Next

                    ' Batting order slots 1 to 9 come from fields 2 to 10, with the same split and
                    ' rounding as the position counts above.
                    For j = 1 To 9
                        bat.Stats.Lineup(j, 0) = Val(temp(1 + j))
                        bat.Stats.Lineup(0, 0) += Val(temp(1 + j))
                        bat.Stats.Lineup(j, 1) = Math.Round(Val(temp(1 + j)) * Val(temp(1)), 0)
                        bat.Stats.Lineup(0, 1) += Math.Round(Val(temp(1 + j)) * Val(temp(1)), 0)
                        bat.Stats.Lineup(j, 2) = bat.Stats.Lineup(j, 0) - bat.Stats.Lineup(j, 1)
                        bat.Stats.Lineup(0, 2) = bat.Stats.Lineup(0, 0) - bat.Stats.Lineup(0, 1)
                    Next

                    bat.WAR = Val(temp(21))

                End If
            Next

        Loop

        sR.Close()
        fs.Close()

        ' The file is reopened so the pitcher pass reads it again from the start.
        fs = New IO.FileStream(glPath & "Data\fix\RAFTUsage.txt", IO.FileMode.Open, IO.FileAccess.Read)
        sR = New IO.StreamReader(fs)

        Do Until sR.EndOfStream
            Dim temp() As String = Split(sR.ReadLine, ",")

            For i = 1 To glPitchersDB.Count - 1
                Dim pit As c_PitchersDB = glPitchersDB(i)

                If pit.UIDS = temp(0) Then

                    pit.WAR = Val(temp(22))

                    ' Fields 24 to 28 are scaled by Real_T(8) over three times field 23. Example:
                    ' Real_T(8) of 600 and field 23 of 150 give 450 and a multiplier of about
                    ' 1.333, so a field 24 of 30 becomes 40. When field 23 is zero, the division
                    ' gives an infinite or undefined value, but the branch below then leaves the
                    ' stats unchanged.
                    Dim bf As Integer = pit.Stats.Real_T(8)
                    Dim outs As Integer = Val(temp(23)) * 3
                    Dim mlt As Single = bf / outs
                    If outs = 0 Then
                        outs = 0
                    Else
                        ' Real_T and Real_S receive the same scaled values, with fields 24 to 28
                        ' going to indexes 20, 16, 18, 14 and 17 in that order.
                        pit.Stats.Real_T(20) = Math.Round(Val(temp(24)) * mlt, 0)
                        pit.Stats.Real_T(16) = Math.Round(Val(temp(25)) * mlt, 0)
                        pit.Stats.Real_T(18) = Math.Round(Val(temp(26)) * mlt, 0)
                        pit.Stats.Real_T(14) = Math.Round(Val(temp(27)) * mlt, 0)
                        pit.Stats.Real_T(17) = Math.Round(Val(temp(28)) * mlt, 0)
                        pit.Stats.Real_S(20) = Math.Round(Val(temp(24)) * mlt, 0)
                        pit.Stats.Real_S(16) = Math.Round(Val(temp(25)) * mlt, 0)
                        pit.Stats.Real_S(18) = Math.Round(Val(temp(26)) * mlt, 0)
                        pit.Stats.Real_S(14) = Math.Round(Val(temp(27)) * mlt, 0)
                        pit.Stats.Real_S(17) = Math.Round(Val(temp(28)) * mlt, 0)
                    End If

                End If
            Next
        Loop

        sR.Close()
        fs.Close()

    End Sub

End Module
