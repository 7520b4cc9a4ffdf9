''' <summary>
''' Plays the background games of a real-time session pitch by pitch while one game stays on screen.
''' Each outer pass visits every game, and each eligible, unfinished game is played by AutoPlay,
''' which reads glData.RTSGame to know which game it is acting on. The game's auto options are saved
''' before the call and restored after it. glData.RTSGame is then set back to the displayed game.
''' </summary>
Module Engine_PlayRTS
    Public Sub PlayRTS()
        If Not glRTS.InProgress Then Exit Sub
        Do
            For g = 1 To glRTS.NoGames
                glRTS.Delay(g) += 1
                ' g runs from 1 but the game arrays start at 0, hence g - 1. The displayed and
                ' paused games are skipped, and a game waits until its Delay count rises above
                ' zero.
                If Not (glRTS.ThisGame = g - 1) And glRTS.Delay(g) > 0 And glRTS.Paused(g - 1) = 0 Then
                    If Not glGA(g - 1).Over Then
                        glData.RTSGame = g - 1
                        'Auto play pitch
                        For z As Integer = 0 To 1
                            glGame(glData.RTSGame).AutoOptionsOld.AutoAtBat(z) = glGame(glData.RTSGame).AutoOptions.AutoAtBat(z)
                            glGame(glData.RTSGame).AutoOptionsOld.AutoDecide(z) = glGame(glData.RTSGame).AutoOptions.AutoDecide(z)
                            glGame(glData.RTSGame).AutoOptionsOld.AutoReRoll(z) = False
                            glGame(glData.RTSGame).AutoOptionsOld.AutoSub(z) = glGame(glData.RTSGame).AutoOptions.AutoSub(z)
                        Next z
                        ' ForceInn -99 and Auto hold only for this call and are cleared right
                        ' after it.
                        glGame(glData.RTSGame).Auto = True
                        glGame(glData.RTSGame).ForceInn = -99
                        AutoPlay(False, False)
                        glGame(glData.RTSGame).ForceAuto = 0
                        glGame(glData.RTSGame).Auto = False
                        For z As Integer = 0 To 1
                            glGame(glData.RTSGame).AutoOptions.AutoAtBat(z) = glGame(glData.RTSGame).AutoOptionsOld.AutoAtBat(z)
                            glGame(glData.RTSGame).AutoOptions.AutoDecide(z) = glGame(glData.RTSGame).AutoOptionsOld.AutoDecide(z)
                            glGame(glData.RTSGame).AutoOptions.AutoReRoll(z) = False
                            glGame(glData.RTSGame).AutoOptions.AutoSub(z) = glGame(glData.RTSGame).AutoOptionsOld.AutoSub(z)
                        Next z
                        glGame(glData.RTSGame).Team(0).AutoPlay = False
                        glGame(glData.RTSGame).Team(1).AutoPlay = False
                        glGame(glData.RTSGame).Radio_Stats(1) = 0
                        glGame(glData.RTSGame).Radio_Stats(2) = 0
                        glGame(glData.RTSGame).Radio_Stats(3) = 0
                    End If
                End If
            Next
            ' Each outer pass plays one pitch in each eligible game.
            glRTS.RTSPitches -= 1
        Loop Until glRTS.RTSPitches = 0
        glData.RTSGame = glRTS.ThisGame
    End Sub
End Module
