''' <summary>
''' Groups five serializable Boolean arrays of three elements each, indexes 0 to 2.
''' </summary>
<System.Serializable()> _
Friend Class c_AutoOptions
    Public AutoReRoll(2) As Boolean
    Public AutoSub(2) As Boolean
    Public AutoDecide(2) As Boolean
    Public AutoAtBat(2) As Boolean
    Public OverRideInfield(2) As Boolean

End Class
