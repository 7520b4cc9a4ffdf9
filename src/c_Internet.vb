' A serializable bundle of public fields describing a connection, the local and remote names and
' play progress, with no behaviour. Message starts as an empty string rather than Nothing, and
' WaitOption starts False. Every other field takes its type's default.
Imports System.Windows.Threading
<Serializable()> Public Class c_Internet
    Public Save As Boolean
    Public ClientConnects As Boolean
    Public IPAddress As String

    Public Message As String = ""
    Public Connected As Boolean
    Public ServercName As String
    Public ClientcName As String
    Public ServersName As String
    Public ClientsName As String

    Public AmIServer As Boolean
    Public AmIClient As Boolean
    Public OnGameScreenMe As Boolean
    Public OnGameScreenHim As Boolean
    Public OnGameScreenBoth As Boolean
    Public Pitcher As Integer
    Public PitcherSlot As Integer
    Public Windup As Boolean
    Public StartPlay As Boolean
    Public FileReceived As Boolean
    Public StartingLU As String
    Public SubString As String
    Public EndPlayHim As Boolean
    Public EndPlayMe As Boolean
    Public OptionReceived As Integer

    Public WaitOption As Boolean = False

End Class
