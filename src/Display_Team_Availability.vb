' Builds a usage screen for the selected team. For one month it shows a tile per month, a column
' per game (with narrow columns for days off), and a row per batter or pitcher; each row's cells
' show and edit injury, starter and fatigue codes. It also builds a transactions list inferred
' from changes in those codes. ShowTeamAvailability sizes everything from the window, loads saved
' lineups and fills mGames through SetAVGames before drawing. Later redraws go through
' ShowTeamAvailibility, which needs mGames already filled. Clicks on month tiles, mode buttons and
' cells change module state or player records, then rebuild the affected grids.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Module Display_Team_Availability
    ''' <summary>
    ''' Month whose games are shown. 0 means not yet chosen, so DisplayTeamAvailability picks the
    ''' first month with games. Month-tile clicks set it, and it also filters DisplayTransactions.
    ''' </summary>
    Dim mStart As Integer = 0
    ''' <summary>
    ''' Number of month header columns added by the last DisplayTeamAvailability.
    ''' </summary>
    Dim mMonth As Integer = 0
    ''' <summary>
    ''' Filled by SetAVGames with one row per display column (81 rows). Column 0 holds a game's
    ''' schedule index, a negative count of days off for a gap column, or 0 to end the list, so
    ''' every loop over it stops at the first 0. Column 1 is 1 when the team is Team(0). Column 2 is
    ''' the opponent's team index and column 3 the day of month. Column 4 is the game's position in
    ''' the team's game list, used to index per-game profile arrays. Column 5 is available batters
    ''' minus the roster limit.
    ''' </summary>
    Dim mGames(,) As Integer
    ''' <summary>
    ''' Width of a game column; these starting values are replaced by ShowTeamAvailability.
    ''' </summary>
    Dim mWidth As Single = 43
    ''' <summary>
    ''' Width of a days-off gap column.
    ''' </summary>
    Dim mWidthS As Integer = 125
    ''' <summary>
    ''' Width of the name column.
    ''' </summary>
    Dim mWidthL As Integer = 13
    ''' <summary>
    ''' Font size for grid text, set to 10 by ShowTeamAvailability.
    ''' </summary>
    Dim Font As Integer = 12
    ''' <summary>
    ''' When on, usage columns show current use as a percentage of the limit instead of a raw count;
    ''' toggled by code 5.
    ''' </summary>
    Dim mScale As Boolean
    ''' <summary>
    ''' When on, a left click on a cell applies the new injury code to that game and every later
    ''' game; toggled by code 6.
    ''' </summary>
    Dim mOneClick As Boolean
    Dim mNoPitchers As Boolean
    ''' <summary>
    ''' Height of each player row, set to window height / 35.
    ''' </summary>
    Dim mRowH As Integer = 0
    ''' <summary>
    ''' Saved lineups for the team, filled by LoadLU and searched by the default-lineup lookups.
    ''' </summary>
    Dim mLoadedLU As Collection(Of c_LineupsDB) = New Collection(Of c_LineupsDB)

    ''' <summary>
    ''' Entry point for the screen; does nothing while the schedule is empty. Sizes the layout,
    ''' loads lineups, fills the games table, draws the month strip and body, then the buttons.
    ''' </summary>
    Public Sub ShowTeamAvailability()
        If glScheduleDB.Count = 0 Then Exit Sub
        LoadLU()
        ' All widths come from the window width split into 43 units. A 1290-wide window gives game
        ' columns of 30, days-off columns of 6 and a name column of 90.
        mWidth = glSeasonW.ActualWidth / 43 * 1
        mWidthS = glSeasonW.ActualWidth / 43 / 5 * 1
        mWidthL = glSeasonW.ActualWidth / 43 * 3
        mRowH = glSeasonW.ActualHeight / 35
        Font = 10
        ' On the very first call mStart is still 0, so this pass matches no games. The call inside
        ' DisplayTeamAvailability, made after mStart is chosen, fills the table.
        SetAVGames()
        DisplayTeamAvailability()
        ShowAVButtons()
    End Sub

    ''' <summary>
    ''' Clears and reloads lineups from the team's saved-lineup XML in the user's season folder,
    ''' named from the team's year and trimmed name. When the file is absent the list stays empty,
    ''' so every default-lineup lookup reports not found and batter cells get no lineup letters.
    ''' </summary>
    Sub LoadLU()
        Dim path As String
        mLoadedLU.Clear()
        path = glUserPath & "seasons\" & glYear & "\SavedLU\" & Format(glTeamsDB(glData.Team).Year, "") & "_" & Trim(glTeamsDB(glData.Team).Name) & "_LU.xml"
        If System.IO.File.Exists(path) = True Then
            LSxml(mLoadedLU, path, True)
        End If
    End Sub

    ''' <summary>
    ''' Builds a rounded, team-coloured border holding a bold, white, centred label, placed at
    ''' Row/Col of a parent grid. The label and border are registered under "tb_" and "bdr_" plus
    ''' Name. The tag is stored as text on the border, and AltButton_Click reads it back with Val.
    ''' </summary>
    Public Function AltButton(ByVal Text As String, ByVal Name As String, ByVal tag As Integer, Optional ByVal Row As Integer = 0, Optional ByVal Col As Integer = 0) As Border
        Dim b As New Border
        With b
            .Margin = New Thickness(3, 0, 3, 0)
            .Background = New SolidColorBrush(GetTeamColor(glData.Team, 2))
            .BorderBrush = Brushes.White
            .BorderThickness = New Thickness(1)
            .CornerRadius = New CornerRadius(4)
            .SnapsToDevicePixels = True
        End With
        Grid.SetRow(b, Row)
        Grid.SetColumn(b, Col)
        Dim t As New TextBlock
        With t
            .Background = Brushes.Transparent
            .Foreground = Brushes.White
            .FontSize = GetFontSize(12, False)
            .VerticalAlignment = VerticalAlignment.Center
            .TextAlignment = TextAlignment.Center
            .FontWeight = FontWeights.Bold
            b.Margin = New Thickness(2)
            t.Padding = New Thickness(5, 0, 5, 0)
            .Text = Text
            .Name = "tb_" & Name
        End With
        RegisterName(t.Name, t)
        b.Child = t
        b.Tag = Format(tag, "")
        b.Name = "bdr_" & Name
        RegisterName(b.Name, b)
        ' Buttons whose name starts with "Lineup" get no click handler here; all others route to
        ' AltButton_Click.
        If Left(Name, 6) = "Lineup" Then
        Else
            AddHandler b.MouseUp, AddressOf AltButton_Click
        End If
        Return b
    End Function

    ''' <summary>
    ''' Swaps the availability grid for the transactions list and rebuilds it for the month in
    ''' mStart. Events are not stored; they are inferred from each team batter's per-game code
    ''' INJ(g,0) changing from the previous game. Each event becomes a six-field record; records are
    ''' ordered by day and event code, then written in up to three columns under date headings.
    ''' </summary>
    Sub DisplayTransactions()
        Dim tAddS As New Collection(Of c_Stats1_COL)
        glSeasonW.g_av_holder.Visibility = Visibility.Hidden
        glSeasonW.sv_av_Transactions.Visibility = Visibility.Visible
        Dim Row As Integer
        Dim Col As Integer

        ' Games(0) holds the team's game count; entries 1..Games(0) are schedule indexes.
        Dim Games As Integer = glTeamGamesDB(glData.Team).Games(0)
        Dim GamesCount = 0
        ' Only the first GamesCount team games are scanned, where GamesCount is how many of the
        ' team's games are archived.
        For g = 1 To Games
            If glScheduleDB(glTeamGamesDB(glData.Team).Games(g)).Archived = True Then GamesCount += 1
        Next
        For b = 1 To glBattersDB.Count - 1
            Dim B1 As c_BattersDB = glBattersDB(b)
            If B1.Team = glData.Team Then
                For g = 1 To GamesCount
                    If glScheduleDB(glTeamGamesDB(glData.Team).Games(g)).Month = mStart Then
                        Dim Days As Integer = 1
                        Dim iAdd As Integer = 0
                        ' An event is recorded only when the code differs from the previous
                        ' game's; the g > 1 test means the first game never yields one.
                        If B1.Profile.INJ(g, 0) <> B1.Profile.INJ((g - 1), 0) And g > 1 Then
                            ' Code changes map to events as follows. Code 1 gives event 1
                            ' (traded), and 2 after an available code gives event 3 (removed).
                            ' Code 3 gives event 2 (injured). Any code below 1 gives event 6
                            ' (added), or 4 (returned) after a 3, or 5 (received) after a 1. A
                            ' change from 1 to 2 gives no event.
                            Select Case B1.Profile.INJ(g, 0)
                                Case 1
                                    iAdd = 1
                                Case 2
                                    If B1.Profile.INJ(g - 1, 0) < 1 Then iAdd = 3
                                Case 3
                                    ' Days counts the run of consecutive games coded 3 starting at
                                    ' g. Codes 3, 3, 3, 0 from g onward give Days = 3, shown as
                                    ' "Injured for 3 games".
                                    Dim i As Integer = g
                                    Do
                                        i += 1
                                        If B1.Profile.INJ(i, 0) = 3 Then Days += 1
                                    Loop While B1.Profile.INJ(i, 0) = 3
                                    iAdd = 2
                                Case Is < 1
                                    iAdd = 6
                                    If B1.Profile.INJ(g - 1, 0) = 3 Then iAdd = 4
                                    If B1.Profile.INJ(g - 1, 0) = 1 Then iAdd = 5
                            End Select
                        End If
                        If iAdd <> 0 Then
                            ' Record layout: Data(1) day, Data(2) batter index, Data(3) event
                            ' code, Data(4) games injured, Data(5) month, Data(6) year. Only
                            ' Data(1) and Data(3) drive the sort.
                            tAddS.Add(New c_Stats1_COL(6))
                            Dim C0 As c_Stats1_COL = tAddS(tAddS.Count - 1)
                            C0.Data(1) = glScheduleDB(glTeamGamesDB(glData.Team).Games(g)).Day
                            C0.Data(2) = b
                            C0.Data(3) = iAdd
                            C0.Data(4) = Days
                            C0.Data(5) = glScheduleDB(glTeamGamesDB(glData.Team).Games(g)).Month
                            C0.Data(6) = glScheduleDB(glTeamGamesDB(glData.Team).Games(g)).Year
                            C0 = Nothing
                        End If
                    End If
                Next
            End If
            B1 = Nothing
        Next
        ' Sorts an index array rather than the records, with a bubble sort repeated until a pass
        ' makes no swap. Order is by day, then by event code within a day, so on one day a trade
        ' (1) lists before an added-to-roster entry (6).
        Dim SortOrderS() As Integer
        If tAddS.Count > 0 Then
            ReDim SortOrderS(tAddS.Count - 1)
            For c = 0 To tAddS.Count - 1
                SortOrderS(c) = c
            Next
            Dim finished As Boolean = False
            Do Until finished = True
                finished = True
                For i = 0 To tAddS.Count - 2
                    Dim swap As Boolean = False
                    If tAddS(SortOrderS(i)).Data(1) > tAddS(SortOrderS(i + 1)).Data(1) Then swap = True
                    If tAddS(SortOrderS(i)).Data(1) = tAddS(SortOrderS(i + 1)).Data(1) Then
                        If tAddS(SortOrderS(i)).Data(3) > tAddS(SortOrderS(i + 1)).Data(3) Then swap = True
                    End If
                    If swap = True Then
                        Dim Temp As Integer = SortOrderS(i)
                        SortOrderS(i) = SortOrderS(i + 1)
                        SortOrderS(i + 1) = Temp
                        finished = False
                    End If
                Next
            Loop
        End If

        glSeasonW.sv_av_Transactions.ScrollToTop()
        glSeasonW.g_av_Transactions.RowDefinitions.Clear()
        glSeasonW.g_av_Transactions.Children.Clear()
        glSeasonW.g_av_Transactions.Margin = New Thickness(fGetMargin(15), fGetMargin(10), 0, 0)
        ' Three columns, each a quarter of the window width; the layout below moves to the next
        ' column when one fills.
        glSeasonW.g_av_Transactions.ColumnDefinitions(0).Width = New GridLength(glSeasonW.ActualWidth / 4)
        glSeasonW.g_av_Transactions.ColumnDefinitions(1).Width = New GridLength(glSeasonW.ActualWidth / 4)
        glSeasonW.g_av_Transactions.ColumnDefinitions(2).Width = New GridLength(glSeasonW.ActualWidth / 4)
        ' Row starts at -1 so the first date heading lands in row 0.
        Row = -1
        Col = 0
        If tAddS.Count > 0 Then
            Dim pDay As Integer = 0
            Dim iCount As Integer = 0
            For i = 0 To tAddS.Count - 1
                Dim C As c_Stats1_COL = tAddS(SortOrderS(i))
                ' A date heading is written whenever the day changes. iCount resets so the
                ' overflow logic knows whether this day already has entries in the current column.
                If C.Data(1) <> pDay Then
                    Row += 1
                    ' A heading that would pass row 24 starts the next column at row 0; entries
                    ' may go one row further, to 25.
                    If Row > 24 Then
                        Row = 0
                        Col += 1
                    End If
                    ' Rows are added only as needed, so the grid grows to the height of its
                    ' tallest column.
                    If Row >= glSeasonW.g_av_Transactions.RowDefinitions.Count Then AddGridRow(glSeasonW.g_av_Transactions, glSeasonW.ActualHeight / 40)
                    ' Heading text is day name, day with its suffix and month name, built from the
                    ' record's day, month and year fields.
                    AddGridTB(glSeasonW.g_av_Transactions, fGetDayName(fGetDay(C.Data(1), C.Data(5), C.Data(6))) & " " & fGetTH(C.Data(1)) & " " & fGetMonth(C.Data(5)), Brushes.Black, Row, Col, "BIL", 12, 1, 1, "", "")
                    pDay = C.Data(1)
                    iCount = 0
                End If
                Dim Name As String = fGetFullName(glBattersDB(C.Data(2)).UID)
                Dim Msg As String
                Select Case C.Data(3)
                    Case 1
                        Msg = "Traded"
                        ' With RealTrans on, trades are worded as roster moves; the same applies
                        ' to received players below.
                        If glSeasonOptions.RealTrans = True Then Msg = "Removed from Roster"
                    Case 2
                        Msg = "Injured for " & Format(C.Data(4), "") & " games"
                        ' Drops the final "s" for a single game, giving "Injured for 1 game".
                        If C.Data(4) = 1 Then Msg = Left(Msg, Len(Msg) - 1)
                    Case 6 : Msg = "Added to Roster"
                    Case 3 : Msg = "Removed from Roster"
                    Case 4 : Msg = "Returned from Injury"
                    Case 5 : Msg = "Received from Trade" : If glSeasonOptions.RealTrans = True Then Msg = "Added to Roster"
                End Select
                Row += 1
                ' An entry that overflows past row 25 moves to the top of the next column. If
                ' entries for this day already appeared in the previous column, the date is first
                ' repeated with "(cont)".
                If Row > 25 Then
                    Row = 0
                    Col += 1
                    If iCount > 0 Then
                        If Row >= glSeasonW.g_av_Transactions.RowDefinitions.Count Then AddGridRow(glSeasonW.g_av_Transactions, glSeasonW.ActualHeight / 40)
                        AddGridTB(glSeasonW.g_av_Transactions, fGetDayName(fGetDay(C.Data(1), C.Data(5), C.Data(6))) & " " & fGetTH(C.Data(1)) & " " & fGetMonth(C.Data(5)) & " (cont)", Brushes.Black, Row, Col, "BIL", 12, 1, 1, "", "")
                        Row += 1
                    End If
                End If
                If Row >= glSeasonW.g_av_Transactions.RowDefinitions.Count Then AddGridRow(glSeasonW.g_av_Transactions, glSeasonW.ActualHeight / 40)
                AddGridTB(glSeasonW.g_av_Transactions, Name & " : " & Msg, Brushes.Black, Row, Col, "L", 12, 1, 1, "", "")
                iCount += 1
                C = Nothing
            Next
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on the numeric tag of the clicked element. Tags -1, 0 and 1 select Batting,
    ''' Pitching or Transactions (AvShowing 1, 2, 3), the values ShowAVButtons gives its three menu
    ''' entries. Tags 2 to 4 pick pitching mode 1 to 3, 5 toggles percentage display and 6 toggles
    ''' one-click editing. Each branch redraws the button strip so the highlighted choices follow
    ''' the state.
    ''' </summary>
    Sub AltButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim Tag As Object = CType(sender, FrameworkElement).Tag
        Dim Value As Double = Val(Tag)
        If Value = -1 Or Value = 0 Or Value = 1 Then
            glData.AvShowing = Val(Tag) + 2
            If glData.AvShowing = 3 Then
                DisplayTransactions()
            Else
                DisplayTeamAvailability()
            End If
            ShowAVButtons()
        ElseIf Value >= 2 And Value <= 4 Then
            glData.AvPitching = Val(Tag) - 1
            ShowAVButtons()
        ElseIf Value = 5 Then
            mScale = Not mScale
            ShowAVButtons()
        ElseIf Value = 6 Then
            mOneClick = Not mOneClick
            ShowAVButtons()
        End If
        ' Outside the Transactions view the grids are rebuilt so the new mode or toggle shows in
        ' the cells.
        If glData.AvShowing <> 3 Then ShowTeamAvailibility(False)
    End Sub

    ''' <summary>
    ''' Rebuilds the button strip, starting with three menu entries, the current view inverted on a
    ''' white background. Except in Transactions, the usage and one-click toggles follow, plus three
    ''' pitching-mode toggles in the Pitching view. The button names "2" to "6" are the codes
    ''' AltButton_Click handles.
    ''' </summary>
    Sub ShowAVButtons()
        Dim sp As StackPanel = glSeasonW.stk_Team_Usage
        sp.Children.Clear()
        Dim Cap() As String = Split("Batting:Pitching:Transactions", ":")
        For i = 1 To 3
            Dim Front As Brush = Brushes.White
            Dim Back As Brush = New SolidColorBrush(glColours.Background)
            Dim Border As Brush = New SolidColorBrush(glColours.Background)
            If i = glData.AvShowing Then
                Front = New SolidColorBrush(glColours.Background)
                Back = Brushes.White
            End If
            sp.Children.Add(MenuBorder(Format(i - 2, ""), Cap(i - 1), Border, Back, Front, "AV", 0))
        Next
        If glData.AvShowing <> 3 Then
            Dim Text As String = "Usage "
            ' Usage label is games played (wins + losses + ties) as a share of scheduled team
            ' games; 81 of 162 gives "Usage 50%". It stays at 0% when no games are scheduled,
            ' avoiding a division by zero.
            Dim Games As Integer = (glStandingsDB(glData.Team).W + glStandingsDB(glData.Team).l + glStandingsDB(glData.Team).t)
            Dim Scale As Integer = 0
            If glTeamGamesDB(glData.Team).Games(0) > 0 Then Scale = (Games / glTeamGamesDB(glData.Team).Games(0)) * 100
            Text = Text & Format(Scale, "") & "%"
            sp.Children.Add(AddButton(Text, "5", 25, 0, 0, True, mScale, False, False, 1, False, 0, 1, False, False, False))
            sp.Children.Add(AddButton("1-Click", "6", 25, 0, 0, True, mOneClick, False, False, 1, False, 0, 1, False, False, False))
            If glData.AvShowing = 2 Then
                sp.Children.Add(AddButton("Starter/Inj", "2", 25, 0, 0, True, (glData.AvPitching = 1), False, False, 1, False, 0, 1, False, False, False))
                sp.Children.Add(AddButton("Starter/Rest", "3", 25, 0, 0, True, (glData.AvPitching = 2), False, False, 1, False, 0, 1, False, False, False))
                sp.Children.Add(AddButton("Relief Rest", "4", 25, 0, 0, True, (glData.AvPitching = 3), False, False, 1, False, 0, 1, False, False, False))
            End If
        End If
        sp = Nothing
    End Sub

    ''' <summary>
    ''' Needs at least two schedule entries, since entry 0 is not read and months come from entries
    ''' 1 and Count-1. On first use it picks the first schedule month, or the next month if the team
    ''' has no uncancelled games in it. It then rebuilds the month strip, refills mGames for mStart
    ''' and redraws the body.
    ''' </summary>
    Sub DisplayTeamAvailability()
        If glScheduleDB.Count < 2 Then Exit Sub
        Dim StartM As Integer = glScheduleDB(1).Month
        Dim EndMonth As Integer = glScheduleDB(glScheduleDB.Count - 1).Month
        If mStart = 0 Then
            mStart = glScheduleDB(1).Month
            Dim Count As Integer = 0
            With glTeamGamesDB(glData.Team)
                For i = 1 To .Games(0)
                    With glScheduleDB(glTeamGamesDB(glData.Team).Games(i))
                        If .Month = mStart Then
                            If .Cancelled = False Then
                                If .Team(0) = glData.Team Or .Team(1) = glData.Team Then
                                    Count += 1
                                End If
                            End If
                        End If
                    End With
                Next
            End With
            If Count = 0 Then mStart = glScheduleDB(1).Month + 1
        End If
        mMonth = 0
        With glSeasonW.g_Team_Usage_Header
            .HorizontalAlignment = HorizontalAlignment.Left
            .Children.Clear()
            .RowDefinitions.Clear()
            .ColumnDefinitions.Clear()
            ' Adds one header column per month, from the first schedule entry's month through the
            ' last one's. Months without games still get a column, but AddMonthHeader adds no tile
            ' to it.
            While True
                .ColumnDefinitions.Add(New ColumnDefinition)
                AddMonthHeader(StartM, mMonth)
                StartM += 1
                mMonth += 1
                If StartM = EndMonth + 1 Then Exit While
            End While
        End With
        SetAVGames()
        ShowTeamAvailibility(False)
    End Sub

    ''' <summary>
    ''' Counts the days between the dates of two schedule entries by stepping one day at a time from
    ''' OldS until it reaches NewS's date. Ret starts at -1 so back-to-back days give 0. From the
    ''' 5th to the 7th it steps to the 6th (0) then the 7th (1), returning 1, and the same date
    ''' returns 0. Months 4, 6, 9 and 11 have 30 days here and every other month 31.
    ''' </summary>
    Function GetDaysOff(ByVal OldS As Integer, ByVal NewS As Integer) As Integer
        Dim Ret As Integer = -1
        Dim Day As Integer = glScheduleDB(OldS).Day
        Dim Month As Integer = glScheduleDB(OldS).Month
        If Day = glScheduleDB(NewS).Day And Month = glScheduleDB(NewS).Month Then
            Ret = 0
        Else
            Do
                Day += 1
                Ret += 1
                If Day < 1 Then
                    Month -= 1
                    Select Case Month
                        Case 4, 6, 9, 11 : Day += 30
                        Case Else : Day += 31
                    End Select
                Else
                    Dim Max As Integer = 0
                    Select Case Month
                        Case 4, 6, 9, 11 : Max = 30
                        Case Else : Max = 31
                    End Select
                    ' Past the month's last day, move to day 1 of the next month.
                    If Day > Max Then
                        Day = 1
                        Month += 1
                    End If
                End If
            Loop Until Day = glScheduleDB(NewS).Day And Month = glScheduleDB(NewS).Month
        End If
        Return Ret
    End Function

    ''' <summary>
    ''' Rebuilds mGames for the month in mStart from the team's uncancelled games, in team-game
    ''' order. ReDim clears the table, so the first unused row reads 0 and ends the list for every
    ''' reader. Before each game after the first, a gap entry holding minus the days off is inserted
    ''' when GetDaysOff is positive, so rest days become narrow columns between games.
    ''' </summary>
    Sub SetAVGames()
        ReDim mGames(80, 5)
        Dim G As Integer = 0
        With glTeamGamesDB(glData.Team)
            For i As Integer = 1 To .Games(0)
                With glScheduleDB(.Games(i))
                    If .Month = mStart And .Cancelled = False Then
                        If G > 0 Then
                            ' mGames(G-1, 0) is always a game's schedule index here, because a gap
                            ' entry is always followed at once by a game.
                            Dim DOff As Integer = GetDaysOff(mGames(G - 1, 0), glTeamGamesDB(glData.Team).Games(i))
                            If DOff > 0 Then
                                mGames(G, 0) = -DOff
                                G += 1
                            End If
                        End If
                        mGames(G, 0) = glTeamGamesDB(glData.Team).Games(i)
                        mGames(G, 4) = i
                        mGames(G, 3) = .Day
                        mGames(G, 5) = 0
                        ' Column 5 counts team batters coded below 1 (available) for this game,
                        ' minus the roster limit for that game. 26 available against a limit of 25
                        ' stores 1, shown as "+1".
                        For B = 1 To glBattersDB.Count - 1
                            If glBattersDB(B).Team = glData.Team Then
                                If glBattersDB(B).Profile.INJ(i, 0) < 1 Then mGames(G, 5) += 1
                            End If
                        Next
                        mGames(G, 5) -= fGetRosterLimit(glData.Team, i)
                        ' Column 1 is set only when the team is Team(0), and ShowAvHeaders prints
                        ' "@" over those games; otherwise it stays 0 from the ReDim.
                        If .Team(0) = glData.Team Then
                            mGames(G, 1) = 1
                            mGames(G, 2) = .Team(1)
                        Else
                            mGames(G, 2) = .Team(0)
                        End If
                        G += 1
                    End If
                End With
            Next
        End With
    End Sub

    ''' <summary>
    ''' Adds a two-line month tile (name, then game count) to column iCol of the month strip, but
    ''' only when the team has uncancelled games that month. The tile for mStart gets a white frame
    ''' and inverted label colours. Its Tag holds the month number for TeamUsageDate_Click.
    ''' </summary>
    Sub AddMonthHeader(ByVal iMonth As Integer, ByVal iCol As Integer)
        Dim Games As Integer
        With glTeamGamesDB(glData.Team)
            For i = 1 To .Games(0)
                With glScheduleDB(.Games(i))
                    If .Month = iMonth Then
                        If .Cancelled = False Then
                            If .Team(0) = glData.Team Or .Team(1) = glData.Team Then
                                Games += 1
                            End If
                        End If
                    End If
                End With
            Next
        End With
        If Games = 0 Then Exit Sub

        Dim G As New Grid
        For i = 1 To 2
            G.RowDefinitions.Add(New RowDefinition)
        Next
        Dim b As New Border
        b.BorderThickness = New Thickness(2)
        Dim Col As Color = GetTeamColor(glData.Team, 2)
        If iMonth = mStart Then
            b.BorderBrush = New SolidColorBrush(Colors.White)
        Else
            b.BorderBrush = New SolidColorBrush(Col)
        End If
        b.Background = New SolidColorBrush(Col)
        Grid.SetRowSpan(b, 2)
        b.CornerRadius = New CornerRadius(2)
        G.Children.Add(b)
        G.Width = glSeasonW.ActualWidth / 8.5
        Dim l As New Label
        l.Margin = New Thickness(2)
        l.FontSize = GetFontSize(10, False)
        l.HorizontalContentAlignment = HorizontalAlignment.Center
        If iMonth = mStart Then
            l.Background = Brushes.Transparent
            l.Foreground = New SolidColorBrush(GetTeamColor(glData.Team, 1))
        Else
            l.Foreground = New SolidColorBrush(GetTeamColor(glData.Team, 2))
            l.Background = New SolidColorBrush(GetTeamColor(glData.Team, 1))
        End If
        l.Content = fGetMonthName(iMonth)
        Grid.SetRow(l, 0)
        G.Children.Add(l)
        Dim lG As New Label
        lG.Margin = New Thickness(2)
        lG.FontSize = GetFontSize(10, False)
        If iMonth = mStart Then
            lG.Background = Brushes.White
            lG.Foreground = Brushes.Black
        Else
            lG.Background = Brushes.Transparent
            lG.Foreground = Brushes.White
        End If
        lG.HorizontalContentAlignment = HorizontalAlignment.Center
        ' Singular wording for exactly one game.
        If Games = 1 Then
            lG.Content = "1 Game"
        Else
            lG.Content = Format(Games, "") & " Games"
        End If
        Grid.SetRow(lG, 1)
        G.Children.Add(lG)
        G.Margin = New Thickness(4)
        Grid.SetColumn(G, iCol)
        G.Tag = Format(iMonth, "")
        AddHandler G.MouseDown, AddressOf TeamUsageDate_Click
        glSeasonW.g_Team_Usage_Header.Children.Add(G)
    End Sub

    ''' <summary>
    ''' Switches to the clicked tile's month and rebuilds the month strip, games table and body.
    ''' </summary>
    Private Sub TeamUsageDate_Click(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        Dim Tag As Object = CType(sender, FrameworkElement).Tag
        mStart = Val(Tag)
        DisplayTeamAvailability()
    End Sub

    ''' <summary>
    ''' Redraw entry for the current view; Transactions goes to DisplayTransactions. Otherwise it
    ''' draws headers, then empty body grids, then the batter or pitcher rows, in that order, since
    ''' the row builders append to grids SetGameGrids has just cleared and sized. bNoScroll keeps
    ''' the vertical scroll position after edits; horizontal scroll always goes back to the left.
    ''' </summary>
    Sub ShowTeamAvailibility(ByVal bNoScroll As Boolean)
        If glData.AvShowing = 3 Then
            DisplayTransactions()
        Else
            glSeasonW.sv_av_body2.ScrollToLeftEnd()
            If bNoScroll = False Then glSeasonW.sv_av_body2.ScrollToTop()
            If bNoScroll = False Then
                glSeasonW.sv_av_body1.ScrollToTop()
            End If
            ShowAvHeaders()
            SetGameGrids()
            glSeasonW.g_av_holder.Visibility = Visibility.Visible
            glSeasonW.sv_av_Transactions.Visibility = Visibility.Hidden


            If glData.AvShowing = 1 Then
                ShowAVBatters()
            Else
                ShowAVPitchers()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears both body grids. The left grid gets a name column plus two numeric columns, or four
    ''' in the Pitching view. The right grid gets one column per mGames entry, full width for games
    ''' and narrow for gaps, matching the header strip column for column so cells line up under
    ''' their headings.
    ''' </summary>
    Sub SetGameGrids()
        For i = 1 To 2
            Dim g As Grid = glSeasonW.g_av_body1
            If i = 2 Then g = glSeasonW.g_av_body2
            With g
                .RowDefinitions.Clear()
                .ColumnDefinitions.Clear()
                .Children.Clear()
                If i = 1 Then
                    .ColumnDefinitions.Add(New ColumnDefinition)
                    .ColumnDefinitions.Add(New ColumnDefinition)
                    .ColumnDefinitions.Add(New ColumnDefinition)
                    .ColumnDefinitions(0).Width = New GridLength(mWidthL)
                    .ColumnDefinitions(1).Width = New GridLength(mWidth)
                    .ColumnDefinitions(2).Width = New GridLength(mWidth)
                    .Width = mWidth * 2 + mWidthL
                    If glData.AvShowing = 2 Then
                        .ColumnDefinitions.Add(New ColumnDefinition)
                        .ColumnDefinitions.Add(New ColumnDefinition)
                        .ColumnDefinitions(3).Width = New GridLength(mWidth)
                        .ColumnDefinitions(4).Width = New GridLength(mWidth)
                        .Width = mWidth * 4 + mWidthL
                    End If
                Else
                    For j = 0 To 80
                        If mGames(j, 0) = 0 Then Exit For
                        Dim W As Single
                        If mGames(j, 0) > 0 Then W = mWidth Else W = mWidthS
                        Dim c As New ColumnDefinition
                        c.Width = New GridLength(W)
                        .ColumnDefinitions.Add(c)
                    Next
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Builds the two header grids above the body. The left one labels the name and usage columns,
    ''' with wording that depends on whether admin limits are on. The right one gives each mGames
    ''' entry a column, using the same widths as SetGameGrids. It then sizes the scroll viewers and
    ''' the holder's header row so the fixed and scrolling parts stay aligned.
    ''' </summary>
    Sub ShowAvHeaders()
        Dim Width As Single = 0
        Dim Col As Integer
        With glSeasonW.g_av_header1
            .ColumnDefinitions.Clear()
            .Children.Clear()
            .RowDefinitions.Clear()
            AddGridRow(glSeasonW.g_av_header1, glSeasonW.ActualHeight / 45)
            AddGridRow(glSeasonW.g_av_header1, glSeasonW.ActualHeight / 45)
            AddGridRow(glSeasonW.g_av_header1, glSeasonW.ActualHeight / 45)
            AddGridRow(glSeasonW.g_av_header1, glSeasonW.ActualHeight / 45)
            If glData.AvShowing = 1 Then
                Width = mWidth * 2 + mWidthL
                .ColumnDefinitions.Add(New ColumnDefinition)
                .ColumnDefinitions.Add(New ColumnDefinition)
                .ColumnDefinitions.Add(New ColumnDefinition)
                .ColumnDefinitions(0).Width = New GridLength(mWidthL)
                .ColumnDefinitions(1).Width = New GridLength(mWidth)
                .ColumnDefinitions(2).Width = New GridLength(mWidth)
                .Width = mWidthL + mWidth * 2
                AddGridTB(glSeasonW.g_av_header1, "Batters", Brushes.Black, 2, 0, "LB", Font, 1, 1, "", "")
                AddGridTB(glSeasonW.g_av_header1, "Rep", Brushes.Black, 2, 1, "CB", Font, 1, 1, "", "")
                If glSeasonOptions.AdminUseLimits = True Then
                    AddGridTB(glSeasonW.g_av_header1, "LIM", Brushes.Black, 2, 2, "CB", Font, 1, 1, "", "")
                Else
                    AddGridTB(glSeasonW.g_av_header1, "Act", Brushes.Black, 2, 2, "CB", Font, 1, 1, "", "")
                End If
                AddGridTB(glSeasonW.g_av_header1, "PA", Brushes.Black, 1, 1, "CB", Font, 1, 1, "", "")
                AddGridTB(glSeasonW.g_av_header1, "PA", Brushes.Black, 1, 2, "CB", Font, 1, 1, "", "")
            Else
                Width = mWidth * 4 + mWidthL
                .ColumnDefinitions.Add(New ColumnDefinition)
                .ColumnDefinitions.Add(New ColumnDefinition)
                .ColumnDefinitions.Add(New ColumnDefinition)
                .ColumnDefinitions.Add(New ColumnDefinition)
                .ColumnDefinitions.Add(New ColumnDefinition)
                .ColumnDefinitions(0).Width = New GridLength(mWidthL)
                .ColumnDefinitions(1).Width = New GridLength(mWidth)
                .ColumnDefinitions(2).Width = New GridLength(mWidth)
                .ColumnDefinitions(3).Width = New GridLength(mWidth)
                .ColumnDefinitions(4).Width = New GridLength(mWidth)
                .Width = mWidthL + mWidth * 4
                AddGridTB(glSeasonW.g_av_header1, "Pitchers", Brushes.Black, 2, 0, "LB", Font, 1, 1, "", "")
                AddGridTB(glSeasonW.g_av_header1, "Rep", Brushes.Black, 2, 1, "CB", Font, 1, 1, "", "")
                If glSeasonOptions.AdminUseLimits = True Then
                    AddGridTB(glSeasonW.g_av_header1, "LIM", Brushes.Black, 2, 2, "CI", Font, 1, 1, "", "")
                    AddGridTB(glSeasonW.g_av_header1, "LIM", Brushes.Black, 2, 4, "CI", Font, 1, 1, "", "")
                Else
                    AddGridTB(glSeasonW.g_av_header1, "Act", Brushes.Black, 2, 2, "CI", Font, 1, 1, "", "")
                    AddGridTB(glSeasonW.g_av_header1, "Act", Brushes.Black, 2, 4, "CI", Font, 1, 1, "", "")
                End If
                AddGridTB(glSeasonW.g_av_header1, "GS", Brushes.Black, 1, 1, "CB", Font, 1, 1, "", "")
                AddGridTB(glSeasonW.g_av_header1, "GS", Brushes.Black, 1, 2, "CI", Font, 1, 1, "", "")
                AddGridTB(glSeasonW.g_av_header1, "Rep", Brushes.Black, 2, 3, "CB", Font, 1, 1, "", "")
                If glSeasonOptions.AdminUseLimits = True Then
                    AddGridTB(glSeasonW.g_av_header1, "GR", Brushes.Black, 1, 3, "CB", Font, 1, 1, "", "")
                    AddGridTB(glSeasonW.g_av_header1, "GR", Brushes.Black, 1, 4, "CI", Font, 1, 1, "", "")
                Else
                    AddGridTB(glSeasonW.g_av_header1, "IP", Brushes.Black, 1, 3, "CB", Font, 1, 1, "", "")
                    AddGridTB(glSeasonW.g_av_header1, "IP", Brushes.Black, 1, 4, "CI", Font, 1, 1, "", "")
                End If
            End If
        End With

        With glSeasonW.g_av_header2
            .ColumnDefinitions.Clear()
            .Children.Clear()
            .RowDefinitions.Clear()
            AddGridRow(glSeasonW.g_av_header2, glSeasonW.ActualHeight / 45)
            AddGridRow(glSeasonW.g_av_header2, glSeasonW.ActualHeight / 45)
            AddGridRow(glSeasonW.g_av_header2, glSeasonW.ActualHeight / 45)
            AddGridRow(glSeasonW.g_av_header2, glSeasonW.ActualHeight / 45)
            ' An extra row holds the opponent's two-digit year when the season is not limited to
            ' one year.
            If glData.OneYear = False Then AddGridRow(glSeasonW.g_av_header2, glSeasonW.ActualHeight / 45)
            For i = 0 To 80
                If mGames(i, 0) = 0 Then Exit For
                .ColumnDefinitions.Add(New ColumnDefinition)
                Col = .ColumnDefinitions.Count - 1
                If mGames(i, 0) > 0 Then
                    .ColumnDefinitions(.ColumnDefinitions.Count - 1).Width = New GridLength(mWidth)
                    If mGames(i, 1) = 1 Then
                        AddGridTB(glSeasonW.g_av_header2, "@", Brushes.Black, 0, Col, "CB", Font, 1, 1, "", "")
                    Else
                        AddGridTB(glSeasonW.g_av_header2, " ", Brushes.Black, 0, Col, "CB", Font, 1, 1, "", "")
                    End If
                    Dim Row As Integer = 1
                    If glData.OneYear = False Then
                        ' Teams whose Year is 3000 show "AF"; others show the last two digits of
                        ' the year after an apostrophe.
                        If glTeamsDB(mGames(i, 2)).Year = 3000 Then
                            AddGridTB(glSeasonW.g_av_header2, "AF", Brushes.Black, 1, Col, "CB", Font, 1, 1, "", "")
                        Else
                            AddGridTB(glSeasonW.g_av_header2, "'" & Right(Format(glTeamsDB(mGames(i, 2)).Year, ""), 2), Brushes.Black, 1, Col, "CB", Font, 1, 1, "", "")
                        End If
                        AddGridTB(glSeasonW.g_av_header2, Trim(glTeamsDB(mGames(i, 2)).sName), Brushes.Black, 2, Col, "CB", Font, 1, 1, "", "")
                        Row = 3
                    Else
                        AddGridTB(glSeasonW.g_av_header2, fGetNameTShort(mGames(i, 2), False), Brushes.Black, 1, Col, "CB", Font, 1, 1, "", "")
                        Row = 2
                    End If
                    AddGridTB(glSeasonW.g_av_header2, Format(mGames(i, 3), ""), Brushes.Black, Row, Col, "CB", Font, 1, 1, "", "")
                    Row += 1
                    ' With Roster25 on, a row shows the roster surplus from mGames column 5.
                    ' Negative values are dark green, zero shows as "-", and positive values get a
                    ' "+" in dark red.
                    If glSeasonOptions.Roster25 = True Then
                        Select Case mGames(i, 5)
                            Case Is < 0 : AddGridTB(glSeasonW.g_av_header2, Format(mGames(i, 5), ""), Brushes.DarkGreen, Row, Col, "CB", Font, 1, 1, "", "")
                            Case 0 : AddGridTB(glSeasonW.g_av_header2, "-", Brushes.Black, Row, Col, "CB", Font, 1, 1, "", "")
                            Case Is > 0 : AddGridTB(glSeasonW.g_av_header2, "+" & Format(mGames(i, 5), ""), Brushes.DarkRed, Row, Col, "CB", Font, 1, 1, "", "")
                        End Select
                    End If
                Else
                    .ColumnDefinitions(.ColumnDefinitions.Count - 1).Width = New GridLength(mWidthS)
                    ' Gap columns show the days off, negating the stored negative value, one point
                    ' smaller.
                    AddGridTB(glSeasonW.g_av_header2, Format(-mGames(i, 0), ""), Brushes.Black, 2, Col, "CI", Font - 1, 1, 1, "", "")
                End If
            Next
        End With
        glSeasonW.sv_av_body1.Width = glSeasonW.g_av_header1.Width
        glSeasonW.sv_av_body2.Width = glSeasonW.g_av_header2.Width
        ' Header height counts 3 rows, plus one for the year row and one for the roster row. With
        ' both, a window 900 high gets 900 / 45 * 5 = 100.
        Dim ExtraRows As Integer = 3
        If glData.OneYear = False Then ExtraRows += 1
        If glSeasonOptions.Roster25 = True Then ExtraRows += 1
        glSeasonW.g_av_holder.RowDefinitions(0).Height = New GridLength(glSeasonW.ActualHeight / 45 * ExtraRows)
        glSeasonW.g_av_holder.ColumnDefinitions(0).Width = New GridLength(glSeasonW.g_av_header1.Width)
    End Sub

    ''' <summary>
    ''' Lists the team's batters, optionally leaving out pitchers, sorted by ScalePA descending, and
    ''' adds one row per batter to each body grid. The left row holds name, current usage and limit.
    ''' The right row holds one cell per game with the injury colour and a lineup letter, or for
    ''' archived games the stored per-game value.
    ''' </summary>
    Sub ShowAVBatters()
        Dim PSort() As Integer
        Dim G As Integer = 0
        ReDim PSort(0)
        For b = 1 To glBattersDB.Count - 1
            If glBattersDB(b).Team = glData.Team Then
                Dim IsPitcher As Boolean = False
                ' With ShowPitchers on, a player is left out as a pitcher when fIsPitcher is true
                ' and fIsBoth false, or when the batter record has a positive Pitcher value.
                If glSeasonOptions.ShowPitchers = True Then
                    IsPitcher = ((fIsPitcher(b, False, False) = True) And (fIsBoth(b) = False))
                    If glBattersDB(b).Pitcher > 0 Then IsPitcher = True
                End If
                If glSeasonOptions.ShowPitchers = False Or IsPitcher = False Then
                    G += 1
                    ' PSort is 1-based; element 0 stays unused, and G ends as the number of listed
                    ' batters.
                    ReDim Preserve PSort(G)
                    PSort(G) = b
                End If
            End If
        Next
        ' Bubble sort repeated until a pass makes no swap, largest ScalePA first.
        Dim Finished As Boolean = False
        Do
            Finished = True
            For i = 1 To G - 1
                If glBattersDB(PSort(i)).Profile.ScalePA < glBattersDB(PSort(i + 1)).Profile.ScalePA Then
                    Dim Temp As Integer = PSort(i)
                    PSort(i) = PSort(i + 1)
                    PSort(i + 1) = Temp
                    Finished = False
                End If
            Next
        Loop Until Finished = True

        For p = 1 To G
            Dim Name As String = fGetBatName(PSort(p))
            With glSeasonW.g_av_body1
                Dim Row As Integer
                AddGridRow(glSeasonW.g_av_body1, mRowH)
                Row = .RowDefinitions.Count - 1
                Dim S As Integer = GetBatStatID(PSort(p), glData.Team)
                Name = "-"
                ' In admin-limit mode the limit is Real_T(18) times the AdminBatUsage option,
                ' rounded; 600 at 0.8 gives 480. The current figure shows raw or, with percentages
                ' on and a positive limit, as a share of the limit; 240 of 480 shows 50%.
                If glSeasonOptions.AdminUseLimits Then
                    'Show PA max
                    Dim Current As Integer = glPTStatsB(S).Data((1 + 24), 0, 0)
                    Dim AdminLimit As Single = glBattersDB(PSort(p)).Stats.Real_T(18)
                    AdminLimit = Math.Round(AdminLimit * Val(glSeasonOptions.AdminBatUsage), 0)
                    If glPTStatsB(S).Data((1 + 24), 0, 0) > 0 Then
                        Name = Format(glPTStatsB(S).Data((1 + 24), 0, 0), "")
                        If mScale = True And AdminLimit > 0 Then
                            Name = Format(Math.Round((glPTStatsB(S).Data((1 + 24), 0, 0) / AdminLimit) * 100, 0), "") & "%"
                        End If
                    End If
                    AddGridTB(glSeasonW.g_av_body1, Name, Brushes.Black, Row, 1, "CB", Font, 1, 1, "", "")
                    Name = "-"
                    If AdminLimit > 0 Then Name = Format(AdminLimit, "")
                    Dim Colour As Integer = 0
                    ' The name turns orange at 90% of the limit and red at the limit; 432 of 480
                    ' is exactly 0.9 and turns orange. With a limit of 0 and any current use, the
                    ' row is red.
                    If AdminLimit <> 0 Or Current <> 0 Then
                        If Current >= AdminLimit * 0.9 Then Colour = 1
                        If Current >= AdminLimit Then Colour = 2
                    End If
                    ' The background border is added before the name text so the text draws above
                    ' it. With no column set, it sits in column 0 behind the name.
                    Dim Bdr As New Border
                    Bdr.Background = Brushes.Transparent
                    Bdr.HorizontalAlignment = HorizontalAlignment.Stretch
                    Bdr.VerticalAlignment = VerticalAlignment.Stretch
                    Grid.SetRow(Bdr, Row)
                    glSeasonW.g_av_body1.Children.Add(Bdr)
                    AddGridTB(glSeasonW.g_av_body1, Name, Brushes.Black, Row, 2, "CI", Font, 1, 1, "", "")
                    Select Case Colour
                        Case 0 : AddGridTB(glSeasonW.g_av_body1, fGetBatName(PSort(p)), Brushes.Black, Row, 0, "LB", Font, 1, 1, "", "")
                        Case 1 : AddGridTB(glSeasonW.g_av_body1, fGetBatName(PSort(p)), Brushes.White, Row, 0, "LB", Font, 1, 1, "", "") : Bdr.Background = Brushes.DarkOrange
                        Case 2 : AddGridTB(glSeasonW.g_av_body1, fGetBatName(PSort(p)), Brushes.White, Row, 0, "LB", Font, 1, 1, "", "") : Bdr.Background = Brushes.DarkRed
                    End Select
                Else
                    AddGridTB(glSeasonW.g_av_body1, fGetBatName(PSort(p)), Brushes.Black, Row, 0, "LB", Font, 1, 1, "", "")
                    ' Without admin limits, the limit is the profile's ScalePA. When ScaleUsage is
                    ' on with a positive Usage_Games, it is rescaled per game: 600 over 150 games
                    ' with Usage_Games 162 gives 648.
                    Dim MaxPA As Single = 0
                    If glPTStatsB(S).Data((1 + 24), 0, 0) > 0 Then
                        Name = Format(glPTStatsB(S).Data((1 + 24), 0, 0), "")
                        If mScale = True Then
                            If glBattersDB(PSort(p)).Profile.ScalePA > 0 Then
                                MaxPA = glBattersDB(PSort(p)).Profile.ScalePA
                                If glSeasonOptions.ScaleUsage = True Then
                                    If glSeasonOptions.Usage_Games > 0 Then
                                        MaxPA = (MaxPA / glBattersDB(PSort(p)).Games) * glSeasonOptions.Usage_Games
                                        MaxPA = Math.Round(MaxPA, 0)
                                    End If
                                End If
                                If MaxPA > 0 Then Name = Format(Math.Round((glPTStatsB(S).Data((1 + 24), 0, 0) / MaxPA) * 100), "") & "%"
                            End If
                        End If
                    End If
                    AddGridTB(glSeasonW.g_av_body1, Name, Brushes.Black, Row, 1, "CB", Font, 1, 1, "", "")
                    Name = "-"
                    If glBattersDB(PSort(p)).Profile.ScalePA > 0 Then
                        MaxPA = glBattersDB(PSort(p)).Profile.ScalePA
                        If glSeasonOptions.ScaleUsage = True Then
                            If glSeasonOptions.Usage_Games > 0 Then
                                MaxPA = (MaxPA / glBattersDB(PSort(p)).Games) * glSeasonOptions.Usage_Games
                                MaxPA = Math.Round(MaxPA, 0)
                            End If
                        End If
                        Name = Format(MaxPA, "")
                    End If
                    AddGridTB(glSeasonW.g_av_body1, Name, Brushes.Black, Row, 2, "CI", Font, 1, 1, "", "")
                End If
            End With
            With glSeasonW.g_av_body2
                Dim Row As Integer
                AddGridRow(glSeasonW.g_av_body2, mRowH)
                Row = .RowDefinitions.Count - 1
                ' Col follows the mGames index, so gap entries are skipped but keep their column
                ' empty and game cells stay under the right headings.
                For iGame = 0 To 80
                    Dim Col As Integer = iGame
                    If glData.AvShowing = 2 Then
                    End If
                    If mGames(iGame, 0) > 0 Then
                        Name = ""
                        Dim Arch As Boolean = glScheduleDB(mGames(iGame, 0)).Archived
                        ' With real lineups, the batter gets "S" when his trimmed UIDS appears in
                        ' that game's lineup text; the count test skips games beyond the loaded
                        ' lineups.
                        If glTeamRLU.Count - 1 >= mGames(iGame, 4) And glSeasonOptions.RealLU = True Then
                            If InStr(glTeamRLU(mGames(iGame, 4)).LU, Trim(glBattersDB(PSort(p)).UIDS), CompareMethod.Text) > 0 Then Name = "S"
                        End If
                        ' Without real lineups, only available batters (code below 1) are checked.
                        ' They get "S" if in that date's saved lineup, otherwise "R" or "L" for
                        ' the vs-right or vs-left default lineup, or "S" when in both.
                        If glSeasonOptions.RealLU = False Then
                            If glBattersDB(PSort(p)).Profile.INJ(mGames(iGame, 4), 0) < 1 Then
                                If FindDefaultD(mGames(iGame, 0), PSort(p), mGames(iGame, 4)) = True Then
                                    Name = "S"
                                Else
                                    If FindDefaultLR(1, mGames(iGame, 0), PSort(p), mGames(iGame, 4)) = True Then Name = "R"
                                    If FindDefaultLR(2, mGames(iGame, 0), PSort(p), mGames(iGame, 4)) = True Then
                                        If Name = "R" Then
                                            Name = "S"
                                        Else
                                            Name = "L"
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' Archived games drop the letter and show INJ(g,1) when it is positive.
                        If Arch = True Then
                            Name = ""
                            If glBattersDB(PSort(p)).Profile.INJ(mGames(iGame, 4), 1) > 0 Then Name = Format(glBattersDB(PSort(p)).Profile.INJ(mGames(iGame, 4), 1), "")
                        End If
                        Dim Col1 As String = ""
                        Select Case glBattersDB(PSort(p)).Profile.INJ(mGames(iGame, 4), 0)
                            Case Is < 1 : Col1 = "G" 'GREEN
                            Case 1 : Col1 = "R"
                            Case 2 : Col1 = "P"
                            Case 3 : Col1 = "U" 'underlying injury
                        End Select
                        ' The tag ends with "-", and ShowAVBorder appends "-row-col-text". The
                        ' full tag therefore splits into game position, player index, an empty
                        ' field, row, column and text, the layout AVBorder_Click reads.
                        Dim Tag As String = Format(mGames(iGame, 4), "") & "-" & Format(PSort(p), "") & "-"
                        ShowAVBorder(glSeasonW.g_av_body2, Row, Col, Name, Arch, Col1, mWidth / 2, Font, Tag, 0)
                    End If
                Next
            End With
        Next
    End Sub

    ''' <summary>
    ''' True when player iP is in any of positions 1 to 9 of the date-specific saved lineup for
    ''' schedule entry iG. False when no valid lineup is found or the player isn't in it.
    ''' </summary>
    Function FindDefaultD(ByVal iG As Integer, ByVal iP As Integer, ByVal sTeamG As Integer) As Boolean
        Dim bFound As Boolean = False
        Dim LUDate As c_LineupsDB = fFindDefaultLUDate(glData.Team, iG, sTeamG, bFound)
        If bFound = True Then
            For i = 1 To 9
                If LUDate.POS(i) > 0 Then
                    If LUDate.POS(i) = iP Then
                        Return True
                    End If
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Same test against the default lineup chosen by iW: 1 for vs right-handers, 2 for vs
    ''' left-handers.
    ''' </summary>
    Function FindDefaultLR(ByVal iW As Integer, ByVal iG As Integer, ByVal iP As Integer, ByVal sTeamG As Integer) As Boolean
        Dim bFound As Boolean = False
        Dim LU As c_LineupsDB = fFindDefaultLULR(glData.Team, iW, iG, sTeamG, bFound)
        If bFound = True Then
            For i = 1 To 9
                If LU.POS(i) > 0 Then
                    If LU.POS(i) = iP Then
                        Return True
                    End If
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Finds the saved lineup named with the game's "month-day" key. A "D" is added for each
    ''' earlier schedule entry on the same date between the same two teams, so the second game of a
    ''' doubleheader on 7/4 looks for "7-4D". The lineup's DH flag, compared by absolute value, must
    ''' match the game's DH use. A found lineup is rejected (bFound False) if any listed player is
    ''' off the team or coded injured for game position sTeamG.
    ''' </summary>
    Function fFindDefaultLUDate(ByVal sT As Integer, ByVal sG As Integer, ByVal sTeamG As Integer, ByRef bFound As Boolean) As c_LineupsDB
        Dim Match As String = Format(glScheduleDB(sG).Month, "") & "-" & Format(glScheduleDB(sG).Day, "")
        Dim DH As Integer
        'Find any more games -- last lineup wins
        For i = sG - 1 To 1 Step -1
            If glScheduleDB(sG).Month <> glScheduleDB(i).Month Or glScheduleDB(sG).Day <> glScheduleDB(i).Day Then Exit For
            If glScheduleDB(sG).Team(0) = glScheduleDB(i).Team(0) Then
                If glScheduleDB(sG).Team(1) = glScheduleDB(i).Team(1) Then Match &= "D"
            End If
        Next
        'DH
        DH = 0
        ' DH rule: option 1 takes the DH flag of the game's Team(1). In playoffs, option 2 forces
        ' the DH and other values mean none. In the regular season, other values take the flag of
        ' Team(1)'s conference.
        If glMiscDB.Playoff = True Then
            If glSeasonOptions.DH = 1 Then
                DH = glTeamsDB(glScheduleDB(sG).Team(1)).DH
            ElseIf glSeasonOptions.DH = 2 Then
                DH = 1
            End If
        Else
            If glSeasonOptions.DH = 1 Then
                DH = glTeamsDB(glScheduleDB(sG).Team(1)).DH
            Else
                DH = glConfDB(glTeamsDB(glScheduleDB(sG).Team(1)).Conf).DH
            End If
        End If
        ' The loop doesn't stop at a match, so when several lineups share the name and DH flag,
        ' the last one wins.
        For i = 0 To mLoadedLU.Count - 1
            If Match = mLoadedLU(i).Name Then
                If DH = Math.Abs(mLoadedLU(i).DH) Then
                    fFindDefaultLUDate = mLoadedLU(i)
                    bFound = True
                End If
            End If
        Next
        If bFound = False Then Exit Function
        Dim OK As Boolean = True
        For i = 1 To 9
            If fFindDefaultLUDate.POS(i) > 0 Then
                If glBattersDB(fFindDefaultLUDate.POS(i)).Team <> glData.Team Then
                    OK = False
                    Exit For
                Else
                    If glBattersDB(fFindDefaultLUDate.POS(i)).Profile.INJ(sTeamG, 0) > 0 Then
                        OK = False
                        Exit For
                    End If
                End If
            End If
        Next
        ' The lineup reference is still returned when rejected, so callers must check bFound.
        If OK = False Then bFound = False
    End Function

    ''' <summary>
    ''' Looks up a handedness default lineup: "vsRHP" for sW 1 or "vsLHP" for sW 2, prefixed with
    ''' "DH" when the game uses the DH (same rule as the date lookup), such as "DHvsLHP". The last
    ''' match wins, and it is rejected if a listed player has left the team or is injured for that
    ''' game.
    ''' </summary>
    Function fFindDefaultLULR(ByVal sT As Integer, ByVal sW As Integer, ByVal sG As Integer, ByVal sTeamG As Integer, ByRef bFound As Boolean) As c_LineupsDB
        Dim Match As String = "vsRHP"
        If sW = 2 Then Match = "vsLHP"
        Dim iDH As Integer = 0
        If glMiscDB.Playoff = True Then
            If glSeasonOptions.DH = 1 Then
                iDH = glTeamsDB(glScheduleDB(sG).Team(1)).DH
            ElseIf glSeasonOptions.DH = 2 Then
                iDH = 1
            End If
        Else
            If glSeasonOptions.DH = 1 Then
                iDH = glTeamsDB(glScheduleDB(sG).Team(1)).DH
            Else
                iDH = glConfDB(glTeamsDB(glScheduleDB(sG).Team(1)).Conf).DH
            End If
        End If
        If iDH = 1 Then Match = "DH" & Match
        For i = 0 To mLoadedLU.Count - 1
            If Match = mLoadedLU(i).Name Then
                If iDH = Math.Abs(mLoadedLU(i).DH) Then
                    fFindDefaultLULR = mLoadedLU(i)
                    bFound = True
                End If
            End If
        Next
        If bFound = False Then Exit Function
        Dim OK As Boolean = True
        For i = 1 To 9
            If fFindDefaultLULR.POS(i) > 0 Then
                If glBattersDB(fFindDefaultLULR.POS(i)).Team <> glData.Team Then
                    OK = False
                    Exit For
                Else
                    If glBattersDB(fFindDefaultLULR.POS(i)).Profile.INJ(sTeamG, 0) > 0 Then
                        OK = False
                        Exit For
                    End If
                End If
            End If
        Next
        If OK = False Then bFound = False
    End Function

    ''' <summary>
    ''' Lists the team's pitchers sorted by ScaleGS descending, with ties broken by ScaleIP
    ''' descending, and builds a row per pitcher in both body grids. The left row shows start and
    ''' relief or innings usage against limits. The right row shows per-game cells coloured by
    ''' injury and by fatigue according to glData.AvPitching, with "S" marking planned starts.
    ''' </summary>
    Sub ShowAVPitchers()
        Dim PSort() As Integer
        Dim G As Integer = 0
        ReDim PSort(0)
        For b = 1 To glPitchersDB.Count - 1
            If glPitchersDB(b).Team = glData.Team Then
                If b = 40 And glPitchersDB(b).sName = "Behrman" And glPitchersDB(b).Year = 1947 Then
                Else
                    G += 1
                    ReDim Preserve PSort(G)
                    PSort(G) = b
                End If
            End If
        Next
        Dim Finished As Boolean = False
        Do
            Finished = True
            For i = 1 To G - 1
                If glPitchersDB(PSort(i)).Profile.ScaleGS < glPitchersDB(PSort(i + 1)).Profile.ScaleGS Then
                    Dim Temp As Integer = PSort(i)
                    PSort(i) = PSort(i + 1)
                    PSort(i + 1) = Temp
                    Finished = False
                Else
                    If glPitchersDB(PSort(i)).Profile.ScaleGS = glPitchersDB(PSort(i + 1)).Profile.ScaleGS Then
                        If glPitchersDB(PSort(i)).Profile.ScaleIP < glPitchersDB(PSort(i + 1)).Profile.ScaleIP Then
                            Dim Temp As Integer = PSort(i)
                            PSort(i) = PSort(i + 1)
                            PSort(i + 1) = Temp
                            Finished = False
                        End If
                    End If
                End If
            Next
        Loop Until Finished = True

        Dim Name As String = ""
        For p = 1 To G
            With glSeasonW.g_av_body1
                Dim Row As Integer
                AddGridRow(glSeasonW.g_av_body1, mRowH)
                Row = .RowDefinitions.Count - 1
                Name = fGetPitchName(PSort(p))
                ' Admin-limit mode fills the "GS" pair of columns and the "GR" pair. The start
                ' limit is Real_T(4) times AdminStartUsage and the relief limit is Real_T(3) minus
                ' Real_T(4), times AdminReliefUsage, both rounded. Current relief is stat 5 minus
                ' stat 6, and percentages work as in the batter view.
                If glSeasonOptions.AdminUseLimits Then
                    Dim S As Integer = GetPitchStatID(PSort(p), glData.Team)
                    Name = "-"
                    Dim Current As Integer = 0
                    If S > 0 Then
                        Current = glPTStatsP(S).Data((1 + 5), 0, 0)
                    End If
                    Dim AdminLimit As Single = glPitchersDB(PSort(p)).Stats.Real_T(1 + 3)
                    AdminLimit = Math.Round(AdminLimit * Val(glSeasonOptions.AdminStartUsage), 0)
                    If Current > 0 Then
                        Name = Format(Current, "")
                        If mScale = True And AdminLimit > 0 Then
                            Name = Format(Math.Round((Current / AdminLimit) * 100, 0), "") & "%"
                        End If
                    End If
                    AddGridTB(glSeasonW.g_av_body1, Name, Brushes.Black, Row, 1, "CB", Font, 1, 1, "", "")
                    Name = "-"
                    If AdminLimit > 0 Then Name = Format(AdminLimit, "")
                    Dim Colour As Integer = 0
                    If AdminLimit <> 0 Or Current <> 0 Then
                        If Current >= AdminLimit * 0.9 Then Colour = 1
                        If Current >= AdminLimit Then Colour = 2
                    End If
                    AddGridTB(glSeasonW.g_av_body1, Name, Brushes.Black, Row, 2, "CI", Font, 1, 1, "", "")
                    Name = "-"
                    Dim Current1 As Integer = 0
                    Dim AdminLimit1 As Single = glPitchersDB(PSort(p)).Stats.Real_T(1 + 2) - glPitchersDB(PSort(p)).Stats.Real_T(1 + 3)
                    AdminLimit1 = Math.Round(AdminLimit1 * Val(glSeasonOptions.AdminReliefUsage), 0)
                    If S > 0 Then
                        Current1 = glPTStatsP(S).Data((1 + 4), 0, 0) - glPTStatsP(S).Data((1 + 5), 0, 0)
                        If Current1 > 0 Then
                            Name = Format(Current1, "")
                            If mScale = True And AdminLimit1 > 0 Then
                                Name = Format(Math.Round((Current1 / AdminLimit1) * 100, 0), "") & "%"
                            End If
                        End If
                    End If
                    AddGridTB(glSeasonW.g_av_body1, Name, Brushes.Black, Row, 3, "CB", Font, 1, 1, "", "")
                    Name = "-"
                    If AdminLimit1 > 0 Then
                        If AdminLimit1 > 0 Then Name = Format(AdminLimit1, "")
                    End If
                    ' The name colour takes the worse of the two checks. Reaching 90% of the
                    ' relief limit raises it to orange only when the start check left it at none.
                    If Current1 <> 0 Or AdminLimit1 <> 0 Then
                        If Current1 >= AdminLimit1 * 0.9 Then
                            If Colour = 0 Then Colour = 1
                        End If
                        If Current1 >= AdminLimit1 Then Colour = 2
                    End If
                    AddGridTB(glSeasonW.g_av_body1, Name, Brushes.Black, Row, 4, "CI", Font, 1, 1, "", "")
                    Dim Bdr As New Border
                    Bdr.Background = Brushes.Transparent
                    Bdr.HorizontalAlignment = HorizontalAlignment.Stretch
                    Bdr.VerticalAlignment = VerticalAlignment.Stretch
                    Grid.SetRow(Bdr, Row)
                    glSeasonW.g_av_body1.Children.Add(Bdr)
                    Select Case Colour
                        Case 0 : AddGridTB(glSeasonW.g_av_body1, fGetPitchName(PSort(p)), Brushes.Black, Row, 0, "LB", Font, 1, 1, "", "")
                        Case 1 : AddGridTB(glSeasonW.g_av_body1, fGetPitchName(PSort(p)), Brushes.White, Row, 0, "LB", Font, 1, 1, "", "") : Bdr.Background = Brushes.DarkOrange
                        Case 2 : AddGridTB(glSeasonW.g_av_body1, fGetPitchName(PSort(p)), Brushes.White, Row, 0, "LB", Font, 1, 1, "", "") : Bdr.Background = Brushes.DarkRed
                    End Select
                Else
                    AddGridTB(glSeasonW.g_av_body1, Name, Brushes.Black, Row, 0, "LB", Font, 1, 1, "", "")
                    Dim S As Integer = GetPitchStatID(PSort(p), glData.Team)
                    Name = "-"
                    Dim Value As Single = 0
                    Dim Current As Integer = 0
                    If S > 0 Then Current = glPTStatsP(S).Data((1 + 5), 0, 0)
                    ' With percentages on, this column instead shows starts so far plus starts
                    ' still planned: each unarchived team game with a Starter flag of 1 adds one.
                    If mScale = True Then
                        For t As Integer = 1 To glTeamGamesDB(glData.Team).Games(0)
                            If glScheduleDB(glTeamGamesDB(glData.Team).Games(t)).Archived = False Then
                                Current += glPitchersDB(PSort(p)).Profile.Starter(t)
                            End If
                        Next
                    End If
                    If Current > 0 Then Name = Format(Current, "")
                    AddGridTB(glSeasonW.g_av_body1, Name, Brushes.Black, Row, 1, "CB", Font, 1, 1, "", "")
                    Name = "-"
                    Value = glPitchersDB(PSort(p)).Profile.ScaleGS
                    If Value > 0 Then
                        If glSeasonOptions.ScaleUsage = True Then
                            If glSeasonOptions.Usage_Games > 0 Then
                                Value = (Value / glPitchersDB(PSort(p)).Games) * glSeasonOptions.Usage_Games
                                Value = Math.Round(Value, 0)
                            End If
                        End If
                        Name = Format(Value, "")
                    End If
                    Dim Colour As Brush = Brushes.Black
                    ' The limit shows in dark red when truncated Real_T(4) differs from truncated
                    ' ScaleGS; the same brush also colours the next current cell.
                    If Int(glPitchersDB(PSort(p)).Stats.Real_T(1 + 3)) <> Int(glPitchersDB(PSort(p)).Profile.ScaleGS) Then Colour = Brushes.DarkRed
                    AddGridTB(glSeasonW.g_av_body1, Name, Colour, Row, 2, "CI", Font, 1, 1, "", "")
                    Name = "-"
                    Dim MaxIP As Integer = 0
                    If S > 0 Then
                        ' In games mode, shows stat 5 truncated; otherwise stat 11 divided by 3
                        ' and truncated. With percentages on, that figure is shown over ScaleIP /
                        ' 3, rescaled by Usage_Games when ScaleUsage is on, so 60 over a limit of
                        ' 120 shows 50%.
                        If glSeasonOptions.UsageByGames = True Then
                            Name = Format(Int(glPTStatsP(S).Data((1 + 4), 0, 0)), "")
                        Else
                            Name = Format(Int(glPTStatsP(S).Data((1 + 10), 0, 0) / 3), "")
                            If mScale = True Then
                                MaxIP = glPitchersDB(PSort(p)).Profile.ScaleIP / 3
                                If glSeasonOptions.ScaleUsage = True And MaxIP > 0 Then
                                    If glSeasonOptions.Usage_Games > 0 Then
                                        MaxIP = MaxIP / glPitchersDB(PSort(p)).Games * glSeasonOptions.Usage_Games
                                    End If
                                End If
                                If MaxIP > 0 Then Name = Format(Math.Round((glPTStatsP(S).Data((1 + 10), 0, 0) / 3) / MaxIP * 100, 0), "") & "%"
                            End If
                        End If
                    End If
                    AddGridTB(glSeasonW.g_av_body1, Name, Colour, Row, 3, "CB", Font, 1, 1, "", "")
                    ' The limit column shows Real_T(3) in games mode. Otherwise it shows ScaleIP /
                    ' 3, rescaled per game as above and truncated, in dark red when truncated
                    ' Real_T(8) differs from truncated ScaleIP.
                    If glSeasonOptions.UsageByGames = True Then
                        Name = Format(glPitchersDB(PSort(p)).Stats.Real_T(1 + 2), "")
                    Else
                        MaxIP = glPitchersDB(PSort(p)).Profile.ScaleIP / 3
                        If glSeasonOptions.ScaleUsage = True Then
                            If glSeasonOptions.Usage_Games > 0 Then
                                MaxIP = MaxIP / glPitchersDB(PSort(p)).Games * glSeasonOptions.Usage_Games
                            End If
                        End If
                        Name = Format(Int(MaxIP), "")
                        Colour = Brushes.Black
                        If Int(glPitchersDB(PSort(p)).Stats.Real_T(1 + 7)) <> Int(glPitchersDB(PSort(p)).Profile.ScaleIP) Then
                            Colour = Brushes.DarkRed
                        End If
                    End If
                    AddGridTB(glSeasonW.g_av_body1, Name, Colour, Row, 4, "CI", Font, 1, 1, "", "")
                End If
            End With
            With glSeasonW.g_av_body2
                Dim Row As Integer
                AddGridRow(glSeasonW.g_av_body2, mRowH)
                Row = .RowDefinitions.Count - 1
                For iGame = 0 To 80
                    Dim Col As Integer = iGame
                    If glData.AvShowing = 2 Then
                    End If
                    If mGames(iGame, 0) > 0 Then
                        Name = ""
                        Dim Arch As Boolean = glScheduleDB(mGames(iGame, 0)).Archived
                        If glPitchersDB(PSort(p)).Profile.Starter(mGames(iGame, 4)) = 1 Then
                            Name = "S"
                        End If
                        If Arch = True Then
                            Name = ""
                            ' Archived games show INJ(g,1) divided by 3 and truncated, when
                            ' positive.
                            If glPitchersDB(PSort(p)).Profile.INJ(mGames(iGame, 4), 1) > 0 Then Name = Format(Int(glPitchersDB(PSort(p)).Profile.INJ(mGames(iGame, 4), 1) / 3), "")
                        End If
                        ' Cells are green by default. In mode 1, starter fatigue shows orange
                        ' (yellow at level 2), and a pitcher fatigued only as a starter or only in
                        ' relief gets a split cell (iHalf 1 or 2). Mode 2 shows only starter
                        ' fatigue; mode 3 shows relief fatigue in orange. Injury codes 1, 2 and 3
                        ' override all of these with R, P and U.
                        Dim Col1 As String = "G"
                        Dim S As Boolean = (glPitchersDB(PSort(p)).Profile.FAT_Starter(mGames(iGame, 4)) > 0)
                        Dim R As Boolean = (glPitchersDB(PSort(p)).Profile.FAT_Relief(mGames(iGame, 4)) > 0)
                        Dim iHalf As Integer = 0
                        Select Case glData.AvPitching
                            Case 1 'Starter/Injury
                                If S = True And R = False Then iHalf = 1
                                If R = True And S = False Then iHalf = 2
                                If S = True Then Col1 = "O"
                                If glPitchersDB(PSort(p)).Profile.FAT_Starter(mGames(iGame, 4)) = 2 Then Col1 = "Y"
                            Case 2 ' Starter/Resting
                                If S = True Then Col1 = "O"
                                If glPitchersDB(PSort(p)).Profile.FAT_Starter(mGames(iGame, 4)) = 2 Then Col1 = "Y"
                            Case 3 ' Relief/Resting
                                If R = True Then Col1 = "O"
                        End Select
                        If glPitchersDB(PSort(p)).Profile.INJ(mGames(iGame, 4), 0) = 1 Then Col1 = "R"
                        If glPitchersDB(PSort(p)).Profile.INJ(mGames(iGame, 4), 0) = 2 Then Col1 = "P"
                        If glPitchersDB(PSort(p)).Profile.INJ(mGames(iGame, 4), 0) = 3 Then Col1 = "U"
                        If Arch = True Then iHalf = 0
                        Dim Tag As String = Format(mGames(iGame, 4), "") & "-" & Format(PSort(p), "") & "-"
                        ShowAVBorder(glSeasonW.g_av_body2, Row, Col, Name, Arch, Col1, mWidth / 2, Font, Tag, iHalf)
                    End If
                Next
            End With
        Next
    End Sub

    ''' <summary>
    ''' Draws one square cell of side Width at Row/Col of g. Color codes: G dark green, R black, P
    ''' gray, O dark orange, Y yellow, U indian red; R, P and U cancel any split. Half 1 paints the
    ''' right half green and the left half in the O or Y colour; Half 2 paints the left half green
    ''' and the right half orange. Archived cells lose fill and split, except R, P and U (P and U at
    ''' half opacity). NoClick gives a black border and a transparent green.
    ''' </summary>
    Sub ShowAVBorder(ByVal g As Grid, ByVal Row As Integer, ByVal Col As Integer, ByVal Text As String, ByVal Archived As Boolean, ByVal Color As String, ByVal Width As Integer, ByVal Font As Integer, ByVal pTag As String, ByVal Half As Integer, Optional ByVal NoClick As Boolean = False)
        Dim Bdr As New Border
        Bdr.Width = Width
        Bdr.SnapsToDevicePixels = True
        Bdr.BorderBrush = Brushes.White
        If NoClick = True Then Bdr.BorderBrush = Brushes.Black
        ' A local row height, window height / 35 (or / 50 with NoClick), used to centre the text
        ' vertically.
        Dim mRowH As Integer = glSeasonW.ActualHeight / 35
        If NoClick = True Then mRowH = glSeasonW.ActualHeight / 50
        Bdr.BorderThickness = New Thickness(1)
        Select Case Color 'Background
            Case "G" : Bdr.Background = Brushes.DarkGreen : If NoClick = True Then Bdr.Background = Brushes.Transparent
            Case "R" : Bdr.Background = Brushes.Black : Half = 0
            Case "P" : Bdr.Background = Brushes.Gray : Half = 0
            Case "O" : Bdr.Background = Brushes.DarkOrange
            Case "Y" : Bdr.Background = Brushes.Yellow
            Case "U" : Bdr.Background = Brushes.IndianRed : Half = 0
        End Select
        If Half = 1 Then
            Bdr.Background = Brushes.DarkGreen
            If NoClick = True Then Bdr.Background = Brushes.Transparent
        End If
        If Half = 2 Then
            Bdr.Background = Brushes.DarkOrange
            If NoClick = True Then Bdr.Background = Brushes.Transparent
        End If
        Bdr.Height = Width
        Bdr.Margin = New Thickness(1)
        Grid.SetRow(Bdr, Row)
        Grid.SetColumn(Bdr, Col)
        If Archived = True Then
            If Color <> "R" And Color <> "P" And Color <> "U" Then
                Bdr.BorderBrush = Brushes.Black
                Bdr.Background = Brushes.Transparent
            Else
                If Color = "U" Then
                    Bdr.Background = New SolidColorBrush(Colors.IndianRed)
                ElseIf Color = "R" Then
                    Bdr.Background = New SolidColorBrush(Colors.Black)
                Else
                    Bdr.Background = New SolidColorBrush(Colors.Gray)
                End If
                If Color <> "R" Then Bdr.Background.Opacity = 0.5
            End If
            Half = 0
        End If
        Dim gInner As Grid = New Grid
        gInner.SnapsToDevicePixels = True
        gInner.Margin = New Thickness(0)
        Bdr.Padding = New Thickness(0)
        ' Two equal inner columns let a child border in column 0 cover exactly the left half of
        ' split cells.
        gInner.ColumnDefinitions.Add(New ColumnDefinition)
        gInner.ColumnDefinitions.Add(New ColumnDefinition)
        If Half = 1 Then
            Dim B1 As New Border
            Select Case Color
                Case "O" : B1.Background = Brushes.DarkOrange
                Case "Y" : B1.Background = Brushes.Yellow
            End Select
            gInner.Children.Add(B1)
        End If
        If Half = 2 Then
            Dim B1 As New Border
            B1.Background = Brushes.DarkGreen
            gInner.Children.Add(B1)
        End If
        Bdr.Child = gInner
        If Text <> "" Then
            Dim T As New TextBlock
            T.FontSize = GetFontSize(Font, False)
            T.Foreground = Brushes.White
            If Archived = True Or NoClick = True Then T.Foreground = Brushes.Black
            T.Text = Text
            T.FontWeight = FontWeights.Bold
            T.TextAlignment = TextAlignment.Center
            ' Measures the text to centre it: top padding is (row height − text height) / 2,
            ' clamped at 0, so a 24-pixel row with 14-pixel text gets 5.
            T.Measure(New Size(GetFontWidth(GetFontSize(Font, False), Text), GetFontHeight(GetFontSize(Font, False))))
            Dim Margin As Integer = T.DesiredSize.Height
            Dim Top As Integer = (mRowH - Margin) / 2
            If Top < 0 Then Top = 0
            T.Padding = New Thickness(0, Top, 0, 0)
            T.Height = mRowH
            T.HorizontalAlignment = HorizontalAlignment.Stretch
            T.VerticalAlignment = VerticalAlignment.Center
            gInner.Children.Add(T)
            Grid.SetColumnSpan(T, 2)
        End If
        ' The tag gains "-row-col-text" so a click can redraw this exact cell with the same text.
        Dim TagV As String = pTag & "-" & Format(Row, "") & "-" & Format(Col, "") & "-" & Text
        g.Children.Add(Bdr)
        Bdr.Tag = TagV
        ' Archived and NoClick cells get no handler, so past games can't be edited here.
        If Archived = False And NoClick = False Then AddHandler Bdr.MouseDown, AddressOf AVBorder_Click
    End Sub

    ''' <summary>
    ''' Edits the player data behind a clicked cell. Values(2) is always empty because the stored
    ''' tag already ended with "-" before ShowAVBorder added its own. The clicked border is removed
    ''' first. Then either one cell is redrawn in place or, in one-click mode, the whole body is
    ''' rebuilt.
    ''' </summary>
    Sub AVBorder_Click(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim Right As Boolean = (e.RightButton = MouseButtonState.Pressed)
        Dim Tag As Object = CType(sender, FrameworkElement).Tag
        Dim Values() As String = Split(Tag, "-")
        Dim ItemID As Integer = Val(Values(0))      'Which game = column
        Dim PID As Integer = Val(Values(1))         'PID if batter/pitcher
        Dim Row As Integer = Val(Values(3))         'Row number of border
        Dim Col As Integer = Val(Values(4))         'Col number of border
        Dim Status As String = Values(5)            'Injury or starter etc
        Dim Color As String = ""
        glSeasonW.g_av_body2.Children.Remove(sender)
        ' One-click mode applies to left clicks in the Batting view, or in the Pitching view in
        ' Starter/Injury mode. Codes toggle in pairs (0 and 2, 1 and -1, 3 and -3), except that
        ' pitchers go from 2 or 3 to 0. The new code is copied to every later game, from the next
        ' game for batters and from the clicked one for pitchers, updating the linked record each
        ' time.
        If mOneClick = True And Right = False And (glData.AvShowing <> 2 Or glData.AvPitching = 1) Then
            Select Case glData.AvShowing
                Case 1
                    Select Case glBattersDB(PID).Profile.INJ(ItemID, 0)
                        Case 0
                            glBattersDB(PID).Profile.INJ(ItemID, 0) = 2
                        Case 1
                            glBattersDB(PID).Profile.INJ(ItemID, 0) = -1
                        Case -1
                            glBattersDB(PID).Profile.INJ(ItemID, 0) = 1
                        Case 2
                            glBattersDB(PID).Profile.INJ(ItemID, 0) = 0
                        Case 3
                            glBattersDB(PID).Profile.INJ(ItemID, 0) = -3
                        Case -3
                            glBattersDB(PID).Profile.INJ(ItemID, 0) = 3
                    End Select
                    InjurePitcherAsWell(PID, ItemID)
                    For i As Integer = ItemID + 1 To glTeamGamesDB(glData.Team).Games(0)
                        glBattersDB(PID).Profile.INJ(i, 0) = glBattersDB(PID).Profile.INJ(ItemID, 0)
                        InjurePitcherAsWell(PID, i)
                    Next
                Case 2
                    Select Case glPitchersDB(PID).Profile.INJ(ItemID, 0)
                        Case 0
                            glPitchersDB(PID).Profile.INJ(ItemID, 0) = 2
                        Case 1
                            glPitchersDB(PID).Profile.INJ(ItemID, 0) = -1
                        Case -1
                            glPitchersDB(PID).Profile.INJ(ItemID, 0) = 1
                        Case 2, 3
                            glPitchersDB(PID).Profile.INJ(ItemID, 0) = 0
                        Case -3
                            glPitchersDB(PID).Profile.INJ(ItemID, 0) = 3
                    End Select
                    If glPitchersDB(PID).Profile.INJ(ItemID, 0) > 0 Then glPitchersDB(PID).Profile.Starter(ItemID) = 0
                    InjureBatterAsWell(PID, ItemID)
                    For i As Integer = ItemID To glTeamGamesDB(glData.Team).Games(0)
                        glPitchersDB(PID).Profile.INJ(i, 0) = glPitchersDB(PID).Profile.INJ(ItemID, 0)
                        If glPitchersDB(PID).Profile.INJ(i, 0) > 0 Then glPitchersDB(PID).Profile.Starter(i) = 0
                        InjureBatterAsWell(PID, i)
                    Next
            End Select
            ' mGames column 5 depends on the codes just changed, so it's rebuilt before redrawing
            ' with the scroll position kept.
            SetAVGames()
            ShowTeamAvailibility(True)
            Exit Sub
        End If
        Select Case glData.AvShowing
            Case 1
                ' A single-cell batter edit uses the same pair toggles and picks the matching
                ' colour; the cell is redrawn with its old text.
                Select Case glBattersDB(PID).Profile.INJ(ItemID, 0)
                    Case 0 : glBattersDB(PID).Profile.INJ(ItemID, 0) = 2 : Color = "P"
                    Case 1 : glBattersDB(PID).Profile.INJ(ItemID, 0) = -1 : Color = "G"
                    Case -1 : glBattersDB(PID).Profile.INJ(ItemID, 0) = 1 : Color = "R"
                    Case 2 : glBattersDB(PID).Profile.INJ(ItemID, 0) = 0 : Color = "G"
                    Case 3 : glBattersDB(PID).Profile.INJ(ItemID, 0) = -3 : Color = "G"
                    Case -3 : glBattersDB(PID).Profile.INJ(ItemID, 0) = 3 : Color = "U"
                End Select
                InjurePitcherAsWell(PID, ItemID)
                Dim V1 As String = Format(ItemID, "") & "-" & Format(PID, "") & "-"
                ShowAVBorder(glSeasonW.g_av_body2, Row, Col, Status, False, Color, mWidth / 2, Font, V1, 0)
            Case 2
                ' A right click in Starter/Injury mode toggles the planned start between 0 and 1;
                ' in other modes a right click changes nothing but still redraws.
                If Right = True Then
                    If glData.AvPitching = 1 Then glPitchersDB(PID).Profile.Starter(ItemID) = 1 - glPitchersDB(PID).Profile.Starter(ItemID)
                Else
                    Select Case glData.AvPitching
                        Case 1 'starter Injured
                            Select Case glPitchersDB(PID).Profile.INJ(ItemID, 0)
                                Case 0 : glPitchersDB(PID).Profile.INJ(ItemID, 0) = 2
                                Case 1 : glPitchersDB(PID).Profile.INJ(ItemID, 0) = -1
                                Case -1 : glPitchersDB(PID).Profile.INJ(ItemID, 0) = 1
                                Case 2 : glPitchersDB(PID).Profile.INJ(ItemID, 0) = 0
                                Case 3 : glPitchersDB(PID).Profile.INJ(ItemID, 0) = -3
                                Case -3 : glPitchersDB(PID).Profile.INJ(ItemID, 0) = 3
                            End Select
                            If glPitchersDB(PID).Profile.INJ(ItemID, 0) > 0 Then glPitchersDB(PID).Profile.Starter(ItemID) = 0
                            InjureBatterAsWell(PID, ItemID)
                        Case 2 'starter rest
                            ' Starter fatigue cycles 0, 1, 2, 0 and relief fatigue 0, 1, 0, only
                            ' for pitchers coded 0 for that game.
                            If glPitchersDB(PID).Profile.INJ(ItemID, 0) = 0 Then
                                glPitchersDB(PID).Profile.FAT_Starter(ItemID) += 1
                                If glPitchersDB(PID).Profile.FAT_Starter(ItemID) = 3 Then glPitchersDB(PID).Profile.FAT_Starter(ItemID) = 0
                            End If
                        Case 3 'Relief Rest
                            If glPitchersDB(PID).Profile.INJ(ItemID, 0) = 0 Then
                                glPitchersDB(PID).Profile.FAT_Relief(ItemID) += 1
                                If glPitchersDB(PID).Profile.FAT_Relief(ItemID) = 2 Then glPitchersDB(PID).Profile.FAT_Relief(ItemID) = 0
                            End If
                    End Select
                End If

                ' The redraw repeats the colouring rules of ShowAVPitchers so the cell matches a
                ' full rebuild.
                Status = ""
                If glPitchersDB(PID).Profile.Starter(ItemID) = 1 Then Status = "S"
                Color = "G"
                Dim S As Boolean = (glPitchersDB(PID).Profile.FAT_Starter(ItemID) > 0)
                Dim R As Boolean = (glPitchersDB(PID).Profile.FAT_Relief(ItemID) > 0)
                Dim iHalf As Integer = 0
                Select Case glData.AvPitching
                    Case 1 'Starter/Injury
                        If S = True And R = False Then iHalf = 1
                        If R = True And S = False Then iHalf = 2
                        If S = True Then Color = "O"
                        If glPitchersDB(PID).Profile.FAT_Starter(ItemID) = 2 Then Color = "Y"
                    Case 2 ' Starter/Resting
                        If S = True Then Color = "O"
                        If glPitchersDB(PID).Profile.FAT_Starter(ItemID) = 2 Then Color = "Y"
                    Case 3 ' Relief/Resting
                        If R = True Then Color = "O"
                End Select
                If glPitchersDB(PID).Profile.INJ(ItemID, 0) = 1 Then Color = "R"
                If glPitchersDB(PID).Profile.INJ(ItemID, 0) = 2 Then Color = "P"
                If glPitchersDB(PID).Profile.INJ(ItemID, 0) = 3 Then Color = "U"
                Tag = Format(ItemID, "") & "-" & Format(PID, "") & "-"
                ShowAVBorder(glSeasonW.g_av_body2, Row, Col, Status, False, Color, mWidth / 2, Font, Tag, iHalf)
        End Select
        ' Refreshes mGames and the headers so the roster surplus row reflects the change without
        ' rebuilding the body.
        SetAVGames()
        ShowAvHeaders()
    End Sub

    ''' <summary>
    ''' Copies a batter's code for one game to the pitcher record of the same player on the same
    ''' team, found among the six reverse-ID slots of the player's UID entry. An injured pitcher
    ''' loses any planned start for that game. If no slot matches, sP stays 0 and nothing changes.
    ''' </summary>
    Sub InjurePitcherAsWell(ByVal sB As Integer, ByVal sG As Integer)
        Dim sP As Integer
        Dim iM As Integer
        With glBattersDB(sB)
            For iM = 0 To 5
                If glUIDDB(.UID).ReverseID_PT(iM) = .Team Then
                    sP = glUIDDB(.UID).ReverseID_PID(iM)
                    Exit For
                End If
            Next
        End With
        If sP > 0 Then
            glPitchersDB(sP).Profile.INJ(sG, 0) = glBattersDB(sB).Profile.INJ(sG, 0)
            If glPitchersDB(sP).Profile.INJ(sG, 0) > 0 Then glPitchersDB(sP).Profile.Starter(sG) = 0
        End If
    End Sub

    ''' <summary>
    ''' Mirror of InjurePitcherAsWell from the pitcher side. It copies the code to the same player's
    ''' batter record on this team, if one is found in the six slots, and doesn't touch starts.
    ''' </summary>
    Sub InjureBatterAsWell(ByVal sP As Integer, ByVal sG As Integer)
        Dim sB As Integer
        Dim iM As Integer
        With glPitchersDB(sP)
            For iM = 0 To 5
                If glUIDDB(.UID).ReverseID_BT(iM) = .Team Then
                    sB = glUIDDB(.UID).ReverseID_BID(iM)
                    Exit For
                End If
            Next
        End With
        If sB > 0 Then
            glBattersDB(sB).Profile.INJ(sG, 0) = glPitchersDB(sP).Profile.INJ(sG, 0)
        End If
    End Sub

End Module
