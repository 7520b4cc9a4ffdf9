' Builds a team fielding-profile screen in two WPF grids of the season window: a two-row header
' and a body with one row per eligible fielder on glData.Team. ShowTeamInfieldProfile resets the
' sort to the name column and draws the header. It then collects the fielders into mFielders,
' sorts them and draws the rows. Sorting never reorders mFielders; it fills mFieldSort with a
' permutation of its indexes, and DisplayTeamInfieldProfile follows that permutation. Clicking a
' header caption calls InfieldProfile_Sort, which re-sorts and redraws the body from the same
' fielder list.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Display_Team_Profile_Infield

    ''' <summary>
    ''' Batter indexes into glBattersDB for the listed fielders, starting at index 1. Index 0 is
    ''' left unused, so UBound equals the fielder count.
    ''' </summary>
    Private mFielders As Integer()
    ''' <summary>
    ''' Display order: entry n holds the mFielders index of the fielder shown on row n, also
    ''' starting at 1.
    ''' </summary>
    Private mFieldSort As Integer()
    ''' <summary>
    ''' Column number of the current sort: 0 sorts by name, and 1 to 19 sort by the statistic in
    ''' that column's position group.
    ''' </summary>
    Private mSort As Integer = 0


#Region "Team Infield Profile Selection Screen"
    Sub ShowTeamInfieldProfile()
        ' Every fresh open starts sorted by name.
        mSort = 0
        SetInfieldProfileSelectionHeader()
        ' The header is drawn first; SetInfieldProfileSelection then builds the fielder list,
        ' sorts it and draws the rows.
        SetInfieldProfileSelection()
    End Sub

    Sub SetInfieldProfileSelection()
        Dim Counter As Integer
        Dim Counter2 As Integer

        ' Resets the list to just the unused slot 0, so a team with no eligible fielders leaves
        ' UBound at 0 and no rows are drawn.
        ReDim mFielders(0)

        ' Batter 0 is skipped, and only batters on the current team are considered.
        For Counter = 1 To glBattersDB.Count - 1
            If glBattersDB(Counter).Team = glData.Team Then
                For Counter2 = 1 To 9
                    Dim mProceed As Boolean = False
                    ' Profile 3 accepts positions 3 to 6. Any other profile accepts position 2 or
                    ' 7 to 9, which is the case the inverted test below falls through to.
                    If glData.TeamProfile = 3 Then
                        If Counter2 > 2 And Counter2 < 7 Then mProceed = True
                    Else
                        If Not Counter2 = 2 AndAlso (Counter2 < 7 OrElse Counter2 > 9) Then
                            'Do nothing
                        Else
                            mProceed = True
                        End If
                    End If

                    ' A batter is added once, on the first qualifying position with a positive Def
                    ' rating; Exit For stops the position loop so a multi-position player is not
                    ' listed twice.
                    If glBattersDB(Counter).Fielding(Counter2).Def > 0 And mProceed Then
                        ReDim Preserve mFielders(UBound(mFielders) + 1)
                        mFielders(UBound(mFielders)) = Counter
                        Exit For
                    End If
                Next
            End If
        Next

        ' Sorting must come before display, because DisplayTeamInfieldProfile reads rows through
        ' mFieldSort.
        SortTeamInfieldProfile()
        DisplayTeamInfieldProfile()
    End Sub

    Sub DisplayTeamInfieldProfile()
        Dim mTag As String = ""
        Dim PosText As String = ""

        'Creating Lineup Selection Grid
        With glSeasonW.g_Team_Lineup_Selection
            Dim ColCounter As Integer
            Dim RowCounter As Integer
            Dim TempColDef As ColumnDefinition

            .Background = New SolidColorBrush(Colors.White)
            .Background.Opacity = 0.3

            ' Clearing the children and definitions lets this run again after a re-sort without
            ' stacking old rows.
            .Children.Clear()
            .ColumnDefinitions.Clear()
            .RowDefinitions.Clear()
            ' Twenty columns mirror the header: column 0 holds the name, followed by four groups
            ' of five (innings, Def, Sub, B/O and a spacer) that start at columns 1, 6, 11 and 16.
            For ColCounter = 0 To 19
                TempColDef = New ColumnDefinition

                If ColCounter = 0 Then
                    TempColDef.Width = New GridLength(glSeasonW.ActualWidth / 8)
                Else
                    TempColDef.Width = New GridLength(glSeasonW.ActualWidth / 30)
                End If

                'column for  fielder name, row for  1B,2B... where every other has a background
                .ColumnDefinitions.Add(TempColDef)

            Next

            ' Rows 1 to UBound(mFielders) map one to one onto grid rows, so zero fielders draws
            ' nothing.
            For RowCounter = 1 To UBound(mFielders)

                Dim TempBorder As New Border
                Dim TempColor As Brush = Brushes.Black

                ' Odd rows get a faint dark stripe; the border is added before the text so it sits
                ' underneath.
                If RowCounter Mod 2 = 1 Then
                    TempBorder.Background = New SolidColorBrush(Colors.Black)
                    TempBorder.Background.Opacity = 0.1
                End If
                ' Row n shows the fielder at mFieldSort(n), not mFielders(n), so the sort order is
                ' honoured without moving batter indexes.
                Dim mFielder = mFielders(mFieldSort(RowCounter))
                'Add To Grid
                .RowDefinitions.Add(New RowDefinition)
                .RowDefinitions(.RowDefinitions.Count - 1).Height = New GridLength(glSeasonW.ActualHeight / 40)

                Grid.SetColumnSpan(TempBorder, 24)
                Grid.SetRow(TempBorder, .RowDefinitions.Count - 1)
                .Children.Add(TempBorder)

                'Place Bindings
                For ColCounter = 0 To 19

                    ' Format code handed to AddGridTB: column 0 uses "L", column 2 "CI" and all
                    ' others "C". A "B" is appended further down for the sort column.
                    Dim TempBindB As String = "C"
                    Dim TempFontSize As Integer = 11

                    Select Case ColCounter
                        Case 0
                            TempBindB = "L"
                        Case 2
                            TempBindB = TempBindB & "I"
                    End Select

                    Dim mText As String = ""


                    Select Case ColCounter
                        Case 0
                            mText = "  " & Trim(glBattersDB(mFielder).cName) & " " & Trim(glBattersDB(mFielder).sName)
                        Case 1, 6, 11, 16
                            ' The group position comes from the column: (1-1)/5+3 = 3, (6-1)/5+3 =
                            ' 4, and so on up to column 16, which gives 6. The division is exact,
                            ' so no rounding happens. Under profile 4 the digit string remaps 3,
                            ' 4, 5 and 6 to 2, 7, 8 and 9.
                            Dim TempFD As Integer = (((ColCounter - 1) / 5) + 3)
                            If glData.TeamProfile = 4 Then TempFD = Val(Mid("2789", TempFD - 2, 1))
                            ' Innings are shown truncated to a whole number, and only when the
                            ' fielder is rated at that position.
                            If glBattersDB(mFielder).Fielding(TempFD).Def > 0 Then mText = Format(Int(glBattersDB(mFielder).Stats.RealF_T(2, TempFD)), "")
                        Case 2, 7, 12, 17
                            Dim TempFD As Integer = (((ColCounter - 2) / 5) + 3)
                            If glData.TeamProfile = 4 Then TempFD = Val(Mid("2789", TempFD - 2, 1))
                            If glBattersDB(mFielder).Fielding(TempFD).Def > 0 Then
                                mText = Format(glBattersDB(mFielder).Fielding(TempFD).Def, "")
                                If glData.TeamProfile = 4 Then mText = mText & "(" & Format(fGetArmString(glBattersDB(mFielder).Fielding(TempFD).Arm), "") & ")"
                                ' The Def cell is drawn here, with the error count passed as the
                                ' second text. mText is then cleared so the generic call at the
                                ' end of the loop does not draw it again.
                                AddGridTBx(glSeasonW.g_Team_Lineup_Selection, mText, Format(glBattersDB(mFielder).Fielding(TempFD).FError, ""), Brushes.Black, .RowDefinitions.Count - 1, ColCounter, 12, "", "")
                                mText = ""
                            End If
                        Case 3, 8, 13, 18
                            Dim TempFD As Integer = ((ColCounter - 3) / 5) + 3
                            If glData.TeamProfile = 4 Then TempFD = Val(Mid("2789", TempFD - 2, 1))
                            If glBattersDB(mFielder).Fielding(TempFD).Def > 0 Then
                                ' DefSub 0 picks the space and 1 picks "Y" from " Y"; the flag is
                                ' drawn through AddProfileBorder.
                                mText = Mid(" Y", glBattersDB(mFielder).Profile.DefSub(TempFD) + 1, 1)
                                ' The tag joins the batter index, "-21" and the position. For
                                ' example, batter 12 at position 4 gives "12-214"; the B/O column
                                ' builds its tag the same way with "-22".
                                AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, mText, .RowDefinitions.Count - 1, ColCounter, Format(mFielder, "") & "-21" & Format(TempFD, ""))
                                mText = ""
                            End If
                        Case 4, 9, 14, 19
                            Dim TempFD As Integer = ((ColCounter - 4) / 5) + 3
                            If glData.TeamProfile = 4 Then TempFD = Val(Mid("2789", TempFD - 2, 1))
                            If glBattersDB(mFielder).Fielding(TempFD).Def > 0 Then
                                mText = Mid(" Y", glBattersDB(mFielder).Profile.BlowOut(TempFD) + 1, 1)
                                AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, mText, .RowDefinitions.Count - 1, ColCounter, Format(mFielder, "") & "-22" & Format(TempFD, ""))
                                mText = ""
                            End If
                    End Select

                    ' Marks the column that currently drives the sort.
                    If ColCounter = mSort Then TempBindB = TempBindB & "B"

                    ' Only name and innings cells reach this call; the other cases have already
                    ' drawn their cell and emptied mText.
                    If Not mText = "" Then AddGridTB(glSeasonW.g_Team_Lineup_Selection, mText, TempColor, .RowDefinitions.Count - 1, ColCounter, TempBindB & PosText, 12, 1, 1, mTag, "")

                Next
            Next
        End With
    End Sub

    Sub SortTeamInfieldProfile()
        Dim TotalFielders As Integer
        Dim Counter As Integer
        Dim Counter2 As Integer
        Dim TempSwitch As Boolean
        Dim TempValue As Integer
        Dim TempString As String

        ' mFieldSort is resized to match mFielders and reset to identity on each call, so every
        ' sort starts from list order rather than from the previous sort.
        ReDim mFieldSort(UBound(mFielders))

        For Counter = 1 To UBound(mFielders)
            mFieldSort(Counter) = Counter
        Next

        TempSwitch = False
        TotalFielders = UBound(mFielders)
        ' Bubble sort: passes repeat until one finds no swap. With zero or one fielder the inner
        ' loop is empty and the first pass ends it.
        Do Until TempSwitch = True
            TempSwitch = True

            For Counter = 1 To UBound(mFielders) - 1

                Dim TempSort As Boolean = False
                Dim TempF1 As Integer = mFielders(mFieldSort(Counter))
                Dim TempF2 As Integer = mFielders(mFieldSort(Counter + 1))

                Select Case mSort
                    Case 0
                        ' The name column sorts ascending by surname, then given name, ignoring
                        ' case.
                        If UCase(Trim(glBattersDB(TempF1).sName) & Trim(glBattersDB(TempF1).cName)) > UCase(Trim(glBattersDB(TempF2).sName) & Trim(glBattersDB(TempF2).cName)) Then TempSort = True
                    Case 1, 6, 11, 16
                        Dim Temp1 As Integer
                        'mSort = 1 or 6 or 11 or 16
                        Temp1 = (((mSort - 1) / 5) + 3)

                        If glData.TeamProfile = 4 Then Temp1 = Val(Mid("2789", Temp1 - 2, 1))
                        Dim X As Integer = glBattersDB(TempF1).Stats.RealF_T(2, Temp1)
                        Dim Y As Integer = glBattersDB(TempF2).Stats.RealF_T(2, Temp1)
                        ' Innings sort descending. A fielder with no rating at the position gets
                        ' -1, so they fall below anyone with zero innings who is rated there.
                        If glBattersDB(TempF1).Fielding(Temp1).Def = 0 Then X = -1
                        If glBattersDB(TempF2).Fielding(Temp1).Def = 0 Then Y = -1

                        If X < Y Then TempSort = True
                    Case 2, 7, 12, 17
                        Dim Temp1 As Integer
                        'mSort = 2 or 7 or 12 or 17
                        Temp1 = (((mSort - 2) / 5) + 3)
                        If glData.TeamProfile = 4 Then Temp1 = Val(Mid("2789", Temp1 - 2, 1))

                        ' This key ranks low Def first. For example, Def 1 with 5 errors gives
                        ' 9005 and Def 3 with 2 errors gives 7002, so the Def 1 fielder comes
                        ' first; within equal Def, more errors rank higher.
                        Dim X As Integer = (10 - glBattersDB(TempF1).Fielding(Temp1).Def) * 1000 + glBattersDB(TempF1).Fielding(Temp1).FError
                        Dim Y As Integer = (10 - glBattersDB(TempF2).Fielding(Temp1).Def) * 1000 + glBattersDB(TempF2).Fielding(Temp1).FError
                        ' Under profile 4 the order flips to high Def first, then Arm, then
                        ' errors. For example, Def 4, Arm 2 and 3 errors give 4203.
                        If glData.TeamProfile = 4 Then
                            X = glBattersDB(TempF1).Fielding(Temp1).Def * 1000 + glBattersDB(TempF1).Fielding(Temp1).Arm * 100 + glBattersDB(TempF1).Fielding(Temp1).FError
                            Y = glBattersDB(TempF2).Fielding(Temp1).Def * 1000 + glBattersDB(TempF2).Fielding(Temp1).Arm * 100 + glBattersDB(TempF2).Fielding(Temp1).FError
                        End If

                        ' Unrated fielders get -1 and sort last under either key.
                        If glBattersDB(TempF1).Fielding(Temp1).Def = 0 Then X = -1
                        If glBattersDB(TempF2).Fielding(Temp1).Def = 0 Then Y = -1

                        If X < Y Then TempSort = True
                    Case 3, 8, 13, 18
                        Dim Temp1 As Integer
                        'mSort = 3 or 8 or 13 or 18
                        Temp1 = (((mSort - 3) / 5) + 3)

                        If glData.TeamProfile = 4 Then Temp1 = Val(Mid("2789", Temp1 - 2, 1))
                        Dim X As Integer = glBattersDB(TempF1).Profile.DefSub(Temp1)
                        Dim Y As Integer = glBattersDB(TempF2).Profile.DefSub(Temp1)
                        ' Flags sort with set flags first; unrated fielders get -9, so they fall
                        ' below fielders whose flag is clear.
                        If glBattersDB(TempF1).Fielding(Temp1).Def = 0 Then X = -9
                        If glBattersDB(TempF2).Fielding(Temp1).Def = 0 Then Y = -9

                        If X < Y Then TempSort = True
                    Case 4, 9, 14, 19
                        Dim Temp1 As Integer
                        'mSort = 4 or 9 or 14 or 19
                        Temp1 = (((mSort - 4) / 5) + 3)

                        If glData.TeamProfile = 4 Then Temp1 = Val(Mid("2789", Temp1 - 2, 1))
                        Dim X As Integer = glBattersDB(TempF1).Profile.BlowOut(Temp1)
                        Dim Y As Integer = glBattersDB(TempF2).Profile.BlowOut(Temp1)
                        If glBattersDB(TempF1).Fielding(Temp1).Def = 0 Then X = -9
                        If glBattersDB(TempF2).Fielding(Temp1).Def = 0 Then Y = -9

                        If X < Y Then TempSort = True
                End Select
                ' Only the permutation entries are swapped; mFielders itself is never reordered.
                If TempSort Then
                    TempSwitch = False
                    TempValue = mFieldSort(Counter)
                    mFieldSort(Counter) = mFieldSort(Counter + 1)
                    mFieldSort(Counter + 1) = TempValue
                End If
            Next
        Loop
    End Sub


    Sub SetInfieldProfileSelectionHeader()
        Dim Counter As Integer
        Dim TempBorder As Border
        Dim TempArray() As String
        Dim TempArray2() As String

        With glSeasonW.g_Team_Lineup_Selection_Header
            .Children.Clear()
            .ColumnDefinitions.Clear()
            .RowDefinitions.Clear()

            'Put in 2 Rows
            .RowDefinitions.Add(New RowDefinition)
            .RowDefinitions.Add(New RowDefinition)
            ' Header rows use the same height and column widths as body rows, so captions line up
            ' with the data below.
            .RowDefinitions(0).Height = New GridLength(glSeasonW.ActualHeight / 40)
            .RowDefinitions(1).Height = New GridLength(glSeasonW.ActualHeight / 40)

            'column for  fielder name, row for  1B,2B... where every other has a background

            Dim TempColDef As ColumnDefinition

            For Counter = 0 To 19
                TempColDef = New ColumnDefinition

                If Counter = 0 Then
                    TempColDef.Width = New GridLength(glSeasonW.ActualWidth / 8)
                Else
                    TempColDef.Width = New GridLength(glSeasonW.ActualWidth / 30)
                End If
                .ColumnDefinitions.Add(TempColDef)

            Next

            'Place background border first
            TempBorder = New Border
            ' A full-width team-coloured panel spanning both rows is added first, so the labels
            ' added later draw over it.
            TempBorder.Background = New SolidColorBrush(GetTeamColor(glData.Team, 1))

            Grid.SetColumnSpan(TempBorder, 24)
            Grid.SetRowSpan(TempBorder, 2)

            TempBorder.VerticalAlignment = VerticalAlignment.Stretch
            TempBorder.HorizontalAlignment = HorizontalAlignment.Stretch

            TempBorder.BorderBrush = New SolidColorBrush(GetTeamColor(glData.Team, 2))
            TempBorder.BorderThickness = New Thickness(2)
            TempBorder.CornerRadius = New CornerRadius(3, 3, 0, 0)
            .Children.Add(TempBorder)

            Dim TempGrid As Grid
            Dim ParseName As String
            ' Four position label grids sit in row 0. The digit strings give each one a span of 4,
            ' starting at columns 1, 6, 11 and 16, so each covers the data columns of its group.
            For Counter = 1 To 4
                TempGrid = New Grid
                TempBorder = New Border

                TempBorder.Margin = New Thickness(3)

                TempBorder.Background = New SolidColorBrush(GetTeamColor(glData.Team, 2))
                Grid.SetColumnSpan(TempGrid, Val(Mid("04040404", 1 + ((Counter - 1) * 2), 2)))
                Grid.SetColumn(TempGrid, Val(Mid("01061116", 1 + ((Counter - 1) * 2), 2)))
                TempBorder.VerticalAlignment = VerticalAlignment.Stretch
                TempBorder.HorizontalAlignment = HorizontalAlignment.Stretch

                TempBorder.BorderBrush = Brushes.Transparent

                ParseName = "1B"
                If Counter = 2 Then ParseName = "2B"
                If Counter = 3 Then ParseName = "3B"
                If Counter = 4 Then ParseName = "SS"

                ' Profile 4 relabels the groups to match the remapped positions 2, 7, 8 and 9 used
                ' in the body.
                If glData.TeamProfile = 4 Then
                    ParseName = "C"
                    If Counter = 2 Then ParseName = "LF"
                    If Counter = 3 Then ParseName = "CF"
                    If Counter = 4 Then ParseName = "RF"
                End If

                TempGrid.Children.Add(TempBorder)
                AddGridTB(TempGrid, ParseName, New SolidColorBrush(GetTeamColor(glData.Team, 1)), 0, 0, "BC", 12, 1, 1, "", "")
                .Children.Add(TempGrid)
            Next

            ' Twenty captions indexed by column. The empty entries at 5, 10 and 15 are the spacer
            ' columns and are skipped.
            TempArray = Split("  Fielder*Inn*Def*Sub*B/O**Inn*Def*Sub*B/O**Inn*Def*Sub*B/O**Inn*Def*Sub*B/O", "*")
            ' Parallel to the captions by column index; only entries 7 and 8 carry text, which is
            ' passed as the last argument to AddGridTB.
            TempArray2 = Split("*******profile-starter*profile-hookstarter***************", "*")

            For Counter = 0 To UBound(TempArray)
                Dim TempBind As String = "C"
                If Counter = 0 Then TempBind = "L"
                Dim TempBrush As Brush = New SolidColorBrush(GetTeamColor(glData.Team, 2))
                ' Each caption passes its column number as the tag argument, which is the value
                ' InfieldProfile_Sort reads back to choose mSort.
                If Not TempArray(Counter) = "" Then AddGridTB(glSeasonW.g_Team_Lineup_Selection_Header, TempArray(Counter), TempBrush, 1, Counter, TempBind & "B" & "%", 12, 1, 1, Format(Counter, ""), TempArray2(Counter))
            Next
        End With

        ' Hides g_lineupT while this profile is shown.
        glSeasonW.g_lineupT.Visibility = Visibility.Collapsed
    End Sub

    ''' <summary>
    ''' Handles a mouse click on a caption: the clicked element's Tag becomes the sort column, then
    ''' the existing fielder list is re-sorted and the body redrawn. The header and mFielders are
    ''' not rebuilt, and a non-numeric tag gives Val 0, which is the name sort.
    ''' </summary>
    Sub InfieldProfile_Sort(sender As Object, e As Input.MouseButtonEventArgs)
        Dim TempTag As Object = CType(sender, FrameworkElement).Tag
        mSort = Val(TempTag)
        SortTeamInfieldProfile()
        DisplayTeamInfieldProfile()
    End Sub




#End Region


End Module
