''' <summary>
''' Serializable holder of four integers, all zero on a new instance.
''' </summary>
<System.Serializable()> _
Public Class c_GameInternet

    Public OptionArrived As Integer
    Public OptionNeeded As Integer
    Public ServerTeam As Integer
    Public ClientTeam As Integer

End Class
