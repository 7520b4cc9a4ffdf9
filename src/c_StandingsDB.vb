''' <summary>
''' Serializable standings record of integer counts, Single fields PCT, GB and GBAhead, and L10
''' text; it computes nothing, so whatever updates it must keep these consistent.
''' </summary>
<Serializable()> Public Class c_StandingsDB
    Public HW As Integer
    Public HL As Integer
    Public RW As Integer
    Public RL As Integer
    Public HT As Integer
    Public RT As Integer
    Public W As Integer
    Public l As Integer
    Public t As Integer
    Public PCT As Single
    Public GB As Single
    Public Elim As Integer
    Public L10 As String
    Public Streak As Integer
    Public DivPos As Integer 'stores team in position 1 - 4
    Public DivTie As Integer
    Public GBAhead As Single
End Class
