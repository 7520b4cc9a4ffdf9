''' <summary>
''' Serializable lineup record; POS and Field arrays each hold ten entries, 0-9.
''' </summary>
<Serializable()> Public Class c_LineupsDB
    Public Team As Integer
    Public POS(9) As Integer
    Public Field(9) As Integer
    Public Name As String = ""
    Public DH As Integer
    Public GameNo As Integer
    Public StartP As Integer
End Class
