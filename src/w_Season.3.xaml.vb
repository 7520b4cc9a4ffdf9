Partial Public Class w_Season
    Inherits System.Windows.Window

End Class
