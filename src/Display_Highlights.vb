' Builds the season-highlights screen of the season window: a menu of highlight categories and,
' for a chosen category, a ranked stack of bordered cards. ShowHighlights sizes the panel and
' calls the header and menu builders. Each menu entry carries its type number in its Tag, and a
' click passes that number to ShowHighLight, which gathers matching glHighlightsDB rows, sorts
' them and hands each index to AddHighlight. AddHighlight picks the card layout by type, usually
' starting from SetHighGrid's nine-column grid and filling rows through the header, game, stat,
' logo and picture helpers. Clicking a card opens that game's box score or, for cards not tied to
' one game, the player.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Module Display_Highlights
    ''' <summary>
    ''' Resets the whole highlights view: sizes the outer panel, clears previously drawn cards, then
    ''' rebuilds the title and the category menu.
    ''' </summary>
    Public Sub ShowHighlights()
        glSeasonW.dp_menu8.MaxWidth = 1024
        glSeasonW.dp_menu8.Margin = New Thickness(5)
        ' Height fills the screen work area less one caption bar; for example, a 1040-pixel work
        ' area with a 23-pixel caption gives 1017.
        glSeasonW.dp_menu8.Height = SystemParameters.WorkArea.Height - (SystemParameters.WindowCaptionHeight)
        Call LoadBackground(glPath & "pictures\Newbackground.png", glSeasonW.dp_menu8)
        ' Clearing here means that returning to this screen shows the menu without stale cards
        ' from the last category.
        glSeasonW.stk_highlights_Detail.Children.Clear()


        glSeasonW.stk_highlights.Margin = New Thickness(0, 0, 0, fGetMargin(20))

        DisplayHighlightHeader()
        ShowHighlightMenu()
    End Sub

    ''' <summary>
    ''' The title reads the season year followed by " Season Highlights"; ShowHighLight later
    ''' overwrites the same label with the chosen category name.
    ''' </summary>
    Public Sub DisplayHighlightHeader()
        Call SetHeader(glSeasonW.bdrHighlights, glSeasonW.imgHighlightLogo)
        glSeasonW.lblHighlightName.FontSize = GetFontSize(20)
        glSeasonW.lblHighlightName.Content = Trim(glYear) & " Season Highlights"
    End Sub
    ''' <summary>
    ''' Decides which highlight types have anything to show and lists only those, grouped under
    ''' Batting, Pitching, Fielding and Games headings.
    ''' </summary>
    Public Sub ShowHighlightMenu()
        With glSeasonW.stk_highlights_menu
            .Children.Clear()
        End With


        ' DoHigh is indexed directly by highlight type number, so types 0 to 80 can be flagged.
        Dim DoHigh(80) As Boolean
        Dim bFound As Boolean = False

        For X = 0 To glHighlightsDB.Count - 1
            ' Types 7 and 26 only count when Stat is at least 4. ShowHighLight uses the same
            ' threshold when filtering, so a menu entry for those types never leads to an empty
            ' list.
            If glHighlightsDB(X).type = 7 Or glHighlightsDB(X).type = 26 Then
                If glHighlightsDB(X).Stat > 3 Then
                    DoHigh(glHighlightsDB(X).type) = True
                    bFound = True
                End If
            Else
                DoHigh(glHighlightsDB(X).type) = True
                bFound = True
            End If
        Next
        ' Hit streaks (type 8) are not stored as highlight rows, so the menu checks the streak
        ' table directly. Any streak whose Data(2) exceeds 14, meaning 15 or more, enables the
        ' entry; one match is enough, hence Exit For.
        If Not DoHigh(8) Then
            'hit streak
            For X = 1 To glUIDDB.Count - 1
                If glBatStreaksDB(X).Data(2) > 14 Then
                    DoHigh(8) = True
                    bFound = True
                    Exit For
                End If
            Next
        End If

        ' When nothing was flagged, no group grids are built and the menu stays empty. Otherwise
        ' all four headed grids are created, even if a group has no entries.
        If bFound Then

            Dim g As Grid
            g = AddGridStructure("Batting", glSeasonW.stk_highlights_menu, glSeasonW)

            ' These ranges decide grouping: 1–20 batting, 21–30 pitching, 31–40 fielding, 51–80
            ' games. Flagged types 41 to 50 appear in no group.
            For x = 1 To 20
                If DoHigh(x) Then AddHighMenuTB(g, x)
            Next

            g = AddGridStructure("Pitching", glSeasonW.stk_highlights_menu, glSeasonW)
            For x = 21 To 30
                If DoHigh(x) Then AddHighMenuTB(g, x)
            Next

            g = AddGridStructure("Fielding", glSeasonW.stk_highlights_menu, glSeasonW)
            For x = 31 To 40
                If DoHigh(x) Then AddHighMenuTB(g, x)
            Next
            g = AddGridStructure("Games", glSeasonW.stk_highlights_menu, glSeasonW)
            For x = 51 To 80
                If DoHigh(x) Then AddHighMenuTB(g, x)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Adds one clickable line to a group grid, in a new row below the previous entries, labelled
    ''' with GetHighlightxml's name for the type.
    ''' </summary>
    Public Sub AddHighMenuTB(g As Grid, ID As Integer)
        Dim tb As New TextBlock
        tb.Text = GetHighlightxml(ID)
        tb.FontSize = GetFontSize(12)
        tb.Foreground = Brushes.Black
        ' The Tag holds the type number as text; Highlightmenu_click turns it back into a number
        ' with Val.
        tb.Tag = Format$(ID)
        g.RowDefinitions.Add(New RowDefinition)
        Grid.SetRow(tb, g.RowDefinitions.Count - 1)
        tb.Cursor = Cursors.Hand
        g.Children.Add(tb)
        AddHandler tb.MouseDown, AddressOf Highlightmenu_click
    End Sub
    Public Sub Highlightmenu_click(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        ' A wait cursor is shown while the card list is built, then cleared by setting the
        ' override back to Nothing.
        Mouse.OverrideCursor = Cursors.Wait
        ShowHighLight(Val(CType(sender, FrameworkElement).Tag))
        Mouse.OverrideCursor = Nothing
    End Sub

    ''' <summary>
    ''' Draws all cards for one highlight type, best first. Hit streaks are turned into temporary
    ''' highlight rows for the duration of the call, then removed, so glHighlightsDB ends with the
    ''' same rows it started with.
    ''' </summary>
    Public Sub ShowHighLight(iType As Integer)
        'get the data for this type of highlight
        '-fix hit streaks data
        '-get all of this type
        '-sort by stat and game
        '-draw highlights
        Dim iHS As Integer = glHighlightsDB.Count - 1
        ' iHigh counts the temporary rows appended, which is exactly how many rows are removed
        ' from the end at the finish.
        Dim iHigh As Integer = 0

        ' Each streak of 15 or more becomes a type-8 row. Score(0) keeps the streak's starting
        ' schedule index, which AddHitStreak reads; Stat holds the length; Team and UID identify
        ' the player. inn is set equal to Team so that AddHitStreak shows a single team name.
        If iType = 8 Then
            For X = 1 To glUIDDB.Count - 1
                If glBatStreaksDB(X).Data(2) > 14 Then
                    Dim s As New c_HighlightsDB
                    s.Score(0) = glBatStreaksDB(X).Data(0)
                    s.Stat = glBatStreaksDB(X).Data(2)
                    s.Team = glBatStreaksDB(X).Data(1)
                    s.type = 8
                    s.UID = X
                    s.inn = s.Team
                    glHighlightsDB.Add(s)
                    iHigh += 1
                End If
            Next
        End If


        ' The detail panel is cleared before drawing, and the title switches to the year plus the
        ' category name.
        glSeasonW.stk_highlights_Detail.Children.Clear()
        glSeasonW.stk_highlights_Detail.Margin = New Thickness(5)
        glSeasonW.lblHighlightName.Content = Trim(glYear) & " " & GetHighlightxml(iType)
        glSeasonW.sv_highlights.ScrollToTop()

        ' Slot 0 of iArray is a placeholder. Matching glHighlightsDB indexes are stored in slots 1
        ' to iCount, which is why the sort and draw loops start at 1.
        Dim iArray() As Integer = New Integer() {0}
        Dim iCount As Integer = 0

        For X = 0 To glHighlightsDB.Count - 1
            Dim bAdd As Boolean = (glHighlightsDB(X).type = iType)

            ' Applies the same threshold as the menu for types 26 and 7: Stat must be at least 4.
            If iType = 26 Or iType = 7 Then If glHighlightsDB(X).Stat < 4 Then bAdd = False

            If bAdd Then
                iCount += 1
                ReDim Preserve iArray(iCount)
                iArray(iCount) = X
            End If
        Next

        'sort ary
        Dim bDone As Boolean = False
        Dim bSort As Boolean
        ' Bubble sort over the index list: higher Stat first, and on equal Stat the lower Game
        ' number first; passes repeat until one makes no swap. Example: (Stat 5, Game 10), (7, 3),
        ' (5, 2) ends as (7, 3), (5, 2), (5, 10).
        Do
            bDone = True
            For X1 = 1 To iCount - 1
                bSort = False
                If glHighlightsDB(iArray(X1)).Stat < glHighlightsDB(iArray(X1 + 1)).Stat Then bSort = True
                If glHighlightsDB(iArray(X1)).Stat = glHighlightsDB(iArray(X1 + 1)).Stat Then
                    If glHighlightsDB(iArray(X1)).Game > glHighlightsDB(iArray(X1 + 1)).Game Then bSort = True
                End If
                If bSort Then
                    bDone = False
                    Dim i As Integer = iArray(X1)
                    iArray(X1) = iArray(X1 + 1)
                    iArray(X1 + 1) = i
                End If
            Next
        Loop Until bDone

        ' Cards are added in sorted order, so the stack reads from best to worst.
        For X1 = 1 To iCount
            Call AddHighlight(iArray(X1), glSeasonW.stk_highlights_Detail)
        Next
        ' Temporary streak rows are removed only after every card is drawn, because AddHighlight
        ' reads each row by its index. They were appended last, so removing from the end drops
        ' exactly them, provided no other rows were appended during the call.
        If iHigh > 0 Then
            For X = 1 To iHigh
                glHighlightsDB.RemoveAt(glHighlightsDB.Count - 1)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Builds one card for glHighlightsDB(iHigh) and appends it to stk. The border takes the team
    ''' colour from GetTeamColor(Team, 2). PlayerScreen changes the click Tag and suppresses the
    ''' player link.
    ''' </summary>
    Public Sub AddHighlight(iHigh As Integer, ByRef stk As StackPanel, Optional PlayerScreen As Boolean = False)
        Dim b As New Border
        ' bDet stays True for cards tied to a single game. Types 7, 26 and 8 clear it, which
        ' switches the click target from the box score to the player.
        Dim bDet As Boolean = True

        b.BorderThickness = New Thickness(4)
        b.CornerRadius = New CornerRadius(2)
        b.Margin = New Thickness(5)
        b.HorizontalAlignment = HorizontalAlignment.Center

        Dim h As c_HighlightsDB = glHighlightsDB(iHigh)
        b.Background = New SolidColorBrush(Colors.White)
        b.BorderBrush = New SolidColorBrush(GetTeamColor(h.Team, 2))

        ' On the player screen the card background becomes transparent instead of white.
        If glData.PlayerScreenMenu = 1 Then
            b.Background = New SolidColorBrush(Colors.Transparent)
        End If

        Dim g As New Grid
        b.Child = g

        ' Triple plays (31) build their own four-column grid in AddTriplePlay; every other type
        ' starts from SetHighGrid's five rows and nine columns.
        If h.type <> 31 Then
            Call SetHighGrid(g)
        End If

        Select Case h.type
            ' Game highlights use the overload that takes the grid first, which draws a mini line
            ' score rather than a single game caption.
            Case 51 To 99
                'game
                AddHighlightGame(g, h.Game, iHigh)

            Case 1 To 7, 9, 10
                'batting
                AddHighlightHeader(h.UID, h.Team, g, h.type)
                ' For type 7 no game line is drawn, and bDet is cleared so the card links to the
                ' player.
                If h.type <> 7 Then
                    AddHighlightGame(h.Game, h.Team, g)
                Else
                    bDet = False
                End If
                AddBatHighlight(iHigh, g)
                ' Logos and player pictures are added after the stat helpers. Their RowSpan is
                ' taken from the row count at that moment, so it also covers any footer or extra
                ' pitcher rows those helpers appended.
                AddLogoHighLight(h.Team, g)
                AddPlayerPicHighlight(h.UID, h.Team, g)

            Case 24, 25, 26
                'pitchhighlight
                AddHighlightHeader(h.UID, h.Team, g, h.type)
                If h.type <> 26 Then
                    AddHighlightGame(h.Game, h.Team, g)
                Else
                    bDet = False
                End If
                AddPitchHighlight(iHigh, g)
                AddLogoHighLight(h.Team, g)
                AddPlayerPicHighlight(h.UID, h.Team, g)

            ' Types 21 to 23 name the pitcher from Pitchers(1) rather than UID, and
            ' AddPitchHitter0 lists every pitcher who appeared for the team.
            Case 21 To 23
                'shutoutsetc
                AddHighlightHeader(h.Pitchers(1), h.Team, g, h.type)
                AddHighlightGame(h.Game, h.Team, g)
                AddPitchHitter0(iHigh, g)
                AddLogoHighLight(h.Team, g)
                AddPlayerPicHighlight(h.Pitchers(1), h.Team, g)

            Case 8
                'hitstreak
                bDet = False
                AddHighlightHeader(h.UID, h.Team, g, h.type)
                AddHitStreak(iHigh, g)
                AddLogoHighLight(h.Team, g)
                AddPlayerPicHighlight(h.UID, h.Team, g)
            Case 31
                'triple play
                AddTriplePlay(iHigh, g)
                AddLogoHighLight(h.Team, g)

            Case 32 To 34
                AddHighlightHeader(h.UID, h.Team, g, h.type)
                AddHighlightGame(h.Game, h.Team, g)
                AddFieldHighlight(iHigh, g)
                AddLogoHighLight(h.Team, g)
                AddPlayerPicHighlight(h.UID, h.Team, g)

            Case 35, 36
                AddHighlightHeader(h.UID, h.Team, g, h.type)
                AddHighlightGame(h.Game, h.Team, g)
                AddCatcherHighlight(iHigh, g)
                AddLogoHighLight(h.Team, g)
                AddPlayerPicHighlight(h.UID, h.Team, g)
        End Select

        ' Game cards carry their schedule index as the Tag, prefixed with "P" on the player screen
        ' so HighBoxClick can tell where the click came from. Other cards link to the player with
        ' an "8:" tagged UID, and get no click handler at all when PlayerScreen is True.
        If bDet Then

            b.Tag = h.Game
            If PlayerScreen Then b.Tag = "P" & Format$(h.Game)
            AddHandler b.MouseDown, AddressOf HighBoxClick
        Else
            If PlayerScreen = False Then
                b.Tag = "8:" & Format$(h.UID)
                AddHandler b.MouseDown, AddressOf PlayerNewClick
            End If
        End If

        stk.Children.Add(b)
    End Sub
    ''' <summary>
    ''' Opens the box score of the clicked card's game. A Tag of "P57" sets BoxScreen to 1 and the
    ''' game to 57; a plain 57 sets BoxScreen to 2.
    ''' </summary>
    Public Sub HighBoxClick(sender As Object, e As MouseButtonEventArgs)
        Dim X = CType(sender, FrameworkElement).Tag

        ' Val of a "P" tag yields 0, so for those tags the game number is re-read from the
        ' characters after the P.
        Dim iGame As Integer = Val(X)
        glData.BoxScreen = 2
        If Left(X, 1) = "P" Then
            glData.BoxScreen = 1
            iGame = Val(Right(X, Len(X) - 1))
        End If

        ' Both game lists are emptied and seeded with one fresh element each. This ensures index
        ' 0, selected by setting RTSGame to 0, exists before fLoad_GA fills it.
        glGA.Clear()
        glGame.Clear()
        glGA.Add(New c_GA)
        glGame.Add(New c_Game)


        glData.RTSGame = 0

        fLoad_GA(iGame, 0, True)
        ShowMainMenu(99)
    End Sub

    ''' <summary>
    ''' Builds the triple play card: team name in row 0, game line in row 2, up to three distinct
    ''' player pictures in row 3 and their names joined by dashes in row 4. Each column is one
    ''' twelfth of the window width, e.g. 100 pixels for a 1200-pixel window.
    ''' </summary>
    Public Sub AddTriplePlay(iHigh As Integer, g As Grid)
        For x = 0 To 4
            g.RowDefinitions.Add(New RowDefinition)
        Next

        For x = 0 To 3
            Dim c As New ColumnDefinition
            c.Width = New GridLength(glSeasonW.ActualWidth / 12)
            g.ColumnDefinitions.Add(c)
        Next

        Dim h As c_HighlightsDB = glHighlightsDB(iHigh)
        Dim tb As TextBlock = HighlightTB()
        tb.FontSize = GetFontSize(14)
        tb.FontWeight = FontWeights.Bold
        tb.Text = Trim(glTeamsDB(h.Team).Name)
        Grid.SetRow(tb, 0)
        Grid.SetColumnSpan(tb, g.ColumnDefinitions.Count)
        g.Children.Add(tb)

        AddHighlightGame(h.Game, h.Team, g)

        Dim s As String = ""
        ' Pitchers(1) to (3) hold glBattersDB indexes. A slot holding 0, or repeating a player
        ' from an earlier slot, is skipped. Example: 12, 12, 40 gives two names and pictures in
        ' columns 0 and 2.
        For x = 1 To 3
            Dim bOK As Boolean = True
            For z = 1 To x - 1
                If h.Pitchers(z) = h.Pitchers(x) Then
                    bOK = False
                    Exit For
                End If
            Next
            If bOK Then
                If h.Pitchers(x) > 0 Then
                    If s <> "" Then s = s & "-"
                    s = s & fGetFullName(glBattersDB(h.Pitchers(x)).UID)

                    Dim sF As String = fGetPPic(glBattersDB(h.Pitchers(x)).UID, h.Team)
                    If sF <> "" Then
                        Try
                            Dim bi = New BitmapImage(New Uri(sF))
                            Dim img As New Image()
                            img.Source = bi
                            img.Margin = New Thickness(2)
                            img.Opacity = 1
                            img.VerticalAlignment = VerticalAlignment.Center
                            img.MaxWidth = glSeasonW.ActualHeight / 10
                            img.MaxHeight = glSeasonW.ActualHeight / 10
                            Grid.SetRow(img, 3)
                            Grid.SetColumn(img, x - 1)
                            g.Children.Add(img)
                        Catch
                            MsgBox("Picture file error: " & sF)
                        End Try
                    End If

                End If
            End If
        Next


        tb = HighlightTB()
        tb.FontSize = GetFontSize(12)
        tb.Text = s
        tb.FontWeight = FontWeights.Bold
        tb.TextWrapping = TextWrapping.Wrap
        ' The names row spans the middle two of the four columns.
        Grid.SetRow(tb, 4)
        Grid.SetColumnSpan(tb, 2)
        Grid.SetColumn(tb, 1)
        g.Children.Add(tb)

    End Sub
    ''' <summary>
    ''' Fills SetHighGrid's rows: player name in row 0 (blank on the player screen), team in row 1,
    ''' and streak length in large type in row 2, column 4. Start and End dates sit under their
    ''' labels in rows 3 and 4, spanning columns 1–3 and 5–7.
    ''' </summary>
    Public Sub AddHitStreak(iHigh As Integer, g As Grid)
        Dim tb As TextBlock = HighlightTB()
        tb.FontSize = GetFontSize(15)
        tb.FontWeight = FontWeights.Bold
        Dim h As c_HighlightsDB = glHighlightsDB(iHigh)
        tb.Text = fGetFullName(h.UID)
        If glData.PlayerScreenMenu = 1 Then
            tb.Text = ""
        End If

        Grid.SetColumnSpan(tb, g.ColumnDefinitions.Count)
        g.Children.Add(tb)

        tb = HighlightTB()
        tb.FontSize = GetFontSize(13)
        tb.FontWeight = FontWeights.Bold
        tb.Text = Trim(glTeamsDB(h.Team).Name)
        ' A second team name is appended when inn holds a different non-zero team; rows built in
        ' ShowHighLight set inn to Team, so they show one name.
        If h.inn > 0 And h.inn <> h.Team Then
            tb.Text &= "-" & Trim(glTeamsDB(h.inn).Name)
        End If
        Grid.SetRow(tb, 1)
        Grid.SetColumnSpan(tb, g.ColumnDefinitions.Count)
        g.Children.Add(tb)

        tb = HighlightTB()
        tb.Text = "Start"
        tb.FontWeight = FontWeights.Bold
        Grid.SetRow(tb, 3)
        Grid.SetColumn(tb, 1)
        Grid.SetColumnSpan(tb, 3)
        g.Children.Add(tb)

        tb = HighlightTB()
        tb.Text = "End"
        tb.FontWeight = FontWeights.Bold
        Grid.SetRow(tb, 3)
        Grid.SetColumn(tb, 5)
        Grid.SetColumnSpan(tb, 3)
        g.Children.Add(tb)
        tb = HighlightTB()
        ' Score(0) and Score(1) hold schedule indexes of the first and last games; a Score(1) of 0
        ' shows a dash for End.
        tb.Text = fGetMonth(glScheduleDB(h.Score(0)).Month) & " " & Format$(glScheduleDB(h.Score(0)).Day)
        Grid.SetRow(tb, 4)
        Grid.SetColumn(tb, 1)
        Grid.SetColumnSpan(tb, 3)
        g.Children.Add(tb)


        tb = HighlightTB()
        If h.Score(1) = 0 Then
            tb.Text = "-"
        Else
            tb.Text = fGetMonth(glScheduleDB(h.Score(1)).Month) & " " & Format$(glScheduleDB(h.Score(1)).Day)
        End If
        Grid.SetRow(tb, 4)
        Grid.SetColumn(tb, 5)
        Grid.SetColumnSpan(tb, 3)
        g.Children.Add(tb)


        tb = HighlightTB()
        tb.Text = Format$(h.Stat)
        Grid.SetRow(tb, 2)
        Grid.SetColumn(tb, 4)
        g.Children.Add(tb)
        tb.FontSize = GetFontSize(17)
        tb.FontWeight = FontWeights.Bold


    End Sub
    ''' <summary>
    ''' Adds the player's picture spanning every row currently in the grid; with no column set it
    ''' sits in column 0. Nothing is added on the player screen or when fGetPPic returns an empty
    ''' string. Maximum size is a tenth of the window height, e.g. 90 pixels at 900.
    ''' </summary>
    Public Sub AddPlayerPicHighlight(UID As Integer, Team As Integer, ByRef g As Grid)
        'return if adding player picture in player screen
        If glData.PlayerScreenMenu = 1 Then Exit Sub

        Dim sF As String = fGetPPic(UID, Team)
        If sF <> "" Then
            Try
                Dim bi = New BitmapImage(New Uri(sF))
                Dim img As New Image()
                img.Source = bi
                img.Margin = New Thickness(2)
                img.Opacity = 1
                img.VerticalAlignment = VerticalAlignment.Center
                img.MaxWidth = glSeasonW.ActualHeight / 10
                img.MaxHeight = glSeasonW.ActualHeight / 10


                Grid.SetRowSpan(img, g.RowDefinitions.Count)

                g.Children.Add(img)
            Catch
                MsgBox("Picture file error: " & sF)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Places the team logo from the user pictures\logos folder in the grid's last column, or in
    ''' column 0 when bLeft, spanning all current rows. Maximum size is a fifteenth of the window
    ''' height, e.g. 60 pixels at 900. An empty logo name adds nothing; a load failure shows the
    ''' path in a message box.
    ''' </summary>
    Public Sub AddLogoHighLight(Team As Integer, ByRef g As Grid, Optional bLeft As Boolean = False)

        Dim sF As String = fGetTeamLogo(Team)

        If sF <> "" Then
            Try
                Dim bi = New BitmapImage(New Uri(glUserPath & "pictures\logos\" & sF))
                Dim img As New Image()
                img.Source = bi
                img.Margin = New Thickness(2)
                img.VerticalAlignment = VerticalAlignment.Center
                img.MaxWidth = glSeasonW.ActualHeight / 15
                img.MaxHeight = glSeasonW.ActualHeight / 15

                Grid.SetColumn(img, g.ColumnDefinitions.Count - 1)
                If bLeft Then Grid.SetColumn(img, 0)

                Grid.SetRowSpan(img, g.RowDefinitions.Count)
                g.Children.Add(img)
            Catch

                MsgBox("Picture file error: " & glUserPath & "pictures\logos\" & sF)
            End Try
        End If


    End Sub
    ''' <summary>
    ''' Writes the batting line AB, R, H, 2B, 3B, HR, RBI into columns 1–7, with labels in row 3 and
    ''' GameStats values in row 4. Type 7 shows only column 4, holding Stat in large type with no
    ''' label.
    ''' </summary>
    Public Sub AddBatHighlight(iHigh As Integer, ByRef g As Grid)
        Dim h As c_HighlightsDB = glHighlightsDB(iHigh)
        'ab, r, h, 2b, 3b, hr, rbi
        Dim iStart As Integer = 1
        Dim iEnd As Integer = 7
        If h.type = 7 Then
            iStart = 4
            iEnd = 4
        End If
        For x = iStart To iEnd
            Dim sAry As String() = Split("AB*R*H*2B*3B*HR*RBI", "*")
            Dim tb As New TextBlock
            tb.VerticalAlignment = VerticalAlignment.Center
            tb.TextAlignment = TextAlignment.Center
            tb.Foreground = Brushes.Black
            tb.FontSize = GetFontSize(12)
            tb.FontWeight = FontWeights.Bold
            tb.Text = sAry(x - 1)

            Grid.SetRow(tb, 3)
            Grid.SetColumn(tb, x)

            If h.type <> 7 Then g.Children.Add(tb)

            tb = New TextBlock
            tb.VerticalAlignment = VerticalAlignment.Center
            tb.TextAlignment = TextAlignment.Center
            tb.Foreground = Brushes.Black
            tb.FontSize = GetFontSize(12)

            ' Emphasis goes to the column numbered h.Bold. For type 6, columns 3 to 6 (H, 2B, 3B,
            ' HR) are all emphasized.
            If h.Bold = x Or (glHighlightsDB(iHigh).type = 6 And x > 2 And x < 7) Then
                tb.FontWeight = FontWeights.Bold
                tb.FontSize = GetFontSize(15)

            End If

            If glHighlightsDB(iHigh).type = 7 Then
                tb.Text = Format$(glHighlightsDB(iHigh).Stat)
                tb.FontSize = GetFontSize(18)
            Else
                tb.Text = Format$(h.GameStats(x))
            End If

            Grid.SetRow(tb, 4)
            Grid.SetColumn(tb, x)
            g.Children.Add(tb)
        Next

        ' Types 6, 9 and 10 get an extra footer row describing how the feat happened.
        Select Case h.type
            Case 6, 9, 10
                AddHighlightFooter(g, iHigh)

        End Select
    End Sub
    ''' <summary>
    ''' Appends a new bottom row spanning all columns, holding italic text built from the row's
    ''' detail fields. A type not listed here gets an empty line.
    ''' </summary>
    Public Sub AddHighlightFooter(g As Grid, iHigh As Integer)
        Dim s As String = ""
        Dim h As c_HighlightsDB = glHighlightsDB(iHigh)
        Select Case h.type
            Case 6
                ' Example for type 6 with CycleHitType 3: "Completed with triple in the " followed
                ' by fGetTH(CycleInn).
                s = "Completed with "
                Select Case h.CycleHitType
                    Case 1
                        s &= "single "
                    Case 2
                        s &= "double "

                    Case 3
                        s &= "triple "

                    Case 4
                        s &= "home run "
                End Select
                s = s & "in the " & fGetTH(h.CycleInn)
            Case 9, 10
                'save
                s = fGetTH(h.GSInn) & " inning, " & Format$(h.GSOuts)
                If h.GSOuts = 1 Then
                    s &= " out, "
                Else
                    s &= " outs, "
                End If
                If h.GSScore(0) > h.GSScore(1) Then
                    s &= "leading "
                ElseIf h.GSScore(0) < h.GSScore(1) Then
                    s &= "trailing "
                Else
                    s &= "tied "
                End If
                s = s & Format$(h.GSScore(0)) & "-" & Format$(h.GSScore(1))
                s = s & ", off " & fGetFullName(h.GSPitcher)
            Case 23
                ' Example: NoHitterOuts 2 with hit type 4 gives "Broken up with 2 outs in the ",
                ' then fGetTH(NoHitterInn) and " by a home run."
                s = "Broken up with " & Format$(h.NoHitterOuts)
                If h.NoHitterOuts = 1 Then
                    s &= " out "
                Else
                    s &= " outs "
                End If
                s &= "in the " & fGetTH(h.NoHitterInn)
                s &= " by a "
                Select Case h.NoHitterHitType
                    Case 1
                        s &= "single."
                    Case 2
                        s &= "double."
                    Case 3
                        s &= "triple."
                    Case 4
                        s &= "home run."
                End Select

        End Select
        g.RowDefinitions.Add(New RowDefinition)
        Dim tb = New TextBlock
        tb.VerticalAlignment = VerticalAlignment.Center
        tb.TextAlignment = TextAlignment.Center
        tb.Foreground = Brushes.Black
        tb.FontSize = GetFontSize(11)
        tb.FontStyle = FontStyles.Italic
        tb.Text = s
        Grid.SetRow(tb, g.RowDefinitions.Count - 1)
        Grid.SetColumnSpan(tb, g.ColumnDefinitions.Count)
        g.Children.Add(tb)

    End Sub
    ''' <summary>
    ''' Loads the game into glGA(0) and lists the team's pitchers. Header labels IP, H, R, ER, BB,
    ''' SO, HR and the first pitcher's line go in rows 3 and 4; each later pitcher adds two rows,
    ''' one for the name and one for stats. Loading clears glGA, so any game previously held there
    ''' is replaced.
    ''' </summary>
    Public Sub AddPitchHitter0(iHigh As Integer, ByRef g As Grid)
        Dim h As c_HighlightsDB = glHighlightsDB(iHigh)
        'load the game to find the pitching team of the player
        glGA.Clear()
        glGA.Add(New c_GA)
        glData.RTSGame = 0
        fLoad_GA(h.Game, 0, True)

        Dim iT As Integer = 0
        ' iT selects which side of the loaded game belongs to the highlight's team: 1 when Team(1)
        ' matches, otherwise 0.
        If glGA(glData.RTSGame).Team(1).id = h.Team Then iT = 1
        For x = 1 To glGA(glData.RTSGame).Team(iT).PitchStats.Count - 1
            If x > 1 Then
                g.RowDefinitions.Add(New RowDefinition)
                g.RowDefinitions.Add(New RowDefinition)
            End If
            For z = 1 To 7

                Dim sAry As String() = Split("IP*H*R*ER*BB*SO*HR", "*")
                Dim tb As New TextBlock

                tb.VerticalAlignment = VerticalAlignment.Center
                tb.TextAlignment = TextAlignment.Center
                tb.Foreground = Brushes.Black
                tb.FontSize = GetFontSize(12)
                Grid.SetColumn(tb, z)
                If x = 1 Then
                    tb.FontWeight = FontWeights.Bold
                    tb.Text = sAry(z - 1)
                Else
                    If z = 1 Then
                        Grid.SetColumn(tb, 0)
                        Grid.SetColumnSpan(tb, g.ColumnDefinitions.Count)

                        tb.Text = fGetFullName(glPitchersDB(glGA(glData.RTSGame).Team(iT).PitchRosterID(glGA(glData.RTSGame).Team(iT).PitchStats(x).id)).UID)
                        tb.FontSize = GetFontSize(12)
                        tb.FontWeight = FontWeights.Bold
                    End If
                End If


                ' Pitcher x uses rows 3+2(x−1) and 4+2(x−1). For example, the second pitcher's
                ' name goes in row 5 and stats in row 6, the grid having grown to seven rows.
                Grid.SetRow(tb, 3 + ((x - 1) * 2))
                g.Children.Add(tb)

                tb = New TextBlock

                tb.VerticalAlignment = VerticalAlignment.Center
                tb.TextAlignment = TextAlignment.Center
                tb.Foreground = Brushes.Black
                tb.FontSize = GetFontSize(12)

                Dim iValue As Integer = 0
                Select Case glHighlightsDB(iHigh).type
                    Case 24
                        iValue = 3
                    Case 25
                        iValue = 6
                End Select
                If iValue = z Then
                    tb.FontWeight = FontWeights.Bold
                    tb.FontSize = GetFontSize(15)
                End If
                With glGA(glData.RTSGame).Team(iT).PitchStats(x)
                    Select Case z

                        Case 1
                            ' IP(0) counts outs. Whole innings are the outs divided by three, and
                            ' the remainder becomes the decimal digit: 20 outs gives "6.2" and 21
                            ' gives "7".
                            Dim iw As Integer = Int(.IP(0) / 3)
                            Dim ib As Integer = .IP(0) - (iw * 3)
                            tb.Text = Format$(iw)
                            If ib > 0 Then
                                tb.Text &= "." & Format$(ib)
                            End If
                        Case 2
                            tb.Text = Format$(.Hits(0, 0))
                        Case 3
                            tb.Text = Format$(.r(0))
                        Case 4
                            tb.Text = Format$(.eR(0))
                        Case 5
                            tb.Text = Format$(.BB(0))
                        Case 6
                            tb.Text = Format$(.k(0))
                        Case 7
                            tb.Text = Format$(.Hits(4, 0))

                    End Select
                End With
                Grid.SetRow(tb, 4 + ((x - 1) * 2))
                Grid.SetColumn(tb, z)
                g.Children.Add(tb)

            Next
        Next
        ' Only type 23 adds a footer here.
        Select Case glHighlightsDB(iHigh).type
            Case 23
                AddHighlightFooter(g, iHigh)

        End Select


    End Sub
    ''' <summary>
    ''' Shared factory for card text: vertically centred, centre-aligned, black, size 12. Callers
    ''' override size and weight.
    ''' </summary>
    Public Function HighlightTB() As TextBlock
        Dim tb As New TextBlock
        tb.VerticalAlignment = VerticalAlignment.Center
        tb.TextAlignment = TextAlignment.Center
        tb.Foreground = Brushes.Black
        tb.FontSize = GetFontSize(12)
        Return tb
    End Function
    ''' <summary>
    ''' Writes PO, A, E and DP labels with GameStats(1..4) values in columns 1–4, emphasizing the
    ''' column equal to h.Bold.
    ''' </summary>
    Public Sub AddFieldHighlight(iHigh As Integer, ByRef g As Grid)
        Dim h As c_HighlightsDB = glHighlightsDB(iHigh)
        For x = 1 To 4
            Dim sAry As String() = Split("PO*A*E*DP", "*")
            Dim tb As TextBlock = HighlightTB()
            tb.FontWeight = FontWeights.Bold
            tb.Text = sAry(x - 1)
            Grid.SetRow(tb, 3)
            Grid.SetColumn(tb, x)
            g.Children.Add(tb)

            tb = HighlightTB()
            If x = h.Bold Then
                tb.FontWeight = FontWeights.Bold
                tb.FontSize = GetFontSize(15)
            End If
            tb.Text = Format$(h.GameStats(x))
            Grid.SetRow(tb, 4)
            Grid.SetColumn(tb, x)
            g.Children.Add(tb)
        Next
    End Sub
    ''' <summary>
    ''' Writes SB, CS and PB in columns 3–5 with values from GameStats(1..3). Here h.Bold refers to
    ''' position 1–3, not to the grid column.
    ''' </summary>
    Public Sub AddCatcherHighlight(iHigh As Integer, ByRef g As Grid)
        Dim h As c_HighlightsDB = glHighlightsDB(iHigh)
        For x = 1 To 3
            Dim sAry As String() = Split("SB*CS*PB", "*")

            Dim tb As TextBlock = HighlightTB()
            tb.FontWeight = FontWeights.Bold
            tb.Text = sAry(x - 1)
            Grid.SetRow(tb, 3)
            Grid.SetColumn(tb, x + 2)
            g.Children.Add(tb)

            tb = HighlightTB()
            If x = h.Bold Then
                tb.FontWeight = FontWeights.Bold
                tb.FontSize = GetFontSize(15)
            End If
            tb.Text = Format$(h.GameStats(x))
            Grid.SetRow(tb, 4)
            Grid.SetColumn(tb, x + 2)
            g.Children.Add(tb)
        Next
    End Sub
    ''' <summary>
    ''' Writes the pitching line in columns 1–7, converting IP from outs as in AddPitchHitter0. For
    ''' type 26 only column 4 shows, holding Stat in large type, and the label is omitted because iA
    ''' is not 1.
    ''' </summary>
    Public Sub AddPitchHighlight(iHigh As Integer, ByRef g As Grid)
        Dim h As c_HighlightsDB = glHighlightsDB(iHigh)
        Dim iA As Integer = 1
        Dim iB As Integer = 7
        If h.type = 26 Then
            iA = 4
            iB = 4
        End If
        For x = iA To iB
            Dim sAry As String() = Split("IP*H*R*ER*BB*SO*HR", "*")
            Dim tb As TextBlock = HighlightTB()
            tb.FontWeight = FontWeights.Bold
            tb.Text = sAry(x - 1)
            Grid.SetRow(tb, 3)
            Grid.SetColumn(tb, x)
            If iA = 1 Then g.Children.Add(tb)

            tb = HighlightTB()
            If x = h.Bold Then
                tb.FontWeight = FontWeights.Bold
                tb.FontSize = GetFontSize(15)
            End If
            If h.type = 26 Then
                tb.Text = Format$(h.Stat)
                tb.FontSize = GetFontSize(17)
            Else

                If x = 1 Then
                    'ip
                    Dim w As Integer = Int(h.GameStats(1) / 3)
                    Dim b As Integer = (h.GameStats(1) - (w * 3))
                    tb.Text = Format$(w)
                    If b > 0 Then
                        tb.Text &= "." & Format$(b)
                    End If
                Else
                    tb.Text = Format$(h.GameStats(x))
                End If
            End If
            Grid.SetRow(tb, 4)
            Grid.SetColumn(tb, x)
            g.Children.Add(tb)
        Next
    End Sub

    ''' <summary>
    ''' Writes one italic caption in row 2 giving the date, opponent and result from Team's side.
    ''' Team(1) of the schedule entry is treated as home: the visiting team reads "@" plus the home
    ''' team, and the home team reads "vs" plus the visitor.
    ''' </summary>
    Public Sub AddHighlightGame(Game As Integer, Team As Integer, g As Grid)
        Dim sc As c_ScheduleDB = glScheduleDB(Game)
        Dim s As String = fGetMonthName(sc.Month) & " " & fGetTH(sc.Day)
        Dim iHome As Integer = 0
        Dim sT As String = ""

        Dim sV As String = " @ " & fGetNameT(sc.Team(1))

        If Team = glScheduleDB(Game).Team(1) Then
            sV = " vs " & fGetNameT(sc.Team(0))
            iHome = 1
        End If

        ' iHome picks the team's own runs from Score(0, iHome) and the opponent's from the other
        ' slot; any score not greater, including a tie, reads "Lost". Example: for the home team,
        ' Score(0,1)=4 and Score(0,0)=2 gives " Won 4-2".
        If sc.Score(0, iHome) > sc.Score(0, 1 - iHome) Then
            sT = " Won "
        Else
            sT = " Lost "
        End If
        sT = sT & Format$(sc.Score(0, iHome)) & "-" & Format$(sc.Score(0, 1 - iHome))
        Dim tb As New TextBlock
        tb.VerticalAlignment = VerticalAlignment.Center
        tb.TextAlignment = TextAlignment.Center
        tb.Foreground = Brushes.Black
        tb.FontSize = GetFontSize(11)
        tb.FontStyle = FontStyles.Italic
        tb.Text = s & sV & sT
        Grid.SetRow(tb, 2)
        Grid.SetColumnSpan(tb, g.ColumnDefinitions.Count)

        g.Children.Add(tb)
    End Sub

    ''' <summary>
    ''' Draws a mini line score for game highlights: visitor logo on the left and home logo on the
    ''' right, title in row 0, team names in rows 1 and 2, runs in column 5, hits in 6, errors in 7,
    ''' and the date in row 3. Logos are added first, so their RowSpan covers SetHighGrid's five
    ''' rows.
    ''' </summary>
    Public Sub AddHighlightGame(ByRef g As Grid, gID As Integer, iHigh As Integer)
        Dim iErr As Integer = 0

        'logos top left top right
        '>9 inn game have small label somewhere
        'team abbrev full score grid
        AddLogoHighLight(glScheduleDB(gID).Team(0), g, True)
        AddLogoHighLight(glScheduleDB(gID).Team(1), g)

        Dim l As TextBlock = HighlightTB()
        l.FontSize = GetFontSize(15)
        l.FontWeight = FontWeights.Bold
        Select Case glHighlightsDB(iHigh).type
            Case 51
                l.Text = Format(glScheduleDB(gID).inn) & " Innings"
            Case 52, 53
                l.Text = Format(glHighlightsDB(iHigh).Stat) & " Runs"
            Case 54, 55
                l.Text = Format(glHighlightsDB(iHigh).Stat) & " Hits"
            Case 56, 57
                l.Text = Format(glHighlightsDB(iHigh).Stat) & " Errors"
            Case 58, 59
                l.Text = Format(glHighlightsDB(iHigh).Stat) & " SB"
            Case 60, 61
                l.Text = Format(glHighlightsDB(iHigh).Stat) & " CS"
            Case 62, 63
                l.Text = Format(glHighlightsDB(iHigh).Stat) & " Home Runs"
            Case 64
                l.Text = Format(glHighlightsDB(iHigh).Stat) & " At Bats"
            Case 65
                l.Text = Format(glHighlightsDB(iHigh).Stat) & " Grand Slams"
        End Select

        ' Sets the final title. With a team, it shows the team name and Stat; without one, it
        ' shows Stat plus "(Both Teams)" for every type except 51, which keeps its innings caption
        ' from the Select.
        If glHighlightsDB(iHigh).Team > 0 Then
            l.Text = fGetNameT(glHighlightsDB(iHigh).Team) & " - " & Format$(glHighlightsDB(iHigh).Stat)
        Else
            If glHighlightsDB(iHigh).type <> 51 Then
                l.Text = Format(glHighlightsDB(iHigh).Stat) & " (Both Teams)"
            End If
        End If

        Grid.SetColumnSpan(l, g.ColumnDefinitions.Count)

        Grid.SetRow(l, 0)
        g.Children.Add(l)


        l = HighlightTB()
        l.FontSize = GetFontSize(15)
        l.Text = Trim$(fGetNameT(glScheduleDB(gID).Team(0)))
        l.HorizontalAlignment = HorizontalAlignment.Left
        Grid.SetColumn(l, 1)
        Grid.SetRow(l, 1)
        Grid.SetColumnSpan(l, 3)
        g.Children.Add(l)

        l = HighlightTB()
        l.FontSize = GetFontSize(15)
        l.Text = Trim$(fGetNameT(glScheduleDB(gID).Team(1)))
        l.HorizontalAlignment = HorizontalAlignment.Left
        Grid.SetColumn(l, 1)
        Grid.SetRow(l, 2)
        Grid.SetColumnSpan(l, 3)
        g.Children.Add(l)

        l = HighlightTB()
        l.HorizontalAlignment = HorizontalAlignment.Center
        l.FontSize = GetFontSize(15)
        l.Text = Format$(glScheduleDB(gID).Score(0, 0))
        Grid.SetColumn(l, 5)
        Grid.SetRow(l, 1)
        g.Children.Add(l)
        ' Extra-inning games show the inning count in brackets in column 4, spanning both team
        ' rows, e.g. "(12)".
        If glScheduleDB(gID).inn > 9 Then
            l = HighlightTB()
            l.HorizontalAlignment = HorizontalAlignment.Center
            l.FontSize = GetFontSize(15)
            l.Text = "(" & Format$(glScheduleDB(gID).inn) & ")"
            Grid.SetColumn(l, 4)
            Grid.SetRow(l, 1)
            Grid.SetRowSpan(l, 2)
            g.Children.Add(l)
        End If
        l = HighlightTB()
        l.FontSize = GetFontSize(15)
        l.Text = Format$(glScheduleDB(gID).Score(0, 1))
        Grid.SetColumn(l, 5)
        Grid.SetRow(l, 2)
        g.Children.Add(l)


        l = HighlightTB()
        l.HorizontalAlignment = HorizontalAlignment.Center
        l.FontSize = GetFontSize(15)
        l.Text = Format$(glScheduleDB(gID).Hits(0))
        Grid.SetColumn(l, 6)
        Grid.SetRow(l, 1)
        g.Children.Add(l)

        l = HighlightTB()
        l.FontSize = GetFontSize(15)
        l.Text = Format$(glScheduleDB(gID).Hits(1))
        Grid.SetColumn(l, 6)
        Grid.SetRow(l, 2)
        g.Children.Add(l)


        l = HighlightTB()
        l.HorizontalAlignment = HorizontalAlignment.Center
        l.FontSize = GetFontSize(15)
        l.Text = Format$(glScheduleDB(gID).Errors(0))
        Grid.SetColumn(l, 7)
        Grid.SetRow(l, 1)
        g.Children.Add(l)

        l = HighlightTB()
        l.FontSize = GetFontSize(15)
        l.Text = Format$(glScheduleDB(gID).Errors(1))
        Grid.SetColumn(l, 7)
        Grid.SetRow(l, 2)
        g.Children.Add(l)


        l = HighlightTB()
        l.HorizontalAlignment = HorizontalAlignment.Center
        l.FontSize = GetFontSize(12)
        l.FontStyle = FontStyles.Italic
        l.Text = fGetMonthName(glScheduleDB(gID).Month) & " " & fGetTH(glScheduleDB(gID).Day)
        Grid.SetColumn(l, 0)

        Grid.SetRow(l, 3)
        Grid.SetColumnSpan(l, g.ColumnDefinitions.Count)
        g.Children.Add(l)

    End Sub


    ''' <summary>
    ''' Row 0 shows the player's full name and row 1 the team name, both spanning all columns. With
    ''' UID 0, row 0 instead shows GetHighlightxml's name for the value passed as Team, and no team
    ''' row is added.
    ''' </summary>
    Public Sub AddHighlightHeader(UID As Integer, Team As Integer, ByRef g As Grid, Type As Integer)
        Dim l As TextBlock = HighlightTB()
        l.FontSize = GetFontSize(15)
        l.FontWeight = FontWeights.Bold
        ' On the player screen, UID is forced to 0 and the highlight type replaces Team. Row 0
        ' therefore shows the category name from GetHighlightxml, called with True as its second
        ' argument.
        If glData.PlayerScreenMenu = 1 Then
            UID = 0
            Team = Type
        End If

        If UID = 0 Then
            If glData.PlayerScreenMenu = 1 Then
                l.Text = GetHighlightxml(Team, True)
            Else
                l.Text = GetHighlightxml(Team)
            End If
        Else
            l.Text = fGetFullName(UID)
        End If

        Grid.SetColumnSpan(l, g.ColumnDefinitions.Count)

        g.Children.Add(l)
        If UID > 0 Then
            l = HighlightTB()
            l.FontSize = GetFontSize(13)
            l.FontWeight = FontWeights.Bold
            l.Text = Trim$(glTeamsDB(Team).Name)
            Grid.SetRow(l, 1)
            Grid.SetColumnSpan(l, g.ColumnDefinitions.Count)

            g.Children.Add(l)

        End If
    End Sub

    ''' <summary>
    ''' Builds the standard card grid of five rows and nine columns. The outer columns, used by
    ''' picture and logo, are a twentieth of the window width; the inner seven are a thirtieth, e.g.
    ''' 60 and 40 pixels for a 1200-pixel window.
    ''' </summary>
    Public Sub SetHighGrid(ByRef g As Grid)
        'uses 9 columns
        For x = 0 To 4
            g.RowDefinitions.Add(New RowDefinition)

        Next
        For x = 0 To 8
            Dim c As New ColumnDefinition
            Select Case x
                Case 0, 8
                    c.Width = New GridLength(glSeasonW.ActualWidth / 20)
                Case Else
                    c.Width = New GridLength(glSeasonW.ActualWidth / 30)

            End Select

            g.ColumnDefinitions.Add(c)
        Next
    End Sub
End Module
