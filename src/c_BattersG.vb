''' <summary>
''' Friend, serializable record that repeats many c_BattersDB fields, adds MainID and InGame, and
''' leaves out the others. Nothing here copies values between the two types. Fielding slots start as
''' Nothing, and the four Matrix tables are 7-by-7.
''' </summary>
<System.Serializable()> _
Friend Class c_BattersG

    Public ID As Integer
    ''' <summary>
    ''' Held apart from ID, and nothing here ties the two together.
    ''' </summary>
    Public MainID As Integer
    Public UID As Integer
    Public UIDS As String
    Public Year As Integer
    Public Team As Integer
    Public cName As String
    Public sName As String
    Public Steal As String
    Public Jump As Integer
    Public Speed As Integer
    Public Fielding(9) As c_FieldPlayerDB
    Public RAFTBPAdj As Integer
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
    Public TeamGL As Integer
    ''' <summary>
    ''' Starts False on a new instance.
    ''' </summary>
    Public InGame As Boolean
    Public Games As Integer
    Public AsDH As Integer
    Public TradePct As Integer
    Public OrigTeam As Integer
    Public TeamTrade As Integer
    Public SeasonCode As String
    Public ADJ_AB As Single

End Class
