' Declares w_Season as a partial WPF window and adds a Refresh extension for UIElement.
Imports System.Windows
Imports System.Windows.Controls


Partial Public Class w_Season
    Inherits Window

End Class

Module ExtensionMethods
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub Refresh(ByVal uiElement As UIElement)
        ' Blocking on a no-op at Render priority lets pending layout and rendering run first.
        uiElement.Dispatcher.Invoke(System.Windows.Threading.DispatcherPriority.Render, New Action(AddressOf EmptyMethod))
    End Sub
    Private Sub EmptyMethod()
        'empty method
    End Sub
End Module
