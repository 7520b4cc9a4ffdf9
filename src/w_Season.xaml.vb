' Partial WPF window class declaring only two Boolean flags.
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives

Partial Public Class w_Season
    Inherits Window

    ''' <summary>
    ''' Class-level Dim fields are private, and both start as False.
    ''' </summary>
    Dim mResized As Boolean
    Dim mFirstNew As Boolean

End Class
