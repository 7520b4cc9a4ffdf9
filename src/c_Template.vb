''' <summary>
''' Team and year with two-slot Int64 Fore, Back and High arrays.
''' </summary>
Public Class c_Template
    Public Team As String
    Public Year As Integer
    Public Fore(1) As Int64
    Public Back(1) As Int64
    Public High(1) As Int64
End Class
