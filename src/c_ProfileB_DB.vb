''' <summary>
''' Serializable profile of substitution and scaling settings; INJ is declared without bounds, so it
''' stays Nothing until assigned.
''' </summary>
<Serializable()> Public Class c_ProfileB_DB
    Public Bunt As Integer
    Public HR As Integer
    Public PH(1) As Integer
    Public PR As Integer
    Public Key As Integer 'clutch/key hitter
    Public NoSub(5) As Integer
    Public DefSub(9) As Integer
    Public BlowOut(9) As Integer 'blowout subs
    Public ScalePA As Single
    Public ScaleFG(10) As Single
    Public ID As Integer
    Public UIDS As String
    Public INJ(,) As Integer
End Class
