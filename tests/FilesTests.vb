Imports System.Collections.ObjectModel
Imports System.IO
Imports Ionic.Zip
Imports PC_Replay_Baseball
Imports Xunit

' How the program stores its tables (Library_AllProjects.LSxml / LSBinary) and restores a season
' backup (Display_MainScreen.UnZipFile).
Public Class FilesTests
    Inherits TempFolderTest

    ''' <summary>
    ''' Wraps the rows in a Collection(Of String), the table type that every LSxml and LSBinary call
    ''' in these tests saves or loads.
    ''' </summary>
    Private Shared Function Table(ParamArray rows() As String) As Collection(Of String)
        Return New Collection(Of String)(rows.ToList())
    End Function

    <Fact>
    Public Sub UserXmlIsReadOnceThenKeptAsBinaryBeside()
        ' With glUserPath set to the test folder, Options.xml lies inside the user folder, the
        ' case in which the test expects the XML to be cached as Options.dat.
        glUserPath = mDir
        Dim sXml As String = mDir & "Options.xml"
        SerializeXml(Table("a", "b"), sXml)
        Dim loaded As Object = New Collection(Of String)
        ' The last argument True reads the file into loaded; False writes the table given, as the
        ' later calls do.
        LSxml(loaded, sXml, True)
        Assert.Equal({"a", "b"}, CType(loaded, Collection(Of String)).ToArray())
        Assert.True(File.Exists(mDir & "Options.dat"))

        ' From now on the .dat is the table: a later save does not touch the XML.
        LSxml(Table("c"), sXml, False)
        Dim again As Object = New Collection(Of String)
        LSxml(again, sXml, True)
        Assert.Equal({"c"}, CType(again, Collection(Of String)).ToArray())
    End Sub

    <Fact>
    Public Sub InstallFolderXmlAndLineupsStayPlainXml()
        ' glUserPath now names a subfolder, so mDir, where AI.xml sits, lies outside the user
        ' folder, and the test expects plain XML with no .dat beside it.
        glUserPath = mDir & "user" & Path.DirectorySeparatorChar
        Dim sXml As String = mDir & "AI.xml"
        LSxml(Table("x"), sXml, False)
        Assert.True(File.Exists(sXml))
        Assert.False(File.Exists(mDir & "AI.dat"))

        ' Back inside the user folder, a file ending in _LU.xml is still expected to be written as
        ' XML.
        glUserPath = mDir
        LSxml(Table("y"), mDir & "NYA_LU.xml", False)
        Assert.True(File.Exists(mDir & "NYA_LU.xml"))
    End Sub

    <Fact>
    Public Sub BinaryTablesRoundTrip()
        Dim sFile As String = mDir & "Teams.re4"
        ' The leading empty string checks that an empty row survives the binary round trip in its
        ' place.
        LSBinary(Table("", "Yankees", "Dodgers"), sFile, False)
        Dim loaded As Object = New Collection(Of String)
        LSBinary(loaded, sFile, True)
        Assert.Equal({"", "Yankees", "Dodgers"}, CType(loaded, Collection(Of String)).ToArray())
    End Sub

    <Fact>
    Public Sub AMissingTableLeavesWhatWasLoaded()
        ' The table starts with one row and GenericPC.re4 is never written, so the load must leave
        ' that row as it is rather than clear the table or throw.
        Dim loaded As Object = Table("kept")
        LSBinary(loaded, mDir & "GenericPC.re4", True)
        Assert.Equal({"kept"}, CType(loaded, Collection(Of String)).ToArray())
    End Sub

    <Fact>
    Public Sub RestoreUnzipsTheSeasonOverTheOldFiles()
        ' Backed up as ZipSeason does: the season folder itself, so its files sit at the zip's root.
        Dim sSeason As String = mDir & "Seasons" & Path.DirectorySeparatorChar & "1953"
        Dim sFile As String = sSeason & Path.DirectorySeparatorChar & "Misc.re4"
        Directory.CreateDirectory(sSeason)
        File.WriteAllText(sFile, "new")
        Dim sZip As String = mDir & "1953.zip"
        Using z As New ZipFile()
            z.AddDirectory(sSeason)
            z.Save(sZip)
        End Using
        ' Changing the file after zipping means only an extract that overwrites existing files
        ' brings back "new"; one that skipped them would leave "old".
        File.WriteAllText(sFile, "old")
        ' Restored as b_restore does: into Seasons\<name>.
        Display_MainScreen.UnZipFile(sZip, sSeason)
        Assert.Equal("new", File.ReadAllText(sFile))
    End Sub
End Class
