''' <summary>
''' Trace output of the pitcher-change logic (AI_SubPitcher). Nothing is written while
''' glData.ProfileHold is raised.
''' </summary>
Module OutPut

    Public Sub outText(ByVal Text As String)
        If glData.ProfileHold Then Exit Sub
        Debug.Print(Text)
    End Sub

End Module
