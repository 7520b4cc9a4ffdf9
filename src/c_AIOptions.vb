<System.Serializable()> _
Public Class c_AIOptions
    Public EP(1) As Integer     '// Win vs Wins (0) - Bats for preference
    ''' <summary>
    ''' EPAdd(3) holds four entries, index 0 to 3.
    ''' </summary>
    Public EPAdd(3) As Integer

End Class
