Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class w_Season
    Inherits Window
End Class
