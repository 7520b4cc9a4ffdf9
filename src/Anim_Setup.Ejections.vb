Partial Module Anim_Setup

    ''' <summary>
    ''' Empties the current pitch's ejection list (pitch.Ejected, filled by AddPBPEjection for each
    ''' team) as the animation is reset for a new pitch.
    ''' </summary>
    Public Sub ClearEjections()
        With glGame(glData.RTSGame).pitch
            For t As Integer = 1 To 4
                For iTeam As Integer = 0 To 1
                    .Ejected(t, 0, iTeam) = 0
                    .Ejected(t, 1, iTeam) = 0
                Next
            Next
        End With
    End Sub

End Module
