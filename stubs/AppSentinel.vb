' Stand-in for the AppSentinel licence component (globjAppSentinel in the program). The licence
' service cannot be had here, so this stand-in always refuses: CheckRegistration never grants a
' licence and gives no evaluation or machine ID. The program's own registration check stays in force.
Public Class AppSentinel
    Public Property UserLevelSecurity As Boolean
    Public Property TrialDays As String = ""
    Public Property TrialRuns As String = ""
    Public Property RememberMID As Boolean
    Public Property UseMACAddress As Boolean
    Public Property ApplicationRental As Boolean
    Public Property LogFile As String = ""
    Public Property RentalNoticeDays As String = ""
    Public Property FileMask As String = ""
    Public Property RegistrySubkey As String = ""
    Public ReadOnly Property EvaluationID As String = ""
    Public ReadOnly Property MachineID As String = ""

    ''' <summary>Asks the licence service; this stand-in always refuses.</summary>
    Public Function CheckRegistration() As Boolean
        Return False
    End Function
End Class
