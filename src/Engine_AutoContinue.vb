' Turns the game's "auto watch" mode on and off and drives it with a one-shot timer. AC_Click
' toggles the mode: turning it on goes through SetUPAutoContinue, which saves each side's auto
' options and forces them all on. Turning it off only raises a stop flag. SetAutoContinue must be
' called before each step; it honours that flag or the end of the game by calling
' StopAutoContinue, which restores the saved options. Otherwise it arms the timer, and AC_Tick
' then starts the next pitch.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media.Imaging

Module Engine_AutoContinue
    Public Sub AC_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        With glGame(glData.RTSGame)
            ' Stopping is deferred: the flag is acted on by the next SetAutoContinue call, so the
            ' step already running can finish.
            If .AutoContinue = True Then
                .AutoContinueStop = True
                glSeasonW.img_AC.Visibility = Visibility.Hidden
            Else
                SetUPAutoContinue()
            End If
        End With
    End Sub

    Public Sub SetAutoContinue()
        ' The stop check runs first, so a requested stop or a finished game clears AutoContinue
        ' before the exit test below.
        If (glGame(glData.RTSGame).AutoContinueStop = True) Or (glGA(glData.RTSGame).Over = True) Then StopAutoContinue()
        If glGame(glData.RTSGame).AutoContinue = False Then Exit Sub
        ' Delay shrinks as EOPSpeed grows, e.g. EOPSpeed 0.6 gives CInt(1500 * 0.4) = 600 ms.
        Dim d As Integer = CInt(1500 * (1 - glUserOptions.EOPSpeed))
        gltmr_AC.Interval = TimeSpan.FromMilliseconds(d)
        gltmr_AC.Start()
    End Sub

    Public Sub StopAutoContinue()
        With glGame(glData.RTSGame)
            .AutoContinueStop = False
            .AutoContinue = False
            For i As Integer = 0 To 1
                .AutoOptions.AutoAtBat(i) = .AutoOptionsOld.AutoAtBat(i)
                .AutoOptions.AutoDecide(i) = .AutoOptionsOld.AutoDecide(i)
                ' Re-roll is forced off instead of being restored, since SetUPAutoContinue saves
                ' it as False anyway.
                .AutoOptions.AutoReRoll(i) = False
                .AutoOptions.AutoSub(i) = .AutoOptionsOld.AutoSub(i)
            Next
        End With
        With glSeasonW.img_AC
            Dim bmp As New BitmapImage(New Uri(glPath & "pictures\icons\AC_Play.png"))
            Try
                If glUserOptions.ToolTips = True Then .ToolTip = GetToolTip("Auto Watch", "Click to start auto watch", "", "")
            Catch
            End Try
            .Source = bmp
            DoEvents()
        End With
    End Sub

    Public Sub SetUPAutoContinue()
        With glSeasonW.img_AC
            Dim bmp As New BitmapImage(New Uri(glPath & "pictures\icons\AC_Stop.png"))
            ' Any failure building the tooltip is swallowed so the icon swap still happens.
            Try
                If glUserOptions.ToolTips = True Then .ToolTip = GetToolTip("Auto Watch", "Click to stop auto watch", "", "")
            Catch
            End Try
            .Source = bmp
        End With
        With glGame(glData.RTSGame)
            .AutoContinueStop = False
            .AutoContinue = True
            ' Copies both indices, 0 and 1, before overwriting them below, so StopAutoContinue can
            ' put them back.
            For i As Integer = 0 To 1
                .AutoOptionsOld.AutoAtBat(i) = .AutoOptions.AutoAtBat(i)
                .AutoOptionsOld.AutoDecide(i) = .AutoOptions.AutoDecide(i)
                .AutoOptionsOld.AutoReRoll(i) = False
                .AutoOptionsOld.AutoSub(i) = .AutoOptions.AutoSub(i)
            Next
            .AutoOptions.AutoReRoll(0) = True : .AutoOptions.AutoReRoll(1) = True
            .AutoOptions.AutoDecide(0) = True : .AutoOptions.AutoDecide(1) = True
            .AutoOptions.AutoSub(0) = True : .AutoOptions.AutoSub(1) = True
            .AutoOptions.AutoAtBat(0) = True : .AutoOptions.AutoAtBat(1) = True
        End With
    End Sub

    Public Sub AC_Tick(sender As Object, e As EventArgs)
        ' The timer is stopped at once, so each SetAutoContinue call yields a single tick.
        gltmr_AC.Stop()
        ClearPitchOptionHighlight()
        SetForNextAction(False, False)
        With glGame(glData.RTSGame)
            .Needed = 1
            ' Stealing raises the needed value from 1 to 29.
            If .Stealing Then .Needed = 29
        End With
        If glGame(glData.RTSGame).AutoContinue Then
            glSeasonW.sv_Chartbook.Visibility = Visibility.Visible
            glSeasonW.bdr_matchup.Visibility = Visibility.Collapsed
            AIPrePitch()
            SetAnimation()
            Dice_Animation_Start()
        End If
        ' Both flags are cleared whether or not auto watch is still on.
        glData.LockSub = False
        glData.DoNothing = False
    End Sub

End Module
