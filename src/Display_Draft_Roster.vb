' Builds a team roster view shown during a draft, inside the season window's draft setup grid. The
' view has a lineup grid with one starter per position and team usage totals, a pitching staff
' grouped by role, and two scrolling columns of fielders listed by position. DisplayDraftRoster
' clears the grid and calls DisplayDraftLineup, which in turn appends DisplayDraftPitching into
' its own stack panel. It then calls DisplayDraftFielding and rebuilds the team selector and Close
' button in stkDraftRoster. All data comes from the team in glData.Team, so choosing another team
' in the selector overwrites it and rebuilds everything. DraftRoster_Close clears both containers
' and restores the draft panels.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Display_Draft_Roster
    ''' <summary>
    ''' Checked by DRTeam_Changed; while it is True a selection change is ignored and no rebuild
    ''' happens.
    ''' </summary>
    Public mNoClick As Boolean

    ''' <summary>
    ''' Entry point for the roster view. It can run repeatedly, because DRTeam_Changed calls it
    ''' again after each team change, so every container it fills is cleared first.
    ''' </summary>
    Public Sub DisplayDraftRoster()

        ' Clearing before SetGrid keeps the previous team's tiles from piling up when the view is
        ' rebuilt for another team.
        glSeasonW.g_Draft_Setup.Children.Clear()
        SetGrid(glSeasonW.g_Draft_Setup, 3, 4, 0.0, "1111")
        ' Only the first two rows are forced to Auto. The lineup panel spans rows 0–1 and columns
        ' 0–1, and the two fielding viewers span rows 0–1 in columns 2 and 3.
        glSeasonW.g_Draft_Setup.RowDefinitions(0).Height = New System.Windows.GridLength(1, GridUnitType.Auto)
        glSeasonW.g_Draft_Setup.RowDefinitions(1).Height = New System.Windows.GridLength(1, GridUnitType.Auto)
        glSeasonW.lblDraftName.Content = glYear & " " & glTeamsDB(glData.Team).Name & " - Roster"
        ' The lineup is built first; it adds the pitching panel beneath itself in the same stack
        ' panel.
        DisplayDraftLineup()
        DisplayDraftFielding()

        ' The selector and button are recreated on each call, so the old ones, along with the old
        ' combo's handler, are dropped here.
        glSeasonW.stkDraftRoster.Children.Clear()
        glSeasonW.stkDraftRoster.Orientation = Orientation.Horizontal
        Dim I As Integer = 0
        Dim cmbTeam As New ComboBox
        cmbTeam.Width = glSeasonW.ActualWidth / 10
        glSeasonW.stkDraftRoster.Children.Add(cmbTeam)
        With cmbTeam
            ' Items follow glTeamSort from index 1, so combo item i-1 holds team glTeamSort(i);
            ' DRTeam_Changed reverses this by adding 1 to SelectedIndex. Index 0 of glTeamsDB is
            ' skipped, giving Count-1 items.
            For i = 1 To glTeamsDB.Count - 1
                Dim cmbItem As New ComboBoxItem
                cmbItem.Content = Trim(glTeamsDB(glTeamSort(i)).Name)
                cmbItem.Tag = Format(i, "")
                .FontSize = GetFontSize(10, False)
                .Items.Add(cmbItem)
                ' Preselects the team currently shown.
                If glTeamSort(i) = glData.Team Then
                    mNoClick = True
                    .SelectedIndex = i - 1
                    mNoClick = False
                End If
            Next
            ' The handler is attached only after the loop, so the preselection above cannot
            ' trigger a rebuild.
            AddHandler .SelectionChanged, AddressOf DRTeam_Changed
            .Margin = New System.Windows.Thickness(GetFontSize(5, False), 0, GetFontSize(5, False), 0)
            .IsEnabled = True
        End With

        'Add Other buttons
        glSeasonW.stkDraftRoster.Children.Add(AddButton("Close", "", 65, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 20, 1, False, False, False))

        'Set active window
        glSeasonW.cmbDraftYear.Visibility = Visibility.Collapsed
        ' Shows the roster setup grid and its selector strip, and hides the year picker, the left
        ' and top draft panels, and the draft grid.
        glSeasonW.g_Draft_Setup.Visibility = Visibility.Visible
        glSeasonW.g_Draft_Left.Visibility = Visibility.Collapsed
        glSeasonW.g_Draft_Top.Visibility = Visibility.Collapsed

        glSeasonW.dg_Draft.Visibility = Visibility.Collapsed
        glSeasonW.stkDraftRoster.Visibility = Visibility.Visible

    End Sub


    ''' <summary>
    ''' Maps the chosen item back to a team and redraws the whole roster. sender is read late-bound,
    ''' which needs Option Strict Off. Example: picking the third item (SelectedIndex 2) sets
    ''' glData.Team to glTeamSort(3).
    ''' </summary>
    Private Sub DRTeam_Changed(sender As Object, e As SelectionChangedEventArgs)
        e.Handled = True
        If mNoClick = True Then
        Else
            glData.Team = glTeamSort(sender.selectedindex + 1)
            DisplayDraftRoster()
        End If

    End Sub

    ''' <summary>
    ''' Undoes DisplayDraftRoster's layout: it empties both containers and hides the setup grid. The
    ''' draft grid is shown again only while the draft is not over.
    ''' </summary>
    Public Sub DraftRoster_Close(sender As Object, e As RoutedEventArgs)
        e.Handled = True

        glSeasonW.stkDraftRoster.Children.Clear()
        glSeasonW.g_Draft_Setup.Children.Clear()
        glSeasonW.cmbDraftYear.Visibility = Visibility.Visible
        glSeasonW.g_Draft_Setup.Visibility = Visibility.Collapsed
        glSeasonW.g_Draft_Left.Visibility = Visibility.Visible
        glSeasonW.g_Draft_Top.Visibility = Visibility.Visible
        If glDraft.Over = False Then
            glSeasonW.dg_Draft.Visibility = Visibility.Visible
        End If
    End Sub

    ''' <summary>
    ''' Fills grid columns 2 and 3 with scrolling stacks of tiles, one tile per fielding position J
    ''' = 2..9 plus a designated hitter tile. Each position tile lists every team batter with a
    ''' positive Def rating there, sorted by games started at that position, highest first.
    ''' </summary>
    Public Sub DisplayDraftFielding()

        '*** Fielding Position
        Dim strtext As String = ""

        Dim FviewLeft As New ScrollViewer
        Dim FviewRight As New ScrollViewer

        ' Set the ScrollBar.VerticalScrollBarVisibility attached property to 
        ' Auto to display the ScrollBar only when it is needed.
        FviewLeft.VerticalScrollBarVisibility = ScrollBarVisibility.Auto
        FviewRight.VerticalScrollBarVisibility = ScrollBarVisibility.Auto

        'Set the height of the scrollbox
        FviewLeft.Height = glSeasonW.ActualHeight * 0.9
        FviewRight.Height = glSeasonW.ActualHeight * 0.9

        Dim fpLeft As New StackPanel
        fpLeft.Margin = New Thickness(8)

        Grid.SetColumn(FviewLeft, 2)
        Grid.SetRowSpan(FviewLeft, 2)
        glSeasonW.g_Draft_Setup.Children.Add(FviewLeft)
        FviewLeft.Content = fpLeft

        Dim fpRight As New StackPanel
        fpRight.Margin = New Thickness(8)

        Grid.SetColumn(FviewRight, 3)
        Grid.SetRowSpan(FviewRight, 2)
        glSeasonW.g_Draft_Setup.Children.Add(FviewRight)
        FviewRight.Content = fpRight

        Dim mblnChange As Boolean = False
        Dim PlayerArr(), TGArr() As Integer
        Dim mintPC As Integer = 0
        Dim mintPos As Integer

        'Both sides of the roster
        For I = 1 To 1
            ' J indexes Fielding and RealF_S directly and picks the title through J-2, so J=2 is
            ' Catcher and J=9 is Right Field.
            For J = 2 To 9
                Dim sbL As New Border
                sbL.Background = New SolidColorBrush(Colors.Black)
                sbL.BorderBrush = New SolidColorBrush(Colors.Black)
                sbL.BorderThickness = New Thickness(GetThickness(3))
                sbL.Background.Opacity = 0.1
                sbL.Padding = New Thickness(GetThickness(3))
                sbL.Margin = New Thickness(GetThickness(10))
                Dim gL As New Grid

                ' Catcher and the three outfield spots go to the right column; 1st Base through
                ' Shortstop go to the left one.
                If J = 2 OrElse (J >= 7 AndAlso J <= 9) Then
                    'Add the border to the stack for the tile
                    fpRight.Children.Add(sbL)
                Else
                    fpLeft.Children.Add(sbL)
                End If

                'Add the grid for each tile
                sbL.Child = gL
                'Sets the actual grid for the grid with the following parameters
                SetGrid(gL, 1, 4, glSeasonW.ActualHeight / 40, "3111")

                ' Both arrays restart for each position. Slot 0 is unused and entries 1..mintPC
                ' pair a roster index with its sort key.
                ReDim PlayerArr(0)
                ReDim TGArr(0)
                mintPC = 0

                'List for each position

                For K = 1 To glBattersDB.Count - 1
                    With glBattersDB(K)
                        If .Team = glData.Team Then
                            ' A positive Def rating is the only test for listing a player at a
                            ' position; games played there do not matter.
                            If .Fielding(J).Def > 0 Then
                                mintPC = mintPC + 1
                                ReDim Preserve PlayerArr(mintPC)
                                ReDim Preserve TGArr(mintPC)
                                PlayerArr(mintPC) = K
                                ' The sort key is games started at this position, the same value
                                ' shown under GS.
                                TGArr(mintPC) = .Stats.RealF_S(11, J)
                            End If
                        End If
                    End With
                Next

                ' Descending bubble sort that repeats passes until one pass makes no swap. With 0
                ' or 1 entries the inner loop never runs and it exits at once. Equal keys are
                ' never swapped, so ties keep roster order. Example: keys 5,12,8 become 12,5,8
                ' then 12,8,5; the second pass swaps nothing.
                Do
                    mblnChange = True
                    For K = 1 To mintPC - 1
                        If TGArr(K) < TGArr(K + 1) Then
                            Dim l As Integer = TGArr(K)
                            TGArr(K) = TGArr(K + 1)
                            TGArr(K + 1) = l
                            l = PlayerArr(K)
                            PlayerArr(K) = PlayerArr(K + 1)
                            PlayerArr(K + 1) = l
                            mblnChange = False
                        End If
                    Next
                Loop Until mblnChange = True

                Dim strPos() As String
                strPos = Split("Catcher*1st Base*2nd Base*3rd Base*Shortstop*Left Field*Center Field*Right Field", "*")

                ' Row 0 is the header: position title, then G, GS and FLD in columns 1–3.
                AddGridTB(gL, strPos(J - 2), Brushes.Black, 0, 0, "LB", 12, 1, 1, "", "")
                AddGridTB(gL, "G", Brushes.Black, 0, 1, "CB", 12, 1, 1, "", "")
                AddGridTB(gL, "GS", Brushes.Black, 0, 2, "CB", 12, 1, 1, "", "")
                AddGridTB(gL, "FLD", Brushes.Black, 0, 3, "CB", 12, 1, 1, "", "")

                ' Each player adds a row, and RowDefinitions.Count - 1 always addresses that new
                ' row.
                For K = 1 To mintPC
                    With glBattersDB(PlayerArr(K))
                        strtext = Format(.Year, "") & " " & .cName & " " & .sName
                        AddGridRow(gL, glSeasonW.ActualHeight / 40)
                        AddGridTB(gL, strtext, Brushes.Black, gL.RowDefinitions.Count - 1, 0, "L", 12, 1, 1, "", "")

                        'FLD - Fielding stat * arm
                        strtext = Format(.Fielding(J).Def, "")
                        ' Arm is shown only for catcher and outfielders, and a negative Arm prints
                        ' as "(0*)". Example: Def 3, Arm 2, FError 10 gives "3 (2) 10"; an
                        ' infielder with Def 4, FError 12 gives "4 - 12".
                        If J = 2 OrElse (J >= 7 AndAlso J <= 9) Then
                            If .Fielding(J).Arm < 0 Then
                                strtext = strtext & " (0*) "
                            Else
                                strtext = strtext & " (" & Format(.Fielding(J).Arm, "") & ") "
                            End If
                        Else
                            strtext = strtext & " - "
                        End If
                        strtext = strtext & Format(.Fielding(J).FError, "")
                        AddGridTB(gL, strtext, Brushes.Black, gL.RowDefinitions.Count - 1, 3, "C", 12, 1, 1, "", "")
                        ' Column 1 comes from RealF_S(1, J) and column 2 from RealF_S(11, J), the
                        ' sort key.
                        strtext = Format(.Stats.RealF_S(1, J), "")
                        AddGridTB(gL, strtext, Brushes.Black, gL.RowDefinitions.Count - 1, 1, "C", 12, 1, 1, "", "")
                        strtext = Format(.Stats.RealF_S(11, J), "")
                        AddGridTB(gL, strtext, Brushes.Black, gL.RowDefinitions.Count - 1, 2, "C", 12, 1, 1, "", "")
                    End With
                Next
            Next

            'Designated hitter
            'Name
            'Games Started
            'Plate appearances

            Dim sbDH As New Border
            ' The designated hitter tile is appended to the right column after the outfield tiles,
            ' with the same styling.
            sbDH.Background = New SolidColorBrush(Colors.Black)
            sbDH.BorderBrush = New SolidColorBrush(Colors.Black)
            sbDH.BorderThickness = New Thickness(GetThickness(3))
            sbDH.Background.Opacity = 0.1
            sbDH.Padding = New Thickness(GetThickness(3))
            sbDH.Margin = New Thickness(GetThickness(10))
            Dim gDH As New Grid

            'Add the border to the stack for the tile
            fpRight.Children.Add(sbDH)
            'Add the grid for each tile
            sbDH.Child = gDH
            'Sets the actual grid for the grid with the following parameters
            SetGrid(gDH, 1, 4, glSeasonW.ActualHeight / 40, "3111")

            ReDim PlayerArr(0)
            ReDim TGArr(0)
            mintPC = 0
            'List for each position
            'Will display the info of the DH as well
            For K = 1 To glBattersDB.Count - 1
                With glBattersDB(K)
                    If .Team = glData.Team Then
                        ' Players with DraftRole 10 or 110 are listed, keyed by Real_S(18), which
                        ' is also shown as PA.
                        If .DraftRole = 10 Or .DraftRole = 110 Then
                            mintPC = mintPC + 1
                            ReDim Preserve PlayerArr(mintPC)
                            ReDim Preserve TGArr(mintPC)
                            PlayerArr(mintPC) = K
                            TGArr(mintPC) = .Stats.Real_S(18)
                        End If
                    End If
                End With
            Next

            ' Same descending bubble sort as the position tiles.
            Do
                mblnChange = True
                For K = 1 To mintPC - 1
                    If TGArr(K) < TGArr(K + 1) Then
                        Dim l As Integer = TGArr(K)
                        TGArr(K) = TGArr(K + 1)
                        TGArr(K + 1) = l
                        l = PlayerArr(K)
                        PlayerArr(K) = PlayerArr(K + 1)
                        PlayerArr(K + 1) = l
                        mblnChange = False
                    End If
                Next
            Loop Until mblnChange = True

            ' Only three header cells are filled, so the fourth column of this tile stays empty.
            AddGridTB(gDH, "Designated Hitter", Brushes.Black, 0, 0, "LB", 12, 1, 1, "", "")
            AddGridTB(gDH, "GS", Brushes.Black, 0, 1, "CB", 12, 1, 1, "", "")
            AddGridTB(gDH, "PA", Brushes.Black, 0, 2, "CB", 12, 1, 1, "", "")

            For K = 1 To mintPC
                With glBattersDB(PlayerArr(K))
                    strtext = Format(.Year, "") & " " & .cName & " " & .sName
                    AddGridRow(gDH, glSeasonW.ActualHeight / 40)
                    AddGridTB(gDH, strtext, Brushes.Black, gDH.RowDefinitions.Count - 1, 0, "L", 12, 1, 1, "", "")

                    'GS
                    strtext = Format(.Stats.LineupG(10, 0), "")
                    ' Column 1 holds LineupG(10, 0), labelled GS.
                    AddGridTB(gDH, strtext, Brushes.Black, gDH.RowDefinitions.Count - 1, 1, "C", 12, 1, 1, "", "")
                    'PA
                    strtext = Format(.Stats.Real_S(18), "")
                    AddGridTB(gDH, strtext, Brushes.Black, gDH.RowDefinitions.Count - 1, 2, "C", 12, 1, 1, "", "")
                End With
            Next
        Next

    End Sub

    ''' <summary>
    ''' Appends a scroll viewer at 60% of the window height to StkOld, with five tiles: starters,
    ''' long relief, middle relief, setup and closers. The role tests overlap, so one pitcher can
    ''' appear in several tiles. For example, a closer whose ReliefBonus is 5 or 6 meets both the
    ''' middle relief test and the closer test. A starter that also has relief innings can be listed
    ''' as a reliever too.
    ''' </summary>
    Public Sub DisplayDraftPitching(StkOld As StackPanel)
        '*** Pitching

        Dim ArrP() As Integer
        Dim ArrIP() As Integer

        Dim strtext As String = ""

        Dim Pview As New ScrollViewer
        ' Set the ScrollBar.VerticalScrollBarVisibility attached property to 
        ' Auto to display the ScrollBar only when it is needed.
        Pview.VerticalScrollBarVisibility = ScrollBarVisibility.Auto

        'Set the height of the scrollbox
        Pview.Height = glSeasonW.ActualHeight * 0.6

        Dim fp As New StackPanel
        fp.Margin = New Thickness(8)
        StkOld.Children.Add(Pview)

        Pview.Content = fp

        'Pitchers by category, SP,LR,MR,SU,CL
        For I = 1 To 1
            For J = 1 To 5
                Dim sb As New Border
                sb.Background = New SolidColorBrush(Colors.Black)
                sb.BorderBrush = New SolidColorBrush(Colors.Black)
                sb.BorderThickness = New Thickness(GetThickness(3))
                sb.Background.Opacity = 0.1
                sb.Padding = New Thickness(GetThickness(3))
                sb.Margin = New Thickness(GetThickness(10))
                Dim g As New Grid

                'Add the border to the stack for the tile
                fp.Children.Add(sb)
                'Add the grid for each tile
                sb.Child = g
                'Sets the actual grid for the grid with the following parameters
                SetGrid(g, 1, 11, glSeasonW.ActualHeight / 40, "16112222222")

                ' c restarts at 0 for each tile. The arrays are not cleared, but ReDim Preserve
                ' resizes them to c and every slot 1..c is rewritten, so entries from the previous
                ' tile are never read.
                Dim c As Integer = 0
                For K = 1 To glPitchersDB.Count - 1
                    With glPitchersDB(K)
                        If .Team = glData.Team Then
                            'Needs to be called for each pitcher
                            Dim IP As Integer = GetRelIP(.Stats.Real_S(4), .Start, .Stats.Real_S(8))
                            Select Case J
                                Case 1
                                    ' Any pitcher with Real_S(4) above zero counts as a starter,
                                    ' keyed by Real_S(4) * Start. This product is what the IP
                                    ' column later shows for starters.
                                    If .Stats.Real_S(4) > 0 Then
                                        c = c + 1
                                        ReDim Preserve ArrP(c)
                                        ReDim Preserve ArrIP(c)
                                        ArrP(c) = K
                                        ArrIP(c) = .Stats.Real_S(4) * .Start
                                    End If
                                Case 2
                                    ' Long relief takes Relief > 0 with ReliefBonus 0–4, middle
                                    ' relief takes ReliefBonus 5–6, setup takes ReliefBonus of 7
                                    ' or more for non-closers, and the closer tile takes any
                                    ' Closer. All four are keyed by relief innings.
                                    If .Relief > 0 And .ReliefBonus < 5 And IP > 0 Then
                                        c = c + 1
                                        ReDim Preserve ArrP(c)
                                        ReDim Preserve ArrIP(c)
                                        ArrP(c) = K
                                        ArrIP(c) = IP
                                    End If
                                Case 3
                                    If .ReliefBonus > 4 And .ReliefBonus < 7 And IP > 0 Then
                                        c = c + 1
                                        ReDim Preserve ArrP(c)
                                        ReDim Preserve ArrIP(c)
                                        ArrP(c) = K
                                        ArrIP(c) = IP
                                    End If
                                Case 4
                                    If .ReliefBonus > 6 And .Closer = False And IP > 0 Then
                                        c = c + 1
                                        ReDim Preserve ArrP(c)
                                        ReDim Preserve ArrIP(c)
                                        ArrP(c) = K
                                        ArrIP(c) = IP
                                    End If
                                Case 5
                                    If .Closer = True And IP > 0 Then
                                        c = c + 1
                                        ReDim Preserve ArrP(c)
                                        ReDim Preserve ArrIP(c)
                                        ArrP(c) = K
                                        ArrIP(c) = IP
                                    End If
                            End Select
                        End If
                    End With
                Next

                Dim icnt As Integer
                Dim blnChange As Boolean = False
                ' Descending bubble sort on ArrIP, with ArrP swapped in step; it stops after a
                ' pass with no swaps.
                Do
                    blnChange = True
                    For icnt = 1 To c - 1
                        If ArrIP(icnt) < ArrIP(icnt + 1) Then
                            Dim j1 As Integer = ArrIP(icnt)
                            ArrIP(icnt) = ArrIP(icnt + 1)
                            ArrIP(icnt + 1) = j1
                            j1 = ArrP(icnt)
                            ArrP(icnt) = ArrP(icnt + 1)
                            ArrP(icnt + 1) = j1
                            blnChange = False
                        End If
                    Next
                Loop Until blnChange = True = True

                Dim arg() As String
                ' The tile title is picked with J-1 from this five-name list.
                arg = Split("Starters*Long Relief*Middle Relief*Setup Men*Closers", "*")

                AddGridTB(g, arg(J - 1), Brushes.Black, 0, 1, "LB", 12, 1, 1, "", "")
                ' Column 4's header reads GS for starters and GR for every relief tile.
                If J = 1 Then
                    AddGridTB(g, "GS", Brushes.Black, 0, 4, "CB", 12, 1, 1, "", "")
                Else
                    AddGridTB(g, "GR", Brushes.Black, 0, 4, "CB", 12, 1, 1, "", "")
                End If
                AddGridTB(g, "ERA", Brushes.Black, 0, 5, "CB", 12, 1, 1, "", "")
                AddGridTB(g, "WHIP", Brushes.Black, 0, 6, "CB", 12, 1, 1, "", "")
                AddGridTB(g, "W", Brushes.Black, 0, 7, "CB", 12, 1, 1, "", "")
                AddGridTB(g, "L", Brushes.Black, 0, 8, "CB", 12, 1, 1, "", "")
                AddGridTB(g, "Sv", Brushes.Black, 0, 9, "CB", 12, 1, 1, "", "")
                AddGridTB(g, "IP", Brushes.Black, 0, 10, "CB", 12, 1, 1, "", "")

                For K = 1 To c
                    With glPitchersDB(ArrP(K))
                        AddGridRow(g, glSeasonW.ActualHeight / 40)

                        'Column 0 throws
                        strtext = "L"
                        ' Defaults to "L"; Throws = 1 gives "R", and Switch = True overrides both
                        ' with "B".
                        If .Throws = 1 Then strtext = "R"
                        If .Switch = True Then strtext = "B"
                        AddGridTB(g, strtext, Brushes.Black, g.RowDefinitions.Count - 1, 0, "C", 12, 1, 1, "", "")

                        strtext = Format(.Year, "") & " " & .cName & " " & .sName
                        AddGridTB(g, strtext, Brushes.Black, g.RowDefinitions.Count - 1, 1, "L", 12, 1, 1, "", "")

                        'Column 2 G - starts/relief
                        If J = 1 Then
                            ' Starters show "S" plus Start and, in column 3, StartBonus when it is
                            ' positive. Relievers show "R" plus Relief and ReliefBonus when it is
                            ' positive.
                            strtext = "S" & Format(.Start, "")
                            AddGridTB(g, strtext, Brushes.Black, g.RowDefinitions.Count - 1, 2, "R", 12, 1, 1, "", "")
                            'Column 3 starting pitcher S bonus
                            If .StartBonus > 0 Then
                                strtext = Format(.StartBonus, "")
                                AddGridTB(g, " " & strtext, Brushes.Black, g.RowDefinitions.Count - 1, 3, "LP", 12, 1, 1, "", "")
                            End If
                        Else
                            strtext = "R" & Format(.Relief, "")
                            AddGridTB(g, strtext, Brushes.Black, g.RowDefinitions.Count - 1, 2, "R", 12, 1, 1, "", "")
                            If .ReliefBonus > 0 Then
                                strtext = Format(.ReliefBonus, "")
                                AddGridTB(g, " " & strtext, Brushes.Black, g.RowDefinitions.Count - 1, 3, "LP", 12, 1, 1, "", "")
                            End If
                        End If

                        '   ERA, WHIP, W,L, Sv, IP
                        'Column GS - starts/relief
                        strtext = Format(.Stats.Real_S(4), "")
                        ' Column 4 is Real_S(4) for starters and Real_S(26) for the relief tiles.
                        If J > 1 Then strtext = Format(.Stats.Real_S(26), "")
                        AddGridTB(g, strtext, Brushes.Black, g.RowDefinitions.Count - 1, 4, "C", 12, 1, 1, "", "")
                        ' Columns 5–9 come from Real_S(24), (25), (1), (2) and (7). Column 10
                        ' prints the sort key, not a separately read stat.
                        strtext = Format(.Stats.Real_S(24), "##0.00")
                        AddGridTB(g, strtext, Brushes.Black, g.RowDefinitions.Count - 1, 5, "C", 12, 1, 1, "", "")
                        strtext = Format(.Stats.Real_S(25), "##0.00")
                        AddGridTB(g, strtext, Brushes.Black, g.RowDefinitions.Count - 1, 6, "C", 12, 1, 1, "", "")
                        strtext = Format(.Stats.Real_S(1), "")
                        AddGridTB(g, strtext, Brushes.Black, g.RowDefinitions.Count - 1, 7, "C", 12, 1, 1, "", "")
                        strtext = Format(.Stats.Real_S(2), "")
                        AddGridTB(g, strtext, Brushes.Black, g.RowDefinitions.Count - 1, 8, "C", 12, 1, 1, "", "")
                        strtext = Format(.Stats.Real_S(7), "")
                        AddGridTB(g, strtext, Brushes.Black, g.RowDefinitions.Count - 1, 9, "C", 12, 1, 1, "", "")
                        strtext = Format(ArrIP(K), "")
                        AddGridTB(g, strtext, Brushes.Black, g.RowDefinitions.Count - 1, 10, "C", 12, 1, 1, "", "")
                    End With
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Returns Inn / 3 minus Starts * Start, floored at zero. The Single difference is rounded when
    ''' stored in the Integer. Example: Starts 10, Start 6, Inn 200 gives 66.67 - 60 = 6.67, which
    ''' becomes 7. Starts 30, Start 7, Inn 540 gives 180 - 210, which is clamped to 0.
    ''' </summary>
    Public Function GetRelIP(Starts As Integer, Start As Integer, Inn As Single) As Integer

        Dim [Out], starthalf As Integer

        starthalf = (Starts * Start)
        [Out] = (Inn / 3) - starthalf
        If [Out] < 0 Then [Out] = 0
        Return [Out]

    End Function

    ''' <summary>
    ''' Builds the lineup card in columns 0–1. Row 0 holds the headings, rows 1–8 hold one starter
    ''' per fielding position (row J-1), and row 9 holds the DH when the team uses one. The last two
    ''' rows hold a team usage summary. It ends by calling DisplayDraftPitching, which hangs the
    ''' pitching tiles under the card in the same stack panel.
    ''' </summary>
    Public Sub DisplayDraftLineup()

        '*** Lineup
        'Position, Fielding, Name, GS, BA, OBP, SLG, OPS, TG

        Dim stkNew As New StackPanel
        stkNew.Margin = New Thickness(8)

        glSeasonW.g_Draft_Setup.Children.Add(stkNew)

        Dim b1 As New Border
        b1.Background = New SolidColorBrush(Colors.Black)
        b1.BorderBrush = New SolidColorBrush(Colors.Black)
        b1.BorderThickness = New Thickness(GetThickness(3))
        b1.Background.Opacity = 0.1

        Dim g As New Grid
        Grid.SetRowSpan(stkNew, 2)
        Grid.SetColumnSpan(stkNew, 2)
        stkNew.Children.Add(b1)

        b1.Child = g

        ' With 12 rows the summary sits in rows 10–11. A DH team gets 13 rows, which moves the
        ' summary to rows 11–12 below the DH row.
        Dim mintRows As Integer = 12
        If isDHTeam(glData.Team) = True Then mintRows = 13

        SetGrid(g, mintRows, 9, glSeasonW.ActualHeight / 40, "1241111111")

        'Sets the width of the lineup grid
        g.Width = (glSeasonW.ActualWidth / 2) * 0.95


        Dim strtext As String = ""

        ' intTP(J) totals games started at position J across every qualifying player, not just the
        ' one shown. Slot 10 holds the DH total.
        Dim intTP(10) As Integer

        'Headings
        Dim arg() As String
        ' The Player column (index 2) gets the "LB" style; every other heading gets "CB".
        arg = Split("POS*FLD*Player*GS*BA*OBP*SLG*OPS*TG", "*")
        For I = 0 To UBound(arg)
            If I = 2 Then
                AddGridTB(g, arg(I), Brushes.Black, 0, I, "LB", 12, 1, 1, "", "")
            Else
                AddGridTB(g, arg(I), Brushes.Black, 0, I, "CB", 12, 1, 1, "", "")
            End If
        Next

        ' The position label comes from two-character slices of the code string, then is trimmed:
        ' J=2 reads "C " and becomes "C", and J=9 reads characters 15–16, "RF".
        For J = 2 To 9

            'Find the fielder row for each position

            Dim intPlayer As Integer = 0
            Dim intTG As Integer = 0

            'Determine the player who has the highest games for this position
            For k = 1 To glBattersDB.Count - 1
                Dim p1 As c_BattersDB = glBattersDB(k)
                If p1.Team = glData.Team Then
                    ' DraftRole 110 players are left out of both the pick and the TG total here.
                    ' The pick is the strictly highest RealF_S(11, J), so ties keep the earlier
                    ' roster entry. If nobody has more than 0, intPlayer stays 0 and the row shows
                    ' only its label.
                    If p1.Fielding(J).Def > 0 And p1.DraftRole <> 110 Then
                        intTP(J) = intTP(J) + p1.Stats.RealF_S(11, J)
                        If p1.Stats.RealF_S(11, J) > intTG Then
                            intTG = p1.Stats.RealF_S(11, J)
                            intPlayer = k
                        End If
                    End If
                End If

                p1 = Nothing
            Next

            'Position
            AddGridTB(g, Trim(Mid("C 1B2B3BSSLFCFRF", 1 + ((J - 2) * 2), 2)), Brushes.Black, J - 1, 0, "CB", 12, 1, 1, "", "")
            If intPlayer > 0 Then
                With glBattersDB(intPlayer)
                    'FLD - Fielding stat * arm
                    strtext = Format(.Fielding(J).Def, "")
                    ' FLD text is built the same way as in the fielding tiles.
                    If J = 2 OrElse (J >= 7 AndAlso J <= 9) Then
                        If .Fielding(J).Arm < 0 Then
                            strtext = strtext & " (0*) "
                        Else
                            strtext = strtext & " (" & Format(.Fielding(J).Arm, "") & ") "
                        End If
                    Else
                        strtext = strtext & " - "
                    End If
                    strtext = strtext & Format(.Fielding(J).FError, "")
                    AddGridTB(g, strtext, Brushes.Black, J - 1, 1, "C", 12, 1, 1, "", "")

                    'Name
                    strtext = Format(.Year, "") & " " & .cName & " " & .sName
                    AddGridTB(g, strtext, Brushes.Black, J - 1, 2, "L", 12, 1, 1, "", "")
                    'GS
                    strtext = Format(.Stats.RealF_S(11, J), "")
                    AddGridTB(g, strtext, Brushes.Black, J - 1, 3, "C", 12, 1, 1, "", "")
                    'BA
                    strtext = Format(.Stats.Real_S(19), "###0.000")
                    AddGridTB(g, strtext, Brushes.Black, J - 1, 4, "C", 12, 1, 1, "", "")
                    ' Columns 4–7 show Real_S(19), (20), (21) and (25), each with three decimals.
                    strtext = Format(.Stats.Real_S(20), "###0.000")
                    AddGridTB(g, strtext, Brushes.Black, J - 1, 5, "C", 12, 1, 1, "", "")
                    strtext = Format(.Stats.Real_S(21), "###0.000")
                    AddGridTB(g, strtext, Brushes.Black, J - 1, 6, "C", 12, 1, 1, "", "")
                    'Ops
                    strtext = Format(.Stats.Real_S(25), "###0.000")
                    AddGridTB(g, strtext, Brushes.Black, J - 1, 7, "C", 12, 1, 1, "", "")

                    'TG - Total games started at the position
                    strtext = Format(intTP(J), "")
                    ' TG is the position's team total from intTP(J).
                    AddGridTB(g, strtext, Brushes.Black, J - 1, 8, "C", 12, 1, 1, "", "")

                End With
            End If
        Next

        'DH
        'Name
        'Games Started

        'Display row for the DH if Team Rule
        If isDHTeam(glData.Team) = True Then
            ' A DraftRole 10 player's score is Real_S(18) scaled by LineupG(10, 0) / LineupG(0,
            ' 0). Example: 600, 40 and 150 give 600 * 40 / 150 = 160. The highest score wins.
            ' DraftRole 110 players add their full Real_S(18) to the total but are not candidates
            ' in this pass.
            Dim intPlayer As Integer = 0
            Dim intTG As Integer = 0

            'Determine the player who has the highest games for this position
            For k = 1 To glBattersDB.Count - 1
                With glBattersDB(k)
                    If .Team = glData.Team Then
                        If .DraftRole = 10 Then
                            intTP(10) += .Stats.Real_S(18) * (.Stats.LineupG(10, 0) / .Stats.LineupG(0, 0))
                            If .Stats.Real_S(18) * (.Stats.LineupG(10, 0) / .Stats.LineupG(0, 0)) > intTG Then
                                intTG = .Stats.Real_S(18) * (.Stats.LineupG(10, 0) / .Stats.LineupG(0, 0))
                                intPlayer = k
                            End If
                        End If
                        If .DraftRole = 110 Then
                            intTP(10) += .Stats.Real_S(18)
                        End If
                    End If
                End With
            Next

            ' intTG is still 0 here, so the DraftRole 110 player with the highest Real_S(18) is
            ' taken.
            If intPlayer = 0 Then
                'If no regular starter then select the first pinch hitter
                For k = 1 To glBattersDB.Count - 1
                    With glBattersDB(k)
                        If .Team = glData.Team Then
                            If .DraftRole = 110 Then
                                If .Stats.Real_S(18) > intTG Then
                                    intTG = .Stats.Real_S(18)
                                    intPlayer = k
                                End If
                            End If
                        End If
                    End With
                Next
            End If

            'Position
            AddGridTB(g, "DH", Brushes.Black, 9, 0, "CB", 12, 1, 1, "", "")
            ' The DH row leaves the FLD column blank; it fills the name, GS and batting columns.
            If intPlayer > 0 Then
                With glBattersDB(intPlayer)
                    strtext = "-"

                    'Name
                    strtext = Format(.Year, "") & " " & .cName & " " & .sName
                    AddGridTB(g, strtext, Brushes.Black, 9, 2, "L", 12, 1, 1, "", "")
                    'GS
                    strtext = Format(.Stats.LineupG(10, 0), "")
                    AddGridTB(g, strtext, Brushes.Black, 9, 3, "C", 12, 1, 1, "", "")
                    'BA
                    strtext = Format(.Stats.Real_S(19), "###0.000")
                    AddGridTB(g, strtext, Brushes.Black, 9, 4, "C", 12, 1, 1, "", "")
                    strtext = Format(.Stats.Real_S(20), "###0.000")
                    AddGridTB(g, strtext, Brushes.Black, 9, 5, "C", 12, 1, 1, "", "")
                    strtext = Format(.Stats.Real_S(21), "###0.000")
                    AddGridTB(g, strtext, Brushes.Black, 9, 6, "C", 12, 1, 1, "", "")
                    'Ops
                    strtext = Format(.Stats.Real_S(25), "###0.000")
                    AddGridTB(g, strtext, Brushes.Black, 9, 7, "C", 12, 1, 1, "", "")

                    'TG
                    strtext = Format(intTP(10) / 4.1, "###0")
                    ' TG here is the DH total divided by 4.1 and printed without decimals.
                    ' Example: 820 gives 200.
                    AddGridTB(g, strtext, Brushes.Black, 9, 8, "C", 12, 1, 1, "", "")
                End With
            End If

        End If

        ' The summary grid has two rows and nine equal columns, each a tenth of half the window
        ' width. It is placed over the lineup grid's last two rows and spans all its columns; a
        ' span of 99 is clamped to the columns that exist.
        Dim grdTeam As New Grid

        SetGrid(grdTeam, 2, 9, glSeasonW.ActualHeight / 40, "111111111")
        For k = 0 To 8
            grdTeam.ColumnDefinitions(k).Width = New System.Windows.GridLength((glSeasonW.ActualWidth / 2) / 10)
        Next
        Grid.SetRow(grdTeam, g.RowDefinitions.Count - 2)
        Grid.SetRowSpan(grdTeam, 2)
        Grid.SetColumnSpan(grdTeam, 99)
        g.Children.Add(grdTeam)
        grdTeam.HorizontalAlignment = Windows.HorizontalAlignment.Center

        'PA, GS, ST, LR, MR, SU, CL, T

        Dim sngArr(9) As Single

        ' Slot 8 counts the team's batters and slot 0 totals their Real_S(18).
        For I = 1 To glBattersDB.Count - 1
            With glBattersDB(I)
                If .Team = glData.Team Then
                    sngArr(8) += 1
                    sngArr(0) += .Stats.Real_S(18)
                End If
            End With
        Next


        Dim ip As Single
        ' Slot 9 counts pitchers with Real_S(8) / 3 above 10, and slot 1 totals Real_S(4). Relief
        ' innings are zeroed when Real_S(26) is 0, and otherwise added to slot fGetPitcherRole(i)
        ' + 1. The remainder, Real_S(8) / 3 minus the relief innings, goes to slot 2.
        For i = 1 To glPitchersDB.Count - 1
            With glPitchersDB(i)
                If .Team = glData.Team Then
                    If (.Stats.Real_S(8) / 3) > 10 Then sngArr(9) += 1
                    sngArr(1) += .Stats.Real_S(4)

                    ip = GetRelIP(.Stats.Real_S(4), .Start, .Stats.Real_S(8))
                    If .Stats.Real_S(26) = 0 Then ip = 0
                    If ip > 0 And .Stats.Real_S(26) > 0 Then
                        sngArr(fGetPitcherRole(i) + 1) += ip
                    End If
                    sngArr(2) += ((.Stats.Real_S(8) / 3) - ip)

                End If
            End With
        Next

        ' Slots 0 and 2–6 are divided by glDraft.AI_Games, while slot 1 stays a raw total. Slot 7
        ' becomes the sum of slots 2–6 after division. Example: slot 2 at 810 over 162 games
        ' becomes 5.0.
        For I = 0 To 6
            If I <> 1 Then sngArr(I) = sngArr(I) / glDraft.AI_Games
            If I > 1 Then sngArr(7) = sngArr(7) + sngArr(I)
        Next

        ' Labels are two-character slices, trimmed, placed in columns 1–8; "T " becomes "T". Slot
        ' 1 prints as a whole number and the rest print with one decimal.
        For I = 0 To 7
            AddGridTB(grdTeam, Trim(Mid("PAGSSTLRMRSUCLT ", 1 + (I * 2), 2)), Brushes.Black, 0, I + 1, "CB", 12, 1, 1, "", "")
            If I = 1 Then
                AddGridTB(grdTeam, Format(sngArr(I), "###0"), Brushes.Black, 1, I + 1, "CI", 12, 1, 1, "", "")
            Else
                AddGridTB(grdTeam, Format(sngArr(I), "###0.0"), Brushes.Black, 1, I + 1, "CI", 12, 1, 1, "", "")
            End If
        Next

        ' Column 0 prints the batter count minus the pitcher count from slot 9, then "/" and that
        ' pitcher count. Example: 25 batters and 11 pitchers give "14/11".
        AddGridTB(grdTeam, Format(sngArr(8) - sngArr(9), "") & "/" & Format(sngArr(9), ""), Brushes.Black, 1, 0, "CI", 12, 1, 1, "", "")

        ' The pitching tiles go into the same stack panel, directly below the lineup border.
        DisplayDraftPitching(stkNew)

    End Sub
End Module
