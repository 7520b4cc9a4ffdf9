' Moves the user data folder. After a warning, the user picks a new folder. Its path is written to
' a text file in Documents and becomes glUserPath. The subfolder tree is then created, and
' settings files and master zip archives are copied over from the old path. Nothing already in the
' new folder is overwritten.
Imports System.IO
Imports System.Windows.Input

Module CreateUserDir

    ''' <summary>
    ''' Holds the previous data path, with its trailing backslash. It is set at the start of
    ''' GetUserDirectoryNew, so CopyMasterFiles only has a source after that has run.
    ''' </summary>
    Dim mOldUD As String
    Sub GetUserDirectoryNew()
        mOldUD = glUserPath
        RooMessageUD("Change Data Directory", "This should only be done if a) you have limited space on your c:\ drive or b) programs like onedrive are causing problems." & vbCr &
                     "You should FIRST COPY the entire " & glUserPath & " directory to a new location and then select that location on the next screen. Make sure you keep your existing data in case there are any issues.",
                     "We strongly recommend reading the help file before changing the directory so you fully understand the implications [Version 4][Changing Data Directory].", True)
        ' A "Close" reply to the warning abandons the change before anything is touched.
        If glData.ReturnCode = "Close" Then Exit Sub


        Dim mNewUD As New System.Windows.Forms.FolderBrowserDialog
        ' glUserPath ends with a backslash, so its last character is dropped to give the dialog a
        ' plain folder path, e.g. "D:\Data\" becomes "D:\Data".
        mNewUD.SelectedPath = Left(glUserPath, Len(glUserPath) - 1)
        Dim dr As System.Windows.Forms.DialogResult = mNewUD.ShowDialog()

        ' Leaves when no folder is chosen or when the choice is the current folder. A cancelled
        ' dialog keeps the preset path, so cancelling also stops here.
        If mNewUD.SelectedPath = "" Or mNewUD.SelectedPath = Left(glUserPath, Len(glUserPath) - 1) Then Exit Sub

        Dim mOnline As Boolean = False

        ' First store path in documents
        Dim mPath As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\"
        Dim mPathFilename As String = mPath & "RBBUserDirectory.txt"
        ' FileMode.Create replaces any earlier pointer file, so it holds only the newest folder,
        ' stored with a trailing backslash like glUserPath.
        Dim fs2 As New System.IO.FileStream(mPathFilename, System.IO.FileMode.Create)

        Dim sw As New System.IO.StreamWriter(fs2)
        sw.WriteLine(mNewUD.SelectedPath & "\")
        sw.Close()
        fs2.Close()

        ' So this is the new user data directory
        glUserPath = mNewUD.SelectedPath & "\"
        ' Now create all the sub-directories
        CreateDir(glUserPath & "\pictures")
        CreateDir(glUserPath & "\pictures\splash")
        CreateDir(glUserPath & "\data")
        CreateDir(glUserPath & "\seasons")
        CreateDir(glUserPath & "\season_C")
        CreateDir(glUserPath & "\Backup")
        CreateDir(glUserPath & "\Backup_E")
        CreateDir(glUserPath & "\Encyclopedia")
        CreateDir(glUserPath & "\Franchises")
        CreateDir(glUserPath & "\Master")
        CreateDir(glUserPath & "\Sounds")
        CreateDir(glUserPath & "\Sounds\Intros")
        CreateDir(glUserPath & "\Sounds\Commercials")
        CreateDir(glUserPath & "\Sounds\game_intro")
        CreateDir(glUserPath & "\Import_V3")
        CreateDir(glUserPath & "\pictures\parks")
        CreateDir(glUserPath & "\pictures\backgrounds")
        CreateDir(glUserPath & "\pictures\parks\entrances")
        CreateDir(glUserPath & "\pictures\parks\cards")
        CreateDir(glUserPath & "\Manager_Import")
        CreateDir(glUserPath & "\Manager_Export")
        CreateDir(glUserPath & "\Internet_Files")
        CreateDir(glUserPath & "\Pool")
        CreateDir(glUserPath & "\Teams")
        CreateDir(glUserPath & "\ParkDescriptions")
        CreateDir(glUserPath & "\Downloads")


        Mouse.OverrideCursor = Cursors.Wait

        mPath = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\"
        mPathFilename = mPath & "RBBUserDirectory.txt"

        ' A file is copied only when the new folder lacks it and the old folder has it.
        If File.Exists(glUserPath & "data\registration.txt") = False And File.Exists(mOldUD & "data\registration.txt") Then
            FileCopy(mOldUD & "data\registration.txt", glUserPath & "data\registration.txt")
        End If
        If File.Exists(glUserPath & "data\useroptions.xml") = False And File.Exists(mOldUD & "data\useroptions.xml") Then
            FileCopy(mOldUD & "data\useroptions.xml", glUserPath & "data\useroptions.xml")
        End If

        ' Seasons are read from the new folder before the master archives are copied from mOldUD.
        GetSeasons(False)
        CopyMasterFiles()

        Mouse.OverrideCursor = Nothing

        RooMessageUD("Change Data Directory", "Directory changed to " & glUserPath & vbCr &
                     "A file 'RBBUserDirectory.txt' has been saved with this information in your documents folder. Please do not delete this.", "", False)

        SetUPMainScreen()
        ShowAboutScreen()
    End Sub

    Sub CopyMasterFiles()
        ' Copies each .zip in the old master folder that has no file of the same name in the new
        ' one.
        Dim dir As New IO.DirectoryInfo(mOldUD & "master")
        Dim files() As IO.FileInfo = dir.GetFiles("*.zip")
        For Each File As IO.FileInfo In files
            If IO.File.Exists(glUserPath & "master\" & File.Name) = False Then
                FileCopy(mOldUD & "master\" & File.Name, glUserPath & "master\" & File.Name)
            End If
        Next
    End Sub

    Sub CopyMasterFilesMain()

        ' This local variable hides the module field, so the source here is always the default
        ' folder under Documents.
        Dim mOldUD As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\LansaDex\Baseball\"
        ' Nothing is copied when the data already lives in the default folder or when that folder
        ' does not exist.
        If glUserPath = mOldUD Then Exit Sub
        If Directory.Exists(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\LansaDex\Baseball") = False Then Exit Sub

        Dim dir As New IO.DirectoryInfo(mOldUD & "master")

        Dim files() As IO.FileInfo = dir.GetFiles("*.zip")
        For Each File As IO.FileInfo In files
            If IO.File.Exists(glUserPath & "master\" & File.Name) = False Then
                FileCopy(mOldUD & "master\" & File.Name, glUserPath & "master\" & File.Name)
            End If
        Next

    End Sub

End Module
