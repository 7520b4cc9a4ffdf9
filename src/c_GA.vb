''' <summary>
''' Friend, serializable record whose constructor creates an empty observable PBP collection, so
''' entries can be added at once. Team has two slots, indexes 0 and 1, and both stay Nothing until
''' assigned.
''' </summary>
<System.Serializable()> _
Friend Class c_GA

    Public Team(1) As c_GATeam
    Public Park_ID As Integer      '// Used for Year to see if big enough for DH
    Public id As Integer
    Public inn_2020 As Integer
    Public NoInns As Integer
    Public Over As Boolean
    Public ScoreX As Boolean
    Public PBP As System.Collections.ObjectModel.ObservableCollection(Of c_PBP)
    Public Scored As Integer
    Public Called As Integer
    Public DH As Integer

    Public Cycle As String
    Public Sub New()
        PBP = New System.Collections.ObjectModel.ObservableCollection(Of c_PBP)
    End Sub

End Class
