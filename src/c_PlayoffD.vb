''' <summary>
''' Declares a public class with no members beyond its implicit parameterless constructor.
''' </summary>
Public Class c_PlayoffD

End Class
