''' <summary>
''' Serializable set of fixed-size tables. Lineup_S and LineupG_S have no bounds, so they stay
''' Nothing until code allocates them with ReDim or New.
''' </summary>
<System.Serializable()> _
Public Class c_BatStatsPlayerDB

    Public FieldG(10) As Integer
    Public Lineup(9, 2) As Integer
    Public LineupG(10, 2) As Integer
    ''' <summary>
    ''' Bound 40 gives 41 elements, indexes 0 to 40.
    ''' </summary>
    Public Real_T(40) As Single
    Public Real_S(40) As Single
    Public RealF_T(20, 10) As Single
    Public RealF_S(20, 10) As Single
    Public Lineup_S(,) As Integer
    Public LineupG_S(,) As Integer

End Class
