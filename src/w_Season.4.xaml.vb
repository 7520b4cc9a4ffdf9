Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Threading

Partial Public Class w_Season

    Inherits Window

End Class
