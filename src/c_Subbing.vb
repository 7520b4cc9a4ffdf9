''' <summary>
''' ReplaceDef holds ten entries, index 0 to 9, and ReplaceBR holds four, index 0 to 3.
''' </summary>
<System.Serializable()> _
Friend Class c_Subbing

    Public HaveSubbed As Boolean
    Public HaveAISubbed As Boolean
    Public ReplaceDef(9) As Boolean     '// Checks if the defensive pos is in the box or off and to be replaced
    Public AutoSubbed As Boolean
    Public ReplaceBR(3) As Boolean    '// Checks if a base runner has been replaced
    Public Start As Boolean
    Public OldPitcher As Integer
    Public OldBatter As Integer
    Public StopPitch As Boolean

End Class
