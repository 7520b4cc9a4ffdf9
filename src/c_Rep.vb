''' <summary>
''' A plain set of report-selection fields with no behaviour and no Serializable mark. Each Integer
''' starts at 0 and each Boolean at False.
''' </summary>
Public Class c_Rep
    Public Report As Integer
    Public LR As Integer
    Public Month As Integer
    Public TeamF As Integer
    Public TeamA As Integer
    Public BatPos As Integer
    Public PRole As Integer
    Public Park As Integer
    Public FPos As Integer
    Public Team As Boolean
    Public Sort As Integer
    Public Weekly As Boolean
    Public Real As Boolean
End Class
