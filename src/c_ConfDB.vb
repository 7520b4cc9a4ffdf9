''' <summary>
''' Serializable record of two strings and one integer, with no logic.
''' </summary>
<System.Serializable()> _
Public Class c_ConfDB

    Public Name As String
    Public sName As String
    Public DH As Integer

End Class
