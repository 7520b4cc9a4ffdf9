''' <summary>
''' Groups serializable wrapper classes, each owning one Integer or Single array that its
''' constructor sizes, so the arrays can go through .NET serialization along with other objects.
''' </summary>
Module Def_Collections
    <Serializable()>
    Public Class c_INJCOL
        Public Inj%(,) ' 0.DueOn 1.Days
        Public Sub New()
            ' ReDim takes upper bounds, so this gives 203 rows (0 to 202) by 2 columns.
            ReDim Inj(202, 1)
        End Sub
    End Class

    <Serializable()>
    Public Class c_Stats3_COL
        Public Data!(,,)
        Public Sub New(i1%, i2%, i3%)
            ' The arguments are upper bounds rather than counts, so New(2, 3, 4) yields 3 × 4 × 5
            ' = 60 Single values, all zero.
            ReDim Data(i1%, i2%, i3%)
        End Sub
    End Class

    <Serializable()>
    Public Class c_TGames_COL
        Public Games!() ' 0 - Game Number # 1 - PA 2 - Swing
        Public Sub New()
            ' 251 slots, indexed 0 to 250.
            ReDim Games(250)
        End Sub
    End Class

    <Serializable()>
    Public Class c_Stats2_COL
        Public Data!(,)
        Public Sub New(i1 As Integer, i2 As Integer)
            ReDim Data(i1, i2)
        End Sub
    End Class

    <Serializable()>
    Public Class c_Stats1_COL
        Public Data!()
        Public Sub New(i1 As Integer)
            ReDim Data(i1)
        End Sub
    End Class

End Module
