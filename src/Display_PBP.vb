' Builds a play-by-play log of the current game as a WPF Grid. The grid has one row per play, plus
' rows for half-inning headers, substitutions, pitching changes, ejections and half-inning
' summaries. GetPBP walks the game's play records in order and calls ShowInningsHeader whenever
' the batting team changes. Before each play row it calls ShowPBPSub to report substitutions.
' Module-level counters carry the running score, each side's current pitcher and the half-inning's
' runs, hits and errors between iterations, so the rows only make sense when the records are
' processed from first to last in one pass.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Display_PBP

    Dim mLOB As Integer
    ''' <summary>
    ''' Hits, errors and runs for the current half-inning. They are cleared at each change of
    ''' batting team and printed in the summary row that closes the half.
    ''' </summary>
    Dim mHits As Integer
    Dim mErrors As Integer
    Dim mRuns As Integer

    ''' <summary>
    ''' Running score indexed by team (0 and 1), accumulated play by play from scored runs.
    ''' </summary>
    Dim mScore(1) As Integer

    ''' <summary>
    ''' Last pitcher index seen for each fielding side; a different value on a later play produces a
    ''' "replaces" row.
    ''' </summary>
    Dim mPitcher(1) As Integer

    Dim FS As Single = Library_AllProjects.GetFontSize(11, False)
    ''' <summary>
    ''' Evaluated once when the module is first used, so each row is a fortieth of the season
    ''' window's height at that moment, and later resizing does not change it.
    ''' </summary>
    Dim RowH As Integer = m_Def_Globals.glSeasonW.ActualHeight / 40

    ''' <summary>
    ''' Rebuilds the whole log from the game's play list on every call. The score and pitcher
    ''' trackers are reset first because they are module-level and would otherwise carry over from a
    ''' previous call.
    ''' </summary>
    Public Function GetPBP() As Grid

        Dim g As Grid
        g = New Grid
        g.SetValue(DockPanel.DockProperty, Dock.Top)
        g.VerticalAlignment = VerticalAlignment.Top
        g.Background = New SolidColorBrush(Colors.White)
        g.MaxWidth = 1024
        g.ColumnDefinitions.Add(New ColumnDefinition) 'Inning, outs, rob
        g.ColumnDefinitions.Add(New ColumnDefinition)
        g.ColumnDefinitions.Add(New ColumnDefinition)
        g.ColumnDefinitions.Add(New ColumnDefinition) 'PBP
        g.ColumnDefinitions.Add(New ColumnDefinition) 'BC

        ' Star widths total 11.5, so the play detail column takes 7.5/11.5 of the width, about
        ' 65%; at the 1024 maximum that is roughly 668 pixels.
        g.ColumnDefinitions(0).Width = New GridLength(0.5, GridUnitType.Star)
        g.ColumnDefinitions(1).Width = New GridLength(0.5, GridUnitType.Star)
        g.ColumnDefinitions(2).Width = New GridLength(2.5, GridUnitType.Star)
        g.ColumnDefinitions(3).Width = New GridLength(7.5, GridUnitType.Star)
        g.ColumnDefinitions(4).Width = New GridLength(0.5, GridUnitType.Star)

        mScore(0) = 0
        mScore(1) = 0

        'Init with last team...
        Dim LastTeam As Integer = 1
        mPitcher(0) = 0
        mPitcher(1) = 0
        mRuns = 0


        Dim ThisRow As Integer
        Dim s As String = ""

        ' Play records are read from index 1, so index 0 is never shown. LastTeam starts at 1, so
        ' a first play with BatTeam 0 takes the new-inning branch and gets an opening header and
        ' fresh tallies.
        For ThisPBP As Integer = 1 To glGA(glData.RTSGame).PBP.Count - 1

            With glGA(glData.RTSGame).PBP(ThisPBP)

                s = ""

                'New Inning??
                If LastTeam <> .BatTeam Then

                    ' The first play has no half-inning before it, so no summary is written for
                    ' it.
                    If ThisPBP <> 1 Then

                        If mRuns = 1 Then s = Format(mRuns, "") & " run, " Else s = Format(mRuns, "") & " runs, "
                        If mHits = 1 Then s = s & Format(mHits, "") & " hit, " Else s = s & Format(mHits, "") & " hits, "
                        If mErrors = 1 Then s = s & Format(mErrors, "") & " error, " Else s = s & Format(mErrors, "") & " errors, "
                        ' LOB comes from the previous play, the last one of the half-inning that
                        ' just ended, since the current play already belongs to the new half.
                        ' Example: one run, two hits and no errors give "1 run, 2 hits, 0 errors,
                        ' 1 LOB." followed by both team names and scores.
                        s = s & Format(glGA(glData.RTSGame).PBP(ThisPBP - 1).LOB, "") & " LOB. "
                        s = s & Library_Baseball.fGetNameT(glGA(glData.RTSGame).Team(0).id, False) & " " & Format(mScore(0), "") & ", " & Library_Baseball.fGetNameT(glGA(glData.RTSGame).Team(1).id, False) & " " & Format(mScore(1), "")

                        g.RowDefinitions.Add(New RowDefinition())
                        ThisRow = g.RowDefinitions.Count - 1
                        g.RowDefinitions(ThisRow).Height = New GridLength(RowH)

                        m_ShowCards.AddTB(g, s, FS, ThisRow, 3, Colors.Black, "LB", 1, 1, 0, 0, "", False)

                    End If

                    LastTeam = .BatTeam

                    ' The header is added before the tallies reset and before this play's own
                    ' rows, so it heads the new half-inning.
                    ShowInningsHeader(g, ThisPBP)

                    mRuns = 0
                    mLOB = 0
                    mHits = 0
                    mErrors = 0

                End If

                'New Pitcher?
                If mPitcher(1 - .BatTeam) <> .Pitcher Then

                    ' A tracker of 0 means no pitcher has been recorded for that side yet, so a
                    ' side's first pitcher only sets the tracker and writes no row.
                    If mPitcher(1 - .BatTeam) > 0 Then
                        ' .Pitcher indexes the fielding side's PitchStats, whose id maps through
                        ' PitchRosterID into glPitchersDB; the same chain is repeated below for
                        ' the outgoing pitcher. Throws 2 shows as (L) and any other value as (R),
                        ' and the prefix is kept only when glData.Test is true.
                        Dim pID As Integer = glGA(glData.RTSGame).Team(1 - .BatTeam).PitchStats(.Pitcher).id
                        Dim Siders As String = "(R) "
                        If glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(pID)).Throws = 2 Then Siders = "(L) "
                        If glData.Test = False Then Siders = ""
                        s = Siders & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(pID)).cName) & " " & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(pID)).sName)

                        pID = glGA(glData.RTSGame).Team(1 - .BatTeam).PitchStats(mPitcher(1 - .BatTeam)).id
                        Siders = "(R) "
                        If glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(pID)).Throws = 2 Then Siders = "(L) "
                        If glData.Test = False Then Siders = ""
                        s = s & " replaces " & Siders & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(pID)).cName) & " " & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(pID)).sName)
                        s = s & " pitching"

                        g.RowDefinitions.Add(New RowDefinition())
                        ThisRow = g.RowDefinitions.Count - 1
                        g.RowDefinitions(ThisRow).Height = New GridLength(RowH)

                        m_ShowCards.AddTB(g, s, FS, ThisRow, 2, Colors.Black, "LI", 1, 4, 0, 0, "", False)

                    End If


                    ' Updated whether or not a row was written, so the next play compares against
                    ' this pitcher.
                    mPitcher(1 - .BatTeam) = .Pitcher
                End If


                ' Substitution rows are added before the play's own row, so they read as happening
                ' before the play.
                ShowPBPSub(g, ThisPBP)

                Dim ThisBR As String

                'BLAH PBP row
                s = ""
                ' Column 0 text gets one O per out recorded on the play, then one R per run; for
                ' example, NOOuts 1 and two scoring runners give "ORR".
                If .NOOuts > 0 Then
                    For i As Integer = 1 To .NOOuts
                        s = s & "O"
                    Next
                End If

                ThisBR = ""
                'Runs scored
                For ThisBase As Integer = 0 To 3
                    ' A value of 8 in either the play's base result or the throw's base result
                    ' counts as a run. Both are checked, so one base can add two Rs. Any run also
                    ' sets ThisBR to "B", which is appended to the style of the batter and detail
                    ' cells.
                    If .BaseResult(ThisBase) = 8 Then
                        s = s & "R"
                        mRuns += 1
                        mScore(.BatTeam) += 1
                        ThisBR = "B"
                    End If
                    If .ThrowBaseResult(ThisBase) = 8 Then
                        s = s & "R"
                        mRuns += 1
                        mScore(.BatTeam) += 1
                        ThisBR = "B"
                    End If
                Next


                g.RowDefinitions.Add(New RowDefinition())
                ThisRow = g.RowDefinitions.Count - 1
                g.RowDefinitions(ThisRow).Height = New GridLength(RowH)

                m_ShowCards.AddTB(g, s, FS, ThisRow, 0, Colors.Black, "C", 1, 1, 0, 0, "", False)

                ' Base markers are overwritten in place by position, so runners on first and third
                ' give "1 - 3".
                s = "- - -"
                'Runners
                If .Base(1) > 0 Then Mid(s, 1, 1) = "1"
                If .Base(2) > 0 Then Mid(s, 3, 1) = "2"
                If .Base(3) > 0 Then Mid(s, 5, 1) = "3"

                m_ShowCards.AddTB(g, s, FS, ThisRow, 1, Colors.Black, "C", 1, 1, 0, 0, "", False)


                ' .Batter indexes the batting team's BatStats, and an id of 0 leaves the batter
                ' cell blank. Bats 2 shows (L), 3 shows (B) and other values show (R), again only
                ' when glData.Test is true.
                Dim BatID As Integer = glGA(glData.RTSGame).Team(.BatTeam).BatStats(.Batter).id

                'Batter
                s = ""
                If BatID > 0 Then

                    Dim Siders As String = "(R) "
                    If glBattersDB(glGA(glData.RTSGame).Team(.BatTeam).BatRosterID(BatID)).Bats = 2 Then Siders = "(L) "
                    If glBattersDB(glGA(glData.RTSGame).Team(.BatTeam).BatRosterID(BatID)).Bats = 3 Then Siders = "(B) "
                    If glData.Test = False Then Siders = ""

                    s = Siders & ""
                    s = s & Trim(glBattersDB(glGA(glData.RTSGame).Team(.BatTeam).BatRosterID(BatID)).cName) & " " & Trim(glBattersDB(glGA(glData.RTSGame).Team(.BatTeam).BatRosterID(BatID)).sName)

                End If

                m_ShowCards.AddTB(g, s, FS, ThisRow, 2, Colors.Black, "L" & ThisBR, 1, 1, 0, 0, "", False)


                'DescriptioN!
                Select Case .Result
                    ' Results 7 to 10 add a hit and 11 or 99 add an error to the half-inning
                    ' tallies; a throwing error on the same play adds one more error.
                    Case 7, 8, 9, 10 : mHits += 1
                    Case 11, 99 : mErrors += 1
                End Select

                If .ThrowError = True Then mErrors += 1

                Dim ThisC As Color = Colors.Black

                ' Plays flagged OnB are drawn in dark red and also get "B" prefixed to their style
                ' below.
                If .OnB Then ThisC = Colors.DarkRed

                ' When the first ejection slot holds 999 and the season option ShowUndo is on, the
                ' description is written with four asterisks appended instead of the normal
                ' branch.
                If .Ejected(0, 0) = 999 And glSeasonOptions.ShowUndo Then
                    m_ShowCards.AddTB(g, Engine_GetScoring.fGetScoring_Long(ThisPBP, False) & " ****", FS, ThisRow, 3, ThisC, "L" & ThisBR, 1, 1, 0, 0, "", False)
                Else
                    If .OnB Then


                        m_ShowCards.AddTB(g, Engine_GetScoring.fGetScoring_Long(ThisPBP, False), FS, ThisRow, 3, ThisC, "BL" & ThisBR, 1, 1, 0, 0, "", False)
                    Else
                        m_ShowCards.AddTB(g, Engine_GetScoring.fGetScoring_Long(ThisPBP, False), FS, ThisRow, 3, ThisC, "L" & ThisBR, 1, 1, 0, 0, "", False)
                    End If
                End If


                ' Last column: -1 shows "B", -2 shows "HR", and 7 shows "RP" with RPR after the
                ' slash. Any other value shows the column number with PitchResult, so column 3
                ' with PitchResult 12 gives "3/12".
                s = ""
                If .Column = -1 Then
                    s = "B"
                ElseIf .Column = -2 Then
                    s = "HR"
                ElseIf .Column = 7 Then
                    s = "RP"
                Else
                    s = Format(.Column, "")
                End If

                If .Column = 7 Then
                    s = s & "/" & Format(.RPR, "")
                Else
                    s = s & "/" & Format(.PitchResult, "")
                End If


                'Skip if ejection problem is first!
                If .Column <> 0 Then
                    m_ShowCards.AddTB(g, s, FS, ThisRow, 4, Colors.Black, "C", 1, 1, 0, 0, "", False)
                End If


                'EJECTIONS
                If .Ejected(1, 0) > 0 Then

                    ' Slots 1 to 8 hold an id in column 0, and column 1 is 0 for a batter or
                    ' another value for a pitcher, which picks the database the surname comes
                    ' from. The outer check on slot 1 means at least one name is added, so the
                    ' string always ends with the ", " that Left strips.
                    s = "Ejected: "

                    For ej As Integer = 1 To 8
                        If .Ejected(ej, 0) > 0 Then
                            If .Ejected(ej, 1) = 0 Then
                                s = s & Trim(glBattersDB(.Ejected(ej, 0)).sName) & ", "
                            Else
                                s = s & Trim(glPitchersDB(.Ejected(ej, 0)).sName) & ", "
                            End If
                        End If
                    Next

                    s = Left(s, Len(s) - 2)

                    g.RowDefinitions.Add(New RowDefinition())
                    ThisRow = g.RowDefinitions.Count - 1
                    g.RowDefinitions(ThisRow).Height = New GridLength(RowH)

                    m_ShowCards.AddTB(g, s, FS, ThisRow, 2, Colors.Black, "LI", 1, 1, 0, 0, "", False)

                End If

            End With

        Next

        ' Checked after the loop so the rain note follows the last play row.
        If glGA(glData.RTSGame).Called > 0 Then
            'Game called!
            s = "Game called due to rain."

            g.RowDefinitions.Add(New RowDefinition())
            ThisRow = g.RowDefinitions.Count - 1
            g.RowDefinitions(ThisRow).Height = New GridLength(RowH)

            m_ShowCards.AddTB(g, s, FS, ThisRow, 2, Colors.Black, "LI", 1, 1, 0, 0, "", False)
        End If

        'Display last...
        s = ""

        ' The final half-inning has no following team change to trigger its summary, so it is
        ' written here using the LOB of the last play. With no plays past index 0, nothing is
        ' added.
        If glGA(glData.RTSGame).PBP.Count > 1 Then

            If mRuns = 1 Then s = Format(mRuns, "") & " run, " Else s = Format(mRuns, "") & " runs, "
            If mHits = 1 Then s = s & Format(mHits, "") & " hit, " Else s = s & Format(mHits, "") & " hits, "
            If mErrors = 1 Then s = s & Format(mErrors, "") & " error, " Else s = s & Format(mErrors, "") & " errors, "
            s = s & Format(glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).LOB, "") & " LOB. "
            s = s & Library_Baseball.fGetNameT(glGA(glData.RTSGame).Team(0).id, False) & " " & Format(mScore(0), "") & ", " & Library_Baseball.fGetNameT(glGA(glData.RTSGame).Team(1).id, False) & " " & Format(mScore(1), "")

            g.RowDefinitions.Add(New RowDefinition())
            ThisRow = g.RowDefinitions.Count - 1
            g.RowDefinitions(ThisRow).Height = New GridLength(RowH)

            m_ShowCards.AddTB(g, s, FS, ThisRow, 3, Colors.Black, "LB", 1, 1, 0, 0, "", False)

        End If

        Return g

    End Function

    ''' <summary>
    ''' Writes two rows for the half-inning starting at play sThisPBP: a team-coloured heading with
    ''' inning, score, pitcher and the next three batters due, then the column titles for the play
    ''' rows. The score is recounted from the play list rather than taken from mScore.
    ''' </summary>
    Public Sub ShowInningsHeader(g As Grid, sThisPBP As Integer)

        With glGA(glData.RTSGame).PBP(sThisPBP)

            Dim c As String = ""

            If .BatTeam = 1 Then
                c = "Bottom of the "
            Else
                c = "Top of the "
            End If

            c = c & Library_AllProjects.fGetTH(.Inns) & ", "

            c = c & Library_Baseball.fGetNameT(glGA(glData.RTSGame).Team(.BatTeam).id, False) & " Batting, "

            'Check for the lead...
            Dim ts(1) As Integer 'Quick example of justhow data gets absurdly complex...
            Dim PBPUp As Integer
            Dim pID As Integer
            Dim Siders As String
            Dim s As String
            ' Sums runs over earlier plays and stops at the first play of this same half-inning,
            ' so the score is as it stood when the half began.
            For ChkP As Integer = 1 To sThisPBP - 1

                PBPUp = ChkP
                With glGA(glData.RTSGame).PBP(PBPUp)
                    If .BatTeam = glGA(glData.RTSGame).PBP(sThisPBP).BatTeam And .Inns = glGA(glData.RTSGame).PBP(sThisPBP).Inns Then Exit For
                    For b As Integer = 0 To 3
                        If .BaseResult(b) = 8 Then ts(.BatTeam) += 1
                        If .ThrowBaseResult(b) = 8 Then ts(.BatTeam) += 1
                    Next
                End With

            Next

            ' The score is given from the batting team's side: 2 runs for them and 3 for the
            ' opponent gives "Behind 2-3".
            If ts(.BatTeam) = ts(1 - .BatTeam) Then
                c = c & "Tied "
            ElseIf ts(.BatTeam) > ts(1 - .BatTeam) Then
                c = c & "Ahead "
            Else
                c = c & "Behind "
            End If

            c = c & Format(ts(.BatTeam), "") & "-" & Format(ts(1 - .BatTeam), "") & ", "
            pID = glGA(glData.RTSGame).Team(1 - .BatTeam).PitchStats(.Pitcher).id
            s = Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(pID)).cName) & " " & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(pID)).sName)
            Siders = "(R) "
            If glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(pID)).Throws = 2 Then Siders = "(L) "
            If glData.Test = False Then Siders = ""
            c = c & Siders & s & " facing "

            'And Batter...
            Select Case .BatterUp
                ' The three batters wrap after the ninth: BatterUp 7 gives 7-8-9 and 8 gives
                ' 8-9-1. Values outside 1 to 9 add nothing.
                Case 1 To 7
                    c = c & Format(.BatterUp, "")
                    c = c & "-" & Format(.BatterUp + 1, "")
                    c = c & "-" & Format(.BatterUp + 2, "")
                Case 8
                    c = c & "8-9-1"
                Case 9
                    c = c & "9-1-2"
            End Select

            g.RowDefinitions.Add(New RowDefinition())
            Dim ThisRow As Integer = g.RowDefinitions.Count - 1
            g.RowDefinitions(ThisRow).Height = New GridLength(RowH)

            ' The team border is placed first, and the heading text then goes into the same row.
            Display_BoxScore.AddTeamBorder(g, ThisRow, 0, .BatTeam)

            m_ShowCards.AddTB(g, "   " & c, FS, ThisRow, 0, Library_Graphics.GetTeamColor(glGA(glData.RTSGame).Team(.BatTeam).id, 1), "LB", 1, 5, 0, 0, "", False)


            ' These titles line up with the five columns set up in GetPBP's grid.
            g.RowDefinitions.Add(New RowDefinition())
            ThisRow = g.RowDefinitions.Count - 1
            g.RowDefinitions(ThisRow).Height = New GridLength(RowH)

            m_ShowCards.AddTB(g, "O/R", FS, ThisRow, 0, Colors.Black, "CU", 1, 1, 0, 0, "", False)
            m_ShowCards.AddTB(g, "RoB", FS, ThisRow, 1, Colors.Black, "CU", 1, 1, 0, 0, "", False)
            m_ShowCards.AddTB(g, "Batter", FS, ThisRow, 2, Colors.Black, "LU", 1, 1, 0, 0, "", False)
            m_ShowCards.AddTB(g, "Play Detail", FS, ThisRow, 3, Colors.Black, "LU", 1, 1, 0, 0, "", False)
            m_ShowCards.AddTB(g, "CB", FS, ThisRow, 4, Colors.Black, "CU", 1, 1, 0, 0, "", False)

        End With

    End Sub

    ''' <summary>
    ''' Adds at most one row per team for the substitutions recorded on play ThisPBP, then a row for
    ''' the runner placed at second to open an extra inning.
    ''' </summary>
    Public Sub ShowPBPSub(g As Grid, ThisPBP As Integer)

        With glGA(glData.RTSGame).PBP(ThisPBP)


            For sb As Integer = 0 To 1
                Dim c As String = .Subs(sb)
                ' Subs(sb) is a run of fixed 10-character records: the type is character 1,
                ' followed by two-digit fields at 3, 5, 7 and 9 read with Val. Len/10 is converted
                ' to an Integer, so a 30-character string holds 3 records.
                Dim Subs As Integer = Len(c) / 10
                Dim S As String = ""
                Dim sp As String
                Dim SubType As Integer
                Dim ToGo As Integer
                Dim BatFor As Integer
                Dim BatType As Integer
                Dim WithBat As Integer

                For sc As Integer = 1 To Subs

                    sp = Mid(c, 1 + (sc - 1) * 10, 10)
                    SubType = Val(Mid(sp, 1, 1))
                    ToGo = Val(Mid(sp, 3, 2))
                    BatFor = Val(Mid(sp, 5, 2))
                    BatType = Val(Mid(sp, 7, 2))
                    WithBat = Val(Mid(sp, 9, 2))

                    ' Types 1 and 2 name the player in BatFor along with who was replaced. Type 3
                    ' adds nothing, and type 5 is skipped when BatType is 1.
                    Select Case SubType
                        Case 1
                            If S <> "" Then S = S & ", "
                            S = S & glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(sb).BatRosterID(BatFor)).UID).sNameF & " batting for " & Display_BoxScore.fGetSubbed(BatFor, sb)
                        Case 2
                            If S <> "" Then S = S & ", "
                            S = S & glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(sb).BatRosterID(BatFor)).UID).sNameF & " running for " & Display_BoxScore.fGetSubbed(BatFor, sb)
                        Case 3
                        ' Type 4 names the player in BatFor and uses WithBat as the fielding
                        ' position, while types 5 and 9 take the player from WithBat instead.
                        Case 4
                            If S <> "" Then S = S & ", "
                            S = S & glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(sb).BatRosterID(BatFor)).UID).sNameF
                            S = S & " inserted at " & Library_Baseball.fGetFPosLong(WithBat)
                        Case 5
                            If BatType <> 1 Then

                                If S <> "" Then S = S & ", "
                                S = S & glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(sb).BatRosterID(WithBat)).UID).sNameF
                                S = S & " playing " & Library_Baseball.fGetFPosLong(BatType)

                            End If
                        Case 9
                            If S <> "" Then S = S & ", "
                            S = S & glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(sb).BatRosterID(WithBat)).UID).sNameF
                            S = S & " batting in DH spot"
                    End Select

                Next

                ' All of one team's changes on this play share a single comma-separated row, and a
                ' team with none gets no row.
                If S <> "" Then
                    g.RowDefinitions.Add(New RowDefinition())
                    g.RowDefinitions(g.RowDefinitions.Count - 1).Height = New GridLength(RowH)
                    m_ShowCards.AddTB(g, S, FS, g.RowDefinitions.Count - 1, 2, Colors.Black, "LI", 1, 4, 0, 0, "", False)
                End If

            Next

            'Extra inning (not included in boxscore yet)
            If .Inns > 7 Then
                ' Only the first play of a half-inning past the seventh qualifies: the previous
                ' play must be from an earlier inning, or from the other team in the same inning.
                ' .Base(2) holds a BatStats index that is mapped to the player the same way as the
                ' batter column.
                If glGA(glData.RTSGame).PBP(ThisPBP - 1).Inns <> .Inns Or (glGA(glData.RTSGame).PBP(ThisPBP - 1).Inns = .Inns And glGA(glData.RTSGame).PBP(ThisPBP - 1).BatTeam <> .BatTeam) Then
                    If .Base(2) > 0 Then
                        Dim tB As Integer = glGA(glData.RTSGame).Team(.BatTeam).BatStats(.Base(2)).ID
                        Dim sLine As String = glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(.BatTeam).BatRosterID(tB)).UID).sNameF & " running at second base to start extra inning"

                        g.RowDefinitions.Add(New RowDefinition())
                        g.RowDefinitions(g.RowDefinitions.Count - 1).Height = New GridLength(RowH)
                        m_ShowCards.AddTB(g, sLine, FS, g.RowDefinitions.Count - 1, 2, Colors.Black, "LI", 1, 4, 0, 0, "", False)

                    End If
                End If
            End If

        End With

    End Sub

End Module
