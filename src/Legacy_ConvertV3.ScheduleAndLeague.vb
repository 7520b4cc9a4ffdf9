' Converts one season's text exports under Seasons\<glYear>\Export_V4 into the program's global
' collections, and for some data into .re4 or .xml files in the season folder. Most readers take a
' count line and then fixed-order line records, and append them to a cleared global list whose
' index 0 holds an empty placeholder, so real records start at 1. Some calls must run in order.
' LegacyConvertSchedule fills glScheduleDB, and the type and round readers then walk that list by
' position instead of reading a count. LegacyReset allocates the pitcher profile arrays that
' LegacyConvertInj_P writes into element by element. SaveInitialFiles saves several of the
' converted collections, and CheckSeason only prints mismatches between stats and ratings.
Partial Module Legacy_ConvertV3


#Region "Convert Player Files"


    ''' <summary>
    ''' Reads a count line, then five comma-separated lines per pitcher, into glPitchersDB(1..count)
    ''' in file order. Pitcher N in the file must therefore be glPitchersDB(N), and the count must
    ''' not exceed glPitchersDB.Count - 1. The arrays are written in place, so they must already
    ''' exist with at least these bounds, as LegacyReset creates them.
    ''' </summary>
    Public Sub LegacyConvertInj_P()

        Dim FileN01 As String = glUserPath & "Seasons\" & glYear & "\Export_V4\pitchinj.txt"
        Dim FileZ01 As New System.IO.FileStream(FileN01, IO.FileMode.Open, IO.FileAccess.Read)
        Dim StreamZ01 As New System.IO.StreamReader(FileZ01)

        Try
        ' Val reads only leading numeric text, so a blank or non-numeric header gives 0 and no
        ' pitcher is touched.
        Dim IP As Integer = Val(StreamZ01.ReadLine())

        For X1 As Integer = 1 To IP
            Dim strTemp() As String
            strTemp = Split(StreamZ01.ReadLine(), ",")
            ' The two INJ lines fill columns 0 and 1 for indexes 0 to 201, so each line needs 202
            ' values. LegacyReset allocates rows 0 to 202, so row 202 keeps its zero.
            For X2 As Integer = 0 To 201
                glPitchersDB(X1).Profile.INJ(X2, 0) = Val(strTemp(X2))
            Next
            strTemp = Split(StreamZ01.ReadLine(), ",")
            For X2 As Integer = 0 To 201
                glPitchersDB(X1).Profile.INJ(X2, 1) = Val(strTemp(X2))
            Next
            strTemp = Split(StreamZ01.ReadLine(), ",")
            ' Starter, FAT_Starter and FAT_Relief each take 201 values (0 to 200), matching arrays
            ' declared with upper bound 200.
            For X2 As Integer = 0 To 200
                glPitchersDB(X1).Profile.Starter(X2) = Val(strTemp(X2))
            Next
            strTemp = Split(StreamZ01.ReadLine(), ",")
            For X2 As Integer = 0 To 200
                glPitchersDB(X1).Profile.FAT_Starter(X2) = Val(strTemp(X2))
            Next
            strTemp = Split(StreamZ01.ReadLine(), ",")
            For X2 As Integer = 0 To 200
                glPitchersDB(X1).Profile.FAT_Relief(X2) = Val(strTemp(X2))
            Next
        Next

        Finally
        ' Runs even when a short line makes strTemp(X2) throw, so the exception still propagates
        ' but the export file is released.
        StreamZ01.Close()
        FileZ01.Close()

        StreamZ01.Dispose()
        FileZ01.Dispose()
        End Try

    End Sub


    ''' <summary>
    ''' Clears stats, standings, teams, UIDs, schedule and playoff, then rebuilds per-player arrays
    ''' and log lists. It finishes with LoadSaveSeason, after every collection below has been
    ''' rebuilt.
    ''' </summary>
    Public Sub LegacyReset()

        ClearStats()
        ClearStandings()
        ClearTeams()

        ' The loop counter is glData.Team itself, so ReDoTeamLists is called once per team index
        ' from 1 to glTeamsDB.Count - 1, with glData.Team holding that index during the call.
        With glData
            For .Team = 1 To glTeamsDB.Count - 1
                ReDoTeamLists()
            Next
        End With

        ClearUID()
        ClearSchedule(True)
        ClearPlayoff()
        SetTeamGames()

        ' Every pitcher and batter from index 1 gets fresh zero-filled arrays. INJ has bounds
        ' (202, 1), which leaves room for the 202 rows per column that LegacyConvertInj_P writes.
        For X1 As Integer = 1 To glPitchersDB.Count - 1
            glPitchersDB(X1).Profile.Starter = New Integer(200) {}
            glPitchersDB(X1).Profile.FAT_Relief = New Integer(200) {}
            glPitchersDB(X1).Profile.FAT_Starter = New Integer(200) {}
            glPitchersDB(X1).Profile.INJ = New Integer(202, 1) {}
        Next

        For X1 As Integer = 1 To glBattersDB.Count - 1
            glBattersDB(X1).Profile.INJ = New Integer(202, 1) {}
        Next

        glLogB.Clear()
        glLogP.Clear()

        ' Each log list restarts with a single placeholder entry at index 0.
        glLogB.Add(New Def_Collections.c_Stats1_COL(65))
        glLogP.Add(New Def_Collections.c_Stats1_COL(65))

        glLogB_Index.Clear()
        glLogP_Index.Clear()

        ' Adds one entry per glUIDDB element, index 0 included, so each index list ends with
        ' exactly glUIDDB.Count entries, aligned by position with glUIDDB.
        For X1 As Integer = 0 To glUIDDB.Count - 1
            Dim tCol As New Def_Collections.c_Stats1_COL(200)
            glLogB_Index.Add(tCol)
            tCol = New Def_Collections.c_Stats1_COL(200)
            glLogP_Index.Add(tCol)
        Next

        glRTS = New c_RTSDB

        LoadSaveSeason(False, False)

    End Sub

    Public Sub SaveInitialFiles()

        ' Writes into the season folder itself, not Export_V4. glYear is trimmed here, while the
        ' readers use it untrimmed.
        Dim SeasonFolder As String = glUserPath & "seasons\" & Trim(glYear) & "\"

        LSBinary(glBatCardsDB, SeasonFolder & "BatCards.re4", False)
        LSBinary(glPitchCardsDB, SeasonFolder & "PitchCards.re4", False)

        LSxml(glODRDB, SeasonFolder & "ODR.xml", False)
        LSxml(glRLUDB, SeasonFolder & "LUR.xml", False)
        LSxml(glTradesDB, SeasonFolder & "Trades.xml", False)
        LSxml(glTransactionsDB, SeasonFolder & "Transactions.xml", False)

    End Sub


#End Region


#Region "Convert Schedule Files"

    Public Sub LegacyConvertSchedule()

        ' Replaces glScheduleDB completely. It keeps a placeholder at index 0, and the games
        ' follow from index 1 in file order.
        Dim Filex01 As New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\Schedule.txt", IO.FileMode.Open, IO.FileAccess.Read)

        glScheduleDB.Clear()

        glScheduleDB.Add(New c_ScheduleDB)

        Dim Streamx01 As New System.IO.StreamReader(Filex01)

        ' After this count line, each game takes eight lines: day, month, year, Team(0), Team(1),
        ' game number, neutral flag and park.
        Dim Z As Integer = Val(Streamx01.ReadLine())

        For X As Integer = 1 To Z
            Dim tsch As New c_ScheduleDB
            With tsch
                .Day = Val(Streamx01.ReadLine())
                .Month = Val(Streamx01.ReadLine())
                .Year = Val(Streamx01.ReadLine())
                .Team(0) = Val(Streamx01.ReadLine())
                .Team(1) = Val(Streamx01.ReadLine())
                .Game_No = Val(Streamx01.ReadLine())
                ' Neutral takes the raw line without Val, so any conversion is the one that the
                ' property's type applies.
                .Neutral = Streamx01.ReadLine()
                .GamePark = Val(Streamx01.ReadLine())

                ' For season "1954" only, the 696th record read gets ForFeitTeam 1. X counts
                ' records from 1 in file order, so this depends on the export keeping that order.
                If glYear = "1954" And X = 696 Then .ForFeitTeam = 1

                ' For season "1970", a record whose Team(1) is 7 or 20 has its park replaced from
                ' a cutoff date on. For example, team 7 on month 6 day 30 gets park 25, team 7 on
                ' month 6 day 29 keeps the file's park, and team 20 on month 7 day 16 gets park
                ' 26.
                If glYear = "1970" Then


                    If .Team(1) = 7 Then
                        If .Month > 6 Or (.Month = 6 And .Day > 29) Then .GamePark = 25
                    End If

                    If .Team(1) = 20 Then
                        If .Month > 7 Or (.Month = 7 And .Day > 15) Then .GamePark = 26
                    End If


                End If

            End With

            ' Appending in file order makes glScheduleDB(X) the Xth game, which the type and round
            ' readers depend on.
            glScheduleDB.Add(tsch)

        Next

        Streamx01.Close()
        Filex01.Close()

        Streamx01.Dispose()
        Filex01.Dispose()

    End Sub

    ''' <summary>
    ''' There is no count line: one line is read per existing glScheduleDB entry from index 1.
    ''' LegacyConvertSchedule must therefore run first, and ScheduleT.txt must list types in the
    ''' same game order.
    ''' </summary>
    Public Sub LegacyConvertScheduleType()

        Dim Filex01 As New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\ScheduleT.txt", IO.FileMode.Open, IO.FileAccess.Read)
        Dim Streamx01 As New System.IO.StreamReader(Filex01)

        Dim intPlayoffGames As Integer

        For X As Integer = 1 To glScheduleDB.Count - 1
            glScheduleDB(X).type = Val(Streamx01.ReadLine())
            If glScheduleDB(X).type = 2 Then intPlayoffGames += 1
        Next

        Streamx01.Close()
        Filex01.Close()

        Streamx01.Dispose()
        Filex01.Dispose()

    End Sub

    ''' <summary>
    ''' Reads two lines per existing game, the round and then a cancelled flag. Cancelled is True
    ''' only when the flag is exactly 1, so 0, 2 or a blank line all give False.
    ''' </summary>
    Public Sub LegacyConvertScheduleRound()

        Dim Filex01 As New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\ScheduleR.txt", IO.FileMode.Open, IO.FileAccess.Read)
        Dim Streamx01 As New System.IO.StreamReader(Filex01)

        For X As Integer = 1 To glScheduleDB.Count - 1
            glScheduleDB(X).Round = Val(Streamx01.ReadLine())
            glScheduleDB(X).Cancelled = Val(Streamx01.ReadLine()) = 1
        Next

        Streamx01.Close()
        Filex01.Close()

        Streamx01.Dispose()
        Filex01.Dispose()

    End Sub

    ''' <summary>
    ''' Uses the same eight-line layout as LegacyConvertSchedule, but fills a local collection with
    ''' its own placeholder and writes it to Schedule_AS.re4. glScheduleDB is untouched, and no
    ''' season-specific changes are applied.
    ''' </summary>
    Public Sub LegacyConvertSchedule_AS()

        Dim Filex01 As New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\Schedule_AS.txt", IO.FileMode.Open, IO.FileAccess.Read)

        Dim Tschdb As New ObjectModel.ObservableCollection(Of c_ScheduleDB)

        Tschdb.Add(New c_ScheduleDB)

        Dim Streamx01 As New System.IO.StreamReader(Filex01)

        Dim Z As Integer = Val(Streamx01.ReadLine())

        For X As Integer = 1 To Z
            Dim tsch As New c_ScheduleDB
            With tsch
                .Day = Val(Streamx01.ReadLine())
                .Month = Val(Streamx01.ReadLine())
                .Year = Val(Streamx01.ReadLine())
                .Team(0) = Val(Streamx01.ReadLine())
                .Team(1) = Val(Streamx01.ReadLine())
                .Game_No = Val(Streamx01.ReadLine())
                .Neutral = Streamx01.ReadLine()
                .GamePark = Val(Streamx01.ReadLine())

            End With

            Tschdb.Add(tsch)

        Next

        Streamx01.Close()
        Filex01.Close()

        Streamx01.Dispose()
        Filex01.Dispose()

        LSBinary(Tschdb, glUserPath & "Seasons\" & glYear & "\Schedule_AS.re4", False)

    End Sub

    ''' <summary>
    ''' Works like LegacyConvertSchedule_AS and writes Schedule_AP.re4. It keeps the 1954 rule, with
    ''' record 696 counted within this file.
    ''' </summary>
    Public Sub LegacyConvertSchedule_AP()

        Dim Filex01 As New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\Schedule_AP.txt", IO.FileMode.Open, IO.FileAccess.Read)

        Dim Tschdb As New ObjectModel.ObservableCollection(Of c_ScheduleDB)

        Tschdb.Add(New c_ScheduleDB)

        Dim Streamx01 As New System.IO.StreamReader(Filex01)

        Dim Z As Integer = Val(Streamx01.ReadLine())

        For X As Integer = 1 To Z
            Dim tsch As New c_ScheduleDB
            With tsch
                .Day = Val(Streamx01.ReadLine())
                .Month = Val(Streamx01.ReadLine())
                .Year = Val(Streamx01.ReadLine())
                .Team(0) = Val(Streamx01.ReadLine())
                .Team(1) = Val(Streamx01.ReadLine())
                .Game_No = Val(Streamx01.ReadLine())
                .Neutral = Streamx01.ReadLine()
                .GamePark = Val(Streamx01.ReadLine())

                If glYear = "1954" And X = 696 Then .ForFeitTeam = 1

            End With

            Tschdb.Add(tsch)

        Next

        Streamx01.Close()
        Filex01.Close()

        Streamx01.Dispose()
        Filex01.Dispose()

        LSBinary(Tschdb, glUserPath & "Seasons\" & glYear & "\Schedule_AP.re4", False)

    End Sub

#End Region


#Region "Convert Config Files"


    ''' <summary>
    ''' glConfDB is reset to just the placeholder even when Conf.txt is missing, which leaves zero
    ''' conferences.
    ''' </summary>
    Public Sub LegacyConvertConf()

        glConfDB.Clear()
        glConfDB.Add(New c_ConfDB)

        If IO.File.Exists(glUserPath & "Seasons\" & glYear & "\Export_V4\Conf.txt") Then

            Dim FileCon01 As New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\Conf.txt", IO.FileMode.Open, IO.FileAccess.Read)

            Dim StreamCon01 As New System.IO.StreamReader(FileCon01)

            ' A For loop's end value is evaluated once, so the count line is read a single time
            ' before the records. Each conference is then three lines: DH, name and short name,
            ' with both names trimmed.
            For X As Integer = 1 To Val(StreamCon01.ReadLine())
                Dim tConDB As New c_ConfDB
                With tConDB
                    .DH = Val(StreamCon01.ReadLine())
                    .Name = Trim(StreamCon01.ReadLine())
                    .sName = Trim(StreamCon01.ReadLine())
                End With
                glConfDB.Add(tConDB)
            Next

            StreamCon01.Close()
            FileCon01.Close()

            StreamCon01.Dispose()
            FileCon01.Dispose()

        End If
    End Sub

    Public Sub LegacyConvertPlayoff()

        ' A fresh playoff object replaces the old one whether or not Playoff.txt exists.
        glPlayoff = New c_PlayoffsDB

        If IO.File.Exists(glUserPath & "Seasons\" & glYear & "\Export_V4\Playoff.txt") Then

            Dim FilePC01 As New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\Playoff.txt", IO.FileMode.Open, IO.FileAccess.Read)
            Dim StreamPC01 As New System.IO.StreamReader(FilePC01)

            ' The file has a fixed length with no count: three date lines, StartRound, the split
            ' flag, 62 triples of team, original team and seed, 5 triples of round label, rest
            ' days and series length, then 31 game strings. That is 4 + 1 + 186 + 15 + 31 = 237
            ' lines.
            With glPlayoff

                .Day = Val(StreamPC01.ReadLine())
                .Month = Val(StreamPC01.ReadLine())
                .Year = Val(StreamPC01.ReadLine())
                .StartRound = Val(StreamPC01.ReadLine())

                Dim IntTry01 As Integer = Val(StreamPC01.ReadLine())
                ' SplitBracket is True only when the line's value is exactly 1.
                .SplitBracket = IntTry01 = 1

                For X As Integer = 1 To 62
                    .POTeams(X) = Val(StreamPC01.ReadLine)
                    .POTeamsOriginal(X) = Val(StreamPC01.ReadLine)
                    .Seed(X) = Val(StreamPC01.ReadLine)
                Next
                For X As Integer = 1 To 5
                    ' Round labels and game strings are kept as raw text, without Val or Trim.
                    .Round(X) = StreamPC01.ReadLine
                    .RestDays(X) = Val(StreamPC01.ReadLine())
                    .SeriesLength(X) = Val(StreamPC01.ReadLine())
                Next
                For X As Integer = 1 To 31
                    .GameString(X) = StreamPC01.ReadLine
                Next


            End With


            StreamPC01.Close()
            FilePC01.Close()

            StreamPC01.Dispose()
            FilePC01.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Follows the same pattern as LegacyConvertConf: a placeholder, an optional file, and three
    ''' lines per division, with Conf read as a number before the trimmed names.
    ''' </summary>
    Public Sub LegacyConvertDiv()

        glDivDB.Clear()
        glDivDB.Add(New c_DivDB)


        If IO.File.Exists(glUserPath & "Seasons\" & glYear & "\Export_V4\Div.txt") Then

            Dim FileD01 As New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\Div.txt", IO.FileMode.Open, IO.FileAccess.Read)
            Dim StreamD01 As New System.IO.StreamReader(FileD01)

            For X As Integer = 1 To Val(StreamD01.ReadLine())
                Dim tDivDB As New c_DivDB
                With tDivDB
                    .Conf = Val(StreamD01.ReadLine())
                    .Name = Trim(StreamD01.ReadLine())
                    .sName = Trim(StreamD01.ReadLine())
                End With
                glDivDB.Add(tDivDB)
            Next

            StreamD01.Close()
            FileD01.Close()

            StreamD01.Dispose()
            FileD01.Dispose()

        End If
    End Sub

    ''' <summary>
    ''' Each ODR record is five lines (Bat, pitch, id, Team, UID) and is stored as a
    ''' c_TransactionsDB after the placeholder.
    ''' </summary>
    Public Sub LegacyConvertODR()

        glODRDB.Clear()
        glODRDB.Add(New c_TransactionsDB)

        If IO.File.Exists(glUserPath & "Seasons\" & glYear & "\Export_V4\ODR.txt") Then

            Dim FileO01 As New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\ODR.txt", IO.FileMode.Open, IO.FileAccess.Read)

            Dim StreamO01 As New System.IO.StreamReader(FileO01)

            For X As Integer = 1 To Val(StreamO01.ReadLine())
                Dim tODR As New c_TransactionsDB
                With tODR
                    .Bat = Val(StreamO01.ReadLine())
                    .pitch = Val(StreamO01.ReadLine())
                    .id = Val(StreamO01.ReadLine())
                    .Team = Val(StreamO01.ReadLine())
                    .UID = Val(StreamO01.ReadLine())
                End With
                glODRDB.Add(tODR)
            Next

            StreamO01.Close()
            FileO01.Close()

            StreamO01.Dispose()
            FileO01.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Each lineup record takes 24 lines: DH, 10 Field values, GameNo, 10 POS values, StartP and
    ''' Team.
    ''' </summary>
    Public Sub LegacyConvertRLU()

        glRLUDB.Clear()
        glRLUDB.Add(New c_LineupsDB)

        If IO.File.Exists(glUserPath & "Seasons\" & glYear & "\Export_V4\LUR.txt") Then

            Dim FileU01 As New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\LUR.txt", IO.FileMode.Open, IO.FileAccess.Read)
            Dim StreamU01 As New System.IO.StreamReader(FileU01)

            For X As Integer = 1 To Val(StreamU01.ReadLine())
                Dim tRLU As New c_LineupsDB
                With tRLU
                    .DH = Val(StreamU01.ReadLine())
                    For X3 As Integer = 0 To 9
                        .Field(X3) = Val(StreamU01.ReadLine())
                    Next
                    .GameNo = Val(StreamU01.ReadLine())
                    For X3 As Integer = 0 To 9
                        .POS(X3) = Val(StreamU01.ReadLine())
                    Next
                    .StartP = Val(StreamU01.ReadLine())
                    .Team = Val(StreamU01.ReadLine())
                End With
                glRLUDB.Add(tRLU)
            Next

            StreamU01.Close()
            FileU01.Close()

            StreamU01.Dispose()
            FileU01.Dispose()

        End If

    End Sub


#End Region


#Region "Convert Transactions"

    ''' <summary>
    ''' Each transaction is one comma-separated line with nine fields in fixed order. UID is kept as
    ''' trimmed text, while the others go through Val. A line with fewer than nine fields throws,
    ''' and Finally still closes the file.
    ''' </summary>
    Public Sub LegacyConvertTrans()

        glTransactionsDB.Clear()
        glTransactionsDB.Add(New c_TransactionsDB)

        If IO.File.Exists(glUserPath & "Seasons\" & glYear & "\Export_V4\Transactions.txt") Then

            Dim FileT01 As New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\Transactions.txt", IO.FileMode.Open, IO.FileAccess.Read)
            Dim StreamT01 As New System.IO.StreamReader(FileT01)

            Try
            For X As Integer = 1 To Val(StreamT01.ReadLine())
                Dim tTrans As New c_TransactionsDB
                Dim tLine() As String
                tLine = Split(StreamT01.ReadLine, ",")
                Dim iT As Integer
                With tTrans
                    iT = 0
                    .Bat = Val(tLine(iT)) : iT += 1
                    .Day = Val(tLine(iT)) : iT += 1
                    .id = Val(tLine(iT)) : iT += 1
                    .Month = Val(tLine(iT)) : iT += 1
                    .pitch = Val(tLine(iT)) : iT += 1
                    .Team = Val(tLine(iT)) : iT += 1
                    .Trans = Val(tLine(iT)) : iT += 1
                    .TType = Val(tLine(iT)) : iT += 1
                    .UID = Trim(tLine(iT)) : iT += 1

                End With
                glTransactionsDB.Add(tTrans)
            Next

            Finally
            StreamT01.Close()
            FileT01.Close()

            StreamT01.Dispose()
            FileT01.Dispose()
            End Try

        End If

    End Sub


    ''' <summary>
    ''' Changes nothing and reports through Debug.Print, which is compiled only into debug builds. A
    ''' pitcher is reported when Real_T(4) is positive but Start is 0, or when Real_T(3) minus
    ''' Real_T(4) is positive but Relief is 0. For example, 30 and 10 give 20, which is flagged if
    ''' Relief is 0.
    ''' </summary>
    Public Sub CheckSeason()

        For X As Integer = 1 To glPitchersDB.Count - 1
            With glPitchersDB(X)
                If .Stats.Real_T(4) > 0 And .Start = 0 Then Debug.Print(.sName & " No Start")
                If (.Stats.Real_T(3) - .Stats.Real_T(4)) > 0 And .Relief = 0 Then Debug.Print(.sName & " No Relief")
            End With
        Next

        For X As Integer = 1 To glBattersDB.Count - 1
            With glBattersDB(X)
                ' Checks positions 1 to 9 and reports any where RealF_T(4, Z) is positive but
                ' Fielding(Z).Def is 0. The team name comes from glTeamsDB(.Team), so .Team must
                ' be a valid index.
                For Z As Integer = 1 To 9
                    If .Stats.RealF_T(4, Z) > 0 And .Fielding(Z).Def = 0 Then Debug.Print(.sName & " " & glTeamsDB(.Team).Name & " No Fielding Games " & Z)
                Next
            End With
        Next
    End Sub

    ''' <summary>
    ''' Reads the same nine-field comma line layout as LegacyConvertTrans, but into glTradesDB.
    ''' </summary>
    Public Sub LegacyConvertTrades()

        glTradesDB.Clear()
        glTradesDB.Add(New c_TransactionsDB)

        If IO.File.Exists(glUserPath & "Seasons\" & glYear & "\Export_V4\Trades.txt") Then

            Dim FileT01 As New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\Trades.txt", IO.FileMode.Open, IO.FileAccess.Read)
            Dim StreamT01 As New System.IO.StreamReader(FileT01)

            For X As Integer = 1 To Val(StreamT01.ReadLine())
                Dim tTrade As New c_TransactionsDB
                Dim tLine() As String
                tLine = Split(StreamT01.ReadLine, ",")
                Dim iT As Integer
                With tTrade
                    iT = 0
                    .Bat = Val(tLine(iT)) : iT += 1
                    .Day = Val(tLine(iT)) : iT += 1
                    .id = Val(tLine(iT)) : iT += 1
                    .Month = Val(tLine(iT)) : iT += 1
                    .pitch = Val(tLine(iT)) : iT += 1
                    .Team = Val(tLine(iT)) : iT += 1
                    .Trans = Val(tLine(iT)) : iT += 1
                    .TType = Val(tLine(iT)) : iT += 1
                    .UID = Trim(tLine(iT)) : iT += 1

                    If .UID = "adamewi01" Then .UID = .UID

                End With

                glTradesDB.Add(tTrade)
            Next

            StreamT01.Close()
            FileT01.Close()

            StreamT01.Dispose()
            FileT01.Dispose()

        End If

    End Sub


#End Region

End Module
