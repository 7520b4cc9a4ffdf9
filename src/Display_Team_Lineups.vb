' Runs the team lineup screen of the season window. The screen has four views: a nine-slot batting
' order with positions kept in mLU, a sortable and filterable list of the team's players, a field
' diagram showing who plays where, and a header that loads, saves, names and deletes lineups
' stored per team in an XML file. ShowTeamLineup is the entry point: it resets the state, reads
' the saved lineups, sizes the cards and builds a fresh one-game context before drawing. Click
' handlers change mLU or the pending selections and then call ShowLU, which redraws the lineup
' grid, refilters the player list through SetLineupSelection and repaints the field. All views
' read the same module-level fields, so any change to mLU needs a following ShowLU to keep them in
' step.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Display_Team_Lineups

    ''' <summary>
    ''' Which figures the player list shows: 0 is ratings, 1 is replay stats and 2 is real stats.
    ''' TeamLineupB_Click sets it from header tags 3 to 5.
    ''' </summary>
    Dim mType As Integer = 0
    ''' <summary>
    ''' Index into glBattersDB of the player picked in the list, or 0 when none is picked. A second
    ''' click on him within half a second adds him to the lineup.
    ''' </summary>
    Dim mBatSel As Integer = 0
    ''' <summary>
    ''' Position code picked from the lineup grid's fourth column, from 2 (C) to 10 (DH), waiting to
    ''' be placed on a slot. It is 0 when nothing is pending.
    ''' </summary>
    Dim mPosSel As Integer = 0
    ''' <summary>
    ''' Batting slot (1 to 9) marked by a first click on an order button. The next order-button
    ''' click swaps the marked slot with the clicked one.
    ''' </summary>
    Dim mPosSwitch As Integer = 0

    ''' <summary>
    ''' Filter toggles for the player list. mPitcher lets pure pitchers in, and mLineup lets in
    ''' players already in mLU.
    ''' </summary>
    Dim mPitcher As Boolean = False
    Dim mLineup As Boolean = False
    ''' <summary>
    ''' Follows the Save As text box and becomes the name of the new saved lineup.
    ''' </summary>
    Dim mNewName As String = ""
    ''' <summary>
    ''' Deadline for a double click in Lineup_Select. It is set half a second ahead after each
    ''' single selection.
    ''' </summary>
    Dim OldNow As DateTime
    ''' <summary>
    ''' Index into mLoadedLU of the stored lineup being shown or edited. -1 means the lineup on
    ''' screen is unnamed and not tied to any stored entry.
    ''' </summary>
    Dim mThisLU As Integer = 0
    ''' <summary>
    ''' mThisLU as it was when the Load panel opened, restored by Cancel.
    ''' </summary>
    Dim mPrevLU As Integer = -1
    '#1=Bat
    '#2=Pos
    Dim mLU(9, 2) As Integer
    ''' <summary>
    ''' Saved lineups of the current team as read from its XML file. Combo-box indexes and mThisLU
    ''' both index this list directly.
    ''' </summary>
    Dim mLoadedLU As New System.Collections.ObjectModel.Collection(Of c_LineupsDB)

    ''' <summary>
    ''' Header column last clicked in the player list. SortTeamLineup orders by it, and
    ''' DisplayTeamLineup bolds the matching column.
    ''' </summary>
    Dim mSort As Integer
    ''' <summary>
    ''' mBatters holds the glBattersDB indexes that pass the filters, starting at element 1; element
    ''' 0 is a placeholder. mBatSort holds positions into mBatters in display order, so list row i
    ''' shows mBatters(mBatSort(i)).
    ''' </summary>
    Dim mBatters() As Integer
    Dim mBatSort() As Integer

    Public Sub ShowTeamLineup()
        ' Starts with an unnamed, empty lineup and no pending picks. The loop clears slots 1 to 9;
        ' row 0 and column 0 of mLU are never used.
        mThisLU = -1
        mBatSel = 0
        mPosSel = 0
        mPosSwitch = 0
        'Load Lineups
        Dim f As String
        Dim i As Integer
        For i = 1 To 9
            mLU(i, 1) = 0
            mLU(i, 2) = 0
        Next

        ' Saved lineups are read before anything draws the header buttons, because their enabled
        ' state depends on mLoadedLU.Count and mThisLU.
        LoadLU()
        SetLineupHeader()
        SetLineupSelection()

        ' Cards are a third of the window height, and the ballpark card is 0.72 times as wide as
        ' it is high. For example, a 900-pixel window gives 300 by 216. The bat card copies the
        ' ballpark card's size.
        glSeasonW.bdr_BallparkCardT.Height = glSeasonW.ActualHeight / 3
        glSeasonW.bdr_BallparkCardT.Width = glSeasonW.bdr_BallparkCardT.Height * 0.72
        glSeasonW.g_BallparkCardT.Height = glSeasonW.ActualHeight / 3
        glSeasonW.bdr_BatCardT.Height = glSeasonW.bdr_BallparkCardT.Height
        glSeasonW.bdr_BatCardT.Width = glSeasonW.bdr_BallparkCardT.Width

        ' The field canvas is a square whose side equals the card height, so the fractional
        ' placements in ShowFieldT scale with the window.
        glSeasonW.cnv_FieldSetupT.Width = glSeasonW.bdr_BallparkCardT.Height
        glSeasonW.cnv_FieldSetupT.Height = glSeasonW.cnv_FieldSetupT.Width
        glSeasonW.cnv_FieldSetupT.Margin = New Thickness(3, 2, 2, 2)

        f = glPath & "pictures\field.png"
        LoadBackground(f, glSeasonW.cnv_FieldSetupT)

        ' The bat card stays hidden until a player is picked in the list.
        glSeasonW.bdr_BatCardT.Visibility = Visibility.Hidden

        'Set/Load Current Game
        glGA.Clear()
        glGA.Add(New c_GA)
        glGame.Clear()
        glGame.Add(New c_Game)
        glData.RTSGame = 0
        glGame(0).Park = glParkDB(glTeamsDB(glData.Team).Park)

        ' A park flagged D26 that f2D6 also accepts gets a portrait card 20 percent wider. With
        ' the LandStadium option also set, the landscape border is shown instead: its width is 1.2
        ' times the bat card height and its height is the bat card width.
        If glGame(glData.RTSGame).Park.D26 = True And f2D6(glGame(glData.RTSGame).Park) Then glSeasonW.bdr_BallparkCardT.Width *= 1.2
        If glGame(glData.RTSGame).Park.D26 = True And f2D6(glGame(glData.RTSGame).Park) = True And glUserOptions.LandStadium = True Then
            With glSeasonW.bdr_BallparkCardT2D6
                .Width = glSeasonW.bdr_BatCardT.Height * 1.2
                .Height = glSeasonW.bdr_BatCardT.Width
            End With
            glSeasonW.bdr_BallparkCardT.Visibility = Visibility.Collapsed
            glSeasonW.bdr_BallparkCardT2D6.Visibility = Visibility.Visible
        Else
            glSeasonW.bdr_BallparkCardT2D6.Visibility = Visibility.Collapsed
            glSeasonW.bdr_BallparkCardT.Visibility = Visibility.Visible
        End If

        ' Side 1 of the game context gets this team's id, year and name. ShowLU and
        ' DisplayBallpark run only once the context is complete.
        glGA(0).Team(1) = New c_GATeam
        glGA(0).Team(1).id = glData.Team

        glGame(0).glTeam(1) = New c_glTeam
        glGame(0).glTeam(1).Year = glTeamsDB(glData.Team).Year
        glGame(0).glTeam(1).Name = glTeamsDB(glData.Team).Name
        ShowLU()
        DisplayBallpark(0, 2)
        glSeasonW.g_Team_Lineup_Footer.Visibility = Visibility.Visible
        glSeasonW.g_lineupT.Visibility = Visibility.Visible
        glSeasonW.g_lineup_HeaderT.Visibility = Visibility.Visible

    End Sub
    ''' <summary>
    ''' Clears the list first, so reloading never duplicates entries. When the team has no file yet,
    ''' the list stays empty.
    ''' </summary>
    Public Sub LoadLU()
        mLoadedLU.Clear()
        Dim f As String
        ' The path is the user path, then seasons, glYear and SavedLU, then "<team year>_<trimmed
        ' team name>_LU.xml". SaveLU builds the same path, so the two must change together.
        f = glUserPath & "seasons\" & glYear & "\SavedLU\" & Format(glTeamsDB(glData.Team).Year, "") & "_" & Trim(glTeamsDB(glData.Team).Name) & "_LU.xml"

        If File.Exists(f) Then LSxml(mLoadedLU, f, True)

    End Sub
    ''' <summary>
    ''' Writes the whole of mLoadedLU to the team's file through LSxml in save mode. Callers change
    ''' the list first and then call this.
    ''' </summary>
    Public Sub SaveLU()
        Dim f As String
        f = glUserPath & "seasons\" & glYear & "\SavedLU\" & Format(glTeamsDB(glData.Team).Year, "") & "_" & Trim(glTeamsDB(glData.Team).Name) & "_LU.xml"
        LSxml(mLoadedLU, f, False)
    End Sub
    ''' <summary>
    ''' Selection handler for a list whose first entry is not a lineup: index 1 maps to
    ''' mLoadedLU(0), and index 0 or -1 leaves the lineup untouched. The stored values are copied
    ''' straight into mLU, with no matching against player ids.
    ''' </summary>
    Public Sub LoadLineup(sender As Object, e As SelectionChangedEventArgs)

        mThisLU = sender.selectedindex - 1
        If mThisLU < 0 Then Exit Sub

        Dim i As Integer
        For i = 1 To 9
            mLU(i, 1) = mLoadedLU(mThisLU).POS(i)
            mLU(i, 2) = mLoadedLU(mThisLU).Field(i)
        Next
        ShowLU()

    End Sub
    ''' <summary>
    ''' Removes the first child Grid of g_lineupT tagged "Remove", which is the lineup grid ShowLU
    ''' added last time. Leaving the loop right after the removal stops it from indexing into the
    ''' shortened collection. ShowLU removes before it adds, so at most one such grid is present.
    ''' </summary>
    Public Sub RemoveGT()
        With glSeasonW.g_lineupT
            For i = 0 To .Children.Count - 1
                If .Children(i).GetType().FullName = GetType(Grid).FullName Then
                    Dim gl = CType(.Children(i), Grid)
                    If gl.Tag = "Remove" Then
                        .Children.Remove(.Children(i))
                        Exit For
                    End If
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Rebuilds the lineup header from scratch. Row 0 holds the team title, row 2 holds the stored
    ''' lineup's name, and row 1 is left for the button panel the caller adds next. Clearing the
    ''' children is what makes each panel replace the previous one.
    ''' </summary>
    Public Sub SetLineupHeaderNew()
        glSeasonW.g_lineup_HeaderT.Children.Clear()
        glSeasonW.g_lineup_HeaderT.VerticalAlignment = VerticalAlignment.Top

        For i = 0 To glSeasonW.g_lineup_Header.RowDefinitions.Count - 1
            glSeasonW.g_lineup_HeaderT.RowDefinitions(i).Height = New GridLength(glSeasonW.ActualHeight / 35)
        Next

        AddGridTB(glSeasonW.g_lineup_HeaderT, fGetNameT(glData.Team, False) & " Line Up", New SolidColorBrush(Colors.Black), 0, 0, "CB", 12)
        If mThisLU > -1 Then
            AddGridTB(glSeasonW.g_lineup_HeaderT, mLoadedLU(mThisLU).Name, New SolidColorBrush(Colors.Black), 2, 0, "CB", 12)
        Else
            AddGridTB(glSeasonW.g_lineup_HeaderT, "Unnamed Lineup", New SolidColorBrush(Colors.Black), 2, 0, "CB", 12)
        End If
    End Sub
    ''' <summary>
    ''' Builds the default header panel. Each button's tag is its index in s, the same values
    ''' LuButtonT_Click dispatches on. Indexes 4 and 5 (vsL, vsR) are skipped here, so only Load,
    ''' Save, As New and Delete appear.
    ''' </summary>
    Public Sub ShowLineupHeaderT()

        SetLineupHeaderNew()

        Dim sp As New StackPanel
        sp.Orientation = Orientation.Horizontal
        sp.HorizontalAlignment = HorizontalAlignment.Left
        sp.Margin = New Thickness(0)

        Dim s() As String = Split("Load*Save*As New*vsL*vsR*Delete", "*")
        Dim i As Integer

        For i = 1 To 6
            If i <> 4 And i <> 5 Then
                Dim b As Boolean = True
                ' Load needs at least one saved lineup, Save needs a valid lineup that is already
                ' stored, As New needs a valid lineup, and Delete needs a stored one. The "3, 4,
                ' 5" case only ever sees 3 here.
                Select Case i
                    Case 1
                        b = (mLoadedLU.Count > 0)
                    Case 2
                        b = (ConfirmLU() And mThisLU <> -1)
                    Case 3, 4, 5
                        b = ConfirmLU()
                    Case 6
                        b = (mThisLU > -1)
                End Select
                ' As New and Delete are sized to fit the wider " As New " text and the other
                ' buttons to " SAVE ", so the widths are fixed per button rather than taken from
                ' each caption.
                If i = 6 Or i = 3 Then
                    sp.Children.Add(AddButton(s(i - 1), Format(i, ""), 30, , , b, , , , , , GetFontWidth(GetFontSize(11, False), " As New  ")))
                Else
                    sp.Children.Add(AddButton(s(i - 1), Format(i, ""), 30, , , b, , , , , , GetFontWidth(GetFontSize(11, False), " SAVE ")))
                End If
            End If
        Next

        Grid.SetRow(sp, 1)
        glSeasonW.g_lineup_HeaderT.Children.Add(sp)


    End Sub
    ''' <summary>
    ''' Tag 1 is the Save button of the Save As panel and stores the lineup as a new entry. Tag 2
    ''' (Cancel) only redraws, and ShowLU puts the default header back.
    ''' </summary>
    Public Sub GameSetupSaveT_Click(sender As Object, e As RoutedEventArgs)
        Dim n = CType(sender, FrameworkElement).Tag
        Dim iX As Double = Val(n)

        If iX = 1 Then
            SaveLUToFileT(True)
        End If
        ShowLU()
    End Sub
    ''' <summary>
    ''' With bNew, a new entry is appended, named from mNewName and made current. Without it, the
    ''' entry at mThisLU is overwritten, so mThisLU must then be a valid index.
    ''' </summary>
    Public Sub SaveLUToFileT(bNew As Boolean)

        Dim i As Integer
        If bNew Then
            'Add a new LU
            mLoadedLU.Add(New c_LineupsDB)
            mThisLU = mLoadedLU.Count - 1
            mLoadedLU(mThisLU).Team = glData.Team
            mLoadedLU(mThisLU).Name = mNewName

            'Check DH
            Dim iDH As Integer = 1
            ' DH is 1 only when all nine slots hold a player; for example, eight filled slots
            ' store DH = 0.
            For i = 1 To 9
                If mLU(i, 1) = 0 Then iDH = 0
            Next
            mLoadedLU(mThisLU).DH = iDH

        End If
        ' Slot data is copied as it is: POS takes the glBattersDB index from mLU column 1, and
        ' Field takes the position code.
        With mLoadedLU(mThisLU)
            For i = 1 To 9
                .POS(i) = mLU(i, 1)
            Next

            For i = 1 To 9
                .Field(i) = mLU(i, 2)
            Next
        End With

        ' After writing the file, the header is rebuilt so that the Save and Delete states follow
        ' the new current entry.
        SaveLU()
        ShowLineupHeaderT()
    End Sub
    Public Sub GameSetupLoadT_Click(sender As Object, e As RoutedEventArgs)
        Dim n = CType(sender, FrameworkElement).Tag
        Dim iX As Double = Val(n)

        ' Tag 1 loads the entry chosen in the combo box, whose index LU_ChangeT has already put in
        ' mThisLU. Tag 2 is Cancel.
        If iX = 1 Then
            With mLoadedLU(mThisLU)
                For i = 1 To 9
                    If .POS(i) < 1 Then
                        mLU(i, 1) = 0
                    Else
                        ' A stored value below 1 empties the slot. Otherwise it is matched against
                        ' glBattersDB(x).id from index 1, and the slot takes the matching index or
                        ' is emptied when none matches.
                        mLU(i, 1) = 0
                        For x = 1 To glBattersDB.Count - 1
                            If .POS(i) = glBattersDB(x).id Then
                                mLU(i, 1) = x
                                Exit For
                            End If
                        Next
                    End If
                    ' Position codes are taken over unchanged.
                    mLU(i, 2) = .Field(i)
                Next
            End With
            ' Pending picks are dropped so a half-made selection does not land on the loaded
            ' lineup.
            mBatSel = 0
            mPosSel = 0
            ShowLU()
        ElseIf iX = 2 Then

            ' Cancel restores mThisLU to its value before the Load panel opened and rebuilds the button row.
            mThisLU = mPrevLU
            ShowLineupHeaderT()
        End If
    End Sub
    ''' <summary>
    ''' The combo box lists saved names in mLoadedLU order, so its selected index is an mLoadedLU
    ''' index. The Load and Cancel buttons carry tags 1 and 2.
    ''' </summary>
    Public Sub ShowLoadLineupT()

        SetLineupHeaderNew()
        Dim sp As New StackPanel
        sp.Orientation = Orientation.Horizontal
        sp.HorizontalAlignment = HorizontalAlignment.Center

        Dim cb As New ComboBox
        ' The combo box here and the Save As text box are both 0.7/4 of the window width.
        cb.Width = glSeasonW.ActualWidth * 0.7 / 4
        cb.FontSize = GetFontSize(11, False)

        For i = 0 To mLoadedLU.Count - 1
            AddComboItem(cb, Trim(mLoadedLU(i).Name))
        Next

        ' mPrevLU is taken before the handler is attached and the index is set, because setting
        ' SelectedIndex fires LU_ChangeT and overwrites mThisLU.
        mPrevLU = mThisLU
        AddHandler cb.SelectionChanged, AddressOf LU_ChangeT

        sp.Children.Add(cb)
        ' Preselects the first saved lineup, and sets mThisLU to 0 directly as well so it matches
        ' the preselection.
        cb.SelectedIndex = 0
        mThisLU = 0

        Dim s() As String = Split("Load*Cancel", "*")

        For i = 1 To 2
            sp.Children.Add(AddButton(s(i - 1), Format(i, ""), 31))
        Next
        Grid.SetRow(sp, 1)
        glSeasonW.g_lineup_HeaderT.Children.Add(sp)
    End Sub
    Private Sub LU_ChangeT(sender As Object, e As SelectionChangedEventArgs)
        ' Takes the combo index as an mLoadedLU index with no offset, unlike LoadLineup.
        mThisLU = sender.selectedindex
    End Sub
    Public Sub ShowSaveLineupT()
        SetLineupHeaderNew()

        Dim sp As New StackPanel
        sp.Orientation = Orientation.Horizontal
        sp.HorizontalAlignment = HorizontalAlignment.Left

        Dim t As New TextBox
        t.Width = glSeasonW.ActualWidth * 0.7 / 4
        t.FontSize = GetFontSize(11, False)
        AddHandler t.TextChanged, AddressOf SaveLUT_Change
        ' mNewName starts as the same placeholder shown in the box, so saving without typing
        ' stores the placeholder as the name.
        mNewName = "Enter Lineup Name"
        t.Text = "Enter Lineup Name"

        Dim s() As String = Split("Save*Cancel", "*")
        sp.Children.Add(t)

        For i = 1 To 2
            sp.Children.Add(AddButton(s(i - 1), Format(i, ""), 32))
        Next
        Grid.SetRow(sp, 1)
        glSeasonW.g_lineup_HeaderT.Children.Add(sp)
    End Sub
    Private Sub SaveLUT_Change(sender As Object, e As TextChangedEventArgs)
        ' Keeps mNewName equal to the box text after every edit.
        mNewName = sender.text
    End Sub
    Public Sub LuButtonT_Click(sender As Object, e As RoutedEventArgs)

        Dim n = CType(sender, FrameworkElement).Tag
        Dim iX As Double = Val(n)

        If iX = 1 Then
            'Load
            ShowLoadLineupT()
        ElseIf iX = 2 Then
            'Update
            UpdateLU()
        ElseIf iX = 3 Then
            'Save As
            ShowSaveLineupT()
        ElseIf iX = 4 Or iX = 5 Then
            'NewLU
            Dim L As String = "LHP"
            ' Tag 5 (vsR) names the lineup for a right-hander and tag 4 (vsL) for a left-hander.
            If Val(n) = 5 Then L = "RHP"

            'Check DH
            Dim iCount As Integer = 0
            For i = 1 To 9
                If mLU(i, 1) > 0 Then iCount += 1
            Next
            Dim icp As String = ""

            If iCount = 9 Then icp = "DH"

            'Get Last Number
            Dim lc As Integer = 0
            Dim nl As String
            For i = 0 To mLoadedLU.Count - 1
                nl = Left(mLoadedLU(i).Name, 5 + Len(icp))
                If nl = icp & "vs" & L Then lc += 1
            Next

            ' The new entry is appended and made current before UpdateLU writes into
            ' mLoadedLU(mThisLU).
            mLoadedLU.Add(New c_LineupsDB)
            mThisLU = mLoadedLU.Count - 1

            If lc > 0 Then
                UpdateLU(icp & "vs" & L & Format(lc, ""))
            Else
                UpdateLU(icp & "vs" & L)
            End If

        ElseIf iX = 6 Then
            ' Removes the current stored entry. ClearLU then sets mThisLU back to -1 and empties
            ' the screen lineup, and SaveLU rewrites the file without the entry.
            mLoadedLU.RemoveAt(mThisLU)
            ClearLU()
            SaveLU()
        End If

    End Sub
    Public Sub ShowLU()

        ' Builds the lineup grid again on every call.
        glSeasonW.g_lineupT.Margin = New Thickness(4)

        glSeasonW.g_lineupT.VerticalAlignment = VerticalAlignment.Top
        glSeasonW.g_lineupT.Width = glSeasonW.ActualWidth * 0.25

        glSeasonW.g_setuplineupT.RowDefinitions(0).Height = New GridLength((glSeasonW.ActualHeight / 40 * 3.5))

        ShowLineupHeaderT()

        ' The lineup area is 17/40 of the window height, the same height DisplayTeamLineup gives
        ' the player list beside it.
        glSeasonW.g_setuplineupT.Height = glSeasonW.ActualHeight / 40 * 17
        Dim gLU As New Grid
        ' Each row is one thirty-eighth of the window height. Column 1 (names) takes 5 star shares
        ' against 1 each for the order, position and free-position columns.
        For i = 1 To 9
            gLU.RowDefinitions.Add(New RowDefinition)
            gLU.RowDefinitions(i - 1).Height = New GridLength((glSeasonW.ActualHeight / 38))
        Next

        For i = 0 To 3
            Dim g As New ColumnDefinition
            Select Case i
                Case 1
                    g.Width = New GridLength(5, GridUnitType.Star)
            End Select

            gLU.ColumnDefinitions.Add(g)
        Next

        gLU.VerticalAlignment = VerticalAlignment.Stretch
        gLU.HorizontalAlignment = HorizontalAlignment.Stretch
        gLU.Background = Brushes.Transparent

        Grid.SetRow(gLU, 2)
        ' The "Remove" tag is how RemoveGT finds this grid on the next redraw.
        gLU.Tag = "Remove"
        RemoveGT()

        glSeasonW.g_lineupT.Children.Add(gLU)

        ' Column 0 holds the order numbers, highlighted when marked for a swap. Tags are a column
        ' digit plus a slot digit; for example, "13" is slot 3's order button, and LUT_Click
        ' splits it back apart.
        For i = 1 To 9
            Dim b As Boolean = False
            If mPosSwitch = i Then b = True
            gLU.Children.Add(AddButton(Format(i, ""), "1" & Format(i, ""), 29, i - 1, 0, , b, True))
        Next

        Dim Bat As Integer
        Dim BatText As String
        For i = 1 To 9
            Bat = mLU(i, 1)
            BatText = ""
            ' Bats code 1 appends (R), 2 appends (L) and 3 appends (B). An empty slot shows a
            ' blank name button that still takes clicks.
            If Bat > 0 Then
                BatText = Trim(glBattersDB(Bat).cName)
                BatText &= " " & Trim(glBattersDB(Bat).sName)
                Select Case glBattersDB(Bat).Bats
                    Case 1
                        BatText &= " (R)"
                    Case 2
                        BatText &= " (L)"
                    Case 3
                        BatText &= " (B)"
                End Select
            End If
            gLU.Children.Add(AddButton(BatText, "2" & Format(i, ""), 29, i - 1, 1, , , True))
        Next

        'Show Pos
        Dim pos As Integer
        Dim PosText As String
        For i = 1 To 9
            pos = mLU(i, 2)
            ' Each position code picks a two-character cell of the string: code 0 is blank, 1 is
            ' P, 2 is C, 3 to 9 run 1B to RF, 10 is DH, 11 is PH and 12 is PR.
            PosText = Trim$(Mid$("   P C1B2B3BSSLFCFRFDHPHPR", 1 + pos * 2, 2))
            gLU.Children.Add(AddButton(PosText, "3" & Format(i, ""), 29, i - 1, 2, , , True))
        Next

        ' Column 3 offers codes 2 (C) to 10 (DH) in rows 0 to 8, so the pitcher code 1 is never
        ' offered. A code already used by a slot shows blank text. The tag holds the code minus
        ' one so it stays a single digit; DH is "49".
        For i = 2 To 10
            Dim PosT As String = Trim(Mid$("   P C1B2B3BSSLFCFRFDHPHPR", 1 + i * 2, 2))

            Dim b As Boolean = False
            If mPosSel = i Then b = True

            Dim B1 As Boolean = False
            For x = 1 To 9
                If mLU(x, 2) = i Then
                    B1 = True
                    Exit For
                End If
            Next
            If B1 Then
                PosT = ""
            End If
            gLU.Children.Add(AddButton(PosT, "4" & Format(i - 1, ""), 29, i - 2, 3, , b, True))
        Next

        ' The list is refiltered because the lineup may have changed. With mLineup off, players
        ' just added drop out of it.
        SetLineupSelection()

        glSeasonW.g_lineupT.Visibility = Visibility.Visible

        ShowFieldT()
    End Sub
    ''' <summary>
    ''' Draws a name line and a rating line for each slot that has a player and a fielding code from
    ''' 1 to 9. DH (10) and unset positions are not drawn.
    ''' </summary>
    Public Sub ShowFieldT()
        Dim cF As Canvas = glSeasonW.cnv_FieldSetupT
        cF.Children.Clear()

        For i = 1 To 9
            If mLU(i, 2) > 0 And mLU(i, 2) < 10 And mLU(i, 1) > 0 Then
                Dim iBat As Integer = mLU(i, 1)

                Dim tb As New TextBlock
                With tb
                    .Width = cF.Width / 2
                    .FontSize = GetFontSize(11, False)
                    .Foreground = Brushes.White
                    .FontWeight = FontWeights.Bold
                    .TextAlignment = TextAlignment.Center
                    .Text = Trim(glBattersDB(iBat).cName)
                    .Text &= " " & Trim(glBattersDB(iBat).sName)
                End With

                ' Across the field: P, C and CF are centred; 1B, 2B and RF sit at 77 percent; 3B,
                ' SS and LF sit at 23 percent. Each label is half the canvas wide and is centred
                ' on that point.
                Select Case mLU(i, 2)
                    Case 1, 2, 8
                        tb.SetValue(Canvas.LeftProperty, cF.Width / 2 - tb.Width / 2)
                    Case 3, 4, 9
                        tb.SetValue(Canvas.LeftProperty, cF.Width * 0.77 - tb.Width / 2)
                    Case 5, 6, 7
                        tb.SetValue(Canvas.LeftProperty, cF.Width * 0.23 - tb.Width / 2)
                End Select

                ' Down the field: CF at 2 percent, LF and RF at 12, 2B and SS at 30, 1B and 3B at
                ' 50, P at 60 and C at 90 percent.
                Select Case mLU(i, 2)
                    Case 8
                        tb.SetValue(Canvas.TopProperty, cF.Height * 0.02)
                    Case 7, 9
                        tb.SetValue(Canvas.TopProperty, cF.Height * 0.12)
                    Case 4, 6
                        tb.SetValue(Canvas.TopProperty, cF.Height * 0.3)
                    Case 3, 5
                        tb.SetValue(Canvas.TopProperty, cF.Height * 0.5)
                    Case 1 'P
                        tb.SetValue(Canvas.TopProperty, cF.Height * 0.6)
                    Case 2
                        tb.SetValue(Canvas.TopProperty, cF.Height * 0.9)
                End Select

                cF.Children.Add(tb)

                ' The second line is Def, then the fGetArmString arm value in parentheses for C
                ' and the outfielders, then FError, joined by dashes. It sits a twentieth of the
                ' canvas height below the name.
                Dim tb1 As New TextBlock
                With tb1
                    .Width = cF.Width / 2
                    .FontSize = GetFontSize(12, False)
                    .Foreground = Brushes.White
                    .FontWeight = FontWeights.Bold
                    .TextAlignment = TextAlignment.Center
                    .Text = Format(glBattersDB(iBat).Fielding(mLU(i, 2)).Def, "")
                    Select Case mLU(i, 2)
                        Case 2, 7 To 9
                            .Text &= "-(" & Format(fGetArmString(glBattersDB(iBat).Fielding(mLU(i, 2)).Arm), "") & ")"
                    End Select
                    .Text &= "-" & Format(glBattersDB(iBat).Fielding(mLU(i, 2)).FError, "")
                    .SetValue(Canvas.LeftProperty, tb.GetValue(Canvas.LeftProperty))
                    .SetValue(Canvas.TopProperty, tb.GetValue(Canvas.TopProperty) + cF.Height / 20)


                    cF.Children.Add(tb1)

                End With

            End If
        Next

    End Sub
    ''' <summary>
    ''' The tag is a column digit followed by a slot or position digit. Right(n, 1) reads only one
    ''' digit, which is why free-position tags hold the code minus one.
    ''' </summary>
    Public Sub LUT_Click(sender As Object, e As RoutedEventArgs)

        Dim n = CType(sender, FrameworkElement).Tag
        Dim i As Integer = Val(Left(n, 1))
        Dim x As Integer = Val(Right(n, 1))

        Select Case i
            ' Order column: the first click marks a slot, and the second swaps both player and
            ' position between the marked slot and the clicked one. For example, marking 2 and
            ' then clicking 7 exchanges slots 2 and 7; clicking the marked slot again only unmarks
            ' it.
            Case 1
                If mPosSwitch > 0 Then
                    Dim iT As Integer
                    iT = mLU(x, 1)
                    mLU(x, 1) = mLU(mPosSwitch, 1)
                    mLU(mPosSwitch, 1) = iT
                    iT = mLU(x, 2)
                    mLU(x, 2) = mLU(mPosSwitch, 2)
                    mLU(mPosSwitch, 2) = iT
                    mPosSwitch = 0
                Else
                    mPosSwitch = x
                End If
            ' Name column: an empty slot takes the pending player, the pending position, or both.
            ' A filled slot is emptied, and all pending picks are dropped.
            Case 2
                If mLU(x, 1) = 0 Then
                    If mBatSel > 0 Then
                        mLU(x, 1) = mBatSel
                        mBatSel = 0
                    End If

                    If mPosSel > 0 Then
                        mLU(x, 2) = mPosSel
                        mPosSel = 0
                    End If
                Else
                    mLU(x, 1) = 0
                    mLU(x, 2) = 0
                    mBatSel = 0
                    mPosSel = 0
                End If
            ' Position column: a pending position goes only to a slot that has a player, replacing
            ' that slot's old code. With nothing pending, a click clears the slot's position.
            Case 3
                If mPosSel > 0 Then
                    If mLU(x, 1) > 0 Then
                        mLU(x, 2) = mPosSel
                        mPosSel = 0
                    End If


                Else
                    If mLU(x, 2) > 0 Then
                        mLU(x, 2) = 0
                    End If
                End If
            ' Free-position column: x + 1 turns the tag back into the code, and a code already in
            ' use cannot be picked.
            Case 4
                If PosInLUT(x + 1) = False Then mPosSel = x + 1
        End Select
        ShowLU()

    End Sub
    ''' <summary>
    ''' True when any slot holds this position code. Only codes are scanned, so a code on a slot
    ''' with no player still counts.
    ''' </summary>
    Public Function PosInLUT(iPos As Integer) As Boolean
        PosInLUT = False
        For i = 1 To 9
            If mLU(i, 2) = iPos Then
                PosInLUT = True
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' A lineup is valid when every slot with a player has a position and at least eight slots hold
    ''' a player. For example, eight placed players give c = 8 and True, while nine players with one
    ''' position missing give False at that slot.
    ''' </summary>
    Public Function ConfirmLU() As Boolean
        ConfirmLU = True
        Dim c As Integer = 0
        For i = 1 To 9
            If mLU(i, 1) > 0 Then
                If mLU(i, 2) = 0 Then
                    ConfirmLU = False
                    Exit For
                Else
                    c += 1
                End If
            End If
        Next
        If c < 8 Then ConfirmLU = False
    End Function
    ''' <summary>
    ''' Three view tabs tagged 3 to 5 (ratings, replay stats, real stats) are followed by the +P and
    ''' +LU toggles tagged 1 and 2, the values TeamLineupB_Click reads. The tab whose index equals
    ''' mType gets team colours 1 and 2 exchanged.
    ''' </summary>
    Public Sub SetLineupHeader()
        With glSeasonW.stk_Team_Lineup_Header
            .Children.Clear()
            .Margin = New Thickness(fGetMargin(5))
            For i = 1 To 3
                Dim l As String() = Split("Ratings:Replay Stats:Real Stats", ":")
                Dim cT As Brush = New SolidColorBrush(GetTeamColor(glData.Team, 1))
                Dim cB As Brush = New SolidColorBrush(GetTeamColor(glData.Team, 2))
                Dim cT1 As Brush = New SolidColorBrush(GetTeamColor(glData.Team, 2))

                If i - 1 = mType Then
                    cT = cT1
                    cB = New SolidColorBrush(GetTeamColor(glData.Team, 1))
                End If

                .Children.Add(MenuBorder(Format(i + 2, ""), l(i - 1), cT1, cB, cT, "T"))
            Next
            .Children.Add(AddButton("+P", "1", 28, , , True, mPitcher))
            .Children.Add(AddButton("+LU", "2", 28, , , True, mLineup))
        End With

    End Sub
    ''' <summary>
    ''' Tags 1 and 2 flip the filters, and tags 3 to 5 pick the view as mType 0 to 2.
    ''' SetLineupSelection refilters, sorts and draws the list before the header is rebuilt.
    ''' </summary>
    Public Sub TeamLineupB_Click(sender As Object, e As RoutedEventArgs)

        Dim n = CType(sender, FrameworkElement).Tag
        Dim iX As Double = Val(n)


        If iX = 1 Then
            mPitcher = Not mPitcher
        ElseIf iX = 2 Then
            mLineup = Not mLineup
        ElseIf iX >= 3 And iX <= 5 Then
            mType = Val(n) - 3
        End If

        SetLineupSelection()
        SetLineupHeader()
        DisplayTeamLineup()


    End Sub
    ''' <summary>
    ''' The column widths must match the grid in DisplayTeamLineup: column 0 is a twelfth of the
    ''' window width, columns 1 to 9 a thirty-fifth and columns 10 to 16 a twenty-fifth.
    ''' </summary>
    Public Sub SetLineupSelectionHeader()

        With glSeasonW.g_Team_Lineup_Selection_Header
            .Margin = New Thickness(fGetMargin(5), fGetMargin(5), 0, 0)
            .Children.Clear()
            .ColumnDefinitions.Clear()
            .RowDefinitions.Clear()
            .RowDefinitions.Add(New RowDefinition)
            .RowDefinitions(0).Height = New GridLength((glSeasonW.ActualHeight / 40))

            For i = 0 To 16

                Dim d As New ColumnDefinition
                Select Case i
                    Case 0
                        d.Width = New GridLength((glSeasonW.ActualWidth / 12))
                    Case 1 To 9
                        d.Width = New GridLength((glSeasonW.ActualWidth / 35))
                    Case Else
                        d.Width = New GridLength((glSeasonW.ActualWidth / 25))
                End Select
                .ColumnDefinitions.Add(d)
            Next

            Dim b As New Border
            b.Background = New SolidColorBrush(GetTeamColor(glData.Team, 1))
            Grid.SetColumnSpan(b, 19)

            b.VerticalAlignment = VerticalAlignment.Stretch
            b.HorizontalAlignment = HorizontalAlignment.Stretch
            b.BorderBrush = New SolidColorBrush(GetTeamColor(glData.Team, 2))
            b.BorderThickness = New Thickness(2)
            b.CornerRadius = New CornerRadius(3, 3, 0, 0)
            .Children.Add(b)

            ' The stats views have 17 headings and the ratings view has 13. The empty entry left
            ' by the trailing "*" is skipped. Each heading is added with its column index, the
            ' number Lineup_Sort turns into mSort.
            Dim Hdr As String() = Split("  BATTER*BATS*G*AB*AVG*HR*RBI*SB*P*C*1B*2B*3B*SS*LF*CF*RF*", "*")
            If mType = 0 Then Hdr = Split("  BATTER*BATS*SPD*BUNT*P*C*1B*2B*3B*SS*LF*CF*RF*", "*")
            For i = 0 To UBound(Hdr)

                Dim L As String = "C"
                If i = 0 Then L = "L"
                ' Columns 2 to 7 (G to SB) are right-aligned in the stats views; in ratings those
                ' columns are centred.
                If i >= 2 And i <= 7 Then
                    L = "R"
                    If mType = 0 Then L = "C"
                End If
                Dim cT As Brush = New SolidColorBrush(GetTeamColor(glData.Team, 2))
                If Hdr(i) <> "" Then AddGridTB(glSeasonW.g_Team_Lineup_Selection_Header, Hdr(i), cT, 0, i, L & "B[", 12, 1, , Format(i), "")
            Next

        End With
    End Sub
    ''' <summary>
    ''' Rebuilds mBatters from element 1 with each team player kept by both filters. A pitcher who
    ''' is not also a position player (fIsBoth) is dropped unless mPitcher is set, and a player
    ''' already in mLU is dropped unless mLineup is set.
    ''' </summary>
    Public Sub SetLineupSelection()

        ReDim mBatters(0)

        For i = 1 To glBattersDB.Count - 1
            If glBattersDB(i).Team = glData.Team Then
                If (fIsPitcher(i) And fIsBoth(i) = False And mPitcher = False) = False And (fInTeamLU(i) = True And mLineup = False) = False Then
                    ' One record, matched by index 102 together with a surname and a year, is
                    ' never added.
                    If i = 102 And glBattersDB(i).sName = "Behrman" And glBattersDB(i).Year = 1947 Then
                        i = i
                    Else
                        ReDim Preserve mBatters(UBound(mBatters) + 1)
                        mBatters(UBound(mBatters)) = i
                    End If
                End If
            End If
        Next

        ' Sorting must follow the rebuild, since mBatSort is sized from mBatters.
        SortTeamLineup()

        DisplayTeamLineup()

    End Sub
    Public Sub DisplayTeamLineup()

        SetLineupSelectionHeader()

        'Find Current Date...
        Dim cD As Integer = 0


        ' cD becomes the position, in the team's game list, of its first game not yet archived. It
        ' stays 0 when all games are archived or when Games(0), the count, is 0. It selects the
        ' injury column checked below.
        For i As Integer = 1 To glTeamGamesDB(glData.Team).Games(0)
            If glScheduleDB(glTeamGamesDB(glData.Team).Games(i)).Archived = False Then
                cD = i
                Exit For
            End If
        Next

        Dim sD As String = ""
        Dim sID As String = ""

        With glSeasonW.g_Team_Lineup_Selection

            .Margin = New Thickness(fGetMargin(5), 0, 0, 0)
            ' The list's scroll area gets the same 17/40 of the window height as the lineup grid.
            glSeasonW.sv_teamlineup.Height = glSeasonW.ActualHeight / 40 * 17
            .VerticalAlignment = VerticalAlignment.Top

            .Children.Clear()

            .ColumnDefinitions.Clear()
            .RowDefinitions.Clear()


            .Background = New SolidColorBrush(Colors.White)
            .Background.Opacity = 0.3

            ' These widths repeat those in SetLineupSelectionHeader so the rows line up under the
            ' headings.
            For i = 0 To 16
                Dim d As New ColumnDefinition

                Select Case i
                    Case 0
                        d.Width = New GridLength((glSeasonW.ActualWidth / 12))
                    Case 1 To 9
                        d.Width = New GridLength((glSeasonW.ActualWidth / 35))
                    Case Else
                        d.Width = New GridLength((glSeasonW.ActualWidth / 25))
                End Select
                .ColumnDefinitions.Add(d)
            Next


            For i = 1 To UBound(mBatters)


                Dim b As New Border
                Dim cF As Brush = Brushes.Black

                ' Odd rows get a 10 percent black band. The selected player's row is then
                ' overridden with half-opaque white, and players already in the lineup are written
                ' in grey.
                If i Mod 2 = 1 Then
                    b.Background = New SolidColorBrush(Colors.Black)
                    b.Background.Opacity = 0.1
                End If

                Dim i1 As Integer = mBatters(mBatSort(i))

                If fInTeamLU(i1) Then
                    cF = Brushes.Gray
                End If

                If mBatSel = i1 Then
                    b.Background = New SolidColorBrush(Colors.White)
                    b.Background.Opacity = 0.5
                End If

                .RowDefinitions.Add(New RowDefinition)
                .RowDefinitions(.RowDefinitions.Count - 1).Height = New GridLength((glSeasonW.ActualHeight / 40))
                Grid.SetColumnSpan(b, 19)
                Grid.SetRow(b, .RowDefinitions.Count - 1)

                .Children.Add(b)

                ' x runs over 19 logical columns: 0 is the name, 1 bats, 2 speed-steal-jump, 3
                ' bunt, 4 to 9 batting stats and 10 to 18 fielding at positions 1 to 9. Blank
                ' cells are not drawn, and xp maps the rest onto the grid columns.
                For x = 0 To 18
                    Dim L As String = "C"
                    Dim iColumns As Integer = 11

                    If x = 0 Then
                        L = "L"
                    ElseIf x >= 4 And x <= 9 Then
                        L = "R"
                    End If

                    Dim t As String = ""
                    Dim tA As String = ""
                    Select Case x
                        Case 0
                            t = "  " & fGetBatName(i1)
                            ' The name cell's tag is "<index>-0", with an L added for a player
                            ' already in the lineup. Lineup_Select then shows his card instead of
                            ' adding him.
                            sD = "#"
                            sID = Format(i1, "") & "-0"
                            If fInTeamLU(i1) Then sID &= "L"

                            ' An INJ value above 0 at the current game marks the name with an "x".
                            If glBattersDB(i1).Profile.INJ(cD, 0) > 0 Then
                                t = "  x " & fGetBatName(i1)

                            End If
                        Case 1
                            t = "R"
                            ' Bats 2 shows L, 3 shows B and any other value shows R.
                            If glBattersDB(i1).Bats = 2 Then t = "L" Else If glBattersDB(i1).Bats = 3 Then t = "B"
                        Case 2
                            t = Format(glBattersDB(i1).Speed, "") & glBattersDB(i1).Steal & Format(glBattersDB(i1).Jump, "")
                            If mType > 0 Then t = ""
                        Case 3
                            t = Format(glBattersDB(i1).Bunt, "")
                            If mType > 0 Then t = ""

                        ' Each stat column takes a two-digit index from a code string for its
                        ' view; for example, x = 6 reads the third pair, "19" for real and "15"
                        ' for replay. A zero shows as "-", column 6 gets three decimals, and in
                        ' the ratings view these cells stay blank.
                        Case 4 To 9
                            Dim iV As Single = 0
                            Select Case mType
                                Case 2
                                    iV = glBattersDB(i1).Stats.Real_T(Val(Mid$("010219070809", 1 + (x - 4) * 2, 2)))

                                Case 1
                                    iV = GetBatStatID(i1, glData.Team)
                                    ' Replay stats go through GetBatStatID, and a result of 0
                                    ' means no record, so the value stays 0.
                                    If iV > 0 Then iV = glPTStatsB(iV).Data(Val(Mid$("030415091011", 1 + (x - 4) * 2, 2)), 0, 0)
                            End Select
                            If iV = 0 Then
                                t = "-"
                            Else

                                Select Case x
                                    Case 4, 5, 7 To 9
                                        t = Format(iV, "")
                                    Case 6
                                        t = Format(iV, "#.000")
                                End Select
                            End If
                            If mType = 0 Then
                                t = ""
                            End If

                        Case Else
                            ' p = x - 9 gives position codes 1 (P) to 9 (RF).
                            Dim p As Integer = x - 9
                            Dim s As Single = 0

                            t = ""
                            sD = ""
                            ' Only non-pitcher fielding cells get the "#" marker. Their tag is
                            ' "<index>-<p>", so Lineup_Select adds the player at that position.
                            If p > 1 Then
                                sD = "#"
                            End If
                            sID = Format(i1, "") & "-" & Format(p, "")

                            Select Case mType
                                Case 2
                                    s = glBattersDB(i1).Stats.RealF_T(1, p)
                                    If s > 0 Then t = Format(s, "")
                                Case 1
                                    s = GetFieldStatID(i1, glData.Team, p)
                                    If s > 0 Then s = glPTStatsF(s).Data(4, 0)
                                    If s > 0 Then t = Format(s, "")
                                Case 0
                                    t = ""
                                    ' Ratings show Def alone for P and 1B to SS, and Def plus the
                                    ' arm value for C and the outfield. The error figure goes into
                                    ' tA and is drawn with AddGridTBx.
                                    If glBattersDB(i1).Fielding(p).Def > 0 Then
                                        Select Case p
                                            Case 1, 3 To 6
                                                t = Format(glBattersDB(i1).Fielding(p).Def, "")
                                            Case Else
                                                t = Format(glBattersDB(i1).Fielding(p).Def, "") & "-" & fGetArmString(glBattersDB(i1).Fielding(p).Arm)
                                        End Select

                                        tA = Format(glBattersDB(i1).Fielding(p).FError, "")
                                    End If
                            End Select
                    End Select

                    ' The sorted column is bolded at x = mSort in ratings and at x = mSort + 2 in
                    ' the stats views, matching the shift further down.
                    Select Case mType
                        Case 1, 2
                            If x = mSort + 2 Then
                                L &= "B"
                            End If
                        Case Else
                            If x = mSort Then
                                L &= "B"
                            End If
                    End Select

                    If t <> "" Then
                        'Check if the Guy is in the Team Lineup - if so, use "L" in ID
                        For B1 = 1 To 9
                            If mLU(B1, 1) = i1 And Right(sID, 1) <> "L" Then sD = ""
                        Next


                        ' In ratings, fielding columns move left by 6, so x = 10 lands in column 4
                        ' under P. In the stats views, every column past bats moves left by 2, so
                        ' x = 4 lands in column 2 under G.
                        Dim xp As Integer = x
                        Select Case mType
                            Case 0
                                If x > 8 Then xp -= 6
                            Case 1, 2
                                If x > 1 Then xp -= 2
                        End Select
                        If tA <> "" Then
                            AddGridTBx(glSeasonW.g_Team_Lineup_Selection, t, tA, cF, .RowDefinitions.Count - 1, xp, 12, L & sD, sID)

                        Else
                            AddGridTB(glSeasonW.g_Team_Lineup_Selection, t, cF, .RowDefinitions.Count - 1, xp, L & sD, 12, , , sID)
                        End If
                    End If
                Next
            Next
        End With
        ' Keeps the bat card in step with the selection.
        If mBatSel > 0 Then
            ShowBatCardT(mBatSel)
        Else
            glSeasonW.bdr_BatCardT.Visibility = Visibility.Collapsed
        End If


    End Sub
    ''' <summary>
    ''' Bubble sort over mBatSort that repeats passes until one makes no swap. Only strict
    ''' comparisons swap, so tied players keep their relative order, and mBatters itself is never
    ''' reordered.
    ''' </summary>
    Public Sub SortTeamLineup()

        ReDim mBatSort(UBound(mBatters))

        For i = 1 To UBound(mBatters)
            mBatSort(i) = i
        Next

        Dim bDone As Boolean = False
        Do
            bDone = True

            For c = 1 To UBound(mBatters) - 1

                Dim bSwap As Boolean = False
                Dim pSort As Integer = mSort
                Dim i1 As Integer = mBatters(mBatSort(c))            'Guy 1
                Dim i2 As Integer = mBatters(mBatSort(c + 1))        'Guy 2

                ' mSort is the clicked header column. The stats views have no SPD and BUNT
                ' columns, so their columns after BATS are shifted by two to line up with the ratings layout.
                Select Case mType
                    Case 1, 2
                        If pSort > 1 Then pSort += 2
                End Select

                ' Names sort ascending by surname and then first name, ignoring case. Bats, speed
                ' and bunt put higher values first.
                Select Case pSort
                    Case 0
                        If UCase(Trim(glBattersDB(i1).sName) & Trim(glBattersDB(i1).cName)) > UCase(Trim(glBattersDB(i2).sName) & Trim(glBattersDB(i2).cName)) Then bSwap = True
                    Case 1
                        If glBattersDB(i1).Bats < glBattersDB(i2).Bats Then
                            bSwap = True
                        End If
                    Case 2
                        If glBattersDB(i1).Speed < glBattersDB(i2).Speed Then
                            bSwap = True
                        End If

                    Case 3
                        If glBattersDB(i1).Bunt < glBattersDB(i2).Bunt Then
                            bSwap = True
                        End If
                    Case Else
                        Dim v1 As Single = 0
                        Dim v2 As Single = 0
                        ' Fielding position is p = pSort - 9 in the stats views and p = pSort - 3
                        ' in ratings, so the P heading (column 8 in stats, column 4 in ratings)
                        ' gives 1 either way.
                        Dim p As Integer = pSort - 9
                        If mType = 0 Then
                            p = pSort - 3
                        End If

                        Select Case mType
                            Case 0
                                If p < 10 Then
                                    Select Case p
                                        ' P and 1B to SS sort ascending on Def*100 plus 100 minus
                                        ' errors, with an unrated Def of 0 counted as 6. For
                                        ' example, Def 2 with 5 errors scores 295, Def 3 with 20
                                        ' errors 380, and an unrated player 700, so they come in
                                        ' that order.
                                        Case 1, 3 To 6
                                            v1 = glBattersDB(i1).Fielding(p).Def * 100
                                            If v1 = 0 Then v1 = 600
                                            v1 += 100 - glBattersDB(i1).Fielding(p).FError

                                            v2 = glBattersDB(i2).Fielding(p).Def * 100
                                            If v2 = 0 Then v2 = 600
                                            v2 += 100 - glBattersDB(i2).Fielding(p).FError

                                            If v1 > v2 Then
                                                bSwap = True
                                            End If

                                        Case Else
                                            ' C and the outfield sort descending on Def + Arm/10 +
                                            ' FError/1000, so Def counts most, then arm, then
                                            ' errors.
                                            v1 = glBattersDB(i1).Fielding(p).Def
                                            v1 += glBattersDB(i1).Fielding(p).Arm / 10
                                            v1 += glBattersDB(i1).Fielding(p).FError / 1000

                                            v2 = glBattersDB(i2).Fielding(p).Def
                                            v2 += glBattersDB(i2).Fielding(p).Arm / 10
                                            v2 += glBattersDB(i2).Fielding(p).FError / 1000

                                            If v1 < v2 Then
                                                bSwap = True
                                            End If

                                    End Select
                                End If
                            Case 1, 2
                                Select Case pSort
                                    ' Stat columns read the same code strings as DisplayTeamLineup
                                    ' and put higher values first; a missing replay record counts
                                    ' as 0.
                                    Case 4 To 9
                                        Select Case mType
                                            Case 2
                                                v1 = glBattersDB(i1).Stats.Real_T(Val(Mid$("010219070809", 1 + (pSort - 4) * 2, 2)))
                                                v2 = glBattersDB(i2).Stats.Real_T(Val(Mid$("010219070809", 1 + (pSort - 4) * 2, 2)))
                                                If v1 < v2 Then bSwap = True
                                            Case 1
                                                v1 = GetBatStatID(i1, glData.Team)
                                                v2 = GetBatStatID(i2, glData.Team)
                                                If v1 > 0 Then v1 = glPTStatsB(v1).Data(Val(Mid$("030415091011", 1 + (pSort - 4) * 2, 2)), 0, 0)
                                                If v2 > 0 Then v2 = glPTStatsB(v2).Data(Val(Mid$("030415091011", 1 + (pSort - 4) * 2, 2)), 0, 0)
                                                If v1 < v2 Then
                                                    bSwap = True
                                                End If
                                        End Select
                                    ' Fielding stats also sort descending, taking the same real or
                                    ' replay values as the list cells.
                                    Case Else
                                        'Field
                                        Select Case mType
                                            Case 2
                                                v1 = glBattersDB(i1).Stats.RealF_T(1, p)
                                                v2 = glBattersDB(i2).Stats.RealF_T(1, p)
                                                If v1 < v2 Then
                                                    bSwap = True
                                                End If
                                            Case 1
                                                v1 = GetFieldStatID(i1, glData.Team, p)
                                                v2 = GetFieldStatID(i2, glData.Team, p)
                                                If v1 > 0 Then v1 = glPTStatsF(v1).Data(4, 0)
                                                If v2 > 0 Then v2 = glPTStatsF(v2).Data(4, 0)
                                                If v1 < v2 Then
                                                    bSwap = True
                                                End If
                                        End Select
                                End Select
                        End Select

                End Select

                If bSwap Then
                    bDone = False
                    Dim iT As Integer = mBatSort(c)
                    mBatSort(c) = mBatSort(c + 1)
                    mBatSort(c + 1) = iT

                End If

            Next
        Loop Until bDone

    End Sub
    ''' <summary>
    ''' The heading's tag is its column index. Sorting reuses the current mBatters without
    ''' refiltering.
    ''' </summary>
    Public Sub Lineup_Sort(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        Dim k = CType(sender, FrameworkElement).Tag

        mSort = Val(k)

        SortTeamLineup()
        DisplayTeamLineup()
    End Sub
    Public Sub Lineup_Select(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        ' The tag is "<player index>-<position>", with an optional L on the name cell of a player
        ' already in the lineup.
        Dim s() As String = Split(CType(sender, FrameworkElement).Tag, "-")
        Dim n As DateTime = Now
        Dim bCheckNow As Boolean = False

        ' A player already in the lineup only gets his card shown.
        If Right(s(1), 1) = "L" Then
            bCheckNow = True
            s(1) = Left(s(1), Len(s(1)) - 1)
            ShowBatCardT(Val(s(0)))
        Else
            Dim p As Integer = Val(s(1))
            ' A second click on the selected player before OldNow, which is half a second after
            ' the earlier click, adds him to the lineup. He goes in at the clicked cell's position
            ' p, or with no position (p = 0) from the name cell.
            If n <= OldNow And mBatSel = Val(s(0)) Then
                mBatSel = 0
                AddToLineup(Val(s(0)), p)
            Else

                ' A player already in the lineup is never selected. The list is redrawn either way
                ' and the double-click window restarts.
                If fInTeamLU(Val(s(0))) = False Then mBatSel = Val(s(0))

                DisplayTeamLineup()
                OldNow = Now.AddSeconds(0.5)
            End If

        End If

    End Sub
    ''' <summary>
    ''' Calls ShowBatCard with mode 4 and the player index, leaving the other arguments empty, then
    ''' makes the card visible.
    ''' </summary>
    Public Sub ShowBatCardT(iP As Integer)
        Dim iT As Integer = 4
        Dim i As Integer = iP
        Dim b As Boolean = False
        Dim B1 As Border = Nothing
        Dim O As c_BattersDB = Nothing
        Dim OT As c_TeamsDB = Nothing
        ShowBatCard(iT, i, b, B1, O, OT)
        glSeasonW.bdr_BatCardT.Visibility = Visibility.Visible

    End Sub
    ''' <summary>
    ''' Scans column 1 of slots 1 to 9. An ID of 0 returns True whenever some slot is empty.
    ''' </summary>
    Public Function fInTeamLU(ID As Integer) As Boolean
        fInTeamLU = False
        For i = 1 To 9
            If mLU(i, 1) = ID Then
                fInTeamLU = True
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Adds a batter without duplicating him. He takes the first empty slot, and whichever other
    ''' slot already held Pos then loses its position. Example: if slot 3 plays SS (6) and a new
    ''' batter is added at 6 into slot 8, slot 3 is reset to 0. With all nine slots filled, nobody
    ''' is added and no slot changes.
    ''' </summary>
    Public Sub AddToLineup(ID As Integer, Pos As Integer)

        For i = 1 To 9
            If mLU(i, 1) = ID Then Exit Sub
        Next

        For i = 1 To 9
            If mLU(i, 1) = 0 Then
                mLU(i, 1) = ID
                mLU(i, 2) = Pos
                Exit For
            End If
        Next

        If Pos > 0 And fInTeamLU(ID) Then
            For i = 1 To 9
                If mLU(i, 2) = Pos Then
                    If mLU(i, 1) <> ID Then
                        mLU(i, 2) = 0
                        Exit For
                    End If
                End If
            Next
        End If

        ShowLU()
    End Sub
    ''' <summary>
    ''' Empties the lineup and detaches it from any stored entry. Both the lineup grid and the
    ''' player list are redrawn so that released players show again.
    ''' </summary>
    Public Sub ClearLU()
        mBatSel = 0
        mPosSel = 0
        mPosSwitch = 0
        mThisLU = -1
        For i = 1 To 9
            mLU(i, 1) = 0
            mLU(i, 2) = 0
        Next
        ShowLU()
        DisplayTeamLineup()
    End Sub
    ''' <summary>
    ''' Overwrites the current stored entry from mLU. Each slot is zeroed first so empty slots store
    ''' 0, DH is 1 only when all nine are filled, and the name changes only when one is passed.
    ''' </summary>
    Public Sub UpdateLU(Optional Name As String = "")

        'Check DH Status
        Dim DH As Integer = 1
        For i = 1 To 9
            mLoadedLU(mThisLU).POS(i) = 0
            mLoadedLU(mThisLU).Field(i) = 0
            If mLU(i, 1) = 0 Then
                DH = 0
            Else
                mLoadedLU(mThisLU).POS(i) = mLU(i, 1)
                mLoadedLU(mThisLU).Field(i) = mLU(i, 2)
            End If

        Next
        If Name <> "" Then
            mLoadedLU(mThisLU).Name = Name
        End If
        mLoadedLU(mThisLU).Team = glData.Team
        mLoadedLU(mThisLU).DH = DH

        ' After saving, the screen lineup is cleared and mThisLU returns to -1, so the stored
        ' lineup is no longer shown as current.
        SaveLU()
        ClearLU()
        ShowLU()

    End Sub
End Module
