Imports System.Windows.Controls

Partial Public Class w_Season
    Inherits System.Windows.Window

#Region "Controls"
#End Region

End Class
