' Shows an in-game pitcher-versus-batter panel on the season window, swapping it with the
' chartbook scroll view. DisplayMatchup is the toggle: it hides an open panel, or calls
' ShowBPMatchup to rebuild it from scratch. ShowBPMatchup reads the current game's shared state
' (glGame, glGA, glUIDDB and the season stat tables). It lays out a centre grid of game and season
' lines for the pitcher and batter, plus this batter's earlier results in this game. Side panels
' on the left and right hold each player's picture, names, record line and team logo.
Imports System.Windows
Imports System.Windows.Controls

Module Display_Batter_Pitcher
    Public Sub DisplayMatchup()
        ' Nothing is toggled while the game is waiting for input, so neither view changes in that
        ' state.
        If glGame(glData.RTSGame).Input Then Exit Sub

        With glSeasonW
            ' The panel and the chartbook take turns in the same place, so closing the panel must
            ' also make the chartbook visible again.
            If .bdr_matchup.Visibility = Visibility.Visible Then
                .sv_Chartbook.Visibility = Visibility.Visible
                .bdr_matchup.Visibility = Visibility.Hidden

            Else
                ' ShowBPMatchup sets the visibility itself, and it may return without showing
                ' anything during auto play.
                ShowBPMatchup()

            End If
        End With
    End Sub


    ''' <summary>
    ''' Rebuilds the whole matchup panel on each call by replacing the border's child, so no old
    ''' text blocks survive. Anything drawn before it returns early is kept, but an early return
    ''' happens before any drawing. Pitcher rows and the pitcher panel are skipped when no pitcher
    ''' UID is found, and batter rows and the batter panel are skipped when no batter UID is found.
    ''' </summary>
    Public Sub ShowBPMatchup()
        Dim font_size As Integer = 13
        Dim font_Color As System.Windows.Media.Color = System.Windows.Media.Colors.White
        Dim font_Brush As System.Windows.Media.Brush = System.Windows.Media.Brushes.White
        Dim sStr As String
        Dim sArray() As String
        Dim uid As Integer
        Dim pUpTB As String
        Dim bUpTB As String
        Dim msg As String
        Dim Stats(,) As Single
        Dim Stats2() As Integer
        Dim id As Integer
        Dim bStats(,) As Single
        Dim T As TextBlock
        Dim team_Image As Image

        Dim PB As Border
        Dim I As Integer

        ' The panel is never drawn during automatic play or while input is pending.
        If glGame(glData.RTSGame).Auto Or glGame(glData.RTSGame).AutoContinue Or glGame(glData.RTSGame).Input Then Exit Sub

        With glSeasonW
            ' Defaults are white text on black, and the WhiteCB option flips both. The background
            ' is always a newly built SolidColorBrush, so its Opacity can be set below without
            ' affecting a shared brush.
            .bdr_matchup.Background = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Black)
            If glUserOptions.WhiteCB Then
                font_Color = System.Windows.Media.Colors.Black
                .bdr_matchup.Background = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.White)
                font_Brush = System.Windows.Media.Brushes.Black
            End If
            .sv_Chartbook.Visibility = Visibility.Hidden
            .bdr_matchup.Visibility = Visibility.Visible
            .bdr_matchup.Background.Opacity = glUserOptions.CBOpacity

            Dim GF As New Grid
            .bdr_matchup.Child = GF

            ' Three outer columns hold the pitcher panel (0), the stat grid (1) and the batter
            ' panel (2). The middle column takes 3 of 5 star shares, or 60% of the width.
            GF.ColumnDefinitions.Add(New ColumnDefinition)
            GF.ColumnDefinitions.Add(New ColumnDefinition)
            GF.ColumnDefinitions.Add(New ColumnDefinition)
            GF.ColumnDefinitions(1).Width = New GridLength(3, GridUnitType.Star)

            Dim G As New Grid
            Dim rd As RowDefinition
            ' Nine fixed-height rows: for example, a window 700 units tall gives rows 20 units
            ' high. Rows 0 to 8 hold the header, pitcher game stats (2), pitcher labels (3),
            ' pitcher game-plus-season stats (4), batter stats (5), batter labels (6) and the play
            ' list (7 to 8).
            For I = 0 To 8
                rd = New RowDefinition
                rd.Height = New GridLength(glSeasonW.ActualHeight / 35)
                G.RowDefinitions.Add(rd)
            Next
            For I = 0 To 7
                G.ColumnDefinitions.Add(New ColumnDefinition)
            Next
            Grid.SetColumn(G, 1)
            Grid.SetRowSpan(G, 5)
            GF.Children.Add(G)

            sStr = ""
            ' Bat selects the batting side: 0 gives "Top of the", and any other value gives
            ' "Bottom of the".
            If glGame(glData.RTSGame).Bat = 0 Then
                sStr = "Top of the "
            Else
                sStr = "Bottom of the "
            End If
            sStr = sStr & fGetTH(glGA(glData.RTSGame).inn_2020) & ". "
            ' Only 0, 1 and 2 outs add text, so any other value leaves the outs phrase out of the
            ' header.
            Select Case glGame(glData.RTSGame).Outs
                Case 0 : sStr = sStr & "Nobody Out"
                Case 1 : sStr = sStr & "One Out"
                Case 2 : sStr = sStr & "Two Outs"
            End Select
            sStr = sStr & ", " & fGetBaseSituationNow(-1) & ". "
            AddGridTB(G, sStr, font_Brush, 0, 0, "C", font_size, 1, 8, "", "")


            ' Eight labels, one per grid column, which line up with the eight pitcher stat cells
            ' written below.
            sArray = Split("IP:H:HR:R:BB:K:ERA:WHIP", ":")
            For I = 0 To UBound(sArray)
                AddGridTB(G, sArray(I), font_Brush, 3, I, "CB", font_size, 1, 1, "", "")
            Next

            ' The pitching side is taken as 1 - Bat, which is the other team when Bat is 0 or 1.
            uid = fGetFielderID(1 - glGame(glData.RTSGame).Bat, 1).UID
            pUpTB = ""
            bUpTB = ""
            If uid > 0 Then
                id = glUIDDB(uid).PitchID

                ' Row index: 0 IP, 1 H, 2 HR, 3 R, 4 BB, 5 K, 6 ERA, 7 WHIP, 9 earned runs. Index
                ' 8 is not filled here. Column 0 holds this game only, and column 1 holds this
                ' game plus season.
                ReDim Stats(9, 1)
                With glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp)
                    Stats(0, 0) = .IP(0)
                    Stats(0, 1) = .IP(0)
                    Stats(1, 0) = .Hits(0, 0)
                    Stats(1, 1) = .Hits(0, 0)
                    Stats(2, 0) = .Hits(4, 0)
                    Stats(2, 1) = .Hits(4, 0)
                    Stats(3, 0) = .r(0)
                    Stats(3, 1) = .r(0)
                    Stats(4, 0) = .BB(0)
                    Stats(4, 1) = .BB(0)
                    Stats(5, 0) = .k(0)
                    Stats(5, 1) = .k(0)
                    ' Earned runs are stored in slot 9, off the displayed range, because they are
                    ' needed only to derive ERA in slot 6.
                    Stats(9, 0) = .eR(0)
                    Stats(9, 1) = .eR(0)
                End With
                ' With no season record (id 0), column 1 stays equal to this game's figures.
                If id > 0 Then
                    With glPStatsP(id)
                        Stats(0, 1) = Stats(0, 1) + .Data(11, 0, 0)
                        Stats(1, 1) = Stats(1, 1) + .Data(12, 0, 0)
                        Stats(2, 1) = Stats(2, 1) + .Data(15, 0, 0)
                        Stats(3, 1) = Stats(3, 1) + .Data(13, 0, 0)
                        Stats(4, 1) = Stats(4, 1) + .Data(16, 0, 0)
                        Stats(5, 1) = Stats(5, 1) + .Data(18, 0, 0)
                        Stats(9, 1) = Stats(9, 1) + .Data(14, 0, 0)
                    End With
                End If
                ' IP is counted in outs, so dividing by 3 gives innings. For example, 60 outs and
                ' 7 ER give 7*9/20 = 3.15 ERA, and 25 H plus 5 BB give 30/20 = 1.50 WHIP. With
                ' zero outs, both stay 0 and no division happens.
                If Stats(0, 1) > 0 Then
                    Stats(6, 1) = Stats(9, 1) * 9 / (Stats(0, 1) / 3)
                    Stats(7, 1) = ((Stats(1, 1) + Stats(4, 1))) / (Stats(0, 1) / 3)
                End If

                ' Season record values: wins, losses and saves, converted to Integer for the text
                ' line under the pitcher's picture.
                ReDim Stats2(2)
                If id > 0 Then
                    With glPStatsP(id)
                        Stats2(0) = CInt(.Data(3, 0, 0))
                        Stats2(1) = CInt(.Data(4, 0, 0))
                        Stats2(2) = CInt(.Data(10, 0, 0))
                    End With
                    ' When PitcherUp is 1, the save count is cleared, so no save text is shown.
                    If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp = 1 Then
                        Stats2(2) = 0
                    End If
                    ' This builds text such as "8 - 3, 12 Saves". A count of exactly 1 reads
                    ' "Save", and the save part is dropped when the count is 0.
                    pUpTB = Format(Stats2(0), "") & " - " & Format(Stats2(1), "")
                    If Stats2(2) > 0 Then
                        pUpTB = pUpTB & ", " & Format(Stats2(2), "")
                        If Stats2(2) > 1 Then
                            pUpTB = pUpTB & " Saves"
                        Else
                            pUpTB = pUpTB & " Save"
                        End If
                    End If
                End If

                ' The game-only line gets just IP through K (columns 0 to 5). ERA and WHIP appear
                ' only on the combined line.
                For I = 0 To 5
                    msg = ""
                    Select Case I
                        Case 0
                            ' Outs become baseball innings notation: 20 outs gives Int(6.67) = 6
                            ' plus (20 Mod 3)/10 = 0.2, shown as "6.2".
                            Dim t6 As Single = Int(Stats(0, 0) / 3) + (Stats(0, 0) Mod 3) / 10
                            msg = Format(t6, "#0.0")
                        Case 1 To 5
                            msg = Format(Stats(I, 0), "##0")
                    End Select
                    AddGridTB(G, msg, font_Brush, 2, I, "C", font_size, 1, 1, "", "")
                Next

                ' The combined line in row 4 fills all eight columns, with ERA and WHIP to two
                ' decimals.
                For I = 0 To 7
                    msg = ""
                    Select Case I
                        Case 0
                            Dim t6 As Single = Int(Stats(0, 1) / 3) + (Stats(0, 1) Mod 3) / 10
                            msg = Format(t6, "#0.0")
                        Case 1 To 5
                            msg = Format(Stats(I, 1), "##0")
                        Case 6
                            msg = Format(Stats(I, 1), "##0.00")
                        Case 7
                            msg = Format(Stats(I, 1), "##0.00")
                    End Select
                    AddGridTB(G, msg, font_Brush, 4, I, "C", font_size, 1, 1, "", "")
                Next
            End If

            uid = fGetBatterUID()
            If uid > 0 Then
                id = glUIDDB(uid).BatID
                ' Row index: 0 AB, 1 H, 2 HR, 3 RBI, 4 BB, 5 K, 6 AVG, 7 OBP, 8 HBP, 9 SF, 10 SB,
                ' 11 CS. Column 0 holds this game and column 1 holds this game plus season. Only
                ' column 1 is displayed.
                ReDim bStats(11, 1)
                ' The batter's stats line is found through the batting team's lineup slot of the
                ' batter currently up.
                With glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp))
                    bStats(0, 0) = .AB(0)
                    bStats(0, 1) = .AB(0)
                    bStats(1, 0) = .Hits(0, 0)
                    bStats(1, 1) = .Hits(0, 0)
                    bStats(2, 0) = .Hits(4, 0)
                    bStats(2, 1) = .Hits(4, 0)
                    bStats(3, 0) = .RBI(0)
                    bStats(3, 1) = .RBI(0)
                    bStats(4, 0) = .BB(0)
                    bStats(4, 1) = .BB(0)
                    bStats(5, 0) = .k(0)
                    bStats(5, 1) = .k(0)
                    bStats(8, 0) = .HBP(0)
                    bStats(8, 1) = .HBP(0)
                    bStats(9, 0) = .sF(0)
                    bStats(9, 1) = .sF(0)
                    bStats(10, 0) = .sB(0)
                    bStats(10, 1) = .sB(0)
                    bStats(11, 0) = .CS(0)
                    bStats(11, 1) = .CS(0)
                End With
                If id > 0 Then
                    With glPStatsB(id)
                        bStats(0, 1) = bStats(0, 1) + .Data(4, 0, 0)
                        bStats(1, 1) = bStats(1, 1) + .Data(6, 0, 0)
                        bStats(2, 1) = bStats(2, 1) + .Data(9, 0, 0)
                        bStats(3, 1) = bStats(3, 1) + .Data(10, 0, 0)
                        bStats(4, 1) = bStats(4, 1) + .Data(13, 0, 0)
                        bStats(5, 1) = bStats(5, 1) + .Data(14, 0, 0)
                        bStats(8, 1) = bStats(8, 1) + .Data(22, 0, 0)
                        bStats(9, 1) = bStats(9, 1) + .Data(20, 0, 0)
                        bStats(10, 1) = bStats(10, 1) + .Data(11, 0, 0)
                        bStats(11, 1) = bStats(11, 1) + .Data(12, 0, 0)
                    End With
                End If
                ' Shows steals against attempts: 12 SB and 3 CS give "12 - 15".
                bUpTB = Format(bStats(10, 1), "") & " - " & Format(bStats(11, 1) + bStats(10, 1), "")
                ' AVG is H/AB, left at 0 when there are no at-bats.
                If bStats(0, 1) > 0 Then
                    bStats(6, 1) = bStats(1, 1) / bStats(0, 1)
                End If
                ' OBP is (H+BB+HBP)/(AB+BB+HBP+SF). For example, 30 H, 100 AB, 10 BB, 2 HBP and 3
                ' SF give 42/115, shown as ".365".
                If bStats(0, 1) + bStats(4, 1) + bStats(8, 1) + bStats(9, 1) > 0 Then
                    bStats(7, 1) = (bStats(1, 1) + bStats(4, 1) + bStats(8, 1)) / (bStats(0, 1) + bStats(4, 1) + bStats(8, 1) + bStats(9, 1))
                End If

                For I = 0 To 7
                    msg = ""
                    Select Case I
                        Case 0 To 5
                            msg = Format(bStats(I, 1), "##0")
                        Case 6
                            ' The "##.000" format prints averages without a leading zero, as
                            ' ".365".
                            msg = Format(bStats(I, 1), "##.000")
                        Case 7
                            msg = Format(bStats(I, 1), "##.000")
                    End Select
                    AddGridTB(G, msg, font_Brush, 5, I, "C", font_size, 1, 1, "", "")
                Next
            End If

            sArray = Split("AB:H:HR:RBI:BB:K:AVG:OBP", ":")
            For I = 0 To UBound(sArray)
                AddGridTB(G, sArray(I), font_Brush, 6, I, "CB", font_size, 1, 1, "", "")
            Next

            msg = ""
            ' The lineup slot is resolved to the player id stored in that slot's stats line, so
            ' earlier plays can be matched by player rather than by slot.
            id = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)
            id = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(id).id
            ' Index 0 of the play-by-play list is skipped. Only plays by the currently batting
            ' team whose batter resolves to the same player id are collected.
            For I = 1 To glGA(glData.RTSGame).PBP.Count - 1
                With glGA(glData.RTSGame).PBP(I)
                    If .BatTeam = glGame(glData.RTSGame).Bat Then
                        uid = glGA(glData.RTSGame).Team(.BatTeam).BatStats(.Batter).id
                        If id = uid Then
                            sStr = fGetScoring_Short(I)
                            ' Plays whose short scoring text is empty are left out. RBI plays get
                            ' the count in parentheses, and entries are joined with ", ".
                            If sStr <> "" Then
                                If .RBI > 0 Then
                                    sStr = sStr & " (" & Format(.RBI, "") & ")"
                                End If
                                If msg = "" Then
                                    msg = sStr
                                Else
                                    msg = msg & ", " & sStr
                                End If
                            End If
                        End If
                    End If
                End With
            Next
            ' The list of earlier results fills row 7, spanning two rows and all eight columns,
            ' one point larger than the rest.
            AddGridTB(G, msg, font_Brush, 7, 0, "CBP", font_size + 1, 2, 8, "", "")

            ' This border covers rows 1 to 4, the pitcher block, drawing only its right and bottom
            ' edges.
            PB = New Border
            Grid.SetRow(PB, 1)
            Grid.SetColumnSpan(PB, 8)
            PB.BorderThickness = New Thickness(0, 0, 2, 2)
            PB.Margin = New Thickness(0)
            PB.BorderBrush = font_Brush
            PB.VerticalAlignment = VerticalAlignment.Stretch
            PB.HorizontalAlignment = HorizontalAlignment.Stretch
            Grid.SetRowSpan(PB, 4)
            G.Children.Add(PB)

            ' This border covers rows 5 to 7, the batter block, drawing only a left edge.
            PB = New Border
            Grid.SetRow(PB, 5)
            Grid.SetColumnSpan(PB, 8)
            PB.BorderThickness = New Thickness(2, 0, 0, 0)
            PB.Margin = New Thickness(0)
            PB.BorderBrush = font_Brush
            PB.VerticalAlignment = VerticalAlignment.Stretch
            PB.HorizontalAlignment = HorizontalAlignment.Stretch
            Grid.SetRowSpan(PB, 3)
            G.Children.Add(PB)

            ' The pitcher UID is looked up again here because uid was overwritten by the batter
            ' lookup above.
            uid = fGetFielderID(1 - glGame(glData.RTSGame).Bat, 1).UID
            If uid > 0 Then
                Dim sP As New StackPanel
                Grid.SetColumn(sP, 0)
                GF.Children.Add(sP)
                sP.Orientation = Orientation.Vertical
                sP.VerticalAlignment = VerticalAlignment.Center

                ' A broken or missing picture file only raises a message box, and the rest of the
                ' panel is still built.
                Dim sPath As String = fGetPPic(uid, glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).id)
                If sPath <> "" Then
                    Try
                        Dim playerImage As New Image
                        With playerImage
                            .Source = New System.Windows.Media.Imaging.BitmapImage(New Uri(sPath))
                            .Margin = New Thickness(2)
                            ' Picture height scales with the window: at 800 units tall, it is
                            ' capped at 800/40*4.5 = 90.
                            .MaxHeight = glSeasonW.ActualHeight / 40 * 4.5
                            sP.Children.Add(playerImage)
                        End With
                    Catch
                        MsgBox("Picture file error: " & sPath)
                    End Try
                End If

                T = New TextBlock
                T.Text = Trim(glUIDDB(uid).cName)
                T.TextAlignment = TextAlignment.Center
                T.FontSize = GetFontSize(14, False)
                T.Foreground = New System.Windows.Media.SolidColorBrush(font_Color)
                sP.Children.Add(T)

                T = New TextBlock
                T.Text = Trim(glUIDDB(uid).sName)
                T.TextAlignment = TextAlignment.Center
                T.FontSize = GetFontSize(14, False)
                T.Foreground = New System.Windows.Media.SolidColorBrush(font_Color)
                sP.Children.Add(T)

                T = New TextBlock
                ' The pitcher's record text stays empty when there is no season record, leaving a
                ' blank line.
                T.Text = pUpTB
                T.TextAlignment = TextAlignment.Center
                T.FontSize = GetFontSize(14, False)
                T.Foreground = New System.Windows.Media.SolidColorBrush(font_Color)
                sP.Children.Add(T)

                Dim logo As String = fGetTeamLogo(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).id, "")

                If logo <> "" Then
                    '13) Team_Logo
                    Try
                        team_Image = New Image
                        With team_Image
                            ' Logos are loaded from the logos folder under glUserPath. At 800
                            ' units tall, they are capped at 50 units.
                            .Source = New System.Windows.Media.Imaging.BitmapImage(New Uri(glUserPath & "pictures\logos\" & logo))

                            .Margin = New Thickness(2)
                            .MaxHeight = glSeasonW.ActualHeight / 40 * 2.5
                            sP.Children.Add(team_Image)
                        End With
                    Catch
                        MsgBox("Picture file error: " & glUserPath & "pictures\logos\" & logo)
                    End Try
                End If

            End If

            ' The batter panel mirrors the pitcher panel in outer column 2, with the steals line
            ' in place of the win-loss record.
            If fGetBatterUID() > 0 Then
                Dim sP As New StackPanel
                sP.VerticalAlignment = VerticalAlignment.Center
                Grid.SetColumn(sP, 2)
                GF.Children.Add(sP)
                sP.Orientation = Orientation.Vertical

                uid = fGetBatterUID()
                Dim sPath As String = fGetPPic(uid, glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id)
                If sPath <> "" Then
                    Try
                        Dim playerImage As New Image
                        With playerImage
                            .Source = New System.Windows.Media.Imaging.BitmapImage(New Uri(sPath))
                            .Margin = New Thickness(2)
                            .MaxHeight = glSeasonW.ActualHeight / 40 * 4.5
                            sP.Children.Add(playerImage)
                        End With
                    Catch
                        MsgBox("Picture file error: " & sPath)
                    End Try
                End If

                T = New TextBlock
                T.Text = Trim(glUIDDB(uid).cName)
                T.TextAlignment = TextAlignment.Center
                T.FontSize = GetFontSize(14, False)
                T.Foreground = New System.Windows.Media.SolidColorBrush(font_Color)
                sP.Children.Add(T)

                T = New TextBlock
                T.Text = Trim(glUIDDB(uid).sName)
                T.TextAlignment = TextAlignment.Center
                T.FontSize = GetFontSize(14, False)
                T.Foreground = New System.Windows.Media.SolidColorBrush(font_Color)
                sP.Children.Add(T)

                T = New TextBlock
                ' bUpTB is always filled when a batter UID exists, since the steals text is built
                ' whether or not a season record is found.
                T.Text = "SB: " & bUpTB
                T.TextAlignment = TextAlignment.Center
                T.FontSize = GetFontSize(14, False)
                T.Foreground = New System.Windows.Media.SolidColorBrush(font_Color)
                sP.Children.Add(T)

                Dim logo As String = fGetTeamLogo(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id, "")

                If logo <> "" Then
                    '13) Team_Logo
                    Try
                        team_Image = New Image
                        With team_Image
                            .Source = New System.Windows.Media.Imaging.BitmapImage(New Uri(glUserPath & "pictures\logos\" & logo))

                            .Margin = New Thickness(2)
                            .MaxHeight = glSeasonW.ActualHeight / 40 * 2.5
                            sP.Children.Add(team_Image)
                        End With
                    Catch
                        MsgBox("Picture file error: " & glUserPath & "pictures\logos\" & logo)
                    End Try
                End If
            End If

        End With
    End Sub

End Module
