''' <summary>
''' This class has the same rating fields as c_PitchersDB plus MainID, InGame, StarterIPAllowed and
''' the Internet fields. Unlike c_PitchersDB, Fielding is not created here, so it is Nothing until
''' assigned.
''' </summary>
<System.Serializable()> _
Friend Class c_PitchersG

    Public MainID As Integer
    Public Fielding As c_FieldPlayerDB
    Public Matrix(6, 6) As String
    Public Matrix1(6, 6) As String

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
    Public Start As Integer
    Public StartBonus As Integer
    Public Relief As Integer
    Public ReliefBonus As Integer
    Public Throws As Integer
    Public Switch As Boolean = False
    Public Hold As Integer
    Public wp As Integer
    Public Age As Integer
    Public BatHand As Integer
    Public HR(6, 2) As Integer
    Public Bunt As Integer
    Public InGame As Boolean
    Public BF As Integer
    Public RRLL As Integer
    Public GBFB As Integer
    Public Games As Integer
    Public TempS1 As String
    Public TradePct As Integer
    Public EH As Integer
    Public BFBoost As Integer = 0   '//Use for AI to control how long it stays in the game
    Public StarterIPAllowed As Integer = 0  '//Used for AI, what was their original max IP (Starter)
    '//Internet Game Info
    Public InternetStartFat As Integer = 0
    Public InternetReliefFat As Integer = 0

End Class
