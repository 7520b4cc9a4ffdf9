''' <summary>
''' Declares a public class holding no fields, properties or methods of its own.
''' </summary>
Public Class c_TeamD

End Class
