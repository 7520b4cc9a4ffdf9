''' <summary>
''' Two Single arrays of 41 elements each, indexes 0 to 40, serialized with the record.
''' </summary>
<System.Serializable()> _
Public Class c_PitchStatsPlayerDB

    Public Real_T(40) As Single
    Public Real_S(40) As Single

End Class
