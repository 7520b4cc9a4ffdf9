''' <summary>
''' Two serializable record classes: c_TeamsDB for a team's settings, role arrays and records, and
''' c_BallParks for a park's names, city and column tables. Neither has methods, so outside code
''' fills and reads every field. A new c_TeamsDB gets its own c_ProfileT_DB in Profile, but Setup8,
''' Setup9 and Setup10 have no bounds and are Nothing until assigned. Arrays declared (5) hold six
''' slots, 0-5, Real_F(20, 10) is 21 by 11, and the colour arrays hold two Longs each. Renaming or
''' retyping fields changes what serialization writes and reads.
''' </summary>
<Serializable()> Public Class c_TeamsDB
    Public LRPriority As Integer = 0
    Public Drafted As Boolean = False
    Public Real_B(40) As Single
    Public ManualDH As Boolean = False
    Public Real_P(40) As Single
    Public Real_F(20, 10) As Single
    Public Name As String
    Public Nickname As String
    Public Year As Integer
    Public Park As Integer
    Public UID As String
    Public ManagerOverride As String = ""
    Public Manager(3) As String
    Public ManagerW(3) As Integer
    Public ManagerL(3) As Integer
    Public LineupNo As Integer
    Public Starters(5) As Integer
    Public Rotation(5) As Integer
    Public Lineups(5) As Integer
    Public Setup(5) As Integer
    Public Setup8() As Integer
    Public Setup9() As Integer
    Public Setup10() As Integer
    Public Closer(5) As Integer
    Public MiddleR(5) As Integer
    Public LongR(5) As Integer
    Public MopUp(5) As Integer
    Public Loogy(5) As Integer
    Public PHL(5) As Integer
    Public PHR(5) As Integer
    Public Conf As Integer
    Public Div As Integer
    Public W As Integer
    Public l As Integer
    Public DivString As String
    Public Franchise As String
    Public sName As String
    Public DH As Integer 'controls if team uses dh or pitchers bat in NL teams
    Public Control As Integer 'is team controlled by human...
    Public Games As Integer
    Public Profile As New c_ProfileT_DB

    Public ForeColour(1) As Long 'allows ground forecolour to be changed...
    Public BackColour(1) As Long
    Public HighColour(1) As Long

    Public ASProfile As Boolean = False
    Public ManageRoster As Boolean = False
    Public ControlNew As Boolean = False 'used by online game to add new control
End Class


<Serializable()> Public Class c_BallParks
    Public PName(1) As String
    Public City As String
    Public Col6L(6) As Integer
    Public Col6R(6) As Integer
    Public Col3(6) As Integer
    Public Col2(6) As Integer
    Public Year As Integer
    Public Foul As Integer
    Public Dome As Boolean
End Class
