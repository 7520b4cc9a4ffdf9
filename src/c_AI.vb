''' <summary>
''' Holds OBP, SLG and BA Max and Better values plus a Use flag.
''' </summary>
Public Class c_AI
    Public OBP_Max As Single
    Public SLG_Max As Single
    Public BA_Max As Single
    Public OBP_Better As Single
    Public SLG_Better As Single
    Public BA_Better As Single
    Public Use As Boolean
End Class
