''' <summary>
''' Serializable set of four-element arrays, indexes 0 to 3, plus two integers and a flag. All start
''' as False, zero or Nothing.
''' </summary>
<System.Serializable()> _
Public Class c_Steal

    Public CanManualSteal(3) As Boolean
    Public BlockSteal(3) As Boolean
    Public IsStealing(3) As Boolean
    Public PH(3) As Boolean
    Public JumpBase As Integer
    Public CanCancel1st As Boolean
    Public StealBase As Integer
    Public StealCode(3) As String

End Class
