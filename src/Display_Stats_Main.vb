' Builds and drives the season stats screen: a row of ten filter combo boxes, tagged 0 to 9, sits
' in one of two stack panels, and their choices are kept in the global report settings glRep.
' Selection changes rewrite glRep and then call ShowNewReport, which fetches, sorts and displays
' batting, pitching or fielding rows and then re-applies combo visibility. Team filters share one
' integer encoding: 0 means all teams, 1 to glConfDB.Count-1 is a conference, and anything higher
' is a team index offset by glConfDB.Count-1. The fGetStat functions total the season arrays over
' the teams that pass that filter and turn the totals into rates.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Display_Stats_Main

    ''' <summary>
    ''' Set while UpdateCombos assigns SelectedIndex values in code, so the selection handler
    ''' ignores those changes instead of rebuilding glRep and redrawing the report once per combo.
    ''' </summary>
    Private mNoUpdate As Boolean = False


    ''' <summary>
    ''' Without NoUpdate it resets glRep to a team batting report and rebuilds the combos; with
    ''' NoUpdate it keeps the current filters and only re-pins the team. It then always redraws.
    ''' </summary>
    Sub ShowMainStats(Optional ByVal NoUpdate As Boolean = False)


        'Show main stats on the season screen


        If NoUpdate = False Then
            ' A fresh c_Rep drops every filter left over from the previous report.
            glRep = New c_Rep

            'All Teams
            glRep.Report = 1
            glRep.Sort = 15
            glRep.Team = True
            ' Team menu mode pins the report to one team's players. For example, with
            ' glConfDB.Count = 3 and glData.Team = 5, TeamF = 7, which the fGetStat functions
            ' decode back to team 5.
            If glData.TeamMenu = 3 Then
                glRep.TeamF = glData.Team + glConfDB.Count - 1
                glRep.Report = 1
                ' ForcePitchStats is read here before SetStatsCombo clears it, so this order must
                ' stay.
                If glData.ForcePitchStats = True Then
                    glRep.Report = 2
                    glRep.Sort = 22
                End If
                glRep.Team = False
            End If

            ' Rebuilds all ten combos, so any selections held in the old ones are lost.
            SetStatsCombo()

        Else
            ' Keeps the filter on the current team even when the rest of glRep is reused.
            If glData.TeamMenu = 3 Then
                glRep.TeamF = glData.Team + glConfDB.Count - 1
            End If
        End If

        ShowNewReport()

    End Sub

    ''' <summary>
    ''' Dispatches on glRep.Report (1 batting, 2 pitching, 3 fielding), and each branch gathers the
    ''' rows, sorts them and shows them. Any other value draws nothing but still updates the combos.
    ''' </summary>
    Sub ShowNewReport()

        'newer version of stats

        Debug.Print(glTeamsDB(0).Real_B(2))

        Select Case glRep.Report
            Case 1
                Call GetBatStats()
                Call SortBatStats(0, False)
                Call SetStatsDisplay()
            Case 2
                Call GetPitchStats()
                Call SortPitchStats(0, False)
                Call SetStatsDisplay()
            Case 3
                Call GetFieldStats()
                Call SortFieldStats()
                Call SetStatsDisplay()
        End Select

        ' Visibility depends on the report type and filters just applied, so it must run after
        ' they are set.
        Call ShowCombos()

    End Sub

    ''' <summary>
    ''' Chooses which filter combos are shown from a ten-character mask whose character N+1 belongs
    ''' to the combo tagged N; a "1" collapses that combo.
    ''' </summary>
    Sub ShowCombos()

        Dim Check As String = ""
        ' When True, the individual team entries in the opponent combo (tag 6) are hidden, leaving
        ' only "ALL" and the conferences.
        Dim B As Boolean = False

        'Set hide/display for combos
        Select Case glRep.Report
            Case 1
                ' For batting this hides tags 2 (vs batters), 4 (field position) and 8 (pitcher
                ' role).
                Check = "0010100010"
            Case 2
                ' For pitching this hides tags 1 (vs pitchers), 4 and 7 (batting position).
                Check = "0100100100"
            Case 3
                ' For fielding only the report, field position, team and opponent combos remain.
                Check = "0111000111"
                B = True
        End Select


        ' A left/right split also hides month, position, batting position, role and park, and
        ' limits the opponent to conferences. Those are the same filters the handler resets when
        ' LR changes.
        If glRep.LR > 0 Then
            Mid(Check, 4, 1) = "1"
            Mid(Check, 5, 1) = "1"
            Mid(Check, 8, 1) = "1"
            Mid(Check, 9, 1) = "1"
            Mid(Check, 10, 1) = "1"
            B = True
        End If

        ' Real comparison reports replace the mask entirely and keep only the report and team
        ' combos (plus position for fielding). B keeps whatever value the earlier steps gave it.
        If glRep.Real = True Then
            If glRep.Report = 3 Then
                Check = "0111001111"
            Else
                Check = "0111101111"
            End If
        End If

        ' The team combo (tag 5) is hidden because team menu mode fixes the team.
        If glData.TeamMenu = 3 Then
            Mid(Check, 6, 1) = "1"
        End If

        Dim SP As StackPanel = glSeasonW.stk_stats_header

        ' Must choose the same panel that SetStatsCombo filled, or the combos will not be found.
        If glData.TeamMenu = 3 Then SP = glSeasonW.stk_stats_header_t

        With SP
            For I As Integer = 0 To .Children.Count - 1
                If .Children(I).GetType.FullName = GetType(ComboBox).FullName Then
                    Dim CB As ComboBox = CType(.Children(I), ComboBox)
                    ' An example: a combo tagged "3" reads character 4 of the mask.
                    If Mid(Check, CInt(Val(CB.Tag) + 1), 1) = "1" Then
                        CB.Visibility = Visibility.Collapsed
                    Else
                        CB.Visibility = Visibility.Visible
                    End If

                    If Val(CB.Tag) = 6 Then
                        'Hide Real Teams vs Teams
                        For K As Integer = glConfDB.Count To CB.Items.Count - 1
                            Dim CI As ComboBoxItem = CType(CB.Items(K), ComboBoxItem)
                            If B = True Then
                                CI.Visibility = Visibility.Collapsed
                            Else
                                CI.Visibility = Visibility.Visible
                            End If
                        Next
                    End If
                End If
            Next
        End With

        ' Shows the panel once every combo has its visibility set.
        SP.Visibility = Visibility.Visible

    End Sub

    ''' <summary>
    ''' Pushes the values in glRep back into the combos. Tag 0 is not touched, so the report type
    ''' combo keeps the user's own pick.
    ''' </summary>
    Sub UpdateCombos()

        'Update Selected Index changes
        mNoUpdate = True

        Dim SP As StackPanel = glSeasonW.stk_stats_header

        If glData.TeamMenu = 3 Then SP = glSeasonW.stk_stats_header_t

        With SP
            For I As Integer = 0 To .Children.Count - 1
                If .Children(I).GetType.FullName = GetType(ComboBox).FullName Then
                    Dim CB As ComboBox = CType(.Children(I), ComboBox)
                    Select Case Val(CB.Tag)
                        ' Both handedness combos show the same LR value, and ShowCombos hides
                        ' whichever one does not apply.
                        Case 1, 2 : CB.SelectedIndex = glRep.LR
                        Case 3 : CB.SelectedIndex = glRep.Month
                        Case 4 : CB.SelectedIndex = glRep.FPos
                        ' TeamF holds a team code, not a combo position, so it is converted
                        ' through the sorted team order.
                        Case 5 : CB.SelectedIndex = fTeamComboIndex(glRep.TeamF)
                        Case 6 : CB.SelectedIndex = glRep.TeamA
                        Case 7 : CB.SelectedIndex = glRep.BatPos
                        Case 8 : CB.SelectedIndex = glRep.PRole
                        Case 9 : CB.SelectedIndex = glRep.Park
                    End Select
                End If
            Next
        End With

        ' Cleared only after every index is set, so the handler reacts only to user changes.
        mNoUpdate = False

    End Sub

    ''' <summary>
    ''' Does the reverse of the tag 5 handler mapping. With glConfDB.Count = 3 and code 7 (team 5),
    ''' if glTeamSort(2) = 5 the result is 2 + 2 = 4.
    ''' </summary>
    Private Function fTeamComboIndex(ByVal Code As Integer) As Integer

        'Map a TeamF code to its position in the team combo
        If Code <= glConfDB.Count - 1 Then Return Code
        For J As Integer = 1 To glTeamsDB.Count - 1
            If glTeamSort(J) = Code - (glConfDB.Count - 1) Then Return J + glConfDB.Count - 1
        Next
        ' An unknown team falls back to position 0, the "ALL Teams" entry.
        Return 0

    End Function

    ''' <summary>
    ''' Appends one styled item. Note "H" makes a bold, disabled header that cannot be selected, and
    ''' a positive numeric Note is stored in the item's Tag.
    ''' </summary>
    Sub AddComboItem(ByRef cb As ComboBox, Title As String, Optional Note As String = "", Optional Hidden As Boolean = False)

        'Sub to add item to combo box
        Dim CBI As New ComboBoxItem
        CBI.Content = " " & Title & "   "
        CBI.FontSize = GetFontSize(10, False)
        CBI.Foreground = Brushes.Black

        If Note = "H" Then
            'Header
            CBI.FontWeight = FontWeights.Bold
            CBI.IsEnabled = False
        ElseIf Val(Note) > 0 Then
            CBI.Tag = Note
        End If

        If Hidden = True Then
            ' Collapsed items keep their position, so selected indexes still line up with the
            ' fixed item order the handler relies on.
            CBI.Visibility = Visibility.Collapsed
        End If
        cb.Items.Add(CBI)

    End Sub

    Sub statscombo_selectionchanged(sender As Object, e As SelectionChangedEventArgs)

        ' Index -1 happens when a combo's selection is cleared. Changes made by UpdateCombos are
        ' ignored as well.
        If sender.SelectedIndex = -1 Or mNoUpdate = True Then
            e.Handled = True
            Exit Sub
        End If


        ' The combo's Tag, set to its loop number in SetStatsCombo, tells which filter changed.
        Select Case CInt(Val(CType(sender, FrameworkElement).Tag))
            Case 0
                'The report type changed

                'Save old values
                Dim R As Integer = glRep.TeamF
                Dim Rl As Boolean = glRep.Real
                ' A new report type starts with all filters cleared, except the team filter, which
                ' carries over or is re-pinned in team menu mode.
                glRep = New c_Rep
                If glData.TeamMenu = 3 Then
                    glRep.TeamF = glData.Team + glConfDB.Count - 1
                Else
                    glRep.TeamF = R
                End If

                ' Each two-digit pair is indexed by the report combo's position. Worked through:
                ' position 10 reads "08", so sn = 8, Report = Int(4) + 1 = 5, which is above 3 and
                ' becomes Real with Report 2. Since 8 is even, Team is True.
                Dim sn As Integer = Val(Mid("00000204000103050006081000070911", 1 + sender.selectedindex * 2, 2))
                ' Every two sn values step the report up by one, and values past 3 select the real
                ' comparison versions.
                glRep.Report = Int(sn / 2) + 1
                If glRep.Report > 3 Then
                    glRep.Real = True
                    glRep.Report -= 3
                End If

                ' Even sn values are team reports and odd values are player reports.
                glRep.Team = (sn Mod 2 = 0)


                ' Each report type starts with its own default sort column.
                Select Case glRep.Report
                    Case 1 : glRep.Sort = 15
                    Case 2 : glRep.Sort = 22
                    Case 3 : glRep.Sort = 9
                End Select

                ' When switching to or from real mode outside team menu mode, the team filter is
                ' reset and the combos are rebuilt, because SetStatsCombo hides the conference
                ' entries while glRep.Real is True.
                If glRep.Real <> Rl And glData.TeamMenu <> 3 Then
                    glRep.TeamF = 0
                    SetStatsCombo()

                End If


                ' Visibility is updated first, and then UpdateCombos shows the cleared defaults in
                ' the combos.
                Call ShowCombos()

                Call UpdateCombos()

            Case 1, 2
                'LR changed
                With glRep
                    ' A handedness split cannot be combined with the filters below, which
                    ' ShowCombos hides, so they are reset to 0. TeamA is cleared only when it
                    ' names a single team, because only conferences stay visible in that case.
                    .LR = sender.selectedindex
                    .Month = 0
                    .Park = 0
                    .PRole = 0
                    If .TeamA > glConfDB.Count - 1 Then .TeamA = 0
                    .FPos = 0
                    .BatPos = 0
                    Call UpdateCombos()
                End With
            Case 3 : glRep.Month = sender.selectedindex
            Case 4 : glRep.FPos = sender.selectedindex
            Case 5
                ' Positions up to glConfDB.Count-1 are "ALL" and the conferences and are stored as
                ' they are. Later positions map through glTeamSort. With Count = 3, position 4
                ' gives glTeamSort(2) + 2.
                If sender.selectedindex <= glConfDB.Count - 1 Then
                    glRep.TeamF = sender.selectedindex
                Else
                    glRep.TeamF = glTeamSort(sender.selectedindex - (glConfDB.Count - 1)) + glConfDB.Count - 1
                End If
            Case 6
                If sender.selectedindex <= glConfDB.Count - 1 Then
                    glRep.TeamA = sender.selectedindex
                Else
                    glRep.TeamA = glTeamSort(sender.selectedindex - (glConfDB.Count - 1)) + glConfDB.Count - 1
                End If
            Case 7 : glRep.BatPos = sender.selectedindex
            Case 8 : glRep.PRole = sender.selectedindex
            ' The park combo lists parks in glParkSort order, so Park holds a glParkDB index and
            ' not a combo position.
            Case 9 : glRep.Park = glParkSort(sender.selectedindex)
        End Select

        ' Every accepted change redraws the report.
        Call ShowNewReport()

    End Sub

    ''' <summary>
    ''' Clears the header panel and recreates the ten filter combos, tagged 0 to 9, filling each one
    ''' with its fixed item list.
    ''' </summary>
    Sub SetStatsCombo()

        'Set stats options combo


        Dim SP As StackPanel = glSeasonW.stk_stats_header

        If glData.TeamMenu = 3 Then SP = glSeasonW.stk_stats_header_t


        With SP
            .Children.Clear()
            For I As Integer = 0 To 9
                Dim C1 As New ComboBox
                C1.Foreground = Brushes.Black
                C1.Margin = New Thickness(5)
                C1.FontSize = GetFontSize(10, False)
                C1.Padding = New Thickness(5, 0, 15, 0)
                ' The tag is the combo's number as a string, which the handler and ShowCombos read
                ' back with Val.
                C1.Tag = Format(I, "")
                C1.SelectedIndex = 0
                ' Keeps the drop-down inside the window, at three quarters of its current height.
                C1.MaxDropDownHeight = glSeasonW.ActualHeight * 0.75


                Select Case I
                    Case 0
                        ' The sixteen items must stay in this order, because the handler's
                        ' two-digit lookup is indexed by position. Team items are hidden in team
                        ' menu mode, so only player reports can be picked there.
                        AddComboItem(C1, "Team", "H", (glData.TeamMenu = 3))
                        AddComboItem(C1, "Team-Batting", "", (glData.TeamMenu = 3))
                        AddComboItem(C1, "Team-Pitching", "", (glData.TeamMenu = 3))
                        AddComboItem(C1, "Team-Fielding", "", (glData.TeamMenu = 3))
                        AddComboItem(C1, "Player", "H")
                        AddComboItem(C1, "Player-Batting")
                        AddComboItem(C1, "Player-Pitching")
                        AddComboItem(C1, "Player-Fielding")

                        AddComboItem(C1, "Team vs Real", "H", (glData.TeamMenu = 3))
                        AddComboItem(C1, "Team-Batting", , (glData.TeamMenu = 3))
                        AddComboItem(C1, "Team-Pitching", , (glData.TeamMenu = 3))
                        AddComboItem(C1, "Team-Fielding", , (glData.TeamMenu = 3))
                        AddComboItem(C1, "Player vs Real", "H")
                        AddComboItem(C1, "Player-Batting")
                        AddComboItem(C1, "Player-Pitching")
                        AddComboItem(C1, "Player-Fielding")


                        ' Preselects Player-Batting (5) or Player-Pitching (6). The pitching flag
                        ' is cleared here, so it applies to a single rebuild.
                        If glData.TeamMenu = 3 Then
                            If glData.ForcePitchStats = True Then
                                C1.SelectedIndex = 6
                                glData.ForcePitchStats = False
                            Else
                                C1.SelectedIndex = 5
                            End If
                        End If

                    Case 1
                        'Batting/Pitching option
                        AddComboItem(C1, "vs All Pitchers")
                        AddComboItem(C1, "vs RHP")
                        AddComboItem(C1, "vs LHP")
                    Case 2
                        'Batting/Pitching option
                        AddComboItem(C1, "vs All Batters")
                        AddComboItem(C1, "vs RHB")
                        AddComboItem(C1, "vs LHB")

                    Case 3
                        'Month
                        AddComboItem(C1, "ALL Months")
                        ' Lists each month from the first to the last scheduled game. Item k is
                        ' therefore month glScheduleDB(1).Month + k - 1, which fGetReportHeader
                        ' uses to turn Month back into a name.
                        If glScheduleDB.Count > 1 Then
                            For J As Integer = glScheduleDB(1).Month To glScheduleDB(glScheduleDB.Count - 1).Month
                                AddComboItem(C1, fGetMonth(J))
                            Next
                        End If
                    Case 4
                        'Field Position
                        AddComboItem(C1, "ALL Positions")
                        AddComboItem(C1, "Pitcher")
                        AddComboItem(C1, "Catcher")
                        AddComboItem(C1, "1st Base")
                        AddComboItem(C1, "2nd Base")
                        AddComboItem(C1, "3rd Base")
                        AddComboItem(C1, "Shortstop")
                        AddComboItem(C1, "Left Field")
                        AddComboItem(C1, "Center Field")
                        AddComboItem(C1, "Right Field")

                    Case 5, 6
                        'Batting or Pitching Team vs All Teams, Team vs Teams
                        Dim Tm As String = "For "
                        If I = 6 Then
                            Tm = "vs "
                        End If

                        AddComboItem(C1, Tm & "ALL Teams")

                        ' Conference items are hidden in real mode but still take up positions, so
                        ' the team items always start at glConfDB.Count.
                        For J As Integer = 1 To glConfDB.Count - 1
                            AddComboItem(C1, Tm & Trim(glConfDB(J).Name), , glRep.Real)
                        Next

                        ' Teams are listed in glTeamSort order, and the handler and
                        ' fTeamComboIndex depend on this order.
                        For J As Integer = 1 To glTeamsDB.Count - 1
                            AddComboItem(C1, Tm & glTeamsDB(glTeamSort(J)).Name)
                        Next

                    Case 7
                        'Batting Pos
                        AddComboItem(C1, "ALL Bat Pos")
                        For J As Integer = 1 To 9
                            AddComboItem(C1, "Batting " & fGetTH(J))
                        Next
                    Case 8
                        'Pitcher role
                        AddComboItem(C1, "ALL Roles")
                        AddComboItem(C1, "As Starter")
                        AddComboItem(C1, "As Reliever")

                    Case 9
                        'Ballpark
                        AddComboItem(C1, "ALL Ballparks")
                        ' Park items start at index 1, matching glParkSort from position 1.
                        For J As Integer = 1 To UBound(glParkSort)
                            AddComboItem(C1, glParkDB(glParkSort(J)).PName(0))
                        Next
                End Select
                .Children.Add(C1)


                ' The handler is attached after the items and SelectedIndex are set, so building
                ' the combo does not fire it.
                AddHandler C1.SelectionChanged, AddressOf statscombo_selectionchanged

            Next

        End With

    End Sub
    Sub SetStatsDisplay()

        SetStatsDisplayNew()

    End Sub

    ''' <summary>
    ''' Opens the player screen for a clicked stats row. In real mode the tag is halved and rounded
    ''' up, so tags 7 and 8 both give player 4.
    ''' </summary>
    Sub Stat_Player_Click(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)

        'Display Player
        Dim I As Object = CType(sender, FrameworkElement).Tag
        glData.ForcePID = Val(I)
        If glRep.Real = True Then glData.ForcePID = CInt(Math.Ceiling(glData.ForcePID / 2))
        ' FromStats is set only outside team menu mode.
        If glData.TeamMenu <> 3 Then glData.FromStats = True
        Call ShowMainMenu(5)

    End Sub
    Sub Stat_PlayerNew_Click(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)

        'Display Player
        Dim I As Object = CType(sender, FrameworkElement).Tag
        ' Only the last four characters of the tag are used as the player id, so a tag ending in
        ' "0012" gives 12.
        glData.ForcePID = Val(Right(I, 4))
        glData.PlayerFrom = 1
        Call ShowMainMenu(5)

    End Sub

    ''' <summary>
    ''' Re-sorts the rows already gathered by the last Get call under the clicked column's tag and
    ''' redraws them, without fetching the data again.
    ''' </summary>
    Sub Stats_Sort(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)

        'Show new stat sort order
        Dim D As Object = CType(sender, FrameworkElement).Tag

        glRep.Sort = Val(D)

        Select Case glRep.Report
            Case 1
                Call SortBatStats(0, False)
            Case 2
                Call SortPitchStats(0, False)
            Case 3
                Call SortFieldStats()
        End Select

        Call SetStatsDisplay()

    End Sub

    ''' <summary>
    ''' Builds the report title from glYear and every active filter in glRep, adding a phrase for
    ''' each non-zero setting.
    ''' </summary>
    Function fGetReportHeader() As String

        'Get title of current report

        fGetReportHeader = glYear & " - "

        Dim T() As String = Split("Batting*Pitching*Fielding", "*")
        With glRep
            If .Team = True Then
                fGetReportHeader &= "Team "
            Else
                fGetReportHeader &= "Individual "
            End If

            ' Report is 1 to 3, so it indexes the three names directly.
            fGetReportHeader &= Trim(T(.Report - 1))

            ' For batting the split describes the pitchers, and for pitching it describes the
            ' batters. Fielding adds no text.
            If .LR > 0 Then
                If .Report = 1 Then
                    If .LR = 1 Then
                        fGetReportHeader &= " vs right-handed pitchers"
                    Else
                        fGetReportHeader &= " vs left-handed pitchers"
                    End If
                End If
                If .Report = 2 Then
                    If .LR = 1 Then
                        fGetReportHeader &= " vs right-handed batters"
                    Else
                        fGetReportHeader &= " vs left-handed batters"
                    End If
                End If
            End If

            If .Month > 0 Then
                ' Month is a position in the month combo, so the first scheduled month is added
                ' back. If the schedule starts in month 4, Month 2 names month 5.
                fGetReportHeader &= " in " & fGetMonth(.Month + glScheduleDB(1).Month - 1)
            End If

            If .FPos > 0 Then
                fGetReportHeader &= " at " & fGetFieldPos(.FPos)
            End If

            If .TeamF > 0 Then
                ' Decodes TeamF with the shared encoding: small codes name a conference, and
                ' larger ones subtract glConfDB.Count-1 to get the team.
                Select Case .TeamF
                    Case 0 To glConfDB.Count - 1
                        fGetReportHeader &= " for " & Trim(glConfDB(.TeamF).Name)
                    Case Else
                        fGetReportHeader &= " for " & Trim(glTeamsDB(.TeamF - (glConfDB.Count - 1)).Name)
                End Select
            End If
            If .TeamA > 0 Then
                Select Case .TeamA
                    Case 0 To glConfDB.Count - 1
                        fGetReportHeader &= " against " & Trim(glConfDB(.TeamA).Name)
                    Case Else
                        fGetReportHeader &= " against " & Trim(glTeamsDB(.TeamA - (glConfDB.Count - 1)).Name)
                End Select
            End If
            If .BatPos > 0 Then
                fGetReportHeader &= " when batting " & fGetTH(.BatPos)
            End If

            If .PRole > 0 Then
                If .PRole = 1 Then
                    fGetReportHeader &= " when starting"
                Else
                    fGetReportHeader &= " when relieving"
                End If
            End If

            If .Park > 0 Then
                ' Park already holds a glParkDB index, because the handler mapped it through
                ' glParkSort.
                fGetReportHeader &= " at " & Trim(glParkDB(.Park).PName(0))
            End If
        End With
    End Function
    ''' <summary>
    ''' Adds the Real_B season arrays of every team that passes the TeamF filter into T(1 to 40),
    ''' then returns either a derived rate for sStat or the raw total T(sStat).
    ''' </summary>
    Function fGetStatB(ByVal sStat As Integer) As Single

        'Get Batting Stats
        Dim T(40) As Single

        For I As Integer = 1 To glTeamsDB.Count - 1
            Dim useme As Boolean = False
            ' The same TeamF decoding as fGetReportHeader: 0 includes every team, a conference
            ' code matches on Conf, and any other code selects one team.
            If glRep.TeamF = 0 Then
                useme = True
            ElseIf glRep.TeamF <= glConfDB.Count - 1 Then
                If glTeamsDB(I).Conf = glRep.TeamF Then useme = True
            Else
                If I = glRep.TeamF - (glConfDB.Count - 1) Then useme = True
            End If

            If useme = True Then
                ' In team mode T(1) counts games, as wins plus losses, instead of the array's
                ' first entry.
                If glRep.Team = True Then
                    T(1) += glTeamsDB(I).W + glTeamsDB(I).l
                    For J As Single = 2 To 40
                        T(J) += glTeamsDB(I).Real_B(J)
                    Next
                Else
                    For J As Single = 1 To 40
                        T(J) += glTeamsDB(I).Real_B(J)
                    Next
                End If
            End If
        Next

        ' With nothing counted in T(1), every stat returns 0.
        If T(1) = 0 Then
            Return 0
        End If

        Select Case sStat

            'Batting Average
            Case 19
                If T(2) > 0 Then
                    ' An example: T(4) = 150 and T(2) = 500 give 0.300.
                    fGetStatB = T(4) / T(2)
                End If

            'BOP
            Case 20
                If T(2) + T(11) + T(16) + T(14) > 0 Then
                    ' The same sums used as the denominator are also checked by the guard, so it
                    ' cannot divide by zero.
                    fGetStatB = (T(4) + T(11) + T(14)) / (T(2) + T(11) + T(16) + T(14))
                End If

            'Slugging
            Case 21
                If T(2) > 0 Then
                    fGetStatB = T(22) / T(2)
                End If

            Case 23
                If T(2) + T(11) > 0 Then
                    ' Multiplies the on-base count by T(22) and divides by the combined base of
                    ' T(2) and T(11).
                    fGetStatB = (T(4) + T(11)) * T(22) / (T(2) + T(11))
                End If

            'Success Rate
            Case 24
                If T(9) + T(10) > 0 Then
                    fGetStatB = T(9) / (T(9) + T(10))
                End If

            'OPS
            Case 25
                If (T(2) + T(11) + T(16) + T(14)) > 0 Then
                    ' Adds the case 20 ratio to the case 21 ratio. The guard checks the combined
                    ' sum only.
                    fGetStatB = (T(4) + T(11) + T(14)) / (T(2) + T(11) + T(16) + T(14)) + (T(22) / T(2))
                End If
            Case Else
                ' Any other code returns the raw total, so sStat must stay between 0 and 40.
                fGetStatB = T(sStat)
        End Select
    End Function
    ''' <summary>
    ''' Works like fGetStatB over the Real_P arrays. In team mode, slot 3 is replaced by wins plus
    ''' losses.
    ''' </summary>
    Function fGetStatP(ByVal sStat As Integer) As Single

        'Get Pitching Stats
        Dim T(40) As Single

        For I As Integer = 1 To glTeamsDB.Count - 1
            Dim useme As Boolean = False
            If glRep.TeamF = 0 Then
                useme = True
            ElseIf glRep.TeamF <= glConfDB.Count - 1 Then
                If glTeamsDB(I).Conf = glRep.TeamF Then useme = True
            Else
                If I = glRep.TeamF - (glConfDB.Count - 1) Then useme = True
            End If

            If useme = True Then
                For J As Single = 1 To 40
                    If glRep.Team = True And J = 3 Then
                        T(J) += glTeamsDB(I).W + glTeamsDB(I).l
                    Else
                        T(J) += glTeamsDB(I).Real_P(J)
                    End If
                Next
            End If
        Next
        ' T(3) is used as the games divisor below, so a zero total returns 0 for every stat.
        If T(3) = 0 Then
            Return 0
        End If
        Select Case sStat
            'IP
            Case 29
                If T(3) > 0 Then
                    ' T(8) is divided by 3 before the per-game division. T(8) = 4374 and T(3) =
                    ' 162 give 1458 / 162 = 9.
                    fGetStatP = T(8) / 3 / T(3)
                End If

            'ERA
            Case 28
                If T(8) > 0 Then
                    ' T(13) per T(8)/3, scaled by 9. T(13) = 729 and T(8) = 4374 give 729 / 1458 ×
                    ' 9 = 4.5.
                    fGetStatP = (T(13) / (T(8) / 3)) * 9
                End If

            Case 27
                If T(12) > 0 Then
                    fGetStatP = T(13) / T(12)
                End If


            Case 25
                If T(8) > 0 Then
                    ' T(12) plus T(9), per T(8)/3.
                    fGetStatP = (T(12) + T(9)) / (T(8) / 3)
                End If

            Case 24
                If T(8) > 0 Then
                    ' T(10) per T(8)/3, scaled by 9.
                    fGetStatP = 9 * T(10) / (T(8) / 3)
                End If

            Case Else
                fGetStatP = T(sStat)
        End Select
    End Function
    ''' <summary>
    ''' Totals column sPos of each filtered team's Real_F array over slots 1 to 20. Position 0 is
    ''' documented as all positions.
    ''' </summary>
    Function fGetStatF(ByVal sStat As Integer, Optional ByVal sPos As Integer = 0) As Single

        'Get Fielding Stats
        'sPos = Position or all positions 0

        Dim T(40) As Single

        For I As Integer = 1 To glTeamsDB.Count - 1
            Dim useme As Boolean = False
            If glRep.TeamF = 0 Then
                useme = True
            ElseIf glRep.TeamF <= glConfDB.Count - 1 Then
                If glTeamsDB(I).Conf = glRep.TeamF Then useme = True
            Else
                If I = glRep.TeamF - (glConfDB.Count - 1) Then useme = True
            End If

            If useme = True Then
                For J As Single = 1 To 20
                    If J = 1 Then
                        ' Slot 1 is always games (wins plus losses) for fielding, whatever
                        ' glRep.Team says.
                        T(1) += glTeamsDB(I).W + glTeamsDB(I).l
                    Else
                        T(J) += glTeamsDB(I).Real_F(J, sPos)
                    End If
                Next
            End If
        Next

        ' A zero T(4) returns 0 for every stat.
        If T(4) = 0 Then
            Return 0
        End If

        Select Case sStat

            'Fielding Percentage
            Case 8
                If (T(3) + T(4) + T(5)) > 0 Then
                    ' T(3) = 300, T(4) = 1200 and T(5) = 25 give 1500 / 1525 ≈ 0.984.
                    fGetStatF = (T(3) + T(4)) / (T(3) + T(4) + T(5))
                End If

            'RF Per 9
            Case 9
                If T(11) > 0 Then
                    fGetStatF = (T(3) + T(4)) / T(11)
                End If

            'Rage per 9
            Case 10
                If T(2) > 0 Then
                    ' T(3) plus T(4) per T(2), scaled by 9.
                    fGetStatF = (T(3) + T(4)) / T(2) * 9
                End If

            Case 15
                'error Total
                fGetStatF = T(3) + T(4) + T(5)
            Case 16
                'Errors Per Game
                If T(1) > 0 Then
                    ' The sum of slots 3 to 5 is divided by games and then by 9.
                    fGetStatF = (T(3) + T(4) + T(5)) / T(1) / 9
                End If

            Case Else
                fGetStatF = T(sStat)

        End Select

    End Function
    ''' <summary>
    ''' Sums Real_F over positions 1 to 6 for every team. Unlike fGetStatF it applies no TeamF
    ''' filter, and slot 1 is the raw array value.
    ''' </summary>
    Function fGetStatFI(ByVal sStat As Integer) As Single

        'Get Infield Stats
        Dim T(40) As Single

        For I As Integer = 1 To glTeamsDB.Count - 1
            For J As Single = 1 To 20
                For Pos As Integer = 1 To 6
                    T(J) += glTeamsDB(I).Real_F(J, Pos)
                Next
            Next
        Next

        ' A zero T(4) returns 0 for every stat.
        If T(4) = 0 Then
            Return 0
        End If

        Select Case sStat

            'Fielding Percentage
            Case 8
                If (T(3) + T(4) + T(5)) > 0 Then
                    fGetStatFI = (T(3) + T(4)) / (T(3) + T(4) + T(5))
                End If

            'RF Per 9
            Case 9
                If T(11) > 0 Then
                    fGetStatFI = (T(3) + T(4)) / T(11)
                End If

            'Rage per 9
            Case 10
                If T(2) > 0 Then
                    ' Here T(2) is divided by 3 before scaling by 9, so T(2) = 27 counts as 9.
                    fGetStatFI = (T(3) + T(4)) / (T(2) / 3) * 9
                End If

            Case Else
                fGetStatFI = T(sStat)

        End Select

    End Function
    ''' <summary>
    ''' The same totals as fGetStatFI, but over positions 7 to 9 and again for all teams.
    ''' </summary>
    Function fGetStatFO(ByVal sStat As Integer) As Single

        'Get Outfield stats
        Dim T(40) As Single

        For I As Integer = 1 To glTeamsDB.Count - 1
            For J As Single = 1 To 20
                For Pos As Integer = 7 To 9
                    T(J) += glTeamsDB(I).Real_F(J, Pos)
                Next
            Next
        Next
        If T(4) = 0 Then
            Return 0
        End If
        Select Case sStat

            'Fielding Percentage
            Case 8
                If (T(3) + T(4) + T(5)) > 0 Then
                    fGetStatFO = (T(3) + T(4)) / (T(3) + T(4) + T(5))
                End If

            'RF Per 9
            Case 9
                If T(11) > 0 Then
                    fGetStatFO = (T(3) + T(4)) / T(11)
                End If

            'Rage per 9
            Case 10
                If T(2) > 0 Then
                    ' As in the infield version, T(2) is divided by 3 before scaling by 9.
                    fGetStatFO = (T(3) + T(4)) / (T(2) / 3) * 9
                End If

            Case Else
                fGetStatFO = T(sStat)

        End Select
    End Function


End Module
