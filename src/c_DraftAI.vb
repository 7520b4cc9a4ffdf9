''' <summary>
''' Serializable per-team record whose constructor creates an empty AIPref collection. OffPos is
''' 11-by-3 and PitchPos is 6-by-2.
''' </summary>
<System.Serializable()> _
Public Class c_DraftAI

    Public AI As Boolean
    Public AIType As Integer
    Public OffPos(10, 2) As Integer
    Public PitchPos(5, 1) As Integer
    Public AIPref As System.Collections.ObjectModel.Collection(Of Integer)

    Public Sub New()
        AIPref = New System.Collections.ObjectModel.Collection(Of Integer)
    End Sub

End Class
