''' <summary>
''' Holds a year string, saved and exhibition flags and a game ID.
''' </summary>
Public Class c_InternetHeader
    Public Year As String
    Public Saved As Boolean
    Public GameID As Integer
    Public Exhibition As Boolean
End Class
