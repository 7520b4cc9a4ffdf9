' Builds the WPF box-score screen for the game at glGA(glData.RTSGame). The screen has a header
' (matchup, park, date, navigation buttons, linescore, decisions) and a two-column grid of batting
' and pitching tables, followed by text notes on hits, sacrifices, fielding, base running and
' pitching events. Each note comes from an fGet* function. When Scored is not 1 it walks the
' play-by-play list PBP to name the pitchers, runners and fielders in each event; when Scored is 1
' it hands off to an fGetAlt* function that reads only each player's game totals. The figure in
' parentheses is that player's Stat_Tracking or Track_* value plus the game's count. BoxClick
' dispatches the header buttons, and every header build replaces the shared scroll-button panel
' that BoxClick shows or hides.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Module Display_BoxScore

    ''' <summary>
    ''' Viewer for the box grid; DisplayBoxscore replaces it on every call.
    ''' </summary>
    Private svBox As ScrollViewer
    ''' <summary>
    ''' Viewer for the play-by-play view; only DisplayPBP assigns it, and BoxScroll dereferences it,
    ''' so BoxScroll needs DisplayPBP to have run first.
    ''' </summary>
    Private svPBP As ScrollViewer
    Private mShowPBP As Boolean
    ''' <summary>
    ''' The three font sizes are evaluated once, when the module is first used. Later calls reuse
    ''' these values rather than asking GetFontSize again.
    ''' </summary>
    Private FVS As Integer = GetFontSize(10, False)
    Private FS As Integer = GetFontSize(11, False)
    Private FL As Integer = GetFontSize(14, False)
    ''' <summary>
    ''' Result of GetSeriesStats, kept so that DisplayPBP can build the same header (with or without
    ''' the Series Stats button) as the last box display.
    ''' </summary>
    Private mSS As Boolean = False
    ''' <summary>
    ''' The header's scroll-button strip. GetBoxHeader replaces it each time a header is built, so
    ''' BoxClick must change its visibility only after the Display call has made the new one.
    ''' </summary>
    Private mStkScroll As StackPanel

    ''' <summary>
    ''' Rebuilds the whole box score in one of two dock panels. The header docks at the top. A
    ''' scroll viewer fills the rest, holding a 6-row, 2-column grid: batters in row 0, batting
    ''' notes row 1, fielding row 2, base running row 3, pitchers row 4 and game pitching notes row
    ''' 5. Column 0 is Team(0) and column 1 is Team(1).
    ''' </summary>
    Public Sub DisplayBoxscore(bSeason As Boolean)
        Dim dp As DockPanel = glSeasonW.dp_boxscore
        ' Refreshed on every display so the header's Series Stats button reflects the current
        ' state.
        mSS = GetSeriesStats()
        ' bSeason selects the stadium-screen panel. Only the non-stadium path calls
        ' SetParkDisplay.
        If bSeason Then
            dp = glSeasonW.dp_stadiumboxscore
        Else
            SetParkDisplay(False, 1, True)
        End If
        With dp
            ' Clearing first makes repeated calls replace the previous header and grid instead of
            ' stacking them.
            .Children.Clear()
            .Children.Add(GetBoxHeader(mSS))

            svBox = New ScrollViewer
            svBox.VerticalScrollBarVisibility = ScrollBarVisibility.Auto
            svBox.Background = Brushes.White
            svBox.MaxWidth = 1024

            Dim g As New Grid
            For i = 0 To 5
                g.RowDefinitions.Add(New RowDefinition)
            Next
            g.ColumnDefinitions.Add(New ColumnDefinition)
            g.ColumnDefinitions.Add(New ColumnDefinition)

            ' GetBoxBatters and GetBoxPitchers set their own row and column, so adding them is
            ' enough. The GetBox* subs for the note sections place themselves inside G and add
            ' themselves only when they have text.
            g.Children.Add(GetBoxBatters(0))
            g.Children.Add(GetBoxBatters(1))

            GetBoxBatting(g, 0)
            GetBoxBatting(g, 1)

            GetBoxFielding(g, 0)
            GetBoxFielding(g, 1)

            GetBoxBaseRunning(g, 0)
            GetBoxBaseRunning(g, 1)

            g.Children.Add(GetBoxPitchers(0))
            g.Children.Add(GetBoxPitchers(1))

            ' Pitching notes are game-wide rather than per team, so there is a single call and it
            ' fills column 0 of row 5.
            GetBoxPitching(g)

            svBox.Content = g
            .Children.Add(svBox)
        End With
    End Sub

    ''' <summary>
    ''' Adds the batting-notes block for team iT (0 or 1) to row 1 of G. A header row is followed by
    ''' one "Label : text" row for each of 13 stats that yields non-empty text. Label i comes from
    ''' sDesc(i - 1).
    ''' </summary>
    Public Sub GetBoxBatting(G As Grid, iT As Integer)
        Dim gB As New Grid
        With gB
            ' Grid.SetRow and Grid.SetColumn are attached properties, so setting them before gB
            ' joins G is enough for G to place it.
            Grid.SetRow(gB, 1)
            Grid.SetColumn(gB, iT)
            .VerticalAlignment = VerticalAlignment.Top
            .Margin = New Thickness(10, 20, 10, 10)
        End With

        ' Becomes True once any stat row is added; the block, header included, is added to G only
        ' then.
        Dim bShown As Boolean = False
        gB.RowDefinitions.Add(New RowDefinition)

        ' Row 0 is the team-coloured header: AddTeamBorder paints the background in team colour 2,
        ' and AddTB writes the title in team colour 1.
        AddTeamBorder(gB, 0, 0, iT)
        AddTB(gB, " Batting", FS, 0, 0, GetTeamColor(glGA(glData.RTSGame).Team(iT).id, 1), "LB", 1, 1, 0, 0, "", False)

        For i = 1 To 13
            Dim sX As String = ""
            ' The row numbers map to functions through their arguments. Passes 1 to 3 call
            ' fGetHits with sWhich 2, 3, 4, for 2B, 3B and HR. Passes 4 to 7 call fGetHBP_Bat with
            ' sWhich 4 to 7, for HBP, SH, SF and IBB. Passes 9 and 10 call it with sWhich 8 and 9,
            ' for GIDP and RBI.
            Select Case i
                Case 1 To 3
                    sX = fGetHits(iT, i + 1)
                Case 4 To 7
                    sX = fGetHBP_Bat(iT, i)
                Case 8
                    sX = fGetTB(iT)
                Case 9, 10
                    sX = fGetHBP_Bat(iT, i - 1)
                Case 11
                    sX = fGet2OutRBI(iT)
                Case 12
                    ' LOB is formatted even when it is zero, so the Team LOB row always has text
                    ' and the batting block is always shown.
                    sX = Format(glGA(glData.RTSGame).Team(iT).LOB, "")
                Case 13
                    sX = fGetWithRISP(iT)
            End Select
            ' An empty string means "nothing to report". The row is skipped, and the next row that
            ' is shown takes the next grid row, so no gaps appear.
            If sX <> "" Then
                gB.RowDefinitions.Add(New RowDefinition)
                Dim tbDesc = New TextBlock
                With tbDesc
                    .TextWrapping = TextWrapping.Wrap
                    .HorizontalAlignment = HorizontalAlignment.Left
                    ' The row just added is the last RowDefinition, so Count - 1 is its index.
                    Grid.SetRow(tbDesc, gB.RowDefinitions.Count - 1)
                    .Margin = New Thickness(4)
                    bShown = True

                    ' The label order must match the Select Case order above: pass i reads sDesc(i
                    ' - 1).
                    Dim sDesc() As String = Split("2B*3B*HR*HBP*SH*SF*IBB*TB*GIDP*RBI*2-Out RBI*Team LOB*With RISP", "*")
                    Dim bTitle As New Bold(New Run(sDesc(i - 1) & " : "))
                    bTitle.Foreground = Brushes.Black : bTitle.Background = Brushes.Transparent : bTitle.FontSize = FS
                    .Inlines.Add(bTitle)

                    Dim rno As New Run(sX)
                    rno.Foreground = Brushes.Black : rno.Background = Brushes.Transparent : rno.FontSize = FS
                    .Inlines.Add(rno)
                End With
                gB.Children.Add(tbDesc)
            End If
        Next
        ' When no row had text, gB and its header are discarded.
        If bShown Then G.Children.Add(gB)
    End Sub

    ''' <summary>
    ''' Adds the game's pitching notes to row 5, column 0 of G. The rows are balks, wild pitches,
    ''' IBB, HBP, pickoffs by pitchers, called-game inning, time of game and MVP. The fGet* calls
    ''' use their default sTeam of -1, so both teams are included.
    ''' </summary>
    Public Sub GetBoxPitching(G As Grid)
        Dim gB As New Grid
        With gB
            Grid.SetRow(gB, 5)
            Grid.SetColumn(gB, 0)
            .VerticalAlignment = VerticalAlignment.Top
            .Margin = New Thickness(10, 20, 10, 10)
        End With

        Dim bShown As Boolean = False
        ' Row 0 is left empty; unlike the batting block, this section has no team header.
        gB.RowDefinitions.Add(New RowDefinition)

        For i = 1 To 8
            Dim sX As String = ""
            Select Case i
                Case 1
                    sX = fGetBalk_Box()
                Case 2
                    sX = fGetWP_Box()
                Case 3
                    sX = fGetIBB_Box()
                Case 4
                    sX = fGetHBP_Box()
                Case 5
                    sX = fGetPO_P()
                Case 6
                    ' Called > 0 marks the game as called, and inn_2020 supplies the inning,
                    ' formatted through fGetTH.
                    If glGA(glData.RTSGame).Called > 0 Then
                        sX = "Game Called in " & fGetTH(glGA(glData.RTSGame).inn_2020) & "."
                    End If
                Case 7
                    ' GameLength is in minutes and is split into hours and zero-padded minutes.
                    ' For example, 185 gives Int(185 / 60) = 3 and 185 - 180 = 5, which pads to
                    ' "05", so the text is "3:05".
                    sX = Format(Int(glScheduleDB(glGA(glData.RTSGame).id).GameLength / 60), "")
                    ' Because time of game always yields text, the pitching block is always shown.
                    sX = sX & ":" & Right("00" & Format(glScheduleDB(glGA(glData.RTSGame).id).GameLength - (Int(glScheduleDB(glGA(glData.RTSGame).id).GameLength / 60) * 60), ""), 2)
                Case 8
                    If glScheduleDB(glGA(glData.RTSGame).id).MVPString = "" Then
                        sX = ""
                    Else
                        ' The first five characters of MVPString are dropped and the remainder is
                        ' shown.
                        sX = Right(glScheduleDB(glGA(glData.RTSGame).id).MVPString, Len(glScheduleDB(glGA(glData.RTSGame).id).MVPString) - 5)
                    End If
            End Select
            If sX <> "" Then
                gB.RowDefinitions.Add(New RowDefinition)
                Dim tbDesc = New TextBlock
                With tbDesc
                    .TextWrapping = TextWrapping.Wrap
                    .HorizontalAlignment = HorizontalAlignment.Left
                    Grid.SetRow(tbDesc, gB.RowDefinitions.Count - 1)
                    .Margin = New Thickness(4)
                    bShown = True

                    ' The label order must match the Select Case passes 1 to 8.
                    Dim sDesc() As String = Split("Balks*WP*IBB*HBP*PO*Called*Time of Game*MVP", "*")
                    Dim bTitle As New Bold(New Run(sDesc(i - 1) & " : "))
                    bTitle.Foreground = Brushes.Black : bTitle.Background = Brushes.Transparent : bTitle.FontSize = FS
                    .Inlines.Add(bTitle)

                    Dim rno As New Run(sX)
                    rno.Foreground = Brushes.Black : rno.Background = Brushes.Transparent : rno.FontSize = FS
                    .Inlines.Add(rno)
                End With
                gB.Children.Add(tbDesc)
            End If
        Next
        If bShown Then G.Children.Add(gB)
    End Sub

    ''' <summary>
    ''' Lists pitchers who issued plays with Result 13, the code fGetHBP_Bat uses for the IBB row.
    ''' The format is "P.Name 2 (total, B.Bat, 2 B.Other); ...". sTeam -1 means both teams;
    ''' otherwise it names the fielding team, since the check is sTeam = 1 - BatTeam.
    ''' </summary>
    Public Function fGetIBB_Box(Optional ByVal sTeam As Integer = -1) As String
        ' A game with Scored = 1 skips the play walk and uses per-pitcher game totals, which carry
        ' no batter names.
        If glGA(glData.RTSGame).Scored = 1 Then
            Return fGetAltPitch(3, sTeam)
        Else
            ' The function name is the accumulator. It starts empty and each pitcher's group is
            ' appended.
            fGetIBB_Box = ""
            Dim iPRef As Integer, bFName(40) As String, sPlayerCount As Integer
            Dim sPlayerName(40) As String, iBRef As Integer, drom As String
            Dim ic As Integer, lcp As String, ics As Integer
            Dim zx As String = ""
            Dim func(40) As String
            Dim decu(40) As Integer
            Dim iPid2 As Integer

            ' Running totals indexed by pitcher roster ID, so roster IDs must stay within 0 to
            ' 10000. The per-event arrays hold indexes 1 to 40, so at most 40 matching plays fit.
            Dim eus(10000)

            ' Index 0 of PBP is skipped; plays are read from 1.
            For i = 1 To glGA(glData.RTSGame).PBP.Count - 1
                With glGA(glData.RTSGame).PBP(i)
                    If .Result = 13 And (sTeam = -1 Or sTeam = 1 - .BatTeam) Then
                        sPlayerCount = sPlayerCount + 1
                        ' The pitcher belongs to the team not batting (1 - BatTeam).
                        ' PitchStats(.Pitcher).id indexes PitchRosterID, which indexes
                        ' glPitchersDB.
                        iPRef = glGA(glData.RTSGame).Team(1 - .BatTeam).PitchStats(.Pitcher).id
                        sPlayerName(sPlayerCount) = Trim(Left(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(iPRef)).cName, 1)) & "." & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(iPRef)).sName)

                        iBRef = glGA(glData.RTSGame).Team(.BatTeam).BatStats(.Batter).id
                        bFName(sPlayerCount) = Trim(Left(glBattersDB(glGA(glData.RTSGame).Team(.BatTeam).BatRosterID(iBRef)).cName, 1)) & "." & Trim(glBattersDB(glGA(glData.RTSGame).Team(.BatTeam).BatRosterID(iBRef)).sName)

                        iPid2 = glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(iPRef)
                        ' The total is seeded from Track_IBB on the pitcher's first event, then
                        ' raised by one per event. After the loop it holds Track_IBB plus the
                        ' number of plays found. If Track_IBB is 0, the reseed on later events
                        ' writes 0 again, so the result is unchanged.
                        If eus(iPid2) = 0 Then eus(iPid2) = glGA(glData.RTSGame).Team(1 - .BatTeam).PitchStats(.Pitcher).Track_IBB
                        eus(iPid2) = eus(iPid2) + 1

                        ' Remembers which roster ID's total belongs to event sPlayerCount, for
                        ' printing.
                        decu(sPlayerCount) = iPid2
                    End If
                End With
            Next
            ' Grouping pass. The first unconsumed event of each pitcher opens a group. Every later
            ' event with the same pitcher name is blanked so it cannot open another. An event
            ' already blanked leaves zx empty and adds nothing.
            For i = 1 To sPlayerCount
                If sPlayerName(i) <> "" Then
                    drom = sPlayerName(i)
                    zx = drom
                    ic = 1
                    ' ic counts this pitcher's events from here on. Earlier ones were consumed, so
                    ' this is the pitcher's whole total.
                    For n = i + 1 To sPlayerCount
                        If sPlayerName(n) = drom Then
                            ic = ic + 1
                        End If
                    Next
                    If ic > 1 Then zx = zx & " " & Format(ic, "")
                    ' For example, pitcher A.P with three plays, two to B.X and one to C.Y, and a
                    ' seed of 4, gives "A.P 3 (7,  2  B.X,  C.Y); ". The count appears only when
                    ' greater than 1.
                    zx = zx & " (" & Format(eus(decu(i)), "") & ", "
                    ' Within the group, each distinct batter is printed once. Later events for the
                    ' same pitcher and batter raise ics and are blanked so they are not printed
                    ' again.
                    For n = i To sPlayerCount
                        lcp = ""
                        If sPlayerName(n) = drom Then
                            sPlayerName(n) = ""
                            lcp = bFName(n)
                            ics = 1
                            For n2 = n + 1 To sPlayerCount
                                If sPlayerName(n2) = drom Then
                                    If bFName(n2) = lcp Then
                                        ics = ics + 1
                                        sPlayerName(n2) = ""
                                    End If
                                End If
                            Next
                        End If
                        If lcp <> "" Then
                            If ics > 1 Then zx = zx & Format(ics, "") & " "
                            zx = zx & " " & lcp & ", "
                        End If
                    Next
                End If
                If zx <> "" Then
                    ' The trailing ", " is removed before the group is closed with "); ".
                    zx = Left(zx, Len(zx) - 2)
                    zx = zx & "); "
                End If
                fGetIBB_Box = fGetIBB_Box & zx
                zx = ""
            Next
            ' No matching plays gives "None."; otherwise the final "; " becomes ".".
            If sPlayerCount = 0 Then
                fGetIBB_Box = "None."
            Else
                fGetIBB_Box = Left(fGetIBB_Box, Len(fGetIBB_Box) - 2)
                fGetIBB_Box = fGetIBB_Box & "."
            End If
        End If
    End Function
    ''' <summary>
    ''' Same algorithm as fGetIBB_Box, for plays with Result 14, the code fGetHBP_Bat uses for the
    ''' HBP row. Totals are seeded from Track_HBP, and Scored = 1 falls back to fGetAltPitch case 4.
    ''' </summary>
    Public Function fGetHBP_Box(Optional ByVal sTeam As Integer = -1) As String
        If glGA(glData.RTSGame).Scored = 1 Then
            Return fGetAltPitch(4, sTeam)
        Else
            fGetHBP_Box = ""
            Dim iPRef As Integer, bFName(40) As String, sPlayerCount As Integer
            Dim sPlayerName(40) As String, iBRef As Integer, drom As String
            Dim ic As Integer, lcp As String, ics As Integer
            Dim zx As String = ""
            Dim func(40) As String
            Dim decu(40) As Integer
            Dim iPid2 As Integer

            ' Totals by pitcher roster ID (0 to 10000). The event arrays allow at most 40 plays.
            Dim eus(10000) As Single
            For i = 1 To glGA(glData.RTSGame).PBP.Count - 1
                With glGA(glData.RTSGame).PBP(i)
                    If .Result = 14 And (sTeam = -1 Or sTeam = 1 - .BatTeam) Then
                        sPlayerCount = sPlayerCount + 1
                        iPRef = glGA(glData.RTSGame).Team(1 - .BatTeam).PitchStats(.Pitcher).id
                        sPlayerName(sPlayerCount) = Trim(Left(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(iPRef)).cName, 1)) & "." & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(iPRef)).sName)

                        iBRef = glGA(glData.RTSGame).Team(.BatTeam).BatStats(.Batter).id
                        bFName(sPlayerCount) = Trim(Left(glBattersDB(glGA(glData.RTSGame).Team(.BatTeam).BatRosterID(iBRef)).cName, 1)) & "." & Trim(glBattersDB(glGA(glData.RTSGame).Team(.BatTeam).BatRosterID(iBRef)).sName)

                        iPid2 = glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(iPRef)
                        ' The seed is taken once per pitcher, and each play adds one.
                        If eus(iPid2) = 0 Then eus(iPid2) = glGA(glData.RTSGame).Team(1 - .BatTeam).PitchStats(.Pitcher).Track_HBP
                        eus(iPid2) = eus(iPid2) + 1

                        decu(sPlayerCount) = iPid2
                    End If
                End With
            Next
            ' Groups events by pitcher name and then by batter, exactly as in fGetIBB_Box.
            For i = 1 To sPlayerCount
                If sPlayerName(i) <> "" Then
                    drom = sPlayerName(i)
                    zx = drom
                    ic = 1
                    For n = i + 1 To sPlayerCount
                        If sPlayerName(n) = drom Then
                            ic = ic + 1
                        End If
                    Next
                    If ic > 1 Then zx = zx & " " & Format(ic, "")
                    ' eus is Single, and Format of a whole-valued Single prints without decimals.
                    zx = zx & " (" & Format(eus(decu(i)), "") & ", "
                    For n = i To sPlayerCount
                        lcp = ""
                        If sPlayerName(n) = drom Then
                            sPlayerName(n) = ""
                            lcp = bFName(n)
                            ics = 1
                            For n2 = n + 1 To sPlayerCount
                                If sPlayerName(n2) = drom Then
                                    If bFName(n2) = lcp Then
                                        ics = ics + 1
                                        sPlayerName(n2) = ""
                                    End If
                                End If
                            Next
                        End If
                        If lcp <> "" Then
                            If ics > 1 Then zx = zx & Format(ics, "") & " "
                            zx = zx & " " & lcp & ", "
                        End If
                    Next
                End If
                If zx <> "" Then
                    zx = Left(zx, Len(zx) - 2)
                    zx = zx & "); "
                End If
                fGetHBP_Box = fGetHBP_Box & zx
                zx = ""
            Next
            ' As in fGetIBB_Box, an empty result becomes "None." and a non-empty one ends with
            ' ".".
            If sPlayerCount = 0 Then
                fGetHBP_Box = "None."
            Else
                fGetHBP_Box = Left(fGetHBP_Box, Len(fGetHBP_Box) - 2)
                fGetHBP_Box = fGetHBP_Box & "."
            End If
        End If
    End Function
    ''' <summary>
    ''' Lists pickoffs made by the pitcher as "P.Name(3; R.Runner, 2nd Base), ...". These are plays
    ''' with Result 20 or 25, first fielder position 1 and no throwing error. sTeam filters on the
    ''' fielding team, -1 meaning both. With Scored = 1 the result comes from fGetAltPO_P instead.
    ''' </summary>
    Public Function fGetPO_P(Optional ByVal sTeam As Integer = -1) As String
        Dim iBaseMan As Integer
        Dim sPos As String = ""
        Dim iPOCount As Integer
        ' Per-pitcher running pickoff totals keyed by the trimmed UIDS string. The dictionary
        ' lives for one call only.
        Dim dPOTotal As New System.Collections.Generic.Dictionary(Of String, Integer)
        If glGA(glData.RTSGame).Scored = 1 Then
            Return fGetAltPO_P(sTeam)
        Else
            fGetPO_P = ""
            Dim X As Integer, Y As Integer
            Dim sName1 As String
            Dim sName2 As String, bRef As Integer, iRef As Integer, bFName As String

            For X = 1 To glGA(glData.RTSGame).PBP.Count - 1
                With glGA(glData.RTSGame).PBP(X)
                    If sTeam = -1 Or sTeam = 1 - .BatTeam Then
                        If (.Result = 20 Or .Result = 25) And .Fielder(1) = 1 And Not .ThrowError Then
                            ' The name printed first is the batter-database record for the first
                            ' fielder, FielderID_Box(1), not the PitchStats entry.
                            sName2 = Trim(Left(glBattersDB(.FielderID_Box(1)).cName, 1)) & "." & Trim(glBattersDB(.FielderID_Box(1)).sName)
                            sName2 = sName2 & "("
                            bRef = glGA(glData.RTSGame).Team(1 - .BatTeam).PitchStats(.Pitcher).id
                            sName1 = glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(bRef)).UIDS
                            ' The count is seeded once per pitcher from the fielding team's BatStats
                            ' entry whose UIDS matches the pitcher's (Track_PO, or 0 if none), and
                            ' each pickoff adds one.
                            iPOCount = 0
                            For Y = 1 To glGA(glData.RTSGame).Team(1 - .BatTeam).BatStats.Count - 1
                                iRef = glGA(glData.RTSGame).Team(1 - .BatTeam).BatStats(Y).id
                                bFName = glBattersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).BatRosterID(iRef)).UIDS
                                If Trim(sName1) = Trim(bFName) Then
                                    iPOCount = glGA(glData.RTSGame).Team(1 - .BatTeam).BatStats(Y).Track_PO
                                    Exit For
                                End If
                            Next
                            ' A dictionary entry is created only on the pitcher's first pickoff,
                            ' so the seed is read once per pitcher even though the lookup loop
                            ' runs for every play.
                            If Not dPOTotal.ContainsKey(Trim(sName1)) Then dPOTotal(Trim(sName1)) = iPOCount
                            dPOTotal(Trim(sName1)) = dPOTotal(Trim(sName1)) + 1
                            iPOCount = dPOTotal(Trim(sName1))
                            sName2 = sName2 & Format(iPOCount, "") & "; "
                            ' The second fielder's position picks the base. 5 means the runner in
                            ' Base(3), 4 or 6 the runner in Base(2), and 3 the runner in Base(1).
                            ' Any other value leaves iBaseMan and sPos as they were on the
                            ' previous pickoff, because both are declared outside the loop.
                            Select Case .Fielder(2)
                                Case 5
                                    iBaseMan = glGA(glData.RTSGame).Team(.BatTeam).BatStats(.Base(3)).id
                                    sPos = ", 3rd Base)"
                                Case 4, 6
                                    iBaseMan = glGA(glData.RTSGame).Team(.BatTeam).BatStats(.Base(2)).id
                                    sPos = ", 2nd Base)"
                                Case 3
                                    iBaseMan = glGA(glData.RTSGame).Team(.BatTeam).BatStats(.Base(1)).id
                                    sPos = ", 1st Base)"
                            End Select

                            ' Base(n) holds a BatStats index of the batting team. Its id maps
                            ' through BatRosterID, and a result of 0 leaves the runner's name out.
                            iBaseMan = glGA(glData.RTSGame).Team(.BatTeam).BatRosterID(iBaseMan)
                            If iBaseMan > 0 Then
                                sName2 = sName2 & Trim(Left(glBattersDB(iBaseMan).cName, 1)) & "." & Trim(glBattersDB(iBaseMan).sName)
                            End If
                            sName2 = sName2 & sPos

                            ' Pickoffs are joined with ", " in play order.
                            If fGetPO_P = "" Then
                                fGetPO_P = fGetPO_P & sName2
                            Else
                                fGetPO_P = fGetPO_P & ", " & sName2
                            End If
                        End If
                    End If
                End With
            Next
            ' No pickoffs gives "None."; otherwise the list ends with ".".
            If fGetPO_P = "" Then
                fGetPO_P = "None."
            Else
                fGetPO_P = fGetPO_P & "."
            End If
        End If
    End Function
    ''' <summary>
    ''' Totals-only pickoff list used when Scored = 1. It reads each player's Field.PO, counting
    ''' only players whose OrigPos is 1, and gives "PO: A.Name 2 (5); B.Name (3)." or "" when none.
    ''' sTeam -1 takes both teams; 0 or 1 takes one team's BatStats.
    ''' </summary>
    Public Function fGetAltPO_P(sTeam As Integer) As String
        Dim bFName(40) As String, iTemp2 As Integer, iPH3 As Integer
        Dim bFullName As String, iFName(40) As Integer
        Dim iPH As Integer, iBatTeam As Integer, iBRef As Integer, sB As String = "", Z As Integer
        Z = 0

        ' Totals are indexed by batter roster ID, so IDs must fit in 0 to 10000. At most 40 listed
        ' players fit.
        Dim iBN(40) As Integer, dHits(10000) As Single, iBN2 As Integer

        fGetAltPO_P = "PO: "
        For Z = 0 To 1
            If sTeam = -1 Or sTeam = Z Then
                iBatTeam = Z
                For iH2 = 1 To glGA(glData.RTSGame).Team(iBatTeam).BatStats.Count - 1
                    iBN2 = glGA(glData.RTSGame).Team(iBatTeam).BatStats(iH2).Field.PO
                    ' Putouts of players whose original position is not 1 are zeroed, so those
                    ' players are skipped.
                    If glGA(glData.RTSGame).Team(iBatTeam).BatStats(iH2).Field.OrigPos <> 1 Then iBN2 = 0

                    iPH3 = 18 'po

                    If iBN2 > 0 Then
                        iPH = iPH + 1
                        iBRef = glGA(glData.RTSGame).Team(iBatTeam).BatStats(iH2).id 'ref in batstats 

                        iBN(iPH) = iBN2

                        bFName(iPH) = Trim(Left(glBattersDB(glGA(glData.RTSGame).Team(iBatTeam).BatRosterID(iBRef)).cName, 1)) & "." & Trim(glBattersDB(glGA(glData.RTSGame).Team(iBatTeam).BatRosterID(iBRef)).sName)
                        iTemp2 = glGA(glData.RTSGame).Team(iBatTeam).BatRosterID(iBRef)

                        'Variables in Row
                        dHits(iTemp2) = glGA(glData.RTSGame).Team(iBatTeam).BatStats(iH2).Stat_Tracking(iPH3)
                        ' Total = Stat_Tracking(18) + game count. For example, a tracked value of
                        ' 3 plus 2 in this game shows "(5)".
                        dHits(iTemp2) = dHits(iTemp2) + iBN(iPH)

                        iFName(iPH) = iTemp2 'Display Row
                    End If
                Next
            End If
        Next


        ' Players appear in BatStats order, team 0 before team 1, without sorting.
        For iH = 1 To iPH
            If bFName(iH) <> "" Then
                bFullName = bFName(iH)
                sB = bFullName
                If iBN(iH) > 1 Then sB = sB & " " & Format(iBN(iH), "")
                ' Appending ", " and then cutting two characters leaves just the total before ");
                ' ".
                sB = sB & " (" & Format(dHits(iFName(iH)), "") & ", "
                If sB <> "" Then
                    sB = Left(sB, Len(sB) - 2)
                    sB = sB & "); "
                End If
                fGetAltPO_P = fGetAltPO_P & sB
                sB = ""
            End If
        Next
        ' No qualifying player returns "" (the "PO: " prefix is dropped); otherwise the final "; "
        ' becomes ".".
        If iPH = 0 Then
            fGetAltPO_P = ""
        Else
            fGetAltPO_P = Left(fGetAltPO_P, Len(fGetAltPO_P) - 2)
            fGetAltPO_P = fGetAltPO_P & "."
        End If

    End Function

    ''' <summary>
    ''' Wild pitches per pitcher as "A.Name 2 (7); B.Name (1).". The game count comes from wp(0) and
    ''' the figure in parentheses from wp(0) + Track_WP. Within each team, pitchers are sorted by
    ''' game count, highest first. sTeam -1 covers team 0 then team 1. Scored = 1 uses fGetAltPitch
    ''' case 2.
    ''' </summary>
    Public Function fGetWP_Box(Optional ByVal sTeam As Integer = -1) As String
        If glGA(glData.RTSGame).Scored = 1 Then
            Return fGetAltPitch(2, sTeam)
        Else
            fGetWP_Box = ""
            ' The name and count arrays are indexed by PitchStats position, so a team may have at
            ' most 50 PitchStats entries.
            Dim bTeam As Integer, bFT(50) As Integer, bTeamRef As Integer
            Dim bFName(50) As String, iTemp As Integer, bFT2(50) As Integer, bS As String
            Dim bOrder As Boolean, zX As Integer
            Dim dwp As New c_PitchStats

            For bTeam = 0 To 1
                If sTeam = -1 Or sTeam = bTeam Then

                    For bTeamRef = 1 To glGA(glData.RTSGame).Team(bTeam).PitchStats.Count - 1
                        dwp = glGA(glData.RTSGame).Team(bTeam).PitchStats(bTeamRef)
                        zX = glGA(glData.RTSGame).Team(bTeam).PitchStats(bTeamRef).id
                        bFName(bTeamRef) = Left(glPitchersDB(glGA(glData.RTSGame).Team(bTeam).PitchRosterID(zX)).cName, 1) & "." & Trim(glPitchersDB(glGA(glData.RTSGame).Team(bTeam).PitchRosterID(zX)).sName)
                        bFT(bTeamRef) = dwp.wp(0)
                        ' bFT2 is computed before sorting and swapped together with bFT and
                        ' bFName, so each total stays with its pitcher.
                        bFT2(bTeamRef) = bFT(bTeamRef) + dwp.Track_WP
                    Next

                    ' Bubble sort in descending order. A swap happens only on strict less-than, so
                    ' pitchers with equal counts keep their PitchStats order. The pass repeats
                    ' until it makes no swap.
                    Do
                        bOrder = True
                        ' Comparing each entry with the next up to Count - 2 covers indexes 1 to
                        ' Count - 1.
                        For bTeamRef = 1 To glGA(glData.RTSGame).Team(bTeam).PitchStats.Count - 2
                            If bFT(bTeamRef) < bFT(bTeamRef + 1) Then
                                iTemp = bFT(bTeamRef)
                                bFT(bTeamRef) = bFT(bTeamRef + 1)
                                bFT(bTeamRef + 1) = iTemp
                                iTemp = bFT2(bTeamRef)
                                bFT2(bTeamRef) = bFT2(bTeamRef + 1)
                                bFT2(bTeamRef + 1) = iTemp
                                bS = bFName(bTeamRef)
                                bFName(bTeamRef) = bFName(bTeamRef + 1)
                                bFName(bTeamRef + 1) = bS
                                bOrder = False
                            End If
                        Next bTeamRef
                    Loop While bOrder = False

                    For bTeamRef = 1 To glGA(glData.RTSGame).Team(bTeam).PitchStats.Count - 1
                        ' Pitchers with no wild pitches are left out. A count of 1 is implied, so
                        ' the number is printed only when it is 2 or more.
                        If bFT(bTeamRef) > 0 Then
                            fGetWP_Box = fGetWP_Box & bFName(bTeamRef) & " "
                            If bFT(bTeamRef) > 1 Then fGetWP_Box = fGetWP_Box & Format(bFT(bTeamRef), "") & " "
                            fGetWP_Box = fGetWP_Box & "(" & Format(bFT2(bTeamRef), "") & "); "
                        End If
                    Next bTeamRef

                End If
            Next bTeam
            ' Neither team having any gives "None."; otherwise the final "; " becomes ".".
            If fGetWP_Box = "" Then
                fGetWP_Box = fGetWP_Box & "None."
            Else
                fGetWP_Box = Left(fGetWP_Box, Len(fGetWP_Box) - 2)
                fGetWP_Box = fGetWP_Box & "."
            End If
        End If
    End Function
    ''' <summary>
    ''' Balks per pitcher, built the same way as fGetWP_Box from Balk(0) and Balk(0) + Track_Balk,
    ''' sorted by game count in descending order. Scored = 1 uses fGetAltPitch case 1.
    ''' </summary>
    Public Function fGetBalk_Box(Optional ByVal sTeam As Integer = -1) As String
        If glGA(glData.RTSGame).Scored = 1 Then
            Return fGetAltPitch(1, sTeam)
        Else
            fGetBalk_Box = ""
            Dim iPh As Integer, dTemp As Integer, iPID As Integer, iPh2 As Integer, bFName(50) As String
            Dim bFTeam(50) As Integer, Omen(50) As Integer, A As Boolean, sTemp As String
            For iPh = 0 To 1
                If sTeam = -1 Or sTeam = iPh Then
                    For iPh2 = 1 To glGA(glData.RTSGame).Team(iPh).PitchStats.Count - 1
                        iPID = glGA(glData.RTSGame).Team(iPh).PitchStats(iPh2).id
                        bFName(iPh2) = Left(glPitchersDB(glGA(glData.RTSGame).Team(iPh).PitchRosterID(iPID)).cName, 1) & "." & Trim(glPitchersDB(glGA(glData.RTSGame).Team(iPh).PitchRosterID(iPID)).sName)
                        bFTeam(iPh2) = glGA(glData.RTSGame).Team(iPh).PitchStats(iPh2).Balk(0)
                        ' Omen holds the total and is swapped together with the game count and the
                        ' name during the sort.
                        Omen(iPh2) = bFTeam(iPh2) + glGA(glData.RTSGame).Team(iPh).PitchStats(iPh2).Track_Balk
                    Next iPh2
                    ' Same stable descending bubble sort as fGetWP_Box, repeated until a pass
                    ' makes no swap.
                    Do
                        A = True
                        For iPh2 = 1 To glGA(glData.RTSGame).Team(iPh).PitchStats.Count - 2
                            If bFTeam(iPh2) < bFTeam(iPh2 + 1) Then
                                dTemp = bFTeam(iPh2)
                                bFTeam(iPh2) = bFTeam(iPh2 + 1)
                                bFTeam(iPh2 + 1) = dTemp
                                dTemp = Omen(iPh2)
                                Omen(iPh2) = Omen(iPh2 + 1)
                                Omen(iPh2 + 1) = dTemp
                                sTemp = bFName(iPh2)
                                bFName(iPh2) = bFName(iPh2 + 1)
                                bFName(iPh2 + 1) = sTemp
                                A = False
                            End If
                        Next iPh2
                    Loop Until A
                    ' Only pitchers with at least one balk are printed, and the count appears only
                    ' when it is above 1.
                    For iPh2 = 1 To glGA(glData.RTSGame).Team(iPh).PitchStats.Count - 1
                        If bFTeam(iPh2) > 0 Then
                            fGetBalk_Box = fGetBalk_Box & bFName(iPh2) & " "
                            If bFTeam(iPh2) > 1 Then fGetBalk_Box = fGetBalk_Box & Format(bFTeam(iPh2), "") & " "
                            fGetBalk_Box = fGetBalk_Box & "(" & Format(Omen(iPh2), "") & "); "
                        End If
                    Next iPh2
                End If
            Next iPh
            If fGetBalk_Box = "" Then
                fGetBalk_Box = fGetBalk_Box & "None."
            Else
                fGetBalk_Box = Left(fGetBalk_Box, Len(fGetBalk_Box) - 2)
                fGetBalk_Box = fGetBalk_Box & "."
            End If
        End If
    End Function

    ''' <summary>
    ''' Totals-only pitcher list used when Scored = 1. sWhich selects the stat: 1 balks, 2 wild
    ''' pitches, 3 IBB, 4 HBP. 5 always yields 0, so nothing is listed for it. Entries read "P.Name
    ''' 2 (total); ". Pitchers are listed in PitchStats order, team 0 before team 1, unsorted.
    ''' </summary>
    Public Function fGetAltPitch(ByVal sWhich As Integer, sTeam As Integer) As String
        Dim bFName(40) As String, iTemp2 As Integer
        Dim bFullName As String = "", iFName(40) As Integer
        Dim iPH As Integer, iBatTeam As Integer, iBRef As Integer, sB As String = "", Z As Integer
        Z = 0

        ' Totals are indexed by pitcher roster ID, so IDs must fit in 0 to 1000. At most 40 listed
        ' pitchers fit.
        Dim iBN(40) As Integer, dHits(1000) As Single, iBN2 As Integer

        ' When nothing is found, the result is " None." with a leading space, because " None." is
        ' appended to this empty string.
        fGetAltPitch = ""
        For Z = 0 To 1
            If sTeam = -1 Or sTeam = Z Then
                iBatTeam = Z
                For iH2 = 1 To glGA(glData.RTSGame).Team(iBatTeam).PitchStats.Count - 1
                    Select Case sWhich
                        Case 1
                            iBN2 = glGA(glData.RTSGame).Team(iBatTeam).PitchStats(iH2).Balk(0)
                        Case 2
                            iBN2 = glGA(glData.RTSGame).Team(iBatTeam).PitchStats(iH2).wp(0)
                        Case 3
                            iBN2 = glGA(glData.RTSGame).Team(iBatTeam).PitchStats(iH2).IBB(0)
                        Case 4
                            iBN2 = glGA(glData.RTSGame).Team(iBatTeam).PitchStats(iH2).HBP(0)
                        Case 5
                            iBN2 = 0
                    End Select
                    ' Pitchers with a zero game count for the chosen stat are skipped.
                    If iBN2 > 0 Then
                        iPH = iPH + 1
                        iBRef = glGA(glData.RTSGame).Team(iBatTeam).PitchStats(iH2).id 'ref in pitchstats 

                        iBN(iPH) = iBN2

                        bFName(iPH) = Trim(Left(glPitchersDB(glGA(glData.RTSGame).Team(iBatTeam).PitchRosterID(iBRef)).cName, 1)) & "." & Trim(glPitchersDB(glGA(glData.RTSGame).Team(iBatTeam).PitchRosterID(iBRef)).sName)
                        iTemp2 = glGA(glData.RTSGame).Team(iBatTeam).PitchRosterID(iBRef)

                        'Variables in Row
                        Select Case sWhich
                            Case 1
                                dHits(iTemp2) = glGA(glData.RTSGame).Team(iBatTeam).PitchStats(iH2).Track_Balk
                            Case 2
                                dHits(iTemp2) = glGA(glData.RTSGame).Team(iBatTeam).PitchStats(iH2).Track_WP
                            Case 3
                                dHits(iTemp2) = glGA(glData.RTSGame).Team(iBatTeam).PitchStats(iH2).Track_IBB
                            Case 4
                                dHits(iTemp2) = glGA(glData.RTSGame).Team(iBatTeam).PitchStats(iH2).Track_HBP
                        End Select

                        ' Total = tracked value + game count. For example, Track_WP 5 and wp(0) 2
                        ' give "P.Name 2 (7)".
                        dHits(iTemp2) = dHits(iTemp2) + iBN(iPH)

                        iFName(iPH) = iTemp2 'Display Row
                    End If
                Next
            End If
        Next


        For iH = 1 To iPH
            If bFName(iH) <> "" Then
                bFullName = bFName(iH)
                sB = bFullName
                If iBN(iH) > 1 Then sB = sB & " " & Format(iBN(iH), "")
                sB = sB & " (" & Format(dHits(iFName(iH)), "") & ", "
                If sB <> "" Then
                    sB = Left(sB, Len(sB) - 2)
                    sB = sB & "); "
                End If
                fGetAltPitch = fGetAltPitch & sB
                sB = ""
            End If
        Next
        ' iPH counts listed pitchers across both teams; when it is non-zero, the final "; "
        ' becomes ".".
        If iPH = 0 Then
            fGetAltPitch = fGetAltPitch & " None."
        Else
            fGetAltPitch = Left(fGetAltPitch, Len(fGetAltPitch) - 2)
            fGetAltPitch = fGetAltPitch & "."
        End If

    End Function
    ''' <summary>
    ''' Adds team iT's fielding block to row 2, with rows DP, TP, E and PB. It follows the same
    ''' show-only-if-any-text rule as GetBoxBatting.
    ''' </summary>
    Public Sub GetBoxFielding(G As Grid, iT As Integer)
        Dim gB As New Grid
        With gB
            Grid.SetRow(gB, 2)
            Grid.SetColumn(gB, iT)
            .VerticalAlignment = VerticalAlignment.Top
            .Margin = New Thickness(10, 20, 10, 10)
        End With

        Dim bShown As Boolean = False
        gB.RowDefinitions.Add(New RowDefinition)
        AddTeamBorder(gB, 0, 0, iT)
        AddTB(gB, " Fielding", FS, 0, 0, GetTeamColor(glGA(glData.RTSGame).Team(iT).id, 1), "LB", 1, 1, 0, 0, "", False)

        For i = 1 To 4
            Dim sX As String = ""
            Select Case i
                ' fGetDP counts plays by the number of outs recorded (NOOuts): 2 for the DP row, 3
                ' for the TP row.
                Case 1
                    sX = fGetDP(iT, 2)
                Case 2
                    sX = fGetDP(iT, 3)
                Case 3
                    sX = fGetErrors_Box(iT)
                Case 4
                    sX = fGetPB(iT)
            End Select
            If sX <> "" Then
                gB.RowDefinitions.Add(New RowDefinition)
                Dim tbDesc = New TextBlock
                With tbDesc
                    .TextWrapping = TextWrapping.Wrap
                    .HorizontalAlignment = HorizontalAlignment.Left
                    Grid.SetRow(tbDesc, gB.RowDefinitions.Count - 1)
                    .Margin = New Thickness(4)
                    bShown = True

                    ' The label order must match the Select Case passes 1 to 4.
                    Dim sDesc() As String = Split("DP*TP*E*PB", "*")
                    Dim bTitle As New Bold(New Run(sDesc(i - 1) & " : "))
                    bTitle.Foreground = Brushes.Black : bTitle.Background = Brushes.Transparent : bTitle.FontSize = FS
                    .Inlines.Add(bTitle)

                    Dim rno As New Run(sX)
                    rno.Foreground = Brushes.Black : rno.Background = Brushes.Transparent : rno.FontSize = FS
                    .Inlines.Add(rno)
                End With
                gB.Children.Add(tbDesc)
            End If
        Next
        If bShown Then G.Children.Add(gB)
    End Sub
    ''' <summary>
    ''' Adds team iT's base-running block to row 3. Only passes 1 to 3 have a case (SB, CS and
    ''' pickoffs of this team's runners); pass 4 leaves sX empty and adds no row.
    ''' </summary>
    Public Sub GetBoxBaseRunning(G As Grid, iT As Integer)
        Dim gB As New Grid
        With gB
            Grid.SetRow(gB, 3)
            Grid.SetColumn(gB, iT)
            .VerticalAlignment = VerticalAlignment.Top
            .Margin = New Thickness(10, 20, 10, 10)
        End With

        Dim bShown As Boolean = False
        gB.RowDefinitions.Add(New RowDefinition)
        AddTeamBorder(gB, 0, 0, iT)
        AddTB(gB, "Base Running", FS, 0, 0, GetTeamColor(glGA(glData.RTSGame).Team(iT).id, 1), "LB", 1, 1, 0, 0, "", False)

        For i = 1 To 4
            Dim sX As String = ""
            Select Case i
                Case 1
                    ' fGetStealBox takes sWhich 1 for stolen bases and 2 for caught stealing.
                    sX = fGetStealBox(iT, 1)
                Case 2
                    sX = fGetStealBox(iT, 2)
                Case 3
                    sX = fGetPO(iT)
            End Select
            If sX <> "" Then
                gB.RowDefinitions.Add(New RowDefinition)
                Dim tbDesc = New TextBlock
                With tbDesc
                    .TextWrapping = TextWrapping.Wrap
                    .HorizontalAlignment = HorizontalAlignment.Left
                    Grid.SetRow(tbDesc, gB.RowDefinitions.Count - 1)
                    .Margin = New Thickness(4)
                    bShown = True

                    ' The label order must match the Select Case passes.
                    Dim sDesc() As String = Split("SB*CS*PO", "*")
                    Dim bTitle As New Bold(New Run(sDesc(i - 1) & " : "))
                    bTitle.Foreground = Brushes.Black : bTitle.Background = Brushes.Transparent : bTitle.FontSize = FS
                    .Inlines.Add(bTitle)

                    Dim rno As New Run(sX)
                    rno.Foreground = Brushes.Black : rno.Background = Brushes.Transparent : rno.FontSize = FS
                    .Inlines.Add(rno)
                End With
                gB.Children.Add(tbDesc)
            End If
        Next
        If bShown Then G.Children.Add(gB)
    End Sub

    ''' <summary>
    ''' Lists team sT's runners picked off, as "R.Runner (2nd Base by F.Fielder), ...". These are
    ''' plays with Result 20 or 25 and no throwing error while sT was batting, whoever the first
    ''' fielder was. Returns "" when there are none.
    ''' </summary>
    Public Function fGetPO(ByVal sT As Integer) As String
        Dim X As Integer
        Dim sName1 As String
        Dim bRef As Integer
        Dim gdo As String = ""

        fGetPO = ""
        For X = 1 To glGA(glData.RTSGame).PBP.Count - 1
            With glGA(glData.RTSGame).PBP(X)
                If .BatTeam = sT Then
                    If (.Result = 20 Or .Result = 25) And Not .ThrowError Then
                        sName1 = ""
                        ' As in fGetPO_P, second fielder position 5 picks the runner in Base(3), 4
                        ' or 6 the runner in Base(2) and 3 the runner in Base(1). Any other value
                        ' keeps bRef and gdo from the previous play.
                        Select Case .Fielder(2)
                            Case 5
                                bRef = glGA(glData.RTSGame).Team(.BatTeam).BatStats(.Base(3)).id
                                gdo = " (3rd Base by "
                            Case 4, 6
                                bRef = glGA(glData.RTSGame).Team(.BatTeam).BatStats(.Base(2)).id
                                gdo = " (2nd Base by "
                            Case 3
                                bRef = glGA(glData.RTSGame).Team(.BatTeam).BatStats(.Base(1)).id
                                gdo = " (1st Base by "
                        End Select
                        bRef = glGA(glData.RTSGame).Team(.BatTeam).BatRosterID(bRef)
                        ' A roster ID of 0 leaves the runner's name out, so the entry begins " (…
                        ' by".
                        If bRef > 0 Then
                            sName1 = Trim(Left(glBattersDB(bRef).cName, 1)) & "." & Trim(glBattersDB(bRef).sName)
                        End If
                        sName1 = sName1 & gdo
                        ' The fielder named is whoever is recorded in FielderID_Box(1), looked up
                        ' directly in glBattersDB.
                        sName1 = sName1 & Trim(Left(glBattersDB(.FielderID_Box(1)).cName, 1)) & "." & Trim(glBattersDB(.FielderID_Box(1)).sName)
                        sName1 = sName1 & ")"

                        If fGetPO = "" Then
                            fGetPO = fGetPO & sName1
                        Else
                            fGetPO = fGetPO & ", " & sName1
                        End If
                    End If
                End If
            End With
        Next
        ' Unlike the pitching notes, an empty list stays "" so the base-running row is hidden.
        If fGetPO = "" Then
            fGetPO = ""
        Else
            fGetPO = fGetPO & "."
        End If
    End Function
    ''' <summary>
    ''' Lists stolen bases (sWhich 1) or caught stealing (sWhich 2) for batting team sT. Each runner
    ''' is grouped as "R.Runner 2 (total, 2nd base off P.Pitch/C.Catch; home off P.Pitch/C.Catch);
    ''' ". Scored = 1 switches to fGetAltField with sWhich 2 or 3.
    ''' </summary>
    Public Function fGetStealBox(sT As Integer, sWhich As Integer) As String
        If glGA(glData.RTSGame).Scored = 1 Then
            Return fGetAltField(sT, sWhich + 1)
        End If

        fGetStealBox = ""

        Dim iPcount As Integer
        Dim sPname(40) As String
        Dim bFName2 As String = ""
        Dim iBaseMan(40) As String
        Dim sTempString As String
        Dim iBCount As Integer
        Dim iTempStat As Integer
        Dim sTempBaseMan As String
        Dim sTempStat As String = ""
        Dim bStoleHome As Boolean
        Dim iBaseNum2 As Integer
        Dim iPref2 As Integer
        Dim sPBtemp(40) As String
        Dim sGString2 As String = ""
        Dim iPHN(40) As Integer

        ' Running totals indexed by BatStats index (0 to 100), stat (0 SB, 1 CS) and team.
        Dim dStat(100, 40, 1)

        For iPBP = 1 To glGA(glData.RTSGame).PBP.Count - 1
            With glGA(glData.RTSGame).PBP(iPBP)
                If .BatTeam = sT Then
                    bStoleHome = True
                    If sWhich = 1 Then
                        ' The box string holds three 4-character fields, one per starting base
                        ' slot. Each non-zero field is the batter-database record of the runner
                        ' involved.
                        sTempString = .StealBox
                    Else
                        sTempString = .CaughtStealBox
                    End If
                    ' The all-zero string means no attempt on this play, so the play is skipped
                    ' without parsing.
                    If sTempString = "000000000000" Then bStoleHome = False
                    If bStoleHome Then
                        iBCount = 1
                        Do
                            ' The field for slot n starts at character 1 + (n - 1) * 4, so slot 1
                            ' is characters 1 to 4, slot 2 is 5 to 8 and slot 3 is 9 to 12.
                            iTempStat = Val(Mid(sTempString, 1 + ((iBCount - 1) * 4), 4))
                            If iTempStat > 0 Then
                                iPcount = iPcount + 1
                                ' The battery is "P.Pitch/C.Catch". The pitcher comes from the
                                ' fielding team's PitchStats, and the catcher is read directly as
                                ' a glBattersDB record from .Catcher.
                                iPref2 = glGA(glData.RTSGame).Team(1 - sT).PitchStats(.Pitcher).id
                                sPname(iPcount) = Trim(Left(glPitchersDB(glGA(glData.RTSGame).Team(1 - sT).PitchRosterID(iPref2)).cName, 1)) & "." & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - sT).PitchRosterID(iPref2)).sName)
                                sPname(iPcount) = sPname(iPcount) & "/"
                                sPname(iPcount) = sPname(iPcount) & Trim(Left(glBattersDB(.Catcher).cName, 1)) & "." & Trim(glBattersDB(.Catcher).sName)

                                sPBtemp(iPcount) = Trim(Left(glBattersDB(iTempStat).cName, 1)) & "." & Trim(glBattersDB(iTempStat).sName)

                                ' The total is seeded once per runner from Stat_Tracking(11) for
                                ' steals or Stat_Tracking(12) for caught stealing, the same slots
                                ' fGetAltField uses, and each event then adds one.
                                If dStat(.Base(iBCount), sWhich - 1, sT) = 0 Then
                                    dStat(.Base(iBCount), sWhich - 1, sT) = glGA(glData.RTSGame).Team(sT).BatStats(.Base(iBCount)).Stat_Tracking(sWhich + 10)
                                End If

                                ' Slot 1 is described as taking 2nd base, slot 2 as taking 3rd and
                                ' slot 3 as taking home.
                                Select Case iBCount
                                    Case 1
                                        sGString2 = "2nd base off "
                                    Case 2
                                        sGString2 = "3rd base off "
                                    Case 3
                                        sGString2 = "home off "
                                End Select

                                iBaseMan(iPcount) = sGString2 & sPname(iPcount)
                                dStat(.Base(iBCount), sWhich - 1, sT) = dStat(.Base(iBCount), sWhich - 1, sT) + 1
                                ' Records which runner's total to print for this event.
                                iPHN(iPcount) = .Base(iBCount)
                            End If
                            iBCount = iBCount + 1
                        Loop Until iBCount > 3
                    End If
                End If
            End With
        Next
        ' Grouping pass by runner name. The first unconsumed event prints the count, the total and
        ' its base, and later events of the same runner append their base and are blanked.
        For iP = 1 To iPcount
            If sPBtemp(iP) <> "" Then
                bFName2 = sPBtemp(iP)

                sTempStat = bFName2
                iTempStat = 1
                For iP2 = iP + 1 To iPcount
                    If sPBtemp(iP2) = bFName2 Then
                        iTempStat = iTempStat + 1
                    End If
                Next
                ' The count follows the name only when the runner has two or more events.
                If iTempStat > 1 Then sTempStat = sTempStat & " " & Format(iTempStat, "")

                ' The total printed is the runner's final running total. For example, a seed of 10
                ' plus 2 events shows "(12, ".
                sTempStat = sTempStat & " (" & Format(dStat(iPHN(iP), sWhich - 1, sT), "") & ", "
                sTempBaseMan = iBaseMan(iP)
                sTempStat = sTempStat & sTempBaseMan & "; "
                iBaseNum2 = 1
                For iP2 = iP + 1 To iPcount
                    If sPBtemp(iP2) = bFName2 Then
                        sPBtemp(iP2) = ""
                        sTempStat = sTempStat & iBaseMan(iP2) & "; "
                        sTempBaseMan = iBaseMan(iP2)
                        iBaseNum2 = 1
                    End If
                Next
            End If
            ' Cuts the trailing "; " and closes the group with "); ". Blanked events leave
            ' sTempStat empty and add nothing.
            If sTempStat <> "" Then
                sTempStat = Left(sTempStat, Len(sTempStat) - 2)
                sTempStat = sTempStat & "); "
            End If
            fGetStealBox = fGetStealBox & sTempStat
            sTempStat = ""
        Next
        ' No event gives ""; otherwise the final "; " becomes ".".
        If iPcount = 0 Then
            fGetStealBox = ""
        Else
            fGetStealBox = Left(fGetStealBox, Len(fGetStealBox) - 2)
            fGetStealBox = fGetStealBox & "."
        End If
    End Function

    ''' <summary>
    ''' Lists team sT's fielders with errors as "A.Name 2 (5); B.Name (1).". The game count is
    ''' Field.FError(0) and the total is that plus Stat_Tracking(10). Fielders are sorted by game
    ''' count, highest first. Returns "" when no one erred, and Scored = 1 uses fGetAltField case 1.
    ''' </summary>
    Public Function fGetErrors_Box(ByVal sT As Integer) As String
        If glGA(glData.RTSGame).Scored = 1 Then
            Return fGetAltField(sT, 1)
        End If
        Dim i As Integer, iNum As Integer, A As Boolean
        Dim bFName(50) As String, bFT(50) As Integer, bFT2(50) As Integer, bS As String
        Dim b As Integer, iTempStat As Integer, ZXM As c_BatStats
        fGetErrors_Box = ""
        ' BoxOrder is a string of 2-digit BatStats indexes, two characters per player. For
        ' example, "010310" lists indexes 1, 3 and 10.
        iNum = Len(glGA(glData.RTSGame).Team(sT).BoxOrder) / 2
        For i = 1 To iNum
            ' Entry i starts at character 1 + (i - 1) * 2.
            iTempStat = Val(Mid(glGA(glData.RTSGame).Team(sT).BoxOrder, (1) + ((i - 1) * 2), 2))
            ZXM = glGA(glData.RTSGame).Team(sT).BatStats(iTempStat)
            iTempStat = glGA(glData.RTSGame).Team(sT).BatStats(iTempStat).id
            bFName(i) = Left(glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(iTempStat)).cName, 1) & "." & Trim(glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(iTempStat)).sName)
            bFT(i) = ZXM.Field.FError(0)
            bFT2(i) = bFT(i) + ZXM.Stat_Tracking(10)
        Next i
        ' Stable descending bubble sort that carries the totals and names with the counts.
        Do
            A = True
            For i = 1 To Len(glGA(glData.RTSGame).Team(sT).BoxOrder) / 2 - 1
                If bFT(i) < bFT(i + 1) Then
                    b = bFT(i)
                    bFT(i) = bFT(i + 1)
                    bFT(i + 1) = b
                    b = bFT2(i)
                    bFT2(i) = bFT2(i + 1)
                    bFT2(i + 1) = b
                    bS = bFName(i)
                    bFName(i) = bFName(i + 1)
                    bFName(i + 1) = bS
                    A = False
                End If
            Next i
        Loop Until A = True
        ' Players with no errors are not printed, and a count of 1 is implied.
        For i = 1 To Len(glGA(glData.RTSGame).Team(sT).BoxOrder) / 2
            If bFT(i) > 0 Then

                fGetErrors_Box = fGetErrors_Box & bFName(i) & " "

                If bFT(i) > 1 Then fGetErrors_Box = fGetErrors_Box & Format(bFT(i), "") & " "

                fGetErrors_Box = fGetErrors_Box & "(" & Format(bFT2(i), "") & "); "

            End If
        Next i
        If fGetErrors_Box = "" Then
            fGetErrors_Box = ""
        Else
            fGetErrors_Box = Left(fGetErrors_Box, Len(fGetErrors_Box) - 2)
            fGetErrors_Box = fGetErrors_Box & "."
        End If
    End Function

    ''' <summary>
    ''' Lists double plays (iOuts 2) or triple plays (iOuts 3) turned by team sT. These are plays
    ''' made while the other team batted whose NOOuts equals iOuts. Each play is a chain "F Name-G
    ''' Name", plays are joined with "; ", and a count prefix such as "2. " appears when there are
    ''' several. Returns "" when there are none.
    ''' </summary>
    Public Function fGetDP(ByVal sT As Integer, iOuts As Integer) As String
        Dim sTempOut As String = ""
        fGetDP = ""
        Dim iTemp As Integer, i As Integer, X As Integer, sTemp As String
        For i = 1 To glGA(glData.RTSGame).PBP.Count - 1
            With glGA(glData.RTSGame).PBP(i)
                If .BatTeam = 1 - sT Then
                    If .NOOuts = iOuts Then
                        iTemp = iTemp + 1
                        If sTempOut <> "" Then sTempOut = sTempOut & "; "
                        sTemp = ""
                        ' Fielder slots 1 to 5 are read in order, and a zero slot ends nothing, it
                        ' is simply skipped.
                        For X = 1 To 5
                            If .FielderID_Box(X) > 0 Then
                                ' A fielder equal to the one in the previous slot is not repeated.
                                ' Slot 1 is compared with slot 0.
                                If .FielderID_Box(X) <> .FielderID_Box(X - 1) Then
                                    sTemp = sTemp & Left(glBattersDB(.FielderID_Box(X)).cName, 1) & " "
                                    sTemp = sTemp & Trim(glBattersDB(.FielderID_Box(X)).sName)
                                    sTemp = sTemp & "-"
                                End If
                            End If
                        Next
                        ' Removes the final "-" from the chain.
                        If sTemp <> "" Then sTemp = Left(sTemp, Len(sTemp) - 1)
                        sTempOut = sTempOut & sTemp
                    End If
                End If
            End With
        Next
        If iTemp = 0 Then
            fGetDP = ""
        Else
            ' For example, two plays give "2. A Smith-B Jones; C Brown-A Smith.", while a single
            ' play has no count prefix.
            If iTemp > 1 Then
                fGetDP = Format(iTemp, "") & ". " & sTempOut & "."
            Else
                fGetDP = sTempOut & "."
            End If
        End If
    End Function

    ''' <summary>
    ''' Passed balls for team sT, built like fGetErrors_Box. The game count is Field.PB and the
    ''' total is that plus Stat_Tracking(13), sorted by game count in descending order. Returns ""
    ''' when none, and Scored = 1 uses fGetAltField case 4.
    ''' </summary>
    Public Function fGetPB(ByVal sT As Integer) As String
        If glGA(glData.RTSGame).Scored = 1 Then
            Return fGetAltField(sT, 4)
        End If
        Dim i As Integer, iNum As Integer, A As Boolean
        Dim bFName(50) As String, bFT(50) As Integer, bFT2(50) As Integer, bS As String
        Dim b As Integer, iTempStat As Integer, ZXM As c_BatStats
        fGetPB = ""
        iNum = Len(glGA(glData.RTSGame).Team(sT).BoxOrder) / 2
        For i = 1 To iNum
            iTempStat = Val(Mid(glGA(glData.RTSGame).Team(sT).BoxOrder, (1) + ((i - 1) * 2), 2))
            ZXM = glGA(glData.RTSGame).Team(sT).BatStats(iTempStat)
            iTempStat = glGA(glData.RTSGame).Team(sT).BatStats(iTempStat).id
            bFName(i) = Left(glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(iTempStat)).cName, 1) & "." & Trim(glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(iTempStat)).sName)
            bFT(i) = ZXM.Field.PB
            bFT2(i) = bFT(i) + ZXM.Stat_Tracking(13)
        Next i
        Do
            A = True
            For i = 1 To Len(glGA(glData.RTSGame).Team(sT).BoxOrder) / 2 - 1
                If bFT(i) < bFT(i + 1) Then
                    b = bFT(i)
                    bFT(i) = bFT(i + 1)
                    bFT(i + 1) = b
                    b = bFT2(i)
                    bFT2(i) = bFT2(i + 1)
                    bFT2(i + 1) = b
                    bS = bFName(i)
                    bFName(i) = bFName(i + 1)
                    bFName(i + 1) = bS
                    A = False
                End If
            Next i
        Loop Until A = True
        For i = 1 To Len(glGA(glData.RTSGame).Team(sT).BoxOrder) / 2
            If bFT(i) > 0 Then

                fGetPB = fGetPB & bFName(i) & " "
                If bFT(i) > 1 Then fGetPB = fGetPB & Format(bFT(i), "") & " "
                fGetPB = fGetPB & "(" & Format(bFT2(i), "") & "); "

            End If
        Next i
        If fGetPB = "" Then
            fGetPB = ""
        Else
            fGetPB = Left(fGetPB, Len(fGetPB) - 2)
            fGetPB = fGetPB & "."
        End If
    End Function

    ''' <summary>
    ''' Totals-only list for team sT used when Scored = 1. sWhich 1 is errors (FError(0) with
    ''' Stat_Tracking(10)), 2 stolen bases (sB(0) with 11), 3 caught stealing (CS(0) with 12) and 4
    ''' passed balls (Field.PB with 13). Players are listed in BatStats order as "A.Name 2 (total);
    ''' ", and the result is "" when empty.
    ''' </summary>
    Public Function fGetAltField(sT As Integer, ByVal sWhich As Integer) As String

        Dim bFName(40) As String, iPH3 As Integer
        Dim bFullName As String = "", iFName(40) As Integer
        Dim iPH As Integer, iBRef As Integer, sB As String = ""
        Dim iBN(40) As Integer
        ' Indexed by BatStats id (0 to 100), sWhich and team. At most 40 listed players fit.
        Dim bhits(100, 40, 1) As Single, iBN2 As Integer

        fGetAltField = ""
        For iH2 = 1 To glGA(glData.RTSGame).Team(sT).BatStats.Count - 1
            Select Case sWhich
                Case 1
                    iBN2 = glGA(glData.RTSGame).Team(sT).BatStats(iH2).Field.FError(0)
                    iPH3 = 10
                Case 2
                    iBN2 = glGA(glData.RTSGame).Team(sT).BatStats(iH2).sB(0)
                    iPH3 = 11
                Case 3
                    iBN2 = glGA(glData.RTSGame).Team(sT).BatStats(iH2).CS(0)
                    iPH3 = 12
                Case 4
                    iBN2 = glGA(glData.RTSGame).Team(sT).BatStats(iH2).Field.PB
                    iPH3 = 13
            End Select
            ' Only players with a non-zero game count are listed. Any sWhich outside 1 to 4 leaves
            ' iBN2 at 0, so nothing is listed.
            If iBN2 > 0 Then
                iPH = iPH + 1
                iBRef = glGA(glData.RTSGame).Team(sT).BatStats(iH2).id 'ref in batstats 

                iBN(iPH) = iBN2

                bFName(iPH) = Trim(Left(glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(iBRef)).cName, 1)) & "." & Trim(glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(iBRef)).sName)

                'Variables in Row

                bhits(iBRef, sWhich, sT) = glGA(glData.RTSGame).Team(sT).BatStats(iH2).Stat_Tracking(iPH3)
                ' For example, Stat_Tracking(11) of 6 plus 2 steals this game shows "A.Name 2
                ' (8)".
                bhits(iBRef, sWhich, sT) = bhits(iBRef, sWhich, sT) + iBN(iPH)
                iFName(iPH) = iBRef 'Display Row
            End If
        Next

        For iH = 1 To iPH
            If bFName(iH) <> "" Then
                bFullName = bFName(iH)
                sB = bFullName
                If iBN(iH) > 1 Then sB = sB & " " & Format(iBN(iH), "")
                sB = sB & " (" & Format(bhits(iFName(iH), sWhich, sT), "") & ", "
                If sB <> "" Then
                    sB = Left(sB, Len(sB) - 2)
                    sB = sB & "); "
                End If
                fGetAltField = fGetAltField & sB
                sB = ""
            End If
        Next
        ' Nothing found gives ""; otherwise the final "; " becomes ".".
        If iPH = 0 Then

            fGetAltField = ""
        Else

            fGetAltField = Left(fGetAltField, Len(fGetAltField) - 2)
            fGetAltField = fGetAltField & "."
        End If
    End Function

    ''' <summary>
    ''' Team sT's hitting with a runner in Base(2) or Base(3), as "hits for at-bats". At-bats are
    ''' the plays' AB values summed, and hits are plays with Result 7 to 10. For example, 2 such
    ''' hits in 7 at-bats gives "2 for 7". Returns "" when AB totals 0.
    ''' </summary>
    Public Function fGetWithRISP(ByVal sT As Integer) As String
        fGetWithRISP = ""
        Dim iTemp As Integer, X As Integer
        Dim iAB As Integer
        Dim iHit As Integer
        For X = 1 To glGA(glData.RTSGame).PBP.Count - 1
            If glGA(glData.RTSGame).PBP(X).BatTeam = sT Then
                If (glGA(glData.RTSGame).PBP(X).Base(2) > 0 Or glGA(glData.RTSGame).PBP(X).Base(3) > 0) Then
                    iAB = iAB + glGA(glData.RTSGame).PBP(X).AB
                    iTemp = glGA(glData.RTSGame).PBP(X).Result
                    ' Results 7 to 10 are counted as hits. fGetHits uses 8 to 10 for the 2B, 3B
                    ' and HR rows.
                    Select Case iTemp
                        Case 7 To 10
                            iHit = iHit + 1
                    End Select
                End If
            End If
        Next
        If iAB > 0 Then fGetWithRISP = Format(iHit, "") & " for " & Format(iAB, "")
    End Function

    ''' <summary>
    ''' Batters of team sT who drove in runs on plays with Outs = 2. Batters appear in
    ''' first-appearance order, as "A.Name 2; B.Name.", and the number is the batter's RBI sum on
    ''' such plays, shown when above 1. Returns "" when none.
    ''' </summary>
    Public Function fGet2OutRBI(ByVal sT As Integer) As String
        Dim iREF As Integer, bFName(40) As String, iBref As Integer
        ' bOuts sums RBI per BatStats id, so ids must fit in 0 to 100. At most 40 qualifying plays
        ' fit.
        Dim bFullName As String, iBID(40) As Integer, bOuts(100) As Integer, iBN2 As Integer
        Dim sB As String = ""
        fGet2OutRBI = ""
        For X = 1 To glGA(glData.RTSGame).PBP.Count - 1
            If glGA(glData.RTSGame).PBP(X).BatTeam = sT Then
                Dim bc As Boolean = False
                If glGA(glData.RTSGame).PBP(X).RBI > 0 And glGA(glData.RTSGame).PBP(X).Outs = 2 Then bc = True
                If bc Then

                    iREF = iREF + 1

                    iBref = glGA(glData.RTSGame).Team(sT).BatStats(glGA(glData.RTSGame).PBP(X).Batter).id
                    bFName(iREF) = Trim(Left(glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(iBref)).cName, 1)) & "." & Trim(glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(iBref)).sName)

                    ' Adds the play's RBI rather than one, so a two-run single counts 2.
                    bOuts(iBref) = bOuts(iBref) + glGA(glData.RTSGame).PBP(X).RBI
                    iBID(iREF) = iBref
                End If
            End If
        Next
        For iH = 1 To iREF
            If bFName(iH) <> "" Then
                bFullName = bFName(iH)
                sB = bFullName
                iBN2 = bOuts(iBID(iH))
                If iBN2 > 1 Then sB = sB & " " & Format(iBN2, "")
                ' Later events of the same batter are blanked so that the batter is listed only
                ' once.
                For iY = iH + 1 To iREF
                    If bFName(iY) = bFullName Then
                        bFName(iY) = ""
                    End If
                Next
            End If
            ' Blanked events leave sB empty and add nothing.
            If sB <> "" Then sB = sB & "; "
            fGet2OutRBI = fGet2OutRBI & sB
            sB = ""
        Next
        If iREF = 0 Then
            fGet2OutRBI = ""
        Else
            fGet2OutRBI = Left(fGet2OutRBI, Len(fGet2OutRBI) - 2)
            fGet2OutRBI = fGet2OutRBI & "."
        End If
    End Function
    ''' <summary>
    ''' Total bases for team sT from each BoxOrder player's game hits. TB = Hits(0,0) + Hits(2,0) +
    ''' 2 × Hits(3,0) + 3 × Hits(4,0). The list is sorted in descending order, as "A.Name 5; B.Name
    ''' 4.", and players with 0 are left out. There is no season total and no Scored branch.
    ''' </summary>
    Public Function fGetTB(ByVal sT As Integer) As String
        Dim bFName(50) As String, bTeamRef As Integer
        Dim bFT(50) As Integer
        fGetTB = ""
        Dim bS As String, b As Integer
        Dim A As Boolean, iPH As Integer, ZXM As c_BatStats
        For bTeamRef = 1 To Len(glGA(glData.RTSGame).Team(sT).BoxOrder) / 2
            iPH = Val(Mid(glGA(glData.RTSGame).Team(sT).BoxOrder, (1) + ((bTeamRef - 1) * 2), 2))
            ZXM = glGA(glData.RTSGame).Team(sT).BatStats(iPH)
            iPH = glGA(glData.RTSGame).Team(sT).BatStats(iPH).id
            bFName(bTeamRef) = Left(glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(iPH)).cName, 1) & "." & Trim(glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(iPH)).sName)
            ' Hits(0,0) is the value GetBoxBatters shows under H, and each extra-base index adds
            ' its extra bases on top. For example, 2 hits of which 1 is at index 4 gives 2 + 3 =
            ' 5.
            bFT(bTeamRef) = ZXM.Hits(0, 0)
            bFT(bTeamRef) += ZXM.Hits(2, 0)
            bFT(bTeamRef) += ZXM.Hits(3, 0) * 2
            bFT(bTeamRef) += ZXM.Hits(4, 0) * 3
        Next
        ' Stable descending bubble sort that swaps names along with totals.
        Do
            A = True
            For bTeamRef = 1 To Len(glGA(glData.RTSGame).Team(sT).BoxOrder) / 2 - 1
                If bFT(bTeamRef) < bFT(bTeamRef + 1) Then
                    b = bFT(bTeamRef)
                    bFT(bTeamRef) = bFT(bTeamRef + 1)
                    bFT(bTeamRef + 1) = b
                    bS = bFName(bTeamRef)
                    bFName(bTeamRef) = bFName(bTeamRef + 1)
                    bFName(bTeamRef + 1) = bS
                    A = False
                End If
            Next bTeamRef
        Loop Until A
        For bTeamRef = 1 To Len(glGA(glData.RTSGame).Team(sT).BoxOrder) / 2
            If bFT(bTeamRef) > 0 Then
                fGetTB = fGetTB & bFName(bTeamRef) & " " & Format(bFT(bTeamRef), "") & "; "
            End If
        Next
        If fGetTB = "" Then
            fGetTB = ""
        Else
            fGetTB = Left(fGetTB, Len(fGetTB) - 2)
            fGetTB = fGetTB & "."
        End If
    End Function
    ''' <summary>
    ''' Builds one batting note for team sT. sWhich selects the note: 4 is plays with Result 14
    ''' ("by" pitcher), 5 is plays with the sH flag ("off"), 6 the sF flag ("off"), 7 plays with
    ''' Result 13 ("by"), 8 plays with Result 6 and NOOuts 2, and 9 plays with RBI &gt; 0. Each
    ''' batter is grouped as "B.Bat 3 (9, 2 by P.One, by P.Two); ". Scored = 1 uses fGetAltHBP.
    ''' </summary>
    Public Function fGetHBP_Bat(ByVal sT As Integer, sWhich As Integer) As String
        Dim bFName(40) As String
        Dim iPRef As Integer
        Dim iBatCount As Integer
        Dim sBatname(40) As String
        Dim iBref As Integer
        Dim bFName2 As String
        Dim iBaseMan(40) As Integer
        Dim iTempStat As Integer
        Dim sTempBaseMan As String
        Dim sTempStat As String = ""
        Dim sString As String = "off"
        Dim iResult As Integer
        Dim bIncrement As Boolean
        ' Running totals indexed by BatStats id (0 to 100), sWhich and team. At most 40 events
        ' fit.
        Dim iStays(100, 40, 1) As Integer
        Dim iRBI(100) As Integer
        fGetHBP_Bat = ""
        If glGA(glData.RTSGame).Scored = 1 Then
            Return fGetAltHBP(sT, sWhich)
        End If

        ' sString is the word placed before each pitcher's name. iResult 0 means the play's Result
        ' is not checked and a flag or RBI decides instead.
        Select Case sWhich
            Case 4
                sString = "by"
                iResult = 14
            Case 5
                iResult = 0
            Case 6
                iResult = 0
            Case 7
                sString = "by"
                iResult = 13
            Case 8
                sString = "by"
                iResult = 6
            Case 9
                sString = "by"
                iResult = 0
        End Select

        For iBatPBP = 1 To glGA(glData.RTSGame).PBP.Count - 1
            With glGA(glData.RTSGame).PBP(iBatPBP)
                If .BatTeam = sT Then
                    bIncrement = False
                    ' A non-zero iResult matches the play's Result code.
                    If iResult > 0 And .Result = iResult Then bIncrement = True
                    ' For sWhich 8, a play with Result 6 counts only when it recorded exactly 2
                    ' outs (NOOuts = 2).
                    If bIncrement And iResult = 6 And .NOOuts <> 2 Then bIncrement = False
                    ' The flag checks are independent of iResult, so for sWhich 5, 6 and 9 only
                    ' the flag or RBI matters.
                    If .sH And sWhich = 5 Then bIncrement = True
                    If .RBI > 0 And sWhich = 9 Then bIncrement = True
                    If .sF And sWhich = 6 Then bIncrement = True
                    If bIncrement Then
                        iBatCount = iBatCount + 1
                        iPRef = glGA(glData.RTSGame).Team(1 - sT).PitchStats(.Pitcher).id
                        bFName(iBatCount) = Trim(Left(glPitchersDB(glGA(glData.RTSGame).Team(1 - sT).PitchRosterID(iPRef)).cName, 1)) & "." & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - sT).PitchRosterID(iPRef)).sName)
                        iBref = glGA(glData.RTSGame).Team(sT).BatStats(.Batter).id
                        sBatname(iBatCount) = Trim(Left(glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(iBref)).cName, 1)) & "." & Trim(glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(iBref)).sName)

                        ' The total is seeded once per batter from Stat_Tracking(sWhich). Later
                        ' events only add to it.
                        If iStays(iBref, sWhich, sT) = 0 Then
                            iStays(iBref, sWhich, sT) = glGA(glData.RTSGame).Team(sT).BatStats(.Batter).Stat_Tracking(sWhich)
                        End If
                        ' For RBI the total and the displayed count both grow by the play's RBI;
                        ' the other notes add one per event.
                        If sWhich = 9 Then
                            iStays(iBref, sWhich, sT) = iStays(iBref, sWhich, sT) + .RBI
                            iRBI(iBref) = iRBI(iBref) + .RBI
                        Else
                            iStays(iBref, sWhich, sT) = iStays(iBref, sWhich, sT) + 1
                        End If
                        iBaseMan(iBatCount) = iBref
                    End If
                End If
            End With
        Next
        ' Grouping pass by batter name. The first unconsumed event prints the batter, and later
        ' events of the same batter are folded in and blanked.
        For iBat = 1 To iBatCount
            If sBatname(iBat) <> "" Then
                bFName2 = sBatname(iBat)
                sTempStat = bFName2
                ' For RBI the count shown is the RBI sum, not the number of plays. For example,
                ' plays of 2 and 1 RBI show "B.Bat 3".
                If sWhich = 9 Then
                    iTempStat = iRBI(iBaseMan(iBat))
                Else
                    iTempStat = 1
                    For iBat2 = iBat + 1 To iBatCount
                        If sBatname(iBat2) = bFName2 Then
                            iTempStat = iTempStat + 1
                        End If
                    Next
                End If
                If iTempStat > 1 Then sTempStat = sTempStat & " " & Format(iTempStat, "")
                ' The total printed is the batter's final running total, after all of the batter's
                ' events.
                sTempStat = sTempStat & " (" & Format(iStays(iBaseMan(iBat), sWhich, sT), "") & ", "

                ' For GIDP and RBI no pitcher list is built; the other events are only blanked, so
                ' the entry is "B.Bat 2 (7); ".
                If iResult = 6 Or sWhich = 9 Then
                    For iBat2 = iBat + 1 To iBatCount
                        If sBatname(iBat2) = bFName2 Then
                            sBatname(iBat2) = ""
                        End If
                    Next
                End If

                ' Pitcher runs: consecutive events of this batter against the same pitcher add to
                ' iTempStat. A change of pitcher prints "2 by P.One, " (the count only when above
                ' 1) and starts a new run.
                If iResult <> 6 And sWhich <> 9 Then
                    sTempBaseMan = bFName(iBat)
                    iTempStat = 1
                    For iBat2 = iBat + 1 To iBatCount
                        If sBatname(iBat2) = bFName2 Then
                            sBatname(iBat2) = ""
                            If bFName(iBat2) = sTempBaseMan Then
                                iTempStat = iTempStat + 1
                            Else
                                If iTempStat > 1 Then sTempStat = sTempStat & Format(iTempStat, "") & " "
                                sTempStat = sTempStat & sString & " " & sTempBaseMan & ", "
                                sTempBaseMan = bFName(iBat2)
                                iTempStat = 1
                            End If
                        End If
                    Next
                    ' Prints the last pending run. For example, P.One, P.One, P.Two gives "2 by
                    ' P.One, by P.Two, ".
                    If iTempStat > 1 Then sTempStat = sTempStat & Format(iTempStat, "") & " "
                    sTempStat = sTempStat & sString & " " & sTempBaseMan & ", "
                End If
            End If
            If sTempStat <> "" Then
                sTempStat = Left(sTempStat, Len(sTempStat) - 2)
                sTempStat = sTempStat & "); "
            End If
            fGetHBP_Bat = fGetHBP_Bat & sTempStat
            sTempStat = ""
        Next
        ' No event gives ""; otherwise the final "; " becomes ".".
        If iBatCount = 0 Then
            fGetHBP_Bat = ""
        Else
            fGetHBP_Bat = Left(fGetHBP_Bat, Len(fGetHBP_Bat) - 2)
            fGetHBP_Bat = fGetHBP_Bat & "."
        End If
    End Function

    ''' <summary>
    ''' Totals-only batting note used when Scored = 1. sWhich 4 to 9 read HBP(0), sH(0), sF(0),
    ''' IBB(0), GDP(0) and RBI(0). The total is Stat_Tracking(sWhich) plus that game count, listed
    ''' in BatStats order as "A.Name 2 (total); ". Returns "" when none.
    ''' </summary>
    Public Function fGetAltHBP(ByVal sT As Integer, sWhich As Integer) As String

        Dim bFName(40) As String
        Dim bFullName As String, iFName(40) As Integer
        Dim iPH As Integer, iBRef As Integer, sB As String
        Dim iBN(40) As Integer
        ' Indexed by BatStats id (0 to 100). Elements are Object, so the addition below is
        ' resolved at run time.
        Dim bhits(100, 40, 1) As Object, iBN2 As Integer

        fGetAltHBP = ""
        For iH2 = 1 To glGA(glData.RTSGame).Team(sT).BatStats.Count - 1
            Select Case sWhich
                Case 4
                    iBN2 = glGA(glData.RTSGame).Team(sT).BatStats(iH2).HBP(0)
                Case 5
                    iBN2 = glGA(glData.RTSGame).Team(sT).BatStats(iH2).sH(0)
                Case 6
                    iBN2 = glGA(glData.RTSGame).Team(sT).BatStats(iH2).sF(0)
                Case 7
                    iBN2 = glGA(glData.RTSGame).Team(sT).BatStats(iH2).IBB(0)
                Case 8
                    iBN2 = glGA(glData.RTSGame).Team(sT).BatStats(iH2).GDP(0)
                Case 9
                    iBN2 = glGA(glData.RTSGame).Team(sT).BatStats(iH2).RBI(0)
            End Select
            If iBN2 > 0 Then
                iPH = iPH + 1
                iBRef = glGA(glData.RTSGame).Team(sT).BatStats(iH2).id 'ref in batstats 

                iBN(iPH) = iBN2

                bFName(iPH) = Trim(Left(glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(iBRef)).cName, 1)) & "." & Trim(glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(iBRef)).sName)

                'Variables in Row

                bhits(iBRef, sWhich, sT) = glGA(glData.RTSGame).Team(sT).BatStats(iH2).Stat_Tracking(sWhich)

                ' For example, Stat_Tracking(4) of 3 plus HBP(0) of 1 shows "A.Name (4)". The
                ' count appears only when above 1.
                bhits(iBRef, sWhich, sT) = bhits(iBRef, sWhich, sT) + iBN(iPH)
                iFName(iPH) = iBRef 'Display Row
            End If
        Next
        For iH = 1 To iPH
            If bFName(iH) <> "" Then
                bFullName = bFName(iH)
                sB = bFullName
                If iBN(iH) > 1 Then sB = sB & " " & Format(iBN(iH), "")
                sB = sB & " (" & Format(bhits(iFName(iH), sWhich, sT), "") & ", "
                If sB <> "" Then
                    sB = Left(sB, Len(sB) - 2)
                    sB = sB & "); "
                End If
                fGetAltHBP = fGetAltHBP & sB
                sB = ""
            End If
        Next
        ' Nothing listed gives ""; otherwise the final "; " becomes ".".
        If iPH = 0 Then

            fGetAltHBP = ""
        Else

            fGetAltHBP = Left(fGetAltHBP, Len(fGetAltHBP) - 2)
            fGetAltHBP = fGetAltHBP & "."
        End If
    End Function
    ''' <summary>
    ''' Extra-base hits for team sT. sWhich 2, 3 and 4 match plays with Result 8, 9 and 10. 2B and
    ''' 3B entries read "A.Bat 2 (8, 2 off P.One); ". HR entries list every homer as "&lt;inning&gt;
    ''' inning off P.Name &lt;runners&gt; on &lt;outs&gt; out". Scored = 1 uses fGetAltHits.
    ''' </summary>
    Public Function fGetHits(ByVal sT As Integer, sWhich As Integer) As String
        Dim bFName(40) As String
        Dim iPRef As Integer
        Dim iBatCount As Integer
        Dim sBatname(40) As String
        Dim iBref As Integer
        Dim bFName2 As String
        Dim iBaseMan(40) As Integer
        Dim iTempStat As Integer
        Dim sTempBaseMan As String
        Dim sTempStat As String = ""
        Dim sBaseMan(40) As String
        ' Totals indexed by BatStats id (0 to 100), sWhich - 1 and team. At most 40 hits fit.
        Dim iStays(100, 40, 1) As Object

        fGetHits = ""
        If glGA(glData.RTSGame).Scored = 1 Then
            Return fGetAltHits(sT, sWhich)
        End If

        For iBatPBP = 1 To glGA(glData.RTSGame).PBP.Count - 1
            With glGA(glData.RTSGame).PBP(iBatPBP)
                If .BatTeam = sT Then
                    If .Result = 6 + sWhich Then
                        iBatCount = iBatCount + 1
                        Dim iBRC As Integer = 0
                        ' Counts the occupied bases on the play, which HR entries print as the
                        ' number of runners on.
                        If .Base(1) > 0 Then iBRC = iBRC + 1
                        If .Base(2) > 0 Then iBRC = iBRC + 1
                        If .Base(3) > 0 Then iBRC = iBRC + 1

                        iPRef = glGA(glData.RTSGame).Team(1 - sT).PitchStats(.Pitcher).id
                        bFName(iBatCount) = Trim(Left(glPitchersDB(glGA(glData.RTSGame).Team(1 - sT).PitchRosterID(iPRef)).cName, 1)) & "." & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - sT).PitchRosterID(iPRef)).sName)
                        iBref = glGA(glData.RTSGame).Team(sT).BatStats(.Batter).id
                        sBatname(iBatCount) = Trim(Left(glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(iBref)).cName, 1)) & "." & Trim(glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(iBref)).sName)

                        ' The total is seeded once per batter from Stat_Tracking(sWhich - 1), so
                        ' slots 1, 2 and 3 serve 2B, 3B and HR, and each hit adds one.
                        If iStays(iBref, sWhich - 1, sT) = 0 Then
                            iStays(iBref, sWhich - 1, sT) = glGA(glData.RTSGame).Team(sT).BatStats(.Batter).Stat_Tracking(sWhich - 1)
                        End If
                        ' The inning text comes from fGetTH(.Inns), followed by the pitcher, the
                        ' runners on and the Outs value.
                        sBaseMan(iBatCount) = Format(fGetTH(.Inns), "") & " inning off " & bFName(iBatCount) & " " & Format(iBRC, "") & " on " & Format(.Outs, "") & " out"

                        iStays(iBref, sWhich - 1, sT) = iStays(iBref, sWhich - 1, sT) + 1
                        iBaseMan(iBatCount) = iBref
                    End If
                End If
            End With
        Next
        For iBat = 1 To iBatCount
            If sBatname(iBat) <> "" Then
                bFName2 = sBatname(iBat)
                sTempStat = bFName2
                iTempStat = 1
                For iBat2 = iBat + 1 To iBatCount
                    If sBatname(iBat2) = bFName2 Then
                        iTempStat = iTempStat + 1
                    End If
                Next
                If iTempStat > 1 Then sTempStat = sTempStat & " " & Format(iTempStat, "")
                ' The total printed is the batter's final running total.
                sTempStat = sTempStat & " (" & Format(iStays(iBaseMan(iBat), sWhich - 1, sT), "") & ", "
                sTempBaseMan = bFName(iBat)
                ' For home runs each event gets its own description, and the first one is written
                ' at once.
                If sWhich = 4 Then sTempBaseMan = sBaseMan(iBat)
                If sWhich = 4 Then sTempStat = sTempStat & sTempBaseMan & ", "
                iTempStat = 1
                For iBat2 = iBat + 1 To iBatCount
                    If sBatname(iBat2) = bFName2 Then
                        sBatname(iBat2) = ""
                        ' For 2B and 3B, consecutive hits off the same pitcher merge into one "2
                        ' off P.One" run. For home runs this test is always false, so every later
                        ' homer takes the Else branch and prints its own description.
                        If bFName(iBat2) = sTempBaseMan And Not sWhich = 4 Then
                            iTempStat = iTempStat + 1
                        Else
                            If iTempStat > 1 And Not sWhich = 4 Then sTempStat = sTempStat & Format(iTempStat, "") & " "
                            If sWhich = 4 Then
                                sTempStat = sTempStat & sBaseMan(iBat2) & ", "
                            Else
                                sTempStat = sTempStat & "off " & sTempBaseMan & ", "
                            End If
                            sTempBaseMan = bFName(iBat2)
                            If sWhich = 4 Then sTempBaseMan = sBaseMan(iBat2)
                            iTempStat = 1
                        End If
                    End If
                Next
                ' Closes the last pending pitcher run. Home runs need nothing here because each
                ' was already written.
                If iTempStat > 1 And Not sWhich = 4 Then sTempStat = sTempStat & Format(iTempStat, "") & " "
                If sWhich = 4 Then
                Else
                    sTempStat = sTempStat & "off " & sTempBaseMan & ", "
                End If
            End If
            If sTempStat <> "" Then
                sTempStat = Left(sTempStat, Len(sTempStat) - 2)
                sTempStat = sTempStat & "); "
            End If
            fGetHits = fGetHits & sTempStat
            sTempStat = ""
        Next
        ' No hits gives ""; otherwise the final "; " is replaced by ".".
        If iBatCount = 0 Then
            fGetHits = ""
        Else
            fGetHits = Left(fGetHits, Len(fGetHits) - 2) & "."
        End If
    End Function
    ''' <summary>
    ''' Totals-only extra-base hit list used when Scored = 1. It reads Hits(sWhich, 0), with the
    ''' total from Stat_Tracking(sWhich - 1), and lists players in BatStats order as "A.Name 2
    ''' (total); ". Returns "" when none.
    ''' </summary>
    Public Function fGetAltHits(ByVal sT As Integer, sWhich As Integer) As String

        Dim bFName(40) As String
        Dim bFullName As String, iFName(40) As Integer
        Dim iPH As Integer, iBRef As Integer, sB As String
        Dim iBN(40) As Integer
        Dim bhits(100, 40, 1) As Object, iBN2 As Integer

        fGetAltHits = ""
        For iH2 = 1 To glGA(glData.RTSGame).Team(sT).BatStats.Count - 1

            iBN2 = glGA(glData.RTSGame).Team(sT).BatStats(iH2).Hits(sWhich, 0)

            If iBN2 > 0 Then
                iPH = iPH + 1
                iBRef = glGA(glData.RTSGame).Team(sT).BatStats(iH2).id 'ref in batstats 

                iBN(iPH) = iBN2

                bFName(iPH) = Trim(Left(glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(iBRef)).cName, 1)) & "." & Trim(glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(iBRef)).sName)

                'Variables in Row
                bhits(iBRef, sWhich - 1, sT) = glGA(glData.RTSGame).Team(sT).BatStats(iH2).Stat_Tracking(sWhich - 1)
                ' For example, Stat_Tracking(3) of 10 plus 2 homers shows "A.Name 2 (12)".
                bhits(iBRef, sWhich - 1, sT) += iBN(iPH)
                iFName(iPH) = iBRef 'Display Row
            End If
        Next

        For iH = 1 To iPH
            If bFName(iH) <> "" Then
                bFullName = bFName(iH)
                sB = bFullName
                If iBN(iH) > 1 Then sB = sB & " " & Format(iBN(iH), "")
                sB = sB & " (" & Format(bhits(iFName(iH), sWhich - 1, sT), "") & ", "
                If sB <> "" Then
                    sB = Left(sB, Len(sB) - 2)
                    sB = sB & "); "
                End If
                fGetAltHits = fGetAltHits & sB
                sB = ""
            End If
        Next
        If iPH = 0 Then

            fGetAltHits = ""
        Else

            fGetAltHits = Left(fGetAltHits, Len(fGetAltHits) - 2) & "."
        End If
    End Function
    ''' <summary>
    ''' Builds the docked header grid. Row 0 holds the matchup, park and date. Row 1 holds the
    ''' buttons and logos, row 2 the score and team records, rows 3 to 6 the linescore, and row 7
    ''' the W/L/S line and scroll buttons. SS decides whether the Series Stats button appears. The
    ''' header also replaces mStkScroll.
    ''' </summary>
    Public Function GetBoxHeader(SS As Boolean) As Grid
        Dim gHeader As New Grid
        With gHeader
            DockPanel.SetDock(gHeader, Dock.Top)
            .VerticalAlignment = VerticalAlignment.Top
            .Background = New SolidColorBrush(Colors.White)
            .MaxWidth = 1024

            For i = 0 To 7
                .RowDefinitions.Add(New RowDefinition)
            Next
            For i = 0 To 2
                .ColumnDefinitions.Add(New ColumnDefinition)
            Next
            ' The centre column is five times the width of each side column, which hold the logos
            ' and records.
            .ColumnDefinitions(1).Width = New GridLength(5, GridUnitType.Star)
        End With
        ' Inner three-column grid spanning row 0: away v home on the left, park in the centre,
        ' date on the right.
        Dim g3 As New Grid
        With g3
            .ColumnDefinitions.Add(New ColumnDefinition)
            .ColumnDefinitions.Add(New ColumnDefinition)
            .ColumnDefinitions.Add(New ColumnDefinition)
            Grid.SetColumnSpan(g3, 3)
        End With
        gHeader.Children.Add(g3)

        Dim sTemp As String
        sTemp = Trim(fGetNameT(glGA(glData.RTSGame).Team(0).id, False)) & " v " & Trim(fGetNameT(glGA(glData.RTSGame).Team(1).id, False))
        AddTB(g3, sTemp, FS, 0, 0, Colors.Black, "L", 1, 1, 0, fGetMargin(5), "", False)

        sTemp = fGetDateG(glScheduleDB(glGA(glData.RTSGame).id).Day, glScheduleDB(glGA(glData.RTSGame).id).Month, glScheduleDB(glGA(glData.RTSGame).id).Year)
        If glScheduleDB(glGA(glData.RTSGame).id).Night Then sTemp = sTemp & " (Night)"
        AddTB(g3, sTemp, FS, 0, 2, Colors.Black, "R", 1, 1, 0, fGetMargin(5), "", False)

        ' The park defaults to Team(1)'s home park and is overridden when the schedule entry names
        ' a GamePark above 0.
        sTemp = glParkDB(glTeamsDB(glGA(glData.RTSGame).Team(1).id).Park).PName(0)
        If glScheduleDB(glGA(glData.RTSGame).id).GamePark > 0 Then
            sTemp = glParkDB(glScheduleDB(glGA(glData.RTSGame).id).GamePark).PName(0)
        End If
        AddTB(g3, sTemp, FS, 0, 1, Colors.Black, "CB", 1, 1, 0, fGetMargin(5), "", False)

        Dim stkLogo As New StackPanel
        With stkLogo
            .Margin = New Thickness(0, 8, 0, 0)
            Grid.SetRow(stkLogo, 1)
            Grid.SetColumn(stkLogo, 1)
            .Orientation = Orientation.Horizontal
            .HorizontalAlignment = HorizontalAlignment.Center
        End With


        ' Seven buttons whose Tag holds their number as text, read back by BoxClick. Button 3 is
        ' skipped when SS is False, leaving 1, 2, 4, 5, 6, 7.
        For z = 1 To 7
            If z = 3 And Not SS Then Continue For
            Dim bB As New Border
            ' Only the first and last buttons have rounded outer corners, and 1 and 7 are always
            ' present, so the strip keeps its rounded ends.
            Select Case z
                Case 1
                    bB.CornerRadius = New CornerRadius(5, 0, 0, 5)
                Case 7
                    bB.CornerRadius = New CornerRadius(0, 5, 5, 0)
                Case Else
                    bB.CornerRadius = New CornerRadius(0)
            End Select

            bB.BorderThickness = New Thickness(1)
            bB.BorderBrush = Brushes.Black
            bB.Margin = New Thickness(1)
            ' The height tracks the window's current ActualHeight. It is 0 if the window has not
            ' been laid out yet.
            bB.Height = glSeasonW.ActualHeight / 30
            bB.Background = New SolidColorBrush(Colors.LightGray)
            bB.Background.Opacity = 0.25
            bB.Tag = Format(z, "")
            ' Every button routes to BoxClick, which chooses the action from the Tag.
            AddHandler bB.MouseDown, AddressOf BoxClick

            Dim tbT As New TextBlock
            tbT.Foreground = Brushes.Black
            tbT.VerticalAlignment = VerticalAlignment.Center
            tbT.FontSize = FS
            tbT.Padding = New Thickness(8)
            tbT.TextAlignment = TextAlignment.Center

            Select Case z
                Case 1
                    tbT.Text = "Box"
                Case 2
                    tbT.Text = "Play by Play"
                Case 3
                    tbT.Text = "Series Stats"
                Case 4
                    tbT.Text = "Print"
                Case 5
                    tbT.Text = "HTML"
                Case 6
                    tbT.Text = "Text"
                Case 7
                    tbT.Text = "Close"
            End Select

            bB.Child = tbT
            stkLogo.Children.Add(bB)
        Next
        gHeader.Children.Add(stkLogo)

        ' Team logos go in row 1, away on the left and home on the right. A logo whose file cannot
        ' be loaded produces a message box instead of stopping the header.
        For x = 0 To 1
            Dim sPicture = fGetTeamLogo(glGA(glData.RTSGame).Team(x).id, "")
            If sPicture <> "" Then
                Try
                    Dim iLogo As New Image
                    Dim ibUrl As New BitmapImage(New Uri(glUserPath & "pictures\logos\" & sPicture))
                    iLogo.Source = ibUrl
                    iLogo.Margin = New Thickness(2)
                    iLogo.MaxHeight = 80

                    ' In VB, True converts to -1, so ((x = 1) * -1) is 1 for x = 1 and 0 for x =
                    ' 0. The column is therefore 0 × 2 × 0 = 0 for team 0 and 1 × 2 × 1 = 2 for
                    ' team 1.
                    Grid.SetColumn(iLogo, x * 2 * ((x = 1) * -1))
                    Grid.SetRow(iLogo, 1)
                    Grid.SetRowSpan(iLogo, 1)
                    gHeader.Children.Add(iLogo)
                Catch
                    MsgBox("Picture file error: " & glUserPath & "pictures\logos\" & sPicture)
                End Try
            End If
        Next

        ' The leading team is named first. A tie falls to the Else branch and lists Team(0) first.
        If glGA(glData.RTSGame).Team(0).Score < glGA(glData.RTSGame).Team(1).Score Then
            sTemp = Trim(fGetNameT(glGA(glData.RTSGame).Team(1).id, False)) & " " & Format(glGA(glData.RTSGame).Team(1).Score, "")
            sTemp = sTemp & ", " & Trim(fGetNameT(glGA(glData.RTSGame).Team(0).id, False)) & " " & Format(glGA(glData.RTSGame).Team(0).Score, "")
        Else
            sTemp = Trim(fGetNameT(glGA(glData.RTSGame).Team(0).id, False)) & " " & Format(glGA(glData.RTSGame).Team(0).Score, "")
            sTemp = sTemp & ", " & Trim(fGetNameT(glGA(glData.RTSGame).Team(1).id, False)) & " " & Format(glGA(glData.RTSGame).Team(1).Score, "")
        End If
        AddTB(gHeader, sTemp, FL, 2, 1, Colors.Black, "CB", 1, 1, 0, 4, "", False)

        ' Linescore grid: row 0 holds the inning numbers, rows 1 and 2 the two teams, and it is
        ' centred under the header.
        Dim gInn As New Grid
        Dim iICount As Integer
        With gInn
            .Margin = New Thickness(0, 0, 0, 5)
            Grid.SetRow(gInn, 3)
            Grid.SetColumn(gInn, 0)
            Grid.SetColumnSpan(gInn, 4)
            Grid.SetRowSpan(gInn, 4)

            For i = 0 To 4
                .RowDefinitions.Add(New RowDefinition)
            Next

            ' There are at least 12 columns after the name column, enough for 9 innings plus R, H
            ' and E. For example, inn_2020 = 11 gives 14, so columns 0 to 14 exist.
            iICount = 3 + glGA(glData.RTSGame).inn_2020
            If iICount < 12 Then iICount = 12
            ' Column 0 holds the team name at 1/30 of the window width; every other column is
            ' 1/60.
            For i = 0 To iICount
                .ColumnDefinitions.Add(New ColumnDefinition)
                If i <> 0 Then
                    .ColumnDefinitions(i).Width = New GridLength(glSeasonW.ActualWidth / 60)
                Else
                    .ColumnDefinitions(0).Width = New GridLength(glSeasonW.ActualWidth / 30)
                End If
            Next
            .HorizontalAlignment = HorizontalAlignment.Center
        End With
        ' Innings are numbered 1 to max(inn_2020, 9). The R, H and E headings follow in the next
        ' three columns; for 9 innings these are columns 10, 11 and 12.
        iICount = glGA(glData.RTSGame).inn_2020
        If iICount < 9 Then iICount = 9
        For i = 1 To iICount
            AddTB(gInn, Format(i, ""), FVS, 0, i, Colors.Gray, "C", 1, 1, 0, 4, "", False)
        Next
        AddTB(gInn, "R", FVS, 0, iICount + 1, Colors.Gray, "C", 1, 1, 0, 4, "", False)
        AddTB(gInn, "H", FVS, 0, iICount + 2, Colors.Gray, "C", 1, 1, 0, 4, "", False)
        AddTB(gInn, "E", FVS, 0, iICount + 3, Colors.Gray, "C", 1, 1, 0, 4, "", False)

        ' Same column count as above, so the team rows get a border in every column, the name
        ' column included.
        iICount = 3 + glGA(glData.RTSGame).inn_2020
        If iICount < 12 Then iICount = 12
        For x = 0 To iICount
            AddBorder(gInn, 1, x, Colors.Gray, Colors.Transparent, 1, 1, 0.5, "")
            AddBorder(gInn, 2, x, Colors.Gray, Colors.Transparent, 1, 1, 0.5, "")
        Next

        ' Each team row shows the name, InnScore(1 to n) padded with blanks up to 9 innings, then
        ' R, H and E placed after that team's own last inning column.
        For x = 0 To 1
            Dim iiC As Integer = 1
            Dim iiCEnd As Integer = glGA(glData.RTSGame).Team(x).InnScore.Count - 1
            If iiCEnd < 9 Then iiCEnd = 9
            AddTB(gInn, Trim(glTeamsDB(glGA(glData.RTSGame).Team(x).id).sName), FS, 1 + x, 0, Colors.Black, "CB", 1, 1, 0, 4, "", False)

            For i = iiC To iiCEnd
                ' Innings the team has no InnScore entry for are shown as blanks, so a home team
                ' that did not bat in the 9th gets an empty cell.
                If i > glGA(glData.RTSGame).Team(x).InnScore.Count - 1 Then
                    AddTB(gInn, "", FS, 1 + x, i, Colors.Black, "C", 1, 1, 0, 4, "", False)
                Else
                    AddTB(gInn, Format(glGA(glData.RTSGame).Team(x).InnScore(i), ""), FS, 1 + x, i, Colors.Black, "C", 1, 1, 0, 4, "", False)
                End If
            Next
            AddTB(gInn, Format(glGA(glData.RTSGame).Team(x).Score, ""), FS, 1 + x, iiCEnd + 1, Colors.Black, "CB", 1, 1, 0, 4, "", False)
            ' BatStats(0) is the entry GetBoxBatters prints as the Totals row, so its Hits(0,0) is
            ' the team hit count.
            AddTB(gInn, Format(glGA(glData.RTSGame).Team(x).BatStats(0).Hits(0, 0), ""), FS, 1 + x, iiCEnd + 2, Colors.Black, "C", 1, 1, 0, 4, "", False)
            AddTB(gInn, Format(glGA(glData.RTSGame).Team(x).Errors, ""), FS, 1 + x, iiCEnd + 3, Colors.Black, "C", 1, 1, 0, 4, "", False)
            ' While the game is not over, the record comes from the current standings. Once it is
            ' over, it comes from the record stored on the schedule entry, placed under the
            ' matching logo with the same column formula.
            If Not glGA(glData.RTSGame).Over Then
                AddTB(gHeader, "( " & Format(glStandingsDB(glGA(glData.RTSGame).Team(x).id).W, "") & " - " & Format(glStandingsDB(glGA(glData.RTSGame).Team(x).id).l, "") & " )", FS, 2, x * 2 * ((x = 1) * -1), Colors.Black, "CB", 1, 1, 0, 4, "", False)
            Else
                AddTB(gHeader, "( " & Format(glScheduleDB(glGA(glData.RTSGame).id).TeamRecord(0, x), "") & " - " & Format(glScheduleDB(glGA(glData.RTSGame).id).TeamRecord(1, x), "") & " )", FS, 2, x * 2 * ((x = 1) * -1), Colors.Black, "CB", 1, 1, 0, 4, "", False)
            End If
        Next
        ' A finished game adds the decisions line in row 7: W always, L always, and S only when a
        ' save pitcher is set.
        If glGA(glData.RTSGame).Over Then
            Dim tbPP As New TextBlock
            With tbPP
                Dim rnoBold As New Bold(New Run("W :  "))
                rnoBold.Foreground = Brushes.Black : rnoBold.Background = Brushes.Transparent : rnoBold.FontSize = FS
                .Inlines.Add(rnoBold)
                sTemp = glUIDDB((glScheduleDB(glGA(glData.RTSGame).id).wp)).fName
                ' The pitcher's record is appended only when WPWin is above 0.
                If (glScheduleDB(glGA(glData.RTSGame).id).WPWin > 0) Then sTemp = sTemp & " (" & Format(glScheduleDB(glGA(glData.RTSGame).id).WPWin, "") & "-" & Format(glScheduleDB(glGA(glData.RTSGame).id).WPLoss, "") & ")"
                Dim rno As New Run(sTemp)
                rno.Foreground = Brushes.Black : rno.Background = Brushes.Transparent : rno.FontSize = FS
                .Inlines.Add(rno)
                rnoBold = New Bold(New Run(",  L :  "))
                rnoBold.Foreground = Brushes.Black : rnoBold.Background = Brushes.Transparent : rnoBold.FontSize = FS
                .Inlines.Add(rnoBold)
                sTemp = glUIDDB(glScheduleDB(glGA(glData.RTSGame).id).LP).fName
                ' The loser's record is appended only when LPLoss is above 0.
                If (glScheduleDB(glGA(glData.RTSGame).id).LPLoss > 0) Then sTemp = sTemp & " (" & Format(glScheduleDB(glGA(glData.RTSGame).id).LPWin, "") & "-" & Format(glScheduleDB(glGA(glData.RTSGame).id).LPLoss, "") & ")"
                rno = New Run(sTemp)
                rno.Foreground = Brushes.Black : rno.Background = Brushes.Transparent : rno.FontSize = FS
                .Inlines.Add(rno)
                If (glScheduleDB(glGA(glData.RTSGame).id).sP > 0) Then
                    rnoBold = New Bold(New Run(",  S :  "))
                    rnoBold.Foreground = Brushes.Black : rnoBold.Background = Brushes.Transparent : rnoBold.FontSize = FS
                    .Inlines.Add(rnoBold)
                    sTemp = glUIDDB(glScheduleDB(glGA(glData.RTSGame).id).sP).fName
                    If (glScheduleDB(glGA(glData.RTSGame).id).SPS > 0) Then sTemp = sTemp & " (" & Format(glScheduleDB(glGA(glData.RTSGame).id).SPS, "") & ")"
                    rno = New Run(sTemp)
                    rno.Foreground = Brushes.Black : rno.Background = Brushes.Transparent : rno.FontSize = FS
                    .Inlines.Add(rno)
                End If
                .HorizontalAlignment = HorizontalAlignment.Center
                Grid.SetRow(tbPP, 3)
                ' The span exceeds g5's single column; WPF limits it to the columns that exist.
                Grid.SetColumnSpan(tbPP, 40)
                .Margin = New Thickness(4)
            End With
            Dim g5 As New Grid
            With g5
                .ColumnDefinitions.Add(New ColumnDefinition)
                Grid.SetRow(g5, 7)
                Grid.SetColumnSpan(g5, 3)
            End With
            gHeader.Children.Add(g5)
            g5.Children.Add(tbPP)
        End If

        ' A new scroll-button strip is made on every header build and starts collapsed. BoxClick
        ' makes it visible after switching to the play-by-play view.
        mStkScroll = New StackPanel
        With mStkScroll
            gHeader.Children.Add(mStkScroll)
            .Orientation = Orientation.Horizontal
            Grid.SetRow(mStkScroll, 7)
            Grid.SetColumn(mStkScroll, 0)
            Grid.SetColumnSpan(mStkScroll, 99)
            .HorizontalAlignment = HorizontalAlignment.Right
            .Children.Add(AddButton("Scroll to Top", 0, 123, 7, 99, True, False, False, False, 1, False, 0, 99, False, False, False))
            .Children.Add(AddButton("Scroll to Bottom", 1, 123, 7, 99, True, False, False, False, 1, False, 0, 99, False, False, False))
            .Visibility = Visibility.Collapsed
        End With

        gHeader.Children.Add(gInn)
        Return gHeader
    End Function
    ''' <summary>
    ''' Scrolls the play-by-play viewer. A Tag of 0 goes to the top and anything else to the bottom.
    ''' Handled is set so the click goes no further.
    ''' </summary>
    Public Sub BoxScroll(sender As Object, e As RoutedEventArgs)
        e.Handled = True
        Dim iSCI As Integer = Val(CType(sender, FrameworkElement).Tag)
        If iSCI = 0 Then
            svPBP.ScrollToHome()
        Else
            svPBP.ScrollToEnd()
        End If
    End Sub
    ''' <summary>
    ''' Adds a background border across row iRow of g, spanning 20 columns. iTeam -1 gives a
    ''' half-transparent light grey, used for Totals rows. Otherwise it uses the team's colour 2,
    ''' while titles drawn over it use colour 1.
    ''' </summary>
    Public Sub AddTeamBorder(g As Grid, iRow As Integer, iCol As Integer, iTeam As Integer)
        Dim bSC As New Border
        With bSC
            Grid.SetRow(bSC, iRow)
            Grid.SetColumnSpan(bSC, 20)
            If iTeam = -1 Then
                .Background = New SolidColorBrush(Colors.LightGray)
                .Background.Opacity = 0.5
            Else
                .Background = New SolidColorBrush(GetTeamColor(glGA(glData.RTSGame).Team(iTeam).id, 2))
            End If
        End With
        g.Children.Add(bSC)
    End Sub

    ''' <summary>
    ''' Builds team iT's batting table for row 0. It has a header row, one row for each BoxOrder
    ''' entry, a Totals row from BatStats(0), then substitution notes from ShowBoxSubs.
    ''' </summary>
    Public Function GetBoxBatters(iT As Integer) As Grid
        Dim gBat As New Grid
        With gBat
            Grid.SetColumn(gBat, iT)
            .Margin = New Thickness(5)
            .VerticalAlignment = VerticalAlignment.Top
            ' This second Margin assignment replaces the one two lines above.
            .Margin = New Thickness(10, 20, 10, 10)
            For i = 0 To 9
                .ColumnDefinitions.Add(New ColumnDefinition)
            Next
            ' Column 0 (the name and positions) gets 4 shares and column 7 (Avg) 1.5; the others
            ' get 1.
            .ColumnDefinitions(0).Width = New GridLength(4, GridUnitType.Star)
            .ColumnDefinitions(7).Width = New GridLength(1.5, GridUnitType.Star)
            .RowDefinitions.Add(New RowDefinition)
        End With
        AddTeamBorder(gBat, 0, 0, iT)
        Dim sLabel() As String = Split("AB*R*H*RBI*BB*SO*Avg*PO*A", "*")
        AddTB(gBat, " " & Trim(fGetNameT(glGA(glData.RTSGame).Team(iT).id, False)), FS, 0, 0, GetTeamColor(glGA(glData.RTSGame).Team(iT).id, 1), "LBM", 1, 1, 0, 0, "", False)
        For i = 0 To UBound(sLabel)
            AddTB(gBat, sLabel(i), FS, 0, i + 1, GetTeamColor(glGA(glData.RTSGame).Team(iT).id, 1), "RMB", 1, 1, 0, 0, "", False)
        Next

        ' Loops one past the BoxOrder length. The extra pass uses index 0, the Totals entry.
        For i = 1 To Len(glGA(glData.RTSGame).Team(iT).BoxOrder) / 2 + 1
            Dim iTrans As Integer = 0
            Dim sPos As String = ""
            If i = Len(glGA(glData.RTSGame).Team(iT).BoxOrder) / 2 + 1 Then
                iTrans = 0
            Else
                iTrans = Val(Mid(glGA(glData.RTSGame).Team(iT).BoxOrder, 1 + ((i - 1) * 2), 2))
                ' Entries whose BoxOrder index is above 9 + DH are indented with three spaces.
                If iTrans > 9 + glGA(glData.RTSGame).Team(iT).DH Then
                    sPos = "   "
                End If
            End If
            Dim cRefBat = glGA(glData.RTSGame).Team(iT).BatStats(iTrans)

            iTrans = glGA(glData.RTSGame).Team(iT).BatStats(iTrans).id
            Dim sStat1 As String = ""
            ' An id of 0 marks the Totals row, which gets the grey background and the "B" style
            ' prefix.
            If iTrans = 0 Then
                sPos = "Totals"
                sStat1 = "B"
                AddTeamBorder(gBat, gBat.RowDefinitions.Count, 0, -1)
            Else
                sPos = sPos & " " & Left(glBattersDB(glGA(glData.RTSGame).Team(iT).BatRosterID(iTrans)).cName, 1) & "." & Trim(glBattersDB(glGA(glData.RTSGame).Team(iT).BatRosterID(iTrans)).sName)
                Dim sD As String = ""
                ' Appends the short name of each non-zero position among PosString(0 to 5), in
                ' order. For example, two recorded positions give "A.Name,SS 2B ".
                For i2 = 0 To 5
                    If Trim(cRefBat.Field.PosString(i2)) <> 0 Then
                        sD = sD & fGetFieldPosShort(cRefBat.Field.PosString(i2), True) & " "
                    End If
                Next
                sPos = sPos & "," & sD
            End If

            gBat.RowDefinitions.Add(New RowDefinition)
            Dim iR As Integer = gBat.RowDefinitions.Count - 1
            sStat1 = sStat1 & "M"

            AddTB(gBat, sPos, FS, iR, 0, Colors.Black, "L" & sStat1, 1, 1, 0, 0, "", False)
            AddTB(gBat, Format(cRefBat.AB(0), ""), FS, iR, 1, Colors.Black, "R" & sStat1, 1, 1, 0, 0, "", False)
            AddTB(gBat, Format(cRefBat.Runs(0), ""), FS, iR, 2, Colors.Black, "R" & sStat1, 1, 1, 0, 0, "", False)
            AddTB(gBat, Format(cRefBat.Hits(0, 0), ""), FS, iR, 3, Colors.Black, "R" & sStat1, 1, 1, 0, 0, "", False)
            AddTB(gBat, Format(cRefBat.RBI(0), ""), FS, iR, 4, Colors.Black, "R" & sStat1, 1, 1, 0, 0, "", False)
            AddTB(gBat, Format(cRefBat.BB(0), ""), FS, iR, 5, Colors.Black, "R" & sStat1, 1, 1, 0, 0, "", False)
            AddTB(gBat, Format(cRefBat.k(0), ""), FS, iR, 6, Colors.Black, "R" & sStat1, 1, 1, 0, 0, "", False)
            Dim sAvg As Single = cRefBat.AVG
            Dim sBToT As Integer = 0
            Dim shT As Integer = 0
            ' When the stored AVG is 0 and the game is not archived, the average is recomputed as
            ' (season hits + game hits) / (season AB + game AB). For example, 30 hits in 100 AB
            ' plus 2 in 4 gives 32 / 104 = .308. If both AB figures are 0 it stays 0.
            If cRefBat.AVG = 0 And Not glScheduleDB(glGA(glData.RTSGame).id).Archived Then
                ' The Totals row uses the team's season batting data, and players use their own
                ' season data found through glUIDDB BatID. A BatID of 0 leaves only the game
                ' figures.
                If iTrans = 0 Then
                    sBToT = glTStatsB(glGA(glData.RTSGame).Team(iT).id).Data(4, 0, 0) + cRefBat.AB(0)
                    shT = glTStatsB(glGA(glData.RTSGame).Team(iT).id).Data(6, 0, 0) + cRefBat.Hits(0, 0)
                Else
                    sBToT = cRefBat.AB(0)
                    shT = cRefBat.Hits(0, 0)
                    With glBattersDB(glGA(glData.RTSGame).Team(iT).BatRosterID(iTrans))
                        Dim i1 = .UID
                        Dim i2 = glUIDDB(i1).BatID
                        If i2 > 0 Then
                            sBToT = sBToT + glPStatsB(i2).Data(4, 0, 0)
                            shT = shT + glPStatsB(i2).Data(6, 0, 0)
                        End If
                    End With
                End If
                If sBToT > 0 Then sAvg = shT / sBToT

            End If

            ' The "#.000" format drops the leading zero, so 0.308 shows as ".308".
            AddTB(gBat, Format(sAvg, "#.000"), FS, iR, 7, Colors.Black, "R" & sStat1, 1, 1, 0, 0, "", False)
            AddTB(gBat, Format(cRefBat.Field.PutOut(0), ""), FS, iR, 8, Colors.Black, "R" & sStat1, 1, 1, 0, 0, "", False)
            AddTB(gBat, Format(cRefBat.Field.Assist(0), ""), FS, iR, 9, Colors.Black, "R" & sStat1, 1, 1, 0, 0, "", False)
        Next
        ShowBoxSubs(gBat, iT)

        Return gBat
    End Function
    ''' <summary>
    ''' Builds team iT's pitching table for row 4. Pitchers appear in PitchStats order with decision
    ''' tags once the game is over, then a Totals row taken from PitchStats(0), which has no ERA.
    ''' </summary>
    Public Function GetBoxPitchers(iT As Integer) As Grid
        Dim gPitch As New Grid
        With gPitch
            Grid.SetColumn(gPitch, iT)
            Grid.SetRow(gPitch, 4)
            .Margin = New Thickness(5)
            .VerticalAlignment = VerticalAlignment.Top
            .Margin = New Thickness(10, 20, 10, 10)
            For i = 0 To 9
                .ColumnDefinitions.Add(New ColumnDefinition)
            Next
            .ColumnDefinitions(0).Width = New GridLength(4, GridUnitType.Star)
            .ColumnDefinitions(9).Width = New GridLength(1.5, GridUnitType.Star)
            .RowDefinitions.Add(New RowDefinition)

        End With
        AddTeamBorder(gPitch, 0, 0, iT)
        Dim sLabel() As String = Split("IP*H*R*ER*BB*SO*HR*BF*ERA", "*")

        AddTB(gPitch, " " & Trim(fGetNameT(glGA(glData.RTSGame).Team(iT).id, False)), FS, 0, 0, GetTeamColor(glGA(glData.RTSGame).Team(iT).id, 1), "LBM", 1, 1, 0, 0, "", False)
        For i = 0 To UBound(sLabel)
            AddTB(gPitch, sLabel(i), FS, 0, i + 1, GetTeamColor(glGA(glData.RTSGame).Team(iT).id, 1), "RMB", 1, 1, 0, 0, "", False)
        Next

        Dim cRef As New c_PitchStats
        Dim iPID As Integer = 0
        Dim sName As String = ""
        Dim sStat1 As String = ""
        ' Loops one past the last PitchStats index. The extra pass reads PitchStats(0) as the
        ' Totals row.
        For X = 1 To glGA(glData.RTSGame).Team(iT).PitchStats.Count
            Dim b As Boolean = True
            ' Real pitcher entries with id 0 are skipped. The Totals pass is always shown.
            If X <> glGA(glData.RTSGame).Team(iT).PitchStats.Count Then
                If glGA(glData.RTSGame).Team(iT).PitchStats(X).id = 0 Then
                    b = False
                End If
            End If
            If b Then
                Dim sString As String = ""
                If X = glGA(glData.RTSGame).Team(iT).PitchStats.Count Then
                    cRef = glGA(glData.RTSGame).Team(iT).PitchStats(0)
                    iPID = glGA(glData.RTSGame).Team(iT).PitchStats(0).id
                    sName = "Totals"
                    sStat1 = "B"
                    AddTeamBorder(gPitch, gPitch.RowDefinitions.Count, 0, -1)
                Else
                    cRef = glGA(glData.RTSGame).Team(iT).PitchStats(X)
                    iPID = glGA(glData.RTSGame).Team(iT).PitchStats(X).id
                    sName = " " & Left(glPitchersDB(glGA(glData.RTSGame).Team(iT).PitchRosterID(iPID)).cName, 1) & "." & Trim(glPitchersDB(glGA(glData.RTSGame).Team(iT).PitchRosterID(iPID)).sName)
                    ' Decision tags. W (BW when Track_BS is 1), L (BL) and S each replace sString
                    ' with a record. BS and H then append their cumulative count + 1, but never
                    ' for the winner or loser, and H also not for the save pitcher or after a
                    ' blown save.
                    If glGA(glData.RTSGame).Over Then
                        If iPID = glGA(glData.RTSGame).Team(iT).wp Then
                            If cRef.Track_BS = 1 Then
                                sString = " (BW, "
                            Else
                                sString = " (W, "
                            End If
                            sString = sString & Format(glScheduleDB(glGA(glData.RTSGame).id).WPWin, "")
                            sString = sString & "-"
                            sString = sString & Format(glScheduleDB(glGA(glData.RTSGame).id).WPLoss, "")
                            sString = sString & ")"
                        End If
                        If iPID = glGA(glData.RTSGame).Team(iT).LP Then
                            If cRef.Track_BS = 1 Then
                                sString = " (BL, "
                            Else
                                sString = " (L, "
                            End If
                            sString = sString & Format(glScheduleDB(glGA(glData.RTSGame).id).LPWin, "")
                            sString = sString & "-"
                            sString = sString & Format(glScheduleDB(glGA(glData.RTSGame).id).LPLoss, "")
                            sString = sString & ")"
                        End If
                        If iPID = glGA(glData.RTSGame).Team(iT).sP Then
                            sString = " (S, "
                            sString = sString & Format(glScheduleDB(glGA(glData.RTSGame).id).SPS, "")
                            sString = sString & ")"
                        End If
                        If cRef.Track_BS = 1 And iPID <> glGA(glData.RTSGame).Team(iT).LP And iPID <> glGA(glData.RTSGame).Team(iT).wp Then
                            sString = sString & " (BS, "
                            sString = sString & Format(cRef.Track_BS_Cum + 1, "")
                            sString = sString & ")"
                        End If
                        If cRef.Track_Hold = 1 And cRef.Track_BS = 0 And iPID <> glGA(glData.RTSGame).Team(iT).LP And iPID <> glGA(glData.RTSGame).Team(iT).wp And iPID <> glGA(glData.RTSGame).Team(iT).sP Then
                            sString = sString & " (H, "
                            sString = sString & Format(cRef.Track_Hold_Cum + 1, "")
                            sString = sString & ")"
                        End If
                    End If
                End If
                sName = sName & sString
                gPitch.RowDefinitions.Add(New RowDefinition)
                Dim iR As Integer = gPitch.RowDefinitions.Count - 1
                sStat1 = sStat1 & "M"

                AddTB(gPitch, sName, FS, iR, 0, Colors.Black, "L\" & sStat1, 1, 1, 0, 0, "", False)
                ' IP is stored in outs. For example, 20 outs gives Int(20 / 3) = 6 plus (20 Mod 3)
                ' / 10 = 0.2, shown as "6.2".
                Dim sIP As Single = Int(cRef.IP(0) / 3) + (cRef.IP(0) Mod 3) / 10
                AddTB(gPitch, Format(sIP, "#0.0"), FS, iR, 1, Colors.Black, "R" & sStat1, 1, 1, 0, 0, "", False)
                AddTB(gPitch, Format(cRef.Hits(0, 0), ""), FS, iR, 2, Colors.Black, "R" & sStat1, 1, 1, 0, 0, "", False)
                AddTB(gPitch, Format(cRef.r(0), ""), FS, iR, 3, Colors.Black, "R" & sStat1, 1, 1, 0, 0, "", False)
                AddTB(gPitch, Format(cRef.eR(0), ""), FS, iR, 4, Colors.Black, "R" & sStat1, 1, 1, 0, 0, "", False)
                AddTB(gPitch, Format(cRef.BB(0), ""), FS, iR, 5, Colors.Black, "R" & sStat1, 1, 1, 0, 0, "", False)
                AddTB(gPitch, Format(cRef.k(0), ""), FS, iR, 6, Colors.Black, "R" & sStat1, 1, 1, 0, 0, "", False)
                AddTB(gPitch, Format(cRef.Hits(4, 0), ""), FS, iR, 7, Colors.Black, "R" & sStat1, 1, 1, 0, 0, "", False)
                AddTB(gPitch, Format(cRef.BF(0), ""), FS, iR, 8, Colors.Black, "R" & sStat1, 1, 1, 0, 0, "", False)
                ' The Totals row gets no ERA cell.
                If sName <> "Totals" Then
                    Dim sERA As Single = 0
                    Dim tX As Integer = cRef.IP(0)
                    Dim tY As Integer = cRef.eR(0)
                    Dim iUID = glPitchersDB(glGA(glData.RTSGame).Team(iT).PitchRosterID(iPID)).UID
                    Dim i2 = glUIDDB(iUID).PitchID
                    If i2 > 0 Then
                        tX = tX + glPStatsP(i2).Data(11, 0, 0)
                        tY = tY + glPStatsP(i2).Data(14, 0, 0)
                    End If
                    ' The fallback ERA is (game ER + season ER) × 27 / (game outs + season outs).
                    ' For example, 6 ER over 60 outs gives 6 × 27 / 60 = 2.70. Season data is
                    ' added only when the pitcher has a PitchID.
                    If tX > 0 Then sERA = tY * 27 / tX
                    ' A stored positive ERA takes precedence over the computed one.
                    If cRef.ERA > 0 Then
                        AddTB(gPitch, Format(cRef.ERA, "#0.00"), FS, iR, 9, Colors.Black, "R" & sStat1, 1, 1, 0, 0, "", False)
                    Else
                        AddTB(gPitch, Format(sERA, "#0.00"), FS, iR, 9, Colors.Black, "R" & sStat1, 1, 1, 0, 0, "", False)
                    End If
                End If
            End If
        Next
        Return gPitch
    End Function

    ''' <summary>
    ''' Appends one text row, spanning 10 columns, for each substitution recorded against team iT,
    ''' in play order. Each Subs string is a series of 10-character records: type in character 1,
    ''' inning in 3 to 4, then 2-digit IDs in 5 to 6, 7 to 8 and 9 to 10.
    ''' </summary>
    Public Sub ShowBoxSubs(g As Grid, iT As Integer)
        'Subbed * batter out* pitcher out* batter In
        Dim sCheck As String = ""
        ' Runs one step past the stored plays. That last step reads the in-progress play's Subs
        ' from glGame, unless the game is over.
        For iPBP = 1 To glGA(glData.RTSGame).PBP.Count
            Dim sSub1 As String = ""
            If glGA(glData.RTSGame).PBP.Count = iPBP Then
                If glGA(glData.RTSGame).Over Then Exit Sub
                sSub1 = glGame(glData.RTSGame).ThisPBP.Subs(iT)
            Else
                sSub1 = glGA(glData.RTSGame).PBP(iPBP).Subs(iT)
            End If
            ' The number of records is the string length divided by 10.
            Dim zxu As Integer = Len(sSub1) / 10
            For zs = 1 To zxu
                Dim sSub2 As String = Mid(sSub1, 1 + (zs - 1) * 10, 10)
                Dim iSubType As Integer = Val(Mid(sSub2, 1, 1)) '1 BP, 2 Base, 3 Pitcher Out by Batter
                Dim iSub_GP As Integer = Val(Mid(sSub2, 3, 2))
                Dim iSub_GOut As Integer = Val(Mid(sSub2, 5, 2))
                Dim iPSub As Integer = Val(Mid(sSub2, 7, 2))
                Dim iSubBIN As Integer = Val(Mid(sSub2, 9, 2))
                Dim sSText As String = ""
                ' Types 1 and 2 name the player in 5 to 6 and the one they replaced. Type 3 names
                ' the pitcher in 7 to 8. Type 4 names the player in 5 to 6 and the position in 9
                ' to 10, unless that position is 1. Type 5 names the player in 9 to 10 and the
                ' position in 7 to 8, unless it is 1. Type 9 names the player in 9 to 10.
                Select Case iSubType
                    Case 1
                        ' The replaced player comes from fGetSubbed, which uses the BoxOrder entry
                        ' just before the substitute.
                        sSText = glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(iT).BatRosterID(iSub_GOut)).UID).sNameF & " batted for " & fGetSubbed(iSub_GOut, iT)
                    Case 2
                        sSText = glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(iT).BatRosterID(iSub_GOut)).UID).sNameF & " ran for " & fGetSubbed(iSub_GOut, iT)
                    Case 3
                        If iPSub > 0 Then
                            sSText = glUIDDB(glPitchersDB(glGA(glData.RTSGame).Team(iT).PitchRosterID(iPSub)).UID).sNameF & " pitching"
                        End If
                    Case 4
                        If iSubBIN <> 1 Then
                            sSText = glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(iT).BatRosterID(iSub_GOut)).UID).sNameF & " inserted at " & fGetFPosLong(iSubBIN)
                        End If
                    Case 5
                        If iPSub <> 1 Then
                            sSText = glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(iT).BatRosterID(iSubBIN)).UID).sNameF & " playing " & fGetFPosLong(iPSub)
                        End If
                    Case 9
                        sSText = glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(iT).BatRosterID(iSubBIN)).UID).sNameF & " batting in DH spot"
                End Select
                ' Other record types produce no text and are skipped. The inning is added through
                ' fGetTH.
                If sSText <> "" Then
                    sSText = sSText & " in the " & fGetTH(iSub_GP)
                    g.RowDefinitions.Add(New RowDefinition)
                    AddTB(g, sSText, FS, g.RowDefinitions.Count - 1, 0, Colors.Black, "LIM", 1, 10, 0, 0, "", False)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Finds sID in team sT's BoxOrder and returns the full name of the entry just before it. For
    ''' example, if sID is third, the second entry's name is returned. If sID is first, or not
    ''' present, the result is "".
    ''' </summary>
    Public Function fGetSubbed(sID As Integer, sT As Integer) As String
        fGetSubbed = ""
        For zs = 1 To Len(glGA(glData.RTSGame).Team(sT).BoxOrder) / 2
            Dim sBR As Integer = Val(Mid(glGA(glData.RTSGame).Team(sT).BoxOrder, 1 + (zs - 1) * 2, 2))
            sBR = glGA(glData.RTSGame).Team(sT).BatStats(sBR).id
            If sBR = sID Then
                If zs > 1 Then
                    sBR = Val(Mid(glGA(glData.RTSGame).Team(sT).BoxOrder, 1 + ((zs - 2) * 2), 2))
                    sBR = glGA(glData.RTSGame).Team(sT).BatStats(sBR).id
                    fGetSubbed = glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(sBR)).UID).sNameF
                End If
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns "First Last (Team)" for the player with the highest MVP value. The scan covers team
    ''' 0 batters, team 0 pitchers, team 1 batters and team 1 pitchers in that order, and only a
    ''' strictly greater value replaces the leader, so ties keep the first found. If no value is
    ''' above 0, the result is "".
    ''' </summary>
    Public Function fGetMVP() As String
        fGetMVP = ""

        Dim iHighNumAt(2) As Integer
        Dim iHighNum As Integer
        Dim sTeam As Integer
        Dim iCount As Integer
        Dim sName As Integer
        For sTeam = 0 To 1
            For iCount = 1 To glGA(glData.RTSGame).Team(sTeam).BatStats.Count - 1
                If glGA(glData.RTSGame).Team(sTeam).BatStats(iCount).MVP > iHighNum Then
                    iHighNum = glGA(glData.RTSGame).Team(sTeam).BatStats(iCount).MVP
                    iHighNumAt(0) = iCount
                    iHighNumAt(1) = sTeam
                    ' Slot 2 records whether the leader is a batter (1) or a pitcher (2), which
                    ' decides the database read below.
                    iHighNumAt(2) = 1
                End If
            Next
            For iCount = 1 To glGA(glData.RTSGame).Team(sTeam).PitchStats.Count - 1
                If glGA(glData.RTSGame).Team(sTeam).PitchStats(iCount).MVP > iHighNum Then
                    iHighNum = glGA(glData.RTSGame).Team(sTeam).PitchStats(iCount).MVP
                    iHighNumAt(0) = iCount
                    iHighNumAt(1) = sTeam
                    iHighNumAt(2) = 2
                End If
            Next
        Next
        Select Case iHighNumAt(2)
            Case 1
                sName = glGA(glData.RTSGame).Team(iHighNumAt(1)).BatStats(iHighNumAt(0)).id
                fGetMVP = Trim(glBattersDB(glGA(glData.RTSGame).Team(iHighNumAt(1)).BatRosterID(sName)).cName) & " " & Trim(glBattersDB(glGA(glData.RTSGame).Team(iHighNumAt(1)).BatRosterID(sName)).sName)
                fGetMVP = fGetMVP & " (" & Library_Baseball.fGetNameT(glGA(glData.RTSGame).Team(iHighNumAt(1)).id, False) & ")"
            Case 2
                sName = glGA(glData.RTSGame).Team(iHighNumAt(1)).PitchStats(iHighNumAt(0)).id
                fGetMVP = Trim(glPitchersDB(glGA(glData.RTSGame).Team(iHighNumAt(1)).PitchRosterID(sName)).cName) & " " & Trim(glPitchersDB(glGA(glData.RTSGame).Team(iHighNumAt(1)).PitchRosterID(sName)).sName)
                fGetMVP = fGetMVP & " (" & Library_Baseball.fGetNameT(glGA(glData.RTSGame).Team(iHighNumAt(1)).id, False) & ")"
        End Select
    End Function

    ''' <summary>
    ''' Handles the header buttons by their Tag number: 1 box, 2 play-by-play, 3 series, 4 print, 5
    ''' HTML, 6 text, 7 close. GetBoxHeader only creates tags 1 to 7; tags 8 and 9 are also handled
    ''' here.
    ''' </summary>
    Public Sub BoxClick(sender As Object, e As MouseButtonEventArgs)
        Dim a As Object = CType(sender, FrameworkElement).Tag
        mShowPBP = False
        Select Case Val(a)
            Case 1
                ' Redraws into the stadium panel when the stadium screen menu is 2. The Display
                ' call rebuilds the header and mStkScroll, so the visibility change must come
                ' after it.
                DisplayBoxscore(glData.StadiumScreenMenu = 2)
                mStkScroll.Visibility = Visibility.Collapsed
            Case 2
                mShowPBP = True
                DisplayPBP()
                ' The scroll buttons are shown only for the play-by-play view, whose viewer
                ' BoxScroll scrolls.
                mStkScroll.Visibility = Visibility.Visible
            Case 3
                DisplaySeries()
                mStkScroll.Visibility = Visibility.Collapsed
            Case 4
                QueryPrintScorecard(True, False, False, False)
            Case 5
                WebBoxscore("", "", "")
                Dim sTemp As String = fGetHTMLBoxScoreName(0)
                ' The message names the folder and the file name from fGetHTMLBoxScoreName(0).
                RooMessage("HTML Output", "File saved to:" & vbCr &
                       glUserPath & "HTML\" & glYear & "\" & vbCr &
                       sTemp & ".html", False)
            Case 6
                QueryTextBoxScore()
            Case 9
                OutPutCSV()
            Case 8
                QueryPrintScorecard(False, False, False, True)
            Case 7
                ' In stadium mode, closing a box that was opened from the real-time screen first
                ' points RTSGame back at the current real-time game.
                If glData.StadiumScreenMenu = 2 Then
                    If glData.RTSBox Then
                        glData.RTSGame = glRTS.ThisGame
                        glData.RTSBox = False
                    End If
                    ShowStadiumScreenMenu(1)
                Else
                    glSeasonW.FindName("dp_boxscore").visibility = Visibility.Collapsed
                    ' Outside stadium mode, the box panel is hidden and the menu chosen by
                    ' BoxScreen is shown. BoxScreen 3 and 4 lead to the same menu 4, and any other
                    ' value returns to menu 1 with the background chosen by the user option.
                    Select Case glData.BoxScreen
                        Case 1
                            SetBlankBackground()
                            glSeasonW.FindName("dp_menu5").visibility = Visibility.Visible
                            glSeasonW.FindName("dp_mnusummary").visibility = Visibility.Visible
                            glData.MainMenu = 5
                        Case 2
                            SetGraphicalBackground()
                            glSeasonW.FindName("dp_menu8").visibility = Visibility.Visible
                            glSeasonW.FindName("dp_mnusummary").visibility = Visibility.Visible
                            glData.MainMenu = 8
                        Case 3
                            SetBlankBackground()
                            glSeasonW.FindName("dp_menu4").visibility = Visibility.Visible
                            glSeasonW.FindName("dp_mnusummary").visibility = Visibility.Visible
                            glData.MainMenu = 4
                        Case 4
                            SetBlankBackground()
                            glSeasonW.FindName("dp_menu4").visibility = Visibility.Visible
                            glSeasonW.FindName("dp_mnusummary").visibility = Visibility.Visible
                            glData.MainMenu = 4
                        Case Else
                            If glUserOptions.GraphicalSchedule Then
                                SetGraphicalBackground()
                            Else
                                SetBlankBackground()
                            End If
                            glSeasonW.FindName("dp_mnusummary").visibility = Visibility.Visible
                            glData.MainMenu = 1
                            glSeasonW.FindName("dp_menu1").visibility = Visibility.Visible
                    End Select
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Builds the file-name stem for series exports from the schedule entry in glSeriesR(40, 0) and
    ''' its home team Team(1). The pattern is year (or "AF" for year 3000), name, then month and day
    ''' padded to two digits. For example, year 1927, month 10, day 5 gives "1927_Name_1005".
    ''' </summary>
    Public Function fGetSeriesName() As String
        Dim A As Integer
        A = glSeriesR(40, 0)
        If glTeamsDB(glScheduleDB(A).Team(1)).Year = 3000 Then
            fGetSeriesName = "AF_" & Trim(glTeamsDB(glScheduleDB(A).Team(1)).sName) & "_"
        Else
            fGetSeriesName = Format(glTeamsDB(glScheduleDB(A).Team(1)).Year, "") & "_" & Trim(glTeamsDB(glScheduleDB(A).Team(1)).sName) & "_"
        End If
        ' Right("0000" & n, 2) keeps the last two digits, so 5 becomes "05".
        fGetSeriesName += Right("0000" & Format(glScheduleDB(A).Month, ""), 2)
        fGetSeriesName += Right("0000" & Format(glScheduleDB(A).Day, ""), 2)
    End Function
    Public Sub OutPutCSV()
        ' Lock and the wait cursor stay on for the whole export and are cleared when it ends,
        ' whether or not both files are written.
        glData.Lock = True
        ' The wait cursor signals the export while both files are written.
        Mouse.OverrideCursor = Cursors.Wait
        Try
        CreateDir("CSV")
        CreateDir("CSV\" & Trim(glYear))
        ' FileMode.Create overwrites any existing file with the same name. The name ends in "_b"
        ' for batters and "_p" for pitchers.
        glWebFS = New FileStream(glUserPath & "csv\" & glYear & "\" & fGetSeriesName() & "_b.csv", FileMode.Create, FileAccess.Write, FileShare.None)
        glWebSR = New StreamWriter(glWebFS)
        ' Each data row writes UID, Name and Team, then exactly 18 glSeriesB columns in the
        ' header's order, 21 fields in all.
        glWebSR.WriteLine("UID,Name,Team,G,AB,R,H,2B,3B,HR,RBI,SB,CS,BB,SO,SH,SF,IBB,HBP,GDP,PA")
        Dim sRes As String
        Dim s As Integer, e As Integer, iPid As Integer, sTeam As String
        ' Rows are grouped by team: glGA(0) team 0, then team 1. A player is written when
        ' glSeriesB row 3 matches that team's id.
        For s = 0 To 1
            For e = 1 To UBound(glSeriesB_S)
                If glSeriesB(3, CInt(glSeriesB_S(e))) = glGA(0).Team(s).id Then
                    iPid = glSeriesB(2, glSeriesB_S(e))
                    sRes = Trim(glUIDDB(iPid).UID) & "," & Trim(glUIDDB(iPid).cName) & " " & Trim(glUIDDB(iPid).sName) & ","
                    sTeam = fGetSNameT(glGA(0).Team(s).id, False)
                    sRes = sRes & sTeam
                    sRes = sRes & "," & Format(glSeriesB(1, glSeriesB_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesB(7, glSeriesB_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesB(8, glSeriesB_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesB(9, glSeriesB_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesB(10, glSeriesB_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesB(11, glSeriesB_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesB(12, glSeriesB_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesB(13, glSeriesB_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesB(22, glSeriesB_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesB(23, glSeriesB_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesB(14, glSeriesB_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesB(16, glSeriesB_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesB(18, glSeriesB_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesB(19, glSeriesB_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesB(15, glSeriesB_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesB(17, glSeriesB_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesB(21, glSeriesB_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesB(6, glSeriesB_S(e)), "")

                    glWebSR.WriteLine(sRes)
                End If
            Next
        Next
        ' The batter file is closed before the same glWebFS and glWebSR fields are reused for the
        ' pitcher file.
        glWebSR.Close()
        glWebFS.Close()
        glWebSR.Dispose()
        glWebFS.Dispose()

        glWebFS = New FileStream(glUserPath & "csv\" & glYear & "\" & fGetSeriesName() & "_p.csv", FileMode.Create, FileAccess.Write, FileShare.None)
        glWebSR = New StreamWriter(glWebFS)
        ' Pitcher rows write UID, Name and Team, then 20 glSeriesP columns, matching the 23 header
        ' fields.
        glWebSR.WriteLine("UID,Name,Team,W,L,G,GS,CG,SHO,SV,IP,H,R,ER,HR,BB,IBB,SO,HBP,WP,BFP,GDP,BLK")
        For s = 0 To 1
            For e = 1 To UBound(glSeriesP_S)
                If glSeriesP(3, glSeriesP_S(e)) = glGA(0).Team(s).id Then
                    iPid = glSeriesP(2, glSeriesP_S(e))
                    sRes = Trim(glUIDDB(iPid).UID) & "," & Trim(glUIDDB(iPid).cName) & " " & Trim(glUIDDB(iPid).sName) & ","
                    sTeam = fGetSNameT(glGA(0).Team(s).id, False)
                    sRes = sRes & sTeam
                    sRes = sRes & "," & Format(glSeriesP(7, glSeriesP_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesP(8, glSeriesP_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesP(1, glSeriesP_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesP(21, glSeriesP_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesP(22, glSeriesP_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesP(23, glSeriesP_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesP(9, glSeriesP_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesP(11, glSeriesP_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesP(12, glSeriesP_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesP(13, glSeriesP_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesP(14, glSeriesP_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesP(17, glSeriesP_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesP(15, glSeriesP_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesP(36, glSeriesP_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesP(16, glSeriesP_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesP(18, glSeriesP_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesP(37, glSeriesP_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesP(20, glSeriesP_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesP(27, glSeriesP_S(e)), "")
                    sRes = sRes & "," & Format(glSeriesP(38, glSeriesP_S(e)), "")

                    glWebSR.WriteLine(sRes)
                End If
            Next
        Next
        ' A final empty line follows the pitcher rows.
        glWebSR.WriteLine()

        glWebSR.Close()
        glWebFS.Close()
        glWebSR.Dispose()
        glWebFS.Dispose()
        Finally
            Mouse.OverrideCursor = Nothing
            glData.Lock = False
            ' Disposing again after the explicit Close is allowed for streams. It also releases
            ' the files if an exception stopped the export partway.
            If glWebSR IsNot Nothing Then glWebSR.Dispose()
            If glWebFS IsNot Nothing Then glWebFS.Dispose()
        End Try

        ' Reached only when both files were written, since an exception leaves the Sub after the
        ' Finally block.
        RooMessage("CSV Output", "Output saved to:" & vbCr & glUserPath & "CSV\" & glYear, False)
    End Sub
    ''' <summary>
    ''' Loads a game chosen from a list. The Tag is "gameId:boxScreen". glGA and glGame are reset to
    ''' one fresh entry at index 0, which RTSGame then points to, before fLoad_GA fills it. A Tag
    ''' without ":" makes ab(1) out of range.
    ''' </summary>
    Public Sub BoxNewClick(sender As Object, e As MouseButtonEventArgs)
        Dim a As Object = CType(sender, FrameworkElement).Tag
        Dim ab() As String = Split(a, ":")
        glGA.Clear()
        glGA.Add(New c_GA)
        glGame.Clear()
        glGame.Add(New c_Game)
        glData.RTSGame = 0
        ' The game is loaded into slot 0, the slot just made current, so every
        ' glGA(glData.RTSGame) read in this module sees it.
        File_LoadSave.fLoad_GA(Val(ab(0)), 0, True)
        ' BoxScreen tells the Close button in BoxClick which menu to return to.
        glData.BoxScreen = Val(ab(1))
        ShowMainMenu(99)
    End Sub
    ''' <summary>
    ''' Same as BoxNewClick, but a right-click when edits are allowed opens player screen menu 6
    ''' with the Tag's first value instead of showing the box.
    ''' </summary>
    Public Sub BoxNewPlayerClick(sender As Object, e As MouseEventArgs)
        Dim a As Object = CType(sender, FrameworkElement).Tag
        Dim ab() As String = Split(a, ":")
        glGA.Clear()
        glGA.Add(New c_GA)
        glGame.Clear()
        glGame.Add(New c_Game)
        glData.RTSGame = 0
        File_LoadSave.fLoad_GA(Val(ab(0)), 0, True)
        ' The game is loaded before this check, so it is loaded even when the player menu is
        ' opened.
        If e.RightButton = MouseButtonState.Pressed And glSeasonOptions.AllowEdits Then
            ShowPlayerScreenMenu(6, Val(ab(0)))
        Else
            glData.BoxScreen = Val(ab(1))
            ShowMainMenu(99)
        End If
    End Sub
    ''' <summary>
    ''' Same as BoxNewPlayerClick, but the right-click opens player screen menu 7.
    ''' </summary>
    Public Sub BoxNewPlayerPClick(sender As Object, e As MouseEventArgs)
        Dim a As Object = CType(sender, FrameworkElement).Tag
        Dim ab() As String = Split(a, ":")
        glGA.Clear()
        glGA.Add(New c_GA)
        glGame.Clear()
        glGame.Add(New c_Game)
        glData.RTSGame = 0
        File_LoadSave.fLoad_GA(Val(ab(0)), 0, True)
        If e.RightButton = MouseButtonState.Pressed And glSeasonOptions.AllowEdits Then
            ShowPlayerScreenMenu(7, Val(ab(0)))
        Else
            glData.BoxScreen = Val(ab(1))
            ShowMainMenu(99)
        End If
    End Sub
    ''' <summary>
    ''' Replaces the box panel's content with the header and a play-by-play viewer. It is the only
    ''' place svPBP is set, which BoxScroll needs.
    ''' </summary>
    Public Sub DisplayPBP()
        With glSeasonW
            Dim dp As DockPanel = .dp_boxscore
            If glData.StadiumScreenMenu = 2 Then
                dp = .dp_stadiumboxscore
            End If
            With dp
                .Children.Clear()
                ' Reuses mSS from the last DisplayBoxscore so the Series Stats button matches the
                ' one in the box view.
                .Children.Add(GetBoxHeader(mSS))

                svPBP = New ScrollViewer
                svPBP.VerticalScrollBarVisibility = ScrollBarVisibility.Auto
                svPBP.Background = Brushes.White
                svPBP.MaxWidth = 1024

                svPBP.Content = GetPBP()

                .Children.Add(svPBP)
            End With
        End With
    End Sub
    ''' <summary>
    ''' Replaces the panel's content with the series header and series content. The viewer is local,
    ''' so BoxScroll still acts on the last play-by-play viewer.
    ''' </summary>
    Public Sub DisplaySeries()
        With glSeasonW
            Dim dp As DockPanel = .dp_boxscore
            If glData.StadiumScreenMenu = 2 Then
                dp = .dp_stadiumboxscore
            End If
            With dp
                .Children.Clear()
                .Children.Add(GetBoxHeaderSeries())

                Dim sv As New ScrollViewer
                sv.VerticalScrollBarVisibility = ScrollBarVisibility.Auto
                sv.Background = Brushes.White
                sv.MaxWidth = 1024

                sv.Content = GetSeries()
                .Children.Add(sv)
            End With
        End With
    End Sub
End Module
