''' <summary>
''' Holds six serializable values and no logic, for other code to fill and read.
''' </summary>
<System.Serializable()> _
Public Class c_AIPHSituation
    Public Inning As Integer
    Public Only As Boolean
    Public Between1 As Integer
    Public Between2 As Integer
    Public Band As Integer
    Public Category As Integer

End Class
