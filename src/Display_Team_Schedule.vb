' Builds the season schedule table for the user's team (glData.Team) inside the season window's
' team panel. ShowTeamSchedule clears the panel, makes a 17-column grid and adds a title row. It
' then walks the team's game list, adding a month header whenever the month changes, a
' series-status row between rounds in exhibition or playoff mode, and one row per non-cancelled
' game through AddTeamSchedule. Every helper first appends a RowDefinition and then writes into
' the last row, so a row must exist before its cells are placed. Played (archived) games fill all
' 17 columns and get a clickable stripe, while unplayed games show only the first five columns
' plus probable starters.
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Media.Effects


Module Display_Team_Schedule


    ''' <summary>
    ''' Appends one row for schedule entry SchedNo. GameNo is the displayed game count and also the
    ''' column index into glTGBDB standings snapshots, and ScreenNo only sets the stripe shade. Loop
    ''' case i fills grid column i, so the 17 cases line up with the 17 columns built in
    ''' ShowTeamSchedule.
    ''' </summary>
    Public Sub AddTeamSchedule(SchedNo As Integer, g As Grid, GameNo As Integer, ScreenNo As Integer)

        With glScheduleDB(SchedNo)
            g.RowDefinitions.Add(New RowDefinition)
            Dim cc As Integer = 16 'Number of Details lines
            ' cc is the last column the loop writes. Unplayed games stop at 4, so they show only
            ' the game number, date, home/away marker, logo and opponent name.
            If .Archived = False Then cc = 4

            'Add Stripe Background
            Dim brd As New Border
            brd.Background = New SolidColorBrush(Colors.Transparent)
            ' Even ScreenNo rows are tinted light gray and odd rows stay transparent, so at
            ' opacity 0.2 rows 1, 3, 5 stay clear and rows 2, 4, 6 are shaded.
            If ScreenNo Mod 2 = 0 Then
                brd.Background = New SolidColorBrush(Colors.LightGray)
            End If
            brd.Background.Opacity = 0.2
            brd.BorderThickness = New System.Windows.Thickness(0)
            Grid.SetColumnSpan(brd, 17)
            Panel.SetZIndex(brd, 2)
            Grid.SetRow(brd, g.RowDefinitions.Count - 1)
            If .Archived = True Then
                ' Only played games get the stripe. Its Tag is the schedule index followed by ":3"
                ' (entry 57 gives "57:3"), and BoxNewClick receives it on mouse-down.
                brd.Tag = Format(SchedNo, "") & ":3"
                AddHandler brd.MouseDown, AddressOf BoxNewClick
                g.Children.Add(brd)
            End If

            Dim cWin As Boolean = True
            Dim AwayTeam As Integer = 0
            If .ForFeitTeam > 0 Then  'Forfeit
                ' ThrownOut = 2 - ForFeitTeam turns the 1-based ForFeitTeam into a Team() index:
                ' ForFeitTeam 1 names Team(1) and ForFeitTeam 2 names Team(0). This message takes
                ' the place of the starter display.
                Dim ThrownOut As Integer = 1 - (.ForFeitTeam - 1)
                AddGridTB(g, "Game will be Forfeited by " & Trim(fGetNameT(.Team(ThrownOut), False)),
                    Brushes.Black, g.RowDefinitions.Count - 1, 14, "LB", 12, 1, 3, "", "")
            Else
                If .Archived = False Then
                    'Home @ TOP
                    Dim sv As Integer = 0
                    ' sv is the user team's slot in Team(), so the user's starter goes in column
                    ' 14 and, after sv flips, the opponent's goes in column 15.
                    If glScheduleDB(SchedNo).Team(1) = glData.Team Then sv = 1
                    Dim sp As Integer = fGetSP(SchedNo, glScheduleDB(SchedNo).Team(sv), sv)
                    Dim t10 As String = ""
                    ' A starter appears only when fGetSP returns a positive pitcher index;
                    ' otherwise that column stays empty.
                    If sp > 0 Then
                        Dim sH As String = ""
                        ' The hand letter is B for switch pitchers, otherwise R for Throws 1 and L
                        ' for Throws 2. Any other Throws value leaves empty parentheses.
                        If glPitchersDB(sp).Switch = True Then
                            sH = "B"
                        Else
                            Select Case glPitchersDB(sp).Throws
                                Case 1
                                    sH = "R"
                                Case 2
                                    sH = "L"
                            End Select
                        End If
                        t10 = "(" & sH & ") " & glUIDDB(glPitchersDB(sp).UID).fName
                        ' PitchID points into glPStatsP, and Data(3,0,0) and Data(4,0,0) are
                        ' joined as a pair, for example "(R) Name 7-3". A pitcher without a
                        ' PitchID shows 0-0.
                        Dim iP As Integer = glUIDDB(glPitchersDB(sp).UID).PitchID
                        If iP > 0 Then
                            t10 = t10 & " " & Format(glPStatsP(iP).Data(3, 0, 0), "")
                            t10 = t10 & "-" & Format(glPStatsP(iP).Data(4, 0, 0), "")
                        Else
                            t10 = t10 & " 0-0"
                        End If
                        ' The tag is "4:" plus the pitcher UID padded with leading zeros to four
                        ' characters, so UID 37 gives "4:0037".
                        AddGridTB(g, t10,
                        Brushes.Black, g.RowDefinitions.Count - 1, 14, "LZI", 12, 1, 3,
                        "4:" & Right("0000" & Format(glPitchersDB(sp).UID, ""), 4), "")
                    End If

                    'Away Starter
                    sv = 1 - sv
                    ' This builds the same text as the first starter block for the other side, so
                    ' the two blocks must be changed together.
                    sp = fGetSP(SchedNo, glScheduleDB(SchedNo).Team(sv), sv)
                    t10 = ""
                    If sp > 0 Then
                        Dim sH As String = ""
                        If glPitchersDB(sp).Switch = True Then
                            sH = "B"
                        Else
                            Select Case glPitchersDB(sp).Throws
                                Case 1
                                    sH = "R"
                                Case 2
                                    sH = "L"
                            End Select
                        End If
                        t10 = "(" & sH & ") " & glUIDDB(glPitchersDB(sp).UID).fName
                        Dim iP As Integer = glUIDDB(glPitchersDB(sp).UID).PitchID
                        If iP > 0 Then
                            t10 = t10 & " " & Format(glPStatsP(iP).Data(3, 0, 0), "")
                            t10 = t10 & "-" & Format(glPStatsP(iP).Data(4, 0, 0), "")
                        Else
                            t10 = t10 & " 0-0"
                        End If
                        AddGridTB(g, t10,
                        Brushes.Black, g.RowDefinitions.Count - 1, 15, "LZI", 12, 1, 3,
                        "4:" & Right("0000" & Format(glPitchersDB(sp).UID, ""), 4), "")
                    End If
                End If
            End If

            For i = 0 To cc
                Dim tx As String = ""
                Dim bBold As Boolean = False
                ' AwayTeam holds the Team() index of the user's side (0 or 1), and 1 - AwayTeam is
                ' the opponent. Every score, hits, record and pitcher-slot lookup below depends on
                ' it.
                If glData.Team = .Team(1) Then AwayTeam = 1
                Dim st As String = "C"
                Select Case i
                    Case 0
                        tx = Format(GameNo, "")
                    Case 1
                        Dim dd As Date = fGetScheduleDate(SchedNo)
                        tx = fGetDayNameShort(dd.DayOfWeek) & ", " & fGetMonthNameShort(.Month) & " " & Format(.Day, "")
                        st = "L"
                    Case 2
                        tx = "VS "
                        ' When the user team is Team(0) the marker reads "@"; otherwise it reads
                        ' "VS".
                        If glData.Team = .Team(0) Then tx = "@ "
                        st = "L"
                    Case 3
                        Dim Opp As Integer = .Team(1)
                        If glData.Team = Opp Then Opp = .Team(0)
                        Dim LogoName = fGetTeamLogo(Opp, "")
                        ' The logo is sized at one fortieth of the season window's current height.
                        ' Nothing is drawn when fGetTeamLogo returns an empty name.
                        If LogoName <> "" Then AddGridImage(glUserPath & "pictures\logos\" & LogoName, g, g.RowDefinitions.Count - 1, 3, 1, 1, False, CSng(glSeasonW.ActualHeight / 40), "", False)
                    Case 4
                        tx = fGetNameT(.Team(1 - AwayTeam), False)
                        st = "L"
                    Case 5
                        tx = "W"
                        ' Only a strictly lower user score gives "L", so a tie shows "W". cWin
                        ' also decides which decision pitcher cases 14 and 15 append, so this case
                        ' must run before them.
                        If .Score(0, AwayTeam) < .Score(0, 1 - AwayTeam) Then
                            tx = "L"
                            cWin = False
                        End If
                        st = "L"
                    Case 6
                        ' The user's runs come first whether home or away: user 5 and opponent 3
                        ' shows "5-3".
                        tx = Format(.Score(0, AwayTeam), "") & "-" & Format(.Score(0, 1 - AwayTeam), "")
                        bBold = True
                    Case 7
                        tx = Format(.Hits(AwayTeam), "")
                    Case 8 ' Hits
                        tx = Format(.Hits(1 - AwayTeam), "")
                    Case 9 ' Errors
                        tx = Format(.Errors(AwayTeam), "")
                    Case 10 ' Record
                        tx = Format(.TeamRecord(0, AwayTeam), "") & "-" & Format(.TeamRecord(1, AwayTeam), "")
                        If glMiscDB.Playoff = True Then tx = "   -"
                    Case 11 ' GB
                        ' Data(0) is the place and Data(2) a tie value. A value of -1 prefixes
                        ' "t-" to the place, 0 shows the place alone, and a positive value is
                        ' subtracted first: place 4 with 2 gives "t-" plus fGetTH(2), and a
                        ' difference of 0 shows "t-1st".
                        If glTGBDB(glData.Team).Data(2, GameNo) = -1 Then
                            tx = "t-" & fGetTH(Int(glTGBDB(glData.Team).Data(0, GameNo)))
                        ElseIf glTGBDB(glData.Team).Data(2, GameNo) = 0 Then
                            tx = fGetTH(Int(glTGBDB(glData.Team).Data(0, GameNo)))
                        Else
                            tx = "t-" & fGetTH(Int(glTGBDB(glData.Team).Data(0, GameNo) - glTGBDB(glData.Team).Data(2, GameNo)))
                            If Int(glTGBDB(glData.Team).Data(0, GameNo) - glTGBDB(glData.Team).Data(2, GameNo)) = 0 Then tx = "t-1st"
                        End If
                        If glMiscDB.Playoff = True Then tx = "-"
                    Case 12 ' GB
                        ' A negative Data(1) is printed with a plus sign: -2.5 gives "+2.5", and 3
                        ' gives "3.0".
                        If glTGBDB(glData.Team).Data(1, GameNo) < 0 Then
                            tx = "+" & Format(-glTGBDB(glData.Team).Data(1, GameNo), "#0.0")
                        Else
                            tx = Format(glTGBDB(glData.Team).Data(1, GameNo), "#0.0")
                        End If
                        If glMiscDB.Playoff = True Then tx = "-"
                    Case 13 ' Streak
                        If glMiscDB.Playoff = True Then
                            tx = "-"
                        Else
                            ' The streak is signed: -3 gives "L3", 4 gives "W4" and 0 gives "W0".
                            If glTGBDB(glData.Team).Data(5, GameNo) < 0 Then
                                tx = "L" & Format(-glTGBDB(glData.Team).Data(5, GameNo), "")
                            Else
                                tx = "W" & Format(glTGBDB(glData.Team).Data(5, GameNo), "")
                            End If
                        End If
                    Case 14
                        tx = ""
                        ' Data(3 + side) holds a pitcher UID for the user's side, shown in
                        ' capitals when it equals the winning pitcher. If the user won with a
                        ' different winner, "/" plus the winner in capitals is appended. If the
                        ' user lost, the losing pitcher is appended in normal case.
                        If glTGBDB(glData.Team).Data(3 + AwayTeam, GameNo) > 0 Then 'uid wp
                            If glTGBDB(glData.Team).Data(3 + AwayTeam, GameNo) = .wp Then
                                tx = UCase(Trim(glUIDDB(CInt(glTGBDB(glData.Team).Data(3 + AwayTeam, GameNo))).sName))
                            Else
                                tx = Trim(glUIDDB(CInt(glTGBDB(glData.Team).Data(3 + AwayTeam, GameNo))).sName)
                            End If
                        End If
                        If .wp > 0 And cWin = True Then
                            If glTGBDB(glData.Team).Data(3 + AwayTeam, GameNo) <> .wp Then
                                tx = tx & "/" & UCase(Trim(glUIDDB(.wp).sName))
                            End If
                        End If
                        If .LP > 0 And cWin = False Then
                            If glTGBDB(glData.Team).Data(3 + AwayTeam, GameNo) <> .LP Then
                                tx = tx & "/" & Trim(glUIDDB(.LP).sName)
                            End If
                        End If
                        ' With no stored pitcher the text begins with "/", and Replace strips it.
                        ' Only one slash can be present here, so the name itself is unchanged.
                        If Left(tx, 1) = "/" Then tx = Replace(tx, "/", "")
                        st = "L"
                        bBold = True
                    Case 15
                        tx = ""
                        ' This mirrors case 14 for the opponent's pitcher slot, with the cWin
                        ' tests swapped so each decision pitcher lands in the column of the side
                        ' that earned it.
                        If glTGBDB(glData.Team).Data(3 + (1 - AwayTeam), GameNo) > 0 Then 'uid lp
                            If glTGBDB(glData.Team).Data(3 + (1 - AwayTeam), GameNo) = .wp Then
                                tx = UCase(Trim(glUIDDB(CInt(glTGBDB(glData.Team).Data(3 + (1 - AwayTeam), GameNo))).sName))
                            Else
                                tx = Trim(glUIDDB(CInt(glTGBDB(glData.Team).Data(3 + (1 - AwayTeam), GameNo))).sName)
                            End If
                        End If
                        If .wp > 0 And cWin = False Then
                            If glTGBDB(glData.Team).Data(3 + (1 - AwayTeam), GameNo) <> .wp Then
                                tx = tx & "/" & UCase(Trim(glUIDDB(.wp).sName))
                            End If
                        End If
                        If .LP > 0 And cWin = True Then
                            If glTGBDB(glData.Team).Data(3 + (1 - AwayTeam), GameNo) <> .LP Then
                                tx = tx & "/" & Trim(glUIDDB(.LP).sName)
                            End If
                        End If
                        If Left(tx, 1) = "/" Then tx = Replace(tx, "/", "")
                        st = "L"
                        bBold = True
                    Case 16
                        tx = ""
                        ' The save pitcher is listed in normal case whenever sP is set, whichever
                        ' side earned it.
                        If .sP > 0 Then
                            tx = Trim(glUIDDB(.sP).sName)
                        End If
                        st = "L"
                End Select
                ' Empty text creates no text block at all, so blank cells hold no element.
                If tx <> "" Then AddGridTB(g, tx, Brushes.Black, g.RowDefinitions.Count - 1, i, st, 12, 1, 1, "", "")
            Next
        End With


    End Sub

    ''' <summary>
    ''' Each call rebuilds the schedule from scratch. Clearing dp_TeamStuff drops any earlier grid,
    ''' so repeated calls do not stack tables.
    ''' </summary>
    Public Sub ShowTeamSchedule()
        Dim dp As DockPanel = glSeasonW.dp_TeamStuff
        dp.Children.Clear()
        Dim g As New Grid
        dp.Children.Add(g)
        g.Margin = New System.Windows.Thickness(5)

        With g
            .RowDefinitions.Add(New RowDefinition)
            ' There are 17 star-sized columns totalling 23.55 units. Opponent and pitcher columns
            ' (4, 14, 15) take 3 units each, about 12.7% of the width apiece.
            For i = 0 To 16
                Dim cc As New ColumnDefinition
                Select Case i
                    'Gm,Month, dow, Opponent,Result,w/l, HomeFA Hits, OppHitsE,Errors, WL, Pos , GB,Strk   ' Own / Opp /Save
                    Case 1
                        cc.Width = New GridLength(2, GridUnitType.Star)
                    Case 2
                        cc.Width = New GridLength(0.5, GridUnitType.Star)
                    Case 5
                        cc.Width = New GridLength(0.3, GridUnitType.Star)
                    Case 3
                        cc.Width = New GridLength(0.75, GridUnitType.Star)
                    Case 4, 14, 15
                        cc.Width = New GridLength(3, GridUnitType.Star)
                    Case 16
                        cc.Width = New GridLength(2, GridUnitType.Star)
                    Case Else
                        cc.Width = New GridLength(1, GridUnitType.Star)
                End Select
                .ColumnDefinitions.Add(cc)
            Next
        End With
        AddTeamScheduleHeader(g)
        Dim iM As Integer = 0
        Dim iR As Integer = 0
        Dim iScrN As Integer = 0
        Dim iG As Integer = 0
        ' Games(0) holds the count, and Games(1) through Games(count) are schedule indices into
        ' glScheduleDB, shown in list order.
        For i As Integer = 1 To glTeamGamesDB(glData.Team).Games(0) 'Go through all Games
            With glScheduleDB(glTeamGamesDB(glData.Team).Games(i))
                If .Cancelled = False Then
                    ' iG is the previous shown game, and the iG > 0 test skips the very first
                    ' game. When the round changes, the finished round's series row goes in before
                    ' the new round's rows.
                    If .Round <> glScheduleDB(iG).Round And iG > 0 Then
                        If glSeasonOptions.Exhibition = True Or glMiscDB.Playoff = True Then
                            ShowSeriesResult(iG, g)
                        End If
                    End If
                    If .Month <> iM Then
                        iM = .Month
                        AddTeamScheduleMonthHeader(iM, g)
                    End If
                    ' iScrN and iR both count only non-cancelled games, so the game number, the
                    ' glTGBDB column and the stripe parity advance together.
                    iScrN += 1
                    iR += 1
                    AddTeamSchedule(glTeamGamesDB(glData.Team).Games(i), g, iScrN, iR)
                    iG = glTeamGamesDB(glData.Team).Games(i)
                End If
            End With
        Next
        If glSeasonOptions.Exhibition = True Or glMiscDB.Playoff = True Then
            ' The last series row uses the final entry in the list, closing the round that the
            ' in-loop check never reaches.
            ShowSeriesResult(glTeamGamesDB(glData.Team).Games(glTeamGamesDB(glData.Team).Games(0)), g)
        End If
    End Sub

    ''' <summary>
    ''' Adds one row with fGetSeriesStatus text for the series containing schedule entry iG. It
    ''' starts at column 4 with a span of 20, so it runs to the grid's right edge.
    ''' </summary>
    Public Sub ShowSeriesResult(iG As Integer, g As Grid)
        With g
            .RowDefinitions.Add(New RowDefinition)
            Dim tx As String = fGetSeriesStatus(iG)
            AddGridTB(g, tx, Brushes.Black, .RowDefinitions.Count - 1, 4, "IL", 12, 1, 20, "", "")
        End With

    End Sub

    Public Sub AddTeamScheduleMonthHeader(iM As Integer, g As Grid)
        With g
            .RowDefinitions.Add(New RowDefinition)
            For i As Integer = 0 To 16
                ' Splitting on "*" yields exactly 17 labels, one per column. The month name sits
                ' over the date column, and the empty entries leave space beside OPPONENT and
                ' RESULT.
                Dim sp() As String = Split("GM*" & fGetMonthName(iM) & "***OPPONENT*RESULT**HF*HA*E*W-L*POS*GB*Strk*OWN*OPP*SAVE", "*")
                Dim ss As Integer = 1
                ' RESULT spans 2 columns so it covers both the W/L letter in column 5 and the
                ' score in column 6.
                Select Case i
                    Case 2
                        ss = 3
                    Case 5
                        ss = 2
                End Select
                Dim st As String = "C"
                Select Case i
                    ' These columns are left-aligned like the matching game-row text, and st & "B"
                    ' makes every heading bold.
                    Case 1, 4, 5, 14, 15, 16
                        st = "L"
                End Select
                AddGridTB(g, sp(i), Brushes.Black, .RowDefinitions.Count - 1, i, st & "B", 12, 1, ss, "", "")
            Next
        End With
    End Sub

    ''' <summary>
    ''' Adds a title row across all 17 columns with team color 2 as the fill and color 1 as the
    ''' text, showing the team name, glYear and "Season Schedule".
    ''' </summary>
    Public Sub AddTeamScheduleHeader(g As Grid)
        Dim lb As New Controls.Label
        Dim cFill As Color = GetTeamColor(glData.Team, 2)
        With g
            .RowDefinitions.Add(New RowDefinition)
            Grid.SetColumnSpan(lb, 17)
            Grid.SetColumn(lb, 0)
            Grid.SetRow(lb, .RowDefinitions.Count - 1)
            lb.Background = New SolidColorBrush(cFill)
            lb.Foreground = New SolidColorBrush(GetTeamColor(glData.Team, 1))
            lb.FontWeight = FontWeights.Bold
            lb.Padding = New System.Windows.Thickness(2, 0, 0, 0)
            lb.FontSize = GetFontSize(12, False)
            Dim LabelName As String = "   " & Trim(glTeamsDB(glData.Team).Name) & " " & glYear & " Season Schedule"
            lb.VerticalContentAlignment = VerticalAlignment.Center
            lb.Content = LabelName
            .Children.Add(lb)
        End With

    End Sub

End Module
