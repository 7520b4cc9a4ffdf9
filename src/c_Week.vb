Imports System.Windows.Controls
Imports System.Deployment.Application

Public Class c_Week
    Public No As Integer
    ''' <summary>
    ''' Both arrays are Nothing until they are sized with ReDim.
    ''' </summary>
    Public Dates(,) As Integer
    Public DatesAll(,) As Integer

End Class
