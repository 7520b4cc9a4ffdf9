''' <summary>
''' Serializable player record linking a UID string to names and per-team ID arrays. Arrays declared
''' (5) hold six entries, 0-5, TeamFT and TeamFS are 6 by 10, and FieldID holds ten. Games is kept
''' as a String rather than a number.
''' </summary>
<Serializable()> Public Class c_UIDDB
    Public UID As String
    Public bRaft As Boolean
    Public cName As String
    Public sName As String
    Public PitchID As Integer
    Public BatID As Integer
    Public FieldID(9) As Integer
    Public TeamPT(5) As Integer
    Public TeamBT(5) As Integer
    Public TeamFT(5, 9) As Integer
    Public ReverseID_BT(5) As Integer
    Public ReverseID_PT(5) As Integer
    Public TeamPS(5) As Integer
    Public TeamBS(5) As Integer
    Public TeamFS(5, 9) As Integer
    Public ReverseID_BID(5) As Integer
    Public ReverseID_PID(5) As Integer
    Public Games As String 'num games played in MLB
    Public Bio As Integer 'real life bio studio ID
    Public Year As Integer
    Public fName As String 'fantasy name
    Public sNameF As String 'fantasy surname
End Class
