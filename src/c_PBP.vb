''' <summary>
''' Friend, so it is visible only inside this assembly. Array bounds are inclusive: a bound of 3
''' gives four entries, 0 to 3.
''' </summary>
<Serializable()> Friend Class c_PBP
    Public OnB As Boolean = False
    Public NoSteal As Integer
    Public Foul As Integer
    Public IBB As Boolean
    Public LOB As Integer
    Public POS As Integer
    Public NextColumn As Boolean
    Public ThrowError As Boolean
    Public ThrowBase(3) As Integer
    Public StealBox As String
    Public CaughtStealBox As String
    Public ThrowBaseResult(3) As Integer
    ''' <summary>
    ''' The three ThrowErrorFielder arrays share bound 5, like Fielder.
    ''' </summary>
    Public ThrowErrorFielder(5) As Integer
    Public ThrowErrorFielderID(5) As Integer
    Public ThrowErrorFielderID_Box(5) As Integer
    Public Catcher As Integer
    Public BatTeam As Integer 'Home, Away
    Public Batter As Integer
    Public Pitcher As Integer
    Public Inns As Integer 'Inning
    Public Outs As Integer 'Outs
    Public Base(3) As Integer 'One if runner on base, else zero
    ''' <summary>
    ''' Two entries, indexes 0 and 1.
    ''' </summary>
    Public Score(1) As Integer 'Runs home,away
    Public BaseResult(3) As Integer 'Base runner result
    Public BaseAnimResult(3) As Integer 'Base runner advance before steal and wp/pb and ss
    Public BaseSteal(3) As Integer 'Base runner stole
    Public Result As Integer 'Result No
    ''' <summary>
    ''' Fielder, FielderID and FielderID_Box share bound 5, so one index lines up across all three.
    ''' </summary>
    Public Fielder(5) As Integer 'Fielder Positions
    Public ErrorFielder As Integer 'Which fielder committed the error
    Public Out(5) As Integer 'Out = base only, in air = I followed by base no. 1st is fielder target, second is actual fielder. 4 - 3D2
    Public NewOut As Integer 'Sacrifice, caught stealing, foced.
    Public ForwardBatter As Boolean 'Sac Fly, double play etc
    Public BFPBatter As Boolean
    Public Bunt As Boolean 'if batter bunt
    Public BuntRunnerAdvance As Boolean 'if base runner runs on a bunt
    Public NOOuts As Integer 'Number of outs recorded by result
    Public Scoring As String
    Public FielderID(5) As Integer 'Card No of fielder
    Public FielderID_Box(5) As Integer 'Card No of fielder
    ''' <summary>
    ''' Both entries start as Nothing.
    ''' </summary>
    Public Subs(1) As String 'Subs made
    Public sH As Boolean
    Public sF As Boolean
    Public Steal As Boolean
    Public HR As Boolean
    Public Column As Integer
    Public PitchResult As Integer
    Public BatH As Integer
    Public PitchH As Integer
    Public Missed As Integer
    Public RPR As Integer
    Public Last2Balls As Boolean 'First Walk Advance

    '1.3.0.1
    Public BatterUp As Integer
    Public NORuns As Integer
    ''' <summary>
    ''' Nine by two entries: indexes 0 to 8, then 0 to 1.
    ''' </summary>
    Public Ejected(8, 1) As Integer
    Public RBI As Integer
    Public AB As Integer
    Public Cycle As Boolean

End Class
