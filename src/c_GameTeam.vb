''' <summary>
''' Lineup, Field and PosSub hold ten entries each and Infield holds seven. InheritedRunners is 6 x
''' 3 and NextStarters is 11 x 2. Subs, Blown and SubPosted start as Nothing.
''' </summary>
<System.Serializable()> _
Friend Class c_GameTeam
    Public Subs As String
    Public Blown As String
    Public SubPosted As String
    Public Lineup(9) As Integer
    Public Field(9) As Integer
    Public Infield(6) As Integer
    Public PosSub(9) As Integer
    Public AutoPlay As Boolean
    Public InheritedRunners(5, 2) As Integer
    Public BatterUp As Integer '// Which slot are now, from Field Stats - to access Game information
    Public PitcherUp As Integer
    Public PitcherSlot As Integer
    Public DHSlot As Integer   '// Which slot the DH is 
    Public NeedSub As Boolean
    Public BullPenIP As Integer
    Public BullPenPitchers As Integer

    Public Injury As Boolean    '//Has there been any injuries this game
    Public LargeSZ As Boolean

    '//Check to see if more than one game today for starters
    Public NextGameToday As Boolean 'What will be used in NFS
    Public TeamGameNo As Integer    'How many games into this series
    Public NextStarters(10, 1) As Integer   'Pitcher Slot, New Pitcher (ID)
    Public EmergencyP As Boolean = False

End Class
