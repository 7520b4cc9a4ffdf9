''' <summary>
''' Serializable pitching profile with bullpen role fields, HookS, HookR and IBB settings, and scale
''' factors. FAT_Starter, FAT_Relief, Starter and INJ have no declared bounds, so each is Nothing
''' until assigned; xFace(1) holds two entries, 0 and 1.
''' </summary>
<Serializable()> Public Class c_ProfileP_DB
    Public HookS As Integer
    Public HookR As Integer
    Public IBB As Integer
    Public xFace(1) As Integer
    Public Closer As Integer
    Public MopUp As Integer
    Public Setup As Integer
    Public StarterP As Integer
    Public MiddleRelief As Integer
    Public LongRelief As Integer
    Public Loogy As Integer
    Public ScaleGS As Single
    Public ScaleIP As Single
    Public ID As Integer
    Public UIDS As String
    Public FAT_Starter() As Integer
    Public FAT_Relief() As Integer
    Public Starter() As Integer
    Public INJ(,) As Integer
    Public Setup8 As Integer
    Public Setup9 As Integer
    Public Setup10 As Integer
    Public Platoon As Integer
    Public NoReliefNew As Integer
End Class
