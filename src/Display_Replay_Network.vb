' Builds and handles the replay-network panel, a two-column grid with one bordered tile per
' concurrent game showing teams, scores, inning or final or delay status, base runners and outs. A
' left click on a live tile switches the active game behind a cover image that fades in and out,
' and a left click on a finished tile opens its boxscore. A right click on any other tile toggles
' its pause. The fades share mTimer and mAllOver: a tick handler changes imgGS opacity until it
' reaches its limit and then sets mAllOver, while the caller pumps DoEvents until then.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Module Display_Replay_Network

    ''' <summary>
    ''' Completion flag for the current fade, cleared when a fade starts and set by RTS_Tick or
    ''' RTS_TickIN when the opacity limit is reached.
    ''' </summary>
    Private mAllOver As Boolean
    ''' <summary>
    ''' Replaced with a new Send-priority timer at the start of each fade, so handlers attached to
    ''' an earlier timer do not fire on the new one.
    ''' </summary>
    Private mTimer As New System.Windows.Threading.DispatcherTimer(Windows.Threading.DispatcherPriority.Send)

    ''' <summary>
    ''' Rebuilds the whole panel from scratch on every call, so it can be called again after any
    ''' state change, and does nothing unless a replay session is in progress.
    ''' </summary>
    Public Sub DisplayReplayNetwork()
        If glRTS.InProgress = False Then Return
        Dim row As Integer
        Dim column As Integer
        With glSeasonW.g_ReplayNetwork
            .Background = New SolidColorBrush(Colors.Black)
            .VerticalAlignment = VerticalAlignment.Top
            ' Opacity set on the brush dims only the panel background, not the tiles added as
            ' children.
            .Background.Opacity = 0.75
            .Children.Clear()
            .Margin = New Windows.Thickness(4)
            .ColumnDefinitions.Clear()
            .RowDefinitions.Clear()
            Panel.SetZIndex(glSeasonW.g_ReplayNetwork, 2)
            .ColumnDefinitions.Add(New ColumnDefinition())
            .ColumnDefinitions.Add(New ColumnDefinition())
            ' Two tiles per row, rounded up: 5 games give Ceiling(2.5) = 3 rows.
            Dim noRows As Integer = CInt(Math.Ceiling(glRTS.NoGames / 2))
            For i As Integer = 1 To noRows
                .RowDefinitions.Add(New RowDefinition())
            Next
        End With
        row = 0
        ' Column starts at -1 so the first increment gives 0, which fills rows left then right:
        ' game 0 goes to (0,0), game 1 to (0,1) and game 2 to (1,0).
        column = -1
        For i As Integer = 0 To glRTS.NoGames - 1
            Dim bdr As New Border
            bdr.Margin = New Thickness(3)
            ' Any exception while building the tooltip is swallowed, and the tile is still added
            ' without one.
            Try
                If glUserOptions.ToolTips Then
                    bdr.ToolTip = GetToolTip("Left-Click", "to switch to game / view completed game's boxscore.",
                                             "Right-Click", "to toggle game pause on/off")
                End If
            Catch
            End Try
            column += 1
            If column = 2 Then
                column = 0
                row += 1
            End If
            Grid.SetRow(bdr, row)
            Grid.SetColumn(bdr, column)
            glSeasonW.g_ReplayNetwork.Children.Add(bdr)
            bdr.BorderThickness = New Windows.Thickness(2)
            bdr.CornerRadius = New Windows.CornerRadius(2)
            ' Yellow for the game being shown takes priority over red for paused, so the current
            ' game never shows as paused.
            If glRTS.ThisGame = i Then
                bdr.BorderBrush = Brushes.Yellow
            ElseIf glRTS.Paused(i) Then
                bdr.BorderBrush = Brushes.Red
            Else
                bdr.BorderBrush = Brushes.White
            End If
            bdr.Background = New SolidColorBrush(Colors.Transparent)
            Dim grd As New Grid
            grd.Margin = New Thickness(2)
            For j As Integer = 0 To 2
                Dim rd As New RowDefinition
                ' Row height follows the window height: at 700 pixels each of the three rows is 20
                ' pixels.
                rd.Height = New GridLength(glSeasonW.ActualHeight / 35)
                grd.RowDefinitions.Add(rd)
            Next
            For j As Integer = 0 To 2
                Dim cd = New ColumnDefinition
                ' Only the middle score column is narrowed to a quarter star, and the name and
                ' icon columns keep the default single star.
                Select Case j
                    Case 1
                        cd.Width = New GridLength(0.25, GridUnitType.Star)
                End Select
                grd.ColumnDefinitions.Add(cd)
            Next
            Dim foreground As Brush = Brushes.White
            ' The batting team's name is yellow only while the game is live, with Bat selecting
            ' row 0 for Team(0) and row 1 for Team(1).
            If Not glGA(i).Over Then
                If glGame(i).Bat = 0 Then
                    foreground = Brushes.Yellow
                End If
            End If
            AddGridTB(grd, Trim(glTeamsDB(glGA(i).Team(0).id).sName), foreground, 0, 0, "LB", 12)
            foreground = Brushes.White
            If Not glGA(i).Over Then
                If glGame(i).Bat = 1 Then
                    foreground = Brushes.Yellow
                End If
            End If
            AddGridTB(grd, Trim(glTeamsDB(glGA(i).Team(1).id).sName), foreground, 1, 0, "LB", 12)
            AddGridTB(grd, Format(glGA(i).Team(0).Score, ""), Brushes.White, 0, 1, "RB", 12)
            AddGridTB(grd, Format(glGA(i).Team(1).Score, ""), Brushes.White, 1, 1, "RB", 12)
            Dim inn As String = ""
            If glGA(i).Over Then
                inn = "FINAL"
            Else
                inn = "Top " + fGetTH(glGA(i).inn_2020)
                If glGame(i).Bat = 1 Then inn = "Bottom " + fGetTH(glGA(i).inn_2020)
            End If
            ' Delay is read at i + 1 while the other arrays use i, and a negative value replaces
            ' any inning or FINAL text: -3 shows "Delay 3".
            If glRTS.Delay(i + 1) < 0 Then inn = "Delay " + Format(0 - glRTS.Delay(i + 1), "")
            AddGridTB(grd, inn,
                      Brushes.White,
                      2, 0, "LI", 11, 1, 2)
            If glGA(i).Over = False Then
                ' Each character marks one base from first to third: runners on first and third
                ' give "101", which loads 101.png.
                Dim f As String = "000"
                For j As Integer = 1 To 3
                    If glGame(i).Bases(j) > 0 Then Mid(f, j, 1) = "1"
                Next
                AddGridImage(glPath + "pictures\icons\" + f + ".png", grd, 0, 2, 2, 1, False,
                             glSeasonW.ActualHeight / 35)
                ' The outs icon is picked by count, such as out_2.png, and drawn at half the row
                ' height.
                AddGridImage(glPath + "pictures\icons\out_" + Format(glGame(i).Outs, "") + ".png", grd, 2, 2, 1, 1,
                             False,
                             (glSeasonW.ActualHeight / 35) * 0.5)
            End If
            ' Each rebuild creates new borders, so each gets its own handler, and the Tag keeps
            ' the game index as text for RTS_Change to read back with Val.
            AddHandler bdr.MouseDown, AddressOf RTS_Change
            bdr.Child = grd
            bdr.Tag = Format(i, "")
        Next
    End Sub
    ''' <summary>
    ''' Acts only when the panel is unlocked or the shown game is over, and the shown game's Needed
    ''' is 1 or 29 or it is over. All these tests use glData.RTSGame, the game on screen, not the
    ''' clicked tile.
    ''' </summary>
    Public Sub RTS_Change(sender As Object, e As System.Windows.Input.MouseEventArgs)
        Dim right As Boolean = (e.RightButton = Input.MouseButtonState.Pressed)
        ' Marks the click handled so it does not bubble to parent elements.
        e.Handled = True
        Dim t As Object = DirectCast(sender, FrameworkElement).Tag
        If (((glData.Lock = False Or glGA(glData.RTSGame).Over)) And (glGame(glData.RTSGame).Needed = 1 Or
                                                                  glGame(glData.RTSGame).Needed = 29 Or
                                                                  glGA(glData.RTSGame).Over)) Then
            If right Then
                ' The game on screen cannot be paused from its own tile.
                If Val(t) <> glData.RTSGame Then
                    glRTS.Paused(Val(t)) = Not glRTS.Paused(Val(t))
                    DisplayReplayNetwork()
                End If
            Else
                If glGA(Val(t)).Over Then
                    glData.RTSBox = True
                    glData.RTSGame = Val(t)
                    ShowStadiumScreenMenu(2)
                Else
                    glSound.RadioSequence = ""
                    ' Lock stays set through the switch, so clicks handled during the DoEvents
                    ' loops fail the guard until it is cleared at the end.
                    glData.Lock = True
                    glRTS.ThisGame = Val(t)

                    glData.RTSGame = Val(t)
                    ' Radio_Finish is cleared only for the radio transition call and restored
                    ' afterwards.
                    Dim fin As Boolean = glUserOptions.Radio_Finish
                    glUserOptions.Radio_Finish = False
                    ' Returning to LastGame uses the back transition, and any other game uses the
                    ' to transition.
                    If glRTS.LastGame = glData.RTSGame Then
                        Radio_RTSBack()
                    Else
                        Radio_RTSTo()
                    End If
                    glUserOptions.Radio_Finish = fin
                    ' Fades the cover image in, redraws the field, park and panel hidden behind
                    ' it, then fades it out.
                    AnimateRTS(True)
                    Delay(1)
                    glSeasonW.stk_batoptions.Visibility = Visibility.Visible
                    glSeasonW.stk_pitchoptions.Visibility = Visibility.Visible
                    glSeasonW.grd_dice.Visibility = Visibility.Visible
                    glSeasonW.cnvField.Visibility = Visibility.Visible
                    glSeasonW.bdr_final.Visibility = Visibility.Collapsed
                    ClearFieldChildren()
                    DisplayNewAB()
                    DisplayBallpark()
                    SetParkDisplay()
                    ' Redrawn so the yellow border moves to the newly chosen game.
                    DisplayReplayNetwork()
                    SetAutoAIOptions()
                    AnimateRTS(False)
                    ' When DelayPark is positive, the stadium and its menu are hidden for that
                    ' delay before the stadium is shown again.
                    If glUserOptions.DelayPark > 0 Then
                        glSeasonW.dp_mnustadium.Visibility = Visibility.Collapsed
                        glSeasonW.g_Stadium.Visibility = Visibility.Hidden
                        glSeasonW.g_Stadium.Refresh()
                        Delay(glUserOptions.DelayPark)
                        glSeasonW.g_Stadium.Visibility = Visibility.Visible
                    End If
                    glSeasonW.imgGS.Opacity = 0
                    glSeasonW.imgGS.Visibility = Visibility.Collapsed
                    glData.Lock = False
                    glSeasonW.dp_mnustadium.Visibility = Visibility.Visible
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Chooses the park picture in order: the user's entrance file for the park, then the park
    ''' picture, then an era image picked by the home team's year. GamePark in the schedule, when
    ''' positive, overrides the home team's park, and a 1965 team falls back to RN_1960-1979.jpg.
    ''' </summary>
    Public Sub SetParkEntrance()
        Dim file As String = ""
        Dim parkID As Integer = glTeamsDB(glGA(glData.RTSGame).Team(1).id).Park
        If glScheduleDB(glGA(glData.RTSGame).id).GamePark > 0 Then parkID = CInt(glScheduleDB(glGA(glData.RTSGame).id).GamePark)
        If IO.File.Exists(glUserPath + "pictures\parks\entrances\" + glParkDB(parkID).DefaultE) Then
            file = glUserPath + "pictures\parks\entrances\" + glParkDB(parkID).DefaultE
        Else
            file = fGetBallParkPic(glParkDB(parkID), 2)
            If file = glPath + "pictures\Default_Park2.jpg" Then
                file = glPath + "pictures\ReplayNetwork\RN_"
                Select Case glTeamsDB(glGA(glData.RTSGame).Team(1).id).Year
                    Case Is < 1960
                        file += "1900-1959.jpg"
                    Case 1960 To 1979
                        file += "1960-1979.jpg"
                    Case Else
                        file += "1980-2020.jpg"
                End Select
            End If
        End If
        ' A bad path or unreadable image raises a message box naming the file instead of an
        ' exception.
        Try
            Dim uriSource As New Uri(file)
            glSeasonW.imgGS.Source = New BitmapImage(uriSource)
            glSeasonW.imgGS.Opacity = 1
            LoadBackground(file, glSeasonW.dp_main)
        Catch
            MsgBox("Picture file error: " + file)
        End Try
    End Sub
    ''' <summary>
    ''' With bOut true, loads the park image fully transparent and fades it in at 0.1 per 50 ms
    ''' tick, about half a second. With false, fades the current image out. Either way it blocks
    ''' until mAllOver is set.
    ''' </summary>
    Public Sub AnimateRTS(ByVal bOut As Boolean)
        mAllOver = False
        mTimer = New Windows.Threading.DispatcherTimer(Windows.Threading.DispatcherPriority.Send)
        If bOut Then
            Dim file As String = ""
            ' Uses the same park choice as SetParkEntrance but without the user entrance folder.
            If glScheduleDB(glGA(glData.RTSGame).id).GamePark > 0 Then
                file = fGetBallParkPic(glParkDB(glScheduleDB(glGA(glData.RTSGame).id).GamePark), 2)
            Else
                file = fGetBallParkPic(glParkDB(glTeamsDB(glGA(glData.RTSGame).Team(1).id).Park), 2)
            End If

            If file = glPath + "pictures\Default_Park2.jpg" Then
                file = glPath + "pictures\ReplayNetwork\RN_"
                Select Case glTeamsDB(glGA(glData.RTSGame).Team(1).id).Year
                    Case Is < 1960
                        file += "1900-1959.jpg"
                    Case 1960 To 1979
                        file += "1960-1979.jpg"
                    Case Else
                        file += "1980-2020.jpg"
                End Select
            End If
            Dim uriSource As New Uri(file)
            glSeasonW.imgGS.Source = New BitmapImage(uriSource)
            glSeasonW.imgGS.Opacity = 0
            glSeasonW.imgGS.Visibility = Visibility.Visible
            ' Z-index 999 places the cover above the replay panel, which sits at 2.
            Panel.SetZIndex(glSeasonW.imgGS, 999)
            AddHandler mTimer.Tick, AddressOf RTS_Tick
        Else
            AddHandler mTimer.Tick, AddressOf RTS_TickIN
        End If
        mTimer.Interval = TimeSpan.FromMilliseconds(50)
        mTimer.Start()
        ' Keeps the UI responsive while waiting, because the timer ticks are dispatched through
        ' DoEvents.
        Do
            DoEvents()
        Loop Until mAllOver = True
    End Sub
    ''' <summary>
    ''' Raises opacity by 0.1 per tick and stops the timer once it reaches 1.
    ''' </summary>
    Public Sub RTS_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Dim ts As Integer = 0
        Dim f As Boolean = False
        With glSeasonW
            .imgGS.Opacity += 0.1
            If .imgGS.Opacity >= 1 Then
                mTimer.Stop()
                mAllOver = True
            End If
        End With
    End Sub
    ''' <summary>
    ''' Lowers opacity by 0.1 per tick, and at 0 stops the timer, signals completion and collapses
    ''' the image so it no longer covers the screen.
    ''' </summary>
    Public Sub RTS_TickIN(ByVal sender As Object, ByVal e As EventArgs)
        Dim ts As Integer = 0
        Dim f As Boolean = False
        With glSeasonW
            .imgGS.Opacity -= 0.1
            If .imgGS.Opacity <= 0 Then
                mTimer.Stop()
                mAllOver = True
                .imgGS.Visibility = Visibility.Collapsed
            End If
        End With
    End Sub
    ''' <summary>
    ''' Unless ClickEntrance is set, waits Delay(2) before fading out. Then it fades at 100 ms
    ''' ticks, about one second, and blocks until done.
    ''' </summary>
    Public Sub FadeOutEntrance()
        mAllOver = False
        If glUserOptions.ClickEntrance = False Then
            Delay(2)
        End If
        mTimer = New Windows.Threading.DispatcherTimer(Windows.Threading.DispatcherPriority.Send)
        AddHandler mTimer.Tick, AddressOf RTS_TickIN
        mTimer.Interval = TimeSpan.FromMilliseconds(100)
        mTimer.Start()
        Do
            DoEvents()
        Loop Until mAllOver = True
    End Sub

End Module
