' Builds a plain-text box score for the current game and writes it to a file under the user's Text
' folder for the season year, optionally followed by a play-by-play log. TextBoxScore opens the
' shared writer, clears a two-column line buffer and calls PrintBoxScoreA_Text, which writes the
' title, venue and linescore straight to the file and then fills the buffer by running
' ShowTeams_Text, ShowBatting_Text and ShowPitchers_Text in that order. Those routines advance one
' row counter per team and hand long stat strings to PrintMe_Text and PrintMe_Text_Sup for
' wrapping; the buffer is then printed with team 0 on the left and team 1 on the right.
' Print_PBPText streams half-inning headers, substitutions and plays directly to the writer,
' keeping its own running score and pitcher trackers in module fields. Every routine writes
' through glWebSR, so each depends on TextBoxScore having opened it and running before it is
' closed.
Option Strict Off
Option Explicit On


Module Print_BoxScore_Text
    Dim mMaxLine As Integer
    Dim mPrint As Boolean
    ''' <summary>
    ''' Side-by-side output buffer: the second index is the team (0 left, 1 right) and rows 1 to 400
    ''' hold that team's lines; ShowTeams_Text restarts the counters at row 1, so row 0 is not
    ''' written.
    ''' </summary>
    Dim mOutPut(400, 1) As String
    ''' <summary>
    ''' Next free row in mOutPut for each team column. It is a Single used directly as an array
    ''' index, and each section routine bumps it before writing; PrintBoxScoreA_Text raises the
    ''' smaller one to the larger between sections so both columns restart on the same row.
    ''' </summary>
    Dim mLine(1) As Single
    ''' <summary>
    ''' Running score per team during the play-by-play, rebuilt from scored runners rather than read
    ''' from the game totals, so half-inning headers show the score as it stood at that point.
    ''' </summary>
    Dim mScore(1) As Integer
    Dim mLines As Integer
    Dim mFont As Integer
    ''' <summary>
    ''' PitchStats index of the pitcher last seen on the mound for each team during the
    ''' play-by-play; 0 means none seen yet, which keeps the first pitcher of each team from
    ''' producing a replacement line.
    ''' </summary>
    Dim mPitcher(1) As Integer
    Dim mPLine As Integer

    ''' <summary>
    ''' Per-half-inning tallies for the play-by-play summary lines; Print_PBPText resets them
    ''' whenever the batting team changes.
    ''' </summary>
    Dim mRuns As Integer
    Dim mHits As Integer
    Dim mErrors As Integer
    Dim mLOB As Integer

    ''' <summary>
    ''' sPBP selects whether the play-by-play log is appended after the box score.
    ''' </summary>
    Public Sub TextBoxScore(sPBP As Boolean)
        Dim d As Integer
        ' This local hides the module field of the same name, so the width measured below stays
        ' inside this call.
        Dim mMaxLine As Integer

        CreateDir(glUserPath & "Text")
        CreateDir(glUserPath & "Text\" & glYear)

        ' FileMode.Create replaces any earlier file of the same name, and FileShare.None keeps
        ' other handles off the file while it is written.
        glWebFS = New IO.FileStream(glUserPath & "Text\" & glYear & "\" & fGetHTMLBoxScoreName(0) & ".txt", IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)
        glWebSR = New IO.StreamWriter(glWebFS)

        ' Clearing every row is needed because the buffer is module-level and would otherwise
        ' carry lines from the previous game into the rows printed below.
        For d = 1 To 400
            mOutPut(d, 0) = ""
            mOutPut(d, 1) = ""
        Next d


        TestOutputBoxIssue("Before")
        PrintBoxScoreA_Text()
        TestOutputBoxIssue("After")

        ' The widest left-column line sets where the right column starts: with a widest entry of
        ' 40 characters, a 25-character left line is followed by 40 + 3 - 25 = 18 spaces, so every
        ' right-column entry begins three spaces past the widest left entry.
        mMaxLine = 0
        For d = 1 To 400
            If Len(mOutPut(d, 0)) > mMaxLine Then mMaxLine = Len(mOutPut(d, 0))
        Next d

        For d = 1 To 400
            ' Only rows up to the higher of the two counters are printed, which drops the empty
            ' tail of the 400-row buffer.
            If d <= mLine(0) Or d <= mLine(1) Then
                Call glWebSR.WriteLine(mOutPut(d, 0) & Space(mMaxLine + 3 - Len(mOutPut(d, 0))) & mOutPut(d, 1))
            End If
        Next d

        ' The play-by-play goes after a spacer line and writes straight to the file, not through
        ' the buffer.
        If sPBP = True Then
            Call glWebSR.WriteLine(Space(3))
            Print_PBPText()
        End If

        ' The writer is closed before the stream beneath it so its buffered text reaches the file
        ' first.
        glWebSR.Close()
        glWebFS.Close()
        glWebFS.Dispose()
        glWebSR.Dispose()

    End Sub
    ''' <summary>
    ''' Writes the header and linescore directly, then builds the lineup, batting notes and pitching
    ''' tables into the buffer; the counters are equalised after each section so both team columns
    ''' resume on the same row.
    ''' </summary>
    Public Sub PrintBoxScoreA_Text()
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim g As String
        Dim mMaxLine As Integer
        Dim CurStr As String

        TestOutputBoxIssue("A1")

        ' Title line: team 0 then team 1, each followed by its final score, e.g. "Name0 4 , Name1
        ' 2".
        g = fGetNameT(glGA(glData.RTSGame).Team(0).id, False) & " " & _
          Format(glGA(glData.RTSGame).Team(0).Score) & " , " & _
          fGetNameT(glGA(glData.RTSGame).Team(1).id, False) & " " & _
          Format(glGA(glData.RTSGame).Team(1).Score)

        TestOutputBoxIssue("A2")

        glWebSR.WriteLine(g)

        TestOutputBoxIssue("A3")

        ' The venue defaults to the park on team 1's team record; a positive GamePark on the
        ' schedule entry overrides it.
        g = glParkDB(glTeamsDB(glGA(glData.RTSGame).Team(1).id).Park).PName(0)
        If glScheduleDB(glGA(glData.RTSGame).id).GamePark > 0 Then g = glParkDB(glScheduleDB(glGA(glData.RTSGame).id).GamePark).PName(0)

        TestOutputBoxIssue("A4")

        g = "At " & g

        TestOutputBoxIssue("A5")

        g = g & " on " & fGetDateG(glScheduleDB(glGA(glData.RTSGame).id).Day, glScheduleDB(glGA(glData.RTSGame).id).Month, glScheduleDB(glGA(glData.RTSGame).id).Year)

        TestOutputBoxIssue("A6")

        Call glWebSR.WriteLine(g)
        Call glWebSR.WriteLine(" ")

        TestOutputBoxIssue("1")

        ' The label column of the linescore is three characters wider than the longer team name,
        ' e.g. names of 7 and 10 characters give a width of 13.
        g = fGetNameT(glGA(glData.RTSGame).Team(0).id, False)
        e = Len(g)
        g = fGetNameT(glGA(glData.RTSGame).Team(1).id, False)
        If Len(g) > e Then e = Len(g)
        e = e + 3

        g = Space(e)
        ' Each inning up to inn_2020 gets a three-character right-aligned column.
        For d = 1 To glGA(glData.RTSGame).inn_2020
            g = g & Right("   " & Format(d), 3)
        Next d
        ' The header widths match the value fields below: 6 for R, 3 for H and E, 4 for LOB, 3 for
        ' DP.
        g = g & "     R"
        g = g & "  H"
        g = g & "  E"
        g = g & " LOB"
        g = g & " DP"

        Call glWebSR.WriteLine(g)

        TestOutputBoxIssue("2")

        For f = 0 To 1
            g = fGetNameT(glGA(glData.RTSGame).Team(f).id, False)
            g = g & Space(e - Len(g))
            For d = 1 To glGA(glData.RTSGame).inn_2020
                Dim Score As String
                ' Only the last shown inning can print "x", and only for team 1 when ScoreX is set
                ' and that inning is at least NoInns; with NoInns 9 and ScoreX set, team 1's ninth
                ' (or a later last inning) shows "x" instead of a number.
                If d = glGA(glData.RTSGame).inn_2020 Then
                    If d > glGA(glData.RTSGame).NoInns - 1 And glGA(glData.RTSGame).ScoreX = True And f = 1 Then
                        Score = "x"
                    Else
                        Score = Format(glGA(glData.RTSGame).Team(f).InnScore(d))
                    End If
                Else
                    Score = Format(glGA(glData.RTSGame).Team(f).InnScore(d))
                End If
                g = g & Right("   " & Score, 3)
            Next d

            g = g & Right("      " & Format(glGA(glData.RTSGame).Team(f).Score), 6)
            ' Team hits come from BatStats(0), the same slot ShowTeams_Text prints as the Totals
            ' row.
            g = g & Right("   " & Format(glGA(glData.RTSGame).Team(f).BatStats(0).Hits(0, 0)), 3)
            g = g & Right("   " & Format(glGA(glData.RTSGame).Team(f).Errors), 3)
            g = g & Right("    " & Format(glGA(glData.RTSGame).Team(f).LOB), 4)
            g = g & Right("   " & Format(glGA(glData.RTSGame).Team(f).DP), 3)

            Call glWebSR.WriteLine(g)
        Next f

        TestOutputBoxIssue("3")


        Call glWebSR.WriteLine("   ")

        ' ShowTeams_Text resets both row counters to 1, so the lines written directly above take
        ' no rows in the buffer.
        Call ShowTeams_Text()

        TestOutputBoxIssue("4")


        ' Raising the smaller counter to the larger lines up the next section in both columns.
        If mLine(0) > mLine(1) Then mLine(1) = mLine(0)
        If mLine(1) > mLine(0) Then mLine(0) = mLine(1)

        Call ShowBatting_Text()

        TestOutputBoxIssue("5")

        If mLine(0) > mLine(1) Then mLine(1) = mLine(0)
        If mLine(1) > mLine(0) Then mLine(0) = mLine(1)

        TestOutputBoxIssue("6")
        Call ShowPitchers_Text()

        If mLine(0) > mLine(1) Then mLine(1) = mLine(0)
        If mLine(1) > mLine(0) Then mLine(0) = mLine(1)

    End Sub
    ''' <summary>
    ''' For each team, collects three optional groups of notes, Batting, Fielding and Baserunning,
    ''' as "label : value" strings and lays each through PrintMe_Text into that team's column; a
    ''' stat whose helper returns an empty string is left out.
    ''' </summary>
    Public Sub ShowBatting_Text()
        Dim d As Integer
        Dim h As Integer
        Dim p As Integer
        Dim CurString() As String
        Dim Looper As Boolean

        For p = 0 To 1

            ' One blank row between the lineup table and the notes.
            mLine(p) = mLine(p) + 1.0#

            ' Slots 1 to 13 are used, matching labels at index h - 1 in the label list.
            ReDim CurString(13)

            For h = 1 To 13
                Dim MyStr As String = ""
                Select Case h
                    ' h selects the helper and argument: 1 to 3 pass 2 to 4 to fGetHits, 4 to 7
                    ' pass h to fGetHBP_Bat, and 9 and 10 pass 8 and 9, so each h lines up with
                    ' its label below.
                    Case 1 To 3
                        MyStr = fGetHits(p, h + 1)
                    Case 4 To 7
                        MyStr = fGetHBP_Bat(p, h)
                    Case 8
                        MyStr = fGetTB(p)
                    Case 9 To 10
                        MyStr = fGetHBP_Bat(p, h - 1)
                    Case 11
                        MyStr = fGet2OutRBI(p)
                    Case 12
                        MyStr = Format(glGA(glData.RTSGame).Team(p).LOB)
                    Case 13
                        MyStr = fGetWithRISP(p)
                End Select
                If MyStr <> "" Then
                    ' Labels are split on "*"; h = 11, for instance, takes index 10, "2-Out RBI".
                    Dim StatArray() As String = Split("2B*3B*HR*HBP*SH*SF*IBB*TB*GIDP*RBI*2-Out RBI*Team LOB*With RISP", "*")
                    MyStr = StatArray(h - 1) & " : " & MyStr
                    CurString(h) = MyStr
                    Looper = True
                End If
            Next h

            ' Looper is set by the loop above for any non-empty stat; the header takes a row and
            ' the notes follow it.
            If Looper = True Then
                mOutPut(mLine(p), p) = "Batting"
                mLine(p) = mLine(p) + 1.0#
            End If
            Looper = False
            For h = 1 To 13
                If CurString(h) <> "" Then Call PrintMe_Text(CurString(h), p)
            Next h

            Looper = False
            ' ReDim discards the batting strings and sizes the array for the four fielding slots.
            ReDim CurString(4)

            For h = 1 To 4
                Dim CurDisp As String = ""
                Select Case h
                    Case 1
                        CurDisp = fGetDP(p, 2)
                    Case 2
                        CurDisp = fGetDP(p, 3)
                    Case 3
                        CurDisp = fGetErrors_Box(p)
                    Case 4
                        CurDisp = fGetPB(p)
                End Select
                If CurDisp <> "" Then
                    Dim StatArray() As String = Split("DP*TP*E*PB", "*")
                    CurDisp = StatArray(h - 1) & " : " & CurDisp
                    CurString(h) = CurDisp
                    Looper = True
                End If
            Next h

            ' Fielding and Baserunning each get a blank row before their header, while Batting's
            ' spacing comes from the step at the start of the team's block.
            If Looper = True Then mLine(p) = mLine(p) + 1.0#
            If Looper = True Then
                mOutPut(mLine(p), p) = "Fielding"
                mLine(p) = mLine(p) + 1.0#
                For d = 1 To 4
                    If CurString(d) <> "" Then Call PrintMe_Text(CurString(d), p)
                Next d
            End If

            Looper = False
            ' Only three baserunning slots exist; h = 4 matches no case, so its string stays empty
            ' and the array is never indexed at 4.
            ReDim CurString(3)

            For h = 1 To 4

                Dim CurDisp As String = ""
                Select Case h
                    Case 1
                        CurDisp = fGetStealBox(p, 1)
                    Case 2
                        CurDisp = fGetStealBox(p, 2)
                    Case 3
                        CurDisp = fGetPO(p)
                End Select
                If CurDisp <> "" Then
                    Dim StatArray() As String = Split("SB*CS*PO", "*")
                    CurDisp = StatArray(h - 1) & " : " & CurDisp
                    CurString(h) = CurDisp
                    Looper = True
                End If
            Next h
            If Looper = True Then mLine(p) = mLine(p) + 1.0#
            If Looper = True Then
                mOutPut(mLine(p), p) = "Baserunning"
                mLine(p) = mLine(p) + 1.0#
                For d = 1 To 3
                    If CurString(d) <> "" Then Call PrintMe_Text(CurString(d), p)
                Next d
            End If

        Next p
    End Sub
    ''' <summary>
    ''' Places one note in column sT, wrapping at 60 characters. A string without ";" goes on one
    ''' row, or through PrintMe_Text_Sup if longer than 60. Otherwise the ";"-separated parts are
    ''' packed greedily, each counted with its trailing ";": parts of 30, 25 and 20 characters give
    ''' a first row of the first two (57 characters, ending in ";") and a second row holding the
    ''' third with its final ";" removed.
    ''' </summary>
    Public Sub PrintMe_Text(ByVal sText As String, ByVal sT As Integer)
        Dim StrArray() As String
        Dim CurStr As String
        Dim d As Integer

        StrArray = Split(sText, ";")

        If UBound(StrArray) = 0 Then
            If Len(sText) > 60 Then
                Call PrintMe_Text_Sup(sText, sT)
            Else
                mOutPut(mLine(sT), sT) = sText
                mLine(sT) = mLine(sT) + 1.0#
            End If
        Else
            For d = 0 To UBound(StrArray)
                If Len(CurStr & StrArray(d) & ";") > 60 Then
                    ' A single part too long for any row is handed to PrintMe_Text_Sup for
                    ' splitting on ", ", and packing restarts empty after it.
                    If CurStr = "" Then
                        PrintMe_Text_Sup(StrArray(d), sT)
                    Else
                        mOutPut(mLine(sT), sT) = CurStr
                        mLine(sT) = mLine(sT) + 1.0#
                        CurStr = StrArray(d) & ";"
                    End If
                Else
                    CurStr = CurStr & StrArray(d) & ";"
                End If
            Next d
            ' Only the last row loses its trailing ";"; rows flushed inside the loop keep it.
            If CurStr <> "" Then
                mOutPut(mLine(sT), sT) = Left(CurStr, Len(CurStr) - 1)
                mLine(sT) = mLine(sT) + 1.0#
            End If
        End If

    End Sub
    ''' <summary>
    ''' Wraps a long note on ", " separators into rows of at most 60 characters, counting each part
    ''' with its trailing ", ". OrigLine remembers the starting row so that continuation rows can be
    ''' indented by one space. Example: parts of 35 and 30 characters give a first row of the first
    ''' part followed by ", ", then an indented row holding the second part without the separator.
    ''' </summary>
    Public Sub PrintMe_Text_Sup(ByVal sText As String, ByVal sT As Integer)
        Dim StrArray() As String
        Dim CurStr As String
        Dim d As Integer
        Dim OrigLine As Integer

        OrigLine = CInt(mLine(sT))

        StrArray = Split(sText, ", ")

        ' With no ", " in the text it is written whole on one row, even past 60 characters.
        If UBound(StrArray) = 0 Then
            mOutPut(mLine(sT), sT) = sText
            mLine(sT) = mLine(sT) + 1.0#
        Else
            For d = 0 To UBound(StrArray)
                If Len(CurStr & StrArray(d) & ", ") > 60 Then
                    If mLine(sT) <> OrigLine Then
                        mOutPut(mLine(sT), sT) = " " & CurStr
                    Else
                        mOutPut(mLine(sT), sT) = CurStr
                    End If
                    mLine(sT) = mLine(sT) + 1.0#
                    CurStr = StrArray(d) & ", "
                Else
                    CurStr = CurStr & StrArray(d) & ", "
                End If
            Next d
            If CurStr <> "" Then
                If mLine(sT) <> OrigLine Then
                    mOutPut(mLine(sT), sT) = " " & Left(CurStr, Len(CurStr) - 2)
                Else
                    mOutPut(mLine(sT), sT) = Left(CurStr, Len(CurStr) - 2)
                End If
                mLine(sT) = mLine(sT) + 1.0#
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes each team's pitching table in two passes. The first pass measures the team name and
    ''' every pitcher label, decision tags included, across both teams into pMax so both tables
    ''' share a width; the second writes the header and one row per pitcher plus a Totals row.
    ''' Afterwards the game notes go into column 0.
    ''' </summary>
    Public Sub ShowPitchers_Text()
        Dim PitcherString As String
        Dim p As Integer
        Dim IP As Single
        Dim d As Integer
        Dim pWho As String
        Dim DP As Boolean
        Dim pMax As Integer

        For p = 0 To 1

            pWho = ""
            ' This first-pass step and the one in the second pass each add a row, giving spacing
            ' above the pitching header.
            mLine(p) = mLine(p) + 1.0#

            pWho = fGetNameT(glGA(glData.RTSGame).Team(p).id, False)
            If Len(pWho) > pMax Then pMax = Len(pWho)

            For d = 1 To glGA(glData.RTSGame).Team(p).PitchStats.Count

                DP = True

                ' The last index is the Totals row and is always shown; any other slot whose id is
                ' 0 is skipped.
                If d <> glGA(glData.RTSGame).Team(p).PitchStats.Count Then
                    If glGA(glData.RTSGame).Team(p).PitchStats(d).id = 0 Then
                        DP = False
                    End If
                End If

                If DP Then
                    Dim pWho2 As String
                    pWho2 = ""
                    Dim pStat As New c_PitchStats
                    Dim pID As Integer

                    pID = 0
                    If d = glGA(glData.RTSGame).Team(p).PitchStats.Count Then
                        pWho = "Totals"
                    Else
                        pStat = glGA(glData.RTSGame).Team(p).PitchStats(d)
                        pID = glGA(glData.RTSGame).Team(p).PitchStats(d).id
                        pWho = fGetName(glPitchersDB(glGA(glData.RTSGame).Team(p).PitchRosterID(pID)).UID)
                        ' Decision tags are only added once the game is over. The win and loss
                        ' tags carry the record stored on the schedule entry and switch to BW or
                        ' BL when Track_BS is 1; the save tag replaces anything built before it.
                        If glGA(glData.RTSGame).Over Then
                            If pID = glGA(glData.RTSGame).Team(p).wp Then
                                If pStat.Track_BS = 1 Then
                                    pWho2 = " (BW, "
                                Else
                                    pWho2 = " (W, "
                                End If
                                pWho2 = pWho2 & Format(glScheduleDB(glGA(glData.RTSGame).id).WPWin) & "-" & Format(glScheduleDB(glGA(glData.RTSGame).id).WPLoss) & ")"
                            End If
                            If pID = glGA(glData.RTSGame).Team(p).LP Then
                                If pStat.Track_BS = 1 Then
                                    pWho2 = " (BL, "
                                Else
                                    pWho2 = " (L, "
                                End If
                                pWho2 = pWho2 & Format(glScheduleDB(glGA(glData.RTSGame).id).LPWin) & "-" & Format(glScheduleDB(glGA(glData.RTSGame).id).LPLoss) & ")"
                            End If
                            If pID = glGA(glData.RTSGame).Team(p).sP Then pWho2 = " (S, " & Format(glScheduleDB(glGA(glData.RTSGame).id).SPS) & ")"
                            ' A blown save is tagged for a pitcher who is neither the winner nor
                            ' the loser, showing Track_BS_Cum + 1; a hold needs Track_Hold 1, no
                            ' blown save and no W, L or S decision, so a Track_Hold_Cum of 3 shows
                            ' "(H, 4)".
                            If pStat.Track_BS = 1 And pID <> glGA(glData.RTSGame).Team(p).LP And pID <> glGA(glData.RTSGame).Team(p).wp Then
                                pWho2 = pWho2 & " (BS, " & Format(pStat.Track_BS_Cum + 1) & ")"
                            End If
                            If pStat.Track_Hold = 1 And pStat.Track_BS = 0 And pID <> glGA(glData.RTSGame).Team(p).LP And pID <> glGA(glData.RTSGame).Team(p).wp And pID <> glGA(glData.RTSGame).Team(p).sP Then
                                pWho2 = pWho2 & " (H, " & Format(pStat.Track_Hold_Cum + 1) & ")"
                            End If
                        End If
                        pWho = pWho & pWho2
                    End If
                    If Len(pWho) > pMax Then pMax = Len(pWho)

                End If
            Next d
        Next p

        For p = 0 To 1

            pWho = ""
            mLine(p) = mLine(p) + 1.0#

            pWho = fGetNameT(glGA(glData.RTSGame).Team(p).id, False)
            ' Names are padded to pMax + 1 so the stat columns start at the same place in both
            ' tables.
            PitcherString = pWho & Space(pMax + 1 - Len(pWho))

            PitcherString = PitcherString & "   IP"
            PitcherString = PitcherString & "  H"
            PitcherString = PitcherString & "  R"
            PitcherString = PitcherString & " ER"
            PitcherString = PitcherString & " BB"
            PitcherString = PitcherString & " SO"
            PitcherString = PitcherString & " HR"
            PitcherString = PitcherString & " BF"
            PitcherString = PitcherString & "   ERA"


            mOutPut(mLine(p), p) = PitcherString

            For d = 1 To glGA(glData.RTSGame).Team(p).PitchStats.Count

                DP = True

                If d <> glGA(glData.RTSGame).Team(p).PitchStats.Count Then
                    If glGA(glData.RTSGame).Team(p).PitchStats(d).id = 0 Then
                        DP = False
                    End If
                End If

                If DP Then
                    Dim pWho2 As String
                    pWho2 = ""
                    Dim pStat As New c_PitchStats
                    Dim ERA As Single
                    Dim pID As Integer

                    mLine(p) = mLine(p) + 1.0#
                    pID = 0

                    ' The Totals row reads its numbers from PitchStats(0), though it is printed at
                    ' the final index of the loop.
                    If d = glGA(glData.RTSGame).Team(p).PitchStats.Count Then
                        pStat = glGA(glData.RTSGame).Team(p).PitchStats(0)
                        pID = glGA(glData.RTSGame).Team(p).PitchStats(0).id
                        pWho = "Totals"
                    Else
                        pStat = glGA(glData.RTSGame).Team(p).PitchStats(d)
                        pID = glGA(glData.RTSGame).Team(p).PitchStats(d).id
                        pWho = fGetName(glPitchersDB(glGA(glData.RTSGame).Team(p).PitchRosterID(pID)).UID)
                        If glGA(glData.RTSGame).Over Then
                            If pID = glGA(glData.RTSGame).Team(p).wp Then
                                If pStat.Track_BS = 1 Then
                                    pWho2 = " (BW, "
                                Else
                                    pWho2 = " (W, "
                                End If
                                pWho2 = pWho2 & Format(glScheduleDB(glGA(glData.RTSGame).id).WPWin) & "-" & Format(glScheduleDB(glGA(glData.RTSGame).id).WPLoss) & ")"
                            End If
                            If pID = glGA(glData.RTSGame).Team(p).LP Then
                                If pStat.Track_BS = 1 Then
                                    pWho2 = " (BL, "
                                Else
                                    pWho2 = " (L, "
                                End If
                                pWho2 = pWho2 & Format(glScheduleDB(glGA(glData.RTSGame).id).LPWin) & "-" & Format(glScheduleDB(glGA(glData.RTSGame).id).LPLoss) & ")"
                            End If
                            If pID = glGA(glData.RTSGame).Team(p).sP Then pWho2 = " (S, " & Format(glScheduleDB(glGA(glData.RTSGame).id).SPS) & ")"
                            If pStat.Track_BS = 1 And pID <> glGA(glData.RTSGame).Team(p).LP And pID <> glGA(glData.RTSGame).Team(p).wp Then
                                pWho2 = pWho2 & " (BS, " & Format(pStat.Track_BS_Cum + 1) & ")"
                            End If
                            If pStat.Track_Hold = 1 And pStat.Track_BS = 0 And pID <> glGA(glData.RTSGame).Team(p).LP And pID <> glGA(glData.RTSGame).Team(p).wp And pID <> glGA(glData.RTSGame).Team(p).sP Then
                                pWho2 = pWho2 & " (H, " & Format(pStat.Track_Hold_Cum + 1) & ")"
                            End If
                        End If
                        pWho = pWho & pWho2
                        DP = False
                    End If

                    PitcherString = pWho & Space(pMax + 1 - Len(pWho))
                    ' IP is kept in outs and shown as innings.thirds: 20 outs give Int(20 / 3) +
                    ' (20 Mod 3) / 10 = 6 + 0.2, printed as "6.2".
                    IP = Int(pStat.IP(0) / 3) + (pStat.IP(0) Mod 3) / 10
                    PitcherString = PitcherString & Right("     " & Format(IP, "#0.0"), 5)
                    PitcherString = PitcherString & Right("     " & Format(pStat.Hits(0, 0)), 3)
                    PitcherString = PitcherString & Right("     " & Format(pStat.r(0)), 3)
                    PitcherString = PitcherString & Right("     " & Format(pStat.eR(0)), 3)
                    PitcherString = PitcherString & Right("     " & Format(pStat.BB(0)), 3)
                    PitcherString = PitcherString & Right("     " & Format(pStat.k(0)), 3)
                    PitcherString = PitcherString & Right("     " & Format(pStat.Hits(4, 0)), 3)
                    PitcherString = PitcherString & Right("     " & Format(pStat.BF(0)), 3)

                    If pWho <> "Totals" Then

                        ERA = 0
                        ' A stored ERA above zero is shown; otherwise the game-only figure is
                        ' earned runs times 27 over outs, i.e. per nine innings, so 2 earned runs
                        ' in 20 outs give 54 / 20 = 2.7. With no outs it stays 0.
                        If pStat.IP(0) > 0 Then ERA = (pStat.eR(0) * 27) / pStat.IP(0)
                        If pStat.ERA > 0 Then
                            PitcherString = PitcherString & Right("       " & Format(pStat.ERA, "#0.#0"), 6)
                        Else
                            PitcherString = PitcherString & Right("       " & Format(ERA, "#0.#0"), 6)
                        End If
                    Else
                        ' The Totals row gets six blanks in place of ERA.
                        PitcherString = PitcherString & "      "
                    End If

                    mOutPut(mLine(p), p) = PitcherString
                End If
            Next d

            ' Two rows after each table.
            mLine(p) = mLine(p) + 2.0#

        Next p

        ' The notes start below both tables.
        If mLine(0) > mLine(1) Then mLine(1) = mLine(0)
        If mLine(1) > mLine(0) Then mLine(0) = mLine(1)

        ' Each case yields one note, written to column 0 whichever team it concerns; a case giving
        ' an empty string is skipped.
        For d = 1 To 8
            Dim MyStr As String = ""
            Select Case d
                Case 1
                    MyStr = fGetBalk_Box(-1)
                Case 2
                    MyStr = fGetWP_Box(-1)
                Case 3
                    MyStr = fGetIBB_Box(-1)
                Case 4
                    MyStr = fGetHBP_Box(-1)
                Case 5
                    MyStr = fGetPO_P(-1)
                Case 6
                    If glGA(glData.RTSGame).Called > 0 Then MyStr = "Game Called in " & fGetTH(glGA(glData.RTSGame).inn_2020) & "."
                Case 7
                    ' GameLength is in minutes and shown as h:mm: 187 gives 3 and 187 - 180 = 7,
                    ' padded to "3:07".
                    MyStr = Format(Int(glScheduleDB(glGA(glData.RTSGame).id).GameLength / 60))
                    MyStr = MyStr & ":" & Right("00" & Format(glScheduleDB(glGA(glData.RTSGame).id).GameLength - (Int(glScheduleDB(glGA(glData.RTSGame).id).GameLength / 60) * 60)), 2)
                Case 8
                    If glScheduleDB(glGA(glData.RTSGame).id).MVPString = "" Then
                        MyStr = ""
                    Else
                        ' The first five characters of MVPString are dropped before display.
                        MyStr = Right(glScheduleDB(glGA(glData.RTSGame).id).MVPString, Len(glScheduleDB(glGA(glData.RTSGame).id).MVPString) - 5)
                    End If
            End Select
            If MyStr <> "" Then
                Dim StatArray() As String = Split("Balks*WP*IBB*HBP*PO*Called*Time of Game*MVP", "*")
                MyStr = StatArray(d - 1) & " : " & MyStr
                Call PrintMe_Text(MyStr, 0)
            End If
        Next d
    End Sub

    ''' <summary>
    ''' Fills the lineup table for both teams in two passes: the first measures the longest label
    ''' across both teams into LLen, the second writes the header and rows with the same layout.
    ''' BoxOrder is read as two-digit BatStats indices; the loop runs one step past them, and that
    ''' extra step uses index 0, whose id is 0, printed as Totals. For example, a BoxOrder of
    ''' "01020310" lists the entries at indices 1, 2, 3 and 10, then the Totals row.
    ''' </summary>
    Public Sub ShowTeams_Text()
        'writes a top line for the box score.  Line Up
        Dim h As Integer
        Dim p As Integer
        Dim BName As String
        Dim LineStr As String
        Dim bID As Integer
        Dim LLen As Integer

        For p = 0 To 1
            If Len(fGetNameT(glGA(glData.RTSGame).Team(p).id, False)) > LLen Then LLen = Len(fGetNameT(glGA(glData.RTSGame).Team(p).id, False))
            For h = 1 To (Len(glGA(glData.RTSGame).Team(p).BoxOrder) / 2) + 1
                Dim b As New c_BatStats
                If h = (Len(glGA(glData.RTSGame).Team(p).BoxOrder) / 2) + 1 Then
                    bID = 0
                Else
                    bID = Val(Mid(glGA(glData.RTSGame).Team(p).BoxOrder, 1 + (h - 1) * 2, 2))
                    ' Entries with an index above 9 start with one space, indenting them under the
                    ' others.
                    If bID > 9 Then
                        BName = " "
                    Else
                        BName = ""
                    End If
                End If
                b = glGA(glData.RTSGame).Team(p).BatStats(bID)
                ' bID now holds the player id from the stat slot; 0 marks the Totals row.
                bID = glGA(glData.RTSGame).Team(p).BatStats(bID).id
                If bID = 0 Then
                    BName = "Totals"
                Else
                    BName = BName & fGetName(glBattersDB(glGA(glData.RTSGame).Team(p).BatRosterID(bID)).UID)
                    Dim BName2 As String = ""
                    Dim d As Integer
                    ' Up to six position codes are read; each non-zero code is added as its short
                    ' name followed by a space, after a comma behind the player's name.
                    For d = 0 To 5
                        If Trim(b.Field.PosString(d)) <> 0 Then
                            BName2 = BName2 & fGetFieldPosShort(b.Field.PosString(d), True) & " "
                        End If
                    Next d
                    BName = BName & "," & BName2
                End If
                If Len(BName) > LLen Then LLen = Len(BName)
            Next h
        Next p

        For p = 0 To 1

            ' This section opens the buffer, so each column restarts at row 1 with the header.
            mLine(p) = 1.0#

            BName = fGetNameT(glGA(glData.RTSGame).Team(p).id, False)
            LineStr = BName & Space(LLen - Len(BName))
            LineStr = LineStr & " AB"
            LineStr = LineStr & "  R"
            LineStr = LineStr & "  H"
            LineStr = LineStr & " RBI"
            LineStr = LineStr & " BB"
            LineStr = LineStr & " SO"
            LineStr = LineStr & "   AVG"

            mOutPut(mLine(p), p) = LineStr
            For h = 1 To (Len(glGA(glData.RTSGame).Team(p).BoxOrder) / 2) + 1
                Dim b As New c_BatStats
                If h = (Len(glGA(glData.RTSGame).Team(p).BoxOrder) / 2) + 1 Then
                    bID = 0
                Else
                    bID = Val(Mid(glGA(glData.RTSGame).Team(p).BoxOrder, 1 + (h - 1) * 2, 2))
                    If bID > 9 Then
                        BName = " "
                    Else
                        BName = ""
                    End If
                End If
                b = glGA(glData.RTSGame).Team(p).BatStats(bID)
                bID = glGA(glData.RTSGame).Team(p).BatStats(bID).id

                ' With DH set, a batter listed at position 1 who had neither an at-bat nor a walk
                ' gets no row; the jump also skips the row counter step.
                If glGA(glData.RTSGame).Team(p).DH = 1 And b.Field.POS = 1 Then
                    If b.AB(0) = 0 And b.BB(0) = 0 Then GoTo NextLine
                End If

                mLine(p) = mLine(p) + 1.0#
                If bID = 0 Then
                    BName = "Totals"
                Else
                    BName = BName & fGetName(glBattersDB(glGA(glData.RTSGame).Team(p).BatRosterID(bID)).UID)
                    Dim BName2 As String = ""
                    Dim d As Integer
                    For d = 0 To 5
                        If Trim(b.Field.PosString(d)) <> 0 Then
                            BName2 = BName2 & fGetFieldPosShort(b.Field.PosString(d), True) & " "
                        End If
                    Next d
                    BName = BName & "," & BName2
                End If

                LineStr = BName & Space(LLen - Len(BName))
                LineStr = LineStr & Right("    " & Format(b.AB(0)), 3)
                LineStr = LineStr & Right("    " & Format(b.Runs(0)), 3)
                LineStr = LineStr & Right("    " & Format(b.Hits(0, 0)), 3)
                LineStr = LineStr & Right("    " & Format(b.RBI(0)), 4)
                LineStr = LineStr & Right("    " & Format(b.BB(0)), 3)
                LineStr = LineStr & Right("    " & Format(b.k(0)), 3)
                Dim MyAvg As Single

                MyAvg = b.AVG
                Dim AB As Integer = 0
                Dim Hits As Integer = 0

                ' A zero AVG on a game not archived is replaced by a combined average: this game's
                ' AB and hits plus the stored totals in Data(4, 0, 0) and Data(6, 0, 0), from the
                ' team's record for the Totals row or the player's record found through UID and
                ' BatID. For example 3 for 4 today plus 40 for 150 stored gives 43 / 154, shown as
                ' ".279".
                If b.AVG = 0 And glScheduleDB(glGA(glData.RTSGame).id).Archived = False Then
                    If bID = 0 Then
                        AB = glTStatsB(glGA(glData.RTSGame).Team(p).id).Data(4, 0, 0) + b.AB(0)
                        Hits = glTStatsB(glGA(glData.RTSGame).Team(p).id).Data(6, 0, 0) + b.Hits(0, 0)
                    Else
                        AB = b.AB(0)
                        Hits = b.Hits(0, 0)
                        Dim pID As Integer = glBattersDB(glGA(glData.RTSGame).Team(p).BatRosterID(bID)).UID
                        Dim DBID As Integer = glUIDDB(pID).BatID
                        ' A BatID of 0 means no stored record, so only this game's numbers count.
                        If DBID > 0 Then
                            AB = AB + glPStatsB(DBID).Data(4, 0, 0)
                            Hits = Hits + glPStatsB(DBID).Data(6, 0, 0)
                        End If
                    End If
                    If AB > 0 Then MyAvg = Hits / AB
                End If
                LineStr = LineStr & Right("      " & Format(MyAvg, "#.000"), 6)

                mOutPut(mLine(p), p) = LineStr
NextLine:
            Next h

            ' One blank row after each team's table.
            mLine(p) = mLine(p) + 1.0#

        Next p

    End Sub
    ''' <summary>
    ''' Writes the play-by-play for entries 1 to Count - 1. When the batting team changes it writes
    ''' the summary of the half-inning just ended and a new header; for each entry it writes a
    ''' pitching change if any, then substitutions, then one play line with outs and runs, runners
    ''' on base, batter, detail text and a result code. Score, runs, hits and errors are counted
    ''' here as the entries are walked.
    ''' </summary>
    Public Sub Print_PBPText()

        Dim p As Integer
        Dim d As Integer
        Dim i As Integer
        Dim StatLine As String
        Dim mPitchArray As Integer
        Dim pText As String
        Dim pPart As String
        Dim atBat As Integer
        Dim ePID As Integer
        Dim BatTeam As Integer


        mScore(0) = 0
        mScore(1) = 0

        ' Starting at 1 makes a first entry batting 0 open a header, and the d <> 1 check keeps a
        ' summary from being written before any play.
        BatTeam = 1
        mPitcher(0) = 0
        mPitcher(1) = 0

        mRuns = 0
        mHits = 0
        mErrors = 0

        For d = 1 To glGA(glData.RTSGame).PBP.Count - 1
            Dim gPBP As c_PBP = glGA(glData.RTSGame).PBP(d)
            If BatTeam <> gPBP.BatTeam Then
                If d <> 1 Then
                    StatLine = ""
                    If mRuns = 1 Then
                        StatLine = Format(mRuns) & " run, "
                    Else
                        StatLine = Format(mRuns) & " runs, "
                    End If
                    If mHits = 1 Then
                        StatLine = StatLine & Format(mHits) & " hit, "
                    Else
                        StatLine = StatLine & Format(mHits) & " hits, "
                    End If
                    If mErrors = 1 Then
                        StatLine = StatLine & Format(mErrors) & " error, "
                    Else
                        StatLine = StatLine & Format(mErrors) & " errors, "
                    End If
                    ' LOB comes from the previous entry, the last play of the half-inning that
                    ' just ended.
                    StatLine = StatLine & Format(glGA(glData.RTSGame).PBP(d - 1).LOB) & " LOB. "
                    StatLine = StatLine & fGetNameT(glGA(glData.RTSGame).Team(0).id, False) & " " & Format(mScore(0)) & ", " & fGetNameT(glGA(glData.RTSGame).Team(1).id, False) & " " & Format(mScore(1))
                    Call glWebSR.WriteLine("           " & StatLine)
                    Call glWebSR.WriteLine(" ")
                End If
                BatTeam = gPBP.BatTeam
                Call PrintInningsHeader_Text(d)
                mRuns = 0
                mLOB = 0
                mHits = 0
                mErrors = 0
            End If

            ' The fielding team is 1 - BatTeam; a change is announced only after a first pitcher
            ' has been recorded, and names go from the PitchStats index to an id and then through
            ' PitchRosterID.
            If mPitcher(1 - gPBP.BatTeam) <> gPBP.Pitcher Then
                If mPitcher(1 - gPBP.BatTeam) > 0 Then
                    ePID = glGA(glData.RTSGame).Team(1 - gPBP.BatTeam).PitchStats(gPBP.Pitcher).id
                    pText = Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - (gPBP.BatTeam)).PitchRosterID(ePID)).cName) & " " & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - (gPBP.BatTeam)).PitchRosterID(ePID)).sName)
                    ePID = glGA(glData.RTSGame).Team(1 - gPBP.BatTeam).PitchStats(mPitcher(1 - gPBP.BatTeam)).id
                    pText = pText & " replaces " & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - (gPBP.BatTeam)).PitchRosterID(ePID)).cName) & " " & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - (gPBP.BatTeam)).PitchRosterID(ePID)).sName)
                    pText = pText & " pitching"
                    Call glWebSR.WriteLine("           " & pText)
                End If
                mPitcher(1 - gPBP.BatTeam) = gPBP.Pitcher
            End If

            Call PrintPBPSub_Text(d)

            StatLine = ""
            'Print OUTS

            For i = 1 To 5
                If gPBP.Out(i) > 0 Then
                    StatLine = StatLine & "O"
                End If
            Next i
            For i = 0 To 3
                ' A BaseResult or ThrowBaseResult of 8 counts as a run, both in this line and in
                ' the running score, so the headers and summaries follow it.
                If gPBP.BaseResult(i) = 8 Then
                    StatLine = StatLine & "R"
                    mRuns = mRuns + 1
                    mScore(gPBP.BatTeam) += 1
                End If
                If gPBP.ThrowBaseResult(i) = 8 Then
                    StatLine = StatLine & "R"
                    mRuns = mRuns + 1
                    mScore(gPBP.BatTeam) += 1
                End If

            Next i

            ' The outs-and-runs field is fixed at 5 characters, e.g. two outs and a run give "OOR
            ' "; the base field then shows "1-3" for runners on first and third.
            pText = Left(StatLine & "      ", 5)
            StatLine = "---"
            If gPBP.Base(1) > 0 Then Mid(StatLine, 1, 1) = "1"
            If gPBP.Base(2) > 0 Then Mid(StatLine, 2, 1) = "2"
            If gPBP.Base(3) > 0 Then Mid(StatLine, 3, 1) = "3"
            pText = pText & " " & StatLine & " "
            atBat = glGA(glData.RTSGame).Team(gPBP.BatTeam).BatStats(gPBP.Batter).id
            StatLine = Trim(glBattersDB(glGA(glData.RTSGame).Team(gPBP.BatTeam).BatRosterID(atBat)).cName) & " " & Trim(glBattersDB(glGA(glData.RTSGame).Team(gPBP.BatTeam).BatRosterID(atBat)).sName)
            pText = pText & " " & StatLine & Space(30 - Len(StatLine))

            ' Results 7 to 10 add a hit, 11 and 99 an error, and a throwing error adds one more.
            Select Case gPBP.Result
                Case 7 To 10
                    mHits = mHits + 1
                Case 11, 99
                    mErrors = mErrors + 1
            End Select

            If gPBP.ThrowError = True Then
                mErrors = mErrors + 1
            End If

            ' The detail text is padded to at least 85 characters so the code column lines up: a
            ' 40-character detail is followed by 45 spaces, while a longer one gets a single
            ' space.
            Dim MaxSpace = (1 + Len(fGetScoring_Long(d, False)))
            If MaxSpace < 85 Then MaxSpace = 85
            pText = pText & " " & fGetScoring_Long(d, False) & Space(MaxSpace - Len(fGetScoring_Long(d, False)))

            'Can be batting, HR, Runner Play, throw play, or Play it.

            pPart = ""
            If gPBP.Column = -1 Then
                pPart = "B"
            ElseIf gPBP.Column = -2 Then
                pPart = "HR"
            ElseIf gPBP.Column = 7 Then
                pPart = "RP"
            Else
                pPart = Format(gPBP.Column)
            End If

            ' Column 7 takes RPR after the slash, other columns PitchResult; the code is appended
            ' to the line only when Column is positive.
            If gPBP.Column = 7 Then
                pPart = pPart & "/" & Format(gPBP.RPR)
            Else
                pPart = pPart & "/" & Format(gPBP.PitchResult)
            End If

            If gPBP.Column > 0 Then pText = pText & pPart

            Call glWebSR.WriteLine(pText)

            ' Need to cycle through the Ejected values
            If gPBP.Ejected(1, 0) > 0 Then
                ' have at least one, so cycle them all
                pPart = "Ejected: "
                For i = 1 To 8
                    If gPBP.Ejected(i, 0) > 0 Then
                        If gPBP.Ejected(i, 1) = 0 Then
                            'batter
                            pPart = pPart & Trim(glBattersDB(gPBP.Ejected(i, 0)).sName) & ", "
                        Else
                            'pitcher
                            pPart = pPart & Trim(glPitchersDB(gPBP.Ejected(i, 0)).sName) & ", "
                        End If
                    End If
                Next i
                ' Drops the final ", " after the last name.
                pPart = Left(pPart, Len(pPart) - 2)
                Call glWebSR.WriteLine("          " & pPart)

            End If
        Next d

        If glGA(glData.RTSGame).Called > 0 Then
            pPart = "Game called due to rain."
            Call glWebSR.WriteLine("          " & pPart)
        End If


        ' Summary for the final half-inning, taking LOB from the last entry; unlike the summaries
        ' inside the loop it has no indent.
        StatLine = ""
        If mRuns = 1 Then
            StatLine = Format(mRuns) & " run, "
        Else
            StatLine = Format(mRuns) & " runs, "
        End If
        If mHits = 1 Then
            StatLine = StatLine & Format(mHits) & " hit, "
        Else
            StatLine = StatLine & Format(mHits) & " hits, "
        End If
        If mErrors = 1 Then
            StatLine = StatLine & Format(mErrors) & " error, "
        Else
            StatLine = StatLine & Format(mErrors) & " errors, "
        End If
        StatLine = StatLine & Format(glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).LOB) & " LOB. "
        StatLine = StatLine & fGetNameT(glGA(glData.RTSGame).Team(0).id, False) & " " & Format(mScore(0)) & ", " & fGetNameT(glGA(glData.RTSGame).Team(1).id, False) & " " & Format(mScore(1))
        Call glWebSR.WriteLine(StatLine)

    End Sub
    ''' <summary>
    ''' Turns the substitution records stored on one play entry into text, one line per team. Each
    ''' team's string holds 10-character records: character 1 is the type, 3-4 the position field,
    ''' 5-6 BID, 7-8 FID and 9-10 BID2, each read with Val. Types 1 and 2 name BID batting or
    ''' running for BID2, type 4 puts BID in at the position named from BID2, type 5 moves BID2 to
    ''' position FID unless FID is 1, and type 9 puts BID2 in the DH spot; types 3 and 6 add
    ''' nothing.
    ''' </summary>
    Public Sub PrintPBPSub_Text(ByVal sThisPBP As Integer)
        Dim gPBP As c_PBP = glGA(glData.RTSGame).PBP(sThisPBP)

        For t = 0 To 1
            Dim PBPSub As String = gPBP.Subs(t)
            ' Each record is ten characters, so a 20-character string holds two records.
            Dim TotalSubs As Integer = Len(PBPSub) / 10
            Dim ThisSub As String
            Dim Swap As Integer
            Dim PosID As Integer
            Dim BID As Integer
            Dim FID As Integer
            Dim tPlayer As String
            Dim BID2 As Integer

            tPlayer = ""
            For i = 1 To TotalSubs
                ' For example, the record "1 03050712" gives type 1, PosID 3, BID 5, FID 7 and
                ' BID2 12.
                ThisSub = Mid(PBPSub, 1 + (i - 1) * 10, 10)

                Swap = Val(Mid(ThisSub, 1, 1))
                PosID = Val(Mid(ThisSub, 3, 2))
                BID = Val(Mid(ThisSub, 5, 2))
                FID = Val(Mid(ThisSub, 7, 2))
                BID2 = Val(Mid(ThisSub, 9, 2))

                Select Case Swap
                    Case 1
                        'Batter to Batter
                        If tPlayer <> "" Then tPlayer = tPlayer & ", "
                        tPlayer = tPlayer & Trim(glBattersDB(glGA(glData.RTSGame).Team(t).BatRosterID(BID)).sName)
                        tPlayer = tPlayer & " batting for "
                        tPlayer = tPlayer & Trim(glBattersDB(glGA(glData.RTSGame).Team(t).BatRosterID(BID2)).sName)

                    Case 2
                        'Pinch runner
                        If tPlayer <> "" Then tPlayer = tPlayer & ", "
                        tPlayer = tPlayer & Trim(glBattersDB(glGA(glData.RTSGame).Team(t).BatRosterID(BID)).sName)
                        tPlayer = tPlayer & " pinch running for "
                        tPlayer = tPlayer & Trim(glBattersDB(glGA(glData.RTSGame).Team(t).BatRosterID(BID2)).sName)
                    Case 3

                    Case 4
                        'New Player
                        If tPlayer <> "" Then tPlayer = tPlayer & ", "
                        tPlayer = tPlayer & Trim(glBattersDB(glGA(glData.RTSGame).Team(t).BatRosterID(BID)).sName)
                        tPlayer = tPlayer & " inserted at " & fGetFPosLong(BID2)

                    Case 5
                        If FID <> 1 Then
                            If tPlayer <> "" Then tPlayer = tPlayer & ", "
                            tPlayer = tPlayer & Trim(glBattersDB(glGA(glData.RTSGame).Team(t).BatRosterID(BID2)).sName)
                            tPlayer = tPlayer & " playing " & fGetFPosLong(FID)
                        End If

                    Case 6
                    Case 9
                        If tPlayer <> "" Then tPlayer = tPlayer & ", "
                        tPlayer = tPlayer & Trim(glBattersDB(glGA(glData.RTSGame).Team(t).BatRosterID(BID2)).sName)
                        tPlayer = tPlayer & " batting in DH spot"
                End Select
            Next i
            ' The gathered text is written once per team.
            If tPlayer <> "" Then Call glWebSR.WriteLine("           " & tPlayer)
        Next t

    End Sub
    ''' <summary>
    ''' Writes the header that opens a half-inning: top for team 0, bottom for team 1, the inning,
    ''' the batting team, the score from the batting team's side, the pitcher, the three batters due
    ''' up, then the column titles. It reads mScore before the entry's own runs are counted, since
    ''' Print_PBPText calls it ahead of the play.
    ''' </summary>
    Public Sub PrintInningsHeader_Text(ByVal sThisPBP As Integer)
        Dim LogMessage As String
        Dim pName As Integer
        Dim pString As String

        Dim gPBP As c_PBP = glGA(glData.RTSGame).PBP(sThisPBP)
        If gPBP.BatTeam = 1 Then
            LogMessage = "Bottom of the "
        Else
            LogMessage = "Top of the "
            If gPBP.Inns > 1 Then
            End If
        End If
        LogMessage = LogMessage & fGetTH(gPBP.Inns) & ", "
        LogMessage = LogMessage & fGetNameT(glGA(glData.RTSGame).Team(gPBP.BatTeam).id, False) & " Batting, "

        ' With the batting team on 2 runs against 3 this reads "Behind 2-3".
        If mScore(gPBP.BatTeam) = mScore(1 - gPBP.BatTeam) Then
            LogMessage = LogMessage & "Tied "
        ElseIf mScore(gPBP.BatTeam) > mScore(1 - gPBP.BatTeam) Then
            LogMessage = LogMessage & "Ahead "
        Else
            LogMessage = LogMessage & "Behind "
        End If

        LogMessage = LogMessage & Format(mScore(gPBP.BatTeam)) & "-" & Format(mScore(1 - gPBP.BatTeam)) & ", "


        pName = glGA(glData.RTSGame).Team(1 - gPBP.BatTeam).PitchStats(gPBP.Pitcher).id
        pString = Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - (gPBP.BatTeam)).PitchRosterID(pName)).cName) & " " & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - (gPBP.BatTeam)).PitchRosterID(pName)).sName)
        LogMessage = LogMessage & pString & " facing "

        ' The three spots due up wrap after 9, so BatterUp 8 gives "8-9-1"; values outside 1 to 9
        ' add nothing.
        Select Case gPBP.BatterUp
            Case 1 To 7
                LogMessage = LogMessage & Format(gPBP.BatterUp)
                LogMessage = LogMessage & "-" & Format(gPBP.BatterUp + 1)
                LogMessage = LogMessage & "-" & Format(gPBP.BatterUp + 2)
            Case 8
                LogMessage = LogMessage & "8-9-1"
            Case 9
                LogMessage = LogMessage & "9-1-2"
        End Select
        Call glWebSR.WriteLine(LogMessage)

        ' The titles line up with the play lines: the O/R field is 5 characters plus a space, so
        ' the bases start at character 7 and the batter name at 12.
        Call glWebSR.WriteLine("O/R   RoB  Batter                         Detail")


    End Sub

End Module
