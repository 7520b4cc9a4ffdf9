' Code-behind for a WPF help window whose Initialized and ContentRendered handlers are wired by
' Handles clauses.
Imports System.Windows
Public Class w_help
    Private Sub w_message_ContentRendered(sender As Object, e As EventArgs) Handles Me.ContentRendered

    End Sub

    Private Sub w_message_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

    End Sub
End Class
