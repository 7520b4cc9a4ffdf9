''' <summary>
''' Serializable record of identifiers, name strings, four 7-by-7 matrices, a ten-slot
''' c_FieldPlayerDB array and a nested c_BatStatsPlayerDB. Only Profile is created at construction,
''' so Fielding's slots, Stats and PV stay Nothing until other code fills them, and callers must
''' assign or check them before use.
''' </summary>
<System.Serializable()> _
Public Class c_BattersDB

    Public PrintFlag As Integer = 0
    Public DraftRole As Integer
    Public PoolRank As Integer      '// Used for Classic Draft
    Public RAFTBPAdj As Integer
    Public CrossPitcher As Integer = 0      '// If negative, then pitched last season. Positive - pitching next season

    ''' <summary>
    ''' Declared with no bounds, so it is Nothing until it is resized.
    ''' </summary>
    Public PV() As Single
    Public id As Integer
    Public UID As Integer
    Public UIDS As String
    Public Year As Integer
    Public Team As Integer
    Public cName As String
    Public sName As String
    Public Steal As String
    Public Jump As Integer
    Public Speed As Integer
    ''' <summary>
    ''' Ten slots, indexes 0 to 9, and each one starts as Nothing.
    ''' </summary>
    Public Fielding(9) As c_FieldPlayerDB
    ''' <summary>
    ''' Bounds 6 and 6 give a 7-by-7 table of 49 cells, indexes 0 to 6 on each axis. The three
    ''' Matrix tables below share this shape.
    ''' </summary>
    Public Matrix(6, 6) As Integer
    Public Matrix1(6, 6) As String
    Public MatrixRL(6, 6) As Integer
    Public MatrixBP(6, 6) As Integer
    Public Bats As Integer
    Public Age As Integer
    Public Bunt As Integer
    Public HR(6) As Integer
    Public Pitcher As Integer
    Public PH As Integer
    Public MissedGames As Integer
    Public AIBunt As Integer
    Public ActualG As Integer
    Public Active As Integer
    Public TeamGL As Integer
    ''' <summary>
    ''' Not created here, so it stays Nothing until assigned.
    ''' </summary>
    Public Stats As c_BatStatsPlayerDB
    Public Games As Integer
    Public AsDH As Integer
    Public TradePct As Integer
    Public OrigTeam As Integer
    Public TeamTrade As Integer
    Public SeasonCode As String
    ''' <summary>
    ''' The only nested object created along with the record, so Profile is non-null on a fresh
    ''' instance.
    ''' </summary>
    Public Profile As c_ProfileB_DB = New c_ProfileB_DB
    Public ADJ_AB As Single
    Public InjRating As Integer = 0
    Public InjAdj As Integer = 0
    Public ODR As Boolean = False
    Public ReplacedBy As Integer
    Public TradeG As Integer = 0
    Public WAR As Single = 0
    Public oWAR As Single = 0
    Public dWAR As Single = 0
    Public ErrorBand As Integer = 0
    Public DraftPick As Integer = 0
    Public DraftRound As Integer = 0


End Class
