''' <summary>
''' Reads and writes one game's full box score as a plain-text file with one value per line, and
''' converts old-format box scores into this format. Save_GA_New writes the game held in
''' glGA(glData.RTSGame), and Load_GA_New reads a file back into glGA(RTS). Load_GA_New reads every
''' field in exactly the order Save_GA_New writes it, with no tags or separators, so the two methods
''' must always be changed together. ConvertV4_Boxscores uses the old loader for each scheduled
''' game, saves the game through Save_GA_New, then deletes the matching old .box file.
''' </summary>
Module File_BoxScores
    Public Sub ConvertV4_Boxscores()
        Dim FN As String
        ' Schedule index 0 is never visited; the loop runs from 1 to the last index. A game is
        ' saved and its old file deleted only when fLoad_GAOld reports success, so schedule
        ' entries with no loadable old file are skipped.
        For i = 1 To glScheduleDB.Count - 1
            If fLoad_GAOld(i, 0, True) Then
                ' Save_GA_New writes whatever game sits at glGA(glData.RTSGame), so the old load
                ' must have put this game in that slot before this call.
                Save_GA_New()
                ' The name is built the same way as in Save_GA_New, but here it gets a .box
                ' extension. Because of that, the old file deleted below is the one with the same
                ' year, game id, team names and scores as the file just written.
                FN = glYear & Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4)
                FN = FN & "-" & Trim(glTeamsDB(glGA(glData.RTSGame).Team(0).id).Name) & " " & Format(glGA(glData.RTSGame).Team(0).Score, "")
                FN = FN & " " & Trim(glTeamsDB(glGA(glData.RTSGame).Team(1).id).Name) & " " & Format(glGA(glData.RTSGame).Team(1).Score, "")
                ' The old file is removed only after the new .bo4 file has been written, so a
                ' failure in Save_GA_New leaves the old file in place.
                KillFile(glUserPath & "\Seasons\" & glYear & "\Boxscores\" & FN & ".box")
            End If
        Next

    End Sub
    ''' <summary>
    ''' With Import set, the file goes to the season's Import folder instead of Boxscores; the name
    ''' and contents are the same either way. Every array, list and nested object must already be
    ''' populated, because each member is written without any checks.
    ''' </summary>
    Public Sub Save_GA_New(Optional Import As Boolean = False)
        Dim thefile As String
        Dim FS As System.IO.FileStream
        Dim R As System.IO.StreamWriter
        Dim i As Integer

        ' The name starts with the year and then the game id, zero-padded to four digits. For
        ' example, glYear 1985 and id 37 give "19850037", because Right("0000" & "37", 4) is
        ' "0037". An id of 12345 would keep only its last four digits, "2345".
        thefile = glYear & Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4)
        ' After a dash come the trimmed name and score of team 0, then the same for team 1, each
        ' separated by a space. For example: "19850037-Hawks 5 Owls 3". The score is part of the
        ' name, so saving the same game with a different score produces a different file name.
        thefile = thefile & "-" & Trim(glTeamsDB(glGA(glData.RTSGame).Team(0).id).Name) & " " & Format(glGA(glData.RTSGame).Team(0).Score, "")
        thefile = thefile & " " & Trim(glTeamsDB(glGA(glData.RTSGame).Team(1).id).Name) & " " & Format(glGA(glData.RTSGame).Team(1).Score, "")

        If Import = True Then
            thefile = glUserPath & "\Seasons\" & glYear & "\Import\" & thefile & ".bo4"
        Else
            thefile = glUserPath & "\Seasons\" & glYear & "\Boxscores\" & thefile & ".bo4"
        End If

        ' Any existing file at the exact computed path is deleted before it is recreated.
        KillFile(thefile)

        ' FileShare.None means no other handle can open the file while it is being written.
        ' FileMode.Create would also truncate an existing file.
        FS = New System.IO.FileStream(thefile, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.None)
        R = New System.IO.StreamWriter(FS)

        ' From here on, the order of WriteLine calls defines the file format. Load_GA_New reads
        ' positionally, so inserting, removing or reordering a line here without the matching
        ' change there shifts every later value into the wrong field.
        With glGA(glData.RTSGame)

            ' Boolean members such as Over are written as "True" or "False" by WriteLine, and
            ' Load_GA_New turns them back into Booleans by comparing each line with "True".
            R.WriteLine(.Park_ID)
            R.WriteLine(.id)
            R.WriteLine(.inn_2020)
            R.WriteLine(.Over)
            R.WriteLine(.ScoreX)
            R.WriteLine(.Scored)
            R.WriteLine(.Called)
            R.WriteLine(.DH)
            R.WriteLine(.Cycle)

            ' Team 0 is written completely, including its lists and stats, before team 1.
            ' Load_GA_New fills .Team(0) and .Team(1) in that same order.
            For t = 0 To 1
                With .Team(t)
                    R.WriteLine(.id)
                    R.WriteLine(.wp)
                    R.WriteLine(.LP)
                    R.WriteLine(.sP)
                    R.WriteLine(.Score)
                    R.WriteLine(.Hits)
                    R.WriteLine(.Errors)
                    R.WriteLine(.LOB)

                    R.WriteLine(.DP)
                    R.WriteLine(.BoxOrder)
                    R.WriteLine(.Wins)
                    R.WriteLine(.Losses)
                    R.WriteLine(.Streak)
                    R.WriteLine(.DivPos)
                    R.WriteLine(.DH)

                    ' The number written is Count - 1 and the loop starts at 1, so slot 0 of
                    ' InnScore is never stored. For example, a list of 10 (placeholder plus 9
                    ' innings) writes "9" and then 9 values. Load_GA_New rebuilds slot 0 as an
                    ' empty placeholder.
                    R.WriteLine(.InnScore.Count - 1)
                    For i = 1 To .InnScore.Count - 1
                        R.WriteLine(.InnScore(i))
                    Next

                    ' Pitcher roster ids use the same scheme as InnScore: the count excludes slot
                    ' 0, and only slots 1 and up are written.
                    R.WriteLine(.PitchRosterID.Count - 1)
                    For i = 1 To .PitchRosterID.Count - 1
                        R.WriteLine(.PitchRosterID(i))
                    Next

                    ' Batter roster ids also skip slot 0. Load_GA_New re-adds a placeholder at
                    ' index 0 before reading them back.
                    R.WriteLine(.BatRosterID.Count - 1)
                    For i = 1 To .BatRosterID.Count - 1
                        R.WriteLine(.BatRosterID(i))
                    Next
                    ' Unlike the 1-based lists above, BatStats is written from index 0. The
                    ' written value is still Count - 1, so it is the last index, not the number of
                    ' entries. Three batters write "2" and then three records; an empty list
                    ' writes "-1" and no records. Load_GA_New loops 0 To that value to match.
                    R.WriteLine(.BatStats.Count - 1)
                    For b = 0 To .BatStats.Count - 1
                        With .BatStats(b)
                            R.WriteLine(.id)
                            ' Each batting counter is stored once for each of three indices, and
                            ' index i is the inner loop. So the order is AB(0), Runs(0), the five
                            ' Hits(·,0) values and so on, then all of index 1, then index 2. That
                            ' gives 51 lines.
                            For i = 0 To 2
                                R.WriteLine(.AB(i))
                                R.WriteLine(.Runs(i))
                                R.WriteLine(.Hits(0, i))
                                R.WriteLine(.Hits(1, i))
                                R.WriteLine(.Hits(2, i))
                                R.WriteLine(.Hits(3, i))
                                R.WriteLine(.Hits(4, i))
                                R.WriteLine(.RBI(i))
                                R.WriteLine(.BB(i))
                                R.WriteLine(.IBB(i))
                                R.WriteLine(.k(i))
                                R.WriteLine(.HBP(i))
                                R.WriteLine(.sH(i))
                                R.WriteLine(.sF(i))
                                R.WriteLine(.GDP(i))
                                R.WriteLine(.sB(i))
                                R.WriteLine(.CS(i))
                            Next
                            R.WriteLine(.CountAB)
                            R.WriteLine(.Missed)
                            R.WriteLine(.AVG)
                            R.WriteLine(.OBP)
                            R.WriteLine(.SLG)
                            R.WriteLine(.Cum_2B)
                            R.WriteLine(.Cum_3B)
                            R.WriteLine(.Cum_HR)
                            R.WriteLine(.Cum_RBI)
                            R.WriteLine(.Cum_SB)
                            R.WriteLine(.Cum_CS)
                            R.WriteLine(.Cum_Runs)
                            R.WriteLine(.Injured)
                            R.WriteLine(.Ejected)
                            R.WriteLine(.MVP)
                            R.WriteLine(.Track_PO)
                            ' Stat_Tracking is written as exactly 19 values, indices 0 to 18, and
                            ' Load_GA_New reads the same 19.
                            For i = 0 To 18
                                R.WriteLine(.Stat_Tracking(i))
                            Next

                        End With

                        ' The fielding record is written right after its batter's batting record,
                        ' inside the same loop pass, so each batter occupies one contiguous block.
                        ' By count that is 87 batting lines plus 92 fielding lines, 179 lines per
                        ' batter.
                        With .BatStats(b).Field
                            R.WriteLine(.POS)
                            R.WriteLine(.PB)
                            R.WriteLine(.OrigPos)
                            R.WriteLine(.sB)
                            R.WriteLine(.CS)
                            R.WriteLine(.PO)
                            ' Ten per-position slots, 0 to 9, are written with the eight counters
                            ' of a slot kept together, 80 lines in all.
                            For p = 0 To 9
                                R.WriteLine(.G(p))
                                R.WriteLine(.Start(p))
                                R.WriteLine(.Played(p))
                                R.WriteLine(.PutOut(p))
                                R.WriteLine(.Assist(p))
                                R.WriteLine(.FError(p))
                                R.WriteLine(.DP(p))
                                R.WriteLine(.TP(p))
                            Next
                            ' Six PosString entries follow the position counters. Load_GA_New
                            ' reads them back through Val.
                            For p = 0 To 5
                                R.WriteLine(.PosString(p))
                            Next

                        End With
                    Next

                    ' Pitcher records follow every batter record of the same team. The count line
                    ' uses the same last-index convention as BatStats, so "-1" means no pitchers.
                    R.WriteLine(.PitchStats.Count - 1)
                    For b = 0 To .PitchStats.Count - 1
                        With .PitchStats(b)
                            R.WriteLine(.id)
                            ' The eighteen per-index counters are written together for index 0,
                            ' then 1, then 2, giving 54 lines before the single-valued members.
                            For p = 0 To 2 'AB,PA,TBF
                                R.WriteLine(.sH(p))
                                R.WriteLine(.sF(p))
                                R.WriteLine(.IP(p))
                                R.WriteLine(.Hits(0, p))
                                R.WriteLine(.Hits(1, p))
                                R.WriteLine(.Hits(2, p))
                                R.WriteLine(.Hits(3, p))
                                R.WriteLine(.Hits(4, p))
                                R.WriteLine(.Balk(p))
                                R.WriteLine(.BF(p))
                                R.WriteLine(.r(p))
                                R.WriteLine(.eR(p))
                                R.WriteLine(.BB(p))
                                R.WriteLine(.IBB(p))
                                R.WriteLine(.k(p))
                                R.WriteLine(.wp(p))
                                R.WriteLine(.HBP(p))
                                R.WriteLine(.DP(p))
                            Next
                            ' From here to BFCheckPassed, every member is a single line.
                            ' Load_GA_New reads the win/save/lose values and other numbers with
                            ' Val, and flags such as Tired and Left by comparing with "True", so
                            ' each member must keep its type on both sides.
                            R.WriteLine(.win)
                            R.WriteLine(.Save)
                            R.WriteLine(.Lose)
                            R.WriteLine(.Tired)
                            R.WriteLine(.Left)
                            R.WriteLine(.Save3)
                            R.WriteLine(.SaveTR)
                            R.WriteLine(.Cum_Balk)
                            R.WriteLine(.Cum_WP)
                            R.WriteLine(.Cum_IBB)
                            R.WriteLine(.Cum_HBP)
                            R.WriteLine(.Injured)
                            R.WriteLine(.ForcedB)
                            R.WriteLine(.AddBF)
                            R.WriteLine(.Ejected)
                            R.WriteLine(.SSZ)
                            R.WriteLine(.AutoStrike)
                            R.WriteLine(.LossOfCommand)
                            R.WriteLine(.BFOnB)
                            R.WriteLine(.BFOnB_T)
                            R.WriteLine(.BFBoost)
                            R.WriteLine(.BFBoostCheck)
                            R.WriteLine(.EHCheck)
                            R.WriteLine(.EHBaserunners)
                            R.WriteLine(.TempB)
                            R.WriteLine(.ERA)
                            R.WriteLine(.FailedEH)

                            R.WriteLine(.BFBoostNo)
                            R.WriteLine(.TempRoll)
                            R.WriteLine(.PHFor)

                            R.WriteLine(.MVP)
                            R.WriteLine(.Track_BS)
                            R.WriteLine(.Track_Hold)
                            R.WriteLine(.Track_BAA)
                            R.WriteLine(.Track_ABA)

                            R.WriteLine(.Track_HA)
                            R.WriteLine(.Track_QS)
                            R.WriteLine(.Track_IBB)
                            R.WriteLine(.Track_HBP)
                            R.WriteLine(.Track_WP)
                            R.WriteLine(.Track_Balk)
                            R.WriteLine(.Track_BS_Cum)
                            R.WriteLine(.Track_Hold_Cum)
                            R.WriteLine(.Track_18)
                            R.WriteLine(.Track_SaveSit)
                            R.WriteLine(.Track_SmallStrikeZone)
                            R.WriteLine(.Track_W)
                            R.WriteLine(.Track_L)
                            R.WriteLine(.Track_K)

                            R.WriteLine(.EH_Stat)
                            R.WriteLine(.RunOnB)
                            R.WriteLine(.HitONB)
                            R.WriteLine(.Missed)
                            R.WriteLine(.BFCheckPassed)

                        End With
                    Next

                End With

            Next

            ' The play-by-play list is written after both teams and uses the 1-based scheme: its
            ' count excludes slot 0, and entry 0 is never stored.
            R.WriteLine(.PBP.Count - 1)
            For i = 1 To .PBP.Count - 1
                With .PBP(i)
                    ' Each play is a fixed block of 129 lines. That is 41 single members, 4 × 6
                    ' base values, 6 × 7 fielder values, two score/sub pairs and a 9 × 2 ejection
                    ' table.
                    R.WriteLine(.OnB)
                    R.WriteLine(.NoSteal)
                    R.WriteLine(.Foul)
                    R.WriteLine(.IBB)
                    R.WriteLine(.LOB)
                    R.WriteLine(.POS)
                    R.WriteLine(.NextColumn)
                    R.WriteLine(.ThrowError)
                    R.WriteLine(.StealBox)
                    R.WriteLine(.CaughtStealBox)
                    R.WriteLine(.Catcher)
                    R.WriteLine(.BatTeam)
                    R.WriteLine(.Batter)
                    R.WriteLine(.Pitcher)
                    R.WriteLine(.Inns)
                    R.WriteLine(.Outs)
                    R.WriteLine(.Result)
                    R.WriteLine(.ErrorFielder)
                    R.WriteLine(.NewOut)
                    R.WriteLine(.ForwardBatter)
                    R.WriteLine(.BFPBatter)
                    R.WriteLine(.Bunt)
                    R.WriteLine(.BuntRunnerAdvance)
                    R.WriteLine(.NOOuts)
                    R.WriteLine(.Scoring)
                    R.WriteLine(.sH)
                    R.WriteLine(.sF)
                    R.WriteLine(.Steal)
                    R.WriteLine(.HR)
                    R.WriteLine(.Column)
                    R.WriteLine(.PitchResult)
                    R.WriteLine(.BatH)
                    R.WriteLine(.PitchH)
                    R.WriteLine(.Missed)
                    R.WriteLine(.RPR)
                    R.WriteLine(.Last2Balls)
                    R.WriteLine(.BatterUp)
                    R.WriteLine(.NORuns)
                    R.WriteLine(.RBI)
                    R.WriteLine(.AB)
                    R.WriteLine(.Cycle)
                    ' For each of the four base indices, six values are written together, so they
                    ' interleave rather than appearing array by array.
                    For j = 0 To 3
                        R.WriteLine(.ThrowBaseResult(j))
                        R.WriteLine(.ThrowBase(j))
                        R.WriteLine(.BaseResult(j))
                        R.WriteLine(.BaseAnimResult(j))
                        R.WriteLine(.BaseSteal(j))
                        R.WriteLine(.Base(j))
                    Next
                    ' Six fielder slots follow, seven values per slot, in the same interleaved
                    ' layout.
                    For j = 0 To 5
                        R.WriteLine(.ThrowErrorFielder(j))
                        R.WriteLine(.ThrowErrorFielderID(j))
                        R.WriteLine(.ThrowErrorFielderID_Box(j))
                        R.WriteLine(.Fielder(j))
                        R.WriteLine(.Out(j))
                        R.WriteLine(.FielderID(j))
                        R.WriteLine(.FielderID_Box(j))
                    Next
                    ' The two sides' Score and Subs values alternate: side 0's pair first, then
                    ' side 1's.
                    R.WriteLine(.Score(0))
                    R.WriteLine(.Subs(0))
                    R.WriteLine(.Score(1))
                    R.WriteLine(.Subs(1))
                    ' The Ejected table is written row by row, nine rows with column 0 before
                    ' column 1 in each.
                    For j = 0 To 8
                        R.WriteLine(.Ejected(j, 0))
                        R.WriteLine(.Ejected(j, 1))
                    Next

                End With
            Next


        End With

        ' The StreamWriter is closed first so its buffered text is flushed into FS. Closing FS
        ' first could lose the tail of the file.
        R.Close()
        FS.Close()

    End Sub
    ''' <summary>
    ''' Fills glGA(RTS) from a file written by Save_GA_New, replacing every list and stats entry it
    ''' holds. FN must be a full path; FileMode.Open requires the file to exist. The
    ''' trailing-pitcher check at the end runs only after the file has been closed.
    ''' </summary>
    Public Sub Load_GA_New(ByVal FN As String, ByVal RTS As Integer)
        Dim i As Integer
        Dim FS As System.IO.FileStream
        Dim R As System.IO.StreamReader
        ' FileShare.None keeps other handles from opening the file while it is being read.
        FS = New System.IO.FileStream(FN, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.None)
        R = New System.IO.StreamReader(FS)

        With glGA(RTS)

            ' Numeric fields go through Val, which parses leading digits with a period as the
            ' decimal point and yields 0 for a line that does not start with a number. A shifted
            ' line therefore usually loads as a silent zero rather than raising an error.
            .Park_ID = Val(R.ReadLine)
            .id = Val(R.ReadLine)
            .inn_2020 = Val(R.ReadLine)
            ' Booleans become True only when the line is exactly "True". Any other text, including
            ' a missing line, gives False.
            .Over = (R.ReadLine = "True")
            ' ScoreX, Cycle, BoxOrder, StealBox, CaughtStealBox, Scoring and Subs are assigned the
            ' raw line text with no conversion.
            .ScoreX = R.ReadLine
            .Scored = Val(R.ReadLine)
            .Called = Val(R.ReadLine)
            .DH = Val(R.ReadLine)

            .Cycle = R.ReadLine
            For t = 0 To 1
                With .Team(t)
                    .id = Val(R.ReadLine)
                    .wp = Val(R.ReadLine)
                    .LP = Val(R.ReadLine)
                    .sP = Val(R.ReadLine)
                    .Score = Val(R.ReadLine)
                    .Hits = Val(R.ReadLine)
                    .Errors = Val(R.ReadLine)
                    .LOB = Val(R.ReadLine)

                    .DP = Val(R.ReadLine)
                    .BoxOrder = R.ReadLine
                    .Wins = Val(R.ReadLine)
                    .Losses = Val(R.ReadLine)
                    .Streak = Val(R.ReadLine)
                    .DivPos = Val(R.ReadLine)
                    .DH = Val(R.ReadLine)

                    ' The same counter is reused for every list count read in this team block.
                    Dim tempcount As Integer

                    tempcount = Val(R.ReadLine)
                    ' Clearing and then adding one empty entry rebuilds the unsaved slot 0, so the
                    ' values read land at indices 1 through tempcount. For example, a count of 9
                    ' gives a list of 10.
                    .InnScore.Clear()
                    .InnScore.Add(New Integer)
                    ' Each value is added as a new slot first and then assigned, so index i exists
                    ' when it is written.
                    For i = 1 To tempcount
                        .InnScore.Add(New Integer)
                        .InnScore(i) = Val(R.ReadLine)
                    Next

                    tempcount = Val(R.ReadLine)
                    .PitchRosterID.Clear()
                    .PitchRosterID.Add(New Integer)
                    For i = 1 To tempcount
                        .PitchRosterID.Add(New Integer)
                        .PitchRosterID(i) = Val(R.ReadLine)
                    Next

                    tempcount = Val(R.ReadLine)
                    .BatRosterID.Clear()
                    .BatRosterID.Add(New Integer)
                    For i = 1 To tempcount
                        .BatRosterID.Add(New Integer)
                        .BatRosterID(i) = Val(R.ReadLine)
                    Next

                    tempcount = Val(R.ReadLine)


                    .BatStats.Clear()
                    ' The saved value is the last index, so the loop runs 0 To tempcount
                    ' inclusive. "2" yields three batters, and "-1" yields none.
                    For b = 0 To tempcount
                        .BatStats.Add(New c_BatStats)
                        With .BatStats(b)
                            ' A new c_FieldStats is attached to each batter before reading,
                            ' because the fielding block below writes into .Field.
                            .Field = New c_FieldStats
                            .id = Val(R.ReadLine)
                            For i = 0 To 2
                                .AB(i) = Val(R.ReadLine)
                                .Runs(i) = Val(R.ReadLine)
                                .Hits(0, i) = Val(R.ReadLine)
                                .Hits(1, i) = Val(R.ReadLine)
                                .Hits(2, i) = Val(R.ReadLine)
                                .Hits(3, i) = Val(R.ReadLine)
                                .Hits(4, i) = Val(R.ReadLine)
                                .RBI(i) = Val(R.ReadLine)
                                .BB(i) = Val(R.ReadLine)
                                .IBB(i) = Val(R.ReadLine)
                                .k(i) = Val(R.ReadLine)
                                .HBP(i) = Val(R.ReadLine)
                                .sH(i) = Val(R.ReadLine)
                                .sF(i) = Val(R.ReadLine)
                                .GDP(i) = Val(R.ReadLine)
                                .sB(i) = Val(R.ReadLine)
                                .CS(i) = Val(R.ReadLine)
                            Next
                            .CountAB = Val(R.ReadLine)
                            .Missed = Val(R.ReadLine)
                            .AVG = Val(R.ReadLine)
                            .OBP = Val(R.ReadLine)
                            .SLG = Val(R.ReadLine)
                            .Cum_2B = Val(R.ReadLine)
                            .Cum_3B = Val(R.ReadLine)
                            .Cum_HR = Val(R.ReadLine)
                            .Cum_RBI = Val(R.ReadLine)
                            .Cum_SB = Val(R.ReadLine)
                            .Cum_CS = Val(R.ReadLine)
                            .Cum_Runs = Val(R.ReadLine)
                            .Injured = (R.ReadLine = "True")
                            .Ejected = (R.ReadLine = "True")
                            .MVP = Val(R.ReadLine)
                            .Track_PO = Val(R.ReadLine)

                            ' Exactly 19 tracking values are read, matching the 0 to 18 loop in
                            ' Save_GA_New.
                            For i = 0 To 18
                                .Stat_Tracking(i) = Val(R.ReadLine)
                            Next
                        End With

                        ' The fielding block is read right after its batter's batting block,
                        ' matching the contiguous per-batter layout of the file.
                        With .BatStats(b).Field
                            .POS = Val(R.ReadLine)
                            .PB = Val(R.ReadLine)
                            .OrigPos = Val(R.ReadLine)
                            .sB = Val(R.ReadLine)
                            .CS = Val(R.ReadLine)
                            .PO = Val(R.ReadLine)
                            For p = 0 To 9
                                .G(p) = Val(R.ReadLine)
                                .Start(p) = Val(R.ReadLine)
                                .Played(p) = Val(R.ReadLine)
                                .PutOut(p) = Val(R.ReadLine)
                                .Assist(p) = Val(R.ReadLine)
                                .FError(p) = Val(R.ReadLine)
                                .DP(p) = Val(R.ReadLine)
                                .TP(p) = Val(R.ReadLine)
                            Next
                            For p = 0 To 5
                                .PosString(p) = Val(R.ReadLine)
                            Next
                        End With
                    Next

                    tempcount = Val(R.ReadLine)
                    .PitchStats.Clear()
                    ' Pitcher records use the same inclusive last-index loop as batters.
                    For b = 0 To tempcount
                        .PitchStats.Add(New c_PitchStats)
                        With .PitchStats(b)
                            .id = Val(R.ReadLine)
                            ' Values are read index by index, all eighteen counters for index 0
                            ' before index 1, mirroring the write order.
                            For p = 0 To 2 'AB,PA,TBF
                                .sH(p) = Val(R.ReadLine)
                                .sF(p) = Val(R.ReadLine)
                                .IP(p) = Val(R.ReadLine)
                                .Hits(0, p) = Val(R.ReadLine)
                                .Hits(1, p) = Val(R.ReadLine)
                                .Hits(2, p) = Val(R.ReadLine)
                                .Hits(3, p) = Val(R.ReadLine)
                                .Hits(4, p) = Val(R.ReadLine)
                                .Balk(p) = Val(R.ReadLine)
                                .BF(p) = Val(R.ReadLine)
                                .r(p) = Val(R.ReadLine)
                                .eR(p) = Val(R.ReadLine)
                                .BB(p) = Val(R.ReadLine)
                                .IBB(p) = Val(R.ReadLine)
                                .k(p) = Val(R.ReadLine)
                                .wp(p) = Val(R.ReadLine)
                                .HBP(p) = Val(R.ReadLine)
                                .DP(p) = Val(R.ReadLine)
                            Next
                            .win = Val(R.ReadLine)
                            .Save = Val(R.ReadLine)
                            .Lose = Val(R.ReadLine)
                            .Tired = (R.ReadLine = "True")
                            .Left = (R.ReadLine = "True")
                            .Save3 = (R.ReadLine = "True")
                            .SaveTR = (R.ReadLine = "True")
                            .Cum_Balk = Val(R.ReadLine)
                            .Cum_WP = Val(R.ReadLine)
                            .Cum_IBB = Val(R.ReadLine)
                            .Cum_HBP = Val(R.ReadLine)
                            .Injured = (R.ReadLine = "True")
                            .ForcedB = Val(R.ReadLine)

                            .AddBF = Val(R.ReadLine)
                            .Ejected = (R.ReadLine = "True")

                            .SSZ = (R.ReadLine = "True")
                            .AutoStrike = Val(R.ReadLine)
                            .LossOfCommand = (R.ReadLine = "True")
                            .BFOnB = Val(R.ReadLine)
                            .BFOnB_T = Val(R.ReadLine)


                            .BFBoost = (R.ReadLine = "True")
                            .BFBoostCheck = (R.ReadLine = "True")
                            .EHCheck = (R.ReadLine = "True")
                            .EHBaserunners = Val(R.ReadLine)
                            .TempB = (R.ReadLine = "True")
                            .ERA = Val(R.ReadLine)

                            .FailedEH = (R.ReadLine = "True")

                            .BFBoostNo = Val(R.ReadLine)
                            .TempRoll = (R.ReadLine = "True")
                            .PHFor = (R.ReadLine = "True")
                            .MVP = Val(R.ReadLine)

                            .Track_BS = Val(R.ReadLine)
                            .Track_Hold = Val(R.ReadLine)
                            .Track_BAA = Val(R.ReadLine)
                            .Track_ABA = Val(R.ReadLine)
                            .Track_HA = Val(R.ReadLine)
                            .Track_QS = Val(R.ReadLine)
                            .Track_IBB = Val(R.ReadLine)
                            .Track_HBP = Val(R.ReadLine)
                            .Track_WP = Val(R.ReadLine)
                            .Track_Balk = Val(R.ReadLine)
                            .Track_BS_Cum = Val(R.ReadLine)
                            .Track_Hold_Cum = Val(R.ReadLine)
                            .Track_18 = Val(R.ReadLine)
                            .Track_SaveSit = Val(R.ReadLine)
                            .Track_SmallStrikeZone = Val(R.ReadLine)
                            .Track_W = Val(R.ReadLine)
                            .Track_L = Val(R.ReadLine)
                            .Track_K = Val(R.ReadLine)

                            .EH_Stat = (R.ReadLine = "True")
                            .RunOnB = Val(R.ReadLine)
                            .HitONB = Val(R.ReadLine)
                            .Missed = Val(R.ReadLine)
                            .BFCheckPassed = R.ReadLine = "True"

                        End With
                    Next
                End With
            Next

            ' Play-by-play comes after both teams. A new empty c_PBP is put at index 0 as the
            ' placeholder, and the stored plays fill indices 1 through TempCnt.
            Dim TempCnt As Integer = Val(R.ReadLine())
            .PBP.Clear()
            .PBP.Add(New c_PBP)
            For i = 1 To TempCnt
                .PBP.Add(New c_PBP)
                With .PBP(i)
                    .OnB = R.ReadLine() = "True"
                    .NoSteal = Val(R.ReadLine())
                    .Foul = Val(R.ReadLine())
                    .IBB = R.ReadLine = "True"
                    .LOB = Val(R.ReadLine())
                    .POS = Val(R.ReadLine())
                    .NextColumn = R.ReadLine = "True"
                    .ThrowError = R.ReadLine = "True"
                    .StealBox = R.ReadLine
                    .CaughtStealBox = R.ReadLine
                    .Catcher = Val(R.ReadLine())
                    .BatTeam = Val(R.ReadLine())
                    .Batter = Val(R.ReadLine())
                    .Pitcher = Val(R.ReadLine())
                    .Inns = Val(R.ReadLine())
                    .Outs = Val(R.ReadLine())
                    .Result = Val(R.ReadLine())
                    .ErrorFielder = Val(R.ReadLine())
                    .NewOut = Val(R.ReadLine())
                    .ForwardBatter = R.ReadLine = "True"
                    .BFPBatter = R.ReadLine = "True"
                    .Bunt = R.ReadLine = "True"
                    .BuntRunnerAdvance = R.ReadLine = "True"
                    .NOOuts = Val(R.ReadLine())
                    .Scoring = R.ReadLine
                    .sH = R.ReadLine = "True"
                    .sF = R.ReadLine = "True"
                    .Steal = R.ReadLine = "True"
                    .HR = R.ReadLine = "True"
                    .Column = Val(R.ReadLine())
                    .PitchResult = Val(R.ReadLine())
                    .BatH = Val(R.ReadLine())
                    .PitchH = Val(R.ReadLine())
                    .Missed = Val(R.ReadLine())
                    .RPR = Val(R.ReadLine())
                    .Last2Balls = R.ReadLine() = "True"
                    .BatterUp = Val(R.ReadLine())
                    .NORuns = Val(R.ReadLine())
                    .RBI = Val(R.ReadLine())
                    .AB = Val(R.ReadLine())
                    .Cycle = R.ReadLine() = "True"
                    ' Reads the four interleaved base groups of six values each, in the order they
                    ' were written.
                    For j = 0 To 3
                        .ThrowBaseResult(j) = Val(R.ReadLine())
                        .ThrowBase(j) = Val(R.ReadLine())
                        .BaseResult(j) = Val(R.ReadLine())
                        .BaseAnimResult(j) = Val(R.ReadLine())
                        .BaseSteal(j) = Val(R.ReadLine())
                        .Base(j) = Val(R.ReadLine())
                    Next
                    For j = 0 To 5
                        .ThrowErrorFielder(j) = Val(R.ReadLine())
                        .ThrowErrorFielderID(j) = Val(R.ReadLine())
                        .ThrowErrorFielderID_Box(j) = Val(R.ReadLine())
                        .Fielder(j) = Val(R.ReadLine())
                        .Out(j) = Val(R.ReadLine())
                        .FielderID(j) = Val(R.ReadLine())
                        .FielderID_Box(j) = Val(R.ReadLine())
                    Next
                    ' Reads side 0's score and subs before side 1's, matching the alternating
                    ' write order.
                    .Score(0) = Val(R.ReadLine())
                    .Subs(0) = R.ReadLine()
                    .Score(1) = Val(R.ReadLine())
                    .Subs(1) = R.ReadLine()
                    For j = 0 To 8
                        .Ejected(j, 0) = Val(R.ReadLine())
                        .Ejected(j, 1) = Val(R.ReadLine())
                    Next

                End With
            Next
        End With


        ' The reader is closed before the stream, and both are closed before glGA is adjusted, so
        ' the file is released even though the trim below does not use it.
        R.Close()
        FS.Close()
        With glGA(RTS)
            For t = 0 To 1
                With .Team(t)
                    ' After loading, each team's last pitcher entry is checked. If its id is 0,
                    ' that entry is removed along with the last pitcher roster id, so a trailing
                    ' empty pitcher record and its roster slot do not stay in the loaded game.
                    If .PitchStats(.PitchStats.Count - 1).id = 0 Then
                        .PitchStats.RemoveAt(.PitchStats.Count - 1)
                        .PitchRosterID.RemoveAt(.PitchRosterID.Count - 1)
                    End If
                End With
            Next
        End With
    End Sub

End Module
