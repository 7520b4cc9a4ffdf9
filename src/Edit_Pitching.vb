' Lets the user adjust one pitcher's stats, either for one game or for the season, and writes
' those adjustments into the stored stat tables. EditPitching first fills the shared grid
' mTopLevel with SetInitialPitchStats, then ShowPitchEdit draws it with input boxes. Their
' TextChanged handler keeps a "New Totals" row up to date while the user types. PostPitchStats
' folds the split inputs into the overall input and applies game-level changes when a game is
' selected. It then adds the inputs to the three season tables through PostPTStatsP, PostPStatsP
' and PostTStatsP, and redraws by calling EditPitching again.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Edit_Pitching
    ''' <summary>
    ''' Rows 1 to 20 follow the column headers G through BF, and row 0 is never used here. Columns
    ''' form three groups of three, one group per split: base 0 is overall, base 3 is shown as vs
    ''' RHB and base 6 as vs LHB. In each group, base holds the current value, base+1 the typed
    ''' adjustment, and base+2 current plus adjustment.
    ''' </summary>
    Private mTopLevel(,) As Single
    Private mG As Grid
    ''' <summary>
    ''' Zero selects season-totals mode; a positive value is a game number, matched against Data(1)
    ''' of the player's log lines.
    ''' </summary>
    Private mGameNo As Integer = 0
    Private mGameTeamID As Integer = 0
    ''' <summary>
    ''' Team slot within glGA(0).Team, read from Data(53) of the matched log line.
    ''' </summary>
    Private mgameTeam As Integer = 0
    ''' <summary>
    ''' Index into glLogP of the player's line for the selected game; PostPitchStats adds the
    ''' adjustments to it.
    ''' </summary>
    Private mGameLog As Integer = 0
    ''' <summary>
    ''' Position of this pitcher in the team's PitchStats list, found by matching UID.
    ''' </summary>
    Private mGameStat As Integer = 0
    ''' <summary>
    ''' Nonzero when any split column (3 or 6) holds a value, which switches ShowPitchEdit to the
    ''' six-row split layout.
    ''' </summary>
    Private mLR As Integer = 0

    ''' <summary>
    ''' Loading must come before drawing, because ShowPitchEdit reads both mTopLevel and mLR.
    ''' </summary>
    Public Sub EditPitching(Optional ByVal iGame As Integer = 0)
        mGameNo = iGame
        SetInitialPitchStats()
        ShowPitchEdit()
    End Sub

    Public Sub SetInitialPitchStats()
        Dim vT As Integer
        Dim vMax As Integer
        Dim vLine As Single
        Dim vTemp As Integer
        Dim vMax2 As Integer
        Dim vP As Integer
        ' Reset here so that season mode, which never sums the split columns, always gets the
        ' single-block layout.
        mLR = 0
        'Aug2021
        If mGameNo > 0 Then
            mgameTeam = 0
            mGameTeamID = 0
            ' Data(0) of the player's index entry serves as the count; entries 1 to count point
            ' into glLogP.
            vMax = glLogP_Index(glData.PID).Data(0)
            For vT = 1 To vMax
                vLine = glLogP_Index(glData.PID).Data(vT)
                If glLogP(vLine).Data(1) = mGameNo Then
                    mgameTeam = glLogP(vLine).Data(53)
                    mGameTeamID = glGA(0).Team(mgameTeam).id
                    ' The first log line with this game number wins.
                    mGameLog = vLine : Exit For
                End If
            Next vT
            ' ReDim without Preserve zeroes every cell, which also clears the inputs left over
            ' from a previous post.
            ReDim mTopLevel(20, 8)
            With glGA(0)
                ' The search starts at 1, so entry 0 is never matched as the pitcher;
                ' PostPitchStats updates entry 0 separately.
                vMax2 = .Team(mgameTeam).PitchStats.Count - 1
                For vT = 1 To vMax2
                    ' Chain: stat entry id to roster slot, roster slot to pitcher record, pitcher
                    ' record's UID compared with the current player.
                    vTemp = glPitchersDB(.Team(mgameTeam).PitchRosterID(.Team(mgameTeam).PitchStats(vT).id)).UID
                    If vTemp = glData.PID Then mGameStat = vT : Exit For
                Next vT
            End With
            With glGA(0).Team(mgameTeam).PitchStats(mGameStat)
                'Find W/L
                For vP = 0 To 2
                    ' Because the W, L and S flags sit inside the split loop, they land in columns
                    ' 3 and 6 as well as 0. A pitcher holding any decision therefore gets a
                    ' nonzero mLR.
                    If glScheduleDB(glGA(0).id).wp = glData.PID Then mTopLevel(5, vP * 3) = 1
                    If glScheduleDB(glGA(0).id).LP = glData.PID Then mTopLevel(6, vP * 3) = 1
                    If glScheduleDB(glGA(0).id).sP = glData.PID Then mTopLevel(7, vP * 3) = 1
                    ' The SHO flag depends only on overall runs r(0) being zero, yet it is set in
                    ' every split.
                    If .r(0) = 0 Then mTopLevel(4, vP * 3) = 1
                    mTopLevel(8, vP * 3) = .IP(vP)
                    mTopLevel(9, vP * 3) = .Hits(0, vP)
                    mTopLevel(10, vP * 3) = .r(vP)
                    mTopLevel(11, vP * 3) = .eR(vP)
                    mTopLevel(12, vP * 3) = .Hits(4, vP)
                    mTopLevel(13, vP * 3) = .BB(vP)
                    mTopLevel(14, vP * 3) = .IBB(vP)
                    mTopLevel(15, vP * 3) = .k(vP)
                    mTopLevel(16, vP * 3) = .HBP(vP)
                    mTopLevel(17, vP * 3) = .wp(vP)
                    mTopLevel(18, vP * 3) = .Balk(vP)
                    mTopLevel(19, vP * 3) = .DP(vP)
                    mTopLevel(20, vP * 3) = .BF(vP)
                Next vP
            End With
            ' Each new-total column starts equal to its current column; mLR sums the two split
            ' current columns.
            For vP = 1 To 20
                mTopLevel(vP, 2) = mTopLevel(vP, 0)
                mTopLevel(vP, 5) = mTopLevel(vP, 3)
                mTopLevel(vP, 8) = mTopLevel(vP, 6)
                mLR += mTopLevel(vP, 3)
                mLR += mTopLevel(vP, 6)
            Next vP
        Else
            ' Season mode looks through the six TeamPT/TeamPS pairs for the player's team; vMax
            ' stays 0 if none matches.
            vMax = 0
            For vT = 0 To 5
                If glUIDDB(glData.PID).TeamPT(vT) = glData.PlayerTeam Then vMax = glUIDDB(glData.PID).TeamPS(vT) : Exit For
            Next vT
            ReDim mTopLevel(20, 8)
            ' Each row maps to a two-digit Data index taken from position 2*row-1 of vstr. For
            ' example, row 1 (G) reads "05", row 8 (IP) reads "11" and row 11 (ER) reads "14". The
            ' posting routines use the same string, so reads and writes hit the same cells.
            Dim vstr As String = "0506080903041011121314151617181920252421"
            ' With no slot for this team, every cell stays zero.
            If vMax > 0 Then
                For vT = 1 To 20
                    ' Only split 0 and conference 0 are read, so season mode shows a single
                    ' overall block.
                    mTopLevel(vT, 0) = glPTStatsP(vMax).Data(Val(Mid(vstr, 1 + (vT - 1) * 2, 2)), 0, 0)
                    mTopLevel(vT, 2) = glPTStatsP(vMax).Data(Val(Mid(vstr, 1 + (vT - 1) * 2, 2)), 0, 0)
                Next vT
            End If
        End If
    End Sub

    Public Sub ShowPitchEdit()
        ' Clearing the whole panel also removes the previous grid and button, so repeated calls do
        ' not stack editors.
        glSeasonW.stk_playerstats.Children.Clear()
        mG = New Grid : glSeasonW.stk_playerstats.Children.Add(mG)
        mG.Background = New SolidColorBrush(Colors.Black) : mG.Background.Opacity = 0.1
        ' Row height is one thirtieth of the window's ActualHeight, which is zero until the window
        ' has been laid out.
        Dim vROWH As Single = glSeasonW.ActualHeight / 30
        mG.Children.Clear()
        mG.Margin = New Thickness(5)
        mG.RowDefinitions.Clear() : mG.ColumnDefinitions.Clear()
        ' vR is created here but added only after the title row, so it holds the column header
        ' row.
        Dim vR As New RowDefinition : vR.Height = New GridLength(vROWH, GridUnitType.Pixel)
        '---put some extra space between batting and pitching stats
        Dim vcol() As String
        If mGameNo > 0 Then
            AddGridRow(mG, vROWH)
            ' The game title reads Team(0) @ Team(1), then the weekday, ordinal day and month of
            ' the schedule entry glGA(0).id.
            Dim vlabel As String = fGetNameT(glGA(0).Team(0).id, False) & " @ " & fGetNameT(glGA(0).Team(1).id, False)
            vlabel &= ", " & fGetDayName(fGetDay(glScheduleDB(glGA(0).id).Day, glScheduleDB(glGA(0).id).Month, glScheduleDB(glGA(0).id).Year)) & " " &
                    fGetTH(glScheduleDB(glGA(0).id).Day) & " " &
                    fGetMonth(glScheduleDB(glGA(0).id).Month)
            AddGridTB(mG, vlabel, Brushes.Black, 0, 0, "CB", 11, 1, 20, "", "")
        Else
            AddGridRow(mG, vROWH)
            AddGridTB(mG, "Stats for " & fGetNameT(glData.PlayerTeam, False), Brushes.Black, mG.RowDefinitions.Count - 1, 0, "CB", 11, 1, 20, "", "")
        End If
        mG.RowDefinitions.Add(vR)
        '-------------------------------
        vcol = Split("*G*GS*CG*SHO*W*L*S*IP*H*R*ER*HR*BB*IBB*SO*HBP*WP*BLK*DP*BF", "*")
        ' The header string starts with "*", so vcol(0) is empty. That puts the blank label column
        ' at 0 and lines vcol(1..20) up with mTopLevel rows 1..20.
        For vT = 0 To 20
            Dim vCR As New ColumnDefinition()
            ' The label column takes 3/25 of the window width and each stat column 1/25, so the 21
            ' columns fill 23/25.
            If vT = 0 Then vCR.Width = New GridLength((glSeasonW.ActualWidth / 25) * 3) Else vCR.Width = New GridLength(glSeasonW.ActualWidth / 25)
            ' In game mode the G column is hidden by giving it zero width.
            If mGameNo > 0 Then If vT = 1 Then vCR.Width = New GridLength(0)
            mG.ColumnDefinitions.Add(vCR)
            Dim valign As String = "LB" : If vT > 0 Then valign = "CB"
            AddGridTB(mG, vcol(vT), Brushes.Black, mG.RowDefinitions.Count - 1, vT, valign, 11, 1, 1, "", "")
        Next vT
        'top level group of pitching inputs
        If mLR = 0 Then
            ' Single layout: current, input and new-total rows for the overall split, with input
            ' boxes tagged "TT".
            AddGridRow(mG, vROWH)
            AddGridTB(mG, "  Top Level", Brushes.Black, mG.RowDefinitions.Count - 1, 0, "LB", 11, 1, 1, "", "")
            For vT = 1 To 20
                Dim vstr As String = Format(mTopLevel(vT, 0), "")
                ' IP is shown through GetRem with one decimal, and typed IP is passed through
                ' FindRem, so the stored form differs from the displayed one.
                If vT = 8 Then vstr = Format(GetRem(mTopLevel(vT, 0)), "##0.0")
                AddGridTB(mG, vstr, Brushes.Black, mG.RowDefinitions.Count - 1, vT, "C2", 11, 1, 1, "", "")
            Next vT
            AddGridRow(mG, vROWH)
            AddGridTB(mG, "  Input Line", Brushes.Black, mG.RowDefinitions.Count - 1, 0, "L", 11, 1, 1, "", "")
            For vT = 1 To 20
                Dim vSL As New TextBox
                vSL.FontSize = GetFontSize(11, False)
                vSL.Foreground = Brushes.Black : vSL.TextAlignment = TextAlignment.Center
                Dim vstr As String = Format(mTopLevel(vT, 1), "")
                If vT = 8 Then vstr = Format(GetRem(mTopLevel(vT, 1)), "##0.0")
                ' Text is set before the handler is attached, so filling the box does not trigger
                ' a recompute.
                vSL.Text = vstr : vSL.Margin = New Thickness(2)
                Grid.SetRow(vSL, mG.RowDefinitions.Count - 1) : Grid.SetColumn(vSL, vT)
                ' The tag "TT" plus the row number links this box to the totals TextBlock given
                ' the same tag just below.
                AddHandler vSL.TextChanged, AddressOf TopLevelChangedP : vSL.Tag = "TT" & Format(vT, "")
                mG.Children.Add(vSL)
            Next vT
            AddGridRow(mG, vROWH)
            AddGridTB(mG, "  New Totals", Brushes.Black, mG.RowDefinitions.Count - 1, 0, "LB", 11, 1, 1, "", "")
            For vT = 1 To 20
                Dim vstr As String = Format(mTopLevel(vT, 2), "")
                If vT = 8 Then vstr = Format(GetRem(mTopLevel(vT, 2)), "##0.0")
                ' This tag is how TopLevelChangedP finds the cell to refresh.
                AddGridTB(mG, vstr, Brushes.Black, mG.RowDefinitions.Count - 1, vT, "C2", 11, 1, 1, "TT" & Format(vT, ""), "")
            Next vT
        Else
            ' Split layout: RHB uses columns 3 to 5 and LHB columns 6 to 8. No overall input row
            ' is drawn, so adjustments go only into columns 4 and 7.
            AddGridRow(mG, vROWH)
            AddGridTB(mG, "  vs RHB", Brushes.Black, mG.RowDefinitions.Count - 1, 0, "LB", 11, 1, 1, "", "")
            For vT = 1 To 20
                Dim vstr As String = Format(mTopLevel(vT, 3), "")
                If vT = 8 Then vstr = Format(GetRem(mTopLevel(vT, 3)), "##0.0")
                AddGridTB(mG, vstr, Brushes.Black, mG.RowDefinitions.Count - 1, vT, "C2", 11, 1, 1, "", "")
            Next vT
            AddGridRow(mG, vROWH)
            AddGridTB(mG, "  Input Line", Brushes.Black, mG.RowDefinitions.Count - 1, 0, "L", 11, 1, 1, "", "")
            For vT = 1 To 20
                Dim vSL As New TextBox
                vSL.FontSize = GetFontSize(11, False)
                vSL.Foreground = Brushes.Black : vSL.TextAlignment = TextAlignment.Center
                Dim vstr As String = Format(mTopLevel(vT, 4), "")
                If vT = 8 Then vstr = Format(GetRem(mTopLevel(vT, 4)), "##0.0")
                vSL.Text = vstr : vSL.Margin = New Thickness(2)
                Grid.SetRow(vSL, mG.RowDefinitions.Count - 1) : Grid.SetColumn(vSL, vT)
                ' The "TR" prefix routes this edit to column 4, with its total in column 5.
                AddHandler vSL.TextChanged, AddressOf TopLevelChangedP : vSL.Tag = "TR" & Format(vT, "")
                mG.Children.Add(vSL)
            Next vT
            AddGridRow(mG, vROWH)
            AddGridTB(mG, "  New Totals", Brushes.Black, mG.RowDefinitions.Count - 1, 0, "LB", 11, 1, 1, "", "")
            For vT = 1 To 20
                Dim vstr As String = Format(mTopLevel(vT, 5), "")
                If vT = 8 Then vstr = Format(GetRem(mTopLevel(vT, 5)), "##0.0")
                AddGridTB(mG, vstr, Brushes.Black, mG.RowDefinitions.Count - 1, vT, "C2", 11, 1, 1, "TR" & Format(vT, ""), "")
            Next vT
            AddGridRow(mG, vROWH)
            AddGridTB(mG, "  vs LHB", Brushes.Black, mG.RowDefinitions.Count - 1, 0, "LB", 11, 1, 1, "", "")
            For vT = 1 To 20
                Dim vstr As String = Format(mTopLevel(vT, 6), "")
                If vT = 8 Then vstr = Format(GetRem(mTopLevel(vT, 6)), "##0.0")
                AddGridTB(mG, vstr, Brushes.Black, mG.RowDefinitions.Count - 1, vT, "C2", 11, 1, 1, "", "")
            Next vT
            AddGridRow(mG, vROWH)
            AddGridTB(mG, "  Input Line", Brushes.Black, mG.RowDefinitions.Count - 1, 0, "L", 11, 1, 1, "", "")
            For vT = 1 To 20
                Dim vSL As New TextBox
                vSL.FontSize = GetFontSize(11, False)
                vSL.Foreground = Brushes.Black : vSL.TextAlignment = TextAlignment.Center
                Dim vstr As String = Format(mTopLevel(vT, 7), "")
                If vT = 8 Then vstr = Format(GetRem(mTopLevel(vT, 7)), "##0.0")
                vSL.Text = vstr : vSL.Margin = New Thickness(2)
                Grid.SetRow(vSL, mG.RowDefinitions.Count - 1) : Grid.SetColumn(vSL, vT)
                ' The "TL" prefix routes this edit to column 7, with its total in column 8.
                AddHandler vSL.TextChanged, AddressOf TopLevelChangedP : vSL.Tag = "TL" & Format(vT, "")
                mG.Children.Add(vSL)
            Next vT
            AddGridRow(mG, vROWH)
            AddGridTB(mG, "  New Totals", Brushes.Black, mG.RowDefinitions.Count - 1, 0, "LB", 11, 1, 1, "", "")
            For vT = 1 To 20
                Dim vstr As String = Format(mTopLevel(vT, 8), "")
                If vT = 8 Then vstr = Format(GetRem(mTopLevel(vT, 8)), "##0.0")
                AddGridTB(mG, vstr, Brushes.Black, mG.RowDefinitions.Count - 1, vT, "C2", 11, 1, 1, "TL" & Format(vT, ""), "")
            Next vT

        End If
        ' The post button sits in its own centred StackPanel, appended below the grid in the same
        ' panel.
        Dim vstk As New StackPanel
        vstk.Orientation = Orientation.Horizontal : vstk.HorizontalAlignment = HorizontalAlignment.Center
        vstk.Children.Add(AddButton(" Post Stat Adjustments ", "", 995, 0, 0, True, False, False, True, 1, False, 0, 1, False, False, False))
        glSeasonW.stk_playerstats.Children.Add(vstk)
    End Sub
    Private Sub TopLevelChangedP(ByVal sender As Object, ByVal e As TextChangedEventArgs)
        ' The tag has the form prefix plus row, for example "TR12": the prefix picks the split and
        ' the rest gives row 12.
        Dim vTAG As Object = CType(sender, FrameworkElement).Tag
        Dim vS As Integer = Val(Right(vTAG, Len(vTAG) - 2))
        Dim vI As Integer = 0
        ' Val yields 0 for empty or non-numeric text, so clearing a box resets that adjustment to
        ' zero.
        Dim vVAL As Single = Val(sender.text)
        ' IP input is converted by FindRem before storing, matching the GetRem used for display.
        If vS = 8 Then vVAL = FindRem(vVAL)
        Select Case Left(vTAG, 2)
            Case "TT"
                mTopLevel(vS, 1) = vVAL
                ' Example: current 5 with 2 typed gives a new total of 7; retyping replaces the
                ' adjustment rather than adding to it.
                mTopLevel(vS, 2) = mTopLevel(vS, 0) + mTopLevel(vS, 1) : vI = 2
            Case "TR"
                mTopLevel(vS, 4) = vVAL
                mTopLevel(vS, 5) = mTopLevel(vS, 3) + mTopLevel(vS, 4) : vI = 5
            Case "TL"
                mTopLevel(vS, 7) = vVAL
                mTopLevel(vS, 8) = mTopLevel(vS, 6) + mTopLevel(vS, 7) : vI = 8
        End Select
        ' Only TextBlocks are checked, so the TextBox carrying the same tag is skipped; the first
        ' matching TextBlock is updated.
        With mG : Dim vTB As TextBlock
            For vR As Integer = 0 To .Children.Count - 1
                If .Children(vR).GetType.FullName = GetType(TextBlock).FullName Then
                    vTB = CType(.Children(vR), TextBlock)
                    If vTB.Tag = vTAG Then
                        Dim sVal As String = Format(mTopLevel(vS, vI), "")
                        If vS = 8 Then sVal = Format(GetRem(mTopLevel(vS, vI)), "##0.0")
                        vTB.Text = sVal : Exit For
                    End If
                End If
            Next vR
        End With
    End Sub
    Public Sub PostPitchStats()
        Dim vT As Integer
        ' Row 1 (G) is skipped. Split adjustments are added into the overall adjustment: for
        ' example, 2 SO vs RHB and 1 vs LHB with 0 overall gives 3 in column 1.
        For vT = 2 To 20
            mTopLevel(vT, 1) += mTopLevel(vT, 4) + mTopLevel(vT, 7)
        Next vT
        If mGameNo > 0 Then
            With glLogP(mGameLog)
                Dim vstr As String = "0506080903041011121314151617181920252421"
                ' Only rows 4 to 20 go into the log line, so G, GS and CG adjustments never reach
                ' it.
                For vT = 4 To 20
                    .Data(Val(Mid(vstr, 1 + (vT - 1) * 2, 2))) += mTopLevel(vT, 1)
                Next vT
            End With
            With glGA(0).Team(mgameTeam).PitchStats(mGameStat)
                ' A decision is assigned only when exactly 1 is typed. Any other value leaves the
                ' schedule unchanged, and an existing decision is never cleared here.
                If mTopLevel(5, 1) = 1 Then glScheduleDB(glGA(0).id).wp = glData.PID
                If mTopLevel(6, 1) = 1 Then glScheduleDB(glGA(0).id).LP = glData.PID
                If mTopLevel(7, 1) = 1 Then glScheduleDB(glGA(0).id).sP = glData.PID
                ' Split 0 reads column 1, which now includes the split amounts, while splits 1 and
                ' 2 read columns 4 and 7.
                For vP As Integer = 0 To 2
                    .IP(vP) += mTopLevel(8, 1 + (vP * 3))
                    .Hits(0, vP) += mTopLevel(9, 1 + (vP * 3))
                    .r(vP) += mTopLevel(10, 1 + (vP * 3))
                    .eR(vP) += mTopLevel(11, 1 + (vP * 3))
                    .Hits(4, vP) += mTopLevel(12, 1 + (vP * 3))
                    .BB(vP) += mTopLevel(13, 1 + (vP * 3))
                    .IBB(vP) += mTopLevel(14, 1 + (vP * 3))
                    .k(vP) += mTopLevel(15, 1 + (vP * 3))
                    .HBP(vP) += mTopLevel(16, 1 + (vP * 3))
                    .wp(vP) += mTopLevel(17, 1 + (vP * 3))
                    .Balk(vP) += mTopLevel(18, 1 + (vP * 3))
                    .DP(vP) += mTopLevel(19, 1 + (vP * 3))
                    .BF(vP) += mTopLevel(20, 1 + (vP * 3))
                Next vP
            End With
            ' The same amounts go into entry 0 of the team's PitchStats, keeping it in step with
            ' the pitcher's line.
            With glGA(0).Team(mgameTeam).PitchStats(0)
                For vP As Integer = 0 To 2
                    .IP(vP) += mTopLevel(8, 1 + (vP * 3))
                    .Hits(0, vP) += mTopLevel(9, 1 + (vP * 3))
                    .r(vP) += mTopLevel(10, 1 + (vP * 3))
                    .eR(vP) += mTopLevel(11, 1 + (vP * 3))
                    .Hits(4, vP) += mTopLevel(12, 1 + (vP * 3))
                    .BB(vP) += mTopLevel(13, 1 + (vP * 3))
                    .IBB(vP) += mTopLevel(14, 1 + (vP * 3))
                    .k(vP) += mTopLevel(15, 1 + (vP * 3))
                    .HBP(vP) += mTopLevel(16, 1 + (vP * 3))
                    .wp(vP) += mTopLevel(17, 1 + (vP * 3))
                    .Balk(vP) += mTopLevel(18, 1 + (vP * 3))
                    .DP(vP) += mTopLevel(19, 1 + (vP * 3))
                    .BF(vP) += mTopLevel(20, 1 + (vP * 3))
                Next vP
            End With
            glData.RTSGame = 0 : Save_GA_New(False)
        End If
        ' The season tables are updated in both modes. EditPitching then reloads, its ReDim clears
        ' the inputs, and the editor is redrawn from the stored values.
        PostPTStatsP() : PostPStatsP() : PostTStatsP()
        EditPitching(mGameNo)
    End Sub

    '
    '---player total stats with vs. L/R
    '
    Public Sub PostPTStatsP()
        ' Finds the player's slot for the current team, or claims the first empty one (TeamPT 0)
        ' with a new collection whose index is recorded. If all six slots hold other teams, vPS
        ' stays 0.
        Dim vPS As Integer = 0
        For vT = 0 To 5
            If glUIDDB(glData.PID).TeamPT(vT) = glData.PlayerTeam Then vPS = glUIDDB(glData.PID).TeamPS(vT) : Exit For
            If glUIDDB(glData.PID).TeamPT(vT) = 0 Then
                glPTStatsP.Add(New c_Stats3_COL(45, 2, glConfDB.Count - 1))
                vPS = glPTStatsP.Count - 1
                glUIDDB(glData.PID).TeamPT(vT) = glData.PlayerTeam
                glUIDDB(glData.PID).TeamPS(vT) = vPS
                Exit For
            End If
        Next vT
        ' For each split, adjustments are added four times: to the team's conference and to
        ' conference 0, each in the player's entry and in entry 0.
        For vvT = 0 To 2
            Dim vconf As Integer = glTeamsDB(glData.PlayerTeam).Conf
            For vL As Integer = 1 To 2
                If vL = 2 Then vconf = 0
                For vT = 1 To 2
                    Dim vps2 As Integer = 0
                    If vT = 2 Then vps2 = 0 Else vps2 = vPS
                    ' Data(1) and Data(2) are stamped with the player and team on every pass,
                    ' entry 0 included.
                    glPTStatsP(vps2).Data(1, vvT, vconf) = glData.PID
                    glPTStatsP(vps2).Data(2, vvT, vconf) = glData.PlayerTeam
                    For vTT = 1 To 20
                        Dim vIndex As Integer = Val(Mid("0506080903041011121314151617181920252421", 1 + (vTT - 1) * 2, 2))
                        ' Split vvT reads its adjustment column 1 + vvT*3, i.e. 1, 4 or 7.
                        glPTStatsP(vps2).Data(vIndex, vvT, vconf) += mTopLevel(vTT, 1 + vvT * 3)
                    Next vTT
                    ' Data(22) = 9 × ER (Data 14) / (Data 11 / 3). For example, 4 ER with Data(11)
                    ' = 27 gives 36 / 9 = 4. When the divisor is zero, the old value is kept.
                    Dim T1 As Single = 9 * glPTStatsP(vps2).Data(11 + 3, vvT, vconf)
                    Dim T2 As Single = glPTStatsP(vps2).Data(8 + 3, vvT, vconf) / 3
                    If T2 > 0 Then glPTStatsP(vps2).Data(19 + 3, vvT, vconf) = T1 / T2
                    ' Data(23) = (H in Data 12 + BB in Data 16) / (Data 11 / 3).
                    T1 = glPTStatsP(vps2).Data(9 + 3, vvT, vconf) + glPTStatsP(vps2).Data(13 + 3, vvT, vconf)
                    T2 = glPTStatsP(vps2).Data(8 + 3, vvT, vconf) / 3
                    If T2 > 0 Then glPTStatsP(vps2).Data(20 + 3, vvT, vconf) = T1 / T2
                    ' Data(26) = SO (Data 18) / BB (Data 16).
                    T1 = glPTStatsP(vps2).Data(15 + 3, vvT, vconf)
                    T2 = glPTStatsP(vps2).Data(13 + 3, vvT, vconf)
                    If T2 > 0 Then glPTStatsP(vps2).Data(23 + 3, vvT, vconf) = T1 / T2
                    ' Data(27) = 9 × SO / (Data 11 / 3).
                    T1 = glPTStatsP(vps2).Data(15 + 3, vvT, vconf) * 9
                    T2 = glPTStatsP(vps2).Data(8 + 3, vvT, vconf) / 3
                    If T2 > 0 Then glPTStatsP(vps2).Data(24 + 3, vvT, vconf) = T1 / T2
                    ' Data(28) = Data(11) / G (Data 5).
                    T1 = glPTStatsP(vps2).Data(8 + 3, vvT, vconf)
                    T2 = glPTStatsP(vps2).Data(2 + 3, vvT, vconf)
                    If T2 > 0 Then glPTStatsP(vps2).Data(25 + 3, vvT, vconf) = T1 / T2
                Next vT
            Next vL
        Next vvT
    End Sub
    Public Sub PostPStatsP()
        ' A PitchID of 0 means the player has no entry yet; a new one is appended and its index
        ' stored.
        Dim vPS As Integer = glUIDDB(glData.PID).PitchID
        If vPS = 0 Then
            glPStatsP.Add(New c_Stats3_COL(45, 2, glConfDB.Count - 1))
            vPS = glPStatsP.Count - 1
            glUIDDB(glData.PID).PitchID = vPS
        End If
        For vvT = 0 To 2
            Dim vconf As Integer = glTeamsDB(glData.PlayerTeam).Conf
            For vL As Integer = 1 To 2
                If vL = 2 Then vconf = 0
                For vT = 1 To 2
                    Dim vps2 As Integer = 0
                    If vT = 2 Then vps2 = 0 Else vps2 = vPS
                    With glPStatsP(vps2)
                        .Data(1, vvT, vconf) = glData.PID
                        .Data(2, vvT, vconf) = glData.PlayerTeam
                        ' Only rows 1 to 17 are added here, so BLK, DP and BF (rows 18 to 20)
                        ' reach this table only through its derived values, unlike in
                        ' PostPTStatsP.
                        For vTT = 1 To 17
                            .Data(Val(Mid("0506080903041011121314151617181920252421", 1 + (vTT - 1) * 2, 2)), vvT, vconf) += mTopLevel(vTT, 1 + vvT * 3)
                        Next vTT
                        ' Same derived ratios as in PostPTStatsP, recomputed from this table's
                        ' updated counts.
                        Dim T1 As Single = 9 * glPStatsP(vps2).Data(11 + 3, vvT, vconf)
                        Dim T2 As Single = glPStatsP(vps2).Data(8 + 3, vvT, vconf) / 3
                        If T2 > 0 Then glPStatsP(vps2).Data(19 + 3, vvT, vconf) = T1 / T2
                        T1 = glPStatsP(vps2).Data(9 + 3, vvT, vconf) + glPStatsP(vps2).Data(13 + 3, vvT, vconf)
                        T2 = glPStatsP(vps2).Data(8 + 3, vvT, vconf) / 3
                        If T2 > 0 Then glPStatsP(vps2).Data(20 + 3, vvT, vconf) = T1 / T2
                        T1 = glPStatsP(vps2).Data(15 + 3, vvT, vconf)
                        T2 = glPStatsP(vps2).Data(13 + 3, vvT, vconf)
                        If T2 > 0 Then glPStatsP(vps2).Data(23 + 3, vvT, vconf) = T1 / T2
                        T1 = glPStatsP(vps2).Data(15 + 3, vvT, vconf) * 9
                        T2 = glPStatsP(vps2).Data(8 + 3, vvT, vconf) / 3
                        If T2 > 0 Then glPStatsP(vps2).Data(24 + 3, vvT, vconf) = T1 / T2
                        T1 = glPStatsP(vps2).Data(8 + 3, vvT, vconf)
                        T2 = glPStatsP(vps2).Data(2 + 3, vvT, vconf)
                        If T2 > 0 Then glPStatsP(vps2).Data(25 + 3, vvT, vconf) = T1 / T2
                    End With
                Next vT
            Next vL
        Next vvT
    End Sub
    Public Sub PostTStatsP()
        ' Writes to the team's own entry and to entry 0, without stamping the player or team ids.
        Dim vPlayerTeamT As Integer = glData.PlayerTeam
        For vvT = 0 To 2
            Dim vconf As Integer = glTeamsDB(glData.PlayerTeam).Conf
            For vL As Integer = 1 To 2
                If vL = 2 Then vconf = 0
                For vT = 1 To 2
                    If vT = 2 Then vPlayerTeamT = 0 Else vPlayerTeamT = glData.PlayerTeam
                    With glTStatsP(vPlayerTeamT)
                        ' As in PostPStatsP, only rows 1 to 17 are added.
                        For vTT = 1 To 17
                            .Data(Val(Mid("0506080903041011121314151617181920252421", 1 + (vTT - 1) * 2, 2)), vvT, vconf) += mTopLevel(vTT, 1 + vvT * 3)
                        Next vTT
                        ' Same derived ratios again, recomputed from the team table's totals.
                        Dim T1 As Single = 9 * glTStatsP(vPlayerTeamT).Data(11 + 3, vvT, vconf)
                        Dim T2 As Single = glTStatsP(vPlayerTeamT).Data(8 + 3, vvT, vconf) / 3
                        If T2 > 0 Then glTStatsP(vPlayerTeamT).Data(19 + 3, vvT, vconf) = T1 / T2
                        T1 = glTStatsP(vPlayerTeamT).Data(9 + 3, vvT, vconf) + glTStatsP(vPlayerTeamT).Data(13 + 3, vvT, vconf)
                        T2 = glTStatsP(vPlayerTeamT).Data(8 + 3, vvT, vconf) / 3
                        If T2 > 0 Then glTStatsP(vPlayerTeamT).Data(20 + 3, vvT, vconf) = T1 / T2
                        T1 = glTStatsP(vPlayerTeamT).Data(15 + 3, vvT, vconf)
                        T2 = glTStatsP(vPlayerTeamT).Data(13 + 3, vvT, vconf)
                        If T2 > 0 Then glTStatsP(vPlayerTeamT).Data(23 + 3, vvT, vconf) = T1 / T2
                        T1 = glTStatsP(vPlayerTeamT).Data(15 + 3, vvT, vconf) * 9
                        T2 = glTStatsP(vPlayerTeamT).Data(8 + 3, vvT, vconf) / 3
                        If T2 > 0 Then glTStatsP(vPlayerTeamT).Data(24 + 3, vvT, vconf) = T1 / T2
                        T1 = glTStatsP(vPlayerTeamT).Data(8 + 3, vvT, vconf)
                        T2 = glTStatsP(vPlayerTeamT).Data(2 + 3, vvT, vconf)
                        If T2 > 0 Then glTStatsP(vPlayerTeamT).Data(25 + 3, vvT, vconf) = T1 / T2
                    End With
                Next vT
            Next vL
        Next vvT
    End Sub
End Module
