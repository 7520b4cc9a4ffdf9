''' <summary>
''' Serializable record of two strings and one integer, with no logic.
''' </summary>
<System.Serializable()> _
Public Class c_DivDB

    Public Name As String
    Public sName As String
    Public Conf As Integer

End Class
