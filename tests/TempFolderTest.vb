Imports System.IO
Imports Xunit

' glPath and glUserPath are globals that several test classes set: the classes run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' A test class that works in a fresh folder of its own, removed afterwards.
Public MustInherit Class TempFolderTest
    Implements IDisposable

    Protected ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "rbb_" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar

    Protected Sub New()
        Directory.CreateDirectory(mDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(mDir, True)
    End Sub
End Class
