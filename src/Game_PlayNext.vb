' Starts the next scheduled game, either from a saved game or by building a new one, and sends it
' to the matching screen. When an internet match is connected, it also settles which side each end
' plays.
Imports System.Windows.Input

Module Game_PlayNext

    Public Sub PlayNext(Optional sSave As Boolean = False, Optional sRTS As Boolean = False, Optional Intro As Boolean = False)
        Mouse.OverrideCursor = Cursors.Wait

        ' The saved-game path cuts both game lists down to slot 0 and loads glMiscDB.NextGame into
        ' it, then exits, skipping the fresh setup below.
        If sSave = True Then
            glGA.Clear()
            glGA.Add(New c_GA)
            glGame.Clear()
            glGame.Add(New c_Game)
            glData.RTSGame = 0
            LoadGame(glMiscDB.NextGame, 0)
            If glInternet.Connected Then
                With glGame.Item(glData.RTSGame)
                    ' Sides are picked only when neither has been set yet.
                    If .Internet.ClientTeam = 0 And .Internet.ServerTeam = 0 Then
                        InternetTeam()
                        Mouse.OverrideCursor = Cursors.Wait
                        ' The client takes whichever side, 0 or 1, the server did not.
                        glGame.Item(0).Internet.ClientTeam = 1 - glGame.Item(0).Internet.ServerTeam
                    End If
                End With
                SendInternetGame(True)
                glInternet.Save = True
                glInternet.OnGameScreenMe = True
            Else
                If Intro = True Then
                    DisplayPreGame()
                Else
                    LoadStadium()
                End If
            End If
            Exit Sub
        End If

        ClearGameForStart(True, 0)
        LoadUpGame()
        SetStartingPitchers()
        SetStartingLineups()
        If glInternet.Connected = True Then
            ' The wait cursor is released while InternetTeam runs and set back afterwards.
            Mouse.OverrideCursor = Nothing
            InternetTeam()
            Mouse.OverrideCursor = Cursors.Wait
            glGame.Item(0).Internet.ClientTeam = 1 - glGame.Item(0).Internet.ServerTeam
            SendInternetGame(False)
        End If
        ShowMainMenu(7)
    End Sub
End Module
