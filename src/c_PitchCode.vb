''' <summary>
''' Serializable set of four flags and one integer, all False or zero when created.
''' </summary>
<System.Serializable()> _
Friend Class c_PitchCode

    Public SmallK As Boolean
    Public SmallW As Boolean
    Public LargeW As Boolean
    Public Star As Boolean
    Public Raised As Integer

End Class
