''' <summary>
''' Reads one exported box-score file for a single game into the global glGA list, then saves and
''' archives it. ConvertBoxScore resets glGA to a single new c_GA at index 0 and points
''' glData.RTSGame at it. It then parses the file line by line: a game header; for each of the two
''' teams a team line, pitcher and batter roster lines, inning scores, and counted blocks of pitcher
''' and batter lines; and finally a counted block of play-by-play lines. Every line is split on
''' commas and read through a running position counter, so the file's field order must match the
''' order of assignments here exactly. Save_GA_New(False) stores the parsed game, and fArchiveGame
''' runs only when the whole read finishes without an exception, with ReDoRest following when it
''' returns True.
''' </summary>
Module Legacy_LoadBox

    ''' <summary>
    ''' Replaces all of glGA with the game in FileN. If parsing throws partway, glGA is left holding
    ''' a partly filled game, and the exception reaches the caller after the Finally block disposes
    ''' the stream.
    ''' </summary>
    Public Sub ConvertBoxScore(FileN As String)

        ' FileMode.Open throws if the file is missing. The stream asks for read access only, so
        ' a read-only export file still opens. glUserPath must end with a path
        ' separator, and FileN must be a bare file name inside Export_v4.
        Dim fs As New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\" & "Export_v4\" & FileN, IO.FileMode.Open, IO.FileAccess.Read)
        ' Any exception inside this block, such as a line with too few fields or a CInt overflow,
        ' skips Save_GA_New and everything after it, including the archive step after End Try.
        Try

        ' Clearing and then adding exactly one game makes index 0 the only entry, and RTSGame = 0
        ' makes every later glGA(glData.RTSGame) refer to that new game.
        glGA.Clear()

        glGA.Add(New c_GA)

        glData.RTSGame = 0

        ' The reader consumes the file strictly in order, so each ReadLine below must meet the
        ' line type it expects; one missing or extra line shifts every later block.
        Dim r As New System.IO.StreamReader(fs)
        Dim sVariables() As String
        Dim Count As Integer

        'Get the basic field variables.  
        sVariables = Split(r.ReadLine, ",")


        ' Header line, positions 0 to 8. Val turns non-numeric text into 0 and reads only a
        ' leading number, so Val("") gives 0 and Val("7x") gives 7. A line with fewer than nine
        ' fields throws IndexOutOfRangeException at the first missing position.
        Count = 0
        With glGA(0)
            .Park_ID = Val(sVariables(Count))

            Count += 1
            .id = Val(sVariables(Count))

            Count += 1
            ' inn_2020 later sets how many inning scores are read from each team's inning line.
            .inn_2020 = Val(sVariables(Count))

            Count += 1
            ' Over and ScoreX compare the raw text, so only exactly "1" gives True, while "1.0" or
            ' " 1" give False. The Val(...) = 1 tests used for the pitcher, batter and play flags
            ' accept those forms.
            .Over = (sVariables(Count) = "1")

            Count += 1
            .ScoreX = (sVariables(Count) = "1")

            Count += 1
            .Scored = Val(sVariables(Count))

            Count += 1
            .Called = Val(sVariables(Count))

            Count += 1
            .DH = Val(sVariables(Count))

            Count += 1
            ' Cycle keeps the raw field text without conversion.
            .Cycle = sVariables(Count)

        End With

        Dim bCount As Integer = 0
        Dim bCountB As Integer
        Dim bCount2 As Integer
        Dim nUBound As Integer
        Dim uMax As Integer

        Dim nPBP As Integer
        Dim nPitchStats As Integer
        Dim nBatStats As Integer
        Dim uBoundLimit As Integer
        Dim ptCount As Integer

        'Go though two teams
        For bCount = 0 To 1

            ' Count restarts at 0 for each team so the team line is read from its first field.
            Count = 0

            'Create the data

            glGA(glData.RTSGame).Team(bCount) = New c_GATeam

            '#################################################
            sVariables = Split(r.ReadLine, ",")

            ' Team line, 15 fields: positions 0 to 8 are numeric, BoxOrder is at 9, positions 10
            ' to 13 are numeric and DH is at 14. CInt rounds halves to even, so "2.5" gives 2 and
            ' "3.5" gives 4, and a value outside the Integer range raises OverflowException.
            With glGA(glData.RTSGame).Team(bCount)
                .id = CInt(Val(sVariables(Count)))

                Count += 1
                .wp = CInt(Val(sVariables(Count)))

                Count += 1
                .LP = CInt(Val(sVariables(Count)))

                Count += 1
                .sP = CInt(Val(sVariables(Count)))

                Count += 1
                .Score = CInt(Val(sVariables(Count)))

                Count += 1
                .Hits = CInt(Val(sVariables(Count)))

                Count += 1
                .Errors = CInt(Val(sVariables(Count)))

                Count += 1
                .LOB = CInt(Val(sVariables(Count)))

                Count += 1
                .DP = CInt(Val(sVariables(Count)))

                Count += 1
                ' BoxOrder is stored as raw text. A comma inside it would split into extra fields
                ' and shift Wins and every later team field.
                .BoxOrder = sVariables(Count)

                Count += 1
                .Wins = CInt(Val(sVariables(Count)))

                Count += 1
                .Losses = CInt(Val(sVariables(Count)))

                Count += 1
                .Streak = CInt(Val(sVariables(Count)))

                Count += 1
                .DivPos = CInt(Val(sVariables(Count)))

                Count += 1
                ' DH takes the Val result directly, without the CInt rounding applied to the other
                ' team fields.
                .DH = Val(sVariables(Count))

            End With
            '#################################################

            'Get the team roster arrays.
            sVariables = Split(r.ReadLine, ",")

            'Fill in the PitchRosterID
            nUBound = UBound(sVariables)
            ' Every field on the line becomes one roster entry, in file order. An empty line still
            ' adds one entry of 0, because Split of an empty string returns a single empty element
            ' and Val of that is 0.
            For Count = 0 To nUBound
                glGA(glData.RTSGame).Team(bCount).PitchRosterID.Add(Val(sVariables(Count)))
            Next

            'Get the team roster arrays.
            sVariables = Split(r.ReadLine, ",")

            'Fill in the BatRosterID
            nUBound = UBound(sVariables)
            ' Same rule as the pitcher roster: one entry per comma-separated field, with an empty
            ' line giving a single 0.
            For Count = 0 To nUBound
                glGA(glData.RTSGame).Team(bCount).BatRosterID.Add(Val(sVariables(Count)))
            Next

            'Get the Innning scores
            sVariables = Split(r.ReadLine, ",")

            ' The leading 0 fills index 0, so inning n sits at InnScore(n). For example, with
            ' inn_2020 = 9, fields 0 to 8 land at indexes 1 to 9.
            glGA(glData.RTSGame).Team(bCount).InnScore.Add(0)
            uMax = glGA(glData.RTSGame).inn_2020
            ' The line must hold at least inn_2020 fields; any fields beyond that are ignored.
            ' With inn_2020 = 0, the loop does not run and only the placeholder is stored.
            For bCount2 = 1 To uMax
                glGA(glData.RTSGame).Team(bCount).InnScore.Add(CInt(Val(sVariables(bCount2 - 1))))
            Next

            'Get the number of PitchStats to get Box Stats
            nPitchStats = Val(r.ReadLine)

            ' The count line holds the last index, not the number of lines, because the loop runs
            ' from 0 to nPitchStats inclusive. A value of 2 reads three pitcher lines, and a value
            ' of -1 reads none.
            For ptCount = 0 To nPitchStats

                '##############################################################
                Dim PitchStats As New c_PitchStats

                'Get the indivial 
                sVariables = Split(r.ReadLine, ",")
                'Make a count to keep track of the sVariables placement.
                Count = 0

                ' Pitcher line, 95 fields at positions 0 to 94. For most stats the three columns
                ' sit next to each other: sH is at 1 to 3, sF at 4 to 6 and IP at 7 to 9.
                With PitchStats

                    .id = Val(sVariables(Count))

                    Count += 1
                    .sH(0) = Val(sVariables(Count))

                    Count += 1
                    .sH(1) = Val(sVariables(Count))

                    Count += 1
                    .sH(2) = Val(sVariables(Count))

                    Count += 1
                    .sF(0) = Val(sVariables(Count))

                    Count += 1
                    .sF(1) = Val(sVariables(Count))

                    Count += 1
                    .sF(2) = Val(sVariables(Count))

                    Count += 1
                    .IP(0) = Val(sVariables(Count))

                    Count += 1
                    .IP(1) = Val(sVariables(Count))

                    Count += 1
                    .IP(2) = Val(sVariables(Count))

                    Count += 1
                    ' Hits fills positions 10 to 24 with the first index changing fastest:
                    ' Hits(0..4, 0), then Hits(0..4, 1), then Hits(0..4, 2).
                    .Hits(0, 0) = Val(sVariables(Count))

                    Count += 1
                    .Hits(1, 0) = Val(sVariables(Count))

                    Count += 1
                    .Hits(2, 0) = Val(sVariables(Count))

                    Count += 1
                    .Hits(3, 0) = Val(sVariables(Count))

                    Count += 1
                    .Hits(4, 0) = Val(sVariables(Count))

                    Count += 1
                    .Hits(0, 1) = Val(sVariables(Count))

                    Count += 1
                    .Hits(1, 1) = Val(sVariables(Count))

                    Count += 1
                    .Hits(2, 1) = Val(sVariables(Count))

                    Count += 1
                    .Hits(3, 1) = Val(sVariables(Count))

                    Count += 1
                    .Hits(4, 1) = Val(sVariables(Count))

                    Count += 1
                    .Hits(0, 2) = Val(sVariables(Count))

                    Count += 1
                    .Hits(1, 2) = Val(sVariables(Count))

                    Count += 1
                    .Hits(2, 2) = Val(sVariables(Count))

                    Count += 1
                    .Hits(3, 2) = Val(sVariables(Count))

                    Count += 1
                    .Hits(4, 2) = Val(sVariables(Count))

                    Count += 1
                    ' Balk, BF, r, eR, BB, IBB, k, wp and HBP follow in turn, three positions
                    ' each, covering positions 25 to 51.
                    .Balk(0) = Val(sVariables(Count))

                    Count += 1
                    .Balk(1) = Val(sVariables(Count))

                    Count += 1
                    .Balk(2) = Val(sVariables(Count))

                    Count += 1
                    .BF(0) = Val(sVariables(Count))

                    Count += 1
                    .BF(1) = Val(sVariables(Count))

                    Count += 1
                    .BF(2) = Val(sVariables(Count))

                    Count += 1
                    .r(0) = Val(sVariables(Count))

                    Count += 1
                    .r(1) = Val(sVariables(Count))

                    Count += 1
                    .r(2) = Val(sVariables(Count))

                    Count += 1
                    .eR(0) = Val(sVariables(Count))

                    Count += 1
                    .eR(1) = Val(sVariables(Count))

                    Count += 1
                    .eR(2) = Val(sVariables(Count))

                    Count += 1
                    .BB(0) = Val(sVariables(Count))

                    Count += 1
                    .BB(1) = Val(sVariables(Count))

                    Count += 1
                    .BB(2) = Val(sVariables(Count))

                    Count += 1
                    .IBB(0) = Val(sVariables(Count))

                    Count += 1
                    .IBB(1) = Val(sVariables(Count))

                    Count += 1
                    .IBB(2) = Val(sVariables(Count))

                    Count += 1
                    .k(0) = Val(sVariables(Count))

                    Count += 1
                    .k(1) = Val(sVariables(Count))

                    Count += 1
                    .k(2) = Val(sVariables(Count))

                    Count += 1
                    .wp(0) = Val(sVariables(Count))

                    Count += 1
                    .wp(1) = Val(sVariables(Count))

                    Count += 1
                    .wp(2) = Val(sVariables(Count))

                    Count += 1
                    .HBP(0) = Val(sVariables(Count))

                    Count += 1
                    .HBP(1) = Val(sVariables(Count))

                    Count += 1
                    .HBP(2) = Val(sVariables(Count))

                    Count += 1
                    ' win, Save and Lose are single values at positions 52, 53 and 54.
                    .win = Val(sVariables(Count))

                    Count += 1
                    .Save = Val(sVariables(Count))

                    Count += 1
                    .Lose = Val(sVariables(Count))

                    Count += 1
                    .DP(0) = Val(sVariables(Count))

                    Count += 1
                    .DP(1) = Val(sVariables(Count))

                    Count += 1
                    .DP(2) = Val(sVariables(Count))

                    Count += 1
                    ' A flag is True only when its field's numeric value is exactly 1, so "1", "
                    ' 1" and "1.0" all count, while "2" does not.
                    .Tired = (Val(sVariables(Count)) = 1)

                    Count += 1
                    .Left = (Val(sVariables(Count)) = 1)

                    Count += 1
                    .Save3 = (Val(sVariables(Count)) = 1)

                    Count += 1
                    .SaveTR = (Val(sVariables(Count)) = 1)

                    Count += 1
                    .Cum_Balk = Val(sVariables(Count))

                    Count += 1
                    .Cum_WP = Val(sVariables(Count))

                    Count += 1
                    .Cum_IBB = Val(sVariables(Count))

                    Count += 1
                    .Cum_HBP = Val(sVariables(Count))

                    Count += 1
                    .Injured = (Val(sVariables(Count)) = 1)

                    Count += 1
                    .ForcedB = Val(sVariables(Count))

                    Count += 1
                    .AddBF = Val(sVariables(Count))

                    Count += 1
                    .Ejected = (Val(sVariables(Count)) = 1)

                    Count += 1
                    .SSZ = (Val(sVariables(Count)) = 1)

                    Count += 1
                    .AutoStrike = Val(sVariables(Count))

                    Count += 1
                    .LossOfCommand = (Val(sVariables(Count)) = 1)

                    Count += 1
                    ' Position 73 is read into uBoundLimit and no pitcher property takes it. The
                    ' read must stay so that Track_Balk lands at position 74.
                    uBoundLimit = 0
                    uBoundLimit = Val(sVariables(Count))

                    Count += 1
                    .Track_Balk = Val(sVariables(Count))

                    Count += 1
                    .Track_WP = Val(sVariables(Count))

                    Count += 1
                    .Track_IBB = Val(sVariables(Count))

                    Count += 1
                    .Track_HBP = Val(sVariables(Count))

                    Count += 1
                    .Track_K = Val(sVariables(Count))

                    Count += 1
                    .Track_L = Val(sVariables(Count))

                    Count += 1
                    .Track_W = Val(sVariables(Count))

                    Count += 1
                    ' Positions 81, 82 and 83 are read into uBoundLimit in turn, keeping Track_BS
                    ' at position 84.
                    uBoundLimit = Val(sVariables(Count))

                    Count += 1
                    uBoundLimit = Val(sVariables(Count))

                    Count += 1
                    uBoundLimit = Val(sVariables(Count))

                    Count += 1
                    .Track_BS = Val(sVariables(Count))

                    Count += 1
                    .Track_Hold = Val(sVariables(Count))

                    Count += 1
                    .Track_SaveSit = Val(sVariables(Count))

                    Count += 1
                    .Track_QS = Val(sVariables(Count))

                    Count += 1
                    .Track_BS_Cum = Val(sVariables(Count))

                    Count += 1
                    .Track_Hold_Cum = Val(sVariables(Count))

                    Count += 1
                    ' Position 90 goes to uBoundLimit, so Track_18 is read from 91 and MVP from
                    ' 92.
                    uBoundLimit = Val(sVariables(Count))

                    Count += 1
                    .Track_18 = Val(sVariables(Count))

                    Count += 1
                    .MVP = Val(sVariables(Count))

                    'If I forget to add a Pitcher Stat here, it looks like I am short on underlying cell array fields.  You get an error
                    'like this member of the Dimension

                    Count += 1
                    ' BFOnB at 93 and ERA at 94 close the line. A new pitcher field read here
                    ' needs the exporter to write it at the same position, or later reads will
                    ' overrun the array.
                    .BFOnB = Val(sVariables(Count))

                    Count += 1
                    .ERA = Val(sVariables(Count))

                End With

                ' Each fully filled pitcher record is appended in file order, one record per line
                ' read.
                glGA(glData.RTSGame).Team(bCount).PitchStats.Add(PitchStats)
                '##############################################################

            Next ptCount

            'Get the number of BatStats
            nBatStats = Val(r.ReadLine)

            ' As with pitchers, the count line holds the last index, but each batter uses two
            ' lines: a batting line and then a fielding line.
            For bCountB = 0 To nBatStats

                '##############################################################
                Dim BatStat As New c_BatStats
                ' Field gets its own new c_FieldStats before the fielding line fills it below.
                BatStat.Field = New c_FieldStats

                'Get the indivial 
                sVariables = Split(r.ReadLine, ",")
                'Make a count to keep track of the sVariables placement.
                Count = 0

                ' Batting line, 87 fields at positions 0 to 86. Unlike the pitcher line, these
                ' fields are grouped by column: all 17 stats for column 0 come first, then column
                ' 1, then column 2.
                With BatStat
                    .id = Val(sVariables(Count))

                    Count += 1
                    ' The increment at the end of the loop body moves the position to the next
                    ' field. Column j therefore starts with AB at 1 + 17j, so column 2 runs from
                    ' 35 to 51.
                    For bCount2 = 0 To 2
                        .AB(bCount2) = Val(sVariables(Count))

                        Count += 1
                        .Runs(bCount2) = Val(sVariables(Count))

                        Count += 1
                        .RBI(bCount2) = Val(sVariables(Count))

                        Count += 1
                        .BB(bCount2) = Val(sVariables(Count))

                        Count += 1
                        .IBB(bCount2) = Val(sVariables(Count))

                        Count += 1
                        .k(bCount2) = Val(sVariables(Count))

                        Count += 1
                        .HBP(bCount2) = Val(sVariables(Count))

                        Count += 1
                        .sH(bCount2) = Val(sVariables(Count))

                        Count += 1
                        .sF(bCount2) = Val(sVariables(Count))

                        Count += 1
                        .GDP(bCount2) = Val(sVariables(Count))

                        Count += 1
                        .sB(bCount2) = Val(sVariables(Count))

                        Count += 1
                        .CS(bCount2) = Val(sVariables(Count))

                        Count += 1
                        .Hits(0, bCount2) = Val(sVariables(Count))

                        Count += 1
                        .Hits(1, bCount2) = Val(sVariables(Count))

                        Count += 1
                        .Hits(2, bCount2) = Val(sVariables(Count))

                        Count += 1
                        .Hits(3, bCount2) = Val(sVariables(Count))

                        Count += 1
                        .Hits(4, bCount2) = Val(sVariables(Count))

                        Count += 1
                    Next bCount2

                    ' After the three columns, Count is 52, so CountAB, Missed, AVG, OBP and SLG
                    ' occupy positions 52 to 56.
                    .CountAB = Val(sVariables(Count))

                    Count += 1
                    .Missed = Val(sVariables(Count))

                    Count += 1
                    ' AVG, OBP and SLG keep their fractions through Val, so ".312" gives 0.312.
                    .AVG = Val(sVariables(Count))

                    Count += 1
                    .OBP = Val(sVariables(Count))

                    Count += 1
                    .SLG = Val(sVariables(Count))

                    Count += 1
                    ' The Cum_ totals occupy positions 57 to 63, ending with Cum_Runs.
                    .Cum_2B = Val(sVariables(Count))

                    Count += 1
                    .Cum_3B = Val(sVariables(Count))

                    Count += 1
                    .Cum_HR = Val(sVariables(Count))

                    Count += 1
                    .Cum_RBI = Val(sVariables(Count))

                    Count += 1
                    .Cum_SB = Val(sVariables(Count))

                    Count += 1
                    .Cum_CS = Val(sVariables(Count))

                    Count += 1
                    .Cum_Runs = Val(sVariables(Count))

                    Count += 1
                    For bCount2 = 0 To 18
                        ' Stat_Tracking takes 19 values at positions 64 to 82, again advanced by
                        ' the increment at the end of the loop body.
                        .Stat_Tracking(bCount2) = Val(sVariables(Count))

                        Count += 1
                    Next bCount2

                    'Current highest value 18.

                    .MVP = Val(sVariables(Count))

                    ' MVP was read from position 83, and position 84 goes to uBoundLimit. This
                    ' places Injured at 85 and Ejected at 86.
                    Count += 1
                    uBoundLimit = Val(sVariables(Count))

                    Count += 1
                    .Injured = (Val(sVariables(Count)) = 1)

                    Count += 1
                    .Ejected = (Val(sVariables(Count)) = 1)

                End With

                ' Fielding line, 92 fields at positions 0 to 91. It is read immediately after the
                ' batting line for the same batter.
                With BatStat.Field

                    '##############################################################
                    'Get the Fielding Variables
                    sVariables = Split(r.ReadLine, ",")
                    'Make a count to keep track of the sVariables placement.
                    Count = 0

                    .POS = Val(sVariables(Count))

                    ' Each of the ten indexes k reads eight fields at positions 1 + 8k through 8 +
                    ' 8k. For example, at k = 2, G is at 17 and TP is at 24.
                    For bCount2 = 0 To 9
                        Count += 1
                        .G(bCount2) = Val(sVariables(Count))

                        Count += 1
                        .Start(bCount2) = Val(sVariables(Count))

                        Count += 1
                        .Played(bCount2) = Val(sVariables(Count))

                        Count += 1
                        .PutOut(bCount2) = Val(sVariables(Count))

                        Count += 1
                        .Assist(bCount2) = Val(sVariables(Count))

                        Count += 1
                        .FError(bCount2) = Val(sVariables(Count))

                        Count += 1
                        .DP(bCount2) = Val(sVariables(Count))

                        Count += 1
                        .TP(bCount2) = Val(sVariables(Count))

                    Next bCount2

                    'Very import
                    Count += 1
                    ' The increment before each read moves past TP(9) at 80, so PB is at 81 and
                    ' OrigPos is at 82.
                    .PB = Val(sVariables(Count))

                    'Very imporant
                    Count += 1
                    .OrigPos = Val(sVariables(Count))

                    Count += 1
                    ' PosString(0) to PosString(5) are filled through Val from positions 83 to 88.
                    .PosString(0) = Val(sVariables(Count))

                    Count += 1
                    .PosString(1) = Val(sVariables(Count))

                    Count += 1
                    .PosString(2) = Val(sVariables(Count))

                    Count += 1
                    .PosString(3) = Val(sVariables(Count))

                    Count += 1
                    .PosString(4) = Val(sVariables(Count))

                    Count += 1
                    .PosString(5) = Val(sVariables(Count))

                    Count += 1
                    ' sB, CS and PO occupy positions 89, 90 and 91. The final increment leaves
                    ' Count at 92, and that position is not read.
                    .sB = Val(sVariables(Count))

                    Count += 1
                    .CS = Val(sVariables(Count))

                    Count += 1
                    .PO = Val(sVariables(Count))

                    Count += 1

                End With

                ' The batter is added only after both its batting and fielding lines are parsed,
                ' in file order.
                glGA(glData.RTSGame).Team(bCount).BatStats.Add(BatStat)
                '##############################################################


            Next bCountB

        Next bCount

        'Get the Number of PBP
        nPBP = Val(r.ReadLine)

        ' bCount is reused here after the team loop has finished. The count line again holds the
        ' last index, so nPBP + 1 play lines are read.
        For bCount = 0 To nPBP

            ' A new c_PBP for each line means no values carry over from one play to the next.
            Dim PBP As New c_PBP
            '##############################################################
            'I don't add the Version, PBPCount, PitchKnow when I store
            'I don't add RTSCount, TeamCount, BoxStats(2), GA(0),  when i store

            '#################################################
            '#################################################
            sVariables = Split(r.ReadLine, ",")

            ' Play line, 122 fields at positions 0 to 121. Numeric fields go through Val, the
            ' flags use the Val = 1 test, and a few text fields are kept as text.
            Count = 0
            With PBP
                .NoSteal = Val(sVariables(Count))

                Count += 1
                .Foul = Val(sVariables(Count))

                Count += 1
                .IBB = (Val(sVariables(Count)) = 1)

                Count += 1
                .LOB = Val(sVariables(Count))

                Count += 1
                .POS = Val(sVariables(Count))

                Count += 1
                .NextColumn = (Val(sVariables(Count)) = 1)

                Count += 1
                .ThrowError = (Val(sVariables(Count)) = 1)

                Count += 1
                ' ThrowBase takes positions 7 to 10. After the two box texts at 11 and 12,
                ' ThrowBaseResult takes 13 to 16.
                .ThrowBase(0) = Val(sVariables(Count))

                Count += 1
                .ThrowBase(1) = Val(sVariables(Count))

                Count += 1
                .ThrowBase(2) = Val(sVariables(Count))

                Count += 1
                .ThrowBase(3) = Val(sVariables(Count))

                Count += 1
                ' StealBox and CaughtStealBox keep the raw field text, including any spaces,
                ' unlike Scoring, which is trimmed. A comma in any text field would shift every
                ' later position.
                .StealBox = (sVariables(Count))

                Count += 1
                .CaughtStealBox = (sVariables(Count))

                Count += 1
                .ThrowBaseResult(0) = Val(sVariables(Count))

                Count += 1
                .ThrowBaseResult(1) = Val(sVariables(Count))

                Count += 1
                .ThrowBaseResult(2) = Val(sVariables(Count))

                Count += 1
                .ThrowBaseResult(3) = Val(sVariables(Count))

                Count += 1
                ' ThrowErrorFielder, ThrowErrorFielderID and ThrowErrorFielderID_Box each take six
                ' positions, covering 17 to 34.
                .ThrowErrorFielder(0) = Val(sVariables(Count))

                Count += 1
                .ThrowErrorFielder(1) = Val(sVariables(Count))

                Count += 1
                .ThrowErrorFielder(2) = Val(sVariables(Count))

                Count += 1
                .ThrowErrorFielder(3) = Val(sVariables(Count))

                Count += 1
                .ThrowErrorFielder(4) = Val(sVariables(Count))

                Count += 1
                .ThrowErrorFielder(5) = Val(sVariables(Count))

                Count += 1
                .ThrowErrorFielderID(0) = Val(sVariables(Count))

                Count += 1
                .ThrowErrorFielderID(1) = Val(sVariables(Count))

                Count += 1
                .ThrowErrorFielderID(2) = Val(sVariables(Count))

                Count += 1
                .ThrowErrorFielderID(3) = Val(sVariables(Count))

                Count += 1
                .ThrowErrorFielderID(4) = Val(sVariables(Count))

                Count += 1
                .ThrowErrorFielderID(5) = Val(sVariables(Count))

                Count += 1
                .ThrowErrorFielderID_Box(0) = Val(sVariables(Count))

                Count += 1
                .ThrowErrorFielderID_Box(1) = Val(sVariables(Count))

                Count += 1
                .ThrowErrorFielderID_Box(2) = Val(sVariables(Count))

                Count += 1
                .ThrowErrorFielderID_Box(3) = Val(sVariables(Count))

                Count += 1
                .ThrowErrorFielderID_Box(4) = Val(sVariables(Count))

                Count += 1
                .ThrowErrorFielderID_Box(5) = Val(sVariables(Count))

                Count += 1
                ' Catcher, BatTeam, Batter, Pitcher, Inns and Outs take positions 35 to 40. Base,
                ' BaseResult and BaseSteal then take four positions each, covering 41 to 52.
                .Catcher = Val(sVariables(Count))

                Count += 1
                .BatTeam = Val(sVariables(Count))

                Count += 1
                .Batter = Val(sVariables(Count))

                Count += 1
                .Pitcher = Val(sVariables(Count))

                Count += 1
                .Inns = Val(sVariables(Count))

                Count += 1
                .Outs = Val(sVariables(Count))

                Count += 1
                .Base(0) = Val(sVariables(Count))

                Count += 1
                .Base(1) = Val(sVariables(Count))

                Count += 1
                .Base(2) = Val(sVariables(Count))

                Count += 1
                .Base(3) = Val(sVariables(Count))

                Count += 1
                .BaseResult(0) = Val(sVariables(Count))

                Count += 1
                .BaseResult(1) = Val(sVariables(Count))

                Count += 1
                .BaseResult(2) = Val(sVariables(Count))

                Count += 1
                .BaseResult(3) = Val(sVariables(Count))

                Count += 1
                .BaseSteal(0) = Val(sVariables(Count))

                Count += 1
                .BaseSteal(1) = Val(sVariables(Count))

                Count += 1
                .BaseSteal(2) = Val(sVariables(Count))

                Count += 1
                .BaseSteal(3) = Val(sVariables(Count))

                Count += 1
                ' Result is at 53, Fielder at 54 to 59, ErrorFielder at 60 and Out at 61 to 66.
                .Result = Val(sVariables(Count))

                Count += 1
                .Fielder(0) = Val(sVariables(Count))

                Count += 1
                .Fielder(1) = Val(sVariables(Count))

                Count += 1
                .Fielder(2) = Val(sVariables(Count))

                Count += 1
                .Fielder(3) = Val(sVariables(Count))

                Count += 1
                .Fielder(4) = Val(sVariables(Count))

                Count += 1
                .Fielder(5) = Val(sVariables(Count))

                Count += 1
                .ErrorFielder = Val(sVariables(Count))

                Count += 1
                .Out(0) = Val(sVariables(Count))

                Count += 1
                .Out(1) = Val(sVariables(Count))

                Count += 1
                .Out(2) = Val(sVariables(Count))

                Count += 1
                .Out(3) = Val(sVariables(Count))

                Count += 1
                .Out(4) = Val(sVariables(Count))

                Count += 1
                .Out(5) = Val(sVariables(Count))

                Count += 1
                .NewOut = Val(sVariables(Count))

                Count += 1
                .ForwardBatter = (Val(sVariables(Count)) = 1)

                Count += 1
                .BFPBatter = (Val(sVariables(Count)) = 1)

                Count += 1
                .Bunt = (Val(sVariables(Count)) = 1)

                Count += 1
                .BuntRunnerAdvance = (Val(sVariables(Count)) = 1)

                Count += 1
                .NOOuts = Val(sVariables(Count))

                Count += 1
                ' Scoring is trimmed text at position 73, so padding written around it is dropped.
                .Scoring = Trim(sVariables(Count))

                Count += 1
                ' FielderID takes positions 74 to 79 and FielderID_Box takes 80 to 85.
                .FielderID(0) = Val(sVariables(Count))

                Count += 1
                .FielderID(1) = Val(sVariables(Count))

                Count += 1
                .FielderID(2) = Val(sVariables(Count))

                Count += 1
                .FielderID(3) = Val(sVariables(Count))

                Count += 1
                .FielderID(4) = Val(sVariables(Count))

                Count += 1
                .FielderID(5) = Val(sVariables(Count))

                Count += 1
                .FielderID_Box(0) = Val(sVariables(Count))

                Count += 1
                .FielderID_Box(1) = Val(sVariables(Count))

                Count += 1
                .FielderID_Box(2) = Val(sVariables(Count))

                Count += 1
                .FielderID_Box(3) = Val(sVariables(Count))

                Count += 1
                .FielderID_Box(4) = Val(sVariables(Count))

                Count += 1
                .FielderID_Box(5) = Val(sVariables(Count))

                Count += 1
                ' Subs(0) and Subs(1) keep the raw text at positions 86 and 87.
                .Subs(0) = sVariables(Count)

                Count += 1
                .Subs(1) = sVariables(Count)

                Count += 1
                .sH = (Val(sVariables(Count)) = 1)

                Count += 1
                .sF = (Val(sVariables(Count)) = 1)

                Count += 1
                .Steal = (Val(sVariables(Count)) = 1)

                Count += 1
                .HR = (Val(sVariables(Count)) = 1)

                Count += 1
                ' Column through NORuns take positions 92 to 100 as numbers, with Last2Balls at 98
                ' read as a flag.
                .Column = Val(sVariables(Count))

                Count += 1
                .PitchResult = Val(sVariables(Count))

                Count += 1
                .BatH = Val(sVariables(Count))

                Count += 1
                .PitchH = Val(sVariables(Count))

                Count += 1
                .Missed = Val(sVariables(Count))

                Count += 1
                .RPR = Val(sVariables(Count))

                Count += 1
                .Last2Balls = (Val(sVariables(Count)) = 1)

                Count += 1
                .BatterUp = Val(sVariables(Count))

                Count += 1
                .NORuns = Val(sVariables(Count))

                'Start the array

                Count += 1
                ' Ejected fills positions 101 to 118 with the first index changing fastest:
                ' Ejected(0..8, 0), then Ejected(0..8, 1).
                .Ejected(0, 0) = Val(sVariables(Count))

                Count += 1
                .Ejected(1, 0) = Val(sVariables(Count))

                Count += 1
                .Ejected(2, 0) = Val(sVariables(Count))

                Count += 1
                .Ejected(3, 0) = Val(sVariables(Count))

                Count += 1
                .Ejected(4, 0) = Val(sVariables(Count))

                Count += 1
                .Ejected(5, 0) = Val(sVariables(Count))

                Count += 1
                .Ejected(6, 0) = Val(sVariables(Count))

                Count += 1
                .Ejected(7, 0) = Val(sVariables(Count))

                Count += 1
                .Ejected(8, 0) = Val(sVariables(Count))

                Count += 1
                .Ejected(0, 1) = Val(sVariables(Count))

                Count += 1
                .Ejected(1, 1) = Val(sVariables(Count))

                Count += 1
                .Ejected(2, 1) = Val(sVariables(Count))

                Count += 1
                .Ejected(3, 1) = Val(sVariables(Count))

                Count += 1
                .Ejected(4, 1) = Val(sVariables(Count))

                Count += 1
                .Ejected(5, 1) = Val(sVariables(Count))

                Count += 1
                .Ejected(6, 1) = Val(sVariables(Count))

                Count += 1
                .Ejected(7, 1) = Val(sVariables(Count))

                Count += 1
                .Ejected(8, 1) = Val(sVariables(Count))

                Count += 1
                ' RBI, AB and the Cycle flag take the last three positions, 119, 120 and 121.
                .RBI = Val(sVariables(Count))

                Count += 1
                .AB = Val(sVariables(Count))

                Count += 1
                .Cycle = (Val(sVariables(Count)) = 1)

                ' This final increment leaves Count at 122, one past the last field read, and that
                ' position is not read.
                Count += 1

                'If I add, remember to adbust the counts

            End With

            ' Plays are appended in the order their lines appear in the file.
            glGA(glData.RTSGame).PBP.Add(PBP)

        Next bCount

        ' The game is saved only after every line has parsed. The reader is still open at this
        ' point and is closed afterwards.
        Save_GA_New(False)

        'Close both rs
        r.Close()
        ' Closing the StreamReader already closes the FileStream beneath it. Calling Close again
        ' here, and Dispose in Finally, has no further effect on a closed FileStream.
        fs.Close()

        'Release the rs
        r.Dispose()
        Finally
            ' Runs whether the block above finished or threw, so the file handle is released on
            ' both paths.
            fs.Dispose()
        End Try

        ' This point is reached only when the Try block completed without an exception. ReDoRest
        ' runs only when fArchiveGame returns True.
        If Archive_Game.fArchiveGame(False) Then
            ReDoRest()
        End If


    End Sub

End Module
