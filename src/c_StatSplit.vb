''' <summary>
''' Declares an empty public class; nothing but the implicit constructor exists on it.
''' </summary>
Public Class c_StatSplit

End Class
