''' <summary>
''' Serializable record of four integers and one flag, with FError_Base starting at zero.
''' </summary>
<System.Serializable()> _
Public Class c_FieldPlayerDB

    Public Def As Integer
    Public Arm As Integer
    Public FError As Integer
    Public Fav As Boolean
    Public FError_Base As Integer = 0

End Class
