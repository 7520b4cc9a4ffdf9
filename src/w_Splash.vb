' Splash window that sets the install path and the user data path when initialized, loads user
' options and shows a splash image. Once its content has rendered, it opens w_Season and closes
' itself. The user path defaults to a folder under My Documents. When a text file in My Documents
' is present, its first line overrides that default. Initialized fires before ContentRendered, so
' the paths and options are set before the season window is created.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Imaging

Partial Public Class w_Splash
    Private Sub w_Splash_Closed(sender As Object, e As EventArgs) Handles Me.Closed

    End Sub
    
    Private Sub w_Splash_ContentRendered(sender As Object, e As EventArgs) Handles Me.ContentRendered
        Dim step_Renamed As Integer = 0

        ' Showing w_Season before Close keeps a window open throughout the switch.
        Dim wWa As New w_Season
        step_Renamed = 2
        wWa.Show()
        Me.Close()

    End Sub

    Private Sub w_Splash_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Dim step_Renamed As Integer = 0
        Dim FILE_NAME As String
        Dim objIReader As System.IO.StreamReader

        step_Renamed = 1
        ' BaseDirectory ends with a separator, so "pictures\splash.png" is appended to it directly
        ' further down.
        Library_AllProjects.glPath = AppDomain.CurrentDomain.BaseDirectory

        step_Renamed = 2
        Library_AllProjects.glUserPath = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\LansaDex\Baseball\"


        step_Renamed = 3
        Dim MyDocuments As String
        MyDocuments = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\"

        step_Renamed = 4
        FILE_NAME = MyDocuments & "RBBUserDirectory.txt"

        step_Renamed = 5
        ' If the file exists and has a first line, that line replaces the default user path. An
        ' empty file gives Nothing from ReadLine.
        If System.IO.File.Exists(FILE_NAME) = True Then

            step_Renamed = 6
            Dim objFilereader As New System.IO.FileStream(FILE_NAME, System.IO.FileMode.Open)
            objIReader = New System.IO.StreamReader(objFilereader)
            Dim firstLine As String = objIReader.ReadLine
            If firstLine IsNot Nothing Then
                Library_AllProjects.glUserPath = firstLine
            End If
            objIReader.Close()
            objFilereader.Close()

        End If

        step_Renamed = 7

        step_Renamed = 8
        File_LoadSave.LoadUserOptions()

        step_Renamed = 9
        Dim bi3 As New BitmapImage(New Uri(Library_AllProjects.glPath & "pictures\splash.png"))

        step_Renamed = 10
        imgSplash.Source = bi3

        step_Renamed = 11

    End Sub

End Class
