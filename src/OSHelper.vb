' Reports whether the machine runs Windows 11 by reading the current build number from the
' registry. Build 22000 or later counts, and any failure gives False.
Imports Microsoft.Win32

Public Class OSHelper
    Public Shared ReadOnly Property IsWindows11 As Boolean
        Get
            Try
                Using key = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion")
                    If key Is Nothing Then Return False
                    Dim registryValue = key.GetValue("CurrentBuildNumber", "0").ToString()
                    Dim currentBuildNumber As Integer

                    ' A missing value defaults to "0" and yields False; non-numeric text falls
                    ' through to False.
                    If Int32.TryParse(registryValue, currentBuildNumber) Then
                        Return currentBuildNumber >= 22000
                    End If
                End Using
            Catch

            End Try

            Return False
        End Get
    End Property
End Class
