' Declares plain state holders with no methods: a result set of arrays, biography data, Long sound
' handles and, in c_Data, a large collection of UI, input and game-flow fields. Array fields
' declared without bounds stay Nothing until a caller sizes them. The WPF controls that c_Data
' creates at construction tie its construction to a thread that can host WPF objects. The import
' lets TextBlock, TextBox and RichTextBox be named without qualification.
Imports System.Windows.Controls

''' <summary>
''' NoFound starts at 0 and all five arrays start as Nothing. The class is not marked Serializable,
''' unlike c_Bio.
''' </summary>
Public Class c_Found
Public NoFound As Integer
Public FoundID() As Integer
Public FoundIP() As Single
Public FoundGA() As Single
Public FoundPct() As Single
Public FoundwOBA() As Single
End Class

''' <summary>
''' The date parts are separate Integers that start at 0 and are not validated, so a zero month or
''' day can be stored. The string fields start as Nothing.
''' </summary>
<Serializable()>
Public Class c_Bio
    Public b_Year As Integer
    Public b_Month As Integer
    Public b_Day As Integer
    Public b_Country As String
    Public b_State As String
    Public b_City As String
    Public p_Nickname As String
    Public p_Height As Integer
    Public p_Weight As Integer
    Public p_Bats As String
    Public p_Throws As String
    Public d_Day As Integer
    Public d_Month As Integer
    Public d_Year As Integer
    Public UID As String
End Class

