' Fades the batter or pitcher card out, redraws it for the current player, then fades it back in,
' doing nothing in auto games. glData.Lock is forced true for the whole animation and then
' restored to its earlier value, and KeyCount is cleared at the end.
Imports System.Threading

Module Anim_Cards
    Public Sub AnimateBatterSub()
        If glGame(glData.RTSGame).Auto Then Exit Sub
        Dim X As Single
        Dim b As Boolean = glData.Lock

        glData.Lock = True

        ' Opacity drops from 1 in 0.1 steps, one step every 0.1, until X goes below zero, which
        ' takes about eleven frames.
        X = 1
        Do
            glSeasonW.bdr_BatCard.Opacity = X
            Delay(0.1, False)
            X += -0.1
        Loop Until X < 0

        Dim UseBat As Boolean = False
        ShowBatCard(1, fGetBatter(glGame(glData.RTSGame).Bat).id, UseBat, Nothing, Nothing, Nothing)

        X = 0
        Do
            glSeasonW.bdr_BatCard.Opacity = X
            Delay(0.1, False)
            X += 0.1
        Loop Until X > 1

        ' The loop exits once X passes 1, so Single rounding can leave the last opacity just under
        ' full; this pins it to 1.
        glSeasonW.bdr_BatCard.Opacity = 1

        glData.Lock = b

        'Fix if pinches during win rally because they clicked to early
        glData.KeyCount = 0
    End Sub

    Public Sub AnimatePitcherSub()
        If glGame(glData.RTSGame).Auto Then Exit Sub

        Dim X As Single
        Dim b As Boolean = glData.Lock

        glData.Lock = True

        X = 1
        Do
            glSeasonW.bdr_PitchCard.Opacity = X
            Thread.Sleep(100)
            glSeasonW.bdr_PitchCard.Refresh()
            X += -0.1
        Loop Until X < 0

        ' 1 - Bat is the fielding team, so that team's pitcher is shown.
        ShowPitchCard(1, fGetPitcher(1 - glGame(glData.RTSGame).Bat, -1).id, fGetTiredNote, Nothing, Nothing, Nothing,
                      glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp)

        X = 0
        Do
            glSeasonW.bdr_PitchCard.Opacity = X
            Thread.Sleep(100)
            glSeasonW.bdr_PitchCard.Refresh()
            X += 0.1
        Loop Until X > 1
        glSeasonW.bdr_PitchCard.Opacity = 1
        glData.Lock = b

        'Fix if pinches during win rally because they clicked to early
        glData.KeyCount = 0
    End Sub
End Module
