''' <summary>
''' Serializable transaction record: integer fields plus a UID string, with no logic.
''' </summary>
<Serializable()> Public Class c_TransactionsDB
    Public id As Integer
    Public UID As String
    Public Team As Integer
    Public Trans As Integer
    Public Day As Integer
    Public Month As Integer
    Public Bat As Integer
    Public pitch As Integer
    Public TType As Integer
End Class
