' Builds the team pitching-staff screen: a two-row header grid and a body grid with one row per
' pitcher on the current team, across 29 columns of handedness, name, real stats, starter and
' reliever ratings and profile settings. SetRotationSelection fills mPitchers with the team's
' pitcher IDs, SortTeamRotation orders the index array mPitchSort by the column held in mSort, and
' DisplayTeamRotation draws the rows in that order. Rotation_Sort changes mSort from a clicked
' element's Tag, then re-sorts and redraws. The three module fields are shared by these methods,
' so the collect, sort, draw order must hold. The public MenuBorder helper builds tab-shaped
' labelled borders whose click handler is picked from a note code.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Module Display_Team_Rotations
    ''' <summary>
    ''' Pitcher IDs (indexes into glPitchersDB) for the current team. Slot 0 is never used, so
    ''' UBound gives the pitcher count and every loop runs from 1.
    ''' </summary>
    Dim mPitchers() As Integer
    ''' <summary>
    ''' A permutation of 1..UBound(mPitchers) pointing into mPitchers. Sorting swaps these indexes,
    ''' never the IDs, so mPitchers keeps its collection order.
    ''' </summary>
    Dim mPitchSort() As Integer
    ''' <summary>
    ''' Column number whose values drive the sort, matching the column numbers in
    ''' DisplayTeamRotation. It starts at 0 (the Throws sort) until ShowTeamRotation sets it to 1
    ''' (name order).
    ''' </summary>
    Dim mSort As Integer = 0
    ''' <summary>
    ''' Entry point for the screen. The header is built first, then the body is collected, sorted by
    ''' name and drawn.
    ''' </summary>
    Public Sub ShowTeamRotation()
        mSort = 1
        SetRotationSelectionHeader()
        SetRotationSelection()
    End Sub
    ''' <summary>
    ''' Returns a border with a label child. The Note code decides which module's MouseDown handler
    ''' is attached, and any unlisted code falls back to MenuBorder_Click, which reads the numeric
    ''' tag.
    ''' </summary>
    Public Function MenuBorder(tag As String, Text As String, BorderBrush As Brush, ForeBrush As Brush, BackBrush As Brush, Optional Note As String = "", Optional height As Integer = 0) As Border
        Dim mB As New Border : With mB
            .Padding = New Thickness(5, 0, 5, 0)
            ' Top and side borders only, with rounded top corners, so the element's bottom edge
            ' stays open.
            .BorderThickness = New Thickness(2, 2, 2, 0)
            .CornerRadius = New CornerRadius(5, 5, 0, 0)
            .Margin = New Thickness(1, 0, 1, 0)
            .Tag = tag
            .Background = BackBrush
            .BorderBrush = BorderBrush
            ' On a single-line If, both statements after Then depend on the condition, so the top
            ' alignment is only set when a fixed height is given.
            If height > 0 Then .Height = height : .VerticalAlignment = VerticalAlignment.Top
            ' Codes are exact, case-sensitive string matches. An empty Note (the default) reaches
            ' the Else branch.
            If Note = "T" Then
                AddHandler .MouseDown, AddressOf Display_Team_Lineups.TeamLineupB_Click
            ElseIf Note = "AV" Then
                AddHandler .MouseDown, AddressOf Display_Team_Availability.AltButton_Click
            ElseIf Note = "HM" Then
                AddHandler .MouseDown, AddressOf Help_Show.HelpMain_Click
            ElseIf Note = "HC" Then
                AddHandler .MouseDown, AddressOf Help_Show.HelpChapter_Click
            ElseIf Note = "FS" Then
                AddHandler .MouseDown, AddressOf Display_SubsNew.FullSub_Click
            ElseIf Note = "IN" Then
                AddHandler .MouseDown, AddressOf Display_Input.InputTab_Click
            ElseIf Note = "STAND" Then
                AddHandler .MouseDown, AddressOf Display_Menu.StandingsMenu_Click
            ElseIf Note = "TR" Then
                AddHandler .MouseDown, AddressOf Display_Trading.TradeMenu_Click
            ElseIf Note = "TRM" Then
                AddHandler .MouseDown, AddressOf Display_Trading.TradeMenuMain_Click
            ElseIf Note = "LBM" Then
                AddHandler .MouseDown, AddressOf Display_Leaders.LeadersMenuMain_Click
            ElseIf Note = "GSP" Then
                AddHandler .MouseDown, AddressOf Display_GameSetup.PitcherButton_Click
            ElseIf Note = "GSB" Then
                AddHandler .MouseDown, AddressOf Display_GameSetup.BatterButton_Click
            ElseIf Note = "DRAFT" Then
            Else
                ' Default routing through the tag ranges decoded in MenuBorder_Click.
                AddHandler .MouseDown, AddressOf MenuBorder_Click
            End If
            Dim mLabel As New Label
            mLabel.Content = Text
            mLabel.Margin = New Thickness(0)
            mLabel.Padding = New Thickness(0)
            ' Font size comes from the shared GetFontSize helper, so these buttons scale the same
            ' way as the rest of the UI.
            mLabel.FontSize = GetFontSize(10, False)
            mLabel.FontWeight = FontWeights.DemiBold
            mLabel.Background = Brushes.Transparent
            mLabel.VerticalAlignment = VerticalAlignment.Top
            mLabel.Foreground = ForeBrush
            .Child = mLabel
        End With
        Return mB
    End Function
    ''' <summary>
    ''' Decodes one tag number into three targets by range. For example, tag "104" gives
    ''' ShowScheduleType(4), "12" gives ShowTeamRoster(2), and "3" gives ShowTeamProfile(3).
    ''' </summary>
    Sub MenuBorder_Click(sender As Object, e As MouseButtonEventArgs)
        ' Marks the mouse event as handled so it is not processed again by elements further along
        ' the route.
        e.Handled = True
        ' Val returns 0 for an empty or non-numeric tag, which sends the click to
        ' ShowTeamProfile(0).
        Dim mH As Integer = Val(DirectCast(sender, FrameworkElement).Tag)
        If mH > 99 Then
            ShowScheduleType(mH - 100)
        ElseIf mH > 9 Then
            ShowTeamRoster(mH - 10)
        Else '< 10
            ShowTeamProfile(mH)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the pitcher list from scratch on every call, so it reflects the team's current
    ''' roster.
    ''' </summary>
    Sub SetRotationSelection()
        ' Resets the list to only the unused slot 0. With no matching pitchers the later loops
        ' simply run zero times.
        ReDim mPitchers(0)
        ' glPitchersDB index 0 is skipped. Only pitchers whose Team equals glData.Team are kept.
        For pitcherID = 1 To glPitchersDB.Count - 1
            If glPitchersDB(pitcherID).Team = glData.Team Then
                ' One specific record, matched by ID 40 plus a fixed surname and year, is left out
                ' of the list.
                If pitcherID = 40 And glPitchersDB(pitcherID).sName = "Behrman" And glPitchersDB(pitcherID).Year = 1947 Then
                Else
                    ' Grows the array by one and writes the new ID into the last slot, keeping IDs
                    ' in database order.
                    ReDim Preserve mPitchers(UBound(mPitchers) + 1)
                    mPitchers(UBound(mPitchers)) = pitcherID
                End If
            End If
        Next
        ' The sort must run before drawing, because it resizes mPitchSort to match the new
        ' mPitchers.
        SortTeamRotation()
        DisplayTeamRotation()
    End Sub
    ''' <summary>
    ''' Draws every pitcher row into g_Team_Lineup_Selection in mPitchSort order, clearing the
    ''' previous content first. It depends on mPitchSort being at least as long as mPitchers.
    ''' </summary>
    Sub DisplayTeamRotation()
        Dim vNote As String = "", vMisc As String = ""
        With glSeasonW.g_Team_Lineup_Selection
            .Background = New SolidColorBrush(Colors.White)
            .Background.Opacity = 0.3
            .Children.Clear()
            ' Columns and rows are removed as well as children, so repeated redraws do not stack
            ' extra definitions.
            .ColumnDefinitions.Clear() : .RowDefinitions.Clear()
            ' Same 29-column layout as the header: the name column is 1/8 of the window width and
            ' each other column is 1/33, so header and body line up.
            For mCol As Integer = 0 To 28
                Dim CD1 As New ColumnDefinition
                If mCol = 1 Then
                    CD1.Width = New GridLength(glSeasonW.ActualWidth / 8)
                Else
                    CD1.Width = New GridLength(glSeasonW.ActualWidth / 33)
                End If
                .ColumnDefinitions.Add(CD1)
            Next mCol
            For mRow = 1 To UBound(mPitchers)
                Dim mPos As Integer, Type As Integer
                Dim mBrd As New Border
                Dim mColor As Brush : mColor = Brushes.Black
                ' Odd rows (1, 3, 5 and so on) get a 10 % black band to make alternating stripes.
                If mRow Mod 2 = 1 Then
                    mBrd.Background = New SolidColorBrush(Colors.Black)
                    mBrd.Background.Opacity = 0.1
                End If
                ' mRow is the display position. mPitchSort maps it to an mPitchers slot, which
                ' holds the database ID used by every column below.
                mPos = mPitchers(mPitchSort(mRow))
                ' Add rows as needed 
                .RowDefinitions.Add(New RowDefinition)
                ' Each row is 1/40 of the window height, the same as each header row.
                .RowDefinitions(.RowDefinitions.Count - 1).Height = New GridLength(glSeasonW.ActualHeight / 40)
                ' The stripe spans all 29 columns and is added before the cells, so it sits behind
                ' them.
                Grid.SetColumnSpan(mBrd, 29) : Grid.SetRow(mBrd, .RowDefinitions.Count - 1)
                .Children.Add(mBrd)
                'build rotations
                For Col = 0 To 28
                    ' Type is set here but not read later in this method.
                    Dim mStyle As String = "C" : Type = 11
                    If Col = 1 Then
                        mStyle = "L"
                    ElseIf Col = 3 Or Col = 5 Or Col = 11 Or (Col >= 21 And Col <= 24) Or Col >= 25 Then
                        mStyle = mStyle & "I"
                    End If
                    Dim vText As String = ""
                    Select Case Col
                        Case 0
                            vText = "R"
                            ' Defaults to "R". Throws = 2 gives "L", and the Switch flag overrides
                            ' both with "B".
                            If glPitchersDB(mPos).Throws = 2 Then vText = "L"
                            If glPitchersDB(mPos).Switch = True Then vText = "B"
                        Case 1 'Pos         
                            ' The two name parts are joined after a two-space indent.
                            vText = "  " & Trim(glPitchersDB(mPos).cName) + " " & Trim(glPitchersDB(mPos).sName)
                        Case 2 'Real IP GS
                            ' GetPitchStatID returns 0 or less when the pitcher has no season stat
                            ' record for this team, and the cell is then left blank.
                            Dim GetPosition As Single = GetPitchStatID(mPos, glData.Team) : vText = ""
                            ' The stored value is divided by 3 and truncated, e.g. 22 becomes 7.
                            If GetPosition > 0 Then vText = Format(Int(glPTStatsP(GetPosition).Data(11, 0, 0) / 3), "")
                        Case 4 'Real XGS
                            Dim GetPosition As Single = GetPitchStatID(mPos, glData.Team) : vText = ""
                            If GetPosition > 0 Then vText = Format(Int(glPTStatsP(GetPosition).Data(6, 0, 0)), "")
                        Case 3, 5, 11, 25 To 28
                            Dim MostIP As Single
                            Select Case Col
                                Case 3 'Use Average RealIP
                                    ' Divided by 3 and rounded, e.g. 22 / 3 = 7.33 becomes 7.
                                    vText = Format(Math.Round(glPitchersDB(mPos).Stats.Real_T(8) / 3), "")
                                Case 5  'Use Average StartIP
                                    vText = Format(glPitchersDB(mPos).Stats.Real_T(4), "")
                                Case 11 'Innings from last year
                                    vText = Format(glPitchersDB(mPos).Stats.Real_T(3) - glPitchersDB(mPos).Stats.Real_T(4), "")
                                Case 25 To 28
                                    ' Picks a two-digit index out of the string by column: 25 →
                                    ' "01", 26 → "02", 27 → "07", 28 → "24". Real_T is then read
                                    ' at that index.
                                    MostIP = glPitchersDB(mPos).Stats.Real_T(Val(Mid("01020724", 1 + (Col - 25) * 2, 2)))
                                    If Col = 28 Then
                                        ' Only column 28 uses two decimals, e.g. 3.5 is shown as
                                        ' "3.50".
                                        vText = Format(MostIP, "#0.00")
                                    Else
                                        vText = Format(MostIP, "")
                                    End If
                            End Select
                        Case 6 ' Starter
                            vText = ""
                            ' A starter rating of 0 shows nothing. Otherwise a box shows "S" plus
                            ' the rating, with the bonus passed as the second text.
                            If glPitchersDB(mPos).Start > 0 Then
                                AddGridTBx(glSeasonW.g_Team_Lineup_Selection, "S" & Format(glPitchersDB(mPos).Start, ""), Format(glPitchersDB(mPos).StartBonus, ""), Brushes.Black, .RowDefinitions.Count - 1, Col, 12, "", "")
                            End If
                        Case 7 'Prof StartG
                            ' Each profile cell is tagged "pitcherID-suffix", e.g. pitcher 57 in
                            ' this column gives "57-1". The suffix differs per column so the cells
                            ' can be told apart.
                            AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, Format(glPitchersDB(mPos).Profile.StarterP, ""), .RowDefinitions.Count - 1, Col, Format(mPos, "") + "-1")
                        Case 8 'Prof Hook
                            ' Maps HookS through "E L": -1 gives "E", 0 gives a blank, and 1 gives
                            ' "L".
                            AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, Mid("E L", glPitchersDB(mPos).Profile.HookS + 2, 1), .RowDefinitions.Count - 1, Col, Format(mPos, "") + "-2")
                        Case 9 'RRLL 2bG Change
                            vText = ""
                            ' RRLL 1 gives "L" and 2 gives "R". Any other value starts the cell
                            ' empty.
                            Select Case glPitchersDB(mPos).RRLL
                                Case 1 : vText = "L"
                                Case 2 : vText = "R"
                            End Select
                            ' A "G" is appended if any of rows 1–6 of Matrix column 6 holds "2b",
                            ' and an "F" if any of rows 1–6 of column 4 holds "c6". For example,
                            ' RRLL 2 with both matches gives "RGF".
                            For j = 1 To 6
                                If glPitchersDB(mPos).Matrix(j, 6) = "2b" Then vText = vText & "G" : Exit For
                            Next
                            For j = 1 To 6
                                If glPitchersDB(mPos).Matrix(j, 4) = "c6" Then vText = vText & "F" : Exit For
                            Next
                        Case 10 'GR
                            Dim GetPosition As Single = GetPitchStatID(mPos, glData.Team) : vText = ""
                            ' Shown as the difference between stat slots 5 and 6, blank when there
                            ' is no stat record.
                            If GetPosition > 0 Then vText = Format(glPTStatsP(GetPosition).Data(5, 0, 0) - glPTStatsP(GetPosition).Data(6, 0, 0), "")
                        Case 12 ' Relief
                            vText = ""
                            If glPitchersDB(mPos).Relief > 0 Then
                                AddGridTBx(glSeasonW.g_Team_Lineup_Selection, "R" & Format(glPitchersDB(mPos).Relief, ""), Format(glPitchersDB(mPos).ReliefBonus, ""), Brushes.Black, .RowDefinitions.Count - 1, Col, 12, "", "")
                            End If
                        Case 13 'Prof Long
                            AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, Format(glPitchersDB(mPos).Profile.LongRelief, ""), .RowDefinitions.Count - 1, Col, Format(mPos, "") + "-3")
                        Case 14 'Prof Mid
                            AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, Format(glPitchersDB(mPos).Profile.MiddleRelief, ""), .RowDefinitions.Count - 1, Col, Format(mPos, "") + "-4")
                        Case 15 'Prof Setup 7
                            AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, Format(glPitchersDB(mPos).Profile.Setup, ""), .RowDefinitions.Count - 1, Col, Format(mPos, "") + "-5")
                        Case 16 'Prof Setup 8
                            AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, Format(glPitchersDB(mPos).Profile.Setup8, ""), .RowDefinitions.Count - 1, Col, Format(mPos, "") + "-31")
                        Case 17 'Prof Setup 9
                            AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, Format(glPitchersDB(mPos).Profile.Setup9, ""), .RowDefinitions.Count - 1, Col, Format(mPos, "") + "-32")
                        Case 18 'Prof Setup9+
                            AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, Format(glPitchersDB(mPos).Profile.Setup10, ""), .RowDefinitions.Count - 1, Col, Format(mPos, "") + "-33")
                        Case 19 'Prof Closer
                            ' When the team uses profiles, the numeric closer profile is shown.
                            ' Otherwise the cell shows "Y" for the Closer flag. Both cases use the
                            ' "-6" tag.
                            If glTeamsDB(glData.Team).Profile.UseProfile = True Then
                                AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, Format(glPitchersDB(mPos).Profile.Closer, ""), .RowDefinitions.Count - 1, Col, Format(mPos, "") + "-6")
                            Else
                                vText = ""
                                If glPitchersDB(mPos).Closer = True Then
                                    vText = "Y"
                                End If
                                AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, vText, .RowDefinitions.Count - 1, Col, Format(mPos, "") + "-6")
                                ' Cleared so the generic text block at the end of the column loop
                                ' does not draw a second copy.
                                vText = ""
                            End If
                        Case 20 'RRLL Profile
                            ' Maps Platoon through " Y": 0 gives a blank and 1 gives "Y".
                            AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, Mid(" Y", glPitchersDB(mPos).Profile.Platoon + 1, 1), .RowDefinitions.Count - 1, Col, Format(mPos, "") + "-34")
                        Case 21 'Prof LOOGY
                            AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, Format(glPitchersDB(mPos).Profile.Loogy, ""), .RowDefinitions.Count - 1, Col, Format(mPos, "") + "-7")
                        Case 22 'Prof MOP UP
                            AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, Format(glPitchersDB(mPos).Profile.MopUp, ""), .RowDefinitions.Count - 1, Col, Format(mPos, "") + "-8")
                        Case 23 'Prof HR Hook
                            AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, Mid("E L", glPitchersDB(mPos).Profile.HookR + 2, 1), .RowDefinitions.Count - 1, Col, Format(mPos, "") + "-9")
                        Case 24 'Prof No Relief New
                            vText = ""
                            ' Only the value 1 is shown, as "Y". vText is cleared afterwards for
                            ' the same reason as the closer column.
                            If glPitchersDB(mPos).Profile.NoReliefNew = 1 Then
                                vText = "Y"
                            End If
                            AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, vText, .RowDefinitions.Count - 1, Col, Format(mPos, "") + "-99")
                            vText = ""
                    End Select
                    ' The column currently being sorted on gets an extra "B" style letter.
                    If Col = mSort Then
                        mStyle = mStyle & "B"
                    End If
                    ' Columns that drew their own box or border leave vText empty, so nothing
                    ' extra is added here.
                    If vText <> "" Then
                        AddGridTB(glSeasonW.g_Team_Lineup_Selection, vText, mColor, .RowDefinitions.Count - 1, Col, mStyle & vMisc, 12, 1, 1, vNote, "")
                    End If
                Next Col
            Next mRow
        End With
    End Sub
    ''' <summary>
    ''' Counts this team's pitchers with a positive value in the profile role chosen by Which
    ''' (1–10). Role 1 reports True once 5 pitchers have it. The other roles report True only when
    ''' exactly 6 are found. An unlisted Which counts nothing and returns False.
    ''' </summary>
    Function fRotationFull(Which As Integer) As Boolean
        Dim Count As Integer = 0
        fRotationFull = False
        For j = 1 To UBound(mPitchers)
            Select Case Which
                Case 1
                    If glPitchersDB(mPitchers(j)).Profile.StarterP > 0 Then
                        ' Returns as soon as the fifth starter is found. Fewer than five falls
                        ' through to the final check, which needs 6, so it returns False.
                        Count += 1 : If Count = 5 Then Return True
                    End If
                Case 2
                    If glPitchersDB(mPitchers(j)).Profile.LongRelief > 0 Then
                        ' Stops counting at 6, so having more than six still reports True.
                        Count += 1 : If Count = 6 Then Exit For
                    End If
                Case 3
                    If glPitchersDB(mPitchers(j)).Profile.MiddleRelief > 0 Then
                        Count += 1 : If Count = 6 Then Exit For
                    End If
                Case 4
                    If glPitchersDB(mPitchers(j)).Profile.Setup > 0 Then
                        Count += 1 : If Count = 6 Then Exit For
                    End If
                Case 5
                    If glPitchersDB(mPitchers(j)).Profile.Closer > 0 Then
                        Count += 1 : If Count = 6 Then Exit For
                    End If
                Case 6
                    If glPitchersDB(mPitchers(j)).Profile.Loogy > 0 Then
                        Count += 1 : If Count = 6 Then Exit For
                    End If
                Case 7
                    If glPitchersDB(mPitchers(j)).Profile.MopUp > 0 Then
                        Count += 1 : If Count = 6 Then Exit For
                    End If
                Case 8
                    If glPitchersDB(mPitchers(j)).Profile.Setup8 > 0 Then
                        Count += 1 : If Count = 6 Then Exit For
                    End If
                Case 9
                    If glPitchersDB(mPitchers(j)).Profile.Setup9 > 0 Then
                        Count += 1 : If Count = 6 Then Exit For
                    End If
                Case 10
                    If glPitchersDB(mPitchers(j)).Profile.Setup10 > 0 Then
                        Count += 1 : If Count = 6 Then Exit For
                    End If
            End Select
        Next
        If Count = 6 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Bubble sort of mPitchSort on the column in mSort. Passes repeat until a full pass makes no
    ''' swap. Ties never swap, so pitchers that compare equal keep their relative order.
    ''' </summary>
    Sub SortTeamRotation()
        Dim finished As Boolean, hold As Integer
        ' Re-creates the index array at the current list size, with identity order 1..n as the
        ' starting point.
        ReDim mPitchSort(UBound(mPitchers))
        For j = 1 To UBound(mPitchers)
            mPitchSort(j) = j
        Next

        finished = False
        Do
            finished = True
            For j = 1 To UBound(mPitchers) - 1
                Dim fSwitch As Boolean = False
                ' Compares the pitchers at adjacent display positions j and j+1 through the
                ' current index mapping.
                Dim p1 As Integer = mPitchers(mPitchSort(j)), p2 As Integer = mPitchers(mPitchSort(j + 1))
                Select Case mSort
                    Case 0
                        ' Swaps when the first pitcher has the lower Throws value, so higher
                        ' values come first.
                        If glPitchersDB(p1).Throws < glPitchersDB(p2).Throws Then fSwitch = True
                    Case 1
                        ' Compares upper-cased surname and first name joined together, in
                        ' ascending order, so case does not affect the order.
                        If UCase(Trim(glPitchersDB(p1).sName) & Trim(glPitchersDB(p1).cName)) > UCase(Trim(glPitchersDB(p2).sName) & Trim(glPitchersDB(p2).cName)) Then fSwitch = True
                    Case 2, 4, 10
                        ' The Single array first holds stat record positions and is then
                        ' overwritten with the stat value itself.
                        Dim GetPosition1(1) As Single : GetPosition1(0) = GetPitchStatID(p1, glData.Team) : GetPosition1(1) = GetPitchStatID(p2, glData.Team)
                        For Counter = 0 To 1
                            If GetPosition1(Counter) > 0 Then
                                Select Case mSort
                                    Case 2
                                        GetPosition1(Counter) = glPTStatsP(GetPosition1(Counter)).Data(11, 0, 0)
                                    Case 4
                                        GetPosition1(Counter) = glPTStatsP(GetPosition1(Counter)).Data(6, 0, 0)
                                    Case 10
                                        GetPosition1(Counter) = glPTStatsP(GetPosition1(Counter)).Data(5, 0, 0) - glPTStatsP(GetPosition1(Counter)).Data(6, 0, 0)
                                End Select
                            Else
                                ' Pitchers with no stat record get -1, so they fall below any real
                                ' value in this descending sort.
                                GetPosition1(Counter) = -1
                            End If
                        Next
                        ' Swaps when the first value is smaller, giving a descending order.
                        If GetPosition1(0) < GetPosition1(1) Then fSwitch = True
                    Case 3, 5, 11, 25 To 28
                        Dim GetPosition1(1) As Single : GetPosition1(0) = p1 : GetPosition1(1) = p2
                        For Counter = 0 To 1
                            Select Case mSort
                                Case 3 'Average RealIP
                                    GetPosition1(Counter) = glPitchersDB(GetPosition1(Counter)).Stats.Real_T(8)
                                Case 5 'Average LuxuryIP
                                    GetPosition1(Counter) = glPitchersDB(GetPosition1(Counter)).Stats.Real_T(4)
                                Case 11 'Innings from last year
                                    GetPosition1(Counter) = glPitchersDB(GetPosition1(Counter)).Stats.Real_T(3) - glPitchersDB(GetPosition1(Counter)).Stats.Real_T(4)
                                Case 25 To 28
                                    ' Uses the same two-digit index table as the display, so each
                                    ' sort key matches what its column shows.
                                    GetPosition1(Counter) = glPitchersDB(GetPosition1(Counter)).Stats.Real_T(Val(Mid("01020724", 1 + (mSort - 25) * 2, 2)))
                            End Select
                        Next
                        ' Column 28 sorts ascending. Every other column in this group sorts
                        ' descending.
                        If mSort = 28 Then
                            If GetPosition1(0) > GetPosition1(1) Then fSwitch = True
                        Else
                            If GetPosition1(0) < GetPosition1(1) Then fSwitch = True
                        End If
                    Case 6
                        Dim s1, s2 As Integer
                        ' The rating is weighted by 10 and negated, then the bonus is added. For
                        ' example, Start 2 with bonus 0 gives -20, and Start 1 with bonus 3 gives
                        ' -7, so the higher rating sorts first.
                        s1 = -glPitchersDB(p1).Start * 10 + glPitchersDB(p1).StartBonus
                        s2 = -glPitchersDB(p2).Start * 10 + glPitchersDB(p2).StartBonus
                        ' A key of 0 becomes 99 so pitchers without a value sink to the bottom of
                        ' the ascending order.
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        ' An ascending key order, with ScaleGS and then ScaleIP breaking ties.
                        fSwitch = fGetStarterOK(s1, s2, p1, p2)
                    Case 7
                        Dim s1, s2 As Integer
                        s1 = glPitchersDB(p1).Profile.StarterP : s2 = glPitchersDB(p2).Profile.StarterP
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        fSwitch = fGetStarterOK(s1, s2, p1, p2)
                    Case 8
                        Dim s1, s2 As Integer
                        ' HookS can be negative (see the "E L" mapping), so -1 sorts before 1, and
                        ' 0 goes last as 99.
                        s1 = glPitchersDB(p1).Profile.HookS : s2 = glPitchersDB(p2).Profile.HookS
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        fSwitch = fGetStarterOK(s1, s2, p1, p2)
                    Case 9
                        Dim RRLL(1) As String
                        Dim GetPosition1(1) As Single : GetPosition1(0) = p1 : GetPosition1(1) = p2
                        For Counter = 0 To 1
                            ' Rebuilds the same letter code shown in column 9, then compares the
                            ' two codes as strings.
                            Select Case (glPitchersDB(GetPosition1(Counter)).RRLL)
                                Case 1 : RRLL(Counter) = "L"
                                Case 2 : RRLL(Counter) = "R"
                            End Select
                            For k = 1 To 6
                                If glPitchersDB(GetPosition1(Counter)).Matrix(k, 6) = "2b" Then RRLL(Counter) = RRLL(Counter) & "G" : Exit For
                            Next
                            For k = 1 To 6
                                If glPitchersDB(GetPosition1(Counter)).Matrix(k, 4) = "c6" Then RRLL(Counter) = RRLL(Counter) & "F" : Exit For
                            Next
                        Next
                        ' Descending string order. For example, "R" sorts before "L", and "RG"
                        ' sorts before "R".
                        If RRLL(0) < RRLL(1) Then fSwitch = True
                    Case 12
                        Dim s1, s2 As Integer
                        ' Here the bonus carries the weight of 10. For example, ReliefBonus 1 with
                        ' Relief 3 gives -7, which sorts before ReliefBonus 0 with Relief 2, which
                        ' gives 2.
                        s1 = -glPitchersDB(p1).ReliefBonus * 10 + glPitchersDB(p1).Relief
                        s2 = -glPitchersDB(p2).ReliefBonus * 10 + glPitchersDB(p2).Relief
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        ' An ascending key order, with ReliefBonus and then Relief breaking ties.
                        fSwitch = fGetRelieverOK(s1, s2, p1, p2)
                    Case 13
                        Dim s1, s2 As Integer
                        s1 = glPitchersDB(p1).Profile.LongRelief : s2 = glPitchersDB(p2).Profile.LongRelief
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        fSwitch = fGetRelieverOK(s1, s2, p1, p2)
                    Case 14
                        Dim s1, s2 As Integer
                        s1 = glPitchersDB(p1).Profile.MiddleRelief : s2 = glPitchersDB(p2).Profile.MiddleRelief
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        fSwitch = fGetRelieverOK(s1, s2, p1, p2)
                    Case 15
                        Dim s1, s2 As Integer
                        s1 = glPitchersDB(p1).Profile.Setup : s2 = glPitchersDB(p2).Profile.Setup
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        fSwitch = fGetRelieverOK(s1, s2, p1, p2)
                    Case 16
                        Dim s1, s2 As Integer
                        s1 = glPitchersDB(p1).Profile.Setup8 : s2 = glPitchersDB(p2).Profile.Setup8
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        fSwitch = fGetRelieverOK(s1, s2, p1, p2)
                    Case 17
                        Dim s1, s2 As Integer
                        s1 = glPitchersDB(p1).Profile.Setup9 : s2 = glPitchersDB(p2).Profile.Setup9
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        fSwitch = fGetRelieverOK(s1, s2, p1, p2)
                    Case 18
                        Dim s1, s2 As Integer
                        s1 = glPitchersDB(p1).Profile.Setup10 : s2 = glPitchersDB(p2).Profile.Setup10
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        fSwitch = fGetRelieverOK(s1, s2, p1, p2)
                    Case 19
                        Dim s1, s2 As Integer
                        s1 = glPitchersDB(p1).Profile.Closer : s2 = glPitchersDB(p2).Profile.Closer
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        fSwitch = fGetRelieverOK(s1, s2, p1, p2)
                    Case 20 'RRLL Profile
                        Dim s1, s2 As Integer
                        s1 = glPitchersDB(p1).Profile.Platoon : s2 = glPitchersDB(p2).Profile.Platoon
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        fSwitch = fGetRelieverOK(s1, s2, p1, p2)
                    Case 21
                        Dim s1, s2 As Integer
                        s1 = glPitchersDB(p1).Profile.Loogy : s2 = glPitchersDB(p2).Profile.Loogy
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        fSwitch = fGetRelieverOK(s1, s2, p1, p2)
                    Case 22
                        Dim s1, s2 As Integer
                        s1 = glPitchersDB(p1).Profile.MopUp : s2 = glPitchersDB(p2).Profile.MopUp
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        fSwitch = fGetRelieverOK(s1, s2, p1, p2)
                    Case 23
                        Dim s1, s2 As Integer
                        s1 = glPitchersDB(p1).Profile.HookR : s2 = glPitchersDB(p2).Profile.HookR
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        fSwitch = fGetRelieverOK(s1, s2, p1, p2)
                    Case 24
                        Dim s1, s2 As Integer
                        ' Only a stored 1 shows as "Y" in the display, but the raw value is what
                        ' gets sorted here.
                        s1 = glPitchersDB(p1).Profile.NoReliefNew : s2 = glPitchersDB(p2).Profile.NoReliefNew
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        fSwitch = fGetRelieverOK(s1, s2, p1, p2)
                End Select
                ' Any swap clears finished, which forces another full pass.
                If fSwitch = True Then
                    finished = False : hold = mPitchSort(j) : mPitchSort(j) = mPitchSort(j + 1) : mPitchSort(j + 1) = hold
                End If
            Next j
        Loop Until finished = True
    End Sub
    ''' <summary>
    ''' Returns True (swap) when s1 &gt; s2. On equal keys it swaps when sP has the smaller ScaleGS,
    ''' and if ScaleGS also ties, when sP has the smaller ScaleIP. The larger scale values therefore
    ''' come first.
    ''' </summary>
    Public Function fGetStarterOK(s1 As Integer, s2 As Integer, sP As Integer, sP1 As Integer) As Boolean
        fGetStarterOK = False
        If s1 > s2 Then
            fGetStarterOK = True
        ElseIf s1 = s2 Then
            'SG GS   
            If glPitchersDB(sP).Profile.ScaleGS < glPitchersDB(sP1).Profile.ScaleGS Then
                fGetStarterOK = True
            End If
            ' This check only runs after the keys tie. If ScaleIP also ties, the result stays
            ' False and the pair keeps its order.
            If glPitchersDB(sP).Profile.ScaleGS = glPitchersDB(sP1).Profile.ScaleGS Then
                'SG IP IP
                If glPitchersDB(sP).Profile.ScaleIP < glPitchersDB(sP1).Profile.ScaleIP Then
                    fGetStarterOK = True
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns True (swap) when s1 &gt; s2. On equal keys it swaps when sP has the smaller
    ''' ReliefBonus, then the smaller Relief, so higher relief ratings come first among ties.
    ''' </summary>
    Function fGetRelieverOK(s1 As Integer, s2 As Integer, sP As Integer, sP1 As Integer) As Boolean
        fGetRelieverOK = False
        If s1 > s2 Then
            fGetRelieverOK = True
        ElseIf s1 = s2 Then
            If glPitchersDB(sP).ReliefBonus < glPitchersDB(sP1).ReliefBonus Then
                fGetRelieverOK = True
            End If
            If glPitchersDB(sP).ReliefBonus = glPitchersDB(sP1).ReliefBonus Then
                If glPitchersDB(sP).Relief < glPitchersDB(sP1).Relief Then
                    fGetRelieverOK = True
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Rebuilds the two-row header: a team-coloured band, the "Starter", "Reliever" and "Stats"
    ''' group labels, and one label per column on row 1. It must share DisplayTeamRotation's column
    ''' widths.
    ''' </summary>
    Sub SetRotationSelectionHeader()
        With glSeasonW.g_Team_Lineup_Selection_Header
            .Children.Clear()
            .ColumnDefinitions.Clear() : .RowDefinitions.Clear()
            .RowDefinitions.Add(New RowDefinition)
            .RowDefinitions.Add(New RowDefinition)
            ' Both header rows use the same 1/40 window height as each body row.
            .RowDefinitions(0).Height = New GridLength(glSeasonW.ActualHeight / 40) : .RowDefinitions(1).Height = New GridLength(glSeasonW.ActualHeight / 40)
            For mColumn As Integer = 0 To 28
                Dim CD1 As New ColumnDefinition
                If mColumn = 1 Then
                    CD1.Width = New GridLength(glSeasonW.ActualWidth / 8)
                Else
                    CD1.Width = New GridLength(glSeasonW.ActualWidth / 33)
                End If
                .ColumnDefinitions.Add(CD1)
            Next
            ' The band uses team colour 1 as the fill and team colour 2 as the border, spans
            ' columns 0–24 and covers both rows.
            Dim mBorder As Border = New Border 'Team Name
            mBorder.Background = New SolidColorBrush(GetTeamColor(glData.Team, 1))
            Grid.SetColumnSpan(mBorder, 25) : Grid.SetRowSpan(mBorder, 2) : mBorder.VerticalAlignment = VerticalAlignment.Stretch : mBorder.HorizontalAlignment = HorizontalAlignment.Stretch
            mBorder.BorderBrush = New SolidColorBrush(GetTeamColor(glData.Team, 2)) : mBorder.BorderThickness = New Thickness(2) : mBorder.CornerRadius = New CornerRadius(3, 3, 0, 0)
            .Children.Add(mBorder)
            ' Each group label is an inner grid holding a team-colour-2 border and its text.
            For SubRow = 1 To 3
                Dim mG As New Grid
                mBorder = New Border
                mBorder.Margin = New Thickness(3) : mBorder.Background = New SolidColorBrush(GetTeamColor(glData.Team, 2))
                ' The span and start column are read in pairs from the strings: Starter spans 5
                ' from column 4, Reliever spans 15 from column 10, and Stats spans 4 from column
                ' 25.
                Grid.SetColumnSpan(mG, Val(Mid("051504", 1 + (SubRow - 1) * 2, 2))) : Grid.SetColumn(mG, Val(Mid("041025", 1 + (SubRow - 1) * 2, 2)))
                mBorder.VerticalAlignment = VerticalAlignment.Stretch : mBorder.HorizontalAlignment = HorizontalAlignment.Stretch : mBorder.BorderBrush = Brushes.Transparent
                Dim vText As String = "Starter"
                If SubRow = 2 Then vText = "Reliever"
                If SubRow = 3 Then vText = "Stats"
                mG.Children.Add(mBorder)
                AddGridTB(mG, vText, New SolidColorBrush(GetTeamColor(glData.Team, 1)), 0, 0, "BC", 12, 1, 1, "", "")
                .Children.Add(mG)
            Next
            ' Split gives 29 labels, indexes 0–28, one per column. Adding or removing a column
            ' needs this list, the body cases and the sort cases changed together.
            Dim vStrData() As String = Split("  Thr*Pitcher*IP*IP*GS*GS*S*ST*Hk*Note*GR*GR*R*Lng*Mid*SU7*SU8*SU9*SU+*CL*PTN*Lg/Rg*MOP*Hk*xRL*W*L*S*ERA", "*")
            ' Must also split into 29 entries. Only columns 7 and 8 carry a note.
            Dim vStrNote() As String = Split("*******profile-starter*profile-hookstarter********************", "*")
            For j = 0 To UBound(vStrData)
                Dim fBorder As Brush, MStyle As String
                MStyle = "C"
                Select Case j
                    Case 1 : MStyle = "L"
                    ' The same column set as the body's "I" style, except for columns 21–24.
                    Case 3, 5, 11, 25 To 28 : MStyle = MStyle & "I"
                End Select
                fBorder = New SolidColorBrush(GetTeamColor(glData.Team, 2))
                ' Each label goes on row 1, and the column index is passed along as text with the
                ' column's note.
                If vStrData(j) <> "" Then AddGridTB(glSeasonW.g_Team_Lineup_Selection_Header, vStrData(j), fBorder, 1, j, MStyle + "B]", 12, 1, 1, Format(j, ""), vStrNote(j))
            Next j
        End With
        ' Hides g_lineupT while this screen is shown.
        glSeasonW.g_lineupT.Visibility = Visibility.Hidden
    End Sub
    ''' <summary>
    ''' Sort handler for a clicked element. Its Tag must hold one of the column numbers handled in
    ''' SortTeamRotation.
    ''' </summary>
    Sub Rotation_Sort(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        Dim Tbx As FrameworkElement = sender
        Dim mSortX As Object = Tbx.Tag
        ' A Tag that is missing or not numeric gives 0, which selects the Throws sort. A number
        ' with no matching case leaves the order unchanged.
        mSort = Val(mSortX)
        ' Only the body is re-sorted and redrawn. The header is not rebuilt.
        SortTeamRotation()
        DisplayTeamRotation()
    End Sub
End Module
