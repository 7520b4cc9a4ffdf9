' Saves a window's size, position and state into the shared glUserOptions record, or applies the
' saved values back to the window.
Option Strict On

Imports System.Windows

Module Library_Navigation

    Public Sub ChangeSize(ByVal W As Window, ByVal mR As Boolean)
        'This will set the size of the windows Wizard program
        'Determine size of client windows area

        With W
            ' A saved width of zero means nothing has been recorded yet; in that case, or when mR
            ' is True, the window's current geometry is stored instead of applied.
            If glUserOptions.w_Width = 0 Or mR Then
                glUserOptions.w_Height = .ActualHeight
                glUserOptions.w_Width = .ActualWidth
                glUserOptions.w_Left = CInt(.Left)
                glUserOptions.w_Top = CInt(.Top)
                glUserOptions.w_State = CInt(.WindowState)
            Else
                ' A saved maximized state ignores the stored size and only moves the window's
                ' origin to 0,0.
                If glUserOptions.w_State = WindowState.Maximized Then
                    .WindowState = WindowState.Maximized
                    .Left = 0
                    .Top = 0
                Else
                    .Height = glUserOptions.w_Height
                    .Width = glUserOptions.w_Width
                    .Left = glUserOptions.w_Left
                    .Top = glUserOptions.w_Top
                End If
            End If
        End With
    End Sub

End Module
