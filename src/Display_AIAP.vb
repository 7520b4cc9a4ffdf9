' Builds two modal-style dialogs drawn on the season window's field canvas: one toggles per-team
' AI options, the other picks how far to auto-play the current game. AIGame_click1st snapshots the
' fielding-substitution flags into mAutoOptions before the AI dialog first opens, and
' AIDecisions_Click later compares against that snapshot to decide whether the AI must act on the
' current at-bat. AI_Game flips one option per click and redraws the whole dialog. AP_Game turns a
' chosen stop point into ForceInn/ForceTeam, runs AutoPlay with the auto options saved and
' restored around it, then refreshes the screen or shows the finish.
Option Explicit On

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows.Threading
Imports Ionic.Zip
Imports Un4seen.Bass

Module Display_AIAP
#Region " AI Browsers Form "

    ''' <summary>
    ''' Copy of both teams' AutoSub flags taken when the AI dialog is first opened, used as the
    ''' "before" state by AIDecisions_Click.
    ''' </summary>
    Dim mAutoOptions As c_AutoOptions
    Sub AIGame_click1st()
        mAutoOptions = New c_AutoOptions
        mAutoOptions.AutoSub(0) = glGame(glData.RTSGame).AutoOptions.AutoSub(0)
        mAutoOptions.AutoSub(1) = glGame(glData.RTSGame).AutoOptions.AutoSub(1)
        AIGame_click()
    End Sub
    ''' <summary>
    ''' Rebuilt from scratch on every toggle, so the Yes/No images always mirror the current
    ''' AutoOptions.
    ''' </summary>
    Sub AIGame_click()
        ClearFieldSub()
        LockSub()

        Dim bTop As New Border
        bTop.Background = Brushes.White
        bTop.BorderBrush = Brushes.Black
        bTop.Tag = "sub"
        bTop.BorderThickness = New Thickness(2)

        Dim gCard As New Grid
        bTop.Child = gCard
        gCard.Margin = New Thickness(6, 3, 6, 3)
        glSeasonW.cnvField.Children.Add(bTop)

        ' Sizes scale with the window; e.g. a 1000-wide window gives w = 50, so the columns are
        ' 65, 130 and 65 pixels.
        Dim w As Integer = CInt(glSeasonW.ActualWidth / 20)
        Dim h As Integer = CInt(glSeasonW.ActualHeight / 40)
        Panel.SetZIndex(bTop, 100)

        '_____________________________
        gCard.ColumnDefinitions.Add(New ColumnDefinition)
        gCard.ColumnDefinitions(0).Width = New GridLength(w * 1.3)
        gCard.ColumnDefinitions.Add(New ColumnDefinition)
        gCard.ColumnDefinitions(1).Width = New GridLength(w * 2.6)
        gCard.ColumnDefinitions.Add(New ColumnDefinition)
        gCard.ColumnDefinitions(2).Width = New GridLength(w * 1.3)

        Dim RowNum As Integer = 0
        AddGridRow(gCard, h)
        AddGridTB(gCard, "Team AI Settings", Brushes.Black, RowNum, 0, "CB", 12, 1, 3)
        AddGridRow(gCard, h)
        RowNum += 1
        ' Team 0's name sits over the left image column and team 1's over the right, matching the
        ' image column iCol * 2.
        AddGridTB(gCard, fGetSNameT(glGA(glData.RTSGame).Team(0).id), Brushes.Black, RowNum, 0, "CB", 12, 1, 1)
        AddGridTB(gCard, fGetSNameT(glGA(glData.RTSGame).Team(1).id), Brushes.Black, RowNum, 2, "CB", 12, 1, 1)

        ' iRow 0 to 5 land on grid rows 2 to 7, because the title and team-name rows come first.
        For iRow As Integer = 0 To 5
            AddGridRow(gCard, h)
            RowNum += 1
            Dim S As String = "ALL AI"
            Select Case iRow
                Case 1
                    S = "AI Substitutions"
                Case 2
                    S = "AI In-Game Decisions"
                Case 3
                    S = "AI Dice Rolling"
                Case 4
                    S = "AI At-Bat Decisions"
                Case 5
                    S = "Override Infield Decisions"
            End Select
            AddGridTB(gCard, S, Brushes.Black, RowNum, 1, "C", 12, 1, 1)

            For iCol As Integer = 0 To 1
                Dim iCard As New Image
                Dim word As String = "No"
                Select Case iRow
                    Case 0
                        ' The ALL row shows Yes only when the substitution, decision and at-bat
                        ' flags are set; mOptALL records that state so a click on ALL can flip it.
                        If glGame(glData.RTSGame).AutoOptions.AutoSub(iCol) And glGame(glData.RTSGame).AutoOptions.AutoDecide(iCol) And glGame(glData.RTSGame).AutoOptions.AutoAtBat(iCol) And glGame(glData.RTSGame).AutoOptions.AutoAtBat(iCol) Then
                            word = "Yes"
                            mOptALL(iCol) = True
                        Else
                            mOptALL(iCol) = False
                        End If

                    Case 1
                        If glGame(glData.RTSGame).AutoOptions.AutoSub(iCol) Then
                            word = "Yes"
                        End If
                    Case 2
                        If glGame(glData.RTSGame).AutoOptions.AutoDecide(iCol) Then
                            word = "Yes"
                        End If
                    Case 3
                        If glGame(glData.RTSGame).AutoOptions.AutoReRoll(iCol) Then
                            word = "Yes"
                        End If
                    Case 4
                        If glGame(glData.RTSGame).AutoOptions.AutoAtBat(iCol) Then
                            word = "Yes"
                        End If
                    Case 5
                        If glGame(glData.RTSGame).AutoOptions.OverRideInfield(iCol) Then
                            word = "Yes"
                        End If
                End Select
                Dim bmpImage As New BitmapImage(New Uri(glPath & "pictures\" & word & ".jpg"))
                iCard.Source = bmpImage
                iCard.Style = iCard.FindResource("DisplayImage")
                iCard.Margin = New Thickness(1)
                iCard.Height = h * 0.95
                ' Tag "team:row" is split by AI_Game to know which team and which option was
                ' clicked.
                iCard.Tag = Format$(iCol, "") & ":" & Format$(iRow, "")
                AddHandler iCard.MouseDown, AddressOf AI_Game
                Grid.SetRow(iCard, RowNum)
                Grid.SetColumn(iCard, iCol * 2)
                gCard.Children.Add(iCard)
            Next
        Next
        ' Grid row 5 holds iRow 3, the dice-rolling row, so that row is collapsed to zero height;
        ' AI_Game does nothing for it either.
        gCard.RowDefinitions(5).Height = New GridLength(0)
        AddGridRow(gCard, h)
        RowNum += 1
        ' After these two rows RowNum is 9: row 8 is a spacer and row 9 holds the Close button
        ' panel.
        AddGridRow(gCard, h)
        RowNum += 1

        Dim bPanel As New Grid
        For t As Integer = 0 To 4
            bPanel.ColumnDefinitions.Add(New ColumnDefinition)
        Next
        bPanel.Children.Add(AddButton("Close", "SubClose", 50, 0, 2))
        Grid.SetRow(bPanel, RowNum)
        Grid.SetColumnSpan(bPanel, 3)
        gCard.Children.Add(bPanel)

        ' x = 5w is the width used to centre the border horizontally; y is the height of the rows
        ' above the button row, used to centre it vertically.
        Dim x As Integer = w * 5
        Dim y As Integer = RowNum * h
        bTop.SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualHeight / 2 - y / 2)
        bTop.SetValue(Canvas.LeftProperty, glSeasonW.cnvField.ActualWidth / 2 - x / 2)
        Panel.SetZIndex(bTop, 999)
        Panel.SetZIndex(bTop, 999)
    End Sub
    ''' <summary>
    ''' Per-team state of the ALL toggle, refreshed each time the AI dialog is drawn.
    ''' </summary>
    Dim mOptALL(1) As Boolean
    ''' <summary>
    ''' Guard so only the first click in the auto-play dialog starts a run; reset each time the
    ''' dialog is opened.
    ''' </summary>
    Dim mClicked As Boolean = False
    Public Sub APGame_Click()
        ClearFieldSub()
        LockSub()
        mClicked = False

        Dim bTop As New Border
        bTop.Background = Brushes.White
        bTop.BorderBrush = Brushes.Black
        bTop.Tag = "sub"
        bTop.BorderThickness = New Thickness(3)

        Dim gCard As New Grid
        bTop.Child = gCard
        gCard.Margin = New Thickness(6, 3, 6, 3)
        glSeasonW.cnvField.Children.Add(bTop)

        ' Single column one sixth of the window wide; x below uses the same width for centring.
        Dim w As Integer = CInt(glSeasonW.ActualWidth / 6)
        Dim h As Integer = CInt(glSeasonW.ActualHeight / 40)
        Panel.SetZIndex(bTop, 100)

        '_____________________________
        gCard.ColumnDefinitions.Add(New ColumnDefinition)
        gCard.ColumnDefinitions(0).Width = New GridLength(w)

        Dim RowNum As Integer = 0
        AddGridRow(gCard, h)
        AddGridTB(gCard, "Auto Play Options", Brushes.Black, RowNum, 0, "CB", 12, 1, 13)

        For iRow As Integer = 1 To 6
            AddGridRow(gCard, h)
            RowNum += 1
            ' The icon string switches from "£" to "\" once the current inning is already past
            ' that row's target inning; e.g. inn_2020 = 5 changes "Top of the 4th" but not "Top of
            ' the 7th".
            Dim Icon As String = "£"
            Dim S As String = "+1 Half Inning"
            Select Case iRow
                Case 2
                    S = "+1 Inning"
                Case 3
                    S = "Top of the 4th"
                    If glGA(glData.RTSGame).inn_2020 > 3 Then Icon = "\"
                Case 4
                    S = "Top of the 7th"
                    If glGA(glData.RTSGame).inn_2020 > 6 Then Icon = "\"
                Case 5
                    If glGA(glData.RTSGame).inn_2020 > 9 Then Icon = "\"
                    S = "End of the 9th"
                Case 6
                    S = "End of the Game"
            End Select
            ' The row number 1 to 6 is passed as the last argument; AP_Game maps the same numbers
            ' to stop points.
            AddGridTB(gCard, S, Brushes.Black, RowNum, 0, "CI" & Icon, 12, 1, 1, Format$(iRow, ""))
        Next

        AddGridRow(gCard, h)
        RowNum += 1
        AddGridRow(gCard, h)
        RowNum += 1

        Dim bPanel As New Grid
        For t As Integer = 0 To 2
            bPanel.ColumnDefinitions.Add(New ColumnDefinition)
        Next
        bPanel.Children.Add(AddButton("Close", "SubClose", 3, 0, 1))
        Grid.SetRow(bPanel, RowNum)
        gCard.Children.Add(bPanel)

        Dim x As Integer = w
        Dim y As Integer = RowNum * h
        bTop.SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualHeight / 2 - y / 2)
        bTop.SetValue(Canvas.LeftProperty, glSeasonW.cnvField.ActualWidth / 2 - x / 2)
        Panel.SetZIndex(bTop, 999)
        Panel.SetZIndex(bTop, 999)
    End Sub
    ''' <summary>
    ''' Applies AI option changes to the live game: resets any pending substitution, redraws both
    ''' lineups, the batting team's batter card and the fielding team's pitcher card, then reopens
    ''' the at-bat display.
    ''' </summary>
    Sub AIDecisions_Click(sender As Object, e As RoutedEventArgs)
        glData.Lock = True
        SetFieldIcons()
        ClearFieldSub()
        glData.NoRP = False
        glSub = New c_Sub
        glGame(glData.RTSGame).QuickSubID = 0
        glGame(glData.RTSGame).QuickSubType = 0

        DisplayLineup(0)
        DisplayLineup(1)

        Dim pIndex As Integer = 1
        Dim ID As Integer = fGetBatter(glGame(glData.RTSGame).Bat).ID
        ShowBatCard(pIndex, ID)

        pIndex = 1
        ' 1 - Bat is the fielding team, so its current pitcher is shown.
        ID = fGetPitcher(1 - glGame(glData.RTSGame).Bat).id
        Dim S As String = fGetTiredNote()
        ShowPitchCard(pIndex, ID, S,,,, glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp)
        UnLockSub()
        DisplayNewAB(False, True)
        ' Only when the fielding team's AutoSub is on now but differed from the snapshot (i.e. was
        ' just switched on) does the AI get a pre-at-bat pass and the display get redrawn.
        If glGame(glData.RTSGame).AutoOptions.AutoSub(1 - glGame(glData.RTSGame).Bat) Then
            If mAutoOptions.AutoSub(1 - glGame(glData.RTSGame).Bat) <> glGame(glData.RTSGame).AutoOptions.AutoSub(1 - glGame(glData.RTSGame).Bat) Then
                glGame(glData.RTSGame).AIPitch = False
                DoEvents()
                PreABAI()
                DisplayNewAB()
            End If
        End If

        glData.Lock = False
    End Sub
    ''' <summary>
    ''' Runs an auto-play to the stop point chosen in the APGame_Click dialog, blocking input and
    ''' showing a wait cursor meanwhile.
    ''' </summary>
    Sub AP_Game(sender As Object, e As MouseButtonEventArgs)
        If mClicked Then
            e.Handled = True
            Exit Sub
        End If
        mClicked = True
        glData.Lock = True

        Dim iText As TextBlock = sender
        ' Removing the handler and setting mClicked both stop a second click from starting another
        ' run while AutoPlay is busy.
        RemoveHandler iText.MouseDown, AddressOf AP_Game
        Mouse.OverrideCursor = Cursors.Wait
        Dim vTag As Object = sender.Tag
        ' The Tag is read with Val, so a non-numeric tag gives 0 and matches no stop point below.
        glGame(glData.RTSGame).ForceAuto = Val(vTag)

        Select Case glGame(glData.RTSGame).ForceAuto
            Case 3
                glGame(glData.RTSGame).ForceInn = 4
                glGame(glData.RTSGame).ForceTeam = 0
            Case 4
                glGame(glData.RTSGame).ForceInn = 7
                glGame(glData.RTSGame).ForceTeam = 0
            Case 5
                glGame(glData.RTSGame).ForceInn = 10
                glGame(glData.RTSGame).ForceTeam = 0
            Case 6
                glGame(glData.RTSGame).ForceInn = 99
                glGame(glData.RTSGame).ForceTeam = 0
            Case 2
                glGame(glData.RTSGame).ForceInn = glGA(glData.RTSGame).inn_2020 + 1
                glGame(glData.RTSGame).ForceTeam = 0
            ' +1 half inning: with Bat = 0 in inning 5 the stop is inning 5 for team 1; with Bat =
            ' 1 it is inning 6 for team 0.
            Case 1
                If glGame(glData.RTSGame).Bat = 0 Then
                    glGame(glData.RTSGame).ForceInn = glGA(glData.RTSGame).inn_2020
                    glGame(glData.RTSGame).ForceTeam = 1
                Else
                    glGame(glData.RTSGame).ForceInn = glGA(glData.RTSGame).inn_2020 + 1
                    glGame(glData.RTSGame).ForceTeam = 0
                End If
        End Select
        ' Auto options are saved to AutoOptionsOld before AutoPlay and copied back afterwards, so
        ' the run cannot leave them changed; AutoReRoll is forced False both times.
        For t As Integer = 0 To 1
            glGame(glData.RTSGame).AutoOptionsOld.AutoAtBat(t) = glGame(glData.RTSGame).AutoOptions.AutoAtBat(t)
            glGame(glData.RTSGame).AutoOptionsOld.AutoDecide(t) = glGame(glData.RTSGame).AutoOptions.AutoDecide(t)
            glGame(glData.RTSGame).AutoOptionsOld.AutoReRoll(t) = False
            glGame(glData.RTSGame).AutoOptionsOld.AutoSub(t) = glGame(glData.RTSGame).AutoOptions.AutoSub(t)
        Next

        glGame(glData.RTSGame).Auto = True
        glRTS.RTSPitches = 0
        AutoPlay()
        ' Clearing ForceAuto and Auto after the run returns the game to manual play.
        glGame(glData.RTSGame).ForceAuto = 0
        glGame(glData.RTSGame).Auto = False
        For t As Integer = 0 To 1
            glGame(glData.RTSGame).AutoOptions.AutoAtBat(t) = glGame(glData.RTSGame).AutoOptionsOld.AutoAtBat(t)
            glGame(glData.RTSGame).AutoOptions.AutoDecide(t) = glGame(glData.RTSGame).AutoOptionsOld.AutoDecide(t)
            glGame(glData.RTSGame).AutoOptions.AutoReRoll(t) = False
            glGame(glData.RTSGame).AutoOptions.AutoSub(t) = glGame(glData.RTSGame).AutoOptionsOld.AutoSub(t)
        Next
        glGame(glData.RTSGame).Team(0).AutoPlay = False
        glGame(glData.RTSGame).Team(1).AutoPlay = False

        glGame(glData.RTSGame).Radio_Stats(eStats.simble) = 0
        glGame(glData.RTSGame).Radio_Stats(eStats.simsteal) = 0
        glGame(glData.RTSGame).Radio_Stats(eStats.simpitch) = 0

        ' A negative per-game delay (indexed RTSGame + 1) is subtracted, which adds its size to
        ' RTSPitches; e.g. 10 pitches with a delay of -3 become 13, and any still-negative count
        ' is set to 1.
        If glRTS.InProgress Then
            If glRTS.Delay(glData.RTSGame + 1) < 0 Then
                glRTS.RTSPitches -= glRTS.Delay(glData.RTSGame + 1)
            End If
            If glRTS.RTSPitches < 0 Then glRTS.RTSPitches = 1
            PlayRTS()
            DisplayReplayNetwork()
        End If

        ' A finished game goes straight to DisplayFinish with the lock released; otherwise the
        ' next at-bat is shown.
        If glGA(glData.RTSGame).Over = False Then
            UnLockSub()
            DisplayNewAB(False, False)
        Else
            glData.Lock = False
            DisplayFinish()
        End If
        Mouse.OverrideCursor = Nothing
    End Sub
    ''' <summary>
    ''' Flips the clicked team's option and redraws the dialog; ALL (type 0) sets substitution,
    ''' decision and at-bat together to the new mOptALL value.
    ''' </summary>
    Sub AI_Game(sender As Object, e As MouseButtonEventArgs)
        Dim m As Object = sender.Tag
        Dim LeadArray() As String = Split(m, ":")
        Dim iTeam As Integer = Val(LeadArray(0))
        Dim iType As Integer = Val(LeadArray(1))
        Select Case iType
            Case 0
                mOptALL(iTeam) = Not mOptALL(iTeam)
                glGame(glData.RTSGame).AutoOptions.AutoSub(iTeam) = mOptALL(iTeam)
                glGame(glData.RTSGame).AutoOptions.AutoDecide(iTeam) = mOptALL(iTeam)
                glGame(glData.RTSGame).AutoOptions.AutoAtBat(iTeam) = mOptALL(iTeam)
            Case 1
                glGame(glData.RTSGame).AutoOptions.AutoSub(iTeam) = Not glGame(glData.RTSGame).AutoOptions.AutoSub(iTeam)
            Case 2
                glGame(glData.RTSGame).AutoOptions.AutoDecide(iTeam) = Not glGame(glData.RTSGame).AutoOptions.AutoDecide(iTeam)
            Case 3

            Case 4
                glGame(glData.RTSGame).AutoOptions.AutoAtBat(iTeam) = Not glGame(glData.RTSGame).AutoOptions.AutoAtBat(iTeam)
            Case 5
                glGame(glData.RTSGame).AutoOptions.OverRideInfield(iTeam) = Not glGame(glData.RTSGame).AutoOptions.OverRideInfield(iTeam)
        End Select

        ' Redrawing reads the updated AutoOptions, so each image shows the new Yes/No state.
        AIGame_click()
    End Sub
#End Region
End Module
