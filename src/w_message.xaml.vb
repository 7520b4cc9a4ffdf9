' Code-behind for a WPF message window whose only action is to return keyboard focus to glSeasonW
' as the window closes.
Imports System.Windows
Imports System.ComponentModel

Public Class w_message

    ''' <summary>
    ''' Closing fires while this window still exists, and e.Cancel is left unset, so the close
    ''' always goes ahead.
    ''' </summary>
    Private Sub w_message_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        glSeasonW.Focus()
    End Sub

    Private Sub w_message_ContentRendered(sender As Object, e As EventArgs) Handles Me.ContentRendered

    End Sub

    Private Sub w_message_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

    End Sub

    ''' <summary>
    ''' This handler has no Handles clause, so it runs only if it is attached from the markup or
    ''' from code.
    ''' </summary>
    Public Sub Window_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs)
    End Sub
End Class
