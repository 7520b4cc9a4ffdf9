' Prepares the stadium game screen on the season window. It picks the ballpark for game
' glData.RTSGame, loads that park's description data from the user folder and sets the backdrop,
' then lays out and shows the field, cards, scoreboard, lineups and menus. InitialiseStadium gives
' the stadium panels their backgrounds and adds the named field elements through RegisterNames,
' while LoadStadium configures and reveals the screen for one game. An entrance picture can be
' dismissed by click: ClickEntrance records a click made before loading ends, and HideEntrance
' clears the entrance flags and removes the handler. State is shared through globals such as
' glData, glUserOptions, glSeasonW and glGame.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Effects
Imports System.Windows.Media.Imaging

Module Display_Stadium
    ''' <summary>
    ''' Loads per-park data into glData.HRResult for park iPark, or for the current game's park when
    ''' iPark is 0. An XML file is read with LSxml and then a .dat file with DeSerializeBinary, both
    ''' from the user's parkdescriptions folder, so one call can apply both, the binary one last. Y1
    ''' and Y2 return the year range of the last year-specific file chosen and are left unchanged
    ''' when none matches.
    ''' </summary>
    Sub GetParkDescriptions(Optional ByVal iPark As Integer = 0, Optional ByRef Y1 As Integer = 0, Optional ByRef Y2 As Integer = 0)

        'Check default setting
        GetDefaultHRNew()

        ' A park set on the scheduled game comes first; when that is 0 the park of Team(1) is used
        ' instead.
        If iPark = 0 Then iPark = glScheduleDB(glGA(glData.RTSGame).id).GamePark '  If you want to use user defined
        If iPark = 0 Then iPark = glTeamsDB(glGA(glData.RTSGame).Team(1).id).Park '2nd team's park


        ' The file base name is the park's first name, a space and its city; Trim below drops that
        ' trailing space when the city is empty.
        Dim Park As String = glParkDB(iPark).PName(0) & " "
        Park = Park & glParkDB(iPark).City


        Dim FullYear As Integer = glParkDB(iPark).Year
        'Try for one park
        Dim ExtraHR As String = ""
        ' A file named exactly after the park is only a fallback, used when no year-range file
        ' matches.
        If File.Exists(glUserPath & "parkdescriptions\" & Trim(Park) & ".xml") Then
            ExtraHR = glUserPath & "parkdescriptions\" & Trim(Park) & ".xml"
        End If

        'Year Dependant check
        Dim sTemp As String = Dir(glUserPath & "parkdescriptions\" & Trim(Park) & "*.xml")
        Dim sTemp2 As String = ""
        If sTemp = "" = False Then
            Do 'No park found search for more
                ' Year files end in an underscore plus nine characters: a four-digit start year,
                ' one separator and a four-digit end year. For example, Home Park
                ' Town_1950-1965.xml gives Temp2 Home Park Town_1950-1965, Temp1 1950-1965, sy1
                ' 1950 and sy2 1965.
                If InStr(sTemp, "_") Then
                    Dim Temp2 As String = Left(sTemp, Len(sTemp) - 4)
                    Dim Temp1 As String = Right(Temp2, 9)
                    Dim sy1 As Integer = Val(Left(Temp1, 4))
                    Dim sy2 As Integer = Val(Right(Temp1, 4))
                    ' A single-year file equal to the park's year replaces any earlier pick, even
                    ' another single-year one; a true range is taken only when nothing was chosen
                    ' yet, so among ranges the first one Dir returns is kept.
                    If FullYear >= sy1 And FullYear <= sy2 Then
                        If sy1 = sy2 Then
                            Y1 = sy1
                            Y2 = sy2
                            sTemp2 = sTemp
                        Else
                            If sTemp2 = "" Then
                                Y1 = sy1
                                Y2 = sy2
                                sTemp2 = sTemp
                            End If
                        End If
                    End If
                End If
                sTemp = Dir()
            Loop Until sTemp = ""
        End If
        ' A year-specific file beats the plain one; with neither present nothing is loaded from
        ' XML.
        If sTemp2 <> "" = True Then
            LSxml(glData.HRResult, glUserPath & "parkdescriptions\" & sTemp2, True)
        Else
            If ExtraHR <> "" = True Then
                LSxml(glData.HRResult, ExtraHR, True)
            End If
        End If

        ' The same search is repeated for binary .dat files with the same naming and precedence,
        ' so Y1 and Y2 may be overwritten by this pass.
        ExtraHR = ""
        'Try for one park
        If File.Exists(glUserPath & "parkdescriptions\" & Trim(Park) & ".dat") Then
            ExtraHR = glUserPath & "parkdescriptions\" & Trim(Park) & ".dat"
        End If

        'Year Dependant check
        sTemp = Dir(glUserPath & "parkdescriptions\" & Trim(Park) & "*.dat")
        sTemp2 = ""
        If sTemp <> "" = True Then
            Do 'No park found search for more
                If InStr(sTemp, "_") Then
                    Dim Temp2 As String = Left(sTemp, Len(sTemp) - 4)
                    Dim Temp1 As String = Right(Temp2, 9)
                    Dim sy1 As Integer = Val(Left(Temp1, 4))
                    Dim sy2 As Integer = Val(Right(Temp1, 4))
                    If FullYear >= sy1 And FullYear <= sy2 Then
                        If sy1 = sy2 Then
                            Y1 = sy1
                            Y2 = sy2
                            sTemp2 = sTemp
                        Else
                            If sTemp2 = "" Then
                                Y1 = sy1
                                Y2 = sy2
                                sTemp2 = sTemp
                            End If
                        End If
                    End If
                End If
                sTemp = Dir()
            Loop Until sTemp = ""
        End If
        If sTemp2 <> "" = True Then
            DeSerializeBinary(glData.HRResult, glUserPath & "parkdescriptions\" & sTemp2)
        Else
            If ExtraHR <> "" = True Then
                DeSerializeBinary(glData.HRResult, ExtraHR)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reloads park descriptions for the current game and sets the main panel backdrop, recording
    ''' the chosen picture path in glData.LastPark. The custom picture is used only when the
    ''' CustomBackdrop option is on, the file exists and Custom is True; otherwise the park picture
    ''' from fGetBallParkPic, chosen with Type and BoxScore, and failing that the title picture.
    ''' </summary>
    Public Sub SetParkDisplay(Optional ByVal Custom As Boolean = True, Optional ByVal Type As Integer = 1, Optional ByVal BoxScore As Boolean = False)

        GetParkDescriptions()

        'Set background
        If glUserOptions.CustomBackdrop And IO.File.Exists(glUserPath & "pictures\custom.jpg") And Custom Then
            LoadBackground(glUserPath & "pictures\custom.jpg", glSeasonW.dp_main)
            glData.LastPark = glUserPath & "pictures\custom.jpg"
        Else
            Dim sBackground As String = ""
            ' Same park choice as GetParkDescriptions: the scheduled park first, the home team's
            ' park when none is set.
            If glScheduleDB(glGA(glData.RTSGame).id).GamePark > 0 Then
                sBackground = fGetBallParkPic(glParkDB(glScheduleDB(glGA(glData.RTSGame).id).GamePark), Type, False, BoxScore)
            Else
                sBackground = fGetBallParkPic(glParkDB(glTeamsDB(glGA(glData.RTSGame).Team(1).id).Park), Type, False, BoxScore)
            End If
            If IO.File.Exists(sBackground) Then
                LoadBackground(sBackground, glSeasonW.dp_main)
                glData.LastPark = sBackground
            Else
                glData.LastPark = glPath & "pictures\Main_Title_New.jpg"
                SetGraphicalBackground()
            End If

        End If

    End Sub
    ''' <summary>
    ''' Switches the season window to the stadium screen for game glData.RTSGame. It resets input
    ''' state, lays out dice, cards, scoreboard, lineups and ballpark, starts either pitch dice or
    ''' input mode, unlocks the UI and then decides whether the entrance picture goes away at once.
    ''' Several steps size elements from ActualWidth or ActualHeight, so they depend on the window
    ''' having been laid out.
    ''' </summary>
    Sub LoadStadium()
        ' Clears a click left from an earlier entrance; a click during this load sets it again
        ' through ClickEntrance.
        glData.EntranceClick = False

        ' Initialise the radio if it is turned on
        If glUserOptions.ClickEntrance Then
            glData.CanEntranceClick = True
            AddHandler glSeasonW.imgGS.MouseDown, AddressOf ClickEntrance
        End If

        ' Radio_Finish is forced off only for the Radio_Start call and then restored, so the
        ' stored option itself is unchanged.
        Dim Temp As Boolean = glUserOptions.Radio_Finish
        glSeasonW.bdr_Lineup1.Background = New SolidColorBrush(Colors.Black)
        glSeasonW.bdr_Lineup2.Background = New SolidColorBrush(Colors.Black)
        glUserOptions.Radio_Finish = False
        Radio_Start()
        glUserOptions.Radio_Finish = Temp

        glSeasonW.dp_mnustadium.Visibility = Visibility.Hidden ' Menu buttons

        ' The entrance image stays collapsed while SetParkEntrance prepares it and is made visible
        ' again, on top at z-index 999, once the screen is built.
        glSeasonW.imgGS.Visibility = Visibility.Collapsed
        SetParkEntrance()

        glData.MainMenu = 100
        ' Menu panels are looked up by built names through FindName and their visibility is set
        ' late-bound; this hides dp_menumain1 and dp_menu1 to dp_menu8.
        For i = 1 To 1
            glSeasonW.FindName("dp_menumain" & Format(i, "")).visibility = Visibility.Collapsed
        Next
        ' Dice row height is one 24th of the window height, e.g. 960 gives 40.
        glSeasonW.grd_dice.Height = glSeasonW.ActualHeight / 24
        glSeasonW.grd_dice.Margin = New Thickness(fGetMargin(15), 0, 0, fGetMargin(15))

        For i = 1 To 8
            glSeasonW.FindName("dp_menu" & Format(i, "")).visibility = Visibility.Collapsed
        Next
        ShowStadiumScreenMenu(1)

        glSeasonW.dp_mnusummary.Visibility = Visibility.Collapsed
        glSeasonW.dp_boxscore.Visibility = Visibility.Collapsed

        glSeasonW.bdrScoreboard.Visibility = Visibility.Visible ' Scoreboard.
        glSeasonW.cnvField.Visibility = Visibility.Visible
        glSeasonW.bdr_final.Visibility = Visibility.Collapsed

        ' Input display, scoring state and the last key are cleared so the screen opens with
        ' nothing pending.
        glData.InputShowing = 0
        glData.InputScoring = 0
        glData.InputKey = ""

        glRTS.LastGame = glData.RTSGame

        SetStadiumSounds()

        ' Set background colours here
        With glSeasonW
            .bdr_matchup.Background = New SolidColorBrush(Colors.Black)
            If glUserOptions.WhiteCB Then .bdr_matchup.Background = New SolidColorBrush(Colors.White)
        End With

        glSeasonW.dp_stadium.Background = New SolidColorBrush(Colors.Transparent)

        ' Make game screen visible
        glSeasonW.g_Stadium.Visibility = Visibility.Hidden
        glSeasonW.dp_stadium.Visibility = Visibility.Visible
        glSeasonW.bdr_fieldborder.Visibility = Visibility.Collapsed

        ' Column 1 of the dice grid is one 30th of the window width, e.g. 1200 gives 40.
        glSeasonW.grd_dice.ColumnDefinitions(1).Width = New GridLength(glSeasonW.ActualWidth / 30)

        glSeasonW.img_AC.Height = glSeasonW.ActualHeight / 20
        SetStadiumOptions(True)
        With glSeasonW.img_AC
            Dim imgBitmap As New BitmapImage(New Uri(glPath & "pictures\icons\AC_Play.png"))
            Try
                If glUserOptions.ToolTips Then .ToolTip = GetToolTip("Auto Watch", "Click to enable auto watch. Then CLICK the dice to start auto watch", "", "")
            Catch : End Try

            .Source = imgBitmap
            .Margin = New Thickness(2)
            .VerticalAlignment = VerticalAlignment.Stretch

        End With

        AddHandler glSeasonW.img_AC.MouseDown, AddressOf AC_Click

        ' ResizeCards sizes cards from their ActualHeight, so it runs after the visibility changes
        ' above and this DoEvents call.
        DoEvents()

        ResizeCards()

        glData.CanSub = True ' set up subbing array
        ' A new c_Sub replaces the previous one each time the stadium loads.
        glSub = New c_Sub

        ' The scoreboard gets 82 percent of the field canvas width, e.g. 1000 gives 820.
        glData.ScoreboardW = glSeasonW.cnvField.ActualWidth * 0.82
        DisplayScoreboard() 'Displaythe scoreboard
        DisplayLineup(0, False)
        DisplayLineup(1, False)

        'Put here so it shows even if not on card display
        Dim TempLand As Boolean = glUserOptions.LandStadium
        glUserOptions.LandStadium = False
        DisplayBallpark(0, 0)

        If glGame(glData.RTSGame).Park.D26 Then
            glUserOptions.LandStadium = True
            DisplayBallpark(0, 0)

        End If
        glUserOptions.LandStadium = TempLand

        DisplayBallpark(0, 0)
        ' Bat selects the batting side and 1 - Bat the other side, so with Bat 0 the pitcher shown
        ' comes from team 1.
        ShowBatCard(1, fGetBatter(glGame(glData.RTSGame).Bat).ID, False, Nothing, Nothing, Nothing)
        ShowPitchCard(1, fGetPitcher(1 - glGame(glData.RTSGame).Bat, -1).id, fGetTiredNote(), Nothing, Nothing, Nothing, glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp)

        ClearFieldChildren(False, False)
        DoEvents()
        DrawField()   'draw spare diamond so the box scores fit

        StartMarquee()

        glSeasonW.stk_Icon1.Children.Clear()
        ' While glRTS.InProgress is set the replay network panel is shown in place of the lineups;
        ' RN_Click toggles between them later.
        If glRTS.InProgress Then
            glSeasonW.g_ReplayNetwork.Visibility = Visibility.Visible
            glSeasonW.g_Lineups.Visibility = Visibility.Collapsed

            DisplayReplayNetwork()
        Else
            glSeasonW.g_ReplayNetwork.Visibility = Visibility.Collapsed
            glSeasonW.g_Lineups.Visibility = Visibility.Visible
        End If

        glSeasonW.stk_Chartbook.Children.Clear()

        CreateAnimation()

        glSeasonW.imgGS.Visibility = Visibility.Visible
        Panel.SetZIndex(glSeasonW.imgGS, 999)

        SavePreSub(glData.RTSGame)

        'To remove extra screen
        DisplayNewAB(False, False, False)

        ' With ShowPark on, ShowCorrectBallPark takes the place of lineup 1; otherwise both
        ' ballpark cards are hidden and lineup 1 is shown.
        If glUserOptions.ShowPark Then
            glSeasonW.bdr_Lineup1.Visibility = Visibility.Collapsed
            ShowCorrectBallPark()
        Else
            glSeasonW.bdr_BallparkCard.Visibility = Visibility.Collapsed
            glSeasonW.bdr_BallparkCard2D6.Visibility = Visibility.Collapsed
            glSeasonW.bdr_Lineup1.Visibility = Visibility.Visible
        End If

        glSeasonW.stk_batoptions.Visibility = Visibility.Visible
        glSeasonW.stk_pitchoptions.Visibility = Visibility.Visible
        glSeasonW.grd_dice.Visibility = Visibility.Visible

        ' Marks this side as on the game screen and sends #STADIUM to the peer; OnGameScreenBoth
        ' is set here only if the peer's flag is already set.
        If glInternet.Connected Then
            glInternet.OnGameScreenMe = True
            SendMessage("#STADIUM")
            If glInternet.OnGameScreenHim Then glInternet.OnGameScreenBoth = True
        End If

        ' A game already in input mode resumes input; otherwise the dice are set up for the next
        ' pitch.
        If Not glGame(glData.RTSGame).Input Then
            SetStartOfPitchDice(False)
        Else
            ClearBeforeInput()
            ShowInput()

        End If

        ' Loading is finished: TestFreeze.txt is deleted, glData.Lock released and the override
        ' cursor cleared.
        KillFile(glUserPath & "TestFreeze.txt")
        glData.Lock = False
        Mouse.OverrideCursor = Nothing

        glSeasonW.g_Stadium.Visibility = Visibility.Visible
        ' SetParkDisplay calls GetParkDescriptions, so park data is read again at this point.
        SetParkDisplay(True, 1, False)

        ' From here a click hides the entrance straight away. A click made earlier was stored in
        ' EntranceClick and is acted on by the next line, and with ClickEntrance off the entrance
        ' is hidden at once.
        glData.EntranceReady = True

        If Not glUserOptions.ClickEntrance Or glData.EntranceClick Then HideEntrance()

        If glUserOptions.HideBP Then
            glSeasonW.g_Cards.Visibility = Visibility.Hidden
        Else
            glSeasonW.g_Cards.Visibility = Visibility.Visible
        End If

    End Sub

    ''' <summary>
    ''' MouseDown handler on the entrance image; a click before EntranceReady is only remembered,
    ''' for LoadStadium to act on when loading finishes.
    ''' </summary>
    Public Sub ClickEntrance(sender As Object, e As MouseEventArgs)
        If glData.CanEntranceClick Then
            If glData.EntranceReady Then
                HideEntrance()
            Else
                glData.EntranceClick = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same logic without event arguments, so code can trigger the entrance click directly.
    ''' </summary>
    Public Sub ClickEntrance()
        If glData.CanEntranceClick Then
            If glData.EntranceReady Then
                HideEntrance()
            Else
                glData.EntranceClick = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes the click handler and clears all three entrance flags, so further clicks do nothing
    ''' until LoadStadium arms them again. With DelayPark above zero the stadium grid is hidden and
    ''' refreshed so the empty state is drawn, held for that delay, then shown. The stadium menu
    ''' hidden by LoadStadium is shown last.
    ''' </summary>
    Public Sub HideEntrance()
        RemoveHandler glSeasonW.imgGS.MouseDown, AddressOf ClickEntrance

        glData.EntranceClick = False
        glData.CanEntranceClick = False
        glData.EntranceReady = False

        FadeOutEntrance()
        If glUserOptions.DelayPark > 0 Then
            glSeasonW.g_Stadium.Visibility = Visibility.Hidden
            glSeasonW.g_Stadium.Refresh()
            Delay(glUserOptions.DelayPark, False)
            glSeasonW.g_Stadium.Visibility = Visibility.Visible
        End If
        glSeasonW.dp_mnustadium.Visibility = Visibility.Visible

    End Sub

    ''' <summary>
    ''' Toggles between the replay network and the lineups. When the replay network is hidden,
    ''' lineups are shown again only if the game is not in input mode, so in input mode both panels
    ''' can end up hidden.
    ''' </summary>
    Public Sub RN_Click()

        If glSeasonW.g_ReplayNetwork.Visibility = Visibility.Collapsed Then
            glSeasonW.g_ReplayNetwork.Visibility = Visibility.Visible
            glSeasonW.g_Lineups.Visibility = Visibility.Collapsed
        Else
            If glGame(glData.RTSGame).Input = False Then
                glSeasonW.g_Lineups.Visibility = Visibility.Visible
            End If
            glSeasonW.g_ReplayNetwork.Visibility = Visibility.Collapsed
        End If

    End Sub
    ''' <summary>
    ''' Shows chartbook picture column&lt;iCol&gt;.png, scaled down to the field canvas width. W
    ''' holds the bitmap height and h its width, so Aspect is height over width; a 400 wide, 600
    ''' high picture on a 300-wide canvas gives Aspect 1.5, h 300 and W 450. Pictures no wider than
    ''' the canvas keep their size.
    ''' </summary>
    Sub ShowReplayCol(ByVal iCol As Integer)
        With glSeasonW
            .sv_Chartbookpic.Visibility = Visibility.Visible

            .stk_Chartbookpic.Children.Clear()
            Dim img As New Image
            With img
                Dim imgBitmap As New BitmapImage(New Uri(glPath & "pictures\chartbook\column" & Format(iCol, "") & ".png"))
                .Margin = New Thickness(3)
                Dim W As Single = imgBitmap.Height
                Dim h As Single = imgBitmap.Width
                Dim Aspect As Single = W / h

                If h > glSeasonW.cnvField.ActualWidth Then
                    h = glSeasonW.cnvField.ActualWidth
                    W = h * Aspect
                End If
                glSeasonW.stk_Chartbookpic.Width = h
                glSeasonW.stk_Chartbookpic.Height = W

                .Source = imgBitmap
                .Stretch = Stretch.UniformToFill
                glSeasonW.stk_Chartbookpic.Children.Add(img)
            End With
        End With
    End Sub
    ''' <summary>
    ''' Gives the stadium panel its picture background and both chartbook panels a half-transparent
    ''' black one, then builds the named field elements through RegisterNames.
    ''' </summary>
    Public Sub InitialiseStadium()

        Dim img As ImageBrush
        img = New ImageBrush(New BitmapImage(New Uri(glPath & "pictures\background.png")))
        glSeasonW.dp_stadium.Background = img

        glSeasonW.stk_Chartbook.Background = New SolidColorBrush(Colors.Black)
        ' Opacity is set on the new brush, so only the background is see-through, not the panel's
        ' children.
        glSeasonW.stk_Chartbook.Background.Opacity = 0.5

        glSeasonW.stk_Chartbookpic.Background = New SolidColorBrush(Colors.Black)
        glSeasonW.stk_Chartbookpic.Background.Opacity = 0.5

        RegisterNames()

    End Sub
    ''' <summary>
    ''' Adds the elements the field canvas uses to cnvField, passing each with its name to
    ''' RegisterName. Names are a prefix plus an index, e.g. border BR_2 with child text tBR_2. One
    ''' DropShadowEffect instance is shared by every tNBRS, tRBRS, tNFS and tRFS text block.
    ''' </summary>
    Sub RegisterNames()
        Dim BoxShadow As New DropShadowEffect
        BoxShadow.Opacity = 1
        BoxShadow.ShadowDepth = 0
        BoxShadow.BlurRadius = 9
        BoxShadow.RenderingBias = RenderingBias.Quality
        BoxShadow.Color = Colors.Black
        ' This is done programatically to allow the script to work for people who don't have their screen in
        ' windowed mode

        Dim g_pitchoptions As New Grid
        With g_pitchoptions
            .Name = "g_pitchoptions"
            .ColumnDefinitions.Add(New ColumnDefinition)
            .ColumnDefinitions.Add(New ColumnDefinition)
            .RowDefinitions.Add(New RowDefinition)
            .RowDefinitions.Add(New RowDefinition)
            .RowDefinitions.Add(New RowDefinition)

            RegisterName(.Name, g_pitchoptions)

            glSeasonW.cnvField.Children.Add(g_pitchoptions)
        End With

        Dim stk_fielddice As New StackPanel
        With stk_fielddice
            .Name = "stk_fielddice"

            RegisterName(.Name, stk_fielddice)

            glSeasonW.cnvField.Children.Add(stk_fielddice)

        End With
        Dim playerpic As New Image
        With playerpic
            .Name = "playerpic"

            RegisterName(.Name, playerpic)

            glSeasonW.cnvField.Children.Add(playerpic)

        End With
        Dim bdr_ballpark As New Border
        With bdr_ballpark
            .Name = "bdr_ballpark"

            RegisterName(.Name, bdr_ballpark)

            glSeasonW.cnvField.Children.Add(bdr_ballpark)

        End With

        ' Slots 0 to 3 each get two shadowed labels, a border with text, a grid, a border whose
        ' click calls sub_PH for slot 0 and sub_PR for the others, and a border wired to
        ' Manual_Steal_Click.
        For i = 0 To 3
            Dim txt_NBRS As New TextBlock
            With txt_NBRS
                .Name = "tNBRS_" & Format(i, "")
                .Effect = BoxShadow
                RegisterName(.Name, txt_NBRS)

                glSeasonW.cnvField.Children.Add(txt_NBRS)
            End With
            Dim txt_RBRS As New TextBlock
            With txt_RBRS
                .Effect = BoxShadow
                .Name = "tRBRS_" & Format(i, "")
                RegisterName(.Name, txt_RBRS)

                glSeasonW.cnvField.Children.Add(txt_RBRS)
            End With
            Dim bdr_BR As New Border
            With bdr_BR
                .Name = "BR_" & Format(i, "")
                RegisterName(.Name, bdr_BR)

                glSeasonW.cnvField.Children.Add(bdr_BR)
                Dim txt_BR As New TextBlock
                txt_BR.Name = "tBR_" & Format(i, "")
                RegisterName(txt_BR.Name, txt_BR)

                .Child = txt_BR
                Dim grd_BR As New Grid
                ' gBR is added straight to the canvas, not inside BR, whose only child is its text
                ' block.
                grd_BR.Name = "gBR_" & Format(i, "")

                RegisterName(grd_BR.Name, grd_BR)

                glSeasonW.cnvField.Children.Add(grd_BR)

            End With
            Dim bdr_BRS As New Border
            With bdr_BRS
                .Name = "BRS_" & Format(i, "")
                If i = 0 Then
                    AddHandler bdr_BRS.MouseDown, AddressOf sub_PH
                Else
                    AddHandler bdr_BRS.MouseDown, AddressOf sub_PR
                End If

                glSeasonW.cnvField.Children.Add(bdr_BRS)
                RegisterName(.Name, bdr_BRS)

                Dim txt_BRS As New TextBlock
                txt_BRS.Name = "tBRS_" & Format(i, "")
                .Child = txt_BRS
                RegisterName(txt_BRS.Name, txt_BRS)

            End With
            Dim bdr_BRST As New Border
            With bdr_BRST
                .Name = "BRST_" & Format(i, "")

                glSeasonW.cnvField.Children.Add(bdr_BRST)
                RegisterName(.Name, bdr_BRST)

                ' Tag holds the slot number as text; all four BRST borders share
                ' Manual_Steal_Click, so the sender's Tag or Name is what sets them apart.
                .Tag = Format(i, "")
                AddHandler bdr_BRST.MouseDown, AddressOf Manual_Steal_Click
                Dim txt_BRST As New TextBlock
                txt_BRST.Name = "tBRST_" & Format(i, "")
                .Child = txt_BRST
                RegisterName(txt_BRST.Name, txt_BRST)

            End With
        Next
        ' Positions 1 to 9 follow a similar pattern; FS_1 calls sub_Pitcher and FS_2 to FS_9 call
        ' sub_Fielder, while each IF border and its text block both have InfieldChanged attached.
        For i = 1 To 9
            Dim txt_NFS As New TextBlock
            With txt_NFS
                .Name = "tNFS_" & Format(i, "")
                .Effect = BoxShadow
                RegisterName(.Name, txt_NFS)

                glSeasonW.cnvField.Children.Add(txt_NFS)
            End With
            Dim txt_RFS As New TextBlock
            With txt_RFS
                .Name = "tRFS_" & Format(i, "")
                .Effect = BoxShadow
                RegisterName(.Name, txt_RFS)

                glSeasonW.cnvField.Children.Add(txt_RFS)
            End With
            Dim bdr_Field As New Border
            With bdr_Field
                .Name = "F_" & Format(i, "")
                RegisterName(.Name, bdr_Field)

                glSeasonW.cnvField.Children.Add(bdr_Field)
                Dim txt_F As New TextBlock
                txt_F.Name = "tF_" & Format(i, "")
                .Child = txt_F
                RegisterName(txt_F.Name, txt_F)

            End With
            Dim bdr_FS As New Border
            With bdr_FS
                If i = 1 Then
                    AddHandler bdr_FS.MouseDown, AddressOf sub_Pitcher
                Else
                    AddHandler bdr_FS.MouseDown, AddressOf sub_Fielder
                End If
                .Name = "FS_" & Format(i, "")
                RegisterName(.Name, bdr_FS)

                glSeasonW.cnvField.Children.Add(bdr_FS)
                Dim txt_FS As New TextBlock
                txt_FS.Name = "tFS_" & Format(i, "")
                .Child = txt_FS
                RegisterName(txt_FS.Name, txt_FS)

            End With
            Dim bdr_IF As New Border
            bdr_IF.Name = "IF_" & Format(i, "")
            RegisterName(bdr_IF.Name, bdr_IF)

            glSeasonW.cnvField.Children.Add(bdr_IF)
            Dim txt_IF As New TextBlock
            txt_IF.Name = "tIF_" & Format(i, "")
            bdr_IF.Child = txt_IF
            RegisterName(txt_IF.Name, txt_IF)

            AddHandler bdr_IF.MouseDown, AddressOf InfieldChanged
            AddHandler txt_IF.MouseDown, AddressOf InfieldChanged
        Next

        Dim bdr_f As Border = New Border
        With bdr_f
            .Name = "BF"
            RegisterName(.Name, bdr_f)

            glSeasonW.cnvField.Children.Add(bdr_f)
            Dim txt_BF As New TextBlock
            txt_BF.Name = "tBF"
            .Child = txt_BF
            RegisterName(txt_BF.Name, txt_BF)

        End With

        ' The icon strip turns opaque on mouse enter and, when AutoHideIcons is on, transparent on
        ' leave.
        AddHandler glSeasonW.stk_iconsnew.MouseLeave, AddressOf Icons_Leave
        AddHandler glSeasonW.stk_iconsnew.MouseEnter, AddressOf Icons_Enter

        ' Icon and option strips sit at z-index 5, above the field canvas at 4, which is above the
        ' matchup border at 1.
        Panel.SetZIndex(glSeasonW.stk_iconsnew, 5)
        Panel.SetZIndex(glSeasonW.stk_iconsnew, 5)
        Panel.SetZIndex(glSeasonW.stk_pitchoptions, 5)
        Panel.SetZIndex(glSeasonW.stk_batoptions, 5)
        Panel.SetZIndex(glSeasonW.cnvField, 4)
        Panel.SetZIndex(glSeasonW.bdr_matchup, 1)

    End Sub

    Public Sub Icons_Enter(sender As Object, e As MouseEventArgs)
        CType(sender, StackPanel).Opacity = 1
        Exit Sub
    End Sub

    ''' <summary>
    ''' With AutoHideIcons off the strip keeps whatever opacity it has.
    ''' </summary>
    Public Sub Icons_Leave(sender As Object, e As MouseEventArgs)
        If Not glUserOptions.AutoHideIcons Then Exit Sub
        CType(sender, StackPanel).Opacity = 0
        Exit Sub
    End Sub

    ''' <summary>
    ''' Sizes the cards from their laid-out height: width is 0.72 times height, so a bat card 500
    ''' high becomes 360 wide, and the pitch card copies that width. The ballpark card gets the same
    ''' 0.72 ratio from its own height.
    ''' </summary>
    Sub ResizeCards()

        With glSeasonW

            .bdr_BatCard.Width = .bdr_BatCard.ActualHeight * (0.72)
            .bdr_PitchCard.Width = .bdr_BatCard.Width

            Grid.SetRowSpan(glSeasonW.bdr_BatCard, 1)
            ' With glSeasonOptions.Pitcher set, the pitch card is 1.2 times the bat card's height,
            ' spans rows 0 to 2 beneath the bat card and is pushed down by 18.5/23 of its height,
            ' e.g. 600 high gives a top margin of about 482.6. Otherwise it matches the bat card's
            ' height in row 1 with no margin.
            If glSeasonOptions.Pitcher Then
                .bdr_PitchCard.Height = .bdr_BatCard.ActualHeight * 1.2
                Panel.SetZIndex(.bdr_PitchCard, 1)
                Panel.SetZIndex(.bdr_BatCard, 2)
                Grid.SetRow(.bdr_PitchCard, 0)
                Grid.SetRowSpan(.bdr_PitchCard, 3)

                .bdr_PitchCard.Margin = New Thickness(0, .bdr_PitchCard.Height / 23 * 18.5, 0, 0)

            Else

                .bdr_PitchCard.Height = .bdr_BatCard.ActualHeight
                Grid.SetRow(.bdr_PitchCard, 1)
                Grid.SetRowSpan(.bdr_PitchCard, 1)

                .bdr_PitchCard.Margin = New Thickness(0)
            End If

            .bdr_BallparkCard.Width = .bdr_BallparkCard.ActualHeight * 0.72


        End With

    End Sub

    Public Sub StartMarquee()
    End Sub

End Module
