Imports System.IO
Imports PC_Replay_Baseball
Imports Xunit

' Words the reports and the game text build from counts (Library_AllProjects.vb).
Public Class CountWordingTests
    <Fact>
    Public Sub OrdinalsOfElevenToThirteenInEveryHundredEndInTh()
        Assert.Equal("112th", fGetTH(112))
    End Sub

    <Fact>
    Public Sub ZeroTakesThePlural()
        Assert.Equal("s", fGetS1(0))
        Assert.Equal("", fGetS1(1))
    End Sub
End Class

' The start-up conversion of the bio tables (Legacy_Load.vb).
Public Class BioConversionTests
    Inherits TempFolderTest

    <Fact>
    Public Sub AnEmptyBioFolderConvertsNothing()
        glPath = mDir
        Directory.CreateDirectory(Path.Combine(mDir, "data", "bio"))
        LegacyLoadBio()
        Assert.Empty(Directory.GetFiles(mDir))
    End Sub
End Class
