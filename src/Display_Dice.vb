' Builds and drives the dice area of the game screen for the game chosen by glData.RTSGame. It
' creates die images in the shared glDiceImage slots 1 to 4, records each slot's use in Dice.ID
' and its colour letter in Dice.WhichDice, and builds the option buttons and player popups on
' glSeasonW. A pitch starts in SetStartOfPitchDice, which shows dice, a substitution notice or an
' option button; a click reaches OnDice_Click or OnPitchOption_Click, then SetForNextAction and
' Dice_Animation_Start. The roll is animated on gltmr_Dice through dispatcherTimer_Tick, after
' which Action_Baseball and FallThrough resolve it, while the roll helpers fill any die still at 0
' from fGetInternetDie, show the faces with SetFinalDice and go on to ColumnResult. glData.Lock,
' glData.LockSub and the "Y" Tag on clickable elements gate input so that one click acts once.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media.Imaging
Imports System.Windows.Media

Module Display_Dice
    ''' <summary>
    ''' Maps a one-letter colour code to the blank face image, numbered 0, in the numbers folder;
    ''' "B" gives glPath &amp; "pictures\dice\numbers\Blue0.png". For any code other than R, B, W, G
    ''' or P nothing is appended, so only the folder path is returned.
    ''' </summary>
    Function GetDiceHolder(sD As String) As String
        Dim s As String = glPath & "pictures\dice\numbers\"
        Select Case sD
            Case "R"
                s &= "Red0.png"
            Case "B"
                s &= "Blue0.png"
            Case "W"
                s &= "White0.png"
            Case "G"
                s &= "Green0.png"
            Case "P"
                s &= "Purple0.png"
        End Select
        Return s
    End Function

    ''' <summary>
    ''' Builds the image path for colour code sD showing face iNO, e.g. "W" and 4 give
    ''' "...\White4.png". The pips folder replaces the numbers folder when glUserOptions.Dice is on.
    ''' Face 0 gives the same file name that GetDiceHolder uses for the blank die.
    ''' </summary>
    Function GetDice(sD As String, iNO As Integer) As String
        Dim s As String = glPath & "pictures\dice\numbers\"
        If glUserOptions.Dice Then s = glPath & "pictures\dice\pips\"
        Select Case sD
            Case "R"
                s &= "Red" & Format(iNO) & ".png"
            Case "W"
                s &= "White" & Format(iNO) & ".png"
            Case "B"
                s &= "Blue" & Format(iNO) & ".png"
            Case "P"
                s &= "Purple" & Format(iNO) & ".png"
            Case "G"
                s &= "Green" & Format(iNO) & ".png"
        End Select
        If sD = "" Then sD = ""
        Return (s)
    End Function


    ''' <summary>
    ''' Shows a single blue die named "AB" in slot 1 and adds it to stk. NeedCheck makes it
    ''' unclickable once FielderDie already holds a value, and NeedCheck1 once Dice_Other(0) is
    ''' non-zero, so a die that already has its roll is shown but cannot be rolled again.
    ''' </summary>
    Sub SetABDice(stk As StackPanel, RowHeight As Integer, Optional NeedCheck As Boolean = False, Optional NeedCheck1 As Boolean = False)
        Dim doit As Boolean = True
        If NeedCheck Then
            If glGame(glData.RTSGame).Dice.FielderDie <> 0 Then
                doit = False
            End If
        End If
        If NeedCheck1 Then
            If glGame(glData.RTSGame).Dice.Dice_Other(0) <> 0 Then
                doit = False
            End If
        End If

        ' All four slots are freed first, so this die is the only one that the tick animation and
        ' SetFinalDice will update.
        ClearDiceNames()
        Dim sNAme As String = "AB"
        glGame(glData.RTSGame).Dice.ID(1) = 1
        glGame(glData.RTSGame).Dice.WhichDice(1) = "B"

        glDiceImage(1) = New Image
        Dim Imgsrc As String
        Dim btmImage As BitmapImage
        Imgsrc = GetDiceHolder("B")
        btmImage = New BitmapImage(New Uri(Imgsrc))
        With glDiceImage(1)
            .Source = btmImage
            .Name = sNAme
            ' The style is looked up before the image joins stk, so DisplayImage has to be found
            ' outside the window's element tree, for example among the application resources.
            .Style = .FindResource("DisplayImage")
            .HorizontalAlignment = HorizontalAlignment.Center
            .Margin = New Thickness(2, 0, 2, 0)
            .Height = RowHeight
            .MaxHeight = RowHeight
            ' Only a clickable die gets the "Y" Tag; OnDice_Click ignores any click on an element
            ' whose Tag is empty.
            If doit Then
                AddHandler .MouseDown, AddressOf OnDice_Click
                .Tag = "Y"
            End If
        End With
        stk.Children.Add(glDiceImage(1))
    End Sub

    ''' <summary>
    ''' Shows two dice in slots 1 and 2, red then white, taken in two-character pieces from the name
    ''' string "ARAW". NeedCheck leaves both unclickable once Dice_Other(0) is non-zero.
    ''' </summary>
    Sub SetARAWDice(stk As StackPanel, rowheight As Integer, Optional NeedCheck As Boolean = False)
        Dim doit As Boolean = True
        If NeedCheck Then
            If glGame(glData.RTSGame).Dice.Dice_Other(0) <> 0 Then
                doit = False
            End If
        End If
        ClearDiceNames()

        For i As Integer = 1 To 2
            ' For i = 1 Mid returns "AR" and for i = 2 it returns "AW"; the last letter, "R" or
            ' "W", picks the colour and is stored in WhichDice so later faces keep that colour.
            Dim sNAme As String = Mid("ARAW", 1 + (i - 1) * 2, 2)
            glGame(glData.RTSGame).Dice.ID(i) = i
            glGame(glData.RTSGame).Dice.WhichDice(i) = Right(sNAme, 1)
            Dim Imgsrc As String
            Dim btmImage As BitmapImage
            Imgsrc = GetDiceHolder(Right(sNAme, 1))
            glDiceImage(i) = New Image
            btmImage = New BitmapImage(New Uri(Imgsrc))
            With glDiceImage(i)
                .Source = btmImage
                If doit Then
                    .Tag = "Y"
                    AddHandler .MouseDown, AddressOf OnDice_Click
                End If
                .Name = sNAme
                .Style = .FindResource("DisplayImage")
                .HorizontalAlignment = HorizontalAlignment.Center
                .Margin = New Thickness(2, 0, 2, 0)
                .Height = rowheight
                .MaxHeight = rowheight
            End With
            stk.Children.Add(glDiceImage(i))
        Next i
    End Sub

    ''' <summary>
    ''' Adds one die named sN to stk in the first free slot from 1 to 4; the last character of sN is
    ''' the colour code, so "Pitch_R" gives a red die. ShowDice calls this once for each non-empty
    ''' name.
    ''' </summary>
    Sub AddDiceNew(sN As String, stk As StackPanel)
        Dim bmpImage As BitmapImage
        Dim sImgSrc As String = ""

        ' This reset runs before the Auto check, so a "Fielder_B" die clears the stored fielder
        ' roll even in an auto game where nothing is drawn, and SetFielderDie will then draw a new
        ' value.
        If sN = "Fielder_B" Then glGame(glData.RTSGame).Dice.FielderDie = 0
        If glGame(glData.RTSGame).Auto Then Exit Sub
        Dim i As Integer
        ' The first slot with ID 0 is claimed by writing its own number into it; if all four are
        ' taken, i stays 0 and slot 0 is used.
        For n As Integer = 1 To 4
            If glGame(glData.RTSGame).Dice.ID(n) = 0 Then
                glGame(glData.RTSGame).Dice.ID(n) = n
                i = n
                Exit For
            End If
        Next
        glDiceImage(i) = New Image
        Dim img = glDiceImage(i)
        sImgSrc = GetDiceHolder(Right(sN, 1))
        glGame(glData.RTSGame).Dice.WhichDice(i) = Right(sN, 1)
        bmpImage = New BitmapImage(New Uri(sImgSrc))
        img.Source = bmpImage
        img.Tag = "Y"
        img.Name = sN
        img.Style = img.FindResource("DisplayImage")
        img.Margin = New Thickness(3, 0, 3, 0)
        ' The height is a twentieth of the window's current height, so the dice scale with the
        ' window.
        img.MaxHeight = glSeasonW.ActualHeight / 20
        AddHandler img.MouseDown, AddressOf OnDice_Click
        stk.Children.Add(glDiceImage(i))
        ' A Z index of 99 keeps the die above the other children of the panel.
        Panel.SetZIndex(glDiceImage(i), 99)
    End Sub

    ''' <summary>
    ''' Click handler that reloads every unfinished game and then the schedule and, while
    ''' glRTS.InProgress, the glRTS state from the season folder, then rebuilds the screen for the
    ''' current game. StoreEmergency writes the same two files with LSBinary's last argument set to
    ''' False.
    ''' </summary>
    Public Sub EmergencyReLoad(sender As Object, e As MouseButtonEventArgs)
        Dim clickedItem As Object = DirectCast(e.Source, FrameworkElement).Tag
        ' The Tag is a one-shot guard: it is emptied at once, so a second click on the same
        ' element before the reload ends does nothing.
        If clickedItem = "" Then Exit Sub
        CType(e.Source, FrameworkElement).Tag = ""
        Game_Control.HideEmergency()
        Dim iSave As Integer = glData.RTSGame
        ' glData.RTSGame itself is the loop counter, because LoadGame and the other helpers read
        ' the current game from it. The saved index is put back afterwards so the screen returns
        ' to the game the user was watching.
        For glData.RTSGame = 0 To glGA.Count - 1
            If glGA(glData.RTSGame).Over Then Continue For
            File_LoadSave.LoadGame(glGA(glData.RTSGame).id, glData.RTSGame)
        Next
        glData.RTSGame = iSave
        LSBinary(glScheduleDB, glUserPath & "seasons\" & Trim(glYear) & "\Schedule.re4", True)
        If glRTS.InProgress Then
            LSBinary(glRTS, glUserPath & "seasons\" & Trim(glYear) & "\RTS.re4", True)
        End If
        ' Restores the option panels, dice grid and field that the final-score view may have
        ' hidden, and collapses bdr_final.
        glSeasonW.stk_batoptions.Visibility = Visibility.Visible
        glSeasonW.stk_pitchoptions.Visibility = Visibility.Visible
        glSeasonW.grd_dice.Visibility = Visibility.Visible
        glSeasonW.cnvField.Visibility = Visibility.Visible
        glSeasonW.bdr_final.Visibility = Visibility.Collapsed

        Display_Field.ClearFieldChildren(False, False)
        Game_Control.DisplayNewAB(False, False, True)
        Display_Replay_Network.DisplayReplayNetwork()
        glSeasonW.stk_Chartbook.Children.Clear()
        ' Lock is set before SetForNextAction, so no click is acted on while the screen is
        ' rebuilt; LockSub and KeyCount are cleared only after that call.
        glData.Lock = True
        ClearPitchOptionHighlight()
        SetForNextAction()
        glData.LockSub = False
        glData.KeyCount = 0
    End Sub

    ''' <summary>
    ''' Handler for clickable dice. It goes on only when the clicked element's Tag is non-empty and
    ''' glData.Lock is off, empties the Tag so the click counts once, and calls SetForNextAction
    ''' unless the current game is over.
    ''' </summary>
    Public Sub OnDice_Click(sender As Object, e As MouseButtonEventArgs)
        Dim clickedItem As Object = DirectCast(e.Source, FrameworkElement).Tag
        With CType(e.Source, FrameworkElement)
        ' Marking the event handled stops the MouseDown from being handled again by parent
        ' elements.
        e.Handled = True
        If glData.DoNothing Then Exit Sub
        ' LockSub is set even when the click is then rejected because Lock is on.
        glData.LockSub = True
        If glData.Lock Then Exit Sub
        If clickedItem <> "" And Not glData.Lock Then
            .Tag = ""
            If glGA(glData.RTSGame).Over Then Exit Sub
            If iSNotColReroll() = False Then TestNewFreeze(1, glGame(glData.RTSGame).Needed)
            SetForNextAction()

        End If
        End With
    End Sub

    ''' <summary>
    ''' Picks the next step from Needed on the current game: 9 starts a new at-bat, 10 a new inning,
    ''' and any other value sets up the cards and rolls the next pitch. A finished game shows the
    ''' final display instead. NoRTS skips PlayRTS and the replay network refresh, and bOver is
    ''' passed to SetNewAB only when NoRTS is False.
    ''' </summary>
    Sub SetForNextAction(Optional NoRTS As Boolean = False, Optional bOver As Boolean = False)
        If iSNotColReroll() = False Then TestNewFreeze(2, glGame(glData.RTSGame).Needed)
        ClearPitchOptionHighlight()
        If iSNotColReroll() = False Then TestNewFreeze(3, glGame(glData.RTSGame).Needed)
        ' Checked first, so a finished game never reaches the at-bat or pitch setup below.
        If glGA(glData.RTSGame).Over Then
            Game_Control.SetFieldIcons()
            If Not NoRTS Then Display_Replay_Network.DisplayReplayNetwork()
            Display_Final.DisplayFinal(False)
            Exit Sub
        End If
        Select Case glGame(glData.RTSGame).Needed
            Case 9
                Game_Control.HideEmergency()
                ' RTSPitches starts at 1 and grows by the size of a negative Delay for the slot
                ' one above the game index: Delay(RTSGame + 1) = -2 gives 1 - (-2) = 3.
                If Not NoRTS And glRTS.NoGames > 0 Then
                    glRTS.RTSPitches = 1
                    If glRTS.Delay(glData.RTSGame + 1) < 0 Then
                        glRTS.RTSPitches -= glRTS.Delay(glData.RTSGame + 1)
                    End If
                    PlayRTS()
                End If
                PlayTopBottom()
                If NoRTS Then
                    Game_Control.SetNewAB(False, False)
                Else
                    Game_Control.SetNewAB(bOver, False)
                End If
                If Not NoRTS Then Display_Replay_Network.DisplayReplayNetwork()
                ' With AutoContinue nothing is saved and Lock is left as it is; otherwise the
                ' games are saved through StoreEmergency and input is unlocked.
                If glGame(glData.RTSGame).AutoContinue = True Then
                Else
                    StoreEmergency()
                    glData.CanSub = True
                    glData.Lock = False
                End If
            ' Needed 10 is handled like 9, but SetNewInning runs first and the at-bat display is
            ' redrawn with DisplayNewAB after SetNewAB.
            Case 10
                Game_Control.HideEmergency()
                If Not NoRTS And glRTS.NoGames > 0 Then
                    glRTS.RTSPitches = 1
                    If glRTS.Delay(glData.RTSGame + 1) < 0 Then
                        glRTS.RTSPitches -= glRTS.Delay(glData.RTSGame + 1)
                    End If
                    PlayRTS()
                End If
                Game_Control.SetNewInning()
                Game_Control.SetNewAB(False, False)
                Game_Control.DisplayNewAB(False, True, False)
                If Not NoRTS Then Display_Replay_Network.DisplayReplayNetwork()
                If glGame(glData.RTSGame).AutoContinue = True Then
                Else
                    StoreEmergency()
                    glData.CanSub = True
                    glData.Lock = False
                End If
            Case Else
                ' Substitutions are turned off while a pitch is being set up and rolled.
                glData.CanSub = False
                If iSNotColReroll() = False Then TestNewFreeze(4, glGame(glData.RTSGame).Needed)
                'Set Batter Card
                ShowBatCard(1, fGetBatter(glGame(glData.RTSGame).Bat).ID, False, Nothing, Nothing, Nothing)
                'set pitcher card
                ShowPitchCard(1, fGetPitcher(1 - glGame(glData.RTSGame).Bat, -1).id, fGetTiredNote(), Nothing, Nothing, Nothing, glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp)
                glSeasonW.sv_Chartbook.Visibility = Visibility.Visible
                glSeasonW.bdr_matchup.Visibility = Visibility.Collapsed
                If iSNotColReroll() = False Then TestNewFreeze(5, glGame(glData.RTSGame).Needed)
                ' Needed = 1 is the start-of-pitch value that SetStartOfPitchDice sets. Only then
                ' are the scoreboard, both lineups, both cards and the field refreshed, the AI
                ' given its pre-pitch turn, and Lock set so clicks wait for the dice.
                If glGame(glData.RTSGame).Needed = 1 Then
                    If Not glGame(glData.RTSGame).Auto And Not glGame(glData.RTSGame).Input Then glSeasonW.stk_Chartbook.Children.Clear()
                    If iSNotColReroll() = False Then TestNewFreeze(6, -99)
                    Display_Scoreboard.DisplayScoreboard()
                    Display_Lineup.DisplayLineup(0, False)
                    Display_Lineup.DisplayLineup(1, False)
                    ShowBatCard(1, fGetBatter(glGame(glData.RTSGame).Bat).ID, False, Nothing, Nothing, Nothing)
                    'set pitcher card
                    ShowPitchCard(1, fGetPitcher(1 - glGame(glData.RTSGame).Bat, -1).id, fGetTiredNote(), Nothing, Nothing, Nothing, glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp)
                    Display_Field.UpdateFieldAB()
                    If glUserOptions.ShowMatchup Then Display_Batter_Pitcher.ShowBPMatchup()
                    If iSNotColReroll() = False Then TestNewFreeze(7, -99)
                    ' DoEvents lets pending window work run, so the refreshed panels are drawn
                    ' before AIPrePitch starts.
                    DoEvents()
                    If iSNotColReroll() = False Then TestNewFreeze(8, -99)
                    AI_DuringGGame.AIPrePitch()
                    glData.Lock = True
                End If
                TestNewFreeze(51, glGame(glData.RTSGame).Needed)
                ' When Subbing.StopPitch is set the pitch is not rolled: the flag is cleared, the
                ' at-bat is redrawn and Lock is released, leaving the next step to the user.
                If Not glGame(glData.RTSGame).Subbing.StopPitch Then
                    TestNewFreeze(52, glGame(glData.RTSGame).Needed)
                    glData.Lock = True
                    TestNewFreeze(53, glGame(glData.RTSGame).Needed)
                    If iSNotColReroll() = False Then TestNewFreeze(9, -99)
                    ' The option panels are hidden while the dice roll; Dice_Animation_Start
                    ' either starts the timer or resolves the pitch straight away.
                    SetAnimation()
                    If iSNotColReroll() = False Then TestNewFreeze(10, -99)
                    glSeasonW.stk_pitchoptions.Visibility = Visibility.Hidden
                    glSeasonW.stk_batoptions.Visibility = Visibility.Hidden
                    If iSNotColReroll() = False Then TestNewFreeze(11, -99)
                    Dice_Animation_Start()
                    If iSNotColReroll() = False Then TestNewFreeze(99, -99)
                Else
                    TestNewFreeze(999, glGame(glData.RTSGame).Needed)
                    glGame(glData.RTSGame).Subbing.StopPitch = False
                    Game_Control.DisplayNewAB(False, False, False)
                    glData.Lock = False
                End If
                TestNewFreeze(100, glGame(glData.RTSGame).Needed)
        End Select
    End Sub

    ''' <summary>
    ''' Runs after Action_Baseball to choose what follows a roll. An automatic reroll for the team
    ''' in pitch.ReRollTeam starts the dice again after a pause; a pending chartbook option in
    ''' online play is matched with the choice received from the opponent; when neither a reroll nor
    ''' an option is pending, EndOfPitchStuff closes the pitch.
    ''' </summary>
    Sub FallThrough()

        If glGame(glData.RTSGame).AutoOptions.AutoReRoll(glGame(glData.RTSGame).pitch.ReRollTeam) And glGame(glData.RTSGame).pitch.NeedReRoll > 0 Then
            ' Sleep blocks the calling thread for one second, so the screen pauses before the
            ' reroll begins.
            System.Threading.Thread.Sleep(1000)
            Dice_Animation_Start()
        ElseIf glGame(glData.RTSGame).pitch.CBOption > 0 Then
            'Since at Chartbook Options
            If glInternet.Connected Then
                'if this team in at bat and a fielding position
                If glGame(glData.RTSGame).pitch.OptionTeam = glGame(glData.RTSGame).Bat And AmIFieldingTeam() Then
                    'already Received the option the other game
                    If glInternet.OptionReceived > 0 Then
                        ' This is the case where the option belongs to the batting team and this
                        ' side is fielding, so the opponent chooses. A choice that has already
                        ' arrived is applied with FinishOption; otherwise WaitOption is set and
                        ' nothing more happens here.
                        glGame(glData.RTSGame).pitch.OptionSelected = glInternet.OptionReceived
                        FinishOption()
                    Else
                        'need to Wait for the option
                        glInternet.WaitOption = True
                    End If
                End If
                'if this team in at bat and a batting position
                If glGame(glData.RTSGame).pitch.OptionTeam = 1 - glGame(glData.RTSGame).Bat And AmIBattingTeam() Then
                    'already Received the option the other game
                    If glInternet.OptionReceived > 0 Then
                        ' Mirror case: the option belongs to the fielding team and this side is
                        ' batting, so again the choice comes from the opponent.
                        glGame(glData.RTSGame).pitch.OptionSelected = glInternet.OptionReceived
                        FinishOption()
                    Else
                        'need to Wait for the option
                        glInternet.WaitOption = True
                    End If
                End If
            End If
        Else
            ' Reached when no automatic reroll is due and CBOption is not positive. The pitch ends
            ' only when NeedReRoll and CBOption are both 0; a manual reroll that is still pending
            ' leaves the pitch open.
            If glGame(glData.RTSGame).pitch.NeedReRoll = 0 And glGame(glData.RTSGame).pitch.CBOption = 0 Then
                EndOfPitchStuff()
            Else
                If iSNotColReroll() = False Then TestNewFreeze(31, -99)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when a substitution is needed before the pitch can be rolled, or when Input
    ''' mode is on. Batting gaps (batter, or a runner on first to third, gone) count when the
    ''' batting side does not auto-sub or AIOverRideB is set, and online only if this side is not
    ''' fielding. Fielding gaps (pitcher or a fielder gone) follow the same rule with AIOverRideP
    ''' and the batting check. A block in a non-auto game also empties g_pitchoptions.
    ''' </summary>
    Function BlockDice() As Boolean
        BlockDice = False
        If glGame(glData.RTSGame).AutoOptions.AutoSub(glGame(glData.RTSGame).Bat) = False Or (glData.AIOverRideB) Then
            If glInternet.Connected = False Or AmIFieldingTeam() = False Then
                If fBatterGone() Then BlockDice = True
                If fRunnerGone(1) Then BlockDice = True
                If fRunnerGone(2) Then BlockDice = True
                If fRunnerGone(3) Then BlockDice = True
            End If
        End If

        If glGame(glData.RTSGame).AutoOptions.AutoSub(1 - glGame(glData.RTSGame).Bat) = False Or (glData.AIOverRideP) Then
            If glInternet.Connected = False Or AmIBattingTeam() = False Then
                If fPitcherGone(1 - glGame(glData.RTSGame).Bat) Then BlockDice = True
                If fFielderGone() Then BlockDice = True
            End If
        End If

        If glGame(glData.RTSGame).Input Then
            BlockDice = True
        End If

        'This stops the pitch engine.
        If glGame(glData.RTSGame).Auto = False And BlockDice Then glSeasonW.FindName("g_pitchoptions").Children.clear
    End Function

    ''' <summary>
    ''' Clears the dice and reroll panels and fills stk_dice with what the pitch needs first. Online
    ''' checks can stop early; a needed substitution shows a notice; online play may show WINDUP or
    ''' Send Substitution; otherwise the dice, or the rare play, steal, walk or bunt options,
    ''' appear. Only that last branch sets Needed, KeyCount and glData.Lock, with Lock taken from
    ''' the argument.
    ''' </summary>
    Sub SetStartOfPitchDice(Optional Lock As Boolean = False)
        glSeasonW.stk_iconsnew.Visibility = Visibility.Visible
        glSeasonW.stk_Icon2.Visibility = Visibility.Visible
        ISStealing()

        glData.UnLockSub = False
        With glSeasonW
            .stk_ReRolls.Children.Clear()
            .stk_dice.Children.Clear()
            If glGA(glData.RTSGame).Over Then
            Else
                .stk_dice.Visibility = Visibility.Visible
            End If
        End With
        ' Online, nothing is built until both players are on the game screen.
        If Not glInternet.OnGameScreenBoth And glInternet.Connected Then Exit Sub
        If glInternet.Connected Then
            ' Before the windup the batting side gets no options, and after it the fielding side
            ' gets none until StartPlay is set; in both cases their option panels are emptied.
            If Not glInternet.Windup And AmIBattingTeam() Then
                glSeasonW.stk_batoptions.Children.Clear()
                glSeasonW.stk_pitchoptions.Children.Clear()
                Exit Sub
            End If
            If Not glInternet.StartPlay And glInternet.Windup And AmIFieldingTeam() Then
                glSeasonW.stk_batoptions.Children.Clear()
                glSeasonW.stk_pitchoptions.Children.Clear()
                Exit Sub
            End If
        End If

        If BlockDice() Then
            ' UnLockSub is set with the notice, so substitutions are allowed while it shows.
            AddStkTB(glSeasonW.stk_dice, " Substitution Required ", 0, "BX---", "To Make Sub:Click on player circle or displayed icon")
            ShowPitchOptions()
            glData.UnLockSub = True
        ElseIf glInternet.Connected And Not glInternet.Windup And AmIFieldingTeam() Then  'Windup
            ' Tag 13 leads OnPitchOption_Click to OnWindup_Click, which clears the panel and sends
            ' the windup.
            glSeasonW.stk_dice.Children.Add(AddPitchOption("WINDUP", 13, False))
            glSeasonW.stk_dice.Visibility = Visibility.Visible
            glSeasonW.grd_dice.Visibility = Visibility.Visible
            ShowPitchOptions()
        ElseIf glInternet.Connected And Not glInternet.Windup And AmIBattingTeam() Then
            Exit Sub
        ElseIf glInternet.Connected And glInternet.SubString <> "" And AmIBattingTeam() Then
            AddStkTB(glSeasonW.stk_dice, " Send Substitution ", 0, "BXH---", "Send Subs:Opponent can react to subs")
            glData.UnLockSub = True
        Else
            ' A positive AutoPitch shows only a text label; TestRare, outside auto games, shows
            ' two "Rare" dice with Needed 40.
            If glGame(glData.RTSGame).AutoPitch > 0 Then
                AddStkTB(glSeasonW.stk_dice, " Rare Play Event ", 0, "BX-!", "")
            ElseIf glUserOptions.TestRare And Not glGame(glData.RTSGame).Auto Then
                glGame(glData.RTSGame).Needed = 40
                ClearDiceDisplay()
                ShowDice("Rare_R", "Rare_W", "")
            ElseIf glGame(glData.RTSGame).Stealing Then
                ShowPitchOptions()
                ClearPitchOptionHighlight()
                glSeasonW.stk_dice.Children.Add(AddPitchOption("STEAL", 6, False))
                Game_Control.ShowEmergency()
            ElseIf glGame(glData.RTSGame).ThisPBP.IBB Then
                ' Tag 1 sends a click on the walk button straight to SetForNextAction.
                glSeasonW.stk_dice.Children.Add(AddPitchOption("Intentional Walk", 1, False))
                Game_Control.ShowEmergency()
                ShowPitchOptions()
            ElseIf glGame(glData.RTSGame).ThisPBP.Bunt Then
                Game_Control.ShowEmergency()
                ShowBunt(1)
            Else
                ShowStartofPitchOptions()
            End If

            ' Needed is 1 for a normal pitch and 29 during a steal; under TestRare it goes back to
            ' 40, overriding the 1 set just before.
            glGame(glData.RTSGame).Needed = 1
            If glGame(glData.RTSGame).Stealing Then glGame(glData.RTSGame).Needed = 29
            If iSNotColReroll() = False Then TestNewFreeze(888, -99)
            If glUserOptions.TestRare And Not glGame(glData.RTSGame).Auto Then glGame(glData.RTSGame).Needed = 40
            glData.Lock = Lock
            glData.KeyCount = 0
        End If
    End Sub

    ''' <summary>
    ''' Picks the dice for the start of a pitch. Because And binds tighter than Or, the first branch
    ''' runs for ReRoll_Col4, ReRoll_Col3, or ReRoll_Col5 without Col5New; it shows one blue die and
    ''' the reroll table for column 3, else 4, else 5. ReRoll_Col5 with Col5New shows red and white
    ''' dice with the action chart; otherwise red, white and blue dice appear.
    ''' </summary>
    Sub ShowStartofPitchOptions()
        glSeasonW.stk_dice.Children.Clear()

        If glGame(glData.RTSGame).ReRoll_Col4 Or glGame(glData.RTSGame).ReRoll_Col5 And glSeasonOptions.Col5New = False Or glGame(glData.RTSGame).ReRoll_Col3 Then
            Game_Control.ShowEmergency()
            ShowDice("Pitch_B", "", "")
            TestNewFreeze(0, -99)
            If glGame(glData.RTSGame).ReRoll_Col3 Then
                ShowColRerollTableNew(3)
            ElseIf glGame(glData.RTSGame).ReRoll_Col4 Then
                ShowColRerollTableNew(4)
            Else
                ShowColRerollTableNew(5)
            End If
        ElseIf glGame(glData.RTSGame).ReRoll_Col5 And glSeasonOptions.Col5New Then
            DisplayActionChart(True, False)
            ShowDice("Pitch_R", "Pitch_W", "")
        Else
            ShowDice("Pitch_R", "Pitch_W", "Pitch_B")
        End If
        glSeasonW.stk_dice.Visibility = Visibility.Visible
        glSeasonW.grd_dice.Visibility = Visibility.Visible
        ShowPitchOptions()
    End Sub

    ''' <summary>
    ''' Empties the dice panel and goes straight to SetForNextAction, with no Tag or Lock checks.
    ''' </summary>
    Public Sub OnAutoPitch_Click(sender As Object, e As MouseButtonEventArgs)
        Dim clickedItem As Object = DirectCast(sender, FrameworkElement).Tag
        e.Handled = True
        glSeasonW.stk_dice.Children.Clear()
        SetForNextAction()
    End Sub

    ''' <summary>
    ''' Removes the Send Substitution button and sends the pending substitutions to the opponent.
    ''' </summary>
    Public Sub OnSendSub_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        glSeasonW.stk_dice.Children.Clear()
        SendInternetSub()
    End Sub

    Sub OnWindup_Click()
        glSeasonW.stk_dice.Children.Clear()
        SendWindup()
    End Sub

    ''' <summary>
    ''' Handler for the borders built by AddPitchOption; the border's Tag, a number kept as text,
    ''' picks the action. The Tag is emptied first so each border acts once, and clicks are dropped
    ''' while DoNothing or Lock is set. Tags 6 to 9 resolve the pitch, 10 ends the play, 1 moves on,
    ''' 2 to 5, 11 and 12 change batting choices, and 13 sends the windup.
    ''' </summary>
    Public Sub OnPitchOption_Click(sender As Object, e As MouseButtonEventArgs)
        Dim clickedItem As Object = DirectCast(sender, FrameworkElement).Tag
        If clickedItem = "" Then Exit Sub
        ' The cast needs a Border sender, which every element built by AddPitchOption is.
        CType(sender, Border).Tag = ""
        glData.CanSub = False
        e.Handled = True
        If glData.DoNothing Then Exit Sub
        glData.LockSub = True
        If glData.Lock Then Exit Sub
        Select Case Val(clickedItem)
            Case 13
                OnWindup_Click()
                Exit Sub
            ' Tags 7, 8 and 9 clear Col35No and StopPitch, lock input, hide both icon panels and
            ' resolve the pitch with Action_Baseball and FallThrough, without the dice animation;
            ' tags 8 and 9 also empty the dice panel first.
            Case 7
                ' Col35No, Needed and NeedReRoll are passed to TestFreeze as text before Col35No
                ' is reset.
                TestFreeze("Col 3 35No=" & Format(glGame(glData.RTSGame).pitch.Col35No))
                TestFreeze("Col 3 Needed=" & Format(glGame(glData.RTSGame).Needed))
                TestFreeze("Col 3 Reroll=" & Format(glGame(glData.RTSGame).pitch.NeedReRoll))
                glData.Lock = True
                With glSeasonW.stk_iconsnew
                    .Children.Clear()
                    .Visibility = Visibility.Hidden
                End With
                glGame(glData.RTSGame).Subbing.StopPitch = False
                glSeasonW.stk_Icon2.Children.Clear()
                glSeasonW.stk_Icon2.Visibility = Visibility.Hidden

                glGame(glData.RTSGame).pitch.Col35No = 0
                ClearPitchOptionHighlight()

                Action_Baseball()
                FallThrough()
            Case 8
                TestFreeze("Col 4 35No=" & Format(glGame(glData.RTSGame).pitch.Col35No))
                TestFreeze("Col 4 Needed=" & Format(glGame(glData.RTSGame).Needed))
                TestFreeze("Col 4 Reroll=" & Format(glGame(glData.RTSGame).pitch.NeedReRoll))
                glSeasonW.stk_dice.Children.Clear()

                glGame(glData.RTSGame).pitch.Col35No = 0
                glData.Lock = True
                glGame(glData.RTSGame).Subbing.StopPitch = False
                With glSeasonW.stk_iconsnew
                    .Children.Clear()
                    .Visibility = Visibility.Hidden
                End With
                glSeasonW.stk_Icon2.Children.Clear()
                glSeasonW.stk_Icon2.Visibility = Visibility.Hidden

                ClearPitchOptionHighlight()

                Action_Baseball()
                FallThrough()
            Case 9
                glSeasonW.stk_dice.Children.Clear()
                glGame(glData.RTSGame).pitch.Col35No = 0
                glGame(glData.RTSGame).Subbing.StopPitch = False
                glData.Lock = True
                ClearPitchOptionHighlight()
                With glSeasonW.stk_iconsnew
                    .Children.Clear()
                    .Visibility = Visibility.Hidden
                End With
                glSeasonW.stk_Icon2.Children.Clear()
                glSeasonW.stk_Icon2.Visibility = Visibility.Hidden

                Action_Baseball()
                FallThrough()
            ' Online, the end of a play needs both sides: "#EOP" is sent and EndPlayMe set, and
            ' only if EndPlayHim is already set does the play clear and move on, with the server
            ' then saving the game. Otherwise the end-of-play menu is removed and this side waits.
            Case 10
                If glInternet.Connected Then
                    SendMessage("#EOP")
                    glInternet.EndPlayMe = True
                    If glInternet.EndPlayHim Then
                        ClearInternetPlay()
                        glData.LockSub = False
                        SetForNextAction()
                        If glInternet.AmIServer Then SaveInternetGame()
                    Else
                        ClearPitchOptionHighlight()
                        'Remove End of Play Menu
                        glSeasonW.stk_ReRolls.Children.Clear()
                        glSeasonW.stk_dice.Children.Clear()
                    End If
                Else
                    glData.LockSub = False
                    SetForNextAction()
                End If
            Case 1
                SetForNextAction()
            ' Tag 6 (the STEAL button) resolves the pitch like 7 to 9 but leaves Col35No
            ' unchanged.
            Case 6
                glSeasonW.stk_dice.Children.Clear()
                glData.Lock = True
                With glSeasonW.stk_iconsnew
                    .Children.Clear()
                    .Visibility = Visibility.Hidden
                End With
                glGame(glData.RTSGame).Subbing.StopPitch = False
                glSeasonW.stk_Icon2.Children.Clear()
                glSeasonW.stk_Icon2.Visibility = Visibility.Hidden

                ClearPitchOptionHighlight()

                Action_Baseball()
                FallThrough()
            ' Bunt buttons: tags 2, 3 and 4 stand for BuntType 1, 2 and 3. Clicking the bunt
            ' already chosen turns bunting off and clears the field; any other tag turns it on and
            ' clears hit-and-run. With BuntType 2, tag 3 turns bunting off and tag 4 switches to
            ' BuntType 3. The dice are rebuilt afterwards.
            Case 2, 3, 4
                glSeasonW.stk_dice.Children.Clear()
                If glGame(glData.RTSGame).pitch.BuntType = Val(clickedItem) - 1 Then
                    glGame(glData.RTSGame).ThisPBP.Bunt = False
                    ClearFieldChildren(False, False)
                Else
                    glGame(glData.RTSGame).ThisPBP.Bunt = True
                End If

                If glGame(glData.RTSGame).ThisPBP.Bunt Then
                    glGame(glData.RTSGame).pitch.BuntType = Val(clickedItem) - 1
                    glGame(glData.RTSGame).ThisPBP.HR = False
                Else
                    glGame(glData.RTSGame).pitch.BuntType = 0
                End If

                SetPitchOptionHighlight()
                SetStartOfPitchDice()
            Case 5
                ' Tag 5 toggles hit-and-run; turning it on cancels any bunt.
                glGame(glData.RTSGame).ThisPBP.HR = Not glGame(glData.RTSGame).ThisPBP.HR
                If glGame(glData.RTSGame).ThisPBP.HR Then
                    glGame(glData.RTSGame).ThisPBP.Bunt = False
                    glGame(glData.RTSGame).pitch.BuntType = 0
                End If
                SetPitchOptionHighlight()
            Case 11
                ' Tag 11 toggles the intentional walk, and SetStartOfPitchDice rebuilds the panel
                ' so the walk button replaces the dice or the dice return.
                glGame(glData.RTSGame).ThisPBP.IBB = Not glGame(glData.RTSGame).ThisPBP.IBB
                SetPitchOptionHighlight()
                SetStartOfPitchDice()
            Case 12
                ' Tag 12 cycles the batting team's Mode 0, 1, 2, 0; GetTBCStrategy names these
                ' Normal, GFI and Safe.
                glGame(glData.RTSGame).Mode(glGame(glData.RTSGame).Bat) += 1
                If glGame(glData.RTSGame).Mode(glGame(glData.RTSGame).Bat) = 3 Then glGame(glData.RTSGame).Mode(glGame(glData.RTSGame).Bat) = 0
                SetPitchOptionHighlight()
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Saves every unfinished game and updates its schedule entry, then writes the schedule and,
    ''' while glRTS.InProgress, the glRTS state to the season folder. Nothing is saved for an auto
    ''' or auto-continue game. Like EmergencyReLoad it loops with glData.RTSGame as the counter and
    ''' restores it afterwards.
    ''' </summary>
    Sub StoreEmergency()
        If glGame(glData.RTSGame).Auto = True Or glGame(glData.RTSGame).AutoContinue = True Then Exit Sub
        Dim isave As Integer = glData.RTSGame
        For glData.RTSGame = 0 To glGA.Count - 1
            If Not glGA(glData.RTSGame).Over Then
                SaveGame(glGA(glData.RTSGame).id, glData.RTSGame)
                UpdateScheduleSave(glData.RTSGame)
            End If
        Next
        glData.RTSGame = isave
        LSBinary(glScheduleDB, glUserPath & "seasons\" & Trim(glYear) & "\Schedule.re4", False)
        If glRTS.InProgress Then
            LSBinary(glRTS, glUserPath & "seasons\" & Trim(glYear) & "\RTS.re4", False)
        End If
    End Sub


    ''' <summary>
    ''' Handler for the batting buttons. Its tags follow the indexes that ShowOptionIcons uses: 1
    ''' decision mode, 2 hit-and-run, 3 to 5 bunt, sacrifice and squeeze (BuntType 1 to 3), and 6
    ''' intentional walk. Hit-and-run, any bunt and the walk cancel one another when switched on.
    ''' </summary>
    Public Sub OnBatOption_Click(sender As Object, e As RoutedEventArgs)
        Dim clickedItem As Object = DirectCast(sender, FrameworkElement).Tag
        e.Handled = True
        Select Case Val(clickedItem)
            Case 3, 4, 5
                ' The same toggle rule as in OnPitchOption_Click, with an offset of 2: tag 4 gives
                ' BuntType 2, and picking it again turns bunting off. A sacrifice with a runner on
                ' third also sets BuntHold3.
                If glGame(glData.RTSGame).pitch.BuntType = Val(clickedItem) - 2 Then
                    glGame(glData.RTSGame).ThisPBP.Bunt = False
                    glGame(glData.RTSGame).pitch.BuntHold3 = False
                Else
                    glGame(glData.RTSGame).ThisPBP.Bunt = True
                    glGame(glData.RTSGame).pitch.BuntHold3 = False
                End If
                If glGame(glData.RTSGame).ThisPBP.Bunt Then
                    glGame(glData.RTSGame).ThisPBP.IBB = False
                    glGame(glData.RTSGame).pitch.BuntType = Val(clickedItem) - 2
                    If glGame(glData.RTSGame).pitch.BuntType = 2 And glGame(glData.RTSGame).Bases(3) > 0 Then glGame(glData.RTSGame).pitch.BuntHold3 = True
                    glGame(glData.RTSGame).ThisPBP.HR = False
                Else
                    glGame(glData.RTSGame).pitch.BuntType = 0
                    glGame(glData.RTSGame).pitch.BuntHold3 = False
                End If
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 0
            Case 2
                glGame(glData.RTSGame).ThisPBP.HR = Not glGame(glData.RTSGame).ThisPBP.HR
                If glGame(glData.RTSGame).ThisPBP.HR Then
                    glGame(glData.RTSGame).ThisPBP.IBB = False
                    glGame(glData.RTSGame).ThisPBP.Bunt = False
                    glGame(glData.RTSGame).pitch.BuntType = 0
                    glGame(glData.RTSGame).pitch.BuntHold3 = False
                End If
                SetPitchOptionHighlight()
            Case 6 'IBB
                glGame(glData.RTSGame).ThisPBP.IBB = Not glGame(glData.RTSGame).ThisPBP.IBB
                If glGame(glData.RTSGame).ThisPBP.IBB Then
                    glGame(glData.RTSGame).ThisPBP.Bunt = False
                    glGame(glData.RTSGame).pitch.BuntType = 0
                    glGame(glData.RTSGame).pitch.BuntHold3 = False
                    glGame(glData.RTSGame).ThisPBP.HR = False
                End If
            Case 1 'Decision
                glGame(glData.RTSGame).Mode(glGame(glData.RTSGame).Bat) += 1
                If glGame(glData.RTSGame).Mode(glGame(glData.RTSGame).Bat) = 3 Then glGame(glData.RTSGame).Mode(glGame(glData.RTSGame).Bat) = 0
            Case Else
        End Select

        ' After any choice the field markers are cleared and the dice and icon row are rebuilt, so
        ' the highlights match the new state.
        ClearFieldChildren(False, False)
        SetStartOfPitchDice()
        ShowOptionIcons(1)
    End Sub

    ''' <summary>
    ''' Empties both option panels and g_pitchoptions, then removes from stk_dice each Border whose
    ''' Tag is a positive number, meaning the buttons from AddPitchOption, while dice images and
    ''' labels stay. Does nothing in auto games.
    ''' </summary>
    Sub ClearPitchOptionHighlight()
        If glGame(glData.RTSGame).Auto Then Exit Sub
        glSeasonW.stk_batoptions.Children.Clear()
        glSeasonW.stk_pitchoptions.Children.Clear()
        glSeasonW.FindName("g_pitchoptions").children.clear

        'Loop until no children that have a tag marked different
        With glSeasonW.stk_dice
            Dim bCheck As Boolean = False
            ' The scan restarts after each removal, because removing a child shifts the indexes of
            ' the ones after it; the loop ends after a full pass removes nothing.
            Do
                bCheck = False
                For kk As Integer = 0 To .Children.Count - 1
                    If .Children(kk).GetType.FullName = GetType(Border).FullName Then
                        Dim b As Border = .Children(kk)
                        If Val(b.Tag) > 0 Then
                            .Children.Remove(.Children(kk))
                            bCheck = True
                            Exit For
                        End If
                    End If
                Next
            Loop Until bCheck = False
        End With
    End Sub

    ''' <summary>
    ''' Walks the Borders in g_pitchoptions and outlines in yellow the bunt button whose tag minus 1
    ''' equals BuntType, the hit-and-run button when HR is set and the walk button when IBB is set;
    ''' the rest become transparent. The mode button (tag 12) only has its text refreshed from
    ''' GetTBCStrategy.
    ''' </summary>
    Sub SetPitchOptionHighlight()
        Dim o As Object = glSeasonW.FindName("g_pitchoptions")
        Dim iMax As Integer = o.Children.Count - 1
        For c As Integer = 0 To iMax
            If o.Children(c).GetType.FullName = GetType(Border).FullName Then
                Dim b As Border = o.Children(c)
                If Val(b.Tag) > 0 Then
                    Dim bSet As Boolean = False
                    Select Case Val(b.Tag)
                        Case 2, 3, 4
                            If glGame(glData.RTSGame).pitch.BuntType = Val(b.Tag) - 1 Then bSet = True
                        Case 5
                            bSet = glGame(glData.RTSGame).ThisPBP.HR
                        Case 11
                            bSet = glGame(glData.RTSGame).ThisPBP.IBB
                        Case 12
                            With CType(b.Child, TextBlock)
                                .Text = GetTBCStrategy()
                            End With
                    End Select
                    If bSet Then
                        b.BorderBrush = Brushes.Yellow
                    Else
                        b.BorderBrush = Brushes.Transparent
                    End If
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Builds a clickable rounded Border with a bold centred label, wired to OnPitchOption_Click,
    ''' whose Tag holds the number as text, placed at an optional grid row and column. It takes the
    ''' fielding team's colours (1 - Bat) except for tags 2 to 5 and 12, which take the batting
    ''' team's. The colour index is 1 for team 0 and 0 for team 1. High starts it outlined in
    ''' yellow.
    ''' </summary>
    Function AddPitchOption(Text As String, Tag As Integer, High As Boolean, Optional iRow As Integer = 0, Optional iColumn As Integer = 0) As Border
        Dim Team As Integer = 1 - glGame(glData.RTSGame).Bat
        Select Case Tag
            Case 2, 3, 4, 5, 12
                Team = 1 - Team
        End Select
        Dim b As New Border
        Grid.SetRow(b, iRow)
        Grid.SetColumn(b, iColumn)
        Dim iColor As Integer = 0
        If Team = 0 Then iColor = 1

        ' Only the mode button gets a fixed width, a twenty-second of the window width.
        If Tag = 12 Then b.Width = glSeasonW.ActualWidth / 22
        Dim iColour As Long
        With b
            iColour = glTeamsDB(glGA(glData.RTSGame).Team(Team).id).BackColour(iColor)
            .Background = New SolidColorBrush(Color.FromRgb(fRGB_R(iColour), fRGB_G(iColour), fRGB_B(iColour)))
            ' From here iColour holds the foreground colour, which the label below uses.
            iColour = glTeamsDB(glGA(glData.RTSGame).Team(Team).id).ForeColour(iColor)
            .CornerRadius = New CornerRadius(4)
            .BorderBrush = Brushes.Transparent
            If High Then .BorderBrush = Brushes.Yellow
            .BorderThickness = New Thickness(3, 3, 3, 3)
            .Margin = New Thickness(3, 3, 3, 3)
            .Height = glSeasonW.ActualHeight / 35
            .VerticalAlignment = VerticalAlignment.Center
            .Tag = Format(Tag)
            AddHandler .MouseDown, AddressOf OnPitchOption_Click

        End With
        Dim TB As New TextBlock
        With TB
            .Text = "  " & Text & " "
            .VerticalAlignment = VerticalAlignment.Center
            .Margin = New Thickness(0, 0, 0, 0)
            .Padding = New Thickness(0, 0, 0, 0)
            .FontSize = GetFontSize(12, False)
            .Background = New SolidColorBrush(Colors.Transparent)
            .Foreground = New SolidColorBrush(Color.FromRgb(fRGB_R(iColour), fRGB_G(iColour), fRGB_B(iColour)))
            .FontWeight = FontWeights.Bold
            .TextAlignment = TextAlignment.Center
        End With

        b.Child = TB
        Return b
    End Function

    ''' <summary>
    ''' Recomputes the batting flags BatOptions 1 to 6 and draws them with ShowOptionIcons at
    ''' opacity 0. Online, an option counts only if both players are on the game screen and this
    ''' side is batting; offline, only if the batting side's at-bats are not automatic.
    ''' </summary>
    Sub ShowPitchOptions()
        For i As Integer = 1 To 5
            glGame(glData.RTSGame).BatOptions(i) = False
        Next
        glGame(glData.RTSGame).BatOptions(1) = Not glGame(glData.RTSGame).AutoOptions.AutoAtBat(glGame(glData.RTSGame).Bat)
        If glSeasonOptions.AutoTBC = False Then glGame(glData.RTSGame).BatOptions(1) = False
        Dim bNeed35 As Boolean = False
        Dim iColumnCount As Integer = 0
        Dim bok As Boolean = True
        ' Hit-and-run, option 2, needs a runner on first, an empty third base and BlockHR off.
        If glGame(glData.RTSGame).Bases(1) = 0 Then bok = False
        If glGame(glData.RTSGame).Bases(3) > 0 Then bok = False
        If glInternet.Connected Then
            If Not glInternet.OnGameScreenBoth Then bok = False
            If Not glInternet.OnGameScreenBoth Then bok = False
            If glInternet.AmIClient And glGame(glData.RTSGame).Internet.ClientTeam <> glGame(glData.RTSGame).Bat Then bok = False
            If glInternet.AmIServer And glGame(glData.RTSGame).Internet.ServerTeam <> glGame(glData.RTSGame).Bat Then bok = False
        Else
            If glGame(glData.RTSGame).AutoOptions.AutoAtBat(glGame(glData.RTSGame).Bat) Then bok = False
        End If
        If glGame(glData.RTSGame).BlockHR Then bok = False
        If bok Then
            glGame(glData.RTSGame).BatOptions(2) = True
            iColumnCount = 1
            'this is for Hit N Run.
        End If


        bok = True
        If glInternet.Connected Then
            If Not glInternet.OnGameScreenBoth Then bok = False
            If Not glInternet.OnGameScreenBoth Then bok = False
            If glInternet.AmIClient And glGame(glData.RTSGame).Internet.ClientTeam <> glGame(glData.RTSGame).Bat Then bok = False
            If glInternet.AmIServer And glGame(glData.RTSGame).Internet.ServerTeam <> glGame(glData.RTSGame).Bat Then bok = False
        Else
            If glGame(glData.RTSGame).AutoOptions.AutoAtBat(glGame(glData.RTSGame).Bat) Then bok = False
        End If
        If bok Then
            ' Bunts need fewer than two outs, or two outs with empty bases. Empty bases give
            ' option 3; runners on first and third give 4 and 5; any other case with third
            ' occupied gives 5; the rest give 4. With one out and a runner on second only, option
            ' 4 is set.
            If glGame(glData.RTSGame).Outs < 2 Or (glGame(glData.RTSGame).Outs = 2 And glGame(glData.RTSGame).Bases(1) = 0 And _
               glGame(glData.RTSGame).Bases(2) = 0 And glGame(glData.RTSGame).Bases(3) = 0) Then
                bNeed35 = True
            End If
        End If
        If bNeed35 Then
            If glGame(glData.RTSGame).Bases(1) = 0 And glGame(glData.RTSGame).Bases(2) = 0 And glGame(glData.RTSGame).Bases(3) = 0 Then
                'this is for sac/Squeeze.
                glGame(glData.RTSGame).BatOptions(3) = True
                iColumnCount += 1
            Else
                'This is for bunt
                If glGame(glData.RTSGame).Bases(1) > 0 And glGame(glData.RTSGame).Bases(2) = 0 And glGame(glData.RTSGame).Bases(3) > 0 Then
                    glGame(glData.RTSGame).BatOptions(4) = True
                    glGame(glData.RTSGame).BatOptions(5) = True
                    iColumnCount += 2
                Else
                    If glGame(glData.RTSGame).Bases(3) > 0 Then
                        glGame(glData.RTSGame).BatOptions(5) = True
                        iColumnCount += 1
                    Else
                        glGame(glData.RTSGame).BatOptions(4) = True
                        iColumnCount += 1
                    End If

                End If
            End If
        End If

        ' Option 1, the decision mode, ends True when AutoTBC is on and the batting side decides
        ' for itself (offline: AutoDecide off); otherwise it keeps its earlier value, which is
        ' already False whenever AutoTBC is off. Option 6 is set every time.
        bok = glSeasonOptions.AutoTBC
        If glInternet.Connected Then
            If Not glInternet.OnGameScreenBoth Then bok = False
            If Not glInternet.OnGameScreenBoth Then bok = False
            If glInternet.AmIClient And glGame(glData.RTSGame).Internet.ClientTeam <> glGame(glData.RTSGame).Bat Then bok = False
            If glInternet.AmIServer And glGame(glData.RTSGame).Internet.ServerTeam <> glGame(glData.RTSGame).Bat Then bok = False
        Else
            If glGame(glData.RTSGame).AutoOptions.AutoDecide(glGame(glData.RTSGame).Bat) Then bok = False
        End If
        If bok Then
            glGame(glData.RTSGame).BatOptions(1) = True
        End If
        glGame(glData.RTSGame).BatOptions(6) = True
        ShowOptionIcons(0)
    End Sub

    ''' <summary>
    ''' With auto-hidden icons, hovering the logo brings every later button, from index 1 on, to
    ''' full opacity; the logo at index 0 is skipped.
    ''' </summary>
    Sub BatEnter(sender As Object, e As MouseEventArgs)
        If glUserOptions.AutoHideIcons = False Then Exit Sub
        For i As Integer = 1 To glSeasonW.stk_batoptions.Children.Count - 1
            glSeasonW.stk_batoptions.Children.Item(i).Opacity = 1
        Next i
    End Sub

    ''' <summary>
    ''' Same as BatEnter for the pitch option panel.
    ''' </summary>
    Sub PitchEnter(sender As Object, e As MouseEventArgs)
        If glUserOptions.AutoHideIcons = False Then Exit Sub
        For i As Integer = 1 To glSeasonW.stk_pitchoptions.Children.Count - 1
            glSeasonW.stk_pitchoptions.Children.Item(i).Opacity = 1
        Next i
    End Sub

    ''' <summary>
    ''' Rebuilds stk_batoptions: the batting team's logo, or TeamButton when there is none, comes
    ''' first, then one button for each set flag among BatOptions 1 to 5 unless BlockDice reports a
    ''' block. Online, the fielding side gets nothing and the batting side gets nothing before the
    ''' windup. Opacity is forced to 1 unless AutoHideIcons is on.
    ''' </summary>
    Sub ShowOptionIcons(Opacity As Single)
        Dim IColumnCount As Integer
        Dim IWidth As Integer = glSeasonW.ActualWidth / 30
        If glUserOptions.AutoHideIcons = False Then Opacity = 1
        ' BlockDice runs before the panel is cleared, and in a non-auto game with a block it also
        ' empties g_pitchoptions.
        Dim Block As Boolean = BlockDice()
        glSeasonW.stk_batoptions.Children.Clear()
        If glInternet.Connected Then
            If AmIFieldingTeam() Then Exit Sub
            If AmIBattingTeam() And Not glInternet.Windup Then Exit Sub
        End If
        Dim im As String = fGetTeamLogo(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id, "")
        If im <> "" Then
            Try
                Dim btmImage = New BitmapImage(New Uri(glUserPath & "pictures\logos\" & im))

                Dim Img As New Image
                With Img
                    .Source = btmImage
                    .Margin = New Thickness(1)
                    .Height = glSeasonW.ActualHeight / 25
                    AddHandler .MouseEnter, AddressOf BatEnter
                    AddHandler .MouseDown, AddressOf BatFullSubs
                    Try
                        If glUserOptions.ToolTips Then .ToolTip = GetToolTip("Display Roster", "Left click to display batting team's roster and bullpen.", "", "")
                    Catch
                    End Try
                    glSeasonW.stk_batoptions.Children.Add(Img)
                End With
            Catch
                ' A logo file that cannot be opened shows a message with its path, and the row
                ' then has no logo.
                MsgBox("Picture file error: " & glUserPath & "pictures\logos\" & im)
            End Try
        Else
            glSeasonW.stk_batoptions.Children.Add(TeamButton(glGame(glData.RTSGame).Bat))
        End If

        If Block = False Then
            For i As Integer = 1 To 5
                Dim bIsHigh As Boolean = False
                Dim bUse As Boolean = False
                Dim bSetLight As Boolean = False
                Dim Text As String = ""
                If glGame(glData.RTSGame).BatOptions(i) Then
                    If i < 6 Then IColumnCount += 1
                    Select Case i
                        Case 1
                            ' Mode 0 is NOR, 1 GFI and 2 SAFE. Each case first assigns a longer
                            ' name and then the short label, and only the short label reaches
                            ' AddButton.
                            Select Case glGame(glData.RTSGame).Mode(glGame(glData.RTSGame).Bat)
                                Case 0
                                    Text = "tbcnor"
                                    Text = "NOR"
                                    bUse = True
                                Case 1
                                    Text = "tbcgfi"
                                    Text = "GFI"
                                    bIsHigh = True
                                Case 2
                                    Text = "tbcsafe"
                                    Text = "SAFE"
                            End Select
                        Case 2
                            Text = "hitandrun"
                            Text = "H&R"
                            If glGame(glData.RTSGame).ThisPBP.HR Then bSetLight = True
                        Case 3
                            Text = "bunt_hit"
                            Text = "BUNT"
                            If glGame(glData.RTSGame).pitch.BuntType = 1 Then bSetLight = True
                        Case 4
                            Text = "bunt_sac"
                            Text = "SAC"
                            If glGame(glData.RTSGame).pitch.BuntType = 2 Then bSetLight = True
                        Case 5
                            Text = "bunt_sqz"
                            Text = "SQZ"
                            bIsHigh = True
                            If glGame(glData.RTSGame).pitch.BuntType = 3 Then bSetLight = True
                    End Select
                    glSeasonW.stk_batoptions.Children.Add(AddButton(Text, Format(i), 23, 0, 0, True, bSetLight, False, bIsHigh, Opacity, bUse, IWidth, 1, False, False, False))
                End If

            Next i
        End If
        Dim ih As Integer = glSeasonW.ActualHeight / 25
        ' The row sits 5 units from the left; its top is the canvas height minus 1.1 dice-grid
        ' heights minus one logo height, e.g. canvas 800, grid 100 and window 1000 give 800 - 110
        ' - 40 = 650.
        glSeasonW.stk_batoptions.SetValue(Canvas.LeftProperty, 5 - glSeasonW.ActualHeight * 0)
        glSeasonW.stk_batoptions.SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualHeight - glSeasonW.grd_dice.Height * 1.1 - ih)
        glSeasonW.stk_batoptions.Visibility = Visibility.Visible
    End Sub

    ''' <summary>
    ''' Returns the text for the batting team's current Mode: Normal, GFI or Safe, and an empty
    ''' string for any other value.
    ''' </summary>
    Function GetTBCStrategy() As String
        GetTBCStrategy = ""
        Select Case glGame(glData.RTSGame).Mode(glGame(glData.RTSGame).Bat)
            Case 0
                GetTBCStrategy = "Normal"
            Case 1
                GetTBCStrategy = "GFI"
            Case 2
                GetTBCStrategy = "Safe"
        End Select

    End Function

    ''' <summary>
    ''' Adds a new row to stk_dice showing iRating in a square, translucent black box, sized from
    ''' the window; nothing is drawn in auto games.
    ''' </summary>
    Sub ShowRating(iRating As Integer)
        If glGame(glData.RTSGame).Auto Then Exit Sub
        Dim stk As StackPanel = AddReRollStack(True)
        Dim TB As New TextBlock
        With TB
            .Text = Format(iRating)
            .Background = New SolidColorBrush(Colors.Black)
            .Background.Opacity = 0.4
            .Foreground = Brushes.White
            .Width = glSeasonW.ActualWidth / 20
            .Height = .Width
            .MaxHeight = glSeasonW.ActualHeight / 20
            .MaxWidth = glSeasonW.ActualHeight / 20
            .FontSize = GetFontSize(28, False)
            .VerticalAlignment = VerticalAlignment.Center
            .HorizontalAlignment = HorizontalAlignment.Center
            .TextAlignment = TextAlignment.Center
            .FontWeight = FontWeights.Bold
        End With
        stk.Children.Add(TB)
    End Sub

    ''' <summary>
    ''' Resets the dice slots and the fielder and error dice, then, outside auto games, adds a new
    ''' row holding up to three dice and skipping empty names. Each die takes the next free slot, so
    ''' with three names D1 lands in slot 1 and D3 in slot 3.
    ''' </summary>
    Sub ShowDice(D1 As String, D2 As String, D3 As String)
        ClearDiceDisplay()
        If glGame(glData.RTSGame).Auto Then Exit Sub
        Dim stk As StackPanel = AddReRollStack(True)
        If D1 <> "" Then AddDiceNew(D1, stk)
        If D2 <> "" Then AddDiceNew(D2, stk)
        If D3 <> "" Then AddDiceNew(D3, stk)
    End Sub

    ''' <summary>
    ''' Hides the marker of one player (a fielder's position when bField, else the batter for 0 or
    ''' runner 1 to 3) and opens a black popup on the field centred on it, with photo, name, a
    ''' position badge, the rating, a row of dice and the texts from ReRollString_New split at ":".
    ''' The two result texts are kept in glData.ResultTB(0) and (1), and fielders are added to
    ''' pitch.FieldShow.
    ''' </summary>
    Sub ShowDiceVeryNew(Player As Integer, Dice As String, Rating As Integer, bField As Boolean)
        ClearDiceDisplay()
        If glGame(glData.RTSGame).Auto Then Exit Sub
        Dim iTeam As Integer = glGame(glData.RTSGame).Bat
        If bField Then iTeam = 1 - iTeam

        Dim h As Single = glSeasonW.ActualHeight / 35
        Dim w As Single = glSeasonW.ActualWidth / 25

        Dim br As New Border
        If bField Then
            ' FieldShow collects, as a string of digits, the fielder positions whose markers were
            ' hidden.
            glGame(glData.RTSGame).pitch.FieldShow &= Format(Player)
            br = glSeasonW.FindName("FS_" & Format(Player))
            glSeasonW.FindName("tNFS_" & Format(Player)).visibility = Visibility.Hidden
        Else
            br = glSeasonW.FindName("BRS_" & Format(Player))
            glSeasonW.FindName("tNBRS_" & Format(Player)).visibility = Visibility.Hidden
        End If
        br.Visibility = Visibility.Hidden
        Dim x As Single
        Dim y As Single
        ' x and y are the centre of the hidden marker, from which the popup is placed.
        x = br.GetValue(Canvas.LeftProperty) + br.Width / 2
        y = br.GetValue(Canvas.TopProperty) + br.Height / 2

        Dim Sto() As String
        Sto = Split(glGame(glData.RTSGame).ReRollString_New, ":")
        Dim iRows As Integer = 4
        ' Four ":"-separated parts add a fifth row, and the fourth text goes in the last row.
        If UBound(Sto) = 3 Then iRows = 5
        Dim bro As New Border
        glSeasonW.cnvField.Children.Add(bro)
        With bro
            .BorderBrush = Brushes.White
            .BorderThickness = New Thickness(2)
            .Background = New SolidColorBrush(Colors.Black)
            .Background.Opacity = 1
            Panel.SetZIndex(bro, 3)
        End With

        Dim g As New Grid
        bro.Child = g

        For i As Integer = 0 To iRows - 1
            Dim rd As New RowDefinition
            rd.Height = New GridLength(h)
            g.RowDefinitions.Add(rd)
        Next
        For i As Integer = 0 To 2
            Dim cd As New ColumnDefinition
            cd.Width = New GridLength(w)
            g.ColumnDefinitions.Add(cd)
        Next
        g.ColumnDefinitions(2).Width = New GridLength(w * 1.3)
        ' A six-character Dice string holds three two-character die names, so the dice column is
        ' twice the base width instead of 1.3 times.
        If Len(Dice) = 6 Then g.ColumnDefinitions(2).Width = New GridLength(w * 2)
        Dim s As String = ""

        Dim iID As Integer = 0
        If bField Then
            iID = fGetFielderID(iTeam, Player).UID
        Else
            If Player = 0 Then
                iID = fGetBatter(iTeam).UID
            Else
                iID = fGetRunner(Player).UID
            End If
        End If
        s = fGetPPic(iID, glGA(glData.RTSGame).Team(iTeam).id)
        If s <> "" Then
            Try
                Dim im As New Image
                With im
                    Dim btmImage = New BitmapImage(New Uri(s))
                    .Source = btmImage
                    .Margin = New Thickness(2)
                    .MaxHeight = h * 3
                    Grid.SetRow(im, 1)
                    Grid.SetRowSpan(im, 3)
                    g.Children.Add(im)
                End With
            Catch
                MsgBox("Picture file error: " & s)
            End Try
        End If


        ' With no dice the middle cell shows Col255 when it is positive, else "??".
        If Len(Dice) = 0 Then
            Dim TB As New TextBlock
            With TB
                .Foreground = Brushes.White
                .TextAlignment = TextAlignment.Center
                .VerticalAlignment = VerticalAlignment.Center
                .FontSize = GetFontSize(14, False)
                .FontWeight = FontWeights.Bold
                If glGame(glData.RTSGame).pitch.Col255 > 0 Then
                    .Text = Format(glGame(glData.RTSGame).pitch.Col255)
                Else
                    .Text = "??"
                End If
                Grid.SetRow(TB, 2)
                Grid.SetColumn(TB, 2)
                g.Children.Add(TB)
            End With
        Else
            Dim stk As New StackPanel
            With stk
                .Orientation = Orientation.Horizontal
                .Height = h
                .HorizontalAlignment = HorizontalAlignment.Center
                Grid.SetRow(stk, 2)
                Grid.SetColumn(stk, 2)
                ClearDiceNames()
                ' Dice is read in two-character names, each with its colour as the last letter, as
                ' in SetARAWDice; each name gets slot i.
                For i As Integer = 1 To Len(Dice) / 2
                    Dim sNAme As String = Mid(Dice, 1 + (i - 1) * 2, 2)
                    glGame(glData.RTSGame).Dice.ID(i) = i
                    glGame(glData.RTSGame).Dice.WhichDice(i) = Right(sNAme, 1)
                    Dim Imgsrc As String
                    Imgsrc = GetDiceHolder(Right(sNAme, 1))
                    Dim btmImage As BitmapImage
                    btmImage = New BitmapImage(New Uri(Imgsrc))
                    glDiceImage(i) = New Image
                    With glDiceImage(i)
                        .Source = btmImage
                        .Tag = "Y"
                        .Name = sNAme
                        .Style = .FindResource("DisplayImage")
                        .HorizontalAlignment = HorizontalAlignment.Center
                        .Margin = New Thickness(2, 0, 2, 0)
                        .Height = h
                        .MaxHeight = h
                        AddHandler .MouseDown, AddressOf OnDice_Click
                    End With
                    .Children.Add(glDiceImage(i))
                Next i
                g.Children.Add(stk)
            End With
        End If

        Dim s1 As String = ""
        If bField Then
            s1 = fGetFieldPosShort(Player, True)
        Else
            If Player = 0 Then
                s1 = "B"
            Else
                s1 = "R" & Format(Player)
            End If
        End If

        ' With NeedReRoll 2222 the popup shows ODD and EVEN labels, and the position badge and
        ' rating are left out.
        If glGame(glData.RTSGame).pitch.NeedReRoll = 2222 Then
            AddGridTB(g, "ODD", Brushes.White, 1, 1, "CB", 12, 1, 1, "", "")
            AddGridTB(g, "EVEN", Brushes.White, 3, 1, "CB", 12, 1, 1, "", "")

        Else
            g.Children.Add(RatingBorder(s1, iTeam, 1, 1, h))
        End If

        Dim TB1 As New TextBlock
        With TB1
            .Foreground = Brushes.White
            .TextAlignment = TextAlignment.Center
            .VerticalAlignment = VerticalAlignment.Center
            .FontSize = GetFontSize(12, False)
            .FontWeight = FontWeights.Bold
            .Text = Format(Rating)
            Grid.SetRow(TB1, 2)
            Grid.SetColumn(TB1, 1)
        End With
        If glGame(glData.RTSGame).pitch.NeedReRoll <> 2222 Then g.Children.Add(TB1)
        AddGridTB(g, Trim(glUIDDB(iID).cName) & " " & Trim(glUIDDB(iID).sName), Brushes.White, 0, 0, "CB", 11, 1, 3, "", "")
        AddGridTB(g, Sto(0), Brushes.White, 3, 1, "CB", 12, 1, 1, "", "")
        AddGridTB(g, Sto(1), Brushes.White, 1, 2, "CB", 10, 1, 1, "", "")
        ' The grid's last child is the text just added for Sto(1); it is kept so the result text
        ' can be changed later.
        If glGame(glData.RTSGame).Auto = False Then glData.ResultTB(0) = g.Children(g.Children.Count - 1)
        AddGridTB(g, Sto(2), Brushes.White, 3, 2, "CB", 10, 1, 1, "", "")
        If glGame(glData.RTSGame).Auto = False Then glData.ResultTB(1) = g.Children(g.Children.Count - 1)
        If UBound(Sto) >= 3 Then AddGridTB(g, Sto(3), Brushes.White, g.RowDefinitions.Count - 1, 1, "CB", 10, 1, 2, "", "")

        ' The left edge is the marker centre minus 1.5 column widths and the top is the centre
        ' minus half the rows: centre 300, h 20 and 4 rows give a top of 260.
        bro.SetValue(Canvas.LeftProperty, x - w * 1.5 + glSeasonW.ActualHeight * 0)
        bro.SetValue(Canvas.TopProperty, y - h * (iRows / 2) + glSeasonW.ActualHeight * 0)
        ' Keeps the top at least 4 units down; the second check moves the popup up, with a margin
        ' of 4, when its top plus Height passes the canvas height.
        If bro.GetValue(Canvas.TopProperty) < 4 Then bro.SetValue(Canvas.TopProperty, 4 + glSeasonW.ActualHeight * 0)
        If bro.GetValue(Canvas.TopProperty) + bro.Height > glSeasonW.cnvField.Height Then bro.SetValue(Canvas.TopProperty, glSeasonW.cnvField.Height - 4 - bro.Height + glSeasonW.ActualHeight * 0)
        bro.Tag = "Fielder"
        Panel.SetZIndex(bro, 4)
        ' BPTop is set 4.2 row heights below the popup's top.
        glData.BPTop = bro.GetValue(Canvas.TopProperty) + h * 4.2
    End Sub

    ''' <summary>
    ''' Opens a fixed four-row popup for the fielder in ThisPBP.Fielder(1), hiding that position's
    ''' marker, with photo, name, position badge and one large yellow rating. Arm shows the arm
    ''' rating, else Speed shows speed, else the defence rating; the labels read Bunt or Col 4 and
    ''' Arm, Speed or Def. It is drawn at Z index 2 without clamping to the canvas.
    ''' </summary>
    Sub ShowCol4Fielder(Optional Bunt As Boolean = False, Optional Arm As Boolean = False, Optional Speed As Boolean = False)
        ClearDiceDisplay()
        If glGame(glData.RTSGame).Auto Then Exit Sub
        Dim iTeam As Integer = 1 - glGame(glData.RTSGame).Bat

        Dim h As Single = glSeasonW.ActualHeight / 35
        Dim w As Single = glSeasonW.ActualWidth / 30

        Dim br As New Border

        Dim iPos As Integer = glGame(glData.RTSGame).ThisPBP.Fielder(1)
        glGame(glData.RTSGame).pitch.FieldShow &= Format(iPos)
        br = glSeasonW.FindName("FS_" & Format(iPos))
        glSeasonW.FindName("tNFS_" & Format(iPos)).visibility = Visibility.Hidden
        br.Visibility = Visibility.Hidden
        Dim x As Single
        Dim y As Single
        x = br.GetValue(Canvas.LeftProperty) + br.Width / 2
        y = br.GetValue(Canvas.TopProperty) + br.Height / 2

        Dim bro As New Border
        glSeasonW.cnvField.Children.Add(bro)
        With bro
            .BorderBrush = Brushes.White
            .BorderThickness = New Thickness(2)
            .Background = New SolidColorBrush(Colors.Black)
            .Background.Opacity = 1
        End With

        Dim g As New Grid

        bro.Child = g

        For i As Integer = 0 To 3
            Dim rd As New RowDefinition
            rd.Height = New GridLength(h)
            g.RowDefinitions.Add(rd)
        Next

        For i As Integer = 0 To 2
            Dim cd As New ColumnDefinition
            cd.Width = New GridLength(w)
            g.ColumnDefinitions.Add(cd)
        Next
        Dim s As String = ""


        Dim iID As Integer = fGetFielderID(iTeam, iPos).UID
        s = fGetPPic(iID, glGA(glData.RTSGame).Team(iTeam).id)
        If s <> "" Then
            Try
                Dim im As New Image
                With im
                    Dim btmImage = New BitmapImage(New Uri(s))
                    .Source = btmImage
                    .Margin = New Thickness(2)
                    .MaxHeight = h * 3
                    Grid.SetRow(im, 1)
                    Grid.SetRowSpan(im, 3)
                    g.Children.Add(im)
                End With
            Catch
                MsgBox("Picture file error: " & s)
            End Try

        End If

        Dim s1 As String = ""
        s1 = fGetFieldPosShort(iPos, True)
        g.Children.Add(RatingBorder(s1, iTeam, 1, 1, h))

        If Arm Then
            AddGridTB(g, Format(fGetFielderArm(iPos)), Brushes.Yellow, 1, 2, "CB", 28, 3, 1, "", "")
        Else
            If Speed Then
                AddGridTB(g, Format(fGetFielderSpeed(iPos)), Brushes.Yellow, 1, 2, "CB", 28, 3, 1, "", "")
            Else
                AddGridTB(g, Format(fGetFielderDef(iPos)), Brushes.Yellow, 1, 2, "CB", 28, 3, 1, "", "")
            End If
        End If
        AddGridTB(g, Trim(glUIDDB(iID).cName) & " " & Trim(glUIDDB(iID).sName), Brushes.White, 0, 0, "CB", 11, 1, 3, "", "")

        If Bunt Then
            AddGridTB(g, "Bunt", Brushes.White, 2, 1, "CB", 12, 1, 1, "", "")
        Else
            If Arm = False And Speed = False Then AddGridTB(g, "Col 4", Brushes.White, 2, 1, "CB", 12, 1, 1, "", "")
        End If
        If Arm Then
            AddGridTB(g, "Arm", Brushes.White, 3, 1, "CB", 12, 1, 1, "", "")
        Else
            If Speed Then
                AddGridTB(g, "Speed", Brushes.White, 3, 1, "CB", 12, 1, 1, "", "")
            Else
                AddGridTB(g, "Def", Brushes.White, 3, 1, "CB", 12, 1, 1, "", "")
            End If
        End If

        bro.SetValue(Canvas.LeftProperty, x - w * 1.5 + glSeasonW.ActualHeight * 0)
        ' The top is the marker centre minus two row heights, half of the four rows.
        bro.SetValue(Canvas.TopProperty, y - h * (2) + glSeasonW.ActualHeight * 0)
        bro.Tag = "Fielder"
        Panel.SetZIndex(bro, 2)
        glData.BPTop = bro.GetValue(Canvas.TopProperty) + h * 4.2
    End Sub

    ''' <summary>
    ''' Builds a square badge of side Height at the given grid cell, in the team's colours with
    ''' index 1 for team 0: HighColour outline, BackColour fill and ForeColour text. The corner
    ''' radius of 12 replaces the 3 set first.
    ''' </summary>
    Function RatingBorder(Text As String, Team As Integer, Row As Integer, Col As Integer, Height As Single) As Border
        Dim TB As New TextBlock
        Dim bo As New Border
        With bo
            .CornerRadius = New CornerRadius(3)
            Dim iColor As Integer = 0
            If Team = 0 Then iColor = 1
            Dim iColour As Long
            iColour = glTeamsDB(glGA(glData.RTSGame).Team(Team).id).HighColour(iColor)
            .BorderThickness = New Thickness(2)
            .CornerRadius = New CornerRadius(12)
            .BorderBrush = New SolidColorBrush(Color.FromRgb(fRGB_R(iColour), fRGB_G(iColour), fRGB_B(iColour)))
            iColour = glTeamsDB(glGA(glData.RTSGame).Team(Team).id).BackColour(iColor)
            .Background = New SolidColorBrush(Color.FromRgb(fRGB_R(iColour), fRGB_G(iColour), fRGB_B(iColour)))

        End With
        With TB
            Dim iColour As Long
            Dim iColor As Integer = 0
            If Team = 0 Then iColor = 1
            iColour = glTeamsDB(glGA(glData.RTSGame).Team(Team).id).ForeColour(iColor)
            .Foreground = New SolidColorBrush(Color.FromRgb(fRGB_R(iColour), fRGB_G(iColour), fRGB_B(iColour)))
            .TextAlignment = TextAlignment.Center
            .VerticalAlignment = VerticalAlignment.Center

            .FontSize = GetFontSize(12, False)
            .FontWeight = FontWeights.Bold

            .Text = Text
        End With
        With bo
            .Width = Height
            .Height = Height
            .Child = TB
            Grid.SetRow(bo, Row)
            Grid.SetColumn(bo, Col)
        End With
        Return bo


    End Function

    ''' <summary>
    ''' Toggles Input mode for the current game. Turning it on clears the chartbook and input state
    ''' and shows the input view; turning it off restores the panels, clears the dice and pitch
    ''' display, redraws the at-bat and clears both AI override flags. While Input is on BlockDice
    ''' returns True, so no pitch can be rolled.
    ''' </summary>
    Public Sub OnInput_Click()
        glGame(glData.RTSGame).Input = Not glGame(glData.RTSGame).Input

        If glGame(glData.RTSGame).Input Then
            ClearBeforeInput()
            ShowInput()
        Else
            glSeasonW.g_Lineups.Visibility = Visibility.Visible
            glSeasonW.stk_batoptions.Visibility = Visibility.Visible
            glSeasonW.stk_pitchoptions.Visibility = Visibility.Visible
            glSeasonW.grd_dice.Visibility = Visibility.Visible
            ClearDice()
            ClearPitchDown()
            DisplayNewAB(False, False, False)
            glData.AIOverRideP = False
            glData.AIOverRideB = False
        End If

        SetFieldIcons()


    End Sub

    ''' <summary>
    ''' Clears the chartbook and the stored input key, detail and colour before the input view
    ''' opens.
    ''' </summary>
    Sub ClearBeforeInput()
        glSeasonW.bdr_matchup.Visibility = Visibility.Hidden
        glSeasonW.sv_Chartbook.Visibility = Visibility.Visible
        glSeasonW.stk_Chartbook.Children.Clear()
        glData.InputKey = ""
        glData.InputDetail = 0
        glData.InputColor = Colors.Black
    End Sub


    ''' <summary>
    ''' Sets the Emergency flag and then closes the season window.
    ''' </summary>
    Sub Emergency()
        glData.Emergency = True
        glSeasonW.Close()
    End Sub

    ''' <summary>
    ''' Wraps a new horizontal StackPanel in a Border and returns the inner panel for the caller to
    ''' fill. Dice True adds it to stk_dice; False adds it to stk_ReRolls, centred and 96 percent as
    ''' wide as the bat card.
    ''' </summary>
    Function AddReRollStack(Dice As Boolean) As StackPanel
        Dim b As New Border
        b.BorderBrush = Brushes.Black
        b.HorizontalAlignment = HorizontalAlignment.Stretch
        Dim Stk As New StackPanel

        Stk.Orientation = Orientation.Horizontal

        b.Child = Stk
        If Dice Then
            glSeasonW.stk_dice.Children.Add(b)
        Else
            Stk.HorizontalAlignment = HorizontalAlignment.Center
            b.VerticalAlignment = VerticalAlignment.Center
            b.Width = glSeasonW.bdr_BatCard.Width * 0.96
            glSeasonW.stk_ReRolls.Children.Add(b)
        End If
        Return Stk
    End Function

    ''' <summary>
    ''' Frees the four dice slots only; ClearDiceDisplay also zeroes FielderDie and both error dice,
    ''' so the roll helpers draw fresh values for those.
    ''' </summary>
    Sub ClearDiceNames()
        For i As Integer = 1 To 4
            glGame(glData.RTSGame).Dice.ID(i) = 0
        Next i
    End Sub

    Sub ClearDiceDisplay()

        For i As Integer = 1 To 4
            glGame(glData.RTSGame).Dice.ID(i) = 0
        Next i
        glGame(glData.RTSGame).Dice.FielderDie = 0
        glGame(glData.RTSGame).Dice.ErrorDice(1) = 0
        glGame(glData.RTSGame).Dice.ErrorDice(2) = 0
    End Sub

    ''' <summary>
    ''' Adds a yellow text label to stk_dice; with a non-empty Tag argument the label also gets the
    ''' OnDice_Click handler.
    ''' </summary>
    Sub AddDiceLabel(Text As String, Optional Tag As String = "")
        Dim b As New Border

        With b
            .Background = Brushes.Yellow
            .CornerRadius = New CornerRadius(4)
            .BorderBrush = Brushes.Black
            .BorderThickness = New Thickness(3, 3, 3, 3)
            .Margin = New Thickness(6, 3, 6, 3)
            .VerticalAlignment = VerticalAlignment.Center
            If Tag <> "" Then AddHandler .MouseDown, AddressOf OnDice_Click
        End With

        Dim TB As New TextBlock
        With TB
            .Text = Text
            .VerticalAlignment = VerticalAlignment.Center
            .Margin = New Thickness(0, 0, 0, 0)
            .Padding = New Thickness(0, 0, 0, 0)
            .FontSize = GetFontSize(12, False)
            .Background = New SolidColorBrush(Colors.Transparent)
            .Foreground = New SolidColorBrush(Colors.Black)
            .FontWeight = FontWeights.Bold
            .TextAlignment = TextAlignment.Center
        End With

        b.Child = TB
        glSeasonW.stk_dice.Children.Add(b)
    End Sub

    ''' <summary>
    ''' Hides both icon panels, locks input and rolls the dice. With animation off, or with no die
    ''' in slot 1, the pitch resolves at once through Action_Baseball and FallThrough; otherwise
    ''' gltmr_Dice is started. Nothing happens in auto games.
    ''' </summary>
    Sub Dice_Animation_Start()
        If glGame(glData.RTSGame).Auto Then Exit Sub
        With glSeasonW.stk_iconsnew
            .Children.Clear()
            .Visibility = Visibility.Hidden
        End With
        glSeasonW.stk_Icon2.Children.Clear()
        glSeasonW.stk_Icon2.Visibility = Visibility.Hidden

        If iSNotColReroll() = False Then TestNewFreeze(13, -99)

        glData.Lock = True
        If glUserOptions.AnimateDiceRolls = False Then
            Action_Baseball()
            FallThrough()
            Exit Sub
        End If
        If glGame(glData.RTSGame).Dice.ID(1) = 0 Then
            Action_Baseball()
            FallThrough()
            Exit Sub
        End If

        ' The timer is started only if it is idle, so a second call cannot reset a roll already
        ' running; mLength counts ticks from 0.
        If gltmr_Dice.IsEnabled = False Then
            If iSNotColReroll() = False Then TestNewFreeze(14, -99)
            mLength = 0
            gltmr_Dice.Start()
        End If
    End Sub

    ''' <summary>
    ''' Timer tick: every used slot gets a random face from fRand(6) and an empty Tag, so the dice
    ''' cannot be clicked while they roll, and the dice sound plays on the first tick.
    ''' </summary>
    Public Sub dispatcherTimer_Tick(sender As Object, e As EventArgs)
        Dim sImgSrc As String = ""
        mLength += 1

        If iSNotColReroll() = False Then TestNewFreeze(15, -99)
        For i As Integer = 1 To 4
            If glGame(glData.RTSGame).Dice.ID(i) <> 0 Then
                sImgSrc = GetDice(glGame(glData.RTSGame).Dice.WhichDice(i), fRand(6))
                Dim bmpImage As New BitmapImage(New Uri(sImgSrc))
                glDiceImage(i).Source = bmpImage
                glDiceImage(i).Tag = ""
                glDiceImage(i).Refresh()
            End If
        Next i
        If iSNotColReroll() = False Then TestNewFreeze(16, -99)
        glSeasonW.stk_dice.Refresh()
        glSeasonW.stk_ReRolls.Refresh()

        If iSNotColReroll() = False Then TestNewFreeze(17, -99)
        If mLength = 1 Then Sounds_Dice()
        If iSNotColReroll() = False Then TestNewFreeze(18, -99)
        ' The number of ticks is 100 × (1 - AnimateDiceRollsSpeed), converted to Integer: speed
        ' 0.75 gives 25 ticks and speed 0 gives 100. At that count the timer stops and, unless
        ' AutoDice is set, Dice_Animation_Finish resolves the pitch.
        Dim lTicks As Integer = 100 * (1 - glUserOptions.AnimateDiceRollsSpeed)
        If mLength >= lTicks Then
            gltmr_Dice.Stop()
            If iSNotColReroll() = False Then TestNewFreeze(19, -99)
            If glData.AutoDice = False Then
                If iSNotColReroll() = False Then TestNewFreeze(20, -99)
                Dice_Animation_Finish()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Turns off the three timers for AC, dice and radio.
    ''' </summary>
    Sub Unfreeze()
        gltmr_AC.IsEnabled = False
        gltmr_Dice.IsEnabled = False
        gltmr_Radio.IsEnabled = False
    End Sub

    ''' <summary>
    ''' Resolves the rolled pitch: Action_Baseball applies it, then FallThrough picks the next step.
    ''' </summary>
    Sub Dice_Animation_Finish()
        If iSNotColReroll() = False Then TestNewFreeze(21, -99)
        Action_Baseball()
        If iSNotColReroll() = False Then TestNewFreeze(22, -99)
        FallThrough()
        If iSNotColReroll() = False Then TestNewFreeze(23, -99)
    End Sub

    ''' <summary>
    ''' Rolls the two other dice as a sum, counts one more reroll and recomputes the column result.
    ''' </summary>
    Sub OtherRoll()
        SetOtherDice(False)
        IncrementReRoll()
        ColumnResult()
    End Sub

    ''' <summary>
    ''' Rolls any error die still at 0, plus the fielder die when Note is "small6". The two error
    ''' dice form a two-digit number, and the play is an error when that number is above the rating
    ''' from fGetFielderError. Then, by Note: "TBC" stops there, "SB" and "PO" go to the steal
    ''' rolls, and any other Note counts a reroll and calls ColumnResult.
    ''' </summary>
    Sub ErrorRoll(Optional Note As String = "")
        Dim iNeed As Integer = 0
        For i As Integer = 1 To 2
            If glGame(glData.RTSGame).Dice.ErrorDice(i) = 0 Then
                glGame(glData.RTSGame).Dice.ErrorDice(i) = fGetInternetDie()
                iNeed += 1
            End If
        Next i
        If Note = "small6" Then
            If glGame(glData.RTSGame).Dice.FielderDie = 0 Then glGame(glData.RTSGame).Dice.FielderDie = fGetInternetDie()
        End If
        SetFinalDice(glGame(glData.RTSGame).Dice.ErrorDice(1), glGame(glData.RTSGame).Dice.ErrorDice(2), glGame(glData.RTSGame).Dice.FielderDie, 0, iNeed <> 2)
        ' Dice 4 and 6 give 46; against an error rating of 40 that sets Err.
        glGame(glData.RTSGame).Dice.ErrorDice(0) = glGame(glData.RTSGame).Dice.ErrorDice(1) * 10 + glGame(glData.RTSGame).Dice.ErrorDice(2)
        Dim iError As Integer = fGetFielderError(glGame(glData.RTSGame).pitch.ErrorFielder)
        If glGame(glData.RTSGame).Dice.ErrorDice(0) > iError Then glGame(glData.RTSGame).pitch.Err = True

        Select Case Note
            Case "TBC"

            Case "SB"
                Steal_PlusRoll()
            Case "PO"
                Steal_ActionRoll()
            Case Else
                IncrementReRoll()
                ColumnResult()
        End Select
    End Sub
    ''' <summary>
    ''' Rolls the fielder die if needed, counts one more reroll and recomputes the column result.
    ''' </summary>
    Sub FielderRoll()
        SetFielderDie(False)
        IncrementReRoll()
        ColumnResult()
    End Sub
    ''' <summary>
    ''' Keeps an existing FielderDie and draws one only when it is 0; the face goes to slot 1.
    ''' </summary>
    Sub SetFielderDie(Optional bNoShow As Boolean = False)
        Dim iNeed As Integer = 0
        If glGame(glData.RTSGame).Dice.FielderDie = 0 Then
            iNeed = 1
            glGame(glData.RTSGame).Dice.FielderDie = fGetInternetDie()
        End If
        SetFinalDice(glGame(glData.RTSGame).Dice.FielderDie, 0, 0, 0, iNeed = 1 And Not bNoShow)
    End Sub

    ''' <summary>
    ''' Rolls each of Dice_Other(1) and (2) that is still 0, then stores the pair in Dice_Other(0):
    ''' with NoAdd as two digits, otherwise as a sum, so 3 and 5 give 35 or 8. The faces go to slots
    ''' 1 and 2.
    ''' </summary>
    Sub SetOtherDice(Optional NoAdd As Boolean = False)
        Dim iNeed As Integer = 0
        If glGame(glData.RTSGame).Dice.Dice_Other(1) = 0 Then
            iNeed += 1
            glGame(glData.RTSGame).Dice.Dice_Other(1) = fGetInternetDie()
        End If
        If glGame(glData.RTSGame).Dice.Dice_Other(2) = 0 Then
            iNeed += 1
            glGame(glData.RTSGame).Dice.Dice_Other(2) = fGetInternetDie()
        End If
        If NoAdd Then
            glGame(glData.RTSGame).Dice.Dice_Other(0) = glGame(glData.RTSGame).Dice.Dice_Other(1) * 10 + glGame(glData.RTSGame).Dice.Dice_Other(2)
        Else
            glGame(glData.RTSGame).Dice.Dice_Other(0) = glGame(glData.RTSGame).Dice.Dice_Other(1) + glGame(glData.RTSGame).Dice.Dice_Other(2)
        End If

        SetFinalDice(glGame(glData.RTSGame).Dice.Dice_Other(1), glGame(glData.RTSGame).Dice.Dice_Other(2), 0, 0, iNeed = 2)
    End Sub

    ''' <summary>
    ''' Same steps as OtherRoll: the two other dice as a sum, one more reroll, then ColumnResult.
    ''' </summary>
    Sub DoubleHigherRoll()
        SetOtherDice(False)
        IncrementReRoll()
        ColumnResult()
    End Sub

    ''' <summary>
    ''' Rolls the two dice for the park chart when needed, finds the row for the current column,
    ''' highlights it outside auto games and stores the outcome, then clears HaveReRolled and calls
    ''' ColumnResult. NeedReRoll is cleared first.
    ''' </summary>
    Sub BPERoll2D6()
        glGame(glData.RTSGame).pitch.NeedReRoll = 0

        Dim iNeed As Integer = 0
        If glGame(glData.RTSGame).Dice.Dice(4) = 0 Then
            iNeed = 1
            glGame(glData.RTSGame).Dice.Dice(4) = fGetInternetDie()
        End If
        If glGame(glData.RTSGame).Dice.BPE2D6 = 0 Then
            iNeed = 1
            glGame(glData.RTSGame).Dice.BPE2D6 = fGetInternetDie()
        End If
        SetFinalDice(glGame(glData.RTSGame).Dice.Dice(4), glGame(glData.RTSGame).Dice.BPE2D6, 0, 0, iNeed = 1)

        Dim iChart As Integer = 0
        ' The dice form a two-digit roll: Dice(4) = 3 and BPE2D6 = 4 give 34.
        Dim iRoll As Integer = glGame(glData.RTSGame).Dice.Dice(4) * 10 + glGame(glData.RTSGame).Dice.BPE2D6

        Select Case glGame(glData.RTSGame).ThisPBP.Column
            Case 2
                For i As Integer = 1 To 5
                    ' The row is the first whose park threshold is at least the roll: thresholds
                    ' 15, 30, 45 with roll 34 give row 3. A roll above every threshold leaves
                    ' iChart at 0.
                    If iRoll <= glGame(glData.RTSGame).Park.Col2New(i) Then
                        iChart = i
                        Exit For
                    End If
                Next
            Case 3
                For i As Integer = 1 To 6
                    If iRoll <= glGame(glData.RTSGame).Park.Col3New(i) Then
                        iChart = i
                        Exit For
                    End If
                Next
            Case 6
                If fGetBatterHand() = 2 Then
                    For i As Integer = 1 To 6
                        If iRoll <= glGame(glData.RTSGame).Park.Col6LNew(i) Then
                            iChart = i
                            Exit For
                        End If
                    Next
                Else
                    For i As Integer = 1 To 6
                        If iRoll <= glGame(glData.RTSGame).Park.Col6RNew(i) Then
                            iChart = i
                            Exit For
                        End If
                    Next
                End If
        End Select
        If glGame(glData.RTSGame).Auto = False Then HighlightBPE(iChart)

        Select Case glGame(glData.RTSGame).ThisPBP.Column
            Case 2
                glGame(glData.RTSGame).pitch.BatCode = iChart
                glGame(glData.RTSGame).pitch.Col255 = Val(glGame(glData.RTSGame).pitch.BatCode)
                ShowCol25660(False)
            Case 3
                glGame(glData.RTSGame).pitch.Bat = iChart
                ' Row 6 of column 3 is stored as 62, not 6.
                If iChart = 6 Then glGame(glData.RTSGame).pitch.Bat = 62
                glGame(glData.RTSGame).pitch.Result = glGame(glData.RTSGame).pitch.Bat + glGame(glData.RTSGame).pitch.pitch
            Case 6
                ' Column 6 rows 1 to 6 become Bat values 6 to 11.
                glGame(glData.RTSGame).pitch.Bat = iChart + 5
                glGame(glData.RTSGame).pitch.Result = glGame(glData.RTSGame).pitch.Bat + glGame(glData.RTSGame).pitch.pitch
        End Select

        glGame(glData.RTSGame).pitch.HaveReRolled = False
        ColumnResult()
    End Sub

    ''' <summary>
    ''' Single-die form of BPERoll2D6: Dice(4), rolled if still 0, indexes the park's column 2, 3 or
    ''' 6 table directly, with column 6 using the left or right table by batter hand.
    ''' </summary>
    Sub BPERoll()
        glGame(glData.RTSGame).pitch.NeedReRoll = 0
        Dim iNeed As Integer = 0
        If glGame(glData.RTSGame).Dice.Dice(4) = 0 Then
            iNeed = 1
            glGame(glData.RTSGame).Dice.Dice(4) = fGetInternetDie()
        End If
        SetFinalDice(glGame(glData.RTSGame).Dice.Dice(4), 0, 0, 0, iNeed = 1)

        If glGame(glData.RTSGame).Auto = False Then HighlightBPE(glGame(glData.RTSGame).Dice.Dice(4))

        Select Case glGame(glData.RTSGame).ThisPBP.Column
            Case 2
                glGame(glData.RTSGame).pitch.BatCode = glGame(glData.RTSGame).Park.Col2(glGame(glData.RTSGame).Dice.Dice(4))
                glGame(glData.RTSGame).pitch.Col255 = Val(glGame(glData.RTSGame).pitch.BatCode)
                ShowCol25660(False)
            Case 3
                glGame(glData.RTSGame).pitch.Bat = glGame(glData.RTSGame).Park.Col3(glGame(glData.RTSGame).Dice.Dice(4))
                glGame(glData.RTSGame).pitch.Result = glGame(glData.RTSGame).pitch.Bat + glGame(glData.RTSGame).pitch.pitch
            Case 6
                If fGetBatterHand() = 2 Then
                    glGame(glData.RTSGame).pitch.Bat = glGame(glData.RTSGame).Park.Col6L(glGame(glData.RTSGame).Dice.Dice(4))
                Else
                    glGame(glData.RTSGame).pitch.Bat = glGame(glData.RTSGame).Park.Col6R(glGame(glData.RTSGame).Dice.Dice(4))
                End If
                glGame(glData.RTSGame).pitch.Result = glGame(glData.RTSGame).pitch.Bat + glGame(glData.RTSGame).pitch.pitch
        End Select

        glGame(glData.RTSGame).pitch.HaveReRolled = False
        ColumnResult()
    End Sub


    ''' <summary>
    ''' Moves the reroll count one step on: the first call sets HaveReRolled, the second
    ''' HaveDoubleReRolled, and any call after that sets HaveTripleReRolled.
    ''' </summary>
    Sub IncrementReRoll()
        If glGame(glData.RTSGame).pitch.HaveDoubleReRolled Then
            glGame(glData.RTSGame).pitch.HaveTripleReRolled = True
        Else
            If glGame(glData.RTSGame).pitch.HaveReRolled Then
                glGame(glData.RTSGame).pitch.HaveDoubleReRolled = True
            Else
                glGame(glData.RTSGame).pitch.HaveReRolled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False while any column reroll (3, 4 or 5) is active, and True otherwise.
    ''' </summary>
    Function iSNotColReroll() As Boolean
        iSNotColReroll = True
        If glGame(glData.RTSGame).ReRoll_Col3 Then Return False
        If glGame(glData.RTSGame).ReRoll_Col4 Then Return False
        If glGame(glData.RTSGame).ReRoll_Col5 Then Return False
    End Function

    ''' <summary>
    ''' Fills each of the three main dice that is still 0, then may change Dice(3) on a normal pitch
    ''' (no bunt, hit-and-run or column reroll, pitcher not tired). When ReliefPitcherOption equals
    ''' Dice(1), Dice(3) becomes 1, or 3 when the option is 6 and fISPitcherGBFB is true; on loss of
    ''' command with Dice(1) = 5 it becomes 6.
    ''' </summary>
    Sub ReplayDice()
        Dim bTired As Boolean = fGetTired()
        For i As Integer = 1 To 3
            If glGame(glData.RTSGame).Dice.Dice(i) = 0 Then glGame(glData.RTSGame).Dice.Dice(i) = fGetInternetDie()
            If i = 3 Then
                If glGame(glData.RTSGame).ThisPBP.Bunt = False And glGame(glData.RTSGame).ThisPBP.HR = False And iSNotColReroll() Then
                    If bTired = False Then
                        Dim PO As Integer = glGame(glData.RTSGame).Dice.Dice(1)
                        Dim pP As c_PitchersG = fGetPitcher(1 - glGame(glData.RTSGame).Bat, -1)
                        If glGame(glData.RTSGame).ReliefPitcherOption = PO Then
                            If glGame(glData.RTSGame).ReliefPitcherOption = 6 Then
                                If fISPitcherGBFB() Then
                                    glGame(glData.RTSGame).Dice.Dice(3) = 3
                                Else
                                    glGame(glData.RTSGame).Dice.Dice(3) = 1
                                End If
                            Else
                                glGame(glData.RTSGame).Dice.Dice(3) = 1
                            End If
                        End If
                        If fLossOfCommand() Then

                            ' This runs after the relief check, so with an option of 5 and Dice(1)
                            ' = 5, loss of command changes the 1 to 6.
                            If glGame(glData.RTSGame).Dice.Dice(1) = 5 Then glGame(glData.RTSGame).Dice.Dice(3) = 6
                        End If
                    End If
                End If
            End If
        Next
        ' A normal pitch shows all three dice; ReRoll_Col5 with Col5New shows the first two; any
        ' other column reroll shows only Dice(3), in slot 1.
        If iSNotColReroll() Then
            SetFinalDice(glGame(glData.RTSGame).Dice.Dice(1), glGame(glData.RTSGame).Dice.Dice(2), glGame(glData.RTSGame).Dice.Dice(3), 0, Animate:=False)
        Else
            If glGame(glData.RTSGame).ReRoll_Col5 And glSeasonOptions.Col5New Then
                SetFinalDice(glGame(glData.RTSGame).Dice.Dice(1), glGame(glData.RTSGame).Dice.Dice(2), 0, 0, Animate:=False)
            Else
                SetFinalDice(glGame(glData.RTSGame).Dice.Dice(3), 0, 0, 0, Animate:=False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Puts each value from 0 to 6 on its slot's die image, using the colour stored in WhichDice;
    ''' slots with ID 0 and values outside 0 to 6 are left as they are. A value of 0 shows the blank
    ''' face. Nothing is drawn in auto games.
    ''' </summary>
    Sub SetFinalDice(sD1 As Integer, Optional sD2 As Integer = 0, Optional sD3 As Integer = 0, Optional sD4 As Integer = 0, Optional Animate As Boolean = False)
        If glGame(glData.RTSGame).Auto Then Exit Sub
        Dim sImgSrc As String = ""
        Dim BMS(4) As Integer
        BMS(1) = sD1
        BMS(2) = sD2
        BMS(3) = sD3
        BMS(4) = sD4

        For i As Integer = 1 To 4
            If BMS(i) > -1 And BMS(i) < 7 And glGame(glData.RTSGame).Dice.ID(i) > 0 Then
                sImgSrc = GetDice(glGame(glData.RTSGame).Dice.WhichDice(i), BMS(i))
                glDiceImage(i).Source = New BitmapImage(New Uri(sImgSrc))
                glDiceImage(i).Refresh()

            End If
        Next i
    End Sub


End Module