''' <summary>
''' Every Long field starts at 0 and the strings start as Nothing.
''' </summary>
Public Class c_Sound
    Public GameIntroSoundChannel As Long
    Public SoundSequence As String
    Public RadioSequence As String
    Public Chart_Crowd As Long
    Public Chart_Run As Long
    Public DiceChannel As Long
    Public RadioChannel As Long
    Public BackgroundChannel As Long
    Public RadioHighlight As String
    Public MainSoundChannel As Long
    Public CommercialChannel As Long
    Public Run As Long
    Public Inn As Long

End Class

''' <summary>
''' Not marked Serializable; it holds WPF controls and brushes alongside ordinary flags and
''' counters.
''' </summary>
Public Class c_Data

    Public Fix1983 As Boolean = False
    Public RaftTest As Boolean = False
    Public ShowingOptions As Boolean
    Public Joe As Boolean
    Public ReturnCode As String
    Public Encyclopedia As Boolean
    Public RarePlay As Boolean
    Public LastScreen As Integer
    Public LastScreenHold As Integer
    Public EncReg As Boolean = False
    Public Encname As String
    Public LinkBrush As System.Windows.Media.Brush
    Public NoNo As Boolean = False
    Public ForcePitchStats As Boolean
    Public TeamLink As Integer
    Public AIReason As String
    Public AILoogyReason As String
    Public ProfileHold As Boolean = False
    Public SeasonWH As Single
    Public SubString As String
    Public NeedRestRedo As Boolean
    Public SeasonWW As Single
    Public SeasonFullW As Single
    Public CloserCount As Integer
    Public SliderCount As Integer
    Public WARCount As Integer
    Public PVCount As Integer
    Public PrintAdd As Boolean
    Public Bunt1O As Integer
    Public Bunt1OLow As Integer
    Public Bunt1OHigh As Integer
    ''' <summary>
    ''' Upper bound 20 gives 21 string slots, indices 0 to 20. ResultTB's bound 1 gives two
    ''' TextBlock slots, both Nothing until assigned.
    ''' </summary>
    Public HRResult(20) As String
    Public ResultTB(1) As TextBlock


    ''' <summary>
    ''' Five slots, indices 0 to 4, all starting at 0.
    ''' </summary>
    Public OptionNumbers(4) As Integer
    Public EntranceReady As Boolean
    Public EntranceClick As Boolean
    Public CanEntranceClick As Boolean

    Public Modal As Boolean
    Public RPO As Boolean
    Public OldBackGroundSound As Boolean
    Public Background As String
    Public Import As Boolean
    Public PrintPBP As Boolean
    Public NoClick As Boolean
    Public Champ As Boolean
    Public ForceTID As Integer

    Public TeamFrom As Integer
    Public PlayerFrom As Integer
    Public LastPark As String

    Public KeyCount As Integer = 0
    Public DoNothing As Boolean
    Public AICancel As Boolean
    Public AIOverRideB As Boolean
    Public AIOverRideP As Boolean
    Public AIConfirm As Boolean
    Public Test As Boolean
    Public Scenario As Boolean = False
    Public PlayerTeam As Integer
    Public OptionNo As Integer
    Public ScoreboardW As Single
    ''' <summary>
    ''' VBFixedString affects only VB runtime file functions such as FilePut and FileGet, which
    ''' write exactly 20 characters. In memory the string keeps whatever length is assigned.
    ''' </summary>
    <VBFixedString(20)> Public Code As String
    Public SeasonString As String
    Public Registered As Boolean
    Public MID As String
    Public Dortatec As Boolean
    Public NoRP As Boolean
    ''' <summary>
    ''' A new Color has every channel at 0.
    ''' </summary>
    Public InputColor As New System.Windows.Media.Color
    ''' <summary>
    ''' TextBox, InputTB and rtbHelp are created when c_Data is constructed. WPF controls can only
    ''' be created on an STA thread, so constructing c_Data on any other thread throws.
    ''' </summary>
    Public TextBox As New TextBox
    Public InputTB As New TextBlock
    Public InputKey As String
    Public InputUNA As Boolean
    Public InputAssist As Boolean
    Public InputShowBatter As Boolean
    Public InputErrorS As String
    Public InputSO(,) As Integer
    Public InputF(,) As Integer
    Public InputForceUNA As Boolean
    Public InputDetail As Integer = 0
    Public InputShowing As Integer
    Public CanSub As Boolean
    ''' <summary>
    ''' Both arrays have ten slots, indices 0 to 9.
    ''' </summary>
    Public Old_LU(9) As Integer
    Public OldField(9) As Integer
    Public UnLockSub As Boolean
    Public HelpMain As Integer
    Public HelpChapter As Integer
    Public HelpFrom As Integer
    Public OptionShowing As Integer
    Public LockSub As Boolean = False
    Public RPWidth As Integer
    Public rtbHelp As New RichTextBox
    Public AP As Boolean
    Public OnReset As Boolean
    Public CustomM As Integer
    Public CustomD As Integer
    Public TopP As Integer
    ''' <summary>
    ''' PlayoffGames, ColSort and OutAss start as Nothing; reading an element before a caller sizes
    ''' the array throws.
    ''' </summary>
    Public PlayoffGames(,) As Integer
    Public ColSort() As Integer
    Public OldTestRare As Boolean
    Public OldCustom As Boolean
    Public ShowingCard As Boolean
    Public OptionNames As Boolean
    Public ToOptions As Integer
    Public RTSBox As Boolean
    Public Message As Integer
    Public RTSGame As Integer
    Public Day As Integer
    Public Month As Integer
    Public Year As Integer
    Public SeasonCreation As Integer
    Public FromStats As Boolean
    Public ForcePID As Integer
    Public BoxScreen As Integer
    Public PID As Integer
    Public PIDFrom As Integer
    Public Emergency As Boolean
    Public AutoDice As Boolean
    Public StadiumScreenMenu As Integer
    Public PlayerScreenMenu As Integer
    Public BPTop As Single
    Public DST As Integer
    Public TestColumn As Integer
    Public InputScoring As Integer
    Public ScoreSetUp As Boolean
    ''' <summary>
    ''' Starts with NoFound at 0 and its arrays as Nothing.
    ''' </summary>
    Public Found As New c_Found
    Public AIStop As Boolean
    Public Abort As Boolean
    Public BatCard As Integer
    ''' <summary>
    ''' BlockSteal, AlreadyScored and Steal each have four slots, indices 0 to 3.
    ''' </summary>
    Public BlockSteal(3) As Integer
    Public QuickAP As Boolean
    Public APStop As Boolean
    Public Team As Integer
    Public ManagerP As Integer
    ''' <summary>
    ''' PList and Comm_Des are created empty at construction, so they are never Nothing on a new
    ''' instance.
    ''' </summary>
    Public PList As New ObjectModel.Collection(Of Integer)
    Public Block As Boolean
    Public AlreadyScored(3) As Boolean
    Public Steal(3) As Boolean
    Public OneYear As Boolean
    Public Lock As Boolean
    Public Comm_Des As New ObjectModel.Collection(Of String)
    Public WaitForFielder As Integer
    Public BlockAll As Boolean


    Public MainMenu As Integer
    Public MainScreenMenu As Integer
    Public TeamMenu As Integer
    Public StandingsShowing As Integer
    Public Selected As String
    Public AvShowing As Integer
    Public AvPitching As Integer
    Public TeamProfile As Integer
    Public OutAss() As Integer


End Class
