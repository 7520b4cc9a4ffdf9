' Builds the play-entry panel for a live game inside the season window's reroll area: a tab strip,
' a small pitcher-versus-batter stats box, and one of three button layouts chosen by
' glData.InputShowing. ShowInput is the single redraw entry point, and each click handler here
' (tab, bunt toggle, OK/Cancel/ERROR) changes shared state in glData or glGame(glData.RTSGame) and
' then calls ShowInput again to rebuild the panel from scratch. Buttons carry a Tag string that
' the Engine_Input click handlers use to tell which play, fielder cell or runner cell was chosen.
' Whether a play button is enabled is worked out at draw time from current base occupancy and
' outs, not stored.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Module Display_Input

    ''' <summary>
    ''' Returns a horizontal strip with the three tabs and, on the Standard tab only, a box showing
    ''' glData.InputKey. Each tab number (1 to 3) goes to MenuBorder as text, matching the
    ''' Val(sender.Tag) parse in InputTab_Click.
    ''' </summary>
    Public Function GetInputTabs() As StackPanel
        Dim x As New StackPanel
        x.Orientation = Orientation.Horizontal
        ' Split yields three names, so the loop runs i = 1 to 3 and tabs(i - 1) picks the matching
        ' label.
        Dim tabs() As String = Split("Standard*Detail*Rare", "*")
        For i = 1 To UBound(tabs) + 1
            Dim fc As Brush = Brushes.White
            Dim bc As Color = glColours.Background
            ' During a detail entry (Detail tab with InputScoring above zero) the other two tabs
            ' are greyed. InputTab_Click refuses to switch in the same state, so the grey is the
            ' visible side of that lock.
            If glData.InputShowing = 2 And i <> 2 And glData.InputScoring > 0 Then bc = Colors.Gray
            Dim bbc As Brush = New SolidColorBrush(bc)
            Dim bfc As Brush = New SolidColorBrush(bc)
            ' The selected tab is drawn inverted: white fill with text in the theme background
            ' colour. Unselected tabs use the background colour for both border and fill, with
            ' white text.
            If i = glData.InputShowing Then
                fc = New SolidColorBrush(glColours.Background)
                bfc = Brushes.White
            End If
            x.Children.Add(MenuBorder(Format(i, ""), tabs(i - 1), bbc, bfc, fc, "IN"))
        Next
        ' The key TextBlock is stored in glData.InputTB rather than a local, so it can still be
        ' reached after this strip is returned. A new one is made on every redraw, so a reference
        ' kept from an earlier draw points at a discarded control.
        If glData.InputShowing = 1 Then
            Dim ibdr As New Border
            With ibdr
                .Background = Brushes.White
                .CornerRadius = New CornerRadius(0)
                .BorderBrush = New SolidColorBrush(glColours.Background)
                .BorderThickness = New Thickness(1)
                .Margin = New Thickness(fGetMargin(5))
                .VerticalAlignment = VerticalAlignment.Center
            End With
            glData.InputTB = New TextBlock
            With glData.InputTB
                ' Width is sized for eight "D" characters at size 11 while the text uses size 10,
                ' which leaves slack around the centred key.
                .Width = GetFontWidth(GetFontSize(11), "DDDDDDDD")
                .Text = glData.InputKey
                .VerticalAlignment = VerticalAlignment.Center
                .Margin = New Thickness(0)
                .Padding = New Thickness(0)
                .FontSize = GetFontSize(10)
                .Foreground = New SolidColorBrush(glData.InputColor)
                .FontWeight = FontWeights.Bold
                .TextAlignment = TextAlignment.Center
            End With
            ibdr.Child = glData.InputTB
            x.Children.Add(ibdr)
        End If

        Return x
    End Function

    ''' <summary>
    ''' Fills stk_pitchoptions with a summary grid. The pitcher block uses columns 0–1 and the
    ''' batter block columns 2–3, each with a title, a photo row and six stat lines. AddGridTB takes
    ''' the row as its fourth argument and the column as its fifth, as the ShowInput calls with
    ''' explicit row numbers show.
    ''' </summary>
    Public Sub ShowInputStats()
        glSeasonW.stk_pitchoptions.Visibility = Visibility.Visible
        glSeasonW.stk_pitchoptions.Children.Clear()

        Dim b As New Grid
        ' Rows are one fortieth of the window height. Row 1 is then switched to Auto so it grows
        ' to fit the player photos.
        SetGrid(b, 8, 4, glSeasonW.ActualHeight / 40, "1111")
        b.RowDefinitions(1).Height = New GridLength(1, GridUnitType.Auto)
        b.Width = glSeasonW.ActualWidth / 10
        glSeasonW.stk_pitchoptions.Children.Add(b)
        b.Background = Brushes.Transparent
        Dim fs As Integer = 12

        ' The empty entry between "PITCHING" and "IP" gives a blank header in row 1, the photo
        ' row, so the six stat names land in rows 2 to 7 of column 0.
        Dim heads() As String = Split("PITCHING::IP:H:HR:R:BB:K", ":")
        For i = 0 To UBound(heads)
            If i = 0 Then
                ' The title passes spans 1 and 2 so it stretches over both pitcher columns. Every
                ' other header takes a single cell.
                AddGridTB(b, heads(i), Brushes.White, i, 0, "CB", fs, 1, 2)
            Else
                AddGridTB(b, heads(i), Brushes.White, i, 0, "CB", fs, 1, 1)
            End If
        Next

        ' Bat is the batting side's index, so 1 - Bat flips 0 to 1 and 1 to 0 to address the
        ' fielding team. Position 1 of that side supplies the photo and the stats below.
        Dim UID As Integer = fGetFielderID(1 - glGame(glData.RTSGame).Bat, 1).UID
        Dim ppic As String = fGetPPic(UID, glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).id)
        ' An empty path means no photo, and the Auto row then has no picture to size it.
        If ppic <> "" Then
            Try
                Dim im As New Image
                With im
                    ' Building the Uri or loading the bitmap can throw on a bad path. The Catch
                    ' shows the path in a message box and the panel is drawn without that picture.
                    .Source = New BitmapImage(New System.Uri(ppic))
                    .Margin = New Thickness(2)
                    ' Caps the photo at four row units (4 × ActualHeight / 40), so a picture makes
                    ' the Auto row at most a tenth of the window tall plus its margin.
                    .MaxHeight = glSeasonW.ActualHeight / 40 * 4
                    Grid.SetRow(im, 1)
                    Grid.SetColumnSpan(im, 2)
                    b.Children.Add(im)
                End With
            Catch
                MsgBox("Picture file error: " & ppic)
            End Try
        End If


        Dim pid As Integer = fGetFielderID(1 - glGame(glData.RTSGame).Bat, 1).UID
        ' Stats are only drawn when the fielder lookup returns a positive UID.
        If pid > 0 Then
            ' The stat collection comes from glGA, but the index into it is the team's PitcherUp
            ' from glGame. Both use the same fielding-team number.
            Dim ps As c_PitchStats = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp)
            ' Despite its name, col goes into AddGridTB's row slot, so the values run down rows 2
            ' to 7 in column 1, beside their headers.
            Dim col As Integer = 2
            ' IP(0) is treated as a count of outs and turned into innings notation: whole innings
            ' plus one tenth per extra out. For example, 14 outs gives Int(14 / 3) = 4 plus (14
            ' Mod 3) / 10 = 0.2, shown as "4.2" by the "#0.0" format.
            Dim aip As Single = Int(ps.IP(0) / 3) + (ps.IP(0) Mod 3) / 10
            AddGridTB(b, Format(aip, "#0.0"), Brushes.White, col, 1, "C", fs)
            col += 1
            ' Hits(0, 0) fills the H line and Hits(4, 0) the HR line. The batting block below
            ' reads the same index pairs.
            AddGridTB(b, ps.Hits(0, 0), Brushes.White, col, 1, "C", fs)
            col += 1
            AddGridTB(b, ps.Hits(4, 0), Brushes.White, col, 1, "C", fs)
            col += 1
            AddGridTB(b, ps.r(0), Brushes.White, col, 1, "C", fs)
            col += 1
            AddGridTB(b, ps.BB(0), Brushes.White, col, 1, "C", fs)
            col += 1
            AddGridTB(b, ps.k(0), Brushes.White, col, 1, "C", fs)
            col += 1
        End If

        ' Same layout as the pitching block, but in columns 2 and 3. The blank second entry again
        ' keeps row 1 free for the batter photo.
        heads = Split("BATTING::AB:H:HR:RBI:BB:K", ":")
        For i = 0 To UBound(heads)
            If i = 0 Then
                AddGridTB(b, heads(i), Brushes.White, i, 2, "CB", fs, 1, 2)
            Else
                AddGridTB(b, heads(i), Brushes.White, i, 2, "CB", fs, 1, 1)
            End If
        Next
        UID = fGetBatterUID()
        ' The batting side is addressed with Bat directly, unlike the pitching block, which flips
        ' it.
        ppic = fGetPPic(UID, glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id)
        If ppic <> "" Then
            Try
                Dim im As New Image
                With im
                    .Source = New BitmapImage(New System.Uri(ppic))
                    .Margin = New Thickness(2)
                    .MaxHeight = glSeasonW.ActualHeight / 40 * 4
                    Grid.SetRow(im, 1)
                    ' Column 2 with a span of 2 puts the batter photo over the batting columns,
                    ' next to the pitcher photo in columns 0–1.
                    Grid.SetColumn(im, 2)
                    Grid.SetColumnSpan(im, 2)
                    b.Children.Add(im)
                End With
            Catch
                MsgBox("Picture file error: " & ppic)
            End Try
        End If

        Dim bid As Integer = fGetBatterUID()
        If bid > 0 Then
            ' The batter's stats are reached in two steps: BatterUp picks a slot in Lineup, and
            ' the value in that slot indexes BatStats.
            Dim bs As c_BatStats = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp))
            Dim col As Integer = 2
            ' As above, col is the row argument, so AB through K fill rows 2 to 7 of column 3.
            AddGridTB(b, bs.AB(0), Brushes.White, col, 3, "C", fs)
            col += 1
            AddGridTB(b, bs.Hits(0, 0), Brushes.White, col, 3, "C", fs)
            col += 1
            AddGridTB(b, bs.Hits(4, 0), Brushes.White, col, 3, "C", fs)
            col += 1
            AddGridTB(b, bs.RBI(0), Brushes.White, col, 3, "C", fs)
            col += 1
            AddGridTB(b, bs.BB(0), Brushes.White, col, 3, "C", fs)
            col += 1
            AddGridTB(b, bs.k(0), Brushes.White, col, 3, "C", fs)
            col += 1
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the whole entry panel from current state. Each handler in this module that changes
    ''' input state ends by calling it, so it clears stk_ReRolls and creates fresh controls rather
    ''' than updating existing ones.
    ''' </summary>
    Public Sub ShowInput()
        glSeasonW.g_Lineups.Visibility = Visibility.Collapsed
        glSeasonW.g_ReplayNetwork.Visibility = Visibility.Collapsed
        glSeasonW.stk_ReRolls.Children.Clear()
        ' Lineups and the replay grid are collapsed so the reroll area can host the entry panel.
        glSeasonW.stk_ReRolls.Background = Brushes.Transparent
        ' The panel width is a fifth of the window, capped at 1.3 times the bat card width. w
        ' keeps the capped value because Width itself still holds the uncapped number. For
        ' example, a window 1000 wide gives 200; a bat card 120 wide caps that at 156, so w is 156
        ' and the button grid gets about 148.
        glSeasonW.stk_ReRolls.MaxWidth = glSeasonW.bdr_BatCard.ActualWidth * 1.3
        glSeasonW.stk_ReRolls.Width = glSeasonW.ActualWidth / 5
        Dim w As Integer = glSeasonW.stk_ReRolls.Width
        If w > glSeasonW.stk_ReRolls.MaxWidth Then w = glSeasonW.stk_ReRolls.MaxWidth
        glSeasonW.stk_batoptions.Visibility = Visibility.Hidden
        glSeasonW.stk_pitchoptions.Visibility = Visibility.Hidden
        ' Both option panels are hidden first. ShowInputStats then makes stk_pitchoptions visible
        ' again with the stats box, so the stats replace any pitch options.
        ShowInputStats()

        ' The dice grid is hidden while entry is shown.
        glSeasonW.grd_dice.Visibility = Visibility.Hidden

        Dim fs As Single = GetFontSize(12)

        Dim cp As StackPanel = GetInputTabs()
        Grid.SetColumnSpan(cp, 40)
        glSeasonW.stk_ReRolls.Children.Add(cp)
        cp.HorizontalAlignment = HorizontalAlignment.Left

        Dim bc As Grid = SetNewReRollGrid(True, 0)
        bc.Background = Brushes.Transparent
        bc.Width = w * 0.95
        ' Forty-one fixed-height rows (0 to 40), each one 43rd of the window height, give every
        ' layout below the same row grid. Content can use rows up to 40.
        For Down As Integer = 0 To 40
            bc.RowDefinitions.Add(New RowDefinition)
            bc.RowDefinitions(Down).Height = New GridLength(glSeasonW.ActualHeight / 43)
        Next
        ' Row 0 is collapsed so the layouts, which start at row 1, sit directly under the tabs.
        bc.RowDefinitions(0).Height = New GridLength(0)
        ' A zero InputShowing is treated as the Standard tab and stored. The tab strip was already
        ' built above, so the highlight catches up on the next redraw.
        If glData.InputShowing = 0 Then glData.InputShowing = 1
        Select Case glData.InputShowing
            Case 1
                ' Row 11 is zeroed, leaving no gap between the fielder-number strip in row 10 and
                ' the groundout heading in row 12.
                bc.RowDefinitions(11).Height = New GridLength(0)
                bc.ColumnDefinitions.Add(New ColumnDefinition)
                bc.ColumnDefinitions.Add(New ColumnDefinition)
                bc.ColumnDefinitions.Add(New ColumnDefinition)
                bc.ColumnDefinitions.Add(New ColumnDefinition)
                ' A base counts as occupied when its Bases entry is above zero, and bEmpty is true
                ' only when the three entries sum to zero. These flags decide which buttons are
                ' enabled; disabled ones are drawn grey with no click handler.
                Dim bEmpty As Boolean = (glGame(glData.RTSGame).Bases(1) + glGame(glData.RTSGame).Bases(2) + glGame(glData.RTSGame).Bases(3)) = 0
                Dim Base1 As Boolean = glGame(glData.RTSGame).Bases(1) > 0
                Dim Base2 As Boolean = glGame(glData.RTSGame).Bases(2) > 0
                Dim Base3 As Boolean = glGame(glData.RTSGame).Bases(3) > 0
                ' True when there are two outs. Every double-play button requires it to be false.
                Dim DoublePlay As Boolean = glGame(glData.RTSGame).Outs = 2
                ' Buttons given no Tag use their trimmed label as the tag, so "S", "D", "T", "HR",
                ' "K" and similar labels are what the shared click handler sees.
                AddInputButton(bc, "S", 1, 1, 0, 1)
                AddInputButton(bc, "D", 1, 1, 1, 1)
                AddInputButton(bc, "T", 1, 1, 2, 1)
                AddInputButton(bc, "HR", 1, 1, 3, 1)
                ' Hits with extra advancement, balks, passed balls and wild pitches all need at
                ' least one runner on base.
                AddInputButton(bc, "S+", 1, 2, 0, 1, Not bEmpty)
                AddInputButton(bc, "D+", 1, 2, 1, 1, Not bEmpty)
                AddInputButton(bc, "SL+", 1, 2, 2, 1, Not bEmpty)
                AddInputButton(bc, "S+B+", 1, 2, 3, 1, Not bEmpty)
                AddInputButton(bc, "K", 2, 3, 0, 1)
                AddInputButton(bc, "BB", 1, 3, 1, 1)
                AddInputButton(bc, "IBB", 1, 3, 2, 1)
                AddInputButton(bc, "HBP", 1, 3, 3, 1)
                AddInputButton(bc, "BK", 1, 4, 0, 1, Not bEmpty)
                AddInputButton(bc, "PB", 1, 4, 1, 1, Not bEmpty)
                AddInputButton(bc, "WP", 1, 4, 2, 1, Not bEmpty)
                ' Enabled only when runners are on second or third and first is empty.
                AddInputButton(bc, "S-HOLD", 1, 4, 3, 1, Not Base1 And Not bEmpty)
                AddInputButton(bc, "FC", 1, 5, 0, 1, Not bEmpty)
                AddInputButton(bc, "CI", 2, 5, 1, 1)
                AddGridTB(bc, "Play + Fielder", Brushes.Black, 6, 0, "BLI", 11, 1, 4)
                ' These WF-coded plays sit under the Play + Fielder heading. AddInputButton paints
                ' yellow the one whose two-digit number equals glData.WaitForFielder.
                AddInputButton(bc, "F", 2, 7, 0, 1, , "WF01")
                AddInputButton(bc, "FO", 2, 7, 1, 1, , "WF02")
                AddInputButton(bc, "L", 2, 7, 2, 1, , "WF03")
                AddInputButton(bc, "P", 2, 7, 3, 1, , "WF04")
                AddInputButton(bc, "E", 1, 8, 0, 1, , "WF05")
                AddInputButton(bc, "E+", 1, 8, 1, 1, , "WF06")
                AddInputButton(bc, "S+E", 1, 8, 2, 1, , "WF07")
                ' The sacrifice buttons go in their own three-column grid, inside a StackPanel
                ' spanning all four main columns, so three buttons share the width of four.
                Dim cp2 As New StackPanel
                Dim sg As New Grid
                sg.ColumnDefinitions.Add(New ColumnDefinition)
                sg.ColumnDefinitions.Add(New ColumnDefinition)
                sg.ColumnDefinitions.Add(New ColumnDefinition)
                AddInputButton(sg, " SAC H ", 1, 0, 0, 1, Not bEmpty, "WF08")
                AddInputButton(sg, " SAC H+E ", 1, 0, 1, 1, Not bEmpty, "WF09")
                ' The sacrifice fly needs a runner on third; the two sacrifice bunt buttons only
                ' need some runner on base.
                AddInputButton(sg, " SAC F ", 1, 0, 2, 1, Base3, "WF10")
                cp2.Orientation = Orientation.Horizontal
                cp2.Children.Add(sg)
                bc.Children.Add(cp2)
                Grid.SetColumnSpan(cp2, 4)
                Grid.SetRow(cp2, 9)
                cp2 = New StackPanel
                sg = New Grid
                ' Nine narrow buttons for fielder numbers 1 to 9, tagged FR01 to FR09. The fixed
                ' "FR0" prefix yields two-digit codes because i never exceeds 9.
                For i = 1 To 9
                    sg.ColumnDefinitions.Add(New ColumnDefinition)
                    AddInputButton(sg, " " & Format(i, "") & " ", 3, 0, i - 1, 1, , "FR0" & Format(i, ""))
                Next
                cp2.Orientation = Orientation.Horizontal
                cp2.VerticalAlignment = VerticalAlignment.Stretch
                sg.VerticalAlignment = VerticalAlignment.Stretch
                cp2.Children.Add(sg)
                bc.Children.Add(cp2)
                Grid.SetColumnSpan(cp2, 4)
                Grid.SetRow(cp2, 10)

                ' Each groundout group follows one pattern: a heading spanning four columns, then
                ' G-coded buttons over the next rows. The digit after G matches the heading (1
                ' first, 2 second, 3 third, 4 home), and the last two digits number the button
                ' within its group.
                AddGridTB(bc, "Groundout 1st (advance)", Brushes.Black, 12, 0, "BLI", 11, 1, 4)
                AddInputButton(bc, "1u", 2, 13, 0, 1, , "G101")
                AddInputButton(bc, "3-1", 2, 13, 1, 1, , "G102")
                AddInputButton(bc, "1-3", 2, 13, 2, 1, , "G103")
                AddInputButton(bc, "2-3", 2, 13, 3, 1, , "G104")
                AddInputButton(bc, "3u", 2, 14, 0, 1, , "G105")
                AddInputButton(bc, "4-3", 2, 14, 1, 1, , "G106")
                AddInputButton(bc, "5-3", 2, 14, 2, 1, , "G107")
                AddInputButton(bc, "6-3", 2, 14, 3, 1, , "G108")

                AddGridTB(bc, "Forceout 2nd [GF] (advance)", Brushes.Black, 15, 0, "BLI", 11, 1, 4)
                ' A force at second needs a runner on first, so this whole group follows Base1.
                AddInputButton(bc, "1-4", 2, 16, 0, 1, Base1, "G201")
                AddInputButton(bc, "2-4", 2, 16, 1, 1, Base1, "G202")
                AddInputButton(bc, "3-4", 2, 16, 2, 1, Base1, "G203")
                AddInputButton(bc, "4u", 2, 16, 3, 1, Base1, "G204")
                AddInputButton(bc, "5-4", 2, 17, 0, 1, Base1, "G205")
                AddInputButton(bc, "6-4", 2, 17, 1, 1, Base1, "G206")
                AddInputButton(bc, "1-6", 2, 17, 2, 1, Base1, "G207")
                AddInputButton(bc, "2-6", 2, 17, 3, 1, Base1, "G208")
                AddInputButton(bc, "3-6", 2, 18, 0, 1, Base1, "G209")
                AddInputButton(bc, "4-6", 2, 18, 1, 1, Base1, "G210")
                AddInputButton(bc, "5-6", 2, 18, 2, 1, Base1, "G211")
                AddInputButton(bc, "6u", 2, 18, 3, 1, Base1, "G212")

                AddGridTB(bc, "Groundout 3rd (advance)", Brushes.Black, 19, 0, "BLI", 11, 1, 4)
                ' Outs at third need a runner on second; the home group below likewise needs a
                ' runner on third.
                AddInputButton(bc, "1-5", 2, 20, 0, 1, Base2, "G301")
                AddInputButton(bc, "2-5", 2, 20, 1, 1, Base2, "G302")
                AddInputButton(bc, "3-5", 2, 20, 2, 1, Base2, "G303")
                AddInputButton(bc, "4-5", 2, 20, 3, 1, Base2, "G304")
                AddInputButton(bc, "5u", 2, 21, 0, 1, Base2, "G305")
                AddInputButton(bc, "6-5", 2, 21, 1, 1, Base2, "G306")

                AddGridTB(bc, "Groundout Home (advance)", Brushes.Black, 22, 0, "BLI", 11, 1, 4)
                AddInputButton(bc, "1-2", 2, 23, 0, 1, Base3, "G401")
                AddInputButton(bc, "2u", 2, 23, 1, 1, Base3, "G402")
                AddInputButton(bc, "3-2", 2, 23, 2, 1, Base3, "G403")
                AddInputButton(bc, "4-2", 2, 23, 3, 1, Base3, "G404")
                AddInputButton(bc, "5-2", 2, 24, 0, 1, Base3, "G405")
                AddInputButton(bc, "6-2", 2, 24, 1, 1, Base3, "G406")

                AddGridTB(bc, "Double Play [D] (advance)", Brushes.Black, 25, 0, "BLI", 11, 1, 4)
                ' Each double play needs a runner on the base its middle throw targets. Throws
                ' home (-2-) need third occupied, throws to second (-4- or -6-) need first, and
                ' L46 and L64 need second. All of them are off at two outs.
                AddInputButton(bc, "1-2-3", 2, 26, 0, 1, Base3 And (Not DoublePlay), "DP01")
                AddInputButton(bc, "1-4-3", 2, 26, 1, 1, Base1 And (Not DoublePlay), "DP02")
                AddInputButton(bc, "1-6-3", 2, 26, 2, 1, Base1 And (Not DoublePlay), "DP03")

                AddInputButton(bc, "3-2-3", 2, 27, 0, 1, Base3 And (Not DoublePlay), "DP04")
                AddInputButton(bc, "3-4-3", 2, 27, 1, 1, Base1 And (Not DoublePlay), "DP05")
                AddInputButton(bc, "3-6-3", 2, 27, 2, 1, Base1 And (Not DoublePlay), "DP06")

                AddInputButton(bc, "4-2-3", 2, 28, 0, 1, Base3 And (Not DoublePlay), "DP07")
                AddInputButton(bc, "4u-3", 2, 28, 1, 1, Base1 And (Not DoublePlay), "DP08")
                AddInputButton(bc, "4-6-3", 2, 28, 2, 1, Base1 And (Not DoublePlay), "DP09")
                AddInputButton(bc, "L46", 2, 28, 3, 1, Base2 And (Not DoublePlay), "DP10")

                AddInputButton(bc, "5-2-3", 2, 29, 0, 1, Base3 And (Not DoublePlay), "DP11")
                AddInputButton(bc, "5-4-3", 2, 29, 1, 1, Base1 And (Not DoublePlay), "DP12")

                AddInputButton(bc, "6-2-3", 2, 30, 0, 1, Base3 And (Not DoublePlay), "DP13")
                AddInputButton(bc, "6-4-3", 2, 30, 1, 1, Base1 And (Not DoublePlay), "DP14")
                AddInputButton(bc, "6u-3", 2, 30, 2, 1, Base1 And (Not DoublePlay), "DP15")
                AddInputButton(bc, "L64", 2, 30, 3, 1, Base2 And (Not DoublePlay), "DP16")

                AddInputButton(bc, "7-4-3", 2, 31, 0, 1, Base1 And (Not DoublePlay), "DP17")
                AddInputButton(bc, "8-4-3", 2, 31, 1, 1, Base1 And (Not DoublePlay), "DP18")
                AddInputButton(bc, "9-4-3", 2, 31, 2, 1, Base1 And (Not DoublePlay), "DP19")

                AddGridTB(bc, "Steal / Pickoff", Brushes.Black, 32, 0, "BLI", 11, 1, 4)
                ' Single steals need the target base open (SB2, SB3), while SBH only needs a
                ' runner on third. The CS row uses the same condition as the matching steal.
                AddInputButton(bc, "SB2", 1, 33, 0, 1, Base1 And (Not Base2), "SB01")
                AddInputButton(bc, "SB3", 1, 33, 1, 1, Base2 And (Not Base3), "SB02")
                AddInputButton(bc, "SBH", 1, 33, 2, 1, Base3, "SB03")

                AddInputButton(bc, "CS24", 2, 35, 0, 1, Base1 And (Not Base2), "CS01")
                AddInputButton(bc, "CS26", 2, 35, 1, 1, Base1 And (Not Base2), "CS02")
                AddInputButton(bc, "CS3", 2, 35, 2, 1, Base2 And (Not Base3), "CS03")
                AddInputButton(bc, "CSH", 2, 35, 3, 1, Base3, "CS04")

                ' Placed in row 34, between the single steals (33) and the caught-stealing row
                ' (35). Grid position comes from the row number, not from call order.
                AddInputButton(bc, "SB3+", 1, 34, 0, 1, Base2 And (Not Base3) And Base1, "SB04")
                ' SBH+ needs a runner on third plus at least one other runner.
                AddInputButton(bc, "SBH+", 1, 34, 1, 1, Base3 And (Base2 Or Base1), "SB05")
                ' Pickoff buttons follow the runner on the named base, and PO04 shares the
                ' first-base condition.
                AddInputButton(bc, "PO1", 2, 36, 0, 1, Base1, "PO01")
                AddInputButton(bc, "PO2", 2, 36, 1, 1, Base2, "PO02")
                AddInputButton(bc, "PO3", 2, 36, 2, 1, Base3, "PO03")


                AddInputButton(bc, "POC", 2, 37, 0, 1, Base1, "PO04")
                ' POE is enabled with any runner on and carries the tag "PE". PK1 and PK3 pass an
                ' empty Tag, so their labels become their tags.
                AddInputButton(bc, "POE", 2, 37, 1, 1, Not bEmpty, "PE")
                AddInputButton(bc, "PK1", 2, 37, 2, 1, Base1, "")
                AddInputButton(bc, "PK3", 2, 37, 3, 1, Base3, "")
            Case 2
                ' With InputScoring at zero, the Detail tab first asks for the kind of play
                ' through the ID01–ID14 buttons, all always enabled. Any nonzero value switches to
                ' the fielder and runner grid: a positive one during scoring, or -1 after the
                ' ERROR button.
                If glData.InputScoring = 0 Then
                    bc.ColumnDefinitions.Add(New ColumnDefinition)
                    bc.ColumnDefinitions.Add(New ColumnDefinition)
                    bc.ColumnDefinitions.Add(New ColumnDefinition)
                    bc.ColumnDefinitions.Add(New ColumnDefinition)

                    Dim bEmpty As Boolean = (glGame(glData.RTSGame).Bases(1) + glGame(glData.RTSGame).Bases(2) + glGame(glData.RTSGame).Bases(3)) = 0

                    AddInputButton(bc, "S", 1, 1, 0, 1, , "ID01")
                    AddInputButton(bc, "D", 1, 1, 1, 1, , "ID02")
                    AddInputButton(bc, "T", 1, 1, 2, 1, , "ID03")
                    AddInputButton(bc, "FC", 1, 1, 3, 1, , "ID04")

                    AddInputButton(bc, "F", 2, 2, 0, 1, , "ID05")
                    AddInputButton(bc, "FO", 2, 2, 1, 1, , "ID06")
                    AddInputButton(bc, "L", 2, 2, 2, 1, , "ID07")
                    AddInputButton(bc, "P", 2, 2, 3, 1, , "ID08")

                    AddInputButton(bc, "G", 2, 3, 0, 1, , "ID09")
                    AddInputButton(bc, "K", 2, 3, 1, 1, , "ID10")

                    AddInputButton(bc, "SB", 1, 4, 0, 1, , "ID11")
                    AddInputButton(bc, "WP", 1, 4, 1, 1, , "ID12")
                    AddInputButton(bc, "PB", 1, 4, 2, 1, , "ID13")
                    AddInputButton(bc, "E", 1, 4, 3, 1, , "ID14")
                Else
                    bc.ColumnDefinitions.Add(New ColumnDefinition)
                    bc.ColumnDefinitions.Add(New ColumnDefinition)
                    bc.ColumnDefinitions.Add(New ColumnDefinition)
                    bc.ColumnDefinitions.Add(New ColumnDefinition)
                    bc.ColumnDefinitions.Add(New ColumnDefinition)
                    ' Five columns: column 0 holds Hold and columns 1–4 the four destinations in
                    ' the runner section; headings span all five.
                    AddGridTB(bc, " ", Brushes.Black, 1, 0, "B", 11, 1, 5)
                    AddGridTB(bc, fGetPlayType(), Brushes.Black, 2, 0, "BU.C", 11, 1, 5)
                    Dim row As Integer = 2
                    Dim fc As Integer = 3
                    ' After ERROR only one fielder block is offered instead of three.
                    If glGame(glData.RTSGame).ThisPBP.ThrowError Then
                        fc = 1
                        glData.InputF(10, 0) = 4
                    End If
                    ' Each fielder takes two rows. The heading row also holds cells 0 and 10 at
                    ' its left and right ends, and the next row holds a nine-column sub-grid for
                    ' cells 1 to 9.
                    For f = 1 To fc
                        row += 1
                        AddGridTB(bc, "Fielder " & Format(f, ""), Brushes.Black, row, 0, "BCI", 11, 1, 5)
                        row += 1
                        Dim mat As New Grid
                        For d = 0 To 8
                            mat.ColumnDefinitions.Add(New ColumnDefinition)
                        Next
                        Grid.SetRow(mat, row)
                        Grid.SetColumnSpan(mat, 5)
                        bc.Children.Add(mat)
                        ' InputF(b, f) holds one state per cell: 4 hides the cell, 0 draws it
                        ' unselected and 1 selected.
                        For b As Integer = 0 To 10
                            If glData.InputF(b, f) <> 4 Then

                                Dim bt As New Border
                                With bt
                                    .CornerRadius = New CornerRadius(0)
                                    Select Case glData.InputF(b, f)
                                        Case 0
                                            .BorderBrush = New SolidColorBrush(Colors.Black)
                                            .Background = Brushes.White
                                        Case 1
                                            ' A selected cell 0 uses the theme colour and a
                                            ' selected cell 10 dark red. A selected position cell
                                            ' is dark red when ThisPBP.Out(f) is 1 for that
                                            ' fielder, and theme colour otherwise.
                                            If b = 0 Then
                                                .BorderBrush = New SolidColorBrush(glColours.Background)
                                                .Background = New SolidColorBrush(glColours.Background)
                                            ElseIf b = 10 Then
                                                .BorderBrush = New SolidColorBrush(Colors.DarkRed)
                                                .Background = Brushes.DarkRed
                                            Else
                                                If glGame(glData.RTSGame).ThisPBP.Out(f) = 1 Then
                                                    .BorderBrush = New SolidColorBrush(Colors.DarkRed)
                                                    .Background = Brushes.DarkRed
                                                Else
                                                    .BorderBrush = New SolidColorBrush(glColours.Background)
                                                    .Background = New SolidColorBrush(glColours.Background)
                                                End If
                                            End If
                                    End Select
                                    .BorderThickness = New Thickness(1)
                                    .Margin = New Thickness(fGetMargin(5))
                                    .VerticalAlignment = VerticalAlignment.Center
                                    ' The tag is the fielder number followed by the two-digit cell
                                    ' index: fielder 2, cell 7 gives "207". InputButtonDF_Click
                                    ' receives it.
                                    .Tag = Format(f, "") & Right("00" & Format(b, ""), 2)
                                    AddHandler .MouseDown, AddressOf Engine_Input.InputButtonDF_Click
                                    ' Cell 10 goes to column 4 of the main grid and cell 0 keeps
                                    ' the default column 0. Cells 1 to 9 go to sub-grid columns 0
                                    ' to 8.
                                    If b = 10 Then
                                        Grid.SetColumn(bt, 4)
                                    Else
                                        If b <> 0 Then Grid.SetColumn(bt, b - 1)
                                    End If
                                End With
                                Dim tb As New TextBlock
                                With tb
                                    ' Labels come from a fixed string in two-character slots,
                                    ' trimmed. Cell b starts at position 1 + 2b, so b = 3 reads
                                    ' "1B" and b = 10 reads "U".
                                    .Text = Trim(Mid("A P C 1B2B3BSSLFCFRFU ", 1 + b * 2, 2))
                                    .VerticalAlignment = VerticalAlignment.Center
                                    .Margin = New Thickness(0)
                                    .Padding = New Thickness(0)
                                    .FontSize = GetFontSize(9)
                                    .Background = New SolidColorBrush(Colors.Transparent)
                                    Select Case glData.InputF(b, f)
                                        Case 0
                                            .Foreground = New SolidColorBrush(Colors.Black)
                                        Case 1
                                            .Foreground = New SolidColorBrush(Colors.White)
                                    End Select
                                    .FontWeight = FontWeights.Bold
                                    .TextAlignment = TextAlignment.Center
                                End With
                                bt.Child = tb
                                ' Cells 0 and 10 use row - 1, the fielder's heading row, because
                                ' row already points at the sub-grid row.
                                If b = 0 Or b = 10 Then
                                    Grid.SetRow(bt, row - 1)
                                    bc.Children.Add(bt)
                                Else
                                    mat.Children.Add(bt)
                                End If
                            End If
                        Next
                    Next

                    row += 1
                    ' A blank spacer row separates the fielders from the runner section.
                    AddGridTB(bc, " ", Brushes.Black, row, 0, "B", 11, 1, 5)
                    ' Index 0 is the batter and 1 to 3 the bases.
                    For b As Integer = 0 To 3
                        Dim show As Boolean = False
                        ' In error mode only the runners recorded in ThrowBase by the ERROR button
                        ' are listed, never the batter. Otherwise each occupied base is listed,
                        ' plus the batter when InputShowBatter is set.
                        If glGame(glData.RTSGame).ThisPBP.ThrowError Then
                            If glGame(glData.RTSGame).ThisPBP.ThrowBase(b) > 0 And b > 0 Then show = True
                        Else
                            If glGame(glData.RTSGame).Bases(b) > 0 Or (b = 0 And glData.InputShowBatter) Then show = True
                        End If
                        If show Then
                            row += 1
                            If b = 0 Then
                                AddGridTB(bc, "Batter", Brushes.Black, row, 0, "BCI", 11, 1, 5)
                            Else
                                AddGridTB(bc, fGetTH(b) & " Base", Brushes.Black, row, 0, "BCI", 11, 1, 5)
                            End If
                            row += 1
                            ' Columns 1 to 4 get destination headings; column 0 of the next row is
                            ' the Hold cell.
                            AddGridTB(bc, "1st", Brushes.Black, row, 1, "BC", 11, 1, 1)
                            AddGridTB(bc, "2nd", Brushes.Black, row, 2, "BC", 11, 1, 1)
                            AddGridTB(bc, "3rd", Brushes.Black, row, 3, "BC", 11, 1, 1)
                            AddGridTB(bc, "Home", Brushes.Black, row, 4, "BC", 11, 1, 1)
                            row += 1
                            For b2 As Integer = 0 To 4
                                ' InputSO(b, b2) is the state of runner b for column b2: 4 hides
                                ' the cell, 0 is unselected, 1 shows "Safe", 2 shows "Out" and 5
                                ' is drawn yellow.
                                If glData.InputSO(b, b2) <> 4 Then
                                    Dim bt As New Border
                                    Grid.SetColumn(bt, b2)
                                    Grid.SetRow(bt, row)
                                    bc.Children.Add(bt)
                                    With bt
                                        .CornerRadius = New CornerRadius(0)
                                        Select Case glData.InputSO(b, b2)
                                            Case 0
                                                .BorderBrush = New SolidColorBrush(Colors.Black)
                                                .Background = Brushes.White
                                            Case 1 'Safe
                                                .BorderBrush = New SolidColorBrush(glColours.Background)
                                                .Background = Brushes.White
                                            Case 2
                                                .BorderBrush = New SolidColorBrush(Colors.DarkRed)
                                                .Background = Brushes.White
                                            Case 4
                                                .BorderBrush = New SolidColorBrush(Colors.Gray)
                                                .Background = Brushes.Gray
                                            Case 5
                                                .BorderBrush = New SolidColorBrush(Colors.Black)
                                                .Background = Brushes.Yellow
                                        End Select
                                        .BorderThickness = New Thickness(1)
                                        .Margin = New Thickness(fGetMargin(2))
                                        .VerticalAlignment = VerticalAlignment.Center
                                        ' The tag is the runner index followed by the column: the
                                        ' runner on second sent Home gives "24".
                                        ' InputButtonBR_Click receives it.
                                        .Tag = Format(b, "") & Format(b2, "")
                                        If glData.InputSO(b, b2) <> 4 Then AddHandler .MouseDown, AddressOf Engine_Input.InputButtonBR_Click
                                        Grid.SetColumn(bt, b2)
                                    End With
                                    Dim tb As New TextBlock
                                    With tb
                                        .Text = ""
                                        ' Column 0 reads Hold until a state of 1 or 2 replaces the
                                        ' text below.
                                        If b2 = 0 And Not glData.InputSO(b, b2) = 4 Then .Text = "Hold"
                                        .VerticalAlignment = VerticalAlignment.Center
                                        .Margin = New Thickness(0)
                                        .Padding = New Thickness(0)
                                        .FontSize = GetFontSize(9)
                                        .Background = New SolidColorBrush(Colors.Transparent)
                                        Select Case glData.InputSO(b, b2)
                                            Case 0
                                                .Foreground = New SolidColorBrush(Colors.Black)
                                            Case 1
                                                .Foreground = New SolidColorBrush(glColours.Background)
                                                .Text = "Safe"
                                            Case 2
                                                .Foreground = New SolidColorBrush(Colors.DarkRed)
                                                .Text = "Out"
                                            Case 5
                                                .Foreground = New SolidColorBrush(Colors.Black)
                                        End Select
                                        .FontWeight = FontWeights.Bold
                                        .TextAlignment = TextAlignment.Center
                                    End With
                                    bt.Child = tb
                                End If
                            Next
                        End If
                    Next

                    row += 1
                    AddGridTB(bc, " ", Brushes.Black, row, 0, "B", 11, 1, 5)
                    row += 1
                    ' A single Bunt toggle in column 2, green with white text while ThisPBP.Bunt
                    ' is set.
                    Dim cbs As New Border
                    Grid.SetColumn(cbs, 2)
                    Grid.SetRow(cbs, row)
                    bc.Children.Add(cbs)
                    With cbs
                        .CornerRadius = New CornerRadius(0)
                        If glGame(glData.RTSGame).ThisPBP.Bunt Then
                            .BorderBrush = New SolidColorBrush(glColours.Background)
                            .Background = Brushes.Green
                        Else
                            .BorderBrush = New SolidColorBrush(Colors.Black)
                            .Background = Brushes.White
                        End If
                        .BorderThickness = New Thickness(1)
                        .Margin = New Thickness(fGetMargin(2))
                        .VerticalAlignment = VerticalAlignment.Center
                        ' InputButtonBunt_Click takes no parameters; VB's relaxed delegate
                        ' conversion still lets it be attached to MouseDown.
                        AddHandler .MouseDown, AddressOf InputButtonBunt_Click
                    End With
                    Dim cbst As New TextBlock
                    With cbst
                        .Text = "Bunt"
                        If glGame(glData.RTSGame).ThisPBP.Bunt Then
                            .Foreground = Brushes.White
                        Else
                            .Foreground = New SolidColorBrush(Colors.Black)
                        End If
                        .VerticalAlignment = VerticalAlignment.Center
                        .Margin = New Thickness(0)
                        .Padding = New Thickness(0)
                        .FontSize = GetFontSize(9)
                        .Background = New SolidColorBrush(Colors.Transparent)
                        .FontWeight = FontWeights.Bold
                        .TextAlignment = TextAlignment.Center
                    End With
                    cbs.Child = cbst

                    row += 1
                    ' Rows have fixed heights, so this row is enlarged to a twentieth of the
                    ' window to fit the red message.
                    If Not glData.InputErrorS = "" Then
                        bc.RowDefinitions(row).Height = New GridLength(glSeasonW.ActualHeight / 20)
                        AddGridTB(bc, glData.InputErrorS, Brushes.Red, row, 0, "B.C", 11, 1, 5)
                    End If

                    row += 1
                    AddGridTB(bc, " ", Brushes.Black, row, 0, "B", 11, 1, 5)
                    ' The action buttons sit in a centred StackPanel spanning all five columns.
                    row += 1
                    Dim btts As New StackPanel
                    With btts
                        .Orientation = Orientation.Horizontal
                        .HorizontalAlignment = HorizontalAlignment.Center
                        Grid.SetRow(btts, row)
                        Grid.SetColumnSpan(btts, 5)
                    End With
                    Dim ocs As New Grid
                    ocs.ColumnDefinitions.Add(New ColumnDefinition)
                    ocs.ColumnDefinitions.Add(New ColumnDefinition)
                    ocs.ColumnDefinitions.Add(New ColumnDefinition)
                    ' OK and ERROR are only offered while there is no InputErrorS message, so
                    ' Cancel is then the only way out. The strings passed match those
                    ' InputFinish_Click compares against sender.Tag.
                    If glData.InputErrorS = "" Then
                        ocs.Children.Add(AddButton("OK", "OK", 90, row, 0, True))
                        ocs.Children.Add(AddButton("ERROR", "ERROR", 90, row, 2, True, , , True))
                    End If
                    ocs.Children.Add(AddButton("Cancel", "Cancel", 90, row, 1, True, , , , , True))
                    btts.Children.Add(ocs)
                    bc.Children.Add(btts)
                    ' In the fullest case, three fielders and four runner blocks, row ends at 27,
                    ' within the 41 rows created above.
                    row += 1
                    AddGridTB(bc, " ", Brushes.Black, row, 0, "B", 11, 1, 5)
                End If

            ' Rare plays, one per row in a single column, each enabled only for the base state
            ' named in its heading. rowc walks down from row 1, and Game Called ends up at row 24.
            Case 3
                bc.ColumnDefinitions.Add(New ColumnDefinition)

                Dim bEmpty As Boolean = (glGame(glData.RTSGame).Bases(1) + glGame(glData.RTSGame).Bases(2) + glGame(glData.RTSGame).Bases(3)) = 0
                Dim Base1 As Boolean = glGame(glData.RTSGame).Bases(1) > 0
                Dim Base2 As Boolean = glGame(glData.RTSGame).Bases(2) > 0
                Dim Base3 As Boolean = glGame(glData.RTSGame).Bases(3) > 0
                Dim DoublePlay As Boolean = glGame(glData.RTSGame).Outs = 2

                Dim rowc As Integer = 1
                AddGridTB(bc, " ", Brushes.Black, rowc, 0, "B", 11, 1, 5)
                rowc += 1
                AddGridTB(bc, "Bases Empty", Brushes.Black, rowc, 0, "LI", 11, 1, 5)
                rowc += 1
                ' RP tags make AddInputButton left-align these long descriptions with side
                ' padding.
                AddInputButton(bc, "BB+WP - Batter to 2nd", 1, rowc, 0, 1, bEmpty, "RP01")
                rowc += 1
                AddInputButton(bc, "BB+WP - Batter to 3rd", 1, rowc, 0, 1, bEmpty, "RP02")
                rowc += 1
                AddInputButton(bc, "BB+WP - Batter OUT at 3rd", 2, rowc, 0, 1, bEmpty, "RP03")
                rowc += 1
                AddInputButton(bc, "BB+PB - Batter to 2nd", 1, rowc, 0, 1, bEmpty, "RP04")
                rowc += 1
                AddInputButton(bc, "BB+PB - Batter OUT Home(E2)", 2, rowc, 0, 1, bEmpty, "RP05")
                rowc += 1
                AddInputButton(bc, "BB+PB - Batter SAFE Home (E2)", 1, rowc, 0, 1, bEmpty, "RP06")
                rowc += 1
                AddInputButton(bc, "E2 - Dropped Pop Foul", 1, rowc, 0, 1, bEmpty, "RP07")
                rowc += 1
                ' Combining bEmpty with all three base flags makes this condition true in every
                ' base state, so the button is always enabled.
                AddInputButton(bc, "Strikeout + PB", 1, rowc, 0, 1, bEmpty Or Base1 Or Base2 Or Base3, "RP08")
                rowc += 1
                AddGridTB(bc, "Runner on 1st", Brushes.Black, rowc, 0, "LI", 11, 1, 5)
                rowc += 1
                AddInputButton(bc, "Pickoff 1st (P-1B-SS-1B)", 2, rowc, 0, 1, Base1 And (Not Base2) And (Not Base3), "RP09")
                rowc += 1
                AddGridTB(bc, "Runner on 2nd", Brushes.Black, rowc, 0, "LI", 11, 1, 5)
                rowc += 1
                AddInputButton(bc, "Single - Runner Holds", 1, rowc, 0, 1, (Not Base1) And Base2 And (Not Base3), "RP16")
                rowc += 1
                AddGridTB(bc, "Runner on 3rd", Brushes.Black, rowc, 0, "LI", 11, 1, 5)
                rowc += 1
                AddInputButton(bc, "Batter out for using illegal bat", 2, rowc, 0, 1, Base3 And (Not Base1) And (Not Base2), "RP10")
                rowc += 1
                AddGridTB(bc, "Runner on 1st and 3rd", Brushes.Black, rowc, 0, "LI", 11, 1, 5)
                rowc += 1
                AddInputButton(bc, "CS2 - (C-SS-1B-2B). Runner on 3rd scores", 2, rowc, 0, 1, Base3 And Base1 And (Not Base2), "RP11")
                rowc += 1
                AddGridTB(bc, "Runner on 2nd and 3rd", Brushes.Black, rowc, 0, "LI", 11, 1, 5)
                rowc += 1
                AddInputButton(bc, "Flyout - E7/E1 Runners score", 1, rowc, 0, 1, Base2 And Base3 And (Not Base1), "RP12")
                rowc += 1
                AddInputButton(bc, "Flyout - E9/E1 Runners score", 1, rowc, 0, 1, Base2 And Base3 And (Not Base1), "RP13")
                rowc += 1
                AddInputButton(bc, "Batter out by own batted ball", 1, rowc, 0, 1, Base2 And Base3 And (Not Base1), "RP14")
                rowc += 1
                AddGridTB(bc, "General", Brushes.Black, rowc, 0, "LI", 11, 1, 5)
                rowc += 1
                ' Enabled by the result of fOfficialEnd; colour 3 draws it in black.
                AddInputButton(bc, "Game Called", 3, rowc, 0, 1, fOfficialEnd(), "RP15")
                rowc += 1

        End Select
    End Sub

    ''' <summary>
    ''' Flips the bunt flag of the current play and redraws. InputF and InputSO are untouched, so
    ''' fielder and runner selections reappear as they were.
    ''' </summary>
    Public Sub InputButtonBunt_Click()
        glGame(glData.RTSGame).ThisPBP.Bunt = Not glGame(glData.RTSGame).ThisPBP.Bunt
        ShowInput()
    End Sub

    ''' <summary>
    ''' Handles the three detail-grid buttons by their Tag. sender is late-bound, so Tag is read and
    ''' compared as Object.
    ''' </summary>
    Public Sub InputFinish_Click(sender As Object, e As RoutedEventArgs)
        Dim FinishTag As Object = sender.Tag
        If FinishTag = "OK" Then
            ' When Result is 11, the first fielder is copied as the error fielder onto both the
            ' play record and the pitch record before finishing.
            If glGame(glData.RTSGame).ThisPBP.Result = 11 Then
                glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
                glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
            End If
            ' Error-mode entries finish through ErrorFinish(True) and normal ones through
            ' FinishPitch. Either way the panel then returns to the Standard tab.
            If glGame(glData.RTSGame).ThisPBP.ThrowError Then
                ErrorFinish(True)
            Else
                FinishPitch()
            End If
            PitchControl(False)
            SetForNextAction()
            glData.InputShowing = 1
            ShowInput()
        ElseIf FinishTag = "Cancel" Then
            ' Restores the undo snapshot and returns to Standard without finishing the entry.
            LoadUndo()
            glData.InputShowing = 1
            ShowInput()
        ElseIf FinishTag = "ERROR" Then
            ' Turns the current entry into a throwing-error follow-up. FinishPitch(True) runs
            ' first, and only then are the occupied bases copied into ThrowBase, so the snapshot
            ' reflects the bases as that call leaves them.
            With glGame(glData.RTSGame).ThisPBP
                .ThrowError = True
                FinishPitch(True)
                .ThrowBase(1) = glGame(glData.RTSGame).Bases(1)
                .ThrowBase(2) = glGame(glData.RTSGame).Bases(2)
                .ThrowBase(3) = glGame(glData.RTSGame).Bases(3)
                .ThrowBaseResult(0) = 0
                .ThrowBaseResult(1) = 0
                .ThrowBaseResult(2) = 0
                .ThrowBaseResult(3) = 0
                ' -1 keeps the Detail tab on the fielder and runner grid, since any nonzero value
                ' does. Because it is not above zero, it neither greys nor locks the tabs.
                glData.InputShowBatter = False
                glData.InputForceUNA = False
                glData.InputScoring = -1
                ' ShowBaseResults(True), SetInitialBaseOptions, ShowBaseResults(False) and
                ' DrawBaseRunnersError run in this order. ShowInput comes last so it draws from
                ' whatever state those calls leave.
                ShowBaseResults(True)
                Display_Input_Detail.SetInitialBaseOptions()
                ShowBaseResults(False)
                DrawBaseRunnersError()
                ShowInput()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Restores the last undo snapshot. With the season Undo option on, it also stores 999 in
    ''' ThisPBP.Ejected(0, 0).
    ''' </summary>
    Public Sub Input_Undo()
        LoadUndo()
        If glSeasonOptions.Undo Then glGame(glData.RTSGame).ThisPBP.Ejected(0, 0) = 999
    End Sub


    ''' <summary>
    ''' Same restore, but with True passed to LoadUndo.
    ''' </summary>
    Public Sub Input_Undo_Inn()
        LoadUndo(True)
    End Sub
    ''' <summary>
    ''' Marks the mouse event handled so it does not bubble further, then switches tabs unless a
    ''' detail entry is in progress.
    ''' </summary>
    Public Sub InputTab_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        If glData.InputShowing = 2 And glData.InputScoring > 0 Then Exit Sub
        ' Switching tabs discards detail progress by zeroing InputScoring and InputDetail.
        glData.InputScoring = 0
        glData.InputDetail = 0
        ' Val of a non-numeric tag is 0, which ShowInput treats as the Standard tab.
        glData.InputShowing = Val(sender.Tag)

        ShowInput()
    End Sub

    ''' <summary>
    ''' Adds one clickable Border with a bold label at row, col and colspan of g. color picks the
    ''' border and text colour: 1 theme colour, 2 dark red, 3 black, and 0 leaves both at their
    ''' defaults.
    ''' </summary>
    Public Sub AddInputButton(ByVal g As Grid, ByVal Text As String, ByVal color As Integer, _
                              ByVal row As Integer, ByVal col As Integer, ByVal colspan As Integer, _
                              Optional ByVal Enabled As Boolean = True, Optional ByVal Tag As String = "")
        Dim bt As New Border
        With bt
            .Background = Brushes.White
            If Not Tag = "" Then
                ' Only WF tags can turn yellow. Val of the last two characters turns "WF07" into 7
                ' for comparison with WaitForFielder.
                If Left(Tag, 2) = "WF" And Val(Right(Tag, 2)) = glData.WaitForFielder Then .Background = Brushes.Yellow
            End If
            .CornerRadius = New CornerRadius(4)
            Select Case color
                Case 0
                Case 1
                    .BorderBrush = New SolidColorBrush(glColours.Background)
                Case 2
                    .BorderBrush = New SolidColorBrush(Colors.DarkRed)
                Case 3
                    .BorderBrush = New SolidColorBrush(Colors.Black)
            End Select
            ' A disabled button keeps its place but turns grey, and it gets no MouseDown handler,
            ' so clicks on it do nothing.
            If Not Enabled Then .BorderBrush = New SolidColorBrush(Colors.Gray)
            .BorderThickness = New Thickness(1)
            .Margin = New Thickness(fGetMargin(5))
            .VerticalAlignment = VerticalAlignment.Center
            ' Without a Tag, the trimmed label becomes the tag; this is how buttons such as "S",
            ' "K" or "PK1" identify themselves.
            If Tag = "" Then
                .Tag = Trim(Text)
            Else
                .Tag = Tag
                ' RP buttons are left-aligned instead of centred, and their text is left-aligned
                ' with side padding further down.
                If Left(Tag, 2) = "RP" Then .HorizontalAlignment = HorizontalAlignment.Left
            End If

            ' Every enabled button shares InputButton_Click, which can only tell them apart by
            ' Tag.
            If Enabled Then AddHandler .MouseDown, AddressOf Engine_Input.InputButton_Click
            Grid.SetRow(bt, row)
            Grid.SetColumn(bt, col)
            Grid.SetColumnSpan(bt, colspan)
        End With
        Dim tb As New TextBlock
        With tb
            .Text = "  " & Text & " "
            .Text = Text
            .VerticalAlignment = VerticalAlignment.Center
            .Margin = New Thickness(0)
            .Padding = New Thickness(0)
            .FontSize = GetFontSize(10)
            .Background = New SolidColorBrush(Colors.Transparent)
            Select Case color
                Case 1
                    .Foreground = New SolidColorBrush(glColours.Background)
                Case 2
                    .Foreground = New SolidColorBrush(Colors.DarkRed)
                Case 3
                    .Foreground = New SolidColorBrush(Colors.Black)
            End Select
            If Not Enabled Then .Foreground = New SolidColorBrush(Colors.Gray)
            .FontWeight = FontWeights.Bold
            .TextAlignment = TextAlignment.Center
            If Left(Tag, 2) = "RP" Then
                .TextAlignment = TextAlignment.Left
                .Padding = New Thickness(fGetMargin(4), 0, fGetMargin(4), 0)
            End If
        End With
        bt.Child = tb
        ' The border joins g only after its row, column, span and label are all set.
        g.Children.Add(bt)
    End Sub

End Module
