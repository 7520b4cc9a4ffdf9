''' <summary>
''' League-wide settings. StartD, StartM and StartY keep the start as separate integers beside the
''' Date fields.
''' </summary>
<Serializable()> Public Class c_MiscDB
    Public StartD As Integer
    Public StartM As Integer
    Public StartY As Integer
    Public NextGame As Integer
    Public Playoff As Boolean
    Public AITeam As Integer
    Public Password As String
    Public Draft As Boolean 'is league in draft mode of new league mode: true false
    Public dDate As Date
    Public dScheduleStartDate As Date
    Public dScheduleCurrent As Date
End Class
