Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Display_RTSFinish
    Public Sub ShowRTSINProgress()
        'after a RTS game has been played the user can either 1) quit or 2) simulate the remainder of the games instantly
        'or 3) go through each of the remaining games as they are presented
        'change the form view, show the final score of the completed game and then give options for the remaining games
        With glSeasonW
            .stk_Icon2.Children.Clear()
            Dim mAllItem As Integer = glSeasonW.ActualHeight / 45

            'rows: Title, Text, then the three options
            With .bdr_final
                Dim mGridBar As New Grid
                SetGrid(mGridBar, 5, 1, glSeasonW.ActualWidth / 30)
                Display_Team.AddGridTB(mGridBar, "GAME SIMULCAST OPTIONS", Brushes.White, 0, 0, "BC", 16)
                .Child = mGridBar
                Dim mText As String
                mText = "There are still other games in progress.  You have three options:"
                Display_Team.AddGridTB(mGridBar, mText, Brushes.White, 1, 0, "C.", 11)
                mGridBar.Children.Add(AddButton("Autoplay games to a finish", "RTSFinish", 21, 2, 0, True, False, False, True, 1, False, 0, 1, False, False, False))
                mGridBar.Children.Add(AddButton("Return to schedule screen to complete games later", "RTSReturn", 21, 3, 0, True, False, False, False, 1, False, 0, 1, False, False, False))
                mGridBar.Children.Add(AddButton("Remain on this screen and complete games now", "RTSStay", 21, 4, 0, True, False, False, False, 1, False, 0, 1, False, False, False))

            End With
        End With
    End Sub
    Public Sub RTSAction(ByVal sender As Object, e As RoutedEventArgs)
        ' An empty Tag marks a button that has already been acted on, so a second click before the
        ' screen is rebuilt does nothing.
        Dim mReturnTag As Object = CType(sender, FrameworkElement).Tag
        If mReturnTag = "" Then e.Handled = True : Exit Sub

        Dim mStartGame As Integer
        Dim mSelect As Button
        mSelect = CType(sender, Button)
        ' Clearing the Tag arms the guard above for any later click on this same button.
        mSelect.Tag = ""
        e.Handled = True
        Select Case mReturnTag
            Case "RTSFinish"
                'quick play through all the games by playing each at bat and pitch until the game is over.  Games that are over are skipped
                Dim mCurrentGame As Integer = glData.RTSGame
                Dim mDone As Boolean
                With glData
                    ' The loop counter is glData.RTSGame itself, so SaveGame and
                    ' UpdateScheduleSave see each game as the current one; it ends at glGA.Count,
                    ' so it is restored below.
                    For .RTSGame = 0 To glGA.Count - 1
                        If glGA(.RTSGame).Over = False Then
                            SaveGame(glGA(.RTSGame).id, .RTSGame)
                            UpdateScheduleSave(.RTSGame)
                        End If
                    Next
                End With
                ' Schedule and RTS state are written to the season folder before the quick play
                ' starts.
                LSBinary(glScheduleDB, glUserPath & "seasons\" & Trim(glYear) & "\Schedule.re4")
                LSBinary(glRTS, glUserPath & "seasons\" & Trim(glYear) & "\RTS.re4")
                glData.RTSGame = mCurrentGame
                mDone = True
                Do
                    With glRTS
                        .RTSPitches = 1

                        ' Delay is read one index above the game. A negative delay adds its size
                        ' to the pitch count: a delay of -3 gives RTSPitches = 4.
                        If .Delay(glData.RTSGame + 1) < 0 Then .RTSPitches -= .Delay(glData.RTSGame + 1)
                        For mStartGame = 0 To .NoGames - 1
                            ' Every game is unpaused so each PlayRTS pass advances all of them.
                            If .Paused(mStartGame) <> 0 Then .Paused(mStartGame) = 0
                        Next
                    End With
                    PlayRTS()
                    ' mDone is reset on every pass, and the loop ends only once every game from 0
                    ' to NoGames - 1 reports Over.
                    mDone = True
                    For mStartGame = 0 To glRTS.NoGames - 1
                        If glGA(mStartGame).Over = False Then mDone = False : Exit For
                    Next
                Loop Until mDone
                ' Saved once, after every game is over.
                ActuallySaveGame()


                'and then exit out to the game schedule with all the game results.  This might be quick for NFL or NBA games
                'but may take a while for MLB or high school games
            Case "RTSReturn"
                'used to just quit but that killed the other RTS games.  so exits back to the game schedule but
                'keeps the RTS schedule intact so the user can do other things, work in the front office etc then go
                'back when and if they want.

                'kind of annoying that it saves the whole game schedule which may be 20 MB, but can live with it
                'would be better to save just the RTS and Schedule files plus the ARZ file for lineups they entered
                'just in case, but saving the game is the best way to save the DH and other system defaults the user selected
                ActuallySaveGame()

                'you are back in the schedule page
            Case "RTSStay"
                'just stays on the screen and shows the game update and the user can click on the game he wants to play.
                Display_Final.DisplayFinal(True)
                SetFieldIcons()
        End Select
    End Sub
End Module
