''' <summary>
''' RedLight and GreenLight are public hooks with empty bodies, so calling either does nothing.
''' </summary>
Module Engine_Internet
    Public Sub RedLight()

    End Sub
    Public Sub GreenLight()

    End Sub
End Module
