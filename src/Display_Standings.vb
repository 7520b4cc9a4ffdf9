' Builds the season window's standings grid in WPF for five views: division standings, wild card,
' head-to-head, championship standings and a first/second-half split. DisplayStandings clears
' g_Standings and sizes its columns for the chosen view. For each conference it ranks the
' wild-card candidates into glWC, then hands the conference to ShowDiv, ShowWildCard or
' ShowHeadToHead. Those methods append rows with AddGridRow and write cells at
' RowDefinitions.Count - 1, so they must be called in display order. The half-season view instead
' fills a preset grid and rebuilds glTempStandings from archived games before each pair of
' ShowDiv12 calls. GetExtra and GetXWL derive one-run, extra-inning and expected records from the
' schedule and team stats.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Display_Standings
    ''' <summary>
    ''' Head-to-head counts indexed (winning team, losing team, slot). ShowHeadToHead rebuilds it
    ''' from the whole schedule on each call and ShowDivHTH only reads it, so ShowDivHTH must run
    ''' after ShowHeadToHead.
    ''' </summary>
    Private mHTH(,,) As Integer

    ''' <summary>Display League Standings 0=Main 1=WildCard 2=HeadToHead 3=Championship 4=1st/2nd half standings</summary>
    Public Sub DisplayStandings(Index As Integer)

        ' An Index outside 0-4 matches no case and leaves the previous title in place.
        Select Case Index
            Case 0 : glSeasonW.lblstandingsName.Content = glYear & " Standings"
            Case 1 : glSeasonW.lblstandingsName.Content = glYear & " Wild Card Standings"
            Case 2 : glSeasonW.lblstandingsName.Content = glYear & " Head to Head"
            Case 3 : glSeasonW.lblstandingsName.Content = glYear & " Championship Standings"
            Case 4 : glSeasonW.lblstandingsName.Content = glYear & " 1st/2nd Half Standings"

        End Select

        glSeasonW.lblstandingsName.FontSize = GetFontSize(20, False)

        Call SetBlankBackground()
        SetHeader(glSeasonW.bdrstandings, glSeasonW.imgstandingsLogo)
        Call ShowStandingsMenu(Index)

        'Standings grid
        Dim NoCol As Integer
        ' The grid is rebuilt from scratch on every call. Clearing rows, columns and children
        ' means the row-appending helpers below start from an empty grid, so RowDefinitions.Count
        ' - 1 is always the row just added.
        With glSeasonW.g_Standings
            .Background = New SolidColorBrush(Colors.Black) : .Background.Opacity = 0.05
            'Delete Rows and Columns
            .RowDefinitions.Clear() : .ColumnDefinitions.Clear() : .Children.Clear()

            'Create Columns
            NoCol = 16
            ' The half-season view lays out its own fixed grid, so it skips both the column setup
            ' and the per-conference loop below.
            If Index = 4 Then
                Call Show1st2ndHalfStandings()
            Else
                ' Head-to-head needs one column per team of the largest conference, plus one more.
                ' For example, conferences of 15 and 14 teams give NoCol = 15 + 1 = 16, so 17
                ' columns: team names in column 0, opponents in 1-15 and interleague records in
                ' 16.
                If Index = 2 Then
                    NoCol = 0
                    For iConf As Integer = 1 To glConfDB.Count - 1
                        Dim AddDiv As Integer = 0
                        For iTeam As Integer = 1 To glTeamsDB.Count - 1
                            If glTeamsDB(iTeam).Conf = iConf Then AddDiv += 1
                        Next
                        If AddDiv > NoCol Then NoCol = AddDiv
                    Next
                    NoCol += 1
                End If

                ' The loop runs NoCol + 1 times. With the default NoCol of 16 that is 17 columns,
                ' which matches ShowDiv: a name column plus 16 headed columns, of which column 13
                ' is WC and 14-16 are the real W, L and Pct.
                For i As Integer = 0 To NoCol
                    Dim b As New ColumnDefinition
                    .ColumnDefinitions.Add(b)
                    Select Case Index
                        Case 0, 1, 3
                            If (.ColumnDefinitions.Count - 1) = 0 Then
                                ' The name column gets 3 star units and every other column 1. With
                                ' all 17 columns visible, names take 3/19 of the width.
                                .ColumnDefinitions(.ColumnDefinitions.Count - 1).Width = New GridLength(3, GridUnitType.Star)
                            Else
                                .ColumnDefinitions(.ColumnDefinitions.Count - 1).Width = New GridLength(1, GridUnitType.Star)
                            End If
                            ' Zero-width columns hide the WC and real-record data. ShowDiv also
                            ' leaves those cells empty when the same options are off, so nothing
                            ' is lost by hiding them.
                            If i = 13 And glSeasonOptions.ShowWC = False Then
                                .ColumnDefinitions(.ColumnDefinitions.Count - 1).Width = New GridLength(0)
                            End If
                            If i > 13 And glSeasonOptions.RealStandings = False Then
                                .ColumnDefinitions(.ColumnDefinitions.Count - 1).Width = New GridLength(0)
                            End If
                        Case 2
                            If (.ColumnDefinitions.Count - 1) = 0 Then
                                .ColumnDefinitions(.ColumnDefinitions.Count - 1).Width = New GridLength(1, GridUnitType.Star)
                            ElseIf (.ColumnDefinitions.Count - 1) = NoCol Then
                                .ColumnDefinitions(.ColumnDefinitions.Count - 1).Width = New GridLength(10, GridUnitType.Star)
                            Else
                                .ColumnDefinitions(.ColumnDefinitions.Count - 1).Width = New GridLength(1, GridUnitType.Star)
                            End If
                    End Select
                Next
                ' SortWildCard runs for every view, not only the wild-card view. glWC holds one
                ' conference at a time, and both ShowDiv's WC column and ShowWildCard read it for
                ' the conference being drawn here.
                For iConf As Integer = 1 To glConfDB.Count - 1
                    Call SortWildCard(iConf)
                    'Header
                    Call AddGridRow(glSeasonW.g_Standings, CInt(glSeasonW.ActualHeight / 35))
                    Dim b As New TextBlock
                    b.Text = Trim$(glConfDB(iConf).Name)
                    b.FontWeight = FontWeights.Bold
                    b.FontSize = GetFontSize(13, False)
                    b.Margin = New Thickness(5, 2, 0, 2)
                    b.Foreground = New SolidColorBrush(Colors.White)

                    Dim v As New Border
                    v.Background = New SolidColorBrush(glColours.Background)
                    Grid.SetRow(v, .RowDefinitions.Count - 1)
                    ' The span of 18 exceeds the 17 columns of the default views; a WPF Grid
                    ' clamps the span to the columns that exist, so the bar covers the full width.
                    Grid.SetColumnSpan(v, 18)
                    v.Child = b : v.HorizontalAlignment = HorizontalAlignment.Stretch
                    .Children.Add(v)

                    b.TextAlignment = TextAlignment.Left
                    b.HorizontalAlignment = HorizontalAlignment.Left
                    If Index = 1 Then
                        ShowWildCard(iConf)
                    ElseIf Index = 2 Then
                        ShowHeadToHead(iConf)
                    Else
                        For iDiv As Integer = 1 To glDivDB.Count - 1
                            ' Only the divisions of this conference are drawn, in ascending
                            ' division index order.
                            If glDivDB(iDiv).Conf = iConf Then Call ShowDiv(iDiv, Index)
                        Next
                    End If
                Next
            End If
        End With
    End Sub

    Public Sub Show1st2ndHalfStandings()

        ' The 19-character pattern has a 4 at positions 0 and 10. Those are the two name columns
        ' ShowDiv12 uses through iColAdd 0 (first half) and 10 (second half).
        Call SetGrid(glSeasonW.g_Standings, 35, 19, CSng(glSeasonW.ActualHeight / 40), "4111111111411111111")

        ' Rows 0 and 19 hold the two conference bars and get header height. Rows 9, 18 and 27 are
        ' thin gaps that separate the division blocks.
        glSeasonW.g_Standings.RowDefinitions(0).Height = New GridLength(glSeasonW.ActualHeight / 35) : glSeasonW.g_Standings.RowDefinitions(19).Height = New GridLength(glSeasonW.ActualHeight / 35)
        glSeasonW.g_Standings.RowDefinitions(9).Height = New GridLength(glSeasonW.ActualHeight / 60) : glSeasonW.g_Standings.RowDefinitions(18).Height = New GridLength(glSeasonW.ActualHeight / 60) : glSeasonW.g_Standings.RowDefinitions(27).Height = New GridLength(glSeasonW.ActualHeight / 60)

        Dim b As New TextBlock
        b.Text = Trim$(glConfDB(1).Name)
        b.FontWeight = FontWeights.Bold
        b.FontSize = GetFontSize(13, False)
        b.Margin = New Thickness(5, 2, 0, 2)
        b.Foreground = New SolidColorBrush(Colors.White)

        Dim v As New Border
        v.Background = New SolidColorBrush(glColours.Background)
        Grid.SetRow(v, 0)
        Grid.SetColumnSpan(v, 18)
        v.Child = b : v.HorizontalAlignment = HorizontalAlignment.Stretch
        glSeasonW.g_Standings.Children.Add(v)

        b.TextAlignment = TextAlignment.Left
        b.HorizontalAlignment = HorizontalAlignment.Left


        'First will add the first and second half each division needs to calculate the standings first

        Call Set1st2ndhalfSchedule(True)
        ' ShowDiv12 puts a division's name at row iRowAdd + 1 and its teams from iRowAdd + 2.
        ' Division 1 therefore names at row 1, with teams in rows 2-8 before gap row 9, and
        ' division 2 names at row 10. Column offset 0 is the first half and 10 is the second.
        Call ShowDiv12(1, 0, 0)
        Call ShowDiv12(2, 9, 0)

        ' glTempStandings is overwritten by each call, so the first-half rows must already be
        ' drawn before this recomputes it for the second half.
        Call Set1st2ndhalfSchedule(False)
        Call ShowDiv12(1, 0, 10)
        Call ShowDiv12(2, 9, 10)

        b = New TextBlock
        b.Text = Trim$(glConfDB(2).Name)
        b.FontWeight = FontWeights.Bold
        b.FontSize = GetFontSize(13, False)
        b.Margin = New Thickness(5, 2, 0, 2)
        b.Foreground = New SolidColorBrush(Colors.White)

        v = New Border
        v.Background = New SolidColorBrush(glColours.Background)
        Grid.SetRow(v, 19)
        Grid.SetColumnSpan(v, 18)
        v.Child = b : v.HorizontalAlignment = HorizontalAlignment.Stretch
        glSeasonW.g_Standings.Children.Add(v)

        b.TextAlignment = TextAlignment.Left
        b.HorizontalAlignment = HorizontalAlignment.Left

        ' The second-half data left by the previous call would be wrong here, so the first half is
        ' rebuilt again for conference 2. This view draws exactly divisions 1-4 and conferences 1
        ' and 2.
        Call Set1st2ndhalfSchedule(True)
        Call ShowDiv12(3, 19, 0)
        Call ShowDiv12(4, 27, 0)

        Call Set1st2ndhalfSchedule(False)
        Call ShowDiv12(3, 19, 10)
        Call ShowDiv12(4, 27, 10)

    End Sub

    Public Sub Set1st2ndhalfSchedule(bFirst As Boolean)
        'We have added each division
        ReDim glTempStandings(glTeamsDB.Count - 1, 3)
        For iTeam As Integer = 1 To glTeamsDB.Count - 1
            glTempStandings(iTeam, 1) = New c_StandingsDB
            glTempStandings(iTeam, 2) = New c_StandingsDB
            glTempStandings(iTeam, 3) = New c_StandingsDB
        Next
        For iSchedule As Integer = 1 To glScheduleDB.Count - 1
            With glScheduleDB(iSchedule)
                ' Only games flagged Archived count toward the half records.
                If .Archived = True Then
                    Dim bFirstHalf As Boolean = True
                    ' The split is by month. With bFirst, games with Month below 8 are kept;
                    ' otherwise Month 8 and later. A Month 7 game counts only in the first half
                    ' and a Month 8 game only in the second.
                    If bFirst = True Then
                        If .Month >= 8 Then bFirstHalf = False
                    Else
                        If .Month < 8 Then bFirstHalf = False
                    End If
                    If bFirstHalf = True Then
                        Dim ScheduleIndex As Integer = 2
                        Dim ptrWonGame As Integer = 0
                        ' ptrWonGame picks the winning side. Equal scores leave it at 0, so
                        ' Team(0) is credited with the win.
                        If .Score(0, 1) > .Score(0, 0) Then ptrWonGame = 1
                        ' Example: Score(0,0)=3 and Score(0,1)=5. Team(1) gets W+1 and Team(0)
                        ' gets l+1. Team(0) adds 3 to RW and 5 to RL, and Team(1) adds 5 to RW and
                        ' 3 to RL.
                        glTempStandings(.Team(ptrWonGame), ScheduleIndex).W += 1
                        glTempStandings(.Team(1 - ptrWonGame), ScheduleIndex).l += 1

                        glTempStandings(.Team(0), ScheduleIndex).RW += .Score(0, 0)
                        glTempStandings(.Team(1), ScheduleIndex).RW += .Score(0, 1)

                        glTempStandings(.Team(0), ScheduleIndex).RL += .Score(0, 1)
                        glTempStandings(.Team(1), ScheduleIndex).RL += .Score(0, 0)

                        ' Slot 3 gets W, L and RW but not RL. ShowDiv12 reads only W, l, PCT, GB
                        ' and DivPos from this slot.
                        glTempStandings(.Team(ptrWonGame), 3).W += 1
                        glTempStandings(.Team(1 - ptrWonGame), 3).l += 1

                        glTempStandings(.Team(0), 3).RW += .Score(0, 0)
                        glTempStandings(.Team(1), 3).RW += .Score(0, 1)

                        ' PCT is recomputed after every game. The team has just gained a W or an
                        ' l, so the denominator is at least 1. A team at 3-1 gets 0.75.
                        glTempStandings(.Team(0), ScheduleIndex).PCT = CSng(glTempStandings(.Team(0), ScheduleIndex).W / (glTempStandings(.Team(0), ScheduleIndex).W + glTempStandings(.Team(0), ScheduleIndex).l))
                        glTempStandings(.Team(1), ScheduleIndex).PCT = CSng(glTempStandings(.Team(1), ScheduleIndex).W / (glTempStandings(.Team(1), ScheduleIndex).W + glTempStandings(.Team(1), ScheduleIndex).l))

                        glTempStandings(.Team(0), 3).PCT = CSng(glTempStandings(.Team(0), 3).W / (glTempStandings(.Team(0), 3).W + glTempStandings(.Team(0), 3).l))
                        glTempStandings(.Team(1), 3).PCT = CSng(glTempStandings(.Team(1), 3).W / (glTempStandings(.Team(1), 3).W + glTempStandings(.Team(1), 3).l))

                    End If
                End If
            End With
        Next
        'Now sort
        For iDiv As Integer = 1 To glDivDB.Count - 1
            ' ShowDiv12 places teams by slot-3 DivPos and prints its GB. This division sort must
            ' therefore follow the accumulation and precede any drawing.
            Call SortDiv_Display(iDiv, 3)
        Next

    End Sub

    Public Sub ShowHeadToHead(iConf As Integer)
        ' Sized by team count on both team axes, with slots 0-2. Re-dimensioning clears all
        ' earlier counts.
        ReDim mHTH(glTeamsDB.Count - 1, glTeamsDB.Count - 1, 2)
        For iSchedule As Integer = 1 To glScheduleDB.Count - 1
            With glScheduleDB(iSchedule)
                ' Every schedule entry is scanned here, without checking Archived. An entry with
                ' equal scores adds to neither team.
                If .Score(0, 1) > .Score(0, 0) Then
                    mHTH(.Team(1), .Team(0), 1) += 1
                End If
                If .Score(0, 1) < .Score(0, 0) Then mHTH(.Team(0), .Team(1), 1) += 1
            End With
        Next

        'Short by Conference team order
        Call AddGridRow(glSeasonW.g_Standings, CInt(glSeasonW.ActualHeight / 40))
        ' In one-year leagues the year row is collapsed to zero height rather than omitted. This
        ' keeps the year row at Count - 2 and the name row at Count - 1, so the placements below
        ' still line up.
        If glData.OneYear = True Then
            glSeasonW.g_Standings.RowDefinitions(glSeasonW.g_Standings.RowDefinitions.Count - 1).Height = New GridLength(0)
        End If

        Call AddGridRow(glSeasonW.g_Standings, CInt(glSeasonW.ActualHeight / 40))

        ' Opponent columns are numbered by NoTeam across the conference's divisions in division
        ' order, then in glTeamSort order within each division. ShowDivHTH walks the same order,
        ' so each cell falls under the right team.
        Dim NoTeam As Integer = 0
        For iDiv As Integer = 1 To glDivDB.Count - 1
            If glDivDB(iDiv).Conf = iConf Then
                For i As Integer = 1 To glTeamsDB.Count - 1
                    'Get iteam index
                    Dim iTeam As Integer = glTeamSort(i)
                    If glTeamsDB(iTeam).Div = iDiv Then
                        NoTeam += 1
                        Dim sYear As String
                        If glData.OneYear = False Then
                            ' Shows the last two digits of the year. A team with Year 3000 is
                            ' shown as AF instead.
                            sYear = Right$(Trim$(CStr(glTeamsDB(iTeam).Year)), 2)
                            If glTeamsDB(iTeam).Year = 3000 Then sYear = "AF"
                            AddGridTB(glSeasonW.g_Standings, sYear, Brushes.Black, glSeasonW.g_Standings.RowDefinitions.Count - 2, NoTeam, "CY", 11, 1, 1, "2:" & Format(glTeamSort(i)), "")
                        End If
                        Dim sName As String = Trim$(glTeamsDB(iTeam).sName)
                        AddGridTB(glSeasonW.g_Standings, sName, Brushes.Black, glSeasonW.g_Standings.RowDefinitions.Count - 1, NoTeam, "CY", 11, 1, 1, "2:" & Format(glTeamSort(i)), "")
                    End If
                Next
            End If
        Next
        'Interleague
        AddGridTB(glSeasonW.g_Standings, "Interleague Records", Brushes.Black, glSeasonW.g_Standings.RowDefinitions.Count - 1, glSeasonW.g_Standings.ColumnDefinitions.Count - 1, "L", 11, 1, 1, "", "")

        ' One row per team, division by division, below the two header rows.
        For iDiv As Integer = 1 To glDivDB.Count - 1
            If glDivDB(iDiv).Conf = iConf Then Call ShowDivHTH(iConf, iDiv)
        Next
        Call AddGridRow(glSeasonW.g_Standings, CInt(glSeasonW.ActualHeight / 40))
        ' The footer spans 15 columns, starting at column 0.
        AddGridTB(glSeasonW.g_Standings, "Read across line for team wins, down column for team losses.", Brushes.Black, glSeasonW.g_Standings.RowDefinitions.Count - 1, 0, "LI", 10, 1, 15, "", "")

    End Sub
    ''' <summary>
    ''' Writes one row per team of division NoDiv, in glTeamSort order. It reads mHTH, which
    ''' ShowHeadToHead must have filled first.
    ''' </summary>
    Public Sub ShowDivHTH(ThisConf As Integer, NoDiv As Integer)
        Dim sWinLoss As String = ""


        For i As Integer = 1 To glTeamsDB.Count - 1
            Dim iTeam As Integer = glTeamSort(i)
            If glTeamsDB(iTeam).Div = NoDiv Then
                Call AddGridRow(glSeasonW.g_Standings, CInt(glSeasonW.ActualHeight / 40))
                AddGridTB(glSeasonW.g_Standings, fGetSNameT(iTeam, False), Brushes.Black, glSeasonW.g_Standings.RowDefinitions.Count - 1, 0, "LY", 11, 1, 1, "2:" & Format(iTeam), "")

                Dim NoTeam As Integer = 0
                ' Opponent columns must come out in the same order ShowHeadToHead used for the
                ' header; this loop starts at division 0 where the header loop starts at 1.
                For iDiv As Integer = 0 To glDivDB.Count - 1
                    If glDivDB(iDiv).Conf = ThisConf Then
                        'Add Divsion team names
                        For x As Integer = 1 To glTeamsDB.Count - 1
                            If glTeamsDB(glTeamSort(x)).Div = iDiv Then
                                NoTeam += 1 : sWinLoss = "-"
                                ' When x equals i the column is the row team itself, so it shows
                                ' "-". Otherwise the cell is the row team's wins over the column
                                ' team. If A beat B three times and B beat A once, row A column B
                                ' shows 3 and row B column A shows 1; reading down column A gives
                                ' A's losses.
                                If x <> i Then sWinLoss = Format(mHTH(iTeam, glTeamSort(x), 1), "")
                                AddGridTB(glSeasonW.g_Standings, sWinLoss, Brushes.Black, glSeasonW.g_Standings.RowDefinitions.Count - 1, NoTeam, "C", 11, 1, 1, "", "")
                            End If
                        Next
                    End If
                Next
                sWinLoss = ""
                For x As Integer = 1 To glTeamsDB.Count - 1
                    ' Only teams outside this conference that have games against the row team are
                    ' listed, as "Name: W-L" separated by commas. WW adds the row team's slot-1
                    ' count against x to x's slot-2 count against the row team, and LL does the
                    ' reverse.
                    If glTeamsDB(glTeamSort(x)).Conf <> ThisConf Then
                        Dim WW As Integer = mHTH(iTeam, glTeamSort(x), 1) + mHTH(glTeamSort(x), iTeam, 2)
                        Dim LL As Integer = mHTH(iTeam, glTeamSort(x), 2) + mHTH(glTeamSort(x), iTeam, 1)
                        If (WW + LL) > 0 Then
                            If sWinLoss <> "" Then sWinLoss += ", "
                            sWinLoss += fGetSNameT(glTeamSort(x), False) & ": " & Format(WW, "") & "-" & Format(LL, "")
                        End If
                    End If
                Next
                ' The interleague list goes into the last column, whose wide star width
                ' DisplayStandings set for this text.
                AddGridTB(glSeasonW.g_Standings, sWinLoss, Brushes.Black, glSeasonW.g_Standings.RowDefinitions.Count - 1, glSeasonW.g_Standings.ColumnDefinitions.Count - 1, "L", 11, 1, 1, "", "")

            End If
        Next

    End Sub


    ''' <summary>
    ''' Draws one division's W, L, Pct and GB block from glTempStandings slot 3. iRowAdd and iColAdd
    ''' shift the block within the grid preset by Show1st2ndHalfStandings.
    ''' </summary>
    Public Sub ShowDiv12(iDiv As Integer, iRowAdd As Integer, iColAdd As Integer)

        With glSeasonW.g_Standings
            Dim iLastTeam As Integer = 0, iSecondLastTeam As Integer = 0
            'Show Division Name
            Dim b As New TextBlock
            b.Text = Trim(glDivDB(iDiv).Name)
            b.Margin = New Thickness(5, 2, 0, 2)
            b.FontSize = GetFontSize(12, False)
            b.Foreground = New SolidColorBrush(glColours.Background)
            b.FontWeight = FontWeights.Bold
            ' The division name and the four column headers share row iRowAdd + 1, with the name
            ' starting at column iColAdd.
            Grid.SetRow(b, iRowAdd + 1) : Grid.SetColumn(b, iColAdd) : Grid.SetColumnSpan(b, 17)
            b.TextAlignment = TextAlignment.Left
            b.HorizontalAlignment = HorizontalAlignment.Left
            .Children.Add(b)

            'Column Header
            Dim ColText As String() = Split("W*L*Pct*GB", "*")
            For i As Integer = 0 To UBound(ColText)
                b = New TextBlock
                b.Text = ColText(i)
                b.Foreground = New SolidColorBrush(glColours.Background)
                b.FontWeight = FontWeights.Bold
                b.FontSize = GetFontSize(12, False)
                b.TextAlignment = TextAlignment.Center
                ' Headers sit at columns iColAdd + 1 to iColAdd + 4, right of the name column.
                Grid.SetColumn(b, 1 + iColAdd + i)
                Grid.SetRow(b, iRowAdd + 1)
                .Children.Add(b)
            Next

            Dim NoTeam As Integer
            ' iTeams is indexed by DivPos, so the loop below lists teams in finishing order. This
            ' requires the division's DivPos values to run from 1 to NoTeam and stay within 50.
            Dim iTeams(50) As Integer
            For iTeam As Integer = 1 To glTeamsDB.Count - 1
                'See if team is in this division then add to list of teams
                If glTeamsDB(iTeam).Div = iDiv Then
                    NoTeam += 1
                    iTeams(glTempStandings(iTeam, 3).DivPos) = iTeam
                End If
            Next

            ' iRow starts at 1 so the first team lands at iRowAdd + 2, just below the name row.
            ' Even iRow values get shading, so the 1st, 3rd and 5th teams are shaded.
            Dim iRow As Integer = 1
            'Now show the teams
            For i As Integer = 1 To NoTeam
                Dim iT As Integer = iTeams(i)
                With glTempStandings(iT, 3)
                    iRow += 1 'Because of the header is alwasy 1

                    'Label for background
                    If iRow Mod 2 = 0 Then
                        Dim lbl As New Label
                        lbl.Background = New SolidColorBrush(Colors.WhiteSmoke) : lbl.Opacity = 0.4
                        ' The shading spans only this block's 5 columns from iColAdd, so it does
                        ' not run into the other half's block.
                        Grid.SetRow(lbl, iRow + iRowAdd) : Grid.SetColumnSpan(lbl, 5) : Grid.SetColumn(lbl, iColAdd)
                        glSeasonW.g_Standings.Children.Add(lbl)
                    End If

                    For x As Integer = 0 To 4
                        Dim sText As String = "", ToolTip As String = ""
                        Select Case x
                            Case 0
                                sText = Trim$(fGetNameT(iTeams(i), False))
                                ToolTip = "2:" & Format(iTeams(i))
                            Case 1 : sText = Format(.W)
                            Case 2 : sText = Format(.l)
                            ' "#.000" drops the leading zero: 0.5 shows as .500 and 1 as 1.000.
                            Case 3 : sText = Format(.PCT, "#.000")
                            ' A GB of 0, as for the division leader, shows as "-".
                            Case 4 : If .GB = 0 Then sText = "-" Else sText = Format(.GB)

                        End Select
                        Dim fAlign As String = "C" : If x = 0 Then fAlign = "LY5"
                        Call AddGridTB(glSeasonW.g_Standings, sText, Brushes.Black, iRow + iRowAdd, x + iColAdd, fAlign, 11, 1, 1, ToolTip, "")
                    Next x
                End With
            Next i
        End With
    End Sub
    ''' <summary>Shows the standings for the Divisions.</summary>
    ''' <param name="iDiv">Division to show.</param>
    ''' <param name="Index">0 = Current Standings, 3 = Championship Standings</param>
    Public Sub ShowDiv(iDiv As Integer, Index As Integer)
        With glSeasonW.g_Standings
            ' These record the first and second asterisked forfeit teams for the footnote written
            ' after the team rows.
            Dim iLastTeam As Integer = 0, iSecondLastTeam As Integer = 0

            ' Parts 1 and 2 of the colon-separated setting are matched against team indices as the
            ' two forfeit teams, and part 3 marks the team that WON. Part 0 is never read. When
            ' bForFeited is set, the string needs at least four parts.
            Dim ForfeitTeam As String() = Split(glSeasonOptions.ForFeit, ":")

            'Column Header

            Call AddGridRow(glSeasonW.g_Standings, CInt(glSeasonW.ActualHeight / 40))
            'Show Division Name, but use length as number.
            Dim b As New TextBlock
            b.Text = Trim$(glDivDB(iDiv).Name)
            b.Margin = New Thickness(5, 2, 0, 2)
            b.FontSize = GetFontSize(12, False)
            b.Foreground = New SolidColorBrush(glColours.Background)
            b.FontWeight = FontWeights.Bold
            Grid.SetRow(b, .RowDefinitions.Count - 1) : Grid.SetColumn(b, 0) : Grid.SetColumnSpan(b, 17)
            b.TextAlignment = TextAlignment.Left
            b.HorizontalAlignment = HorizontalAlignment.Left

            .Children.Add(b)

            ' Sixteen headers at columns 1-16 fill the 17 columns DisplayStandings created, with
            ' column 0 left for names.
            Dim ColText As String() = Split("W*L*Pct*GB*E#*L10*Strk*Home*Road*1-Run*X-Inn*X-WL*WC*W*L*Pct", "*")

            For i As Integer = 0 To UBound(ColText)
                b = New TextBlock
                b.Text = ColText(i)
                b.Foreground = New SolidColorBrush(glColours.Background)
                b.FontWeight = FontWeights.Bold
                b.FontSize = GetFontSize(12, False)
                b.TextAlignment = TextAlignment.Center
                Grid.SetColumn(b, i + 1)
                Grid.SetRow(b, .RowDefinitions.Count - 1)
                .Children.Add(b)
            Next

            Dim NoTeam As Integer
            Dim iTeams(50) As Integer
            For iTeam As Integer = 1 To glTeamsDB.Count - 1
                'See if team is in this division then add to list of teams
                If glTeamsDB(iTeam).Div = iDiv Then
                    NoTeam += 1
                    ' The championship view orders teams by their championship DivPos, and its
                    ' data comes from glStandingsDB_C below.
                    If Index = 3 Then
                        iTeams(glStandingsDB_C(iTeam).DivPos) = iTeam 'Sort by championship standings
                    Else
                        iTeams(glStandingsDB(iTeam).DivPos) = iTeam
                    End If
                End If
            Next

            Dim iRow As Integer = 0
            'Now show the teams
            For x As Integer = 1 To NoTeam
                Dim iT As Integer = iTeams(x)
                Dim sts As c_StandingsDB = glStandingsDB(iT)
                If Index = 3 Then sts = glStandingsDB_C(iT)

                ' In the championship view, teams with no wins or losses are skipped. iRow counts
                ' only drawn rows, so the shading still alternates.
                If Not (Index = 3) Or sts.W + sts.l > 0 Then
                    iRow = iRow + 1
                    Call AddGridRow(glSeasonW.g_Standings, CInt(glSeasonW.ActualHeight / 40))
                    If iRow Mod 2 = 0 Then
                        Dim lbl As New Label
                        lbl.Background = New SolidColorBrush(Colors.WhiteSmoke) : lbl.Opacity = 0.4
                        Grid.SetRow(lbl, .RowDefinitions.Count - 1) : Grid.SetColumnSpan(lbl, 17)
                        .Children.Add(lbl)
                    End If

                    'Get some extra fields from stats
                    Dim Rw1 As Integer = 0
                    Dim Rl1 As Integer = 0
                    Dim Xw As Integer = 0
                    Dim Xl As Integer = 0
                    'Last 10, Streak
                    Dim L10 As Integer, Streak As Integer
                    ' GetExtra adds onto its ByRef arguments, which is why the four counters are
                    ' zeroed just above.
                    Call GetExtra(Rw1, Rl1, Xw, Xl, iTeams(x))

                    For iCol As Integer = 0 To 16
                        Dim sText As String = ""
                        Dim ToolTip As String = ""
                        With sts
                            Select Case iCol
                                Case 0
                                    sText = Trim$(fGetNameT(iTeams(x), False))
                                    If glSeasonOptions.bForFeited = True Then
                                        If iTeams(x) = ForfeitTeam(1) Or iTeams(x) = ForfeitTeam(2) Then
                                            sText = sText & "*"
                                            ' The first matching team goes to iLastTeam and a
                                            ' second to iSecondLastTeam. A division can therefore
                                            ' footnote at most two teams.
                                            If iLastTeam = 0 Then
                                                iLastTeam = iTeams(x)
                                            Else
                                                iSecondLastTeam = iTeams(x)
                                            End If
                                        End If
                                    End If
                                    ToolTip = "2:" & Format(iTeams(x))
                                Case 1 : sText = Format(.W)
                                Case 2 : sText = Format(.l)
                                Case 3 : sText = Format(.PCT, "#.000")
                                Case 4 : If .GB = 0 Then sText = "-" Else sText = Format(.GB)
                                ' E#: the leader shows "-", an Elim below 1 shows "E", and
                                ' anything else shows the number.
                                Case 5 : If .DivPos = 1 Then sText = "-" Else If .Elim < 1 Then sText = "E" Else sText = Format(.Elim)
                                Case 6
                                    ' Counts "1" characters as wins and "0" as losses in the first
                                    ' ten characters of .L10. Streak is reused here as the loss
                                    ' count. "1101000111" gives 6-4, and a shorter string gives
                                    ' smaller totals.
                                    L10 = 0 : Streak = 0
                                    For i As Integer = 1 To 10
                                        If Mid(.L10, i, 1) = "1" Then L10 += 1
                                        If Mid(.L10, i, 1) = "0" Then Streak += 1
                                    Next
                                    sText = Format(L10, "") & "-" & Format(Streak)
                                Case 7
                                    ' A positive streak shows as W3, a negative one as L2, and
                                    ' zero leaves the cell blank.
                                    If .Streak > 0 Then
                                        sText = "W" & Format(.Streak)
                                    ElseIf .Streak < 0 Then
                                        sText = "L" & Format(0 - .Streak)
                                    End If
                                Case 8 : sText = Format(.HW, "") & "-" & Format(.HL, "")
                                Case 9 : sText = Format(.RW) & "-" & Format(.RL)
                                Case 10 : sText = Format(Rw1, "") & "-" & Format(Rl1)
                                Case 11 : sText = Format(Xw, "") & "-" & Format(Xl)
                                Case 12
                                    Dim WW As Integer = 0, LL As Integer = 0
                                    ' GetXWL leaves WW and LL untouched when a team has neither
                                    ' scored nor allowed runs, so that case shows 0-0.
                                    Call GetXWL(WW, LL, iTeams(x), sts)
                                    sText = Format(WW, "") & "-" & Format(LL)
                                Case 13
                                    ' Division leaders are not in glWC, so their cell stays blank,
                                    ' while a wild-card leader at 0 games back shows "-". glWC
                                    ' holds this conference because DisplayStandings calls
                                    ' SortWildCard just before drawing its divisions.
                                    If glSeasonOptions.ShowWC = True Then
                                        For iWC As Integer = 1 To glWC.Count - 1
                                            If glWC(iWC).Data(0) = iTeams(x) Then
                                                If glWC(iWC).Data(1) = 0 Then
                                                    sText = "-"
                                                Else : sText = Format(glWC(iWC).Data(1))
                                                End If
                                                Exit For
                                            End If
                                        Next
                                    End If
                                ' These real-record cells stay blank unless RealStandings is set,
                                ' matching the zero-width columns DisplayStandings uses in that
                                ' case.
                                Case 14 : If glSeasonOptions.RealStandings = True Then sText = Format(glTeamsDB(iTeams(x)).W)
                                Case 15 : If glSeasonOptions.RealStandings = True Then sText = Format(glTeamsDB(iTeams(x)).l)
                                ' Math.Max keeps the divisor at least 1, so a 0-0 team shows .000
                                ' instead of dividing by zero. A 90-72 team shows .556.
                                Case 16 : If glSeasonOptions.RealStandings = True Then sText = Format(glTeamsDB(iTeams(x)).W / Math.Max(1, glTeamsDB(iTeams(x)).W + glTeamsDB(iTeams(x)).l), ".000")

                            End Select
                        End With
                        Dim fAlign As String = "C" : If iCol = 0 Then fAlign = "LY5"
                        Call AddGridTB(glSeasonW.g_Standings, sText, Brushes.Black, .RowDefinitions.Count - 1, iCol, fAlign, 11, 1, 1, ToolTip, "")
                    Next iCol
                End If
            Next x

            ' The footnote row appears only when at least one asterisked team was drawn in this
            ' division.
            If iLastTeam > 0 Or iSecondLastTeam > 0 Then
                Dim sName As String = Trim$(fGetNameT(iLastTeam, False))
                ' A team is listed as WON if its index equals part 3 of the forfeit setting, and
                ' as LOST otherwise.
                If iLastTeam = ForfeitTeam(3) Then
                    sName = sName & " includes forfeited game WON"
                Else : sName = sName & " includes forfeited game LOST"
                End If
                If iSecondLastTeam > 0 Then
                    sName = sName & ", " & Trim$(fGetNameT(iSecondLastTeam, False))
                    If iSecondLastTeam = ForfeitTeam(3) Then
                        sName = sName & " includes forfeited game WON"
                    Else : sName = sName & " includes forfeited game LOST"
                    End If
                End If
                Call AddGridRow(glSeasonW.g_Standings, CInt(glSeasonW.ActualHeight / 40))
                ' A span of 99 is clamped by the Grid to the available columns, so the note can
                ' run across the whole row.
                AddGridTB(glSeasonW.g_Standings, sName, Brushes.Black, .RowDefinitions.Count - 1, 0, "L5I", 11, 1, 99, "", "")
            End If
        End With
        'Add a blank line
        Call AddGridRow(glSeasonW.g_Standings, CInt(glSeasonW.ActualHeight / 60))

    End Sub
    ''' <summary>
    ''' Games(0) holds the team's game count and Games(1 to count) hold schedule indices; entries of
    ''' 0 or less are skipped. Results are added onto the ByRef arguments, so callers must pass
    ''' zeros.
    ''' </summary>
    Public Sub GetExtra(ByRef R1W As Integer, ByRef R1L As Integer, ByRef XW As Integer, ByRef XL As Integer, Team As Integer)
        'Get extra stats, Record in one run games, and extra inning games

        For G As Integer = 1 To CInt(glTeamGamesDB(Team).Games(0))
            If glTeamGamesDB(Team).Games(G) > 0 Then
                With glScheduleDB(CInt(glTeamGamesDB(Team).Games(G)))
                    If .Archived = True Then
                        ' ptrTeam is the side of the score array that belongs to Team.
                        Dim ptrTeam As Integer = 0 : If .Team(1) = Team Then ptrTeam = 1
                        ' Example: Team is Team(1) and the score is 4-5. The difference is 1 and
                        ' Team scored 5, so R1W gains 1.
                        If Math.Abs(.Score(0, 0) - .Score(0, 1)) = 1 Then
                            If .Score(0, ptrTeam) > .Score(0, 1 - ptrTeam) Then R1W += 1 Else R1L += 1
                        End If
                        ' A game longer than nine innings counts as extra innings. Equal scores
                        ' fall to the Else branch and count as a loss.
                        If .inn > 9 Then
                            If .Score(0, ptrTeam) > .Score(0, 1 - ptrTeam) Then XW += 1 Else XL += 1
                        End If
                    End If
                End With
            End If
        Next


    End Sub

    Public Sub GetXWL(ByRef W As Integer, ByRef L As Integer, Team As Integer, Stand As c_StandingsDB)
        'Gets Expected Wins and Loses from runs scored and runs allowed

        Dim TeamBattingRuns As Integer = CInt(glTStatsB(Team).Data(5, 0, 0))
        Dim TeamPitchingRuns As Integer = CInt(glTStatsP(Team).Data(13, 0, 0))
        If TeamBattingRuns > 0 Or TeamPitchingRuns > 0 Then
            ' Expected win fraction is RS^1.82 / (RS^1.82 + RA^1.82). With 500 runs scored and 400
            ' allowed, 1.25^1.82 is about 1.50, giving 1.50/2.50 = 0.60. Over 100 games that is
            ' 60-40. With zero runs allowed the fraction is 1.
            Dim Expected = CSng(TeamBattingRuns ^ 1.82 / (TeamBattingRuns ^ 1.82 + TeamPitchingRuns ^ 1.82))
            ' Math.Round defaults to rounding halves to even, so 101 games at exactly 0.5 gives
            ' 50.5, which rounds to 50 wins.
            W = CInt(Math.Round(((Stand.W + Stand.l + Stand.t) * Expected), 0))
            If W > Stand.W + Stand.l + Stand.t Then W = Stand.W + Stand.l + Stand.t
            ' L takes the remainder of W + l + t, so ties are counted as expected losses.
            L = (Stand.W + Stand.l + Stand.t) - W
        End If

    End Sub


    ''' <summary>
    ''' Rebuilds glWC for conference sConf only. Index 0 is a blank entry, and entries 1 to the
    ''' candidate count hold the non-leaders in ranking order. Data(0) is the team, Data(1) the
    ''' games back and Data(2) the figure measured against the first team's wins.
    ''' </summary>
    Public Sub SortWildCard(sConf As Object)
        'glWC holds the teams of the conference that do not lead a division, sorted by Pct.
        'Collection=3, Team, GamesBack, Games Behind

        glWC.Clear() : glWC.Add(New c_Stats1_COL(3))

        'find the highest # of number of games, in case chicago has extra games, only count division teams
        Dim NoSchedule As Integer = 0
        ' glWC gets one entry per team, so its Count equals glTeamsDB.Count. NoSchedule is the
        ' largest game count across all teams, not only this conference.
        For T As Integer = 1 To glTeamsDB.Count - 1
            glWC.Add(New c_Stats1_COL(3))
            If glTeamGamesDB(T).Games(0) > NoSchedule Then
                NoSchedule = CInt(glTeamGamesDB(T).Games(0))
            End If
        Next

        'Now sort by WinLoss Pct
        Dim iTeams() As Integer = New Integer(0) {}

        Dim iTeam As Integer = 0
        For T As Integer = 1 To glTeamsDB.Count - 1
            ' Candidates are the conference's teams that do not lead their division.
            If glTeamsDB(T).Conf = sConf Then
                If Not (glStandingsDB(T).DivPos = 1) Then
                    iTeam += 1 : ReDim Preserve iTeams(iTeam)
                    iTeams(iTeam) = T
                End If
            End If
        Next

        'Sort Descendiing
        Dim bSorted As Boolean = False
        ' Bubble sort, descending by PCT; equal PCT puts the team with fewer losses first. For
        ' example, 60-40 ranks ahead of 63-42, both .600.
        Do Until bSorted = True
            bSorted = True
            For i As Integer = 1 To iTeam - 1
                Dim bSort As Boolean = False
                If glStandingsDB(iTeams(i)).PCT < glStandingsDB(iTeams(i + 1)).PCT Then bSort = True
                If glStandingsDB(iTeams(i)).PCT = glStandingsDB(iTeams(i + 1)).PCT Then
                    If glStandingsDB(iTeams(i)).l > glStandingsDB(iTeams(i + 1)).l Then bSort = True
                End If
                If bSort = True Then
                    bSorted = False
                    Dim t As Integer = iTeams(i)
                    iTeams(i) = iTeams(i + 1)
                    iTeams(i + 1) = t
                End If
            Next
        Loop

        ' HighWL is the best W-L difference among all candidates, which need not be the team
        ' ranked first by PCT. A first-ranked team can therefore have a non-zero Data(1).
        Dim HighWL As Integer = -50
        For i As Integer = 1 To iTeam
            If (glStandingsDB(iTeams(i)).W - glStandingsDB(iTeams(i)).l) > HighWL Then
                HighWL = (glStandingsDB(iTeams(i)).W - glStandingsDB(iTeams(i)).l)
            End If
        Next

        Dim HighW As Integer = 0 : Dim HighL As Integer = 0
        For T As Integer = 1 To iTeam
            With glStandingsDB(iTeams(T))
                glWC(T).Data(0) = iTeams(T)
                If T = 1 Then
                    HighW = .W : HighL = .l
                    ' Games back from the best W-L difference. If the best candidate is 60-40
                    ' (+20), a 55-45 team (+10) gets (20 - 10) / 2 = 5.
                    glWC(T).Data(1) = (HighWL - (.W - .l)) / 2
                    glWC(T).Data(2) = 0
                Else
                    glWC(T).Data(1) = (HighWL - (.W - .l)) / 2
                    ' This is measured against the first team's wins: NoSchedule 162, 60 losses
                    ' and HighW 90 give 163 - 150 = 13. ShowWildCard does not display this value.
                    glWC(T).Data(2) = (NoSchedule + 1) - (.l + HighW)
                End If
            End With
        Next

    End Sub

    ''' <summary>
    ''' Draws the wild-card table for one conference from glWC. SortWildCard must have filled glWC
    ''' for the same conference first.
    ''' </summary>
    Public Sub ShowWildCard(iConf As Integer)
        'Shows Conference

        With glSeasonW.g_Standings
            'Show Division Name, but use length as number.

            Call AddGridRow(glSeasonW.g_Standings, CInt(glSeasonW.ActualHeight / 40))
            Dim b As New TextBlock
            ' The heading uses the conference's sName, while DisplayStandings' bar above uses its
            ' Name.
            b.Text = Trim$(glConfDB(iConf).sName)
            b.Margin = New Thickness(5, 2, 0, 2)
            b.FontSize = GetFontSize(12, False)
            b.Foreground = New SolidColorBrush(glColours.Background)
            b.FontWeight = FontWeights.Bold
            Grid.SetRow(b, .RowDefinitions.Count - 1) : Grid.SetColumn(b, 0) : Grid.SetColumnSpan(b, 17)
            b.TextAlignment = TextAlignment.Left
            b.HorizontalAlignment = HorizontalAlignment.Left

            .Children.Add(b)

            ' Eleven headers occupy columns 1-11 and the loop below fills columns 0-11. The three
            ' rightmost standings columns stay empty in this view.
            Dim ColText As String() = Split("W*L*Pct*GB*L10*Strk*Home*Road*1-Run*X-Inn*X-WL", "*")
            For i As Integer = 0 To UBound(ColText)
                b = New TextBlock
                b.Text = ColText(i)
                b.Foreground = New SolidColorBrush(glColours.Background)
                b.FontWeight = FontWeights.Bold
                b.FontSize = GetFontSize(12, False)
                b.TextAlignment = TextAlignment.Center
                Grid.SetColumn(b, i + 1)
                Grid.SetRow(b, .RowDefinitions.Count - 1)
                .Children.Add(b)
            Next

            ' Rows follow glWC's ranking order. Data(0) > 0 skips the entries SortWildCard left
            ' unfilled. Shading follows i, so the 2nd, 4th and later even-ranked teams are shaded.
            For i As Integer = 1 To glWC.Count - 1
                If glWC(i).Data(0) > 0 Then
                    Call AddGridRow(glSeasonW.g_Standings, CInt(glSeasonW.ActualHeight / 40))
                    If i Mod 2 = 0 Then
                        Dim lbl As New Label
                        lbl.Background = New SolidColorBrush(Colors.WhiteSmoke) : lbl.Opacity = 0.4
                        Grid.SetRow(lbl, .RowDefinitions.Count - 1) : Grid.SetColumnSpan(lbl, 17)
                        .Children.Add(lbl)
                    End If
                    'Get some extra fields from stats
                    Dim Rw1 As Integer = 0
                    Dim Rl1 As Integer = 0
                    Dim Xw As Integer = 0
                    Dim Xl As Integer = 0
                    Call GetExtra(Rw1, Rl1, Xw, Xl, CInt(glWC(i).Data(0)))

                    For x As Integer = 0 To 11
                        Dim sText As String = ""
                        Dim ToolTip As String = ""
                        Dim sts As c_StandingsDB = glStandingsDB(CInt(glWC(i).Data(0)))
                        With sts
                            Select Case x
                                Case 0
                                    ToolTip = "2:" & Format(glWC(i).Data(0))
                                    sText = Trim$(fGetNameT(CInt(glWC(i).Data(0)), False))
                                Case 1 : sText = Format(.W)
                                Case 2 : sText = Format(.l)
                                Case 3 : sText = Format(.PCT, "#.000")
                                ' Games back comes from Data(1), computed in SortWildCard against
                                ' the best W-L difference; 0 shows as "-".
                                Case 4 : If glWC(i).Data(1) = 0 Then sText = "-" Else sText = Format(glWC(i).Data(1))
                                Case 5
                                    Dim L10 As Integer = 0, Streak As Integer = 0
                                    For z As Integer = 1 To 10
                                        If Mid(.L10, z, 1) = "1" Then L10 += 1
                                        If Mid(.L10, z, 1) = "0" Then Streak += 1
                                    Next
                                    sText = Format(L10, "") & "-" & Format(Streak)
                                Case 6
                                    If .Streak > 0 Then
                                        sText = "W" & Format(.Streak)
                                    ElseIf .Streak < 0 Then
                                        sText = "L" & Format(0 - .Streak)
                                    End If
                                Case 7 : sText = Format(.HW, "") & "-" & Format(.HL, "")
                                Case 8 : sText = Format(.RW) & "-" & Format(.RL)
                                Case 9 : sText = Format(Rw1, "") & "-" & Format(Rl1)
                                Case 10 : sText = Format(Xw, "") & "-" & Format(Xl)
                                Case 11
                                    Dim WW As Integer = 0, LL As Integer = 0
                                    Call GetXWL(WW, LL, CInt(glWC(i).Data(0)), sts)
                                    sText = Format(WW, "") & "-" & Format(LL)
                            End Select
                        End With
                        Dim fAlign As String = "C" : If x = 0 Then fAlign = "LY5"
                        AddGridTB(glSeasonW.g_Standings, sText, Brushes.Black, .RowDefinitions.Count - 1, x, fAlign, 11, 1, 1, ToolTip, "")
                    Next x
                End If
            Next i
        End With
        'Add a blank line
        Call AddGridRow(glSeasonW.g_Standings, CInt(glSeasonW.ActualHeight / 60))

    End Sub

    ''' <summary>
    ''' Builds a positioned TextBlock but does not add it to any grid, so the caller must add it to
    ''' a panel's Children.
    ''' </summary>
    Public Function AddStandingsTB(Text As String, Note As String, Row As Integer, Col As Integer, Optional RowSpan As Integer = 1, Optional ColSpan As Integer = 1) As TextBlock
        Dim TBB As New TextBlock
        ' Column 0 gets a 5-pixel left margin so names do not touch the grid edge.
        TBB.FontSize = GetFontSize(12, False) : TBB.Margin = New Thickness(0, 2, 0, 2) : If Col = 0 Then TBB.Margin = New Thickness(5, 2, 0, 2)
        TBB.Text = Text
        ' The L, R and C checks run in that order and a later match wins, so a Note of "LC"
        ' centres the text. A Note with none of the letters keeps the default alignment.
        If InStr(Note, "L") > 0 Then TBB.TextAlignment = TextAlignment.Left
        If InStr(Note, "R") > 0 Then TBB.TextAlignment = TextAlignment.Right

        If InStr(Note, "C") > 0 Then TBB.TextAlignment = TextAlignment.Center

        TBB.Foreground = Brushes.Black
        Grid.SetRow(TBB, Row) : Grid.SetColumn(TBB, Col) : Grid.SetRowSpan(TBB, RowSpan) : Grid.SetColumnSpan(TBB, ColSpan)
        Return TBB

    End Function

End Module
