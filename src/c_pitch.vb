''' <summary>
''' This class is not marked Serializable, so runtime serialization cannot save it as part of an
''' object graph.
''' </summary>
Public Class c_Comm

    Public DR As String
    Public DirF As String
    Public Misc As String
    Public MG As String

End Class

''' <summary>
''' The constructor is empty, so PitchCode stays Nothing until assigned. Fields without an
''' initializer start at 0, False or Nothing.
''' </summary>
<System.Serializable()> _
Friend Class c_Pitch

    Public Home As Boolean = False
    Public OUT3 As Boolean = False
    Public Visitor As Boolean = False
    Public HomePlus As Boolean = False
    Public VisitorPlus As Boolean = False

    Public xbcutoff As Integer = 0
    Public CB2014_Col6 As Integer = 0
    Public Col35No As Integer = 0
    Public NoSF As Boolean = False
    Public NoCol4SH As Boolean
    Public NoCol4E As Boolean
    Public StealType As String
    Public BuntChance As Integer
    Public WindEffect As Integer = 0
    Public PrevER As Integer

    Public BuntLead As Boolean

    Public Col255 As Integer

    Public FieldShow As String
    Public ChartToShow As Integer
    Public OptionToShow As Integer

    Public BuntType As Integer
    Public BuntHold3 As Boolean

    ''' <summary>
    ''' OldBaseDisplay, Speed and Out2 each hold four entries, index 0 to 3.
    ''' </summary>
    Public OldBaseDisplay(3) As Integer
    Public PitchCode As c_PitchCode
    Public AminStarted As Boolean
    Public NoAction As Boolean
    Public PitcherRow As Integer

    Public Hold As Boolean
    Public Over As Boolean

    Public sAssist As String
    Public sOut As String
    Public CoverFielder As Integer

    Public Radio_Error As Integer
    Public LeadRunner As Integer

    Public Col3 As Boolean      '// Used for check to see if Col3 during 2 outs
    Public AIOption As Integer
    Public Speed(3) As Integer
    Public Out2(3) As Boolean
    ''' <summary>
    ''' The bounds 4, 1 and 1 give 5 x 2 x 2 = 20 entries.
    ''' </summary>
    Public Ejected(4, 1, 1) As Integer

    Public ReRollFielder As Integer
    Public ThrowSecond As Integer
    Public ThrowHome As Integer

    Public TBCResult As Integer
    Public Bat As Integer
    Public pitch As Integer

    Public HaveReRolled As Boolean
    Public HaveDoubleReRolled As Boolean
    Public HaveTripleReRolled As Boolean
    Public NeedReRoll As Integer
    Public ReRollTeam As Integer
    Public CBOption As Integer      '// WHich C&B Option was chosen
    Public Result As Integer      '// Which row is result
    Public err As Boolean
    Public BatCode As String        '// What is the batters code that the result is against

    Public OptionTeam As Integer
    Public ErrorFielder As Integer              '//Which fielder made the error
    Public OptionSelected As Integer            '// Which move did the Captain select for Captain HR Choice 
    Public HoldBase As Boolean
    Public ActionChartResult As Integer
    Public TBCRunner As Integer
    Public RunnerChoice As Integer
    Public Col4Roll As Boolean
    Public BPE3 As Boolean
    Public InitialChart As Boolean      '// So that it doesn't do chart all the time
    Public Matrix As String
    Public Matrix1 As String

    Public Sub New()

    End Sub

End Class
