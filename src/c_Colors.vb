''' <summary>
''' Holds three WPF Color values: background, highlight and replay blue.
''' </summary>
Friend Class c_Colors
    Public Background As New System.Windows.Media.Color
    Public Highlight As New System.Windows.Media.Color
    Public ReplayBlue As New System.Windows.Media.Color
End Class
