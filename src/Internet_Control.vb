''' <summary>
''' Which side of the current game this copy manages in an internet game: the server manages
''' Internet.ServerTeam and the client Internet.ClientTeam. Offline both answers are False.
''' </summary>
Module Internet_Control
    Public Function AmIBattingTeam() As Boolean
        With glGame(glData.RTSGame)
            If glInternet.AmIClient Then Return .Internet.ClientTeam = .Bat
            Return glInternet.AmIServer And .Internet.ServerTeam = .Bat
        End With
    End Function

    Public Function AmIFieldingTeam() As Boolean
        With glGame(glData.RTSGame)
            If glInternet.AmIClient Then Return .Internet.ClientTeam = 1 - .Bat
            Return glInternet.AmIServer And .Internet.ServerTeam = 1 - .Bat
        End With
    End Function
End Module
