''' <summary>
''' Friend, serializable record whose constructor creates empty observable BatRoster and PitchRoster
''' collections of c_BattersG and c_PitchersG, so both can be filled straight away.
''' </summary>
<System.Serializable()> _
Friend Class c_glTeam

    Public BatRoster As System.Collections.ObjectModel.ObservableCollection(Of c_BattersG)
    Public PitchRoster As System.Collections.ObjectModel.ObservableCollection(Of c_PitchersG)
    Public Name As String
    ''' <summary>
    ''' Held as a String here, whereas c_BattersG and c_PitchersG carry an Integer UID.
    ''' </summary>
    Public UID As String
    Public Nickname As String
    Public Stadium As Integer
    Public Year As Integer
    Public Conf As Integer
    Public Logo As Integer
    ''' <summary>
    ''' Six slots each, indexes 0 to 5.
    ''' </summary>
    Public Rotation(5) As Integer
    Public Closer(5) As Integer
    Public Pitcher_Role As Integer  '// 0 - bigger stats, 1 - bigger # of players

    Public Sub New()
        BatRoster = New System.Collections.ObjectModel.ObservableCollection(Of c_BattersG)
        PitchRoster = New System.Collections.ObjectModel.ObservableCollection(Of c_PitchersG)
    End Sub

End Class
