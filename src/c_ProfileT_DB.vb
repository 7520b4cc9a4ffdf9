''' <summary>
''' Serializable team profile options, held in c_TeamsDB.Profile; AutoSave starts False and EMail
''' stays Nothing until set.
''' </summary>
<Serializable()> Public Class c_ProfileT_DB
    Public UseProfile As Boolean
    Public PHProfile As Integer
    Public PRProfile As Integer
    Public UseDefprofile As Boolean
    Public IBBProfile As Integer
    Public BFBoost As Boolean
    Public EMail As String 'email address to send results to
    Public AutoSave As Boolean = False
End Class
