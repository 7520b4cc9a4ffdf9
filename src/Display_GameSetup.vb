Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

''' <summary>
''' The game setup screen (season menu 7, dp_menu7): both teams' starting pitchers and lineups for
''' the next scheduled game, or for each manual game of a simulcast, before it is played. The
''' choices are made in glGame(glData.RTSGame).Starters, which SetUpGameRLU turns into the game.
''' Saved lineups are the team's SavedLU file, shared with the team lineup screen.
''' </summary>
Module Display_GameSetup

    ''' <summary>Side being set up: 0 visitors, 1 home.</summary>
    Private mTeam As Integer = 0
    ''' <summary>The list shows the pitchers (True) or the batters (False).</summary>
    Private mShowPitchers As Boolean = False
    ''' <summary>BatRoster index picked in the list to go into the lineup; 0 none.</summary>
    Private mBatSel As Integer = 0
    ''' <summary>Position code waiting to be placed; 0 none.</summary>
    Private mPosSel As Integer = 0
    ''' <summary>Batting slot marked for a swap; 0 none.</summary>
    Private mPosSwitch As Integer = 0
    ''' <summary>Saved lineup shown (index into mLoadedLU); -1 none.</summary>
    Private mThisLU As Integer = -1
    Private mNewName As String = ""
    ''' <summary>Lineup header: 0 the buttons, 1 choosing a lineup to load, 2 naming a new one.</summary>
    Private mLUState As Integer = 0
    Private mLoadedLU As New System.Collections.ObjectModel.Collection(Of c_LineupsDB)

    Private Const POSTEXT As String = "   P C1B2B3BSSLFCFRFDH"

#Region "Entry and icons"

    ''' <summary>
    ''' Season menu 7. Shows the setup of the game loaded for it (by PlayNext or StartRTS). Coming
    ''' from the menu it first loads the next scheduled game: a game saved in progress is loaded to
    ''' be resumed, any other is set up afresh by PlayNext, which comes back here.
    ''' </summary>
    Public Sub InitializeGameSetup()
        If glRTS.InProgress Then
            ' Slot i of a simulcast holds glRTS.Games(i + 1). None is loaded after Save/Exit, and the
            ' team lineup and box score screens leave a placeholder or a finished game in slot 0.
            If glGA.Count <= glData.RTSGame OrElse glGA(glData.RTSGame).id <> glRTS.Games(glData.RTSGame + 1) OrElse glScheduleDB(glGA(glData.RTSGame).id).Archived Then
                ShowSetupIcons(False)
                ClearSetupPanels()
                MsgBox("A game simulcast is under way: resume it from the schedule.")
                Exit Sub
            End If
        ElseIf Not fGameLoaded() Then
            If glMiscDB.NextGame > glScheduleDB.Count - 1 Then
                ShowSetupIcons(False)
                ClearSetupPanels()
                MsgBox("All the scheduled games have been played.")
                Exit Sub
            End If
            If iSSaveGame() Then
                glGA.Clear()
                glGA.Add(New c_GA)
                glGame.Clear()
                glGame.Add(New c_Game)
                glData.RTSGame = 0
                LoadGame(glMiscDB.NextGame, 0)
            Else
                PlayNext()
                Exit Sub
            End If
        End If
        ResetSetup(0, False)
        ShowGameSetup()
    End Sub

    ''' <summary>Shows side t's batters or pitchers with nothing picked.</summary>
    Private Sub ResetSetup(t As Integer, bPitchers As Boolean)
        mTeam = t
        mShowPitchers = bPitchers
        mBatSel = 0
        mPosSel = 0
        mPosSwitch = 0
        mLUState = 0
        mThisLU = -1
    End Sub

    ''' <summary>
    ''' True when glData.RTSGame holds the next scheduled game. An internet client holds the game
    ''' the server sent, whatever its own season's next game is.
    ''' </summary>
    Private Function fGameLoaded() As Boolean
        If glGA.Count <= glData.RTSGame Or glGame.Count <= glData.RTSGame Then Return False
        If glGame(glData.RTSGame).Starters Is Nothing Then Return False
        If glInternet.Connected And glInternet.AmIClient Then Return True
        Return glGA(glData.RTSGame).id = glMiscDB.NextGame
    End Function

    ''' <summary>True for a game already set up and saved (one being resumed).</summary>
    Private Function fGameUnderWay() As Boolean
        Return glGA(glData.RTSGame).Team(0).BatStats.Count > 1
    End Function

    Private Sub ShowGameSetup()
        If Not fGameUnderWay() Then
            For t As Integer = 0 To 1
                FillPitcherSlot(t)
            Next
        End If
        ShowSetupTitle()
        ShowSetupIcons(True)

        ' Card sizes follow the window, as on the team lineup screen.
        With glSeasonW
            .bdr_BallparkCardS.Height = .ActualHeight / 3
            .bdr_BallparkCardS.Width = .bdr_BallparkCardS.Height * 0.72
            .bdr_BatCardS.Height = .bdr_BallparkCardS.Height
            .bdr_BatCardS.Width = .bdr_BallparkCardS.Width
            .bdr_PitchCardS.Height = .bdr_BallparkCardS.Height
            .bdr_PitchCardS.Width = .bdr_BallparkCardS.Width
            .bdr_BatCardS.Visibility = Visibility.Hidden
            .bdr_PitchCardS.Visibility = Visibility.Hidden
            If glGame(glData.RTSGame).Park.D26 = True And f2D6(glGame(glData.RTSGame).Park) = True And glUserOptions.LandStadium = True Then
                .bdr_BallparkCardS2D6.Width = .bdr_BatCardS.Height * 1.2
                .bdr_BallparkCardS2D6.Height = .bdr_BatCardS.Width
                .bdr_BallparkCardS.Visibility = Visibility.Collapsed
                .bdr_BallparkCardS2D6.Visibility = Visibility.Visible
            Else
                .bdr_BallparkCardS2D6.Visibility = Visibility.Collapsed
                .bdr_BallparkCardS.Visibility = Visibility.Visible
            End If
            .cnv_FieldSetup.Width = .bdr_BallparkCardS.Height
            .cnv_FieldSetup.Height = .cnv_FieldSetup.Width
            .cnv_FieldSetup.Margin = New Thickness(3, 2, 2, 2)
        End With
        LoadBackground(glPath & "pictures\field.png", glSeasonW.cnv_FieldSetup)
        DisplayBallpark(0, 1)

        If fGameUnderWay() Then
            ClearSetupPanels()
            AddGridTB(glSeasonW.g_setup_body, "This game is in progress (" & Trim(glScheduleDB(glGA(glData.RTSGame).id).HRString) & "). Play Ball to resume it.", Brushes.Black, 0, 0, "L6", 12)
        Else
            ShowDataButtons()
            ShowSetupList()
            ShowSetupLineup()
        End If
        glSeasonW.dp_menu7.Visibility = Visibility.Visible
    End Sub

    ''' <summary>
    ''' The icons over the setup: with a game loaded (bGame) Play Ball, and Starting Pitchers for a
    ''' game not yet under way; always Exit (CancelGameSetup), the way back to the schedule, since
    ''' the season's tabs are hidden here.
    ''' </summary>
    Private Sub ShowSetupIcons(bGame As Boolean)
        Dim h As Integer = glSeasonW.ActualHeight / 20
        With glSeasonW.stk_gamesetupmenu
            .Children.Clear()
            If bGame Then AddIcon("playball", glSeasonW.stk_gamesetupmenu, h, True, 4)
            If bGame AndAlso Not fGameUnderWay() Then AddIcon("pitchers", glSeasonW.stk_gamesetupmenu, h, True, 11)
            AddIcon("Exit", glSeasonW.stk_gamesetupmenu, h, True, 3)
            Try
                If glUserOptions.ToolTips Then
                    If bGame Then CType(.Children(0), FrameworkElement).ToolTip = GetToolTip("Play Ball!", "Start the game.")
                    CType(.Children(.Children.Count - 1), FrameworkElement).ToolTip = GetToolTip("Cancel", "Leave the game setup.")
                    If .Children.Count = 3 Then CType(.Children(1), FrameworkElement).ToolTip = GetToolTip("Starting Pitchers", "Let the computer choose the starting pitchers and lineups.")
                End If
            Catch
            End Try
        End With
    End Sub

    ''' <summary>Empties the side tabs, the list, the lineup, the pitcher and the field.</summary>
    Private Sub ClearSetupPanels()
        glSeasonW.stk_data_buttons.Children.Clear()
        glSeasonW.g_setup_Header.Children.Clear()
        With glSeasonW.g_setup_body
            .Children.Clear()
            .RowDefinitions.Clear()
            .ColumnDefinitions.Clear()
        End With
        glSeasonW.g_lineup_Header.Children.Clear()
        glSeasonW.g_SetupLineup.Children.Clear()
        glSeasonW.g_SetupPitcher.Children.Clear()
        glSeasonW.cnv_FieldSetup.Children.Clear()
    End Sub

    ''' <summary>The two teams, their records, the park and the date.</summary>
    Private Sub ShowSetupTitle()
        Dim iT(1) As Integer
        iT(0) = glGA(glData.RTSGame).Team(0).id
        iT(1) = glGA(glData.RTSGame).Team(1).id
        With glSeasonW
            .bdr_Title.Background = New SolidColorBrush(Colors.White) With {.Opacity = 0.8}
            .bdr_Title.Margin = New Thickness(fGetMargin(10))
            SetTitleText(.tb_Name1, fGetNameT(iT(0)), 16, True)
            SetTitleText(.tb_Name2, fGetNameT(iT(1)), 16, True)
            SetTitleText(.tb_Record1, Format(glStandingsDB(iT(0)).W, "") & "-" & Format(glStandingsDB(iT(0)).l, ""), 12, False)
            SetTitleText(.tb_Record2, Format(glStandingsDB(iT(1)).W, "") & "-" & Format(glStandingsDB(iT(1)).l, ""), 12, False)
            SetTitleText(.tb_PlayedAt, "at", 14, True)
            SetTitleText(.tb_Park, Trim(glGame(glData.RTSGame).Park.PName(0)) & " " & Trim(glGame(glData.RTSGame).Park.City), 12, False)
            With glScheduleDB(glGA(glData.RTSGame).id)
                SetTitleText(glSeasonW.tb_Date, fGetDateG(.Day, .Month, .Year), 12, False)
            End With
            SetLogo(.img_Logo1, iT(0))
            SetLogo(.img_Logo2, iT(1))
        End With
    End Sub

    Private Sub SetTitleText(tb As TextBlock, sText As String, iSize As Integer, bBold As Boolean)
        tb.Text = sText
        tb.FontSize = GetFontSize(iSize, False)
        tb.TextAlignment = TextAlignment.Center
        tb.Foreground = Brushes.Black
        If bBold Then tb.FontWeight = FontWeights.Bold
    End Sub

    Private Sub SetLogo(img As Image, iTeam As Integer)
        img.Source = Nothing
        Dim s As String = fGetTeamLogo(iTeam, "")
        If s = "" Then Exit Sub
        Try
            img.Source = New BitmapImage(New Uri(glUserPath & "pictures\logos\" & s))
            img.Height = glSeasonW.ActualHeight / 12
            img.Margin = New Thickness(fGetMargin(10))
        Catch
            MsgBox("Picture file error: " & glUserPath & "pictures\logos\" & s)
        End Try
    End Sub

    ''' <summary>
    ''' Icon: play the game as set up. A game under way (or simulcast) is resumed, a game being
    ''' scored on the score screen (Game_Score). Otherwise both lineups must be complete; the game
    ''' is then built from them (SetUpGameRLU), readied for its first pitch and saved, and goes to
    ''' the pre-game screen, or, in a simulcast, on to the next game to set up.
    ''' </summary>
    Public Sub PlayBall()
        If fGameUnderWay() Then
            glSeasonW.dp_menu7.Visibility = Visibility.Collapsed
            If glGA(glData.RTSGame).Scored = 1 Then
                ShowScoreGame()
            ElseIf glRTS.InProgress Then
                ResumeRTS()
            Else
                PlayNext(True)
            End If
            Exit Sub
        End If
        For t As Integer = 0 To 1
            Dim sErr As String = fSetupError(t)
            If sErr <> "" Then
                MsgBox(fGetNameT(glGA(glData.RTSGame).Team(t).id) & ": " & sErr)
                mTeam = t
                ShowDataButtons()
                ShowSetupList()
                ShowSetupLineup()
                Exit Sub
            End If
        Next

        ' An internet game starts once both sides' lineups are in (ReceiveInternetLineup calls back).
        ' The server then builds the game and sends it to the client (SendInternetGame, DownloadFile).
        If glInternet.Connected Then
            SendInternetLineup()
            If glInternet.StartingLU = "" Or glInternet.AmIClient Then Exit Sub
        End If
        Mouse.OverrideCursor = Cursors.Wait
        SetUpGameRLU()
        SetAutoAIOptions()
        CheckDefaultFielding()
        ' As in fQuickSetUp: Auto only around SetNextPitch, so nothing is drawn yet.
        glGame(glData.RTSGame).Auto = True
        SetNextPitch()
        glGame(glData.RTSGame).Auto = False
        SaveGame(glGA(glData.RTSGame).id, glData.RTSGame)
        glSeasonW.dp_menu7.Visibility = Visibility.Collapsed
        If glRTS.InProgress Then
            StartRTS()
        Else
            PlayNext(True, False, True)
        End If
        Mouse.OverrideCursor = Nothing
    End Sub

    ''' <summary>
    ''' What keeps team t's setup from being played, or "": a starting pitcher, nine batters each at
    ''' one position, every position 2 to 9 taken, and the DH batting or the pitcher batting as the
    ''' game's DH rule says. For a game without the DH the pitcher's slot gets the starter.
    ''' </summary>
    Private Function fSetupError(t As Integer) As String
        With glGame(glData.RTSGame).Starters
            If .Pitcher(t) = 0 Then Return "choose a starting pitcher."
            Dim bUsed(10) As Boolean
            Dim iPSlot As Integer = 0
            For i As Integer = 1 To 9
                ' The pitcher's slot (P) takes the starter, so it needs no batter of its own.
                If (.Lineup(i, t) <= 0 And .Field(i, t) <> 1) Or .Field(i, t) < 1 Or .Field(i, t) > 10 Then Return "batting slot " & Format(i, "") & " needs a player and a position."
                If bUsed(.Field(i, t)) Then Return fGetFieldPosShort(.Field(i, t), True) & " is given twice."
                bUsed(.Field(i, t)) = True
                If .Field(i, t) = 1 Then iPSlot = i
                For j As Integer = 1 To i - 1
                    If .Lineup(j, t) > 0 And .Lineup(j, t) = .Lineup(i, t) Then Return "a player bats twice."
                Next
            Next
            For p As Integer = 2 To 9
                If Not bUsed(p) Then Return "no one plays " & fGetFieldPosShort(p, True) & "."
            Next
            If glGA(glData.RTSGame).Team(t).DH = 1 Then
                If Not bUsed(10) Then Return "the DH is missing."
                If bUsed(1) Then Return "the pitcher does not bat in a DH game."
            Else
                If bUsed(10) Then Return "there is no DH in this game."
                If iPSlot = 0 Then Return "the pitcher needs a batting slot (P)."
                Dim iP As Integer = fPitcherBatIndex(t)
                If iP = 0 Then Return "the starting pitcher is not on the batting roster."
                .PitcherSlot(t) = iPSlot
                .Lineup(iPSlot, t) = iP
            End If
        End With
        Return ""
    End Function

    ''' <summary>
    ''' Without the DH the computer's lineups leave one slot open for the pitcher (SetAILineups'
    ''' SPS); when no slot is marked P and exactly one is empty, that one becomes the pitcher's.
    ''' </summary>
    Private Sub FillPitcherSlot(t As Integer)
        If glGA(glData.RTSGame).Team(t).DH = 1 Then Exit Sub
        Dim iEmpty As Integer = 0, nEmpty As Integer = 0
        With glGame(glData.RTSGame).Starters
            For i As Integer = 1 To 9
                If .Field(i, t) = 1 Then Exit Sub
                If .Lineup(i, t) <= 0 And .Field(i, t) = 0 Then
                    iEmpty = i
                    nEmpty += 1
                End If
            Next
            If nEmpty <> 1 Then Exit Sub
            .Field(iEmpty, t) = 1
            .Lineup(iEmpty, t) = fPitcherBatIndex(t)
        End With
    End Sub

    ''' <summary>The starting pitcher's entry in the team's batting roster, or 0.</summary>
    Private Function fPitcherBatIndex(t As Integer) As Integer
        Dim iP As Integer = glGame(glData.RTSGame).Starters.Pitcher(t)
        If iP = 0 Then Return 0
        With glGame(glData.RTSGame).glTeam(t)
            For i As Integer = 1 To .BatRoster.Count - 1
                If .BatRoster(i).UIDS = .PitchRoster(iP).UIDS Then Return i
            Next
        End With
        Return 0
    End Function

    ''' <summary>
    ''' Icon: the computer chooses both starting pitchers again, and the lineups to face them.
    ''' </summary>
    Public Sub SetPitchers()
        If fGameUnderWay() Then Exit Sub
        Mouse.OverrideCursor = Cursors.Wait
        SetStartingPitchers()
        SetStartingLineups()
        mBatSel = 0
        mPosSel = 0
        mPosSwitch = 0
        ShowGameSetup()
        Mouse.OverrideCursor = Nothing
    End Sub

    ''' <summary>
    ''' Icon: leaves the setup for the schedule without playing. In a simulcast the games already
    ''' set up are dropped with it; a game in progress keeps its save, and the simulcast is kept
    ''' (Resume Game Simulcast) while any of its games is in progress.
    ''' </summary>
    Public Sub CancelGameSetup()
        If glRTS.InProgress Then
            For glData.RTSGame = 0 To glGA.Count - 1
                If Not glScheduleDB(glGA(glData.RTSGame).id).inProgress Then KillGame()
            Next
            Dim bKeep As Boolean = False
            For x As Integer = 1 To glRTS.NoGames
                If glScheduleDB(glRTS.Games(x)).inProgress Then bKeep = True
            Next
            If Not bKeep Then glRTS = New c_RTSDB
            AddAPButtons()
        End If
        glGA.Clear()
        glGame.Clear()
        glData.RTSGame = 0
        glSeasonW.dp_menu7.Visibility = Visibility.Collapsed
        ShowMainMenu(1)
    End Sub

#End Region

#Region "Batter and pitcher lists"

    ''' <summary>
    ''' Tabs over the list: each side's batters (Note GSB, BatterButton_Click) and pitchers (Note
    ''' GSP, PitcherButton_Click). The tag is the side.
    ''' </summary>
    Private Sub ShowDataButtons()
        With glSeasonW.stk_data_buttons
            .Children.Clear()
            .Margin = New Thickness(fGetMargin(5))
            For t As Integer = 0 To 1
                For k As Integer = 0 To 1
                    Dim bOn As Boolean = (t = mTeam And (k = 1) = mShowPitchers)
                    Dim cB As Brush = Brushes.White
                    Dim cT As Brush = New SolidColorBrush(glColours.Background)
                    If bOn Then
                        cB = New SolidColorBrush(glColours.Background)
                        cT = Brushes.White
                    End If
                    Dim sText As String = fGetNameTShort(glGA(glData.RTSGame).Team(t).id)
                    If k = 0 Then
                        .Children.Add(MenuBorder("T" & Format(t, ""), sText & " Batters", New SolidColorBrush(glColours.Background), cT, cB, "GSB"))
                    Else
                        .Children.Add(MenuBorder("T" & Format(t, ""), sText & " Pitchers", New SolidColorBrush(glColours.Background), cT, cB, "GSP"))
                    End If
                Next
            Next
        End With
    End Sub

    Private Sub SetSetupColumns(g As Grid, sWidths As String)
        g.ColumnDefinitions.Clear()
        For Each s As String In Split(sWidths, "*")
            g.ColumnDefinitions.Add(New ColumnDefinition With {.Width = New GridLength(glSeasonW.ActualWidth / Val(s))})
        Next
    End Sub

    ''' <summary>
    ''' The side's batters (with actual season stats and defence at each position; those in the
    ''' lineup in gray) or pitchers (with rest: "Rest" for a starter due too soon, "Tired" for one
    ''' still tired), each with a button to take him.
    ''' </summary>
    Private Sub ShowSetupList()
        Dim iH As Single = glSeasonW.ActualHeight / 40
        Dim gH As Grid = glSeasonW.g_setup_Header
        Dim g As Grid = glSeasonW.g_setup_body
        gH.Children.Clear()
        gH.RowDefinitions.Clear()
        gH.RowDefinitions.Add(New RowDefinition With {.Height = New GridLength(iH)})
        g.Children.Clear()
        g.RowDefinitions.Clear()
        g.Background = New SolidColorBrush(Colors.White) With {.Opacity = 0.6}
        gH.Background = New SolidColorBrush(glColours.Background)
        glSeasonW.sv_setup_data.Height = iH * 14

        Dim sHdr() As String
        Dim sW As String
        If mShowPitchers Then
            sHdr = Split("*PITCHER*T*S*R*GS*IP*ERA*Status", "*")
            sW = "24*8*40*40*40*35*35*30*20"
        Else
            sHdr = Split("*BATTER*B*SPD*AVG*HR*SB*C*1B*2B*3B*SS*LF*CF*RF", "*")
            sW = "24*8*40*40*30*40*40*40*40*40*40*40*40*40*40"
        End If
        SetSetupColumns(gH, sW)
        SetSetupColumns(g, sW)
        For i As Integer = 1 To UBound(sHdr)
            AddGridTB(gH, sHdr(i), Brushes.White, 0, i, If(i = 1, "LB", "CB"), 11)
        Next

        Dim iRow As Integer = -1
        With glGame(glData.RTSGame).glTeam(mTeam)
            If mShowPitchers Then
                Dim iGameNo As Integer = glGame(glData.RTSGame).Team(mTeam).TeamGameNo
                For i As Integer = 1 To .PitchRoster.Count - 1
                    Dim p As c_PitchersG = .PitchRoster(i)
                    iRow += 1
                    AddSetupRow(g, iRow, iH)
                    Dim bStart As Boolean = (glGame(glData.RTSGame).Starters.Pitcher(mTeam) = i)
                    g.Children.Add(AddButton("Start", "R" & Format(i, ""), 7, iRow, 0, True, bStart, True))
                    Dim b As Brush = Brushes.Black
                    AddGridTB(g, Trim(p.cName) & " " & Trim(p.sName), b, iRow, 1, If(bStart, "LB", "L"), 11)
                    AddGridTB(g, Mid("RL", Math.Max(1, Math.Min(2, p.Throws)), 1), b, iRow, 2, "C", 11)
                    AddGridTB(g, Format(p.Start, ""), b, iRow, 3, "C", 11)
                    AddGridTB(g, Format(p.Relief, ""), b, iRow, 4, "C", 11)
                    With glPitchersDB(p.id)
                        AddGridTB(g, Format(.Stats.Real_T(4), ""), b, iRow, 5, "C", 11)
                        AddGridTB(g, Format(Int(.Stats.Real_T(8) / 3), ""), b, iRow, 6, "C", 11)
                        AddGridTB(g, Format(fGetERAT(.Stats), "#0.00"), b, iRow, 7, "C", 11)
                        Dim sStat As String = ""
                        If p.StarterIPAllowed = -1 Then sStat = "Rest"
                        If .Profile.FAT_Starter IsNot Nothing AndAlso UBound(.Profile.FAT_Starter) >= iGameNo AndAlso .Profile.FAT_Starter(iGameNo) > 0 Then sStat = "Tired"
                        AddGridTB(g, sStat, Brushes.DarkRed, iRow, 8, "C", 11)
                    End With
                Next
            Else
                For i As Integer = 1 To .BatRoster.Count - 1
                    Dim r As c_BattersG = .BatRoster(i)
                    If fIsPitcher(r.ID, False, False) And Not fIsBoth(r.ID) Then Continue For
                    iRow += 1
                    AddSetupRow(g, iRow, iH)
                    Dim bIn As Boolean = (fSlotOf(i) > 0)
                    g.Children.Add(AddButton("+", "R" & Format(i, ""), 8, iRow, 0, Not bIn, mBatSel = i, True))
                    Dim b As Brush = Brushes.Black
                    If bIn Then b = Brushes.Gray
                    AddGridTB(g, Trim(r.cName) & " " & Trim(r.sName), b, iRow, 1, If(mBatSel = i, "LB", "L"), 11)
                    AddGridTB(g, Mid("RLB", Math.Max(1, Math.Min(3, r.Bats)), 1), b, iRow, 2, "C", 11)
                    AddGridTB(g, Format(r.Speed, "") & Trim(r.Steal), b, iRow, 3, "C", 11)
                    With glBattersDB(r.ID).Stats
                        AddGridTB(g, Format(fGetBatAvgT(glBattersDB(r.ID).Stats), "#.000"), b, iRow, 4, "C", 11)
                        AddGridTB(g, Format(.Real_T(7), ""), b, iRow, 5, "C", 11)
                        AddGridTB(g, Format(.Real_T(9), ""), b, iRow, 6, "C", 11)
                    End With
                    For p As Integer = 2 To 9
                        If r.Fielding(p) IsNot Nothing AndAlso r.Fielding(p).Def > 0 Then
                            AddGridTB(g, Format(r.Fielding(p).Def, "") & "-" & Format(r.Fielding(p).FError, ""), b, iRow, p + 5, "C", 11)
                        End If
                    Next
                Next
            End If
        End With
    End Sub

    Private Sub AddSetupRow(g As Grid, iRow As Integer, iH As Single)
        g.RowDefinitions.Add(New RowDefinition With {.Height = New GridLength(iH)})
        If iRow Mod 2 = 1 Then
            Dim bdr As New Border
            bdr.Background = New SolidColorBrush(Colors.Black) With {.Opacity = 0.1}
            Grid.SetRow(bdr, iRow)
            Grid.SetColumnSpan(bdr, g.ColumnDefinitions.Count)
            g.Children.Add(bdr)
        End If
    End Sub

    ''' <summary>
    ''' The pitcher tabs (Tag T0/T1) and each pitcher's Start button (Tag R and his PitchRoster
    ''' index): he becomes the side's starter, and without the DH he bats in the pitcher's slot.
    ''' </summary>
    Public Sub PitcherButton_Click(sender As Object, e As RoutedEventArgs)
        e.Handled = True
        Dim sTag As String = CStr(CType(sender, FrameworkElement).Tag)
        If Left(sTag, 1) = "T" Then
            ResetSetup(Val(Mid(sTag, 2)), True)
            ShowDataButtons()
        Else
            Dim iP As Integer = Val(Mid(sTag, 2))
            With glGame(glData.RTSGame).Starters
                .Pitcher(mTeam) = iP
                If glGA(glData.RTSGame).Team(mTeam).DH = 0 Then
                    For i As Integer = 1 To 9
                        If .Field(i, mTeam) = 1 Then .Lineup(i, mTeam) = fPitcherBatIndex(mTeam)
                    Next
                End If
            End With
            ShowPitchCard(3, glGame(glData.RTSGame).glTeam(mTeam).PitchRoster(iP).id)
            glSeasonW.bdr_PitchCardS.Visibility = Visibility.Visible
        End If
        ShowSetupList()
        ShowSetupLineup()
    End Sub

    ''' <summary>
    ''' The batter tabs (Tag T0/T1) and each batter's + button (Tag R and his BatRoster index): he is
    ''' picked to go into the lineup (a click on an empty name in the lineup places him).
    ''' </summary>
    Public Sub BatterButton_Click(sender As Object, e As RoutedEventArgs)
        e.Handled = True
        Dim sTag As String = CStr(CType(sender, FrameworkElement).Tag)
        If Left(sTag, 1) = "T" Then
            ResetSetup(Val(Mid(sTag, 2)), False)
            ShowDataButtons()
        Else
            mBatSel = Val(Mid(sTag, 2))
            ShowBatCard(3, glGame(glData.RTSGame).glTeam(mTeam).BatRoster(mBatSel).ID)
            glSeasonW.bdr_BatCardS.Visibility = Visibility.Visible
        End If
        ShowSetupList()
        ShowSetupLineup()
    End Sub

    ''' <summary>The batting slot holding BatRoster entry iB on the side being set up, or 0.</summary>
    Private Function fSlotOf(iB As Integer) As Integer
        For i As Integer = 1 To 9
            If glGame(glData.RTSGame).Starters.Lineup(i, mTeam) = iB Then Return i
        Next
        Return 0
    End Function

#End Region

#Region "Lineup"

    ''' <summary>
    ''' The side's lineup (AddButton type 10, Tag column and slot): slot numbers to swap two slots,
    ''' names to place the picked batter or clear a slot, positions to take the picked position, and
    ''' the positions still free to pick. Below it the starting pitcher and the field.
    ''' </summary>
    Private Sub ShowSetupLineup()
        ShowLineupHeader()

        Dim iH As Single = glSeasonW.ActualHeight / 38
        Dim gLU As Grid = glSeasonW.g_SetupLineup
        gLU.Children.Clear()
        gLU.RowDefinitions.Clear()
        gLU.ColumnDefinitions.Clear()
        gLU.Width = glSeasonW.ActualWidth * 0.25
        gLU.Margin = New Thickness(4)
        For i As Integer = 1 To 9
            gLU.RowDefinitions.Add(New RowDefinition With {.Height = New GridLength(iH)})
        Next
        For i As Integer = 0 To 3
            Dim cd As New ColumnDefinition
            If i = 1 Then cd.Width = New GridLength(5, GridUnitType.Star)
            gLU.ColumnDefinitions.Add(cd)
        Next

        Dim bDH As Boolean = glGA(glData.RTSGame).Team(mTeam).DH = 1
        With glGame(glData.RTSGame).Starters
            For i As Integer = 1 To 9
                gLU.Children.Add(AddButton(Format(i, ""), "1" & Format(i, ""), 10, i - 1, 0, True, mPosSwitch = i, True))

                Dim sBat As String = ""
                Dim iB As Integer = .Lineup(i, mTeam)
                If .Field(i, mTeam) = 1 And Not bDH Then iB = fPitcherBatIndex(mTeam)
                If iB > 0 Then
                    With glGame(glData.RTSGame).glTeam(mTeam).BatRoster(iB)
                        sBat = Trim(.cName) & " " & Trim(.sName) & " (" & Mid("RLB", Math.Max(1, Math.Min(3, .Bats)), 1) & ")"
                    End With
                End If
                gLU.Children.Add(AddButton(sBat, "2" & Format(i, ""), 10, i - 1, 1, True, False, True))

                Dim iPos As Integer = .Field(i, mTeam)
                If iPos < 0 Or iPos > 10 Then iPos = 0
                gLU.Children.Add(AddButton(Trim(Mid(POSTEXT, 1 + iPos * 2, 2)), "3" & Format(i, ""), 10, i - 1, 2, True, False, True))
            Next

            ' Free positions to pick: P only without the DH, DH only with it.
            Dim iRow As Integer = 0
            For p As Integer = 1 To 10
                If (p = 1 And bDH) Or (p = 10 And Not bDH) Then Continue For
                Dim bUsed As Boolean = False
                For i As Integer = 1 To 9
                    If .Field(i, mTeam) = p Then bUsed = True
                Next
                Dim sPos As String = Trim(Mid(POSTEXT, 1 + p * 2, 2))
                If bUsed Then sPos = ""
                gLU.Children.Add(AddButton(sPos, "4" & Format(p, "00"), 10, iRow, 3, True, mPosSel = p, True))
                iRow += 1
            Next
        End With

        'Starting pitcher
        Dim gP As Grid = glSeasonW.g_SetupPitcher
        gP.Children.Clear()
        SetGrid(gP, 1, 1, iH, "1")
        Dim sP As String = "Starting pitcher: none"
        Dim iSP As Integer = glGame(glData.RTSGame).Starters.Pitcher(mTeam)
        If iSP > 0 Then
            With glGame(glData.RTSGame).glTeam(mTeam).PitchRoster(iSP)
                sP = "Starting pitcher: " & Trim(.cName) & " " & Trim(.sName) & " (" & Mid("RL", Math.Max(1, Math.Min(2, .Throws)), 1) & ")"
            End With
        End If
        AddGridTB(gP, sP, Brushes.Black, 0, 0, "LB", 12)

        ShowSetupField()
    End Sub

    ''' <summary>The lineup's fielders at their places on the small field, as on the team screen.</summary>
    Private Sub ShowSetupField()
        Dim cF As Canvas = glSeasonW.cnv_FieldSetup
        cF.Children.Clear()
        With glGame(glData.RTSGame).Starters
            For i As Integer = 1 To 9
                Dim iPos As Integer = .Field(i, mTeam)
                Dim iB As Integer = .Lineup(i, mTeam)
                If iPos = 1 Then iB = fPitcherBatIndex(mTeam)
                If iPos > 0 And iPos < 10 And iB > 0 Then
                    Dim r As c_BattersG = glGame(glData.RTSGame).glTeam(mTeam).BatRoster(iB)
                    Dim tb As New TextBlock
                    With tb
                        .Width = cF.Width / 2
                        .FontSize = GetFontSize(11, False)
                        .Foreground = Brushes.White
                        .FontWeight = FontWeights.Bold
                        .TextAlignment = TextAlignment.Center
                        .Text = Trim(r.cName) & " " & Trim(r.sName)
                    End With
                    Select Case iPos
                        Case 1, 2, 8 : tb.SetValue(Canvas.LeftProperty, cF.Width / 2 - tb.Width / 2)
                        Case 3, 4, 9 : tb.SetValue(Canvas.LeftProperty, cF.Width * 0.77 - tb.Width / 2)
                        Case 5, 6, 7 : tb.SetValue(Canvas.LeftProperty, cF.Width * 0.23 - tb.Width / 2)
                    End Select
                    Select Case iPos
                        Case 8 : tb.SetValue(Canvas.TopProperty, cF.Height * 0.02)
                        Case 7, 9 : tb.SetValue(Canvas.TopProperty, cF.Height * 0.12)
                        Case 4, 6 : tb.SetValue(Canvas.TopProperty, cF.Height * 0.3)
                        Case 3, 5 : tb.SetValue(Canvas.TopProperty, cF.Height * 0.5)
                        Case 1 : tb.SetValue(Canvas.TopProperty, cF.Height * 0.6)
                        Case 2 : tb.SetValue(Canvas.TopProperty, cF.Height * 0.9)
                    End Select
                    cF.Children.Add(tb)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' AddButton type 10, Tag column then slot: 1 marks a slot and swaps it with the next one
    ''' marked; 2 puts the picked batter (and position) in an empty slot, or empties a full one; 3
    ''' gives the slot the picked position, or clears it; 4 picks a free position (two digits).
    ''' </summary>
    Public Sub LU_Click(sender As Object, e As RoutedEventArgs)
        e.Handled = True
        Dim n As String = CStr(CType(sender, FrameworkElement).Tag)
        Dim iCol As Integer = Val(Left(n, 1))
        Dim x As Integer = Val(Mid(n, 2))
        With glGame(glData.RTSGame).Starters
            Select Case iCol
                Case 1
                    If mPosSwitch > 0 Then
                        Dim iT As Integer = .Lineup(x, mTeam)
                        .Lineup(x, mTeam) = .Lineup(mPosSwitch, mTeam)
                        .Lineup(mPosSwitch, mTeam) = iT
                        iT = .Field(x, mTeam)
                        .Field(x, mTeam) = .Field(mPosSwitch, mTeam)
                        .Field(mPosSwitch, mTeam) = iT
                        mPosSwitch = 0
                    Else
                        mPosSwitch = x
                    End If
                Case 2
                    If .Lineup(x, mTeam) <= 0 And .Field(x, mTeam) <> 1 Then
                        If mBatSel > 0 Then
                            Dim iOld As Integer = fSlotOf(mBatSel)
                            If iOld > 0 Then .Lineup(iOld, mTeam) = 0
                            .Lineup(x, mTeam) = mBatSel
                            mBatSel = 0
                        End If
                        If mPosSel > 1 Then
                            .Field(x, mTeam) = mPosSel
                            mPosSel = 0
                        End If
                    Else
                        .Lineup(x, mTeam) = 0
                        .Field(x, mTeam) = 0
                        mBatSel = 0
                        mPosSel = 0
                    End If
                Case 3
                    If mPosSel = 1 Then
                        ' The pitcher's slot holds the starting pitcher.
                        .Lineup(x, mTeam) = fPitcherBatIndex(mTeam)
                        .Field(x, mTeam) = 1
                        mPosSel = 0
                    ElseIf mPosSel > 1 Then
                        If .Lineup(x, mTeam) > 0 And .Field(x, mTeam) <> 1 Then
                            .Field(x, mTeam) = mPosSel
                            mPosSel = 0
                        End If
                    ElseIf .Field(x, mTeam) > 0 Then
                        If .Field(x, mTeam) = 1 Then .Lineup(x, mTeam) = 0
                        .Field(x, mTeam) = 0
                    End If
                Case 4
                    Dim bUsed As Boolean = False
                    For i As Integer = 1 To 9
                        If .Field(i, mTeam) = x Then bUsed = True
                    Next
                    If Not bUsed Then mPosSel = x
            End Select
        End With
        ShowSetupList()
        ShowSetupLineup()
    End Sub

    Private Function fLUFile() As String
        Dim iT As Integer = glGA(glData.RTSGame).Team(mTeam).id
        Return glUserPath & "seasons\" & glYear & "\SavedLU\" & Format(glTeamsDB(iT).Year, "") & "_" & Trim(glTeamsDB(iT).Name) & "_LU.xml"
    End Function

    Private Sub LoadLU()
        mLoadedLU.Clear()
        If File.Exists(fLUFile()) Then LSxml(mLoadedLU, fLUFile(), True)
    End Sub

    ''' <summary>
    ''' Header of the lineup: the side, then the saved lineup buttons (type 9), or the list to load
    ''' from (type 16), or the name for a new one (type 17), then the saved lineup shown.
    ''' </summary>
    Private Sub ShowLineupHeader()
        LoadLU()
        Dim g As Grid = glSeasonW.g_lineup_Header
        g.Children.Clear()
        For i As Integer = 0 To g.RowDefinitions.Count - 1
            g.RowDefinitions(i).Height = New GridLength(glSeasonW.ActualHeight / 35)
        Next
        AddGridTB(g, fGetNameT(glGA(glData.RTSGame).Team(mTeam).id) & " Line Up", Brushes.Black, 0, 0, "CB", 12)
        If mThisLU > -1 And mThisLU < mLoadedLU.Count Then
            AddGridTB(g, Trim(mLoadedLU(mThisLU).Name), Brushes.Black, 2, 0, "CB", 12)
        Else
            mThisLU = -1
            AddGridTB(g, "Unnamed Lineup", Brushes.Black, 2, 0, "CB", 12)
        End If

        Dim sp As New StackPanel
        sp.Orientation = Orientation.Horizontal
        sp.HorizontalAlignment = HorizontalAlignment.Center
        Select Case mLUState
            Case 1
                Dim cb As New ComboBox
                cb.Width = glSeasonW.ActualWidth * 0.7 / 4
                cb.FontSize = GetFontSize(11, False)
                For i As Integer = 0 To mLoadedLU.Count - 1
                    AddComboItem(cb, Trim(mLoadedLU(i).Name))
                Next
                AddHandler cb.SelectionChanged, AddressOf LU_Change
                sp.Children.Add(cb)
                cb.SelectedIndex = 0
                sp.Children.Add(AddButton("Load", "1", 16))
                sp.Children.Add(AddButton("Cancel", "2", 16))
            Case 2
                Dim t As New TextBox
                t.Width = glSeasonW.ActualWidth * 0.7 / 4
                t.FontSize = GetFontSize(11, False)
                mNewName = "Enter Lineup Name"
                t.Text = mNewName
                AddHandler t.TextChanged, AddressOf SaveLU_Change
                sp.Children.Add(t)
                sp.Children.Add(AddButton("Save", "1", 17))
                sp.Children.Add(AddButton("Cancel", "2", 17))
            Case Else
                Dim bFull As Boolean = fSetupError(mTeam) = ""
                sp.Children.Add(AddButton("Load", "1", 9, 0, 0, mLoadedLU.Count > 0))
                sp.Children.Add(AddButton("Save", "2", 9, 0, 0, bFull And mThisLU > -1))
                sp.Children.Add(AddButton("As New", "3", 9, 0, 0, bFull))
                sp.Children.Add(AddButton("Delete", "6", 9, 0, 0, mThisLU > -1))
        End Select
        Grid.SetRow(sp, 1)
        g.Children.Add(sp)
    End Sub

    Private Sub LU_Change(sender As Object, e As SelectionChangedEventArgs)
        mThisLU = CType(sender, ComboBox).SelectedIndex
    End Sub

    Private Sub SaveLU_Change(sender As Object, e As TextChangedEventArgs)
        mNewName = CType(sender, TextBox).Text
    End Sub

    ''' <summary>
    ''' AddButton type 9, the saved lineup buttons: 1 Load (choose one), 2 Save over the one shown,
    ''' 3 As New (name it), 6 Delete the one shown.
    ''' </summary>
    Public Sub LuButton_Click(sender As Object, e As RoutedEventArgs)
        e.Handled = True
        Select Case Val(CType(sender, FrameworkElement).Tag)
            Case 1
                mLUState = 1
            Case 2
                SaveLUToFile(False)
            Case 3
                mLUState = 2
            Case 6
                mLoadedLU.RemoveAt(mThisLU)
                LSxml(mLoadedLU, fLUFile(), False)
                mThisLU = -1
        End Select
        ShowLineupHeader()
    End Sub

    ''' <summary>
    ''' AddButton type 16: Load (1) puts the chosen saved lineup into the side's setup (with the
    ''' starter in the pitcher's slot); Cancel (2).
    ''' </summary>
    Public Sub GameSetupLoad_Click(sender As Object, e As RoutedEventArgs)
        e.Handled = True
        If Val(CType(sender, FrameworkElement).Tag) = 1 And mThisLU > -1 Then
            Dim iLU As Integer = mThisLU
            With glGame(glData.RTSGame).Starters
                For i As Integer = 1 To 9
                    .Lineup(i, mTeam) = 0
                    .Field(i, mTeam) = 0
                Next
            End With
            If fLoadDefault(mTeam, mLoadedLU(iLU)) = False Then MsgBox("Some players of this lineup are not on the roster.")
            mThisLU = iLU
            mBatSel = 0
            mPosSel = 0
            mPosSwitch = 0
        Else
            mThisLU = -1
        End If
        mLUState = 0
        ShowSetupList()
        ShowSetupLineup()
    End Sub

    ''' <summary>AddButton type 17: Save (1) stores the side's lineup under the name typed; Cancel (2).</summary>
    Public Sub GameSetupSave_Click(sender As Object, e As RoutedEventArgs)
        e.Handled = True
        mLUState = 0
        If Val(CType(sender, FrameworkElement).Tag) = 1 Then
            SaveLUToFile(True)
        Else
            ShowLineupHeader()
        End If
    End Sub

    ''' <summary>
    ''' Writes the side's lineup to the SavedLU file: batters by their glBattersDB id, the pitcher's
    ''' slot as 0 (fLoadDefault puts the starter there), as a new entry or over the one shown.
    ''' </summary>
    Private Sub SaveLUToFile(bNew As Boolean)
        If fSetupError(mTeam) <> "" Then Exit Sub
        If bNew Then
            Dim lu As New c_LineupsDB
            lu.Team = glGA(glData.RTSGame).Team(mTeam).id
            lu.Name = mNewName
            lu.DH = glGA(glData.RTSGame).Team(mTeam).DH
            mLoadedLU.Add(lu)
            mThisLU = mLoadedLU.Count - 1
        End If
        With glGame(glData.RTSGame).Starters
            For i As Integer = 1 To 9
                If .Field(i, mTeam) = 1 Then
                    mLoadedLU(mThisLU).POS(i) = 0
                Else
                    mLoadedLU(mThisLU).POS(i) = glGame(glData.RTSGame).glTeam(mTeam).BatRoster(.Lineup(i, mTeam)).ID
                End If
                mLoadedLU(mThisLU).Field(i) = .Field(i, mTeam)
            Next
        End With
        CreateDir(glUserPath & "seasons\" & glYear & "\SavedLU")
        LSxml(mLoadedLU, fLUFile(), False)
        ShowLineupHeader()
    End Sub

    ''' <summary>
    ''' Moves the current game's date by iOffset days (the bullpen usage days, -5 to 5) and returns
    ''' that day and month.
    ''' </summary>
    Public Sub GetDaysBack(ByVal iOffset As Integer, ByRef iDay As Integer, ByRef iMonth As Integer)
        Dim d As DateTime = fGetScheduleDate(glGA(glData.RTSGame).id).AddDays(iOffset)
        iDay = d.Day
        iMonth = d.Month
    End Sub

#End Region

End Module
