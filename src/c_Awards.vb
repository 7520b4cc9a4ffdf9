''' <summary>
''' Award fields: GG and sS hold ten Integers each; TC is 4 by 2, TCP 4 by 3.
''' </summary>
Public Class c_Awards
    Public MVP As Integer
    Public CyYoung As Integer
    Public GG(9) As Integer
    Public TripleCrown As Integer
    Public sS(9) As Integer
    Public Other As Integer
    Public Other1 As Integer
    Public Other2 As Integer
    Public TC(3, 1) As Single
    Public TCP(3, 2) As Single
End Class
