' Turns a hit type sHit and an optional extra advance sXtra into base results for the batter and
' each occupied base. When ReduceHR is set, a home run (type 4) may first be downgraded.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Module Engine_Hits
    'Hits
    Public Sub Hit(sHit As Integer, Optional sXtra As Integer = 0)
        Dim nP As Integer

        ' The checks run in order: single, then double, then triple. The first one returning True
        ' sets the hit type, and if none does, it stays a home run.
        If sHit = 4 And glSeasonOptions.ReduceHR Then
            If fSingleWins(False) Then
                sHit = 1
            ElseIf fDoubleWins() Then
                sHit = 2
            ElseIf fTripleWins() Then
                sHit = 3
            End If
        End If

        ' The same checks cancel the extra advance for a matching hit type.
        If fSingleWins(False) And sHit = 1 Then sXtra = 0   'remove for combos that do not go first to second
        If fDoubleWins() And sHit = 2 Then sXtra = 0
        If fTripleWins() And sHit = 3 Then sXtra = 0

        nP = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
        If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(nP).ForcedB = -2 Then glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(nP).ForcedB = -99

        'Hits
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 4 + sHit
        If glGame(glData.RTSGame).ThisPBP.Base(1) > 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 5 + sHit + sXtra
        If glGame(glData.RTSGame).ThisPBP.Base(2) > 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 6 + sHit + sXtra
        If glGame(glData.RTSGame).ThisPBP.Base(3) > 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 7 + sHit + sXtra
        glGame(glData.RTSGame).ThisPBP.Result = 6 + sHit

        ' 8 is the ceiling, so every runner on a home run gets exactly 8.
        If glGame(glData.RTSGame).ThisPBP.BaseResult(1) > 8 Then glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 8
        If glGame(glData.RTSGame).ThisPBP.BaseResult(2) > 8 Then glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8
        If glGame(glData.RTSGame).ThisPBP.BaseResult(3) > 8 Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
    End Sub
End Module
