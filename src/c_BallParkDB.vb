''' <summary>
''' Serializable record of strings, seven-element integer columns, opacity Singles and flags, with
''' no logic. The New-suffixed column arrays and FoulNew match the original set in shape, but
''' nothing here copies one set into the other.
''' </summary>
<System.Serializable()> _
Public Class c_BallParkDB

    ''' <summary>
    ''' Two elements, indexes 0 and 1.
    ''' </summary>
    Public PName(1) As String
    Public City As String
    ''' <summary>
    ''' Bound 6 gives seven elements, indexes 0 to 6; every Col array in this class has that shape.
    ''' </summary>
    Public Col6L(6) As Integer
    Public Col6R(6) As Integer
    Public Col3(6) As Integer
    Public Col2(6) As Integer
    Public Year As Integer
    Public Foul As Integer
    Public Dome As Boolean
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so it can be read before it is assigned.
    ''' </summary>
    Public DefaultD As String = ""
    Public DefaultE As String = ""
    Public DefaultN As String = ""

    ''' <summary>
    ''' All eight opacity values start at 0 until other code sets them.
    ''' </summary>
    Public Opacity_Chartbook As Single = 0
    Public Opacity_Scoreboard As Single = 0
    Public Opacity_Field As Single = 0
    Public Opacity_Cards As Single = 0

    Public Opacity_ChartbookN As Single = 0
    Public Opacity_ScoreboardN As Single = 0
    Public Opacity_FieldN As Single = 0
    Public Opacity_CardsN As Single = 0

    Public Col6LNew(6) As Integer
    Public Col6RNew(6) As Integer
    Public Col3New(6) As Integer
    Public Col2New(6) As Integer

    Public D26 As Boolean
    Public FoulNew As Integer
    Public RAFT_Col2 As Integer

    Public bRAFT As Boolean
    Public bRaftFixed As Boolean
    Public RAFT_Col4 As Integer
    Public RAFT_Col6_LHB As Integer
    Public RAFT_Col6_RHB As Integer


End Class
