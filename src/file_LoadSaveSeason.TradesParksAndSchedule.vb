' Applies one-off repairs to a loaded season's global tables of trades, pitchers, batters,
' ballparks, teams and schedule, and writes the schedule and batter-team assignments to text
' files. The player and trade repairs scan their collections from index 1, leaving slot 0
' untouched, and match records by year together with names, UIDS or team. The text-driven stat
' repairs read comma-separated lines from files in glPath's data\fix folder. Fix1941Pitchers and
' Fix2024Fielding return early once their glSeasonOptions flag is set and set it themselves, while
' Fix1981Batting only sets its flag. The 1981, 2024 and 2025 repairs write glSeasonOptions back to
' SeasonOptions.xml after reading their file.
Partial Module file_LoadSaveSeason


    ''' <summary>
    ''' For every trade from index 1, looks for the pitcher whose Team equals the trade's Team and
    ''' whose UIDS equals that of the batter at the trade's Bat index, and stores that pitcher's
    ''' index in pitch. If pitch already holds a matching index the scan carries on rather than
    ''' stopping, so a later pitcher meeting both tests would replace it. A trade with no matching
    ''' pitcher keeps its old pitch.
    ''' </summary>
    Public Sub FixTrades()
        For trd As Integer = 1 To glTradesDB.Count - 1
            Dim batter As Integer = glTradesDB.Item(trd).Bat
            Dim team As Integer = glTradesDB.Item(trd).Team
            For pit As Integer = 1 To glPitchersDB.Count - 1
                ' The test uses And, not AndAlso, so both sides are evaluated for every pitcher
                ' and glBattersDB.Item(batter) must resolve each time.
                If glPitchersDB.Item(pit).Team = team And glPitchersDB.Item(pit).UIDS = glBattersDB.Item(batter).UIDS Then
                    If glTradesDB.Item(trd).pitch = pit Then
                    Else
                        glTradesDB.Item(trd).pitch = pit
                        Exit For
                    End If
                End If
            Next
        Next

    End Sub


    ''' <summary>
    ''' Applies fixed ballpark tables in three passes. It overwrites the 1968 and 1969 entries of
    ''' two named parks, and adds 1972 entries for those parks when a "1972" season is listed and
    ''' none exists yet. It then points each matching 1972 team at its 1972 park, and runs
    ''' SortFullParkNames after every Park index has been set.
    ''' </summary>
    Public Sub Fix1972Parks()
        For ballpark As Integer = 0 To glParkDB.Count - 1
            Dim theGround As c_BallParkDB = glParkDB.Item(ballpark)

            ' Matches on both Year and the first PName. The hard-coded values replace slots 1 to 6
            ' of Col2, Col3, Col6L and Col6R and also Foul, and this entry additionally gets its
            ' New variants, FoulNew and D26.
            If theGround.Year = 1968 And theGround.PName(0) = "Candlestick Park" Then
                theGround.Col2(1) = 1 : theGround.Col2(2) = 1 : theGround.Col2(3) = 2 : theGround.Col2(4) = 2 : theGround.Col2(5) = 3 : theGround.Col2(6) = 3 : theGround.Col3(1) = 1 : theGround.Col3(2) = 2 : theGround.Col3(3) = 3 : theGround.Col3(4) = 3 : theGround.Col3(5) = 4 : theGround.Col3(6) = 4 : theGround.Col6L(1) = 7 : theGround.Col6L(2) = 7 : theGround.Col6L(3) = 8 : theGround.Col6L(4) = 9 : theGround.Col6L(5) = 9 : theGround.Col6L(6) = 10 : theGround.Col6R(1) = 10 : theGround.Col6R(2) = 9 : theGround.Col6R(3) = 8 : theGround.Col6R(4) = 8 : theGround.Col6R(5) = 7 : theGround.Col6R(6) = 6 : theGround.Foul = 6 : theGround.Col2New(1) = 31 : theGround.Col2New(2) = 52 : theGround.Col2New(3) = 61 : theGround.Col2New(4) = 64 : theGround.Col2New(5) = 66 : theGround.Col2New(6) = 66 : theGround.Col3New(1) = 24 : theGround.Col3New(2) = 41 : theGround.Col3New(3) = 53 : theGround.Col3New(4) = 62 : theGround.Col3New(5) = 66 : theGround.Col3New(6) = 66 : theGround.Col6LNew(1) = 16 : theGround.Col6LNew(2) = 32 : theGround.Col6LNew(3) = 45 : theGround.Col6LNew(4) = 54 : theGround.Col6LNew(5) = 63 : theGround.Col6LNew(6) = 66 : theGround.Col6RNew(1) = 22 : theGround.Col6RNew(2) = 34 : theGround.Col6RNew(3) = 46 : theGround.Col6RNew(4) = 55 : theGround.Col6RNew(5) = 63 : theGround.Col6RNew(6) = 66 : theGround.FoulNew = 62 : theGround.D26 = True
            End If

            ' Only the base tables and Foul are replaced for this entry; its New variants and D26
            ' keep their values.
            If theGround.Year = 1969 And theGround.PName(0) = "Busch Stadium" Then
                theGround.Col2(1) = 1 : theGround.Col2(2) = 2 : theGround.Col2(3) = 3 : theGround.Col2(4) = 3 : theGround.Col2(5) = 4 : theGround.Col2(6) = 5 : theGround.Col3(1) = 2 : theGround.Col3(2) = 3 : theGround.Col3(3) = 3 : theGround.Col3(4) = 4 : theGround.Col3(5) = 5 : theGround.Col3(6) = 5 : theGround.Col6L(1) = 6 : theGround.Col6L(2) = 6 : theGround.Col6L(3) = 7 : theGround.Col6L(4) = 8 : theGround.Col6L(5) = 8 : theGround.Col6L(6) = 9 : theGround.Col6R(1) = 10 : theGround.Col6R(2) = 9 : theGround.Col6R(3) = 8 : theGround.Col6R(4) = 7 : theGround.Col6R(5) = 6 : theGround.Col6R(6) = 6 : theGround.Foul = 4
            End If
        Next

        For season As Integer = 0 To glSeasons.Count - 1

            ' glSeasons holds year text, so the test is against the string "1972". Without such a
            ' season no park entries are added, though the team pass below still runs.
            If glSeasons(season) = "1972" Then

                Dim found As Boolean = False
                ' The whole park list is scanned without an early exit. found only records whether
                ' any 1972 entry with this first PName exists, so a second call adds nothing.
                For ballpark As Integer = 0 To glParkDB.Count - 1
                    If glParkDB.Item(ballpark).Year = 1972 And glParkDB.Item(ballpark).PName(0) = "Candlestick Park" Then
                        found = True
                    End If
                Next
                If found = False Then
                    ' The new entry is appended, so it is reached through index Count - 1 straight
                    ' after the Add.
                    glParkDB.Add(New c_BallParkDB)
                    With glParkDB.Item(glParkDB.Count - 1)
                        .PName(0) = "Candlestick Park" : .City = "San Francisco" : .Year = 1972 : .Col2(1) = 1 : .Col2(2) = 2 : .Col2(3) = 3 : .Col2(4) = 3 : .Col2(5) = 4 : .Col2(6) = 5 : .Col3(1) = 2 : .Col3(2) = 3 : .Col3(3) = 3 : .Col3(4) = 4 : .Col3(5) = 5 : .Col3(6) = 5 : .Col6L(1) = 7 : .Col6L(2) = 8 : .Col6L(3) = 8 : .Col6L(4) = 9 : .Col6L(5) = 10 : .Col6L(6) = 11 : .Col6R(1) = 10 : .Col6R(2) = 10 : .Col6R(3) = 9 : .Col6R(4) = 8 : .Col6R(5) = 7 : .Col6R(6) = 6 : .Foul = 6
                    End With
                End If

                ' found is reset so the second park gets its own existence check.
                found = False
                For ballpark As Integer = 0 To glParkDB.Count - 1
                    If glParkDB.Item(ballpark).Year = 1972 And glParkDB.Item(ballpark).PName(0) = "Busch Stadium" Then
                        found = True
                    End If
                Next
                If found = False Then
                    glParkDB.Add(New c_BallParkDB)
                    With glParkDB.Item(glParkDB.Count - 1)
                        .PName(0) = "Busch Stadium" : .City = "St Louis" : .Year = 1972 : .Col2(1) = 1 : .Col2(2) = 2 : .Col2(3) = 3 : .Col2(4) = 4 : .Col2(5) = 5 : .Col2(6) = 5 : .Col3(1) = 3 : .Col3(2) = 3 : .Col3(3) = 4 : .Col3(4) = 4 : .Col3(5) = 5 : .Col3(6) = 5 : .Col6L(1) = 6 : .Col6L(2) = 7 : .Col6L(3) = 7 : .Col6L(4) = 8 : .Col6L(5) = 8 : .Col6L(6) = 9 : .Col6R(1) = 9 : .Col6R(2) = 8 : .Col6R(3) = 8 : .Col6R(4) = 7 : .Col6R(5) = 7 : .Col6R(6) = 6 : .Foul = 4
                    End With
                End If
            End If
        Next
        ' Teams are scanned from index 1. A 1972 team whose Park entry already has Year 1972 is
        ' left alone. Otherwise Park becomes the index of the first 1972 entry with the matching
        ' first PName, or stays unchanged if there is none.
        For team As Integer = 1 To glTeamsDB.Count - 1
            With glTeamsDB.Item(team)
                If .Year = 1972 And .Name = "San Francisco" Then
                    ' glParkDB.Item(.Park) is read before any search, so .Park must already be a
                    ' valid park index for these teams.
                    If glParkDB.Item(.Park).Year <> 1972 Then
                        For ballpark As Integer = 0 To glParkDB.Count - 1
                            If glParkDB.Item(ballpark).Year = 1972 And glParkDB.Item(ballpark).PName(0) = "Candlestick Park" Then
                                .Park = ballpark
                                Exit For
                            End If
                        Next
                    End If

                End If
                If .Year = 1972 And .Name = "St Louis" Then
                    If glParkDB.Item(.Park).Year <> 1972 Then
                        For ballpark As Integer = 0 To glParkDB.Count - 1
                            If glParkDB.Item(ballpark).Year = 1972 And glParkDB.Item(ballpark).PName(0) = "Busch Stadium" Then
                                .Park = ballpark
                                Exit For
                            End If
                        Next
                    End If

                End If
            End With
        Next

        SortFullParkNames()

    End Sub

    ''' <summary>
    ''' For each .dat file in the SavedLU folder of the current glYear season, reads it through
    ''' LSBinary into a fresh lineup collection. It then hands that collection to LSxml with the
    ''' same path ending in .xml, and deletes the .dat last, so an exception in either call leaves
    ''' the file on disk. Directory.GetFiles throws if the SavedLU folder does not exist.
    ''' </summary>
    Public Sub KillLUDat()
        Dim leaguedir() As String = System.IO.Directory.GetFiles(glUserPath & "\Seasons\" & glYear & "\SavedLU\", "*.dat")
        For Each foundFile As String In leaguedir
            ' A new collection for each file keeps lineups from different files apart.
            Dim fileLU As New System.Collections.ObjectModel.Collection(Of c_LineupsDB)
            LSBinary(fileLU, foundFile, True)
            Dim lucfg As String = Replace(foundFile, ".dat", ".xml")
            LSxml(fileLU, lucfg, False)
            KillFile(foundFile)
        Next
    End Sub

    ''' <summary>
    ''' Recomputes the Hitter flag for every pitcher from index 1, clearing it first. The flag is
    ''' set only when four tests pass: the pitcher's CrossBatter index is above 0 and that batter's
    ''' Year is after 1940. The batter's FieldG(1) must be under 3 and below a fifth of FieldG(2) to
    ''' FieldG(10) combined, and the pitcher's Real_S(8) must be under 20.
    ''' </summary>
    Public Sub SetPitcherHitter()
        For pitcher As Integer = 1 To glPitchersDB.Count - 1
            glPitchersDB.Item(pitcher).Hitter = False
            If glPitchersDB.Item(pitcher).CrossBatter > 0 Then
                With glBattersDB.Item(glPitchersDB.Item(pitcher).CrossBatter)
                    If .Year > 1940 Then
                        Dim tot1 As Integer = .Stats.FieldG(1)
                        Dim tot2 As Integer = 0
                        ' Example: FieldG(1) = 2 with FieldG(2..10) summing to 40 gives 10 < 40,
                        ' so Hitter is set when Real_S(8) is under 20. With a sum of 8 the test
                        ' fails, since 10 is not below 8.
                        For x As Integer = 2 To 10
                            tot2 += .Stats.FieldG(x)
                        Next
                        If tot1 * 5 < tot2 And tot1 < 3 And glPitchersDB.Item(pitcher).Stats.Real_S(8) < 20 Then
                            glPitchersDB.Item(pitcher).Hitter = True
                        End If
                    End If
                End With
            Else

            End If
        Next
    End Sub


    ''' <summary>
    ''' Writes one line per schedule entry from index 1 to Schedule_2013.txt under glUserPath,
    ''' replacing any existing file. Each line holds the number of days between that entry's date
    ''' and entry 1's date, then its two Team values. Entry 1 therefore always writes offset 0, and
    ''' an entry dated before entry 1 gives a negative offset.
    ''' </summary>
    Public Sub SaveScheduleAS()
        Dim path As String = glUserPath & "Season_C\Schedule_2013.txt"
        Dim sw As System.IO.StreamWriter
        Dim fs As New System.IO.FileStream(path, System.IO.FileMode.Create, System.IO.FileAccess.Write)
        sw = New System.IO.StreamWriter(fs)
        ' Dates are built as day/month/year text, so the en-GB culture makes Parse read the first
        ' field as the day.
        Dim provider As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("en-GB", True)
        Dim startDate As Date = Date.Parse(Format(glScheduleDB.Item(1).Day) & "/" & Format(glScheduleDB.Item(1).Month) & "/" & Format(glScheduleDB.Item(1).Year), provider)
        For batter As Integer = 1 To glScheduleDB.Count - 1

            Dim testDate As Date = Date.Parse(Format(glScheduleDB.Item(batter).Day) & "/" & Format(glScheduleDB.Item(batter).Month) & "/" & Format(glScheduleDB.Item(batter).Year), provider)
            ' Example: entry 1 on 1/4/2013 and an entry on 3/4/2013 with teams 5 and 7 give the
            ' line "2,5,7".
            Dim d As Integer = testDate.Subtract(startDate).Days
            Dim theLine As String = d & "," & glScheduleDB.Item(batter).Team(0) & "," & glScheduleDB.Item(batter).Team(1)

            sw.WriteLine(theLine)
        Next
        ' Closing the writer before the stream flushes its buffered text into the file first.
        sw.Close()
        fs.Close()
    End Sub

    ''' <summary>
    ''' Overwrites Schedule.txt under glUserPath with one "UIDS,Team" line for each batter from
    ''' index 1 whose Team is above 0. Batters with Team 0 or below are left out.
    ''' </summary>
    Public Sub SaveSchedule()
        Dim path As String = glUserPath & "Season_C\Schedule.txt"
        Dim sw As System.IO.StreamWriter
        Dim fs As New System.IO.FileStream(path, System.IO.FileMode.Create, System.IO.FileAccess.Write)
        sw = New System.IO.StreamWriter(fs)

        For batter As Integer = 1 To glBattersDB.Count - 1

            If glBattersDB.Item(batter).Team > 0 Then
                sw.WriteLine(glBattersDB.Item(batter).UIDS & "," & glBattersDB.Item(batter).Team)
            End If
        Next
        sw.Close()
        fs.Close()
    End Sub
    ''' <summary>
    ''' Shifts the whole schedule so that entry 1 falls on 1 April of its own year. Every entry
    ''' moves by the same number of days, so the gaps between entries stay the same. It also sets
    ''' glMiscDB's start day, month and year to that 1 April, then shows a completion message
    ''' through RooMessage.
    ''' </summary>
    Public Function FixStartDate()
        Dim theDate As Date = Nothing
        Dim currentDate As Date = Nothing
        Dim newDate As Date = Nothing
        Dim startDate As Date = Nothing

        Dim provider As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("en-GB", True)
        newDate = Date.Parse(Format(1) & "/" & Format(4) & "/" & Format(glScheduleDB.Item(1).Year), provider)
        startDate = Date.Parse(Format(glScheduleDB.Item(1).Day) & "/" & Format(glScheduleDB.Item(1).Month) & "/" & Format(glScheduleDB.Item(1).Year), provider)
        ' diff is taken before the loop because the loop rewrites entry 1 as well. For example,
        ' entry 1 on 5/4/2013 gives diff = -4, so an entry on 10/4/2013 moves to 6/4/2013.
        Dim diff As Integer = newDate.Subtract(startDate).Days
        Dim dtest As String = Format(glMiscDB.StartD) & "/" & Format(glMiscDB.StartM) & "/" & Format(glMiscDB.StartY)
        currentDate = Date.Parse(dtest, provider)

        glMiscDB.StartD = 1
        glMiscDB.StartM = 4
        glMiscDB.StartY = glScheduleDB.Item(1).Year
        For batter As Integer = 1 To glScheduleDB.Count - 1
            With glScheduleDB.Item(batter)

                dtest = Format(.Day) & "/" & Format(.Month) & "/" & Format(.Year)
                currentDate = Date.Parse(dtest, provider)
                ' AddDays handles month and year rollover, so Day, Month and Year are all read
                ' back from the shifted date.
                theDate = currentDate.AddDays(diff)
                .Day = theDate.Day
                .Month = theDate.Month
                .Year = theDate.Year
            End With
        Next


        RooMessage("Date Reset", "All Done", False)

    End Function

    ''' <summary>
    ''' Returns if Fix1941 is already set; otherwise it sets the flag first and reads exactly 21
    ''' lines from data\fix\1941.txt under glPath. Each line holds sName, cName and four numbers.
    ''' These replace Start, StartBonus, BF and Relief on the first 1941 pitcher whose two names
    ''' both match.
    ''' </summary>
    Public Sub Fix1941Pitchers()
        If glSeasonOptions.Fix1941 = True Then Exit Sub

        glSeasonOptions.Fix1941 = True

        Dim FixPath As String = glPath & "data\fix\1941.txt"
        Dim sr1 As System.IO.StreamReader
        ' FileMode.Open throws if the file does not exist.
        Dim fs1 As New System.IO.FileStream(FixPath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        sr1 = New System.IO.StreamReader(fs1)

        For x As Integer = 1 To 21



            Dim temparr() As String = Split(sr1.ReadLine, ",")
            For pit As Integer = 1 To glPitchersDB.Count - 1
                With glPitchersDB.Item(pit)
                    ' Continue For skips pitchers from other years, and Exit For stops after the
                    ' first match, so each line updates at most one pitcher.
                    If .Year <> 1941 Then Continue For
                    If .sName = temparr(0) Then
                        If .cName = temparr(1) Then
                            ' Val reads the leading number of the text and yields 0 when the text
                            ' does not start with one.
                            .Start = Val(temparr(2))
                            .StartBonus = Val(temparr(3))
                            .BF = Val(temparr(4))
                            .Relief = Val(temparr(5))
                            Exit For
                        End If
                    End If
                End With
            Next
        Next
        sr1.Close()
        fs1.Close()


    End Sub

    ''' <summary>
    ''' Adds the batting counts from data\fix\1981_batterFix.txt under glPath to every 1981 batter
    ''' whose cName, sName and team sName equal the first three fields of a line. It then rebuilds
    ''' the derived entries and saves glSeasonOptions. The Fix1981Batting flag is set on entry
    ''' without being tested, and if the file is absent the method returns before the options are
    ''' saved.
    ''' </summary>
    Public Sub Fix1981Batting()
        glSeasonOptions.Fix1981Batting = True
        Dim tpath As String = glPath & "data\fix\1981_batterFix.txt"
        If System.IO.File.Exists(tpath) = False Then Exit Sub
        Dim sr As System.IO.StreamReader
        Dim fs As New System.IO.FileStream(tpath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        sr = New System.IO.StreamReader(fs)

        While sr.EndOfStream = False
            Dim temparr() As String = Split(sr.ReadLine, ",")

            Dim found As Boolean = False
            For batter As Integer = 1 To glBattersDB.Count - 1
                With glBattersDB.Item(batter)
                    If .Year <> 1981 Then Continue For
                    If .cName = temparr(0) And .sName = temparr(1) Then
                        If glTeamsDB.Item(.Team).sName = temparr(2) Then
                            found = True
                            ' Fields 3 to 27 of the line are added to entries 1 to 25 of both
                            ' Real_T and Real_S. The derived entries among them are overwritten
                            ' below, so only the other entries keep these sums.
                            For st As Integer = 1 To 25
                                .Stats.Real_T(st) += Val(temparr(st + 2))
                                .Stats.Real_S(st) += Val(temparr(st + 2))

                            Next
                            ' Entries 19, 20, 21, 23, 24 and 25 are recomputed from the summed
                            ' Real_T values, each only when its guard sum is above 0. Entry 22 is
                            ' not recomputed and feeds 21, 23 and 25. Example: Real_T(4) = 30 and
                            ' Real_T(2) = 100 give Real_T(19) = 0.3.
                            If .Stats.Real_T(2) > 0 Then .Stats.Real_T(19) = .Stats.Real_T(4) / .Stats.Real_T(2)

                            If .Stats.Real_T(2) + .Stats.Real_T(11) + .Stats.Real_T(16) + .Stats.Real_T(14) > 0 Then .Stats.Real_T(20) = (.Stats.Real_T(4) + .Stats.Real_T(11) + .Stats.Real_T(14)) / (.Stats.Real_T(2) + .Stats.Real_T(11) + .Stats.Real_T(16) + .Stats.Real_T(14))

                            If .Stats.Real_T(2) > 0 Then .Stats.Real_T(21) = .Stats.Real_T(22) / .Stats.Real_T(2)

                            If .Stats.Real_T(2) + .Stats.Real_T(11) > 0 Then .Stats.Real_T(23) = ((.Stats.Real_T(4) + .Stats.Real_T(11)) * .Stats.Real_T(22)) / (.Stats.Real_T(2) + .Stats.Real_T(11))

                            If .Stats.Real_T(9) + .Stats.Real_T(10) > 0 Then .Stats.Real_T(24) = .Stats.Real_T(9) / (.Stats.Real_T(9) + .Stats.Real_T(10))

                            ' Entry 25 is the entry-20 expression plus Real_T(22) / Real_T(2).
                            If .Stats.Real_T(2) + .Stats.Real_T(11) + .Stats.Real_T(16) + .Stats.Real_T(14) > 0 Then .Stats.Real_T(25) = (.Stats.Real_T(4) + .Stats.Real_T(11) + .Stats.Real_T(14)) / (.Stats.Real_T(2) + .Stats.Real_T(11) + .Stats.Real_T(16) + .Stats.Real_T(14)) + .Stats.Real_T(22) / .Stats.Real_T(2)

                            ' Real_S is overwritten from Real_T so both arrays end with the same
                            ' values, including the recomputed ones.
                            For stat As Integer = 1 To 25
                                .Stats.Real_S(stat) = .Stats.Real_T(stat)
                            Next


                        End If
                    End If
                End With

            Next
            If found = False Then found = found
        End While
        sr.Close()
        fs.Close()

        ' Saving glSeasonOptions records the Fix1981Batting flag in the season's
        ' SeasonOptions.xml.
        LSxml(glSeasonOptions, glUserPath & "seasons\" & Trim(glYear) & "\SeasonOptions.xml", False)
    End Sub

    ''' <summary>
    ''' Returns if Fix2024Fielding is set; otherwise it sets the flag, adds fielding values from
    ''' data\fix\2024_FieldingFix.txt to matching 2024 batters, and saves glSeasonOptions. Each line
    ''' holds a team sName, the batter's cName and sName joined by one space, a column index and 14
    ''' values.
    ''' </summary>
    Public Sub Fix2024Fielding()
        If glSeasonOptions.Fix2024Fielding = True Then Exit Sub
        glSeasonOptions.Fix2024Fielding = True

        Dim tpath As String = glPath & "data\fix\2024_FieldingFix.txt"
        If System.IO.File.Exists(tpath) = False Then Exit Sub
        Dim sr As System.IO.StreamReader
        Dim fs As New System.IO.FileStream(tpath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        sr = New System.IO.StreamReader(fs)

        While sr.EndOfStream = False
            Dim temparr() As String = Split(sr.ReadLine, ",")

            Dim found As Boolean = False
            For batter As Integer = 1 To glBattersDB.Count - 1
                With glBattersDB.Item(batter)
                    If .Year <> 2024 Then Continue For
                    If (.cName & " " & .sName) = temparr(1) Then
                        If glTeamsDB.Item(.Team).sName = temparr(0) Then
                            found = True
                            ' lhp selects the second index of RealF_S and RealF_T. Each value is
                            ' added both to that column and to column 0, so column 0 accumulates
                            ' every line applied to the batter.
                            Dim lhp As Integer = Val(temparr(2))
                            For st As Integer = 1 To 14

                                .Stats.RealF_S(st, lhp) += Val(temparr(st + 2))
                                .Stats.RealF_T(st, lhp) += Val(temparr(st + 2))
                                .Stats.RealF_S(st, 0) += Val(temparr(st + 2))
                                .Stats.RealF_T(st, 0) += Val(temparr(st + 2))
                            Next
                            ' Only column 0 gets entries 9, 10 and 8 recomputed, and the _T copies
                            ' are set from _S. Example: entries 1 to 5 of 100, 900, 200, 10 and 5
                            ' give entry 9 = 210/100 = 2.1. They also give entry 10 = 9 × 210 /
                            ' 300 / 3 = 2.1 and entry 8 = 210/215, about 0.977.
                            .Stats.RealF_S(9, 0) = (.Stats.RealF_S(3, 0) + .Stats.RealF_S(4, 0)) / .Stats.RealF_S(1, 0)
                            .Stats.RealF_T(9, 0) = .Stats.RealF_S(9, 0)
                            .Stats.RealF_S(10, 0) = 9 * (.Stats.RealF_S(3, 0) + .Stats.RealF_S(4, 0)) / (.Stats.RealF_S(2, 0) / 3) / 3
                            .Stats.RealF_T(10, 0) = .Stats.RealF_S(10, 0)
                            .Stats.RealF_S(8, 0) = (.Stats.RealF_S(3, 0) + .Stats.RealF_S(4, 0)) / (.Stats.RealF_S(3, 0) + .Stats.RealF_S(5, 0) + .Stats.RealF_S(4, 0))
                            .Stats.RealF_T(8, 0) = .Stats.RealF_S(8, 0)
                        End If
                    End If
                End With

            Next
            If found = False Then found = found
        End While
        sr.Close()
        fs.Close()

        LSxml(glSeasonOptions, glUserPath & "seasons\" & Trim(glYear) & "\SeasonOptions.xml", False)
    End Sub

    ''' <summary>
    ''' Uses the same line format and arithmetic as Fix2024Fielding, but for 2025 batters and
    ''' without an options flag. A line is applied only while RealF_S(1, lhp) is still 0 for that
    ''' batter, so once a nonzero first value has been added, repeated calls skip that column.
    ''' </summary>
    Public Sub Fix2025Fielding()

        Dim tpath As String = glPath & "data\fix\2025_FieldingFix.txt"
        If System.IO.File.Exists(tpath) = False Then Exit Sub
        Dim sr As System.IO.StreamReader
        Dim fs As New System.IO.FileStream(tpath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        sr = New System.IO.StreamReader(fs)

        While sr.EndOfStream = False
            Dim temparr() As String = Split(sr.ReadLine, ",")

            Dim found As Boolean = False
            For batter As Integer = 1 To glBattersDB.Count - 1
                With glBattersDB.Item(batter)
                    If .Year <> 2025 Then Continue For
                    ' Batters with a Team of -1 or below are skipped before .Team is used as an
                    ' index into glTeamsDB.
                    If .Team <= -1 Then Continue For
                    If (.cName & " " & .sName) = temparr(1) Then
                        If glTeamsDB.Item(.Team).sName = temparr(0) Then
                            found = True

                            If temparr(1) = "Enrique Hernandez" Then found = True

                            Dim lhp As Integer = Val(temparr(2))

                            If .Stats.RealF_S(1, lhp) = 0 Then

                                For st As Integer = 1 To 14

                                    .Stats.RealF_S(st, lhp) += Val(temparr(st + 2))
                                    .Stats.RealF_T(st, lhp) += Val(temparr(st + 2))
                                    .Stats.RealF_S(st, 0) += Val(temparr(st + 2))
                                    .Stats.RealF_T(st, 0) += Val(temparr(st + 2))
                                Next
                                .Stats.RealF_S(9, 0) = (.Stats.RealF_S(3, 0) + .Stats.RealF_S(4, 0)) / .Stats.RealF_S(1, 0)
                                .Stats.RealF_T(9, 0) = .Stats.RealF_S(9, 0)
                                .Stats.RealF_S(10, 0) = 9 * (.Stats.RealF_S(3, 0) + .Stats.RealF_S(4, 0)) / (.Stats.RealF_S(2, 0) / 3) / 3
                                .Stats.RealF_T(10, 0) = .Stats.RealF_S(10, 0)
                                .Stats.RealF_S(8, 0) = (.Stats.RealF_S(3, 0) + .Stats.RealF_S(4, 0)) / (.Stats.RealF_S(3, 0) + .Stats.RealF_S(5, 0) + .Stats.RealF_S(4, 0))
                                .Stats.RealF_T(8, 0) = .Stats.RealF_S(8, 0)
                            End If
                        End If
                    End If
                End With

            Next
            If found = False Then found = found
        End While
        sr.Close()
        fs.Close()

        LSxml(glSeasonOptions, glUserPath & "seasons\" & Trim(glYear) & "\SeasonOptions.xml", False)
    End Sub

End Module
