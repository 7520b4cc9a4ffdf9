<Serializable()> Public Class c_HighlightsDB
    Public Game As Integer
    Public type As Integer
    Public DayNumber As Integer
    Public UID As Integer
    Public Team As Integer
    Public Stat As Integer '1=cycle, 2=WP, 3=LP, 4 = save
    Public inn As Integer 'stores how inning cycle was complete in
    ''' <summary>
    ''' Two slots, indexes 0 and 1, like GSScore below.
    ''' </summary>
    Public Score(1) As Integer 'stores score at point of cycle
    ''' <summary>
    ''' Six entries, indexes 0 to 5.
    ''' </summary>
    Public Pitchers(5) As Integer 'stores what pitchers worked in if WP or LP are on the end.
    Public CycleInn As Integer
    Public CycleHitType As Integer
    ''' <summary>
    ''' Eight values, indexes 0 to 7; Single, so fractional stats fit.
    ''' </summary>
    Public GameStats(7) As Single 'used to hold final stats...
    Public Bold As Integer
    Public GSInn As Integer
    Public GSOuts As Integer
    Public GSScore(1) As Integer 'stores score when HR was hit...
    Public GSPitcher As Integer 'stores pitcher that gave up HR
    Public NoHitterInn As Integer
    Public NoHitterOuts As Integer
    Public NoHitterHitType As Integer
End Class
