''' <summary>
''' Two serializable Friend classes of per-game counters. c_BatStats holds three-element count
''' arrays, a Hits table and a reference to a c_FieldStats. c_FieldStats holds ten-element arrays
''' indexed 0 to 9 alongside single counters. The empty constructor never creates Field, so it stays
''' Nothing until assigned, and any read through it before then throws NullReferenceException.
''' </summary>
<System.Serializable()> _
Friend Class c_BatStats


    Public id As Integer
    Public AB(2) As Integer
    Public Runs(2) As Integer
    ''' <summary>
    ''' Bounds 4 and 2 give 5 rows by 3 columns, 15 cells in all.
    ''' </summary>
    Public Hits(4, 2) As Integer
    Public RBI(2) As Integer
    Public BB(2) As Integer
    Public IBB(2) As Integer
    Public k(2) As Integer
    Public HBP(2) As Integer
    Public sH(2) As Integer
    Public sF(2) As Integer
    Public GDP(2) As Integer
    Public sB(2) As Integer
    Public CS(2) As Integer

    Public Field As c_FieldStats 'Fielding Stats



    Public CountAB As Integer
    Public Missed As Integer

    Public AVG As Single
    Public OBP As Single
    Public SLG As Single

    Public Cum_2B As Integer
    Public Cum_3B As Integer
    Public Cum_HR As Integer
    Public Cum_RBI As Integer
    Public Cum_SB As Integer
    Public Cum_CS As Integer
    Public Cum_Runs As Integer

    Public Injured As Boolean
    Public Ejected As Boolean

    Public MVP As Integer
    Public Track_PO As Integer

    Public CIPA As Integer

    ''' <summary>
    ''' Bound 18 gives 19 elements, indexes 0 to 18.
    ''' </summary>
    Public Stat_Tracking(18) As Integer

        ''' <summary>
        ''' Does nothing. The arrays come from their declarations, and Field is left as Nothing.
        ''' </summary>
        Public Sub New()

        End Sub

End Class

''' <summary>
''' Here sB and CS are single Integers, whereas the same names in c_BatStats are three-element
''' arrays.
''' </summary>
<System.Serializable()> _
Friend Class c_FieldStats

    Public POS As Integer
    Public G(9) As Integer
    Public Start(9) As Integer
    Public Played(9) As Integer
    Public PutOut(9) As Integer
    Public Assist(9) As Integer
    Public FError(9) As Integer
    Public DP(9) As Integer
    Public TP(9) As Integer
    Public PB As Integer
    Public OrigPos As Integer   '// Used to check if a pinch hitter at a different pos
    Public PosString(5) As Integer

    Public sB As Integer
    Public CS As Integer
    Public PO As Integer

End Class
