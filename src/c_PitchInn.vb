''' <summary>
''' Declares an empty public class; instances get only the implicit parameterless constructor.
''' </summary>
Public Class c_PitchInn

End Class
