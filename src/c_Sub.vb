Imports System.Windows.Controls
Imports System.Deployment.Application

''' <summary>
''' Only public fields and no methods, so any caller may change any value, and a reused instance
''' keeps whatever the last caller left in it.
''' </summary>
Public Class c_Sub
    ''' <summary>
    ''' Bat has no initializer but still starts False, the same as the flags set explicitly below.
    ''' </summary>
    Public Bat As Boolean
    Public ShowLineup As Boolean = False
    Public NeedDHSwitch As Boolean = False
    Public DHOff As Boolean = False
    ''' <summary>
    ''' Lineup and Field each hold ten slots, indices 0 through 9.
    ''' </summary>
    Public Lineup(9) As Integer
    Public Field(9) As Integer
    Public OldPitcher As Integer = 0
    Public ShowPitchers As Boolean = False
    Public PitcherSlot As Integer = 0
    Public Showing As Integer = 0
    Public Full As Boolean = False
    Public PosSel As Integer = 0

End Class
