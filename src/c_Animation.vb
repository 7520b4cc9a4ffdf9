' Holds the data for an animation as plain public fields. Roo_Animation describes one movement of
' a named target between two points over a start and stop time, with display flags. c_Animation
' keeps the shared state: base and fielder points, per-runner arrays, the collection of
' Roo_Animation steps, and two DispatcherTimers.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Public Class Roo_Animation
    Public StartP As New Point
    Public StopP As New Point
    Public Add As New Point
    Public StartTime As Integer
    Public StopTime As Integer
    Public Target As String
    Public Opacity As Boolean
    Public Commentary As Boolean
    Public AirHeight As Integer
    Public OnGround As Integer
    Public InAir As Integer
    Public ShowGlove As Boolean
    Public StopEverything As Boolean
    Public PauseTime As Integer
    Public Fielder As Integer
    Public CommHeader As String
End Class

Public Class c_Animation
    ''' <summary>
    ''' Bases(4) allocates five elements, indexes 0 through 4.
    ''' </summary>
    Public Bases(4) As Point
    ''' <summary>
    ''' FieldPos(9) allocates ten points, indexes 0 through 9.
    ''' </summary>
    Public FieldPos(9) As Point

    Public Ball As Image

    Public WhereBase(3) As Integer
    Public AdvanceTo(3) As Integer
    Public AlreadyScored(3) As Integer
    Public Roo_Anim As New Collection(Of Roo_Animation)
    Public TimeGone As Integer
    Public AllOver As Boolean
    Public Timer As New System.Windows.Threading.DispatcherTimer
    Public CommTimer As New System.Windows.Threading.DispatcherTimer
    Public CommTime As Integer
    Public CommTgt As Integer
    Public BorderWidth As Single
    Public PitchTime As Integer
    Public BaseRunSpeed As Integer
    Public BallWidth As Single
    Public Notes As String
    Public RunnersStart As Integer
    ''' <summary>
    ''' Declared without bounds, so it is Nothing until ReDim sizes it.
    ''' </summary>
    Public TimeatBase(,) As Integer
    Public Ball_Last As New Point
    Public Ball_Time As Integer
    Public HeightAdd As Single
    Public CanvasHeight As Single
    Public StopAt1st As Boolean
    Public PlateW As Single
End Class
