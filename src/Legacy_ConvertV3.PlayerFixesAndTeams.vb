' Loads batter and pitcher cards from plain-text exports into the global lists glBatCardsDB and
' glPitchCardsDB, where each value sits on its own line in a fixed order. All four routines follow
' the same pattern: reset the list to one blank placeholder, open the file if it exists, read a
' record count, then build each card field by field and append it. The two _Fix routines read from
' the Data\Fix folder under glPath and then pass the filled list to LSBinary with a .re4 path. The
' two _Team routines read from a season's Export_V4 folder under glUserPath and leave the filled
' list in the global for the caller. Both batter routines share glBatCardsDB and both pitcher
' routines share glPitchCardsDB, so each call discards whatever the previous one loaded.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Cryptography

Partial Module Legacy_ConvertV3

    ''' <summary>
    ''' Reads the batter fix file into glBatCardsDB and, only when the file exists, passes the list
    ''' to LSBinary along with a .re4 path beside the text source.
    ''' </summary>
    Sub LegacyConvertBatters_Fix()

        ' The list is reset before the existence check, so a missing file leaves it holding only
        ' the blank placeholder card.
        glBatCardsDB.Clear()
        glBatCardsDB.Add(New c_BattersDB)

        ' The path is built by plain concatenation, so glPath must already end with a separator.
        If File.Exists(glPath & "Data\Fix\Fix_Cards_B_2018.txt") Then

            'Fix Cards
            Dim fs As New FileStream(glPath & "Data\Fix\Fix_Cards_B_2018.txt", FileMode.Open, FileAccess.Read)
            ' This repeats the reset above, so the first card read still lands at index 1, after
            ' the placeholder.
            glBatCardsDB.Clear()
            glBatCardsDB.Add(New c_BattersDB)
            Dim reader As New StreamReader(fs)
            Dim Records As Integer

            ' The first line holds the record count. A blank or non-numeric line gives Val 0, so
            ' the loop does not run. A value such as "3.6" is converted to Integer as 4.
            Records = Val(reader.ReadLine)
            For a = 1 To Records

                ' Each batter record takes exactly 888 lines: 27 scalars, 11 FieldG, 30 Lineup, 33
                ' LineupG, 82 Real, 462 RealF, 196 Matrix, 7 HR and 40 fielding. A record one line
                ' short shifts every value after it.
                Dim PD As New c_BattersDB
                PD.Stats = New c_BatStatsPlayerDB
                ' The _S arrays are sized to the same bounds the loops below use for LineupG and
                ' Lineup (11 by 3 and 10 by 3). This reader does not fill them.
                ReDim PD.Stats.LineupG_S(10, 2)
                ReDim PD.Stats.Lineup_S(9, 2)
                ' Each of the ten fielding slots gets its own new object before the reads below
                ' assign Def, Arm, FError and Fav into it.
                For ctr = 0 To 9
                    PD.Fielding(ctr) = New c_FieldPlayerDB
                Next
                With PD
                    .id = Val(reader.ReadLine)
                    .UID = Val(reader.ReadLine)
                    ' Text fields go through Trim and numeric fields through Val. Val stops at the
                    ' first character it cannot parse, so "12 x" gives 12 and a blank line gives
                    ' 0.
                    .UIDS = Trim(reader.ReadLine)
                    .Year = Val(reader.ReadLine)
                    .Team = Val(reader.ReadLine)
                    .cName = Trim(reader.ReadLine)
                    .sName = Trim(reader.ReadLine)
                    .Steal = Trim(reader.ReadLine)
                    .Jump = Val(reader.ReadLine)
                    .Speed = Val(reader.ReadLine)
                    .Bats = Val(reader.ReadLine)
                    .Age = Val(reader.ReadLine)
                    .Bunt = Val(reader.ReadLine)
                    .Pitcher = Val(reader.ReadLine)
                    .PH = Val(reader.ReadLine)
                    .MissedGames = Val(reader.ReadLine)
                    .AIBunt = Val(reader.ReadLine)
                    .ActualG = Val(reader.ReadLine)
                    .Active = Val(reader.ReadLine)
                    .TeamGL = Val(reader.ReadLine)
                    ' Games is read from two lines in a row and only the second value remains.
                    ' Both reads are needed to keep the following fields aligned with the file.
                    .Games = Val(reader.ReadLine)
                    .Games = Val(reader.ReadLine)
                    .AsDH = Val(reader.ReadLine)
                    .TradePct = Val(reader.ReadLine)
                    .OrigTeam = Val(reader.ReadLine)
                    .TeamTrade = Val(reader.ReadLine)
                    .SeasonCode = Trim(reader.ReadLine)

                    ' FieldG takes 11 lines, indexes 0 through 10.
                    For ctr = 0 To 10
                        .Stats.FieldG(ctr) = Val(reader.ReadLine)
                    Next
                    For ctr = 0 To 9
                        For ctr2 = 0 To 2
                            ' The inner index varies fastest: the file order is Lineup(0,0),
                            ' (0,1), (0,2), then (1,0), and so on.
                            .Stats.Lineup(ctr, ctr2) = Val(reader.ReadLine)
                        Next
                    Next
                    For ctr = 0 To 10
                        For ctr2 = 0 To 2
                            .Stats.LineupG(ctr, ctr2) = Val(reader.ReadLine)
                        Next
                    Next
                    ' The T and S values are interleaved, so index 0 consumes two lines, Real_T
                    ' first and then Real_S.
                    For ctr = 0 To 40
                        .Stats.Real_T(ctr) = Val(reader.ReadLine)
                        .Stats.Real_S(ctr) = Val(reader.ReadLine)
                    Next
                    For ctr = 0 To 20
                        For ctr2 = 0 To 10
                            ' This consumes 21 by 11 cells at two lines each, 462 lines in all,
                            ' again with T before S for every cell.
                            .Stats.RealF_T(ctr, ctr2) = Val(reader.ReadLine)
                            .Stats.RealF_S(ctr, ctr2) = Val(reader.ReadLine)
                        Next
                    Next
                    For ctr = 0 To 6
                        For ctr2 = 0 To 6
                            ' Each of the 49 cells reads four lines in a fixed order: a number,
                            ' text, a number, a number. That makes 196 lines per card.
                            .Matrix(ctr, ctr2) = Val(reader.ReadLine)
                            .Matrix1(ctr, ctr2) = Trim(reader.ReadLine)
                            .MatrixRL(ctr, ctr2) = Val(reader.ReadLine)
                            .MatrixBP(ctr, ctr2) = Val(reader.ReadLine)
                        Next
                    Next
                    For ctr = 0 To 6
                        .HR(ctr) = Val(reader.ReadLine)
                    Next
                    For ctr = 0 To 9
                        .Fielding(ctr).Def = Val(reader.ReadLine)
                        .Fielding(ctr).Arm = Val(reader.ReadLine)
                        .Fielding(ctr).FError = Val(reader.ReadLine)
                        ' Any nonzero number becomes True, so "1" and "-1" both mark a favourite,
                        ' while "0" or a blank line gives False.
                        .Fielding(ctr).Fav = CBool(Val(reader.ReadLine))
                    Next
                End With

                ' Cards are appended in file order after the placeholder, so card a sits at index
                ' a.
                glBatCardsDB.Add(PD)

            Next

            ' Closing the reader also closes the underlying FileStream. The remaining calls repeat
            ' the release on objects that are already closed.
            reader.Close()
            fs.Close()
            reader.Dispose()
            fs.Dispose()

            'Write to re4 file
            LSBinary(glBatCardsDB, glPath & "Data\Fix\Fix_Cards_B_2018.re4", False)

        End If

    End Sub

    ''' <summary>
    ''' Reads batcards.txt from the season folder chosen by glYear, using the same 888-line batter
    ''' layout as the fix reader. No binary file is written, and the result stays in glBatCardsDB.
    ''' </summary>
    Sub LegacyConvertBatters_Team()

        ' As in the fix reader, a missing file leaves only the placeholder card at index 0.
        glBatCardsDB.Clear()
        glBatCardsDB.Add(New c_BattersDB)

        'export data batter cards
        If File.Exists(glUserPath & "Seasons\" & glYear & "\Export_V4\batcards.txt") Then

            'Home batters cards
            Dim fs As New FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\batcards.txt", FileMode.Open, FileAccess.Read)
            glBatCardsDB.Clear()
            glBatCardsDB.Add(New c_BattersDB)
            Dim reader As New StreamReader(fs)
            Dim Records As Integer

            Records = Val(reader.ReadLine)
            For a = 1 To Records

                Dim PD As New c_BattersDB
                PD.Stats = New c_BatStatsPlayerDB
                ReDim PD.Stats.LineupG_S(10, 2)
                ReDim PD.Stats.Lineup_S(9, 2)
                For ctr = 0 To 9
                    PD.Fielding(ctr) = New c_FieldPlayerDB
                Next
                With PD
                    .id = Val(reader.ReadLine)
                    .UID = Val(reader.ReadLine)
                    .UIDS = Trim(reader.ReadLine)
                    .Year = Val(reader.ReadLine)
                    .Team = Val(reader.ReadLine)
                    .cName = Trim(reader.ReadLine)
                    .sName = Trim(reader.ReadLine)
                    ' Runs right after the names are read. A card with first name "Bobby", surname
                    ' "Smith" and Year 1962 gets cName "Bobby Gene". Any other year or name is
                    ' left unchanged.
                    If .cName = "Bobby" And .sName = "Smith" And .Year = 1962 Then
                        .cName = "Bobby Gene"
                    End If
                    .Steal = Trim(reader.ReadLine)
                    .Jump = Val(reader.ReadLine)
                    .Speed = Val(reader.ReadLine)
                    .Bats = Val(reader.ReadLine)
                    .Age = Val(reader.ReadLine)
                    .Bunt = Val(reader.ReadLine)
                    .Pitcher = Val(reader.ReadLine)
                    .PH = Val(reader.ReadLine)
                    .MissedGames = Val(reader.ReadLine)
                    .AIBunt = Val(reader.ReadLine)
                    .ActualG = Val(reader.ReadLine)
                    .Active = Val(reader.ReadLine)
                    .TeamGL = Val(reader.ReadLine)
                    ' The same double read of Games as in the fix reader keeps this layout line
                    ' for line identical to it.
                    .Games = Val(reader.ReadLine)
                    .Games = Val(reader.ReadLine)
                    .AsDH = Val(reader.ReadLine)
                    .TradePct = Val(reader.ReadLine)
                    .OrigTeam = Val(reader.ReadLine)
                    .TeamTrade = Val(reader.ReadLine)
                    .SeasonCode = Trim(reader.ReadLine)

                    For ctr = 0 To 10
                        .Stats.FieldG(ctr) = Val(reader.ReadLine)
                    Next
                    For ctr = 0 To 9
                        For ctr2 = 0 To 2
                            .Stats.Lineup(ctr, ctr2) = Val(reader.ReadLine)
                        Next
                    Next
                    For ctr = 0 To 10
                        For ctr2 = 0 To 2
                            .Stats.LineupG(ctr, ctr2) = Val(reader.ReadLine)
                        Next
                    Next
                    For ctr = 0 To 40
                        .Stats.Real_T(ctr) = Val(reader.ReadLine)
                        .Stats.Real_S(ctr) = Val(reader.ReadLine)
                    Next
                    For ctr = 0 To 20
                        For ctr2 = 0 To 10
                            .Stats.RealF_T(ctr, ctr2) = Val(reader.ReadLine)
                            .Stats.RealF_S(ctr, ctr2) = Val(reader.ReadLine)
                        Next
                    Next
                    For ctr = 0 To 6
                        For ctr2 = 0 To 6
                            .Matrix(ctr, ctr2) = Val(reader.ReadLine)
                            .Matrix1(ctr, ctr2) = Trim(reader.ReadLine)
                            .MatrixRL(ctr, ctr2) = Val(reader.ReadLine)
                            .MatrixBP(ctr, ctr2) = Val(reader.ReadLine)
                        Next
                    Next
                    For ctr = 0 To 6
                        .HR(ctr) = Val(reader.ReadLine)
                    Next
                    For ctr = 0 To 9
                        .Fielding(ctr).Def = Val(reader.ReadLine)
                        .Fielding(ctr).Arm = Val(reader.ReadLine)
                        .Fielding(ctr).FError = Val(reader.ReadLine)
                        .Fielding(ctr).Fav = CBool(Val(reader.ReadLine))
                    Next
                End With

                ' Nothing is saved here. Callers read the cards straight from glBatCardsDB after
                ' this returns.
                glBatCardsDB.Add(PD)

            Next

            reader.Close()
            fs.Close()
            reader.Dispose()
            fs.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Reads the pitcher fix file into glPitchCardsDB and, only when it exists, passes the list to
    ''' LSBinary with a .re4 path. Each pitcher record takes 227 lines: 29 scalars including one
    ''' skipped line, 82 Real, 98 Matrix, 14 HR and 4 fielding.
    ''' </summary>
    Sub LegacyConvertPitchers_Fix()

        glPitchCardsDB.Clear()
        glPitchCardsDB.Add(New c_PitchersDB)

        ' If the file is absent, the list keeps only the placeholder added just above and nothing
        ' is written.
        If File.Exists(glPath & "Data\Fix\Webb_Cards_Fix_P.txt") Then
            'Fix Cards

            Dim fs As New FileStream(glPath & "Data\Fix\Webb_Cards_Fix_P.txt", FileMode.Open, FileAccess.Read)
            Dim reader As New StreamReader(fs)
            Dim Records As Integer
            ' Holds the one line in each record that is read but never stored.
            Dim Filler As String

            Records = Val(reader.ReadLine)

            For a = 1 To Records

                Dim PD As New c_PitchersDB
                PD.Stats = New c_PitchStatsPlayerDB
                PD.Fielding = New c_FieldPlayerDB
                With PD
                    ' Pitcher records use a different field order from batters. UID and UIDS come
                    ' after BCard rather than right after id.
                    .id = Val(reader.ReadLine)
                    .Year = Val(reader.ReadLine)
                    .Team = Val(reader.ReadLine)
                    .cName = Trim(reader.ReadLine)
                    .sName = Trim(reader.ReadLine)
                    ' The same rename as for batters, applied right after Year and the names are
                    ' known.
                    If .cName = "Bobby" And .sName = "Smith" And .Year = 1962 Then
                        .cName = "Bobby Gene"
                    End If
                    .Steal = Trim(reader.ReadLine)
                    .Jump = Val(reader.ReadLine)
                    .Speed = Val(reader.ReadLine)
                    .BCard = Val(reader.ReadLine)
                    .UID = Val(reader.ReadLine)
                    .UIDS = Trim(reader.ReadLine)
                    .Start = Val(reader.ReadLine)
                    .StartBonus = Val(reader.ReadLine)
                    .Relief = Val(reader.ReadLine)
                    .ReliefBonus = Val(reader.ReadLine)
                    .Throws = Val(reader.ReadLine)
                    .Hold = Val(reader.ReadLine)
                    .wp = Val(reader.ReadLine)
                    .Age = Val(reader.ReadLine)
                    .BatHand = Val(reader.ReadLine)
                    .Bunt = Val(reader.ReadLine)
                    ' This line is consumed so that BF and the fields after it line up with the
                    ' file. Its content is discarded.
                    Filler = reader.ReadLine
                    .BF = Val(reader.ReadLine)
                    .RRLL = Val(reader.ReadLine)
                    .GBFB = Val(reader.ReadLine)
                    .Active = Val(reader.ReadLine)
                    .Games = Val(reader.ReadLine)
                    .TradePct = Val(reader.ReadLine)
                    .OrigTeam = Val(reader.ReadLine)
                    ' The interleaved T/S layout matches the batter cards: 41 indexes at two lines
                    ' each.
                    For ctr = 0 To 40
                        .Stats.Real_T(ctr) = Val(reader.ReadLine)
                        .Stats.Real_S(ctr) = Val(reader.ReadLine)
                    Next
                    For ctr = 0 To 6
                        For ctr2 = 0 To 6
                            ' Unlike the batter layout, both pitcher matrices are stored as
                            ' trimmed text, two lines per cell, 98 lines in all.
                            .Matrix(ctr, ctr2) = Trim(reader.ReadLine)
                            .Matrix1(ctr, ctr2) = Trim(reader.ReadLine)
                        Next
                    Next
                    For ctr = 0 To 6
                        ' Only columns 1 and 2 of each HR row are filled, two lines per row.
                        .HR(ctr, 1) = Val(reader.ReadLine)
                        .HR(ctr, 2) = Val(reader.ReadLine)
                    Next
                    ' A pitcher has a single fielding object rather than ten slots, so these four
                    ' lines close the record.
                    .Fielding.Def = Val(reader.ReadLine)
                    .Fielding.Arm = Val(reader.ReadLine)
                    .Fielding.FError = Val(reader.ReadLine)
                    .Fielding.Fav = CBool(Val(reader.ReadLine))

                End With

                ' As with batters, card a ends up at index a behind the placeholder.
                glPitchCardsDB.Add(PD)

            Next

            reader.Close()
            fs.Close()
            reader.Dispose()
            fs.Dispose()

            'Write to re4 file
            LSBinary(glPitchCardsDB, glPath & "Data\Fix\Webb_Cards_Fix_P.re4", False)

        End If

    End Sub

    ''' <summary>
    ''' Reads pitchcards.txt from the glYear season folder with the same 227-line layout as the
    ''' pitcher fix reader. It writes no binary file, and the cards stay in glPitchCardsDB.
    ''' </summary>
    Sub LegacyConvertPitchers_Team()

        glPitchCardsDB.Clear()
        glPitchCardsDB.Add(New c_PitchersDB)

        'export data pitcher cards
        If File.Exists(glUserPath & "Seasons\" & glYear & "\Export_V4\pitchcards.txt") Then

            'Pitcher Cards
            Dim fs As New FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\pitchcards.txt", FileMode.Open, FileAccess.Read)
            Dim reader As New StreamReader(fs)
            Dim Records As Integer
            Dim Filler As String

            ' A blank or non-numeric count line gives 0, so the list is left with just the
            ' placeholder.
            Records = Val(reader.ReadLine)

            For a = 1 To Records

                Dim PD As New c_PitchersDB
                PD.Stats = New c_PitchStatsPlayerDB
                PD.Fielding = New c_FieldPlayerDB
                With PD
                    .id = Val(reader.ReadLine)
                    .Year = Val(reader.ReadLine)
                    .Team = Val(reader.ReadLine)
                    .cName = Trim(reader.ReadLine)
                    .sName = Trim(reader.ReadLine)
                    ' The same Bobby Smith 1962 rename applies to season pitcher cards.
                    If .cName = "Bobby" And .sName = "Smith" And .Year = 1962 Then
                        .cName = "Bobby Gene"
                    End If
                    .Steal = Trim(reader.ReadLine)
                    .Jump = Val(reader.ReadLine)
                    .Speed = Val(reader.ReadLine)
                    .BCard = Val(reader.ReadLine)
                    .UID = Val(reader.ReadLine)
                    .UIDS = Trim(reader.ReadLine)
                    .Start = Val(reader.ReadLine)
                    .StartBonus = Val(reader.ReadLine)
                    .Relief = Val(reader.ReadLine)
                    .ReliefBonus = Val(reader.ReadLine)
                    .Throws = Val(reader.ReadLine)
                    .Hold = Val(reader.ReadLine)
                    .wp = Val(reader.ReadLine)
                    .Age = Val(reader.ReadLine)
                    .BatHand = Val(reader.ReadLine)
                    .Bunt = Val(reader.ReadLine)
                    ' This skipped line keeps the team layout identical to the fix layout.
                    Filler = reader.ReadLine
                    .BF = Val(reader.ReadLine)
                    .RRLL = Val(reader.ReadLine)
                    .GBFB = Val(reader.ReadLine)
                    .Active = Val(reader.ReadLine)
                    .Games = Val(reader.ReadLine)
                    .TradePct = Val(reader.ReadLine)
                    .OrigTeam = Val(reader.ReadLine)
                    For ctr = 0 To 40
                        .Stats.Real_T(ctr) = Val(reader.ReadLine)
                        .Stats.Real_S(ctr) = Val(reader.ReadLine)
                    Next
                    For ctr = 0 To 6
                        For ctr2 = 0 To 6
                            .Matrix(ctr, ctr2) = Trim(reader.ReadLine)
                            .Matrix1(ctr, ctr2) = Trim(reader.ReadLine)
                        Next
                    Next
                    For ctr = 0 To 6
                        .HR(ctr, 1) = Val(reader.ReadLine)
                        .HR(ctr, 2) = Val(reader.ReadLine)
                    Next
                    .Fielding.Def = Val(reader.ReadLine)
                    .Fielding.Arm = Val(reader.ReadLine)
                    .Fielding.FError = Val(reader.ReadLine)
                    .Fielding.Fav = CBool(Val(reader.ReadLine))

                End With

                ' The filled list is left in the global for whatever code runs after this
                ' conversion.
                glPitchCardsDB.Add(PD)

            Next

            reader.Close()
            fs.Close()
            reader.Dispose()
            fs.Dispose()

        End If

    End Sub

End Module
