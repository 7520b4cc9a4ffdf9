' Lets the user adjust one batter's stats, either for a single game or for the current team's
' season totals, and posts the changes into the game record, the player-team, player and team stat
' stores. EditBatting loads the starting values into mTopLevel through SetInitialStats and then
' builds the grid with ShowBatEdit. While the user types, TopLevelChanged keeps each New Totals
' cell equal to the loaded value plus the typed adjustment. PostBatStats adds the adjustments,
' recomputes the derived rates in each store and calls EditBatting again, so the screen reloads
' with empty inputs. All routines read glData.PID and glData.PlayerTeam and share the module
' fields, so loading must run before drawing or posting.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Edit_Batting
    ''' <summary>
    ''' Rows 1 to 17 follow the grid columns G through GDP, and row 0 is unused. Columns come in
    ''' three groups of three for top level, vs RHP and vs LHP. Column x*3 holds the loaded value,
    ''' x*3+1 the typed adjustment and x*3+2 the new total, so for vs LHP these are columns 6, 7 and
    ''' 8.
    ''' </summary>
    Private mTopLevel(,) As Single
    Private mG As Grid
    ''' <summary>
    ''' Zero means season mode for the current team. A positive value selects that game's log entry
    ''' and the player's in-game stat line.
    ''' </summary>
    Private mGameNo As Integer = 0
    Private mGameTeamID As Integer = 0
    ''' <summary>
    ''' Index into glGA(0).Team, taken from field 53 of the player's log entry. mGameLog and
    ''' mGameStat are not cleared before their searches, so they keep their previous values when
    ''' nothing matches.
    ''' </summary>
    Private mgameTeam As Integer = 0
    Private mGameLog As Integer = 0
    Private mGameStat As Integer = 0
    ''' <summary>
    ''' SetInitialStats sets this to the sum of all split values, so any nonzero split stat switches
    ''' the grid to split rows.
    ''' </summary>
    Private mLR As Integer = 0 ' 1 = Split Stats, 0 = Top Level Only
    ''' <summary>
    ''' Loading must come before drawing, because ShowBatEdit reads mTopLevel, mLR and mGameNo as
    ''' SetInitialStats leaves them. Called with no argument, it opens season mode.
    ''' </summary>
    Public Sub EditBatting(Optional iGame As Integer = 0)
        mGameNo = iGame
        SetInitialStats()
        ShowBatEdit()

    End Sub
    Public Sub SetInitialStats()
        ' Reset first. Season mode never adds to it, so season mode always shows the single Top
        ' Level row.
        mLR = 0
        If mGameNo > 0 Then
            'Determine Initial Stats
            'Get IDs
            mgameTeam = 0 ' Vis/Home
            mGameTeamID = 0 'Master DB ID for Mascot
            ' Element 0 of the player's log index holds the entry count. Elements 1 to that count
            ' are indexes into glLogB, which are scanned for the entry whose field 1 equals the
            ' game number.
            Dim iC As Integer = CInt(glLogB_Index(glData.PID).Data(0))
            For x As Integer = 1 To iC
                Dim i As Integer = glLogB_Index(glData.PID).Data(x)
                If glLogB(i).Data(1) = mGameNo Then
                    mgameTeam = glLogB(i).Data(53)
                    mGameTeamID = glGA(0).Team(mgameTeam).id
                    mGameLog = i
                    Exit For
                End If
            Next
            ' The array is recreated on each load, which discards any adjustments typed earlier.
            mTopLevel = New Single(17, 8) {}
            With glGA(0)
                ' Slot 0 is skipped because PostBatStats treats BatStats(0) as the team line. Each
                ' other slot's id is mapped through BatRosterID to a glBattersDB row, and that
                ' row's UID is compared with the player.
                For x As Integer = 1 To .Team(mgameTeam).BatStats.Count - 1
                    Dim BRID As Integer = .Team(mgameTeam).BatRosterID(.Team(mgameTeam).BatStats(x).id)
                    Dim PID As Integer = glBattersDB(BRID).UID
                    If PID = glData.PID Then
                        mGameStat = x
                        Exit For
                    End If
                Next
            End With
            ' Each split x fills only column x*3. Row 1 (G) stays zero in game mode. Hits(0,x),
            ' (2,x), (3,x) and (4,x) go to the H, 2B, 3B and HR rows, and Hits(1,x) is not copied.
            With glGA(0).Team(mgameTeam).BatStats(mGameStat)
                For x As Integer = 0 To 2
                    mTopLevel(2, x * 3) = .AB(x)
                    mTopLevel(3, x * 3) = .Runs(x)
                    mTopLevel(4, x * 3) = .Hits(0, x)
                    mTopLevel(5, x * 3) = .Hits(2, x)
                    mTopLevel(6, x * 3) = .Hits(3, x)
                    mTopLevel(7, x * 3) = .Hits(4, x)
                    mTopLevel(8, x * 3) = .RBI(x)
                    mTopLevel(9, x * 3) = .sB(x)
                    mTopLevel(10, x * 3) = .CS(x)
                    mTopLevel(11, x * 3) = .BB(x)
                    mTopLevel(12, x * 3) = .K(x)
                    mTopLevel(13, x * 3) = .sH(x)
                    mTopLevel(14, x * 3) = .sF(x)
                    mTopLevel(15, x * 3) = .IBB(x)
                    mTopLevel(16, x * 3) = .HBP(x)
                    mTopLevel(17, x * 3) = .GDP(x)
                Next
            End With
            ' New totals start equal to the loaded values. mLR adds up every vs RHP and vs LHP
            ' value; for example, 3 AB vs RHP makes mLR at least 3, and the grid then shows split
            ' rows.
            For z As Integer = 1 To 17
                mTopLevel(z, 2) = mTopLevel(z, 0)
                mTopLevel(z, 5) = mTopLevel(z, 3)
                mTopLevel(z, 8) = mTopLevel(z, 6)
                mLR += mTopLevel(z, 3)
                mLR += mTopLevel(z, 6)
            Next
        Else
            'Determine Bat Stat Record for PID
            Dim iBT As Integer = 0
            ' If no slot holds the current team, iBT stays 0 and the totals start at zero.
            For x As Integer = 0 To 5
                If glUIDDB(glData.PID).TeamBT(x) = glData.PlayerTeam Then
                    iBT = glUIDDB(glData.PID).TeamBS(x)
                    Exit For
                End If
            Next
            mTopLevel = New Single(17, 8) {}
            ' Holds two-digit Data indexes for rows 1 to 17, where row z reads characters 2z-1 and
            ' 2z. So G maps to 3, AB to 4, H to 6, SO to 14, SH to 19 and GDP to 23.
            Dim zc As String = "0304050607080910111213141920212223"
            ' Only split 0 and conference slot 0 are read, so columns 3 to 8 stay zero in season
            ' mode.
            If iBT > 0 Then
                For z As Integer = 1 To 17
                    mTopLevel(z, 0) = glPTStatsB(iBT).Data(Val(Mid(zc, 1 + ((z - 1) * 2), 2)), 0, 0)
                    mTopLevel(z, 2) = glPTStatsB(iBT).Data(Val(Mid(zc, 1 + ((z - 1) * 2), 2)), 0, 0)
                Next
            End If
        End If
    End Sub
    Public Sub ShowBatEdit()
        ' The panel is cleared each time, so a reload after posting replaces both the grid and the
        ' button.
        glSeasonW.stk_playerstats.Children.Clear()
        mG = New Grid
        glSeasonW.stk_playerstats.Children.Add(mG)
        mG.Background = New SolidColorBrush(Colors.Black)
        mG.Background.Opacity = 0.1

        ' Row height is one thirtieth of the window height. Column widths below are 1/22 of the
        ' window width, and the label column is three times wider.
        Dim hHead As Single = glSeasonW.ActualHeight / 30
        mG.Children.Clear()
        mG.Margin = New Thickness(5)
        mG.RowDefinitions.Clear()
        mG.ColumnDefinitions.Clear()
        Dim rrHead As New RowDefinition
        rrHead.Height = New GridLength(hHead, GridUnitType.Pixel)
        If mGameNo > 0 Then
            'Show game Header
            AddGridRow(mG, hHead)
            ' Team 0 is shown before the @ and Team 1 after it. The date text follows, taken from
            ' the schedule entry indexed by glGA(0).id.
            Dim gHead As String = fGetNameT(glGA(0).Team(0).id) & " @ " & fGetNameT(glGA(0).Team(1).id)
            gHead &= ", " & fGetDayName(fGetDay(glScheduleDB(glGA(0).id).Day, glScheduleDB(glGA(0).id).Month, glScheduleDB(glGA(0).id).Year)) & " " & fGetTH(glScheduleDB(glGA(0).id).Day) & " " & fGetMonth(glScheduleDB(glGA(0).id).Month)
            AddGridTB(mG, gHead, Brushes.Black, 0, 0, "CB", 11, 1, 20)
        Else
            AddGridRow(mG, hHead)
            AddGridTB(mG, "Stats for " & fGetNameT(glData.PlayerTeam), Brushes.Black, mG.RowDefinitions.Count - 1, 0, "CB", 11, 1, 20)
        End If
        ' The column header row is added here with rrHead rather than AddGridRow. It comes after
        ' the title row, so it becomes row 1.
        mG.RowDefinitions.Add(rrHead)
        ' The leading separator yields an empty first entry, so defs has 18 items that line up
        ' with grid columns 0 to 17.
        Dim defs() As String = Split("*G*AB*R*H*2B*3B*HR*RBI*SB*CS*BB*SO*SH*SF*IBB*HBP*GDP", "*")
        For y As Integer = 0 To 17
            Dim ccHead As New ColumnDefinition
            Select Case y
                Case 0
                    ccHead.Width = New GridLength((glSeasonW.ActualWidth / 22) * 3)
                Case Else
                    ccHead.Width = New GridLength((glSeasonW.ActualWidth / 22))
            End Select
            ' In game mode the G column gets zero width, which also hides its input box, since
            ' game loading never fills row 1.
            If mGameNo > 0 Then
                If y = 1 Then
                    ccHead.Width = New GridLength(0)
                End If
            End If
            mG.ColumnDefinitions.Add(ccHead)
            Dim fmat As String = "LB"
            If y > 0 Then
                fmat = "CB"
            End If
            AddGridTB(mG, defs(y), Brushes.Black, mG.RowDefinitions.Count - 1, y, fmat, 11, 1, 1)
        Next
        ' Each input row is followed by a New Totals row. Its TextBlocks carry the same tag as the
        ' TextBoxes above them, such as TT4, and TopLevelChanged uses that tag to find the cell to
        ' refresh.
        If mLR = 0 Then
            AddGridRow(mG, hHead)
            AddGridTB(mG, "  Top Level", Brushes.Black, mG.RowDefinitions.Count - 1, 0, "LB", 11, 1, 1)
            For x = 1 To 17
                AddGridTB(mG, Format(mTopLevel(x, 0), ""), Brushes.Black, mG.RowDefinitions.Count - 1, x, "C2", 11, 1, 1)
            Next
            AddGridRow(mG, hHead)
            AddGridTB(mG, "  Input Line", Brushes.Black, mG.RowDefinitions.Count - 1, 0, "L", 11, 1, 1)
            For x = 1 To 17
                Dim tRHP As New TextBox
                tRHP.FontSize = GetFontSize(11)
                tRHP.Foreground = Brushes.Black
                tRHP.TextAlignment = TextAlignment.Center
                tRHP.Text = Format(mTopLevel(x, 1), "")
                tRHP.Margin = New Thickness(2)
                Grid.SetRow(tRHP, mG.RowDefinitions.Count - 1)
                Grid.SetColumn(tRHP, x)
                ' Text is set before the handler is attached, so filling the box with its starting
                ' value does not fire a recompute.
                AddHandler tRHP.TextChanged, AddressOf TopLevelChanged
                tRHP.Tag = "TT" & Format(x, "")
                mG.Children.Add(tRHP)
            Next
            AddGridRow(mG, hHead)
            AddGridTB(mG, "  New Totals", Brushes.Black, mG.RowDefinitions.Count - 1, 0, "LB", 11, 1, 1)
            For x = 1 To 17
                AddGridTB(mG, Format(mTopLevel(x, 2), ""), Brushes.Black, mG.RowDefinitions.Count - 1, x, "C2", 11, 1, 1, "TT" & Format(x, ""))
            Next
        Else
            ' Split mode shows two groups of three rows, with input boxes bound to columns 4 and
            ' 7. The top-level adjustment column 1 gets no box here and is filled only when
            ' posting.
            AddGridRow(mG, hHead)
            AddGridTB(mG, "  vs RHP", Brushes.Black, mG.RowDefinitions.Count - 1, 0, "LB", 11, 1, 1)
            For x = 1 To 17
                AddGridTB(mG, Format(mTopLevel(x, 3), ""), Brushes.Black, mG.RowDefinitions.Count - 1, x, "C2", 11, 1, 1)
            Next
            AddGridRow(mG, hHead)
            AddGridTB(mG, "  Input Line", Brushes.Black, mG.RowDefinitions.Count - 1, 0, "L", 11, 1, 1)
            For x = 1 To 17
                Dim tRHP As New TextBox
                tRHP.FontSize = GetFontSize(11)
                tRHP.Foreground = Brushes.Black
                tRHP.TextAlignment = TextAlignment.Center
                tRHP.Text = Format(mTopLevel(x, 4), "")
                tRHP.Margin = New Thickness(2)
                Grid.SetRow(tRHP, mG.RowDefinitions.Count - 1)
                Grid.SetColumn(tRHP, x)
                AddHandler tRHP.TextChanged, AddressOf TopLevelChanged
                tRHP.Tag = "TR" & Format(x, "")
                mG.Children.Add(tRHP)
            Next
            AddGridRow(mG, hHead)
            AddGridTB(mG, "  New Totals", Brushes.Black, mG.RowDefinitions.Count - 1, 0, "LB", 11, 1, 1)
            For x = 1 To 17
                AddGridTB(mG, Format(mTopLevel(x, 5), ""), Brushes.Black, mG.RowDefinitions.Count - 1, x, "C2", 11, 1, 1, "TR" & Format(x, ""))
            Next
            AddGridRow(mG, hHead)
            AddGridTB(mG, "  vs LHP", Brushes.Black, mG.RowDefinitions.Count - 1, 0, "LB", 11, 1, 1)
            For x = 1 To 17
                AddGridTB(mG, Format(mTopLevel(x, 6), ""), Brushes.Black, mG.RowDefinitions.Count - 1, x, "C2", 11, 1, 1)
            Next
            AddGridRow(mG, hHead)
            AddGridTB(mG, "  Input Line", Brushes.Black, mG.RowDefinitions.Count - 1, 0, "L", 11, 1, 1)
            For x = 1 To 17
                Dim tRHP As New TextBox
                tRHP.FontSize = GetFontSize(11)
                tRHP.Foreground = Brushes.Black
                tRHP.TextAlignment = TextAlignment.Center
                tRHP.Text = Format(mTopLevel(x, 7), "")
                tRHP.Margin = New Thickness(2)
                Grid.SetRow(tRHP, mG.RowDefinitions.Count - 1)
                Grid.SetColumn(tRHP, x)
                AddHandler tRHP.TextChanged, AddressOf TopLevelChanged
                tRHP.Tag = "TL" & Format(x, "")
                mG.Children.Add(tRHP)
            Next
            AddGridRow(mG, hHead)
            AddGridTB(mG, "  New Totals", Brushes.Black, mG.RowDefinitions.Count - 1, 0, "LB", 11, 1, 1)
            For x = 1 To 17
                AddGridTB(mG, Format(mTopLevel(x, 8), ""), Brushes.Black, mG.RowDefinitions.Count - 1, x, "C2", 11, 1, 1, "TL" & Format(x, ""))
            Next
        End If
        Dim spTL As New StackPanel
        spTL.Orientation = Orientation.Horizontal
        spTL.HorizontalAlignment = HorizontalAlignment.Center
        ' The button sits in its own centred panel below the grid, not inside it.
        spTL.Children.Add(AddButton(" Post Stat Adjustments ", "", 996, 0, 0, True))
        glSeasonW.stk_playerstats.Children.Add(spTL)

    End Sub
    Private Sub TopLevelChanged(sender As Object, e As TextChangedEventArgs)
        Dim tTag As Object = CType(sender, FrameworkElement).Tag
        ' The tag is two letters followed by the column number; for example, TR12 gives iCol 12
        ' and group TR.
        Dim iCol As Integer = Val(Microsoft.VisualBasic.Right(tTag, Len(tTag) - 2))
        Dim iMode As Integer = 0
        Select Case Microsoft.VisualBasic.Left(tTag, 2)
            Case "TT"
                ' Val reads only the leading number of the typed text, so empty or non-numeric
                ' text counts as 0 and "3x" counts as 3.
                mTopLevel(iCol, 1) = Val(sender.text)
                mTopLevel(iCol, 2) = mTopLevel(iCol, 0) + mTopLevel(iCol, 1)
                iMode = 2
            Case "TR"
                mTopLevel(iCol, 4) = Val(sender.text)
                mTopLevel(iCol, 5) = mTopLevel(iCol, 3) + mTopLevel(iCol, 4)
                iMode = 5
            Case "TL"
                mTopLevel(iCol, 7) = Val(sender.text)
                mTopLevel(iCol, 8) = mTopLevel(iCol, 6) + mTopLevel(iCol, 7)
                iMode = 8
        End Select
        ' Scans the grid for the first TextBlock with the same tag; TextBoxes share the tag but
        ' the type check excludes them. For example, typing 2 in box TR6 with 5 loaded sets column
        ' 5 to 7, and that cell then shows 7.
        With mG
            For x = 0 To .Children.Count - 1
                If .Children(x).GetType.FullName = GetType(TextBlock).FullName Then
                    Dim tb As TextBlock = CType(.Children(x), TextBlock)
                    If tb.Tag = tTag Then
                        tb.Text = Format(mTopLevel(iCol, iMode), "")
                        Exit For
                    End If
                End If
            Next
        End With
    End Sub

    Public Sub PostBatStats()
        ' Split adjustments are folded into the top-level adjustment column so the overall totals
        ' include them. For example, 2 HR typed vs RHP and 1 vs LHP add 3 to row 7, column 1. Row
        ' 1 (G) is left out of this fold.
        For x = 2 To 17
            mTopLevel(x, 1) += mTopLevel(x, 4) + mTopLevel(x, 7)
        Next
        If mGameNo > 0 Then
            'Add to Log which B
            With glLogB(mGameLog)
                ' Lists indexes for rows 2 to 17 only (AB through GDP), read at offset (x-2)*2, so
                ' the G row is never written to the log.
                Dim CS As String = "04050607080910111213141920212223"
                For x = 2 To 17
                    .Data(Val(Mid(CS, 1 + ((x - 2) * 2), 2))) += mTopLevel(x, 1)
                Next
                ' Log field 25 is rebuilt from the updated AB, BB, HBP, SH and SF fields.
                .Data(25) = .Data(4) + .Data(13) + .Data(22) + .Data(19) + .Data(20)
            End With
            'Game Player Stats
            With glGA(0).Team(mgameTeam).BatStats(mGameStat)
                ' Each split uses its own adjustment column 1, 4 or 7. The same amounts are added
                ' to the player's line here and then to the team line in slot 0.
                For x As Integer = 0 To 2
                    .AB(x) += mTopLevel(2, 1 + (x * 3))
                    .Runs(x) += mTopLevel(3, 1 + (x * 3))
                    .Hits(0, x) += mTopLevel(4, 1 + (x * 3))
                    .Hits(2, x) += mTopLevel(5, 1 + (x * 3))
                    .Hits(3, x) += mTopLevel(6, 1 + (x * 3))
                    .Hits(4, x) += mTopLevel(7, 1 + (x * 3))
                    .RBI(x) += mTopLevel(8, 1 + (x * 3))
                    .sB(x) += mTopLevel(9, 1 + (x * 3))
                    .CS(x) += mTopLevel(10, 1 + (x * 3))
                    .BB(x) += mTopLevel(11, 1 + (x * 3))
                    .K(x) += mTopLevel(12, 1 + (x * 3))
                    .sH(x) += mTopLevel(13, 1 + (x * 3))
                    .sF(x) += mTopLevel(14, 1 + (x * 3))
                    .IBB(x) += mTopLevel(15, 1 + (x * 3))
                    .HBP(x) += mTopLevel(16, 1 + (x * 3))
                    .GDP(x) += mTopLevel(17, 1 + (x * 3))
                Next
            End With
            'Also for Team Total
            With glGA(0).Team(mgameTeam).BatStats(0)
                For x As Integer = 0 To 2
                    .AB(x) += mTopLevel(2, 1 + (x * 3))
                    .Runs(x) += mTopLevel(3, 1 + (x * 3))
                    .Hits(0, x) += mTopLevel(4, 1 + (x * 3))
                    .Hits(2, x) += mTopLevel(5, 1 + (x * 3))
                    .Hits(3, x) += mTopLevel(6, 1 + (x * 3))
                    .Hits(4, x) += mTopLevel(7, 1 + (x * 3))
                    .RBI(x) += mTopLevel(8, 1 + (x * 3))
                    .sB(x) += mTopLevel(9, 1 + (x * 3))
                    .CS(x) += mTopLevel(10, 1 + (x * 3))
                    .BB(x) += mTopLevel(11, 1 + (x * 3))
                    .K(x) += mTopLevel(12, 1 + (x * 3))
                    .sH(x) += mTopLevel(13, 1 + (x * 3))
                    .sF(x) += mTopLevel(14, 1 + (x * 3))
                    .IBB(x) += mTopLevel(15, 1 + (x * 3))
                    .HBP(x) += mTopLevel(16, 1 + (x * 3))
                    .GDP(x) += mTopLevel(17, 1 + (x * 3))
                Next
            End With
            ' The game is saved only in game mode, while the season stores below are updated in
            ' both modes.
            glData.RTSGame = 0
            Save_GA_New()
        End If
        ' These three routines read the same adjustment columns, so a game-mode posting changes
        ' the season stores as well as the game.
        PostPTStats()
        PostPStats()
        PostTStats()
        ' Reloading rebuilds mTopLevel from the stored values with empty inputs, so this screen
        ' does not post the same adjustments twice.
        EditBatting(mGameNo)
    End Sub
    Public Sub PostPTStats()
        ' Holds the glPTStatsB index for this player and team. It stays 0 when all six TeamBT
        ' slots hold other teams.
        Dim [iS] As Integer = 0
        For x = 0 To 5
            ' Slots are scanned in order. The scan stops at a match or at the first free slot
            ' (team 0), and a free slot gets a newly appended record whose index is stored back.
            If glUIDDB(glData.PID).TeamBT(x) = glData.PlayerTeam Then
                [iS] = glUIDDB(glData.PID).TeamBS(x)
                Exit For
            ElseIf glUIDDB(glData.PID).TeamBT(x) = 0 Then
                'First time create new one
                glPTStatsB.Add(New c_Stats3_COL(45, 2, glConfDB.Count - 1))
                [iS] = glPTStatsB.Count - 1
                glUIDDB(glData.PID).TeamBT(x) = glData.PlayerTeam
                glUIDDB(glData.PID).TeamBS(x) = [iS]
                Exit For
            End If
        Next
        ' For each split x, bc is first the team's conference and then 0. For each bc the
        ' adjustment goes to the player's record and then to record 0, so one posting touches four
        ' cells per split.
        For x = 0 To 2 'Total
            Dim bc As Integer = glTeamsDB(glData.PlayerTeam).Conf
            For y = 1 To 2 'Both Col 1
                If y = 2 Then
                    bc = 0
                End If
                For i = 1 To 2 'for Col 2
                    Dim isP As Integer = 0
                    If i = 2 Then
                        isP = 0
                    Else
                        isP = [iS]
                    End If
                    With glPTStatsB(isP)
                        .Data(1, x, bc) = glData.PID
                        .Data(2, x, bc) = glData.PlayerTeam
                        Dim CS As String = "0304050607080910111213141920212223"
                        ' Uses the same index string as season loading, with split x reading
                        ' adjustment column x*3+1.
                        For z = 1 To 17 'Add Stats
                            .Data(Val(Mid(CS, 1 + ((z - 1) * 2), 2)), x, bc) += mTopLevel(z, 1 + (x * 3))
                        Next
                        ' Field 15 is H/AB, using the mapping H=6, AB=4, 2B=7, 3B=8, HR=9, SB=11,
                        ' CS=12, BB=13, SH=19, SF=20, HBP=22, GDP=23. A zero denominator leaves
                        ' the earlier value in place rather than clearing it.
                        Dim nA As Single = .Data(6, x, bc)
                        Dim nB As Single = .Data(4, x, bc)
                        If nB > 0 Then
                            .Data(15, x, bc) = nA / nB
                        End If
                        ' Field 16 is (H+BB+HBP)/(AB+BB+SF+HBP). For example, 10 H, 4 BB and 1 HBP
                        ' over 40 AB and 1 SF give 15/46, about .326.
                        nA = .Data(6, x, bc) + .Data(13, x, bc) + .Data(22, x, bc)
                        nB = .Data(4, x, bc) + .Data(13, x, bc) + .Data(20, x, bc) + .Data(22, x, bc)
                        If nB > 0 Then
                            .Data(16, x, bc) = nA / nB
                        End If
                        ' Singles are H minus 2B, 3B and HR, and field 18 weights the four hit
                        ' types 1 to 4. For example, 10 H with 2 2B, 1 3B and 3 HR give 4 + 4 + 3
                        ' + 12 = 23, and field 17 over 40 AB is .575.
                        Dim itb As Integer = .Data(6, x, bc) - .Data(7, x, bc) - .Data(8, x, bc) - .Data(9, x, bc)
                        .Data(18, x, bc) = itb + (.Data(7, x, bc) * 2) + (.Data(8, x, bc) * 3) + (.Data(9, x, bc) * 4)
                        nA = .Data(18, x, bc)
                        nB = .Data(4, x, bc)
                        If nB > 0 Then
                            .Data(17, x, bc) = nA / nB
                        End If
                        ' Field 24 adds fields 16 and 17. Field 25 sums AB, BB, HBP, SH and SF.
                        .Data(24, x, bc) = .Data(16, x, bc) + .Data(17, x, bc)  '17
                        .Data(25, x, bc) = .Data(4, x, bc) + .Data(13, x, bc) + .Data(22, x, bc) + .Data(19, x, bc) + .Data(20, x, bc) 'IP In Outs
                        ' Field 26 is built up one term at a time and ends as AB minus H plus CS,
                        ' GDP, SH and SF.
                        .Data(26, x, bc) = .Data(4, x, bc) 'TB
                        .Data(26, x, bc) -= .Data(6, x, bc)
                        .Data(26, x, bc) += .Data(12, x, bc) 'MI
                        .Data(26, x, bc) += .Data(23, x, bc) 'AB
                        .Data(26, x, bc) += .Data(19, x, bc) 'NI
                        .Data(26, x, bc) += .Data(20, x, bc) 'SF
                        ' Field 27 is (H+BB)/(AB+BB) times field 18. Below, field 28 divides it by
                        ' field 3 (G), and field 29 is SB/(SB+CS).
                        nA = .Data(6, x, bc) + .Data(13, x, bc)
                        nB = .Data(4, x, bc) + .Data(13, x, bc)
                        If nB > 0 Then
                            .Data(27, x, bc) = (nA / nB) * .Data(18, x, bc) 'SLG
                        End If
                        nA = .Data(27, x, bc)
                        nB = .Data(3, x, bc)
                        If nB > 0 Then
                            .Data(28, x, bc) = nA / nB 'BPA
                        End If
                        nA = .Data(11, x, bc)
                        nB = .Data(11, x, bc) + .Data(12, x, bc)
                        If nB > 0 Then
                            .Data(29, x, bc) = nA / nB 'PPF
                        End If

                    End With
                Next
            Next
        Next
    End Sub
    Public Sub PostPStats()
        ' BatID 0 means the player has no glPStatsB record yet, so one is appended and its index
        ' is stored back on the player.
        Dim ip As Integer = glUIDDB(glData.PID).BatID
        If ip = 0 Then
            'Create New c_Stats3_COL for UID
            glPStatsB.Add(New c_Stats3_COL(45, 2, glConfDB.Count - 1))
            ip = glPStatsB.Count - 1
            glUIDDB(glData.PID).BatID = ip
        End If
        Dim CS As String = "0304050607080910111213141920212223"
        ' Same four-way posting as PostPTStats: the conference then slot 0, and the player's
        ' record then record 0, for each split.
        For l = 0 To 2
            Dim bc As Integer = glTeamsDB(glData.PlayerTeam).Conf
            For b = 1 To 2
                If b = 2 Then
                    bc = 0
                End If
                Dim isP As Integer = 0
                For v As Integer = 1 To 2
                    If v = 2 Then
                        isP = 0
                    Else
                        isP = ip
                    End If
                    With glPStatsB(isP)
                        .Data(1, l, bc) = glData.PID
                        .Data(2, l, bc) = glData.PlayerTeam
                        Dim nA As Single = 0
                        Dim nB As Single = 0
                        'Add in Stats
                        For z = 1 To 17
                            ' Uses the same index string and adjustment columns as PostPTStats, so
                            ' the player and player-team stores receive identical amounts.
                            .Data(Val(Mid(CS, 1 + ((z - 1) * 2), 2)), l, bc) += mTopLevel(z, 1 + (l * 3))
                        Next
                        'AVG
                        nA = .Data(6, l, bc)
                        nB = .Data(4, l, bc)
                        ' Each ratio below is written only when its denominator is positive, using
                        ' the same formulas as PostPTStats.
                        If nB > 0 Then .Data(15, l, bc) = nA / nB
                        'OBP
                        nA = .Data(6, l, bc) + .Data(13, l, bc) + .Data(22, l, bc)
                        nB = .Data(4, l, bc) + .Data(13, l, bc) + .Data(20, l, bc) + .Data(22, l, bc)
                        If nB > 0 Then .Data(16, l, bc) = nA / nB
                        'TB = A
                        Dim itb As Integer = .Data(6, l, bc) - .Data(7, l, bc) - .Data(8, l, bc) - .Data(9, l, bc)
                        .Data(18, l, bc) = itb + (.Data(7, l, bc) * 2) + (.Data(8, l, bc) * 3) + (.Data(9, l, bc) * 4)
                        'SLG = A / D
                        nA = .Data(18, l, bc)
                        nB = .Data(4, l, bc)
                        If nB > 0 Then .Data(17, l, bc) = nA / nB
                        '17
                        .Data(24, l, bc) = .Data(16, l, bc) + .Data(17, l, bc)
                        'IP
                        .Data(25, l, bc) = .Data(4, l, bc) + .Data(13, l, bc) + .Data(22, l, bc) + .Data(19, l, bc) + .Data(20, l, bc)
                        'TB
                        .Data(26, l, bc) = .Data(4, l, bc)
                        .Data(26, l, bc) -= .Data(6, l, bc)
                        .Data(26, l, bc) += .Data(12, l, bc)
                        .Data(26, l, bc) += .Data(23, l, bc)
                        .Data(26, l, bc) += .Data(19, l, bc)
                        .Data(26, l, bc) += .Data(20, l, bc)
                        'SLG
                        nA = .Data(6, l, bc) + .Data(13, l, bc)
                        nB = .Data(4, l, bc) + .Data(13, l, bc)
                        If nB > 0 Then .Data(27, l, bc) = (nA / nB) * .Data(18, l, bc)
                        'BPA
                        nA = .Data(27, l, bc)
                        nB = .Data(3, l, bc)
                        If nB > 0 Then .Data(28, l, bc) = nA / nB
                        'PPF
                        nA = .Data(11, l, bc)
                        nB = .Data(11, l, bc) + .Data(12, l, bc)
                        If nB > 0 Then .Data(29, l, bc) = nA / nB
                    End With
                Next
            Next
        Next
    End Sub
    Public Sub PostTStats()
        Dim iTD As Integer = glData.PlayerTeam
        ' Posts into the team's glTStatsB record, indexed by team number, and into record 0, each
        ' under the team's conference and under 0.
        For x = 0 To 2 'Top Level
            Dim cd As Integer = glTeamsDB(glData.PlayerTeam).Conf
            For y = 1 To 2
                If y = 2 Then
                    cd = 0
                End If
                For l = 1 To 2
                    If l = 2 Then
                        iTD = 0
                    Else
                        iTD = glData.PlayerTeam
                    End If
                    With glTStatsB(iTD) 'Does Both Team IDs
                        Dim CS As String = "0304050607080910111213141920212223"
                        For z = 1 To 17 'Add Stats
                            .Data(Val(Mid(CS, 1 + ((z - 1) * 2), 2)), x, cd) += mTopLevel(z, 1 + (x * 3))
                        Next
                        ' Field 3 (G) is overwritten after the additions, so a G adjustment does
                        ' not last here. The team record gets W + L + T from standings; for
                        ' example, 10-5-1 gives 16.
                        If iTD > 0 Then
                            .Data(3, x, cd) = glStandingsDB(glData.PlayerTeam).W + glStandingsDB(glData.PlayerTeam).l + glStandingsDB(glData.PlayerTeam).t
                        End If
                        ' Record 0 gets the sum of W + L + T over teams 1 to the last team.
                        If iTD = 0 Then
                            .Data(3, x, cd) = 0
                            For i = 1 To glTeamsDB.Count - 1
                                .Data(3, x, cd) += glStandingsDB(i).W + glStandingsDB(i).l + glStandingsDB(i).t
                            Next
                        End If
                        Dim nA As Single = .Data(6, x, cd)
                        Dim nB As Single = .Data(4, x, cd)
                        If nB > 0 Then
                            .Data(15, x, cd) = nA / nB
                        End If
                        nA = .Data(6, x, cd) + .Data(13, x, cd) + .Data(22, x, cd)
                        nB = .Data(4, x, cd) + .Data(13, x, cd) + .Data(20, x, cd) + .Data(22, x, cd)
                        If nB > 0 Then
                            .Data(16, x, cd) = nA / nB
                        End If
                        Dim itb As Integer = .Data(6, x, cd) - .Data(7, x, cd) - .Data(8, x, cd) - .Data(9, x, cd)
                        .Data(18, x, cd) = itb + (.Data(7, x, cd) * 2) + (.Data(8, x, cd) * 3) + (.Data(9, x, cd) * 4)
                        nA = .Data(18, x, cd)
                        nB = .Data(4, x, cd)
                        If nB > 0 Then
                            .Data(17, x, cd) = nA / nB
                        End If
                        .Data(24, x, cd) = .Data(16, x, cd) + .Data(17, x, cd)  '17
                        .Data(25, x, cd) = .Data(4, x, cd) + .Data(13, x, cd) + .Data(22, x, cd) + .Data(19, x, cd) + .Data(20, x, cd) 'IP In Outs
                        .Data(26, x, cd) = .Data(4, x, cd) 'TB
                        .Data(26, x, cd) -= .Data(6, x, cd)
                        .Data(26, x, cd) += .Data(12, x, cd) 'MI
                        .Data(26, x, cd) += .Data(23, x, cd) 'AB
                        .Data(26, x, cd) += .Data(19, x, cd) 'NI
                        .Data(26, x, cd) += .Data(20, x, cd) 'SF
                        nA = .Data(6, x, cd) + .Data(13, x, cd)
                        nB = .Data(4, x, cd) + .Data(13, x, cd)
                        If nB > 0 Then
                            .Data(27, x, cd) = (nA / nB) * .Data(18, x, cd) 'SLG
                        End If
                        nA = .Data(27, x, cd)
                        ' Field 28 therefore divides by games from standings rather than by posted
                        ' games.
                        nB = .Data(3, x, cd)
                        If nB > 0 Then
                            .Data(28, x, cd) = nA / nB 'BPA
                        End If
                        nA = .Data(11, x, cd)
                        nB = .Data(11, x, cd) + .Data(12, x, cd)
                        If nB > 0 Then
                            .Data(29, x, cd) = nA / nB 'PPF
                        End If

                    End With
                Next
            Next
        Next
    End Sub
End Module
