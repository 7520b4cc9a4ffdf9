''' <summary>
''' Serializable record of identifiers, name strings, two 7-by-7 string matrices, an HR table and
''' integer ratings. Unlike c_BattersDB, it creates Fielding, Stats and Profile at construction, so
''' all three nested objects are non-null on a new instance. Fielding is a single c_FieldPlayerDB
''' rather than an array. Several fields start at explicit defaults, such as zero counters, False
''' flags and an empty CloserUsage.
''' </summary>
<System.Serializable()> _
Public Class c_PitchersDB

    Public Switch As Boolean = False
    Public BatAvg As Single
    Public bRaft As Boolean
    ''' <summary>
    ''' A single Single here, whereas c_BattersDB declares PV as an unsized array.
    ''' </summary>
    Public PV As Single
    Public PoolRank As Integer      '// Used for Classic Draft
    Public DraftRole As Integer
    Public CloserUsage As String = ""
    Public CrossBatter As Integer = 0

    Public id As Integer
    Public Year As Integer
    Public Team As Integer
    Public cName As String
    Public sName As String
    Public Steal As String
    Public Jump As Integer
    Public Speed As Integer
    Public BCard As Integer
    Public UID As Integer
    Public UIDS As String
    Public Fielding As New c_FieldPlayerDB
    ''' <summary>
    ''' Strings here, whereas c_BattersDB keeps Matrix as Integer. Both are 7-by-7.
    ''' </summary>
    Public Matrix(6, 6) As String
    Public Matrix1(6, 6) As String
    Public Start As Integer
    Public StartBonus As Integer
    Public Relief As Integer
    Public ReliefBonus As Integer
    Public Throws As Integer
    Public Hold As Integer
    Public wp As Integer
    Public Age As Integer
    Public BatHand As Integer
    ''' <summary>
    ''' Bounds 6 and 2 give 7 rows by 3 columns, 21 cells in all.
    ''' </summary>
    Public HR(6, 2) As Integer
    Public Bunt As Integer
    Public Stats As New c_PitchStatsPlayerDB
    Public BF As Integer
    Public RRLL As Integer
    Public GBFB As Integer
    Public Active As Integer
    Public Games As Integer
    Public TempS1 As String
    Public TradePct As Integer
    Public OrigTeam As Integer
    Public Profile As c_ProfileP_DB = New c_ProfileP_DB
    Public ADJ_GS As Single
    Public ADJ_IP As Single
    Public EH As Integer = 0
    Public BFBoost As Integer = 0
    Public InjRating As Integer = 0
    Public InjAdj As Integer = 0
    Public ODR As Boolean = False
    Public ReplacedBy As Integer
    Public TradeG As Integer = 0
    Public Closer As Boolean = False
    Public WAR As Single = 0
    Public Hitter As Boolean


End Class
