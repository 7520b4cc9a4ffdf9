' Builds the season options screen inside glSeasonW.bdr_mainscreen and runs the chosen action on
' the current season glYear: backup to a zip, copy, rename, delete, player pool import, rolling
' teams over from another season, recovery from a master zip, or a test-only rebuild. Each action
' takes two steps. A menu or Display routine shows buttons whose tags name an action, and
' MainSeasonOption_Click dispatches on that tag; the confirm tags 8, 9, 11–15 and 22 do the file
' and data work and then call main_cancel. Confirm branches that report progress first point the
' shared TextBlock mTB at a new on-screen line, and ZipSeason, LoadBoxScores, RollSeason and
' ImportPlayerPool write their status into it. The pool and roll screens leave the user's choice
' in mPoolSel and glData.Selected for the confirm branch to read.
Imports System.IO
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Input
Imports Ionic.Zip
Imports System.Threading
Module Display_MainSeasonOptions
    ''' <summary>
    ''' Progress line shared by the long-running routines. It is private and never placed on screen
    ''' itself, so until a confirm branch points it at a displayed TextBlock, any status text
    ''' written to it is not seen.
    ''' </summary>
    Private mTB As New TextBlock
    Private mNoSeasons As Integer = 0
    Private mStart As Integer
    ''' <summary>
    ''' Pool names with slot 0 left empty. Entries 1 to mNoPools line up with the combo box items,
    ''' and DisplayPlayerPool rebuilds the array each time it runs.
    ''' </summary>
    Private mPools() As String
    Private mNoPools As Integer
    ''' <summary>
    ''' 1-based index into mPools of the pool the user chose; only PoolImport_Changed sets it, and
    ''' case 14 reads it.
    ''' </summary>
    Private mPoolSel As Integer
    Private Sub PoolImport_Changed(sender As Object, e As SelectionChangedEventArgs)
        ' The combo box index starts at 0 while mPools starts at 1, so 1 is added. Example:
        ' picking the third item gives mPoolSel = 3, and the import uses mPools(3).
        mPoolSel = sender.selectedindex + 1
    End Sub
    ''' <summary>
    ''' Replaces the border's content with the first-level menu. Every tag given to AddButton here
    ''' matches a first-level Case in MainSeasonOption_Click.
    ''' </summary>
    Public Sub ShowMainSeasonOptions()
        SetRPMS()
        With glSeasonW.bdr_mainscreen
            .BorderBrush = New SolidColorBrush(glColours.Background)
            .BorderThickness = New Thickness(3)
            .CornerRadius = New CornerRadius(3)
            .Background = Brushes.White
            Dim pnl As New StackPanel
            ' Uses the border's rendered width, so the panel matches whatever size the window
            ' currently has.
            pnl.Width = .ActualWidth
            pnl.Background = New SolidColorBrush(Colors.Transparent)
            pnl.Background.Opacity = 1
            pnl.VerticalAlignment = VerticalAlignment.Center
            pnl.HorizontalAlignment = HorizontalAlignment.Center
            .Child = pnl
            Display_Options_Stuff.AddStkTB(pnl, glYear & " Options" & vbCr, 0, "CB$--", "")

            Dim stk As New StackPanel
            stk.Orientation = Orientation.Vertical
            stk.HorizontalAlignment = HorizontalAlignment.Center
            pnl.Children.Add(stk)
            ' Each menu button is a third of the border's rendered width; tag "1" leads to
            ' DisplayBackup.
            stk.Children.Add(Display_Buttons.AddButton("Backup", "1", 41, 0, 0, True, False, False, False, 1, False, glSeasonW.bdr_mainscreen.ActualWidth / 3, 1, False, False, False))
            stk.Children.Add(Display_Buttons.AddButton("Copy", "2", 41, 0, 0, True, False, False, False, 1, False, glSeasonW.bdr_mainscreen.ActualWidth / 3, 1, False, False, False))
            stk.Children.Add(Display_Buttons.AddButton("Delete", "3", 41, 0, 0, True, False, False, False, 1, False, glSeasonW.bdr_mainscreen.ActualWidth / 3, 1, False, False, False))
            stk.Children.Add(Display_Buttons.AddButton("Rename", "5", 41, 0, 0, True, False, False, False, 1, False, glSeasonW.bdr_mainscreen.ActualWidth / 3, 1, False, False, False))
            stk.Children.Add(Display_Buttons.AddButton("Player Pool", "4", 41, 0, 0, True, False, False, False, 1, False, glSeasonW.bdr_mainscreen.ActualWidth / 3, 1, False, False, False))
            stk.Children.Add(Display_Buttons.AddButton("Roll Season", "6", 41, 0, 0, True, False, False, False, 1, False, glSeasonW.bdr_mainscreen.ActualWidth / 3, 1, False, False, False))
            ' The rebuild button, tag 9, appears only in test mode.
            If glData.Test Then
                stk.Children.Add(Display_Buttons.AddButton("REBUILD SEASON", "9", 41, 0, 0, True, False, False, True, 1, False, glSeasonW.bdr_mainscreen.ActualWidth / 3, 1, False, False, False))
            End If
            ' Recovery is offered only when a master zip for this season exists, which is the same
            ' file case 22 extracts (Windows paths ignore the Master/master case difference).
            If File.Exists(glUserPath & "Master\" & glYear & ".zip") Then
                stk.Children.Add(Display_Buttons.AddButton("RECOVER SEASON", "21", 41, 0, 0, True, False, False, True, 1, False, glSeasonW.bdr_mainscreen.ActualWidth / 3, 1, False, False, False))
            End If
            stk.Children.Add(Display_Buttons.AddButton("Cancel", "7", 41, 0, 0, True, False, False, False, 1, False, glSeasonW.bdr_mainscreen.ActualWidth / 3, 1, False, False, False))
            AddStkTB(pnl, "   ", 0, "CB$", "")
        End With
    End Sub
    Public Sub MainSeasonOption_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Cases 1–7 and 21 come from the menu buttons, 8 and 11–15 and 22 from the confirm screens
        ' built by the Display routines, and 9 from the test-only rebuild button.
        Dim Btn As Object = CType(sender, FrameworkElement).Tag
        ' Set on every click, Cancel included, before any branch runs.
        glData.Lock = True
        Select Case Btn
            Case 1 ' Backup
                DisplayBackup()
            Case 2 ' copy
                DisplayCopy()
            Case 3 ' delete
                DisplayDelete()
            Case 4 ' Player Pool 
                DisplayPlayerPool()
            Case 5 ' rename 
                DisplayRename()
            Case 6 'roll season
                DisplayRollSeason()
            ' Cancel (tag 7) is also the second button on every confirm screen.
            Case 7 ' cancel
                main_cancel()
            Case 21 ' recover
                DisplayRecover()
            ' Recovery works in this order: save the boxscores, wipe the season folder, unzip the
            ' master copy over it, load it, put the boxscores back, replay them into the season
            ' and save.
            Case 22 ' recover confirm
                SetRPMS()
                With glSeasonW.bdr_mainscreen
                    Dim stk As New StackPanel
                    stk.Margin = New Thickness(0)
                    stk.Width = .Width / 2
                    stk.Background = New SolidColorBrush(Colors.White)
                    stk.VerticalAlignment = VerticalAlignment.Top
                    stk.HorizontalAlignment = HorizontalAlignment.Center
                    .Child = stk
                    AddStkTB(stk, glYear & " RECOVERY" & vbCr, 0, "CB$", "")
                    Dim STR As String
                    STR = "Progress" & vbCr
                    AddStkTB(stk, STR, 0, "CI---$", "")
                    STR = vbCr
                    AddStkTB(stk, STR, 0, "BC---$", "")
                    ' mTB now points at the empty last line, so the progress messages below
                    ' replace its text instead of adding lines.
                    mTB = CType(stk.Children(stk.Children.Count - 1), TextBlock)
                End With
                Dim innerDir As String
                Dim BoxDir As String
                Dim sFile As String
                ' Boxscores live inside the season folder, which is deleted further down. They are
                ' copied out to Temp_Boxscores first, and that folder is emptied beforehand so
                ' files from an earlier run do not mix in.
                innerDir = glUserPath & "Seasons\" & glYear & "\Boxscores"
                mTB.Text = "Storing Boxscores" & vbCr
                DoEvents()
                BoxDir = glUserPath & "Temp_Boxscores"
                If Directory.Exists(BoxDir) Then
                    DeleteDirectory(BoxDir)
                End If
                CreateDir(BoxDir)
                CopyDirectory(innerDir, BoxDir)
                mTB.Text = "Installing Season" & vbCr
                ' From here the season folder is gone. If the unzip below fails, the branch leaves
                ' through main_cancel and the saved boxscores stay in Temp_Boxscores.
                DeleteDirectory(glUserPath & "\Seasons\" & glYear)
                sFile = glUserPath & "master"
                sFile = sFile & "\" & glYear & ".zip"
                Using zip1 As ZipFile = ZipFile.Read(sFile)
                    Dim blnDone As Boolean = True
                    Dim intCount As Integer = 0
                    ' Overwriting silently lets the extraction run again on the same folder after
                    ' a failed try without stopping on files it already wrote.
                    zip1.ExtractExistingFile = ExtractExistingFileAction.OverwriteSilently
                    ' ExtractAll is attempted up to 50 times, with no pause between tries. If
                    ' every try fails, a message is shown and the recovery stops.
                    Do
                        blnDone = True
                        Try
                            zip1.ExtractAll(glUserPath & "seasons\" & glYear)
                        Catch ex As Exception
                            blnDone = False
                            intCount += 1
                        End Try
                    Loop Until intCount = 50 Or blnDone
                    If Not blnDone Then
                        MsgBox("Cannot Unzip File" & vbCr & sFile)
                        main_cancel()
                        Exit Sub
                    End If
                End Using
                ' The master season is loaded before the boxscores are copied back, so
                ' LoadBoxScores replays the games onto the fresh data.
                LoadSaveSeason(True, False)
                DoEvents()
                mTB.Text = "Loading Boxscores" & vbCr
                CopyDirectory(BoxDir, innerDir)
                DeleteDirectory(BoxDir)
                ' LoadBoxScores writes "Importing n" into mTB for each game, and the final
                ' LoadSaveSeason(False, False) then stores the rebuilt season.
                LoadBoxScores()
                LoadSaveSeason(False, False)
                mTB.Text = "All Done" & vbCr
                DoEvents()
                ' A one-unit pause keeps "All Done" visible before main_cancel replaces the
                ' screen.
                DelayNew(1)

                main_cancel()
            ' Test-only rebuild: the wait cursor is set for the length of ConvertNewSeason and
            ' cleared before the message box.
            Case 9
                Mouse.OverrideCursor = Cursors.Wait
                ConvertNewSeason(glYear)
                Mouse.OverrideCursor = Nothing
                MsgBox("Converted")
                main_cancel()

            ' Backup confirm, from DisplayBackup. The progress line is created before ZipSeason so
            ' that zip_SaveProgress has an on-screen mTB to update.
            Case 8 'backup confirm
                SetRPMS()
                With glSeasonW.bdr_mainscreen
                    Dim stk As New StackPanel
                    stk.Margin = New Thickness(0)
                    stk.Width = .Width / 2
                    stk.Background = New SolidColorBrush(Colors.White)
                    stk.VerticalAlignment = VerticalAlignment.Top
                    stk.HorizontalAlignment = HorizontalAlignment.Center
                    .Child = stk
                    AddStkTB(stk, glYear & " Backup" & vbCr, 0, "CB$", "")
                    Dim STR As String
                    STR = "Backup Progress" & vbCr
                    AddStkTB(stk, STR, 0, "CI---$", "")
                    STR = vbCr
                    AddStkTB(stk, STR, 0, "BC---$", "")
                    mTB = CType(stk.Children(stk.Children.Count - 1), TextBlock)
                End With
                DoEvents()
                ' Passing False writes to the backup folder rather than Internet_Files.
                ZipSeason(False)
                mTB.Text = "Completed" & vbCr
                DoEvents()
                DelayNew(1)
                main_cancel()
            ' Copy confirm, from DisplayCopy. A rejected name turns the text dark red and leaves
            ' the confirm screen up so it can be edited.
            Case 11 'copy confirm
                If Not fCheckYearOK(glData.TextBox.Text) Then
                    glData.TextBox.Foreground = Brushes.DarkRed
                    Exit Sub
                End If
                DoEvents()
                SetRPMS()
                With glSeasonW.bdr_mainscreen
                    Dim stk As New StackPanel
                    stk.Margin = New Thickness(0)
                    stk.Width = .Width
                    stk.Height = .ActualHeight / 2
                    stk.Background = New SolidColorBrush(Colors.White)
                    stk.VerticalAlignment = VerticalAlignment.Top
                    stk.HorizontalAlignment = HorizontalAlignment.Center
                    .Child = stk
                    AddStkTB(stk, glYear & " Copy" & vbCr, 0, "CB$", "")
                    Dim STR As String
                    STR = "Copy in Progress"
                    AddStkTB(stk, STR, 0, "CI---$", "")
                    ' Only the seasons folder is copied; the HTML, CSV and Text folders that
                    ' rename and delete handle are left alone here.
                    Dim strDestPath As String = glUserPath & "\seasons\" & Trim(glData.TextBox.Text)
                    Dim strSourcePath As String = glUserPath & "\seasons\" & Trim(glYear)
                    DoEvents()
                    CopyDirectory(strSourcePath, strDestPath)
                    ' Files inside the copy still carry the old season name as a prefix.
                    ' RenameFiles rewrites them in the destination only, so it must run after the
                    ' copy.
                    RenameFiles(glYear, Trim(glData.TextBox.Text))
                    ' The season list is re-read and the main season display refreshed so the new
                    ' season appears.
                    GetSeasons(False)
                    SetMainSeasons(False)
                    main_cancel()
                End With
            ' Rename confirm, from DisplayRename. The name is checked the same way as for copy,
            ' since fCheckYearOK also rejects a name whose seasons folder already exists.
            Case 12 'rename confirm
                If Not fCheckYearOK(glData.TextBox.Text) Then
                    glData.TextBox.Foreground = Brushes.DarkRed
                    Exit Sub
                End If
                DoEvents()
                SetRPMS()
                With glSeasonW.bdr_mainscreen
                    Dim stk As New StackPanel
                    stk.Margin = New Thickness(0)
                    stk.Width = .Width / 2
                    stk.Height = .ActualHeight / 2
                    stk.Background = New SolidColorBrush(Colors.White)
                    stk.VerticalAlignment = VerticalAlignment.Top
                    stk.HorizontalAlignment = HorizontalAlignment.Center
                    .Child = stk
                    AddStkTB(stk, glYear & " Rename" & vbCr, 0, "CB$", "")
                    Dim STR As String
                    STR = "Rename in Progress"
                    AddStkTB(stk, STR, 0, "CI---$", "")
                    DoEvents()
                    Dim strDestPath As String = glUserPath & "\seasons\" & Trim(glData.TextBox.Text)
                    Dim strSourcePath As String = glUserPath & "\seasons\" & Trim(glYear)
                    Dim di As New DirectoryInfo(strSourcePath)
                    ' DirectoryInfo.MoveTo fails when the destination already exists; the earlier
                    ' check covers only the seasons folder.
                    di.MoveTo(strDestPath)

                    ' The HTML, CSV and Text output folders are moved only if they exist, so a
                    ' season without exported output still renames.
                    strDestPath = glUserPath & "\HTML\" & Trim(glData.TextBox.Text)
                    strSourcePath = glUserPath & "\HTML\" & Trim(glYear)
                    If My.Computer.FileSystem.DirectoryExists(strSourcePath) Then
                        di = New DirectoryInfo(strSourcePath)
                        di.MoveTo(strDestPath)
                    End If

                    strDestPath = glUserPath & "\CSV\" & Trim(glData.TextBox.Text)
                    strSourcePath = glUserPath & "\CSV\" & Trim(glYear)
                    If My.Computer.FileSystem.DirectoryExists(strSourcePath) Then
                        di = New DirectoryInfo(strSourcePath)
                        di.MoveTo(strDestPath)
                    End If

                    strDestPath = glUserPath & "\Text\" & Trim(glData.TextBox.Text)
                    strSourcePath = glUserPath & "\Text\" & Trim(glYear)
                    If My.Computer.FileSystem.DirectoryExists(strSourcePath) Then
                        di = New DirectoryInfo(strSourcePath)
                        di.MoveTo(strDestPath)
                    End If
                    ' Runs after the folder move, because RenameFiles looks in the season folder
                    ' under its new name.
                    RenameFiles(glYear, Trim(glData.TextBox.Text))
                    GetSeasons(False)
                    SetMainSeasons(False)
                    main_cancel()

                End With
            ' Delete confirm, from DisplayDelete. The season folder is removed recursively, then
            ' each output folder that exists.
            Case 13 'delete confirm
                SetRPMS()
                With glSeasonW.bdr_mainscreen
                    Dim stk As New StackPanel
                    stk.Margin = New Thickness(0)
                    stk.Width = .Width / 2
                    stk.Height = .ActualHeight / 2
                    stk.Background = New SolidColorBrush(Colors.White)
                    stk.VerticalAlignment = VerticalAlignment.Top
                    stk.HorizontalAlignment = HorizontalAlignment.Center
                    .Child = stk
                    AddStkTB(stk, glYear & " Deletion" & vbCr, 0, "CB$", "")
                    Dim STR As String
                    STR = "Delete in Progress"
                    AddStkTB(stk, STR, 0, "CI---$", "")
                    DoEvents()
                    Dim strDestPath As String = glUserPath & "\seasons\" & Trim(glYear)
                    Dim di As New DirectoryInfo(strDestPath)
                    ' Passing True to Delete removes all files and subfolders; without it, a
                    ' non-empty folder would throw.
                    di.Delete(True)
                    strDestPath = glUserPath & "\HTML\" & Trim(glYear)
                    If My.Computer.FileSystem.DirectoryExists(strDestPath) Then
                        di = New DirectoryInfo(strDestPath)
                        di.Delete(True)
                    End If
                    strDestPath = glUserPath & "\CSV\" & Trim(glYear)
                    If My.Computer.FileSystem.DirectoryExists(strDestPath) Then
                        di = New DirectoryInfo(strDestPath)
                        di.Delete(True)
                    End If
                    strDestPath = glUserPath & "\Text\" & Trim(glYear)
                    If My.Computer.FileSystem.DirectoryExists(strDestPath) Then
                        di = New DirectoryInfo(strDestPath)
                        di.Delete(True)
                    End If
                    ' The season list is rebuilt so the deleted season disappears from the main
                    ' screen.
                    GetSeasons(False)
                    SetMainSeasons(False)
                    main_cancel()
                End With
            ' Player pool import confirm, from DisplayPlayerPool.
            Case 14
                DoEvents()
                SetRPMS()
                With glSeasonW.bdr_mainscreen
                    Dim stk As New StackPanel
                    stk.Margin = New Thickness(0)
                    stk.Width = .Width / 2
                    stk.Height = .ActualHeight / 2
                    stk.Background = New SolidColorBrush(Colors.White)
                    stk.VerticalAlignment = VerticalAlignment.Top
                    stk.HorizontalAlignment = HorizontalAlignment.Center
                    .Child = stk
                    AddStkTB(stk, glYear & " Player Pool" & vbCr, 0, "CB$", "")
                    Dim STR As String
                    STR = "Import Progress" & vbCr
                    AddStkTB(stk, STR, 0, "CI---$", "")
                    STR = ""
                    AddStkTB(stk, STR, 0, "CB---$", "")
                    mTB = CType(stk.Children(stk.Children.Count - 1), TextBlock)
                End With
                ' mPools(mPoolSel) holds the pool's base name, and ImportPlayerPool adds the
                ' _b.re4 and _p.re4 suffixes itself.
                ImportPlayerPool(mPools(mPoolSel))
                main_cancel()
            ' Roll season confirm, from DisplayRollSeason. RollSeason reads the source season from
            ' glData.Selected, which player_pool_sel set.
            Case 15
                DoEvents()
                SetRPMS()
                With glSeasonW.bdr_mainscreen
                    Dim stk As New StackPanel
                    stk.Margin = New Thickness(0)
                    stk.Width = .Width / 2
                    stk.Height = .ActualHeight / 2
                    stk.Background = New SolidColorBrush(Colors.White)
                    stk.VerticalAlignment = VerticalAlignment.Top
                    stk.HorizontalAlignment = HorizontalAlignment.Center
                    .Child = stk
                    AddStkTB(stk, glYear & " Rolling Season" & vbCr, 0, "CB$", "")
                    Dim STR As String
                    STR = "Progress" & vbCr
                    AddStkTB(stk, STR, 0, "CI---$", "")
                    STR = ""
                    AddStkTB(stk, STR, 0, "CB---$", "")
                    mTB = CType(stk.Children(stk.Children.Count - 1), TextBlock)
                End With
                RollSeason()
                main_cancel()
        End Select
    End Sub
    ''' <summary>
    ''' Replays every boxscore file in the season's boxscores folder, in schedule order, into the
    ''' loaded season: the game is loaded, pitcher rest is applied, the game is archived, and the
    ''' day, rest and rotations are updated. glData.Import stays True for the whole replay.
    ''' </summary>
    Public Sub LoadBoxScores()
        ' go through the boxscores of each game, calling ga_load
        Dim intMax As Integer
        Dim intTeam As Integer
        Dim blnAny As Boolean = False
        glData.Import = True
        ' Archiving games can grow glScheduleDB. intMax records the count at the start of a pass,
        ' and passes repeat until a pass ends with the same count, so newly added entries are
        ' scanned too; entries already marked Archived are skipped.
        Do
            intMax = glScheduleDB.Count - 1
            For j As Integer = 1 To glScheduleDB.Count - 1
                ' Index 0 of the schedule is never visited; games run from 1.
                If Not glScheduleDB(j).Archived Then
                    Dim di As DirectoryInfo
                    Dim strPath As String
                    Dim strDir As String = "boxscores"
                    strPath = glUserPath & "Seasons\" & glYear & "\" & strDir
                    di = New DirectoryInfo(strPath)
                    If di.Exists Then
                        ' Files are matched by the year plus the game number padded to four
                        ' digits. Example: glYear 2020 and j = 7 give the pattern 20200007*.*.
                        ' Numbers above 9999 keep only their last four digits.
                        Dim intNo = di.GetFiles(glYear & Right("0000" & Format(j, ""), 4) & "*.*").Length
                        If intNo > 0 Then
                            For Each fi In di.GetFiles(glYear & Right("0000" & Format(j, ""), 4) & "*.*")
                                ' Each file is loaded into glGA(0) on a cleared game, so nothing
                                ' from the previous boxscore carries over.
                                ClearGameForStart(False, 0)
                                glData.RTSGame = 0
                                mTB.Text = "Importing " & j & vbCr
                                DoEvents()
                                Load_GA_New(fi.FullName, 0)
                                blnAny = True
                                ' now create a new rest matrix by iterating through each game
                                ' from the schedule
                                Dim blnPlayoff As Boolean
                                ' Both sides, 0 and 1, are processed. Within each, PitchStats
                                ' entry 1 is the starter and entries 2 and up are relievers; entry
                                ' 0 is not used.
                                For intTeam = 0 To 1
                                    For x = 1 To glGA(0).Team(intTeam).PitchStats.Count - 1
                                        ' PitchRosterID turns the stat line's id into a
                                        ' glPitchersDB index, and that record's id and first IP
                                        ' value feed the rest routines.
                                        If x = 1 Then
                                            ' starter
                                            SetRest(glPitchersDB(glGA(0).Team(intTeam).PitchRosterID(glGA(0).Team(intTeam).PitchStats(x).id)).id,
                                                    glGA(0).Team(intTeam).PitchStats(x).IP(0))
                                        Else
                                            'reliever
                                            SetRelRest(glPitchersDB(glGA(0).Team(intTeam).PitchRosterID(glGA(0).Team(intTeam).PitchStats(x).id)).id,
                                                    glGA(0).Team(intTeam).PitchStats(x).IP(0), intTeam)
                                        End If
                                    Next
                                Next
                                ' fArchiveGame's result decides whether ReDoRest runs;
                                ' CheckDayOver is skipped once glMiscDB.Playoff is set.
                                blnPlayoff = fArchiveGame(True)
                                If Not glMiscDB.Playoff Then
                                    CheckDayOver()
                                End If
                                If blnPlayoff Then
                                    ReDoRest()
                                End If
                                ' Rotations for both teams are recalculated only when the season
                                ' is not using real lineups (RealLU is 0).
                                If CInt(glSeasonOptions.RealLU) = 0 Then
                                    SetRotations(0)
                                    SetRotations(1)
                                End If
                                ' Called for game j once per boxscore file loaded for that game.
                                ForFeitGame(j)
                            Next
                        End If
                    End If
                End If
            Next
        Loop Until intMax = glScheduleDB.Count - 1
        glData.Import = False
        ' Team streaks are recomputed only if at least one boxscore was loaded and the season is
        ' not in the playoffs.
        If blnAny Then
            If Not glMiscDB.Playoff Then
                SetTeamStreaks()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Renames files in the boxscores and Managers folders of season sTo whose names contain sFrom.
    ''' The first Len(sFrom) characters are replaced by the trimmed sTo. Both folders must already
    ''' exist under sTo, since GetFiles throws on a missing folder.
    ''' </summary>
    Public Sub RenameFiles(ByVal sFrom As String, ByVal sTo As String)
        ' box score
        Dim sFirst As String
        Dim di As New DirectoryInfo(glUserPath & "\seasons\" & sTo & "\boxscores")
        For Each fi In di.GetFiles
            Dim strOldName As String = fi.Name

            Dim strNewName As String = ""
            If InStr(strOldName, sFrom) > 0 Then

                ' The code strips the leading Len(sFrom) characters whatever position the match
                ' was found at. Example: sFrom 2020, sTo 2021 and the file 20200007abc give
                ' 0007abc, then 20210007abc.
                sFirst = Right(strOldName, Len(strOldName) - Len(sFrom))
                sFirst = Trim(sTo) & sFirst
                fi.MoveTo(glUserPath & "\seasons\" & sTo & "\boxscores\" & sFirst)
            End If
        Next
        ' The same prefix swap is applied to the Managers folder.
        di = New DirectoryInfo(glUserPath & "\seasons\" & sTo & "\Managers")
        For Each fi In di.GetFiles
            Dim strOldName As String = fi.Name

            Dim strNewName As String = ""
            If InStr(strOldName, sFrom) > 0 Then

                sFirst = Right(strOldName, Len(strOldName) - Len(sFrom))
                sFirst = Trim(sTo) & sFirst
                fi.MoveTo(glUserPath & "\seasons\" & sTo & "\Managers\" & sFirst)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns True only when every character, after upper-casing, is a digit, a space, a letter
    ''' A–Z or a hyphen, and no seasons folder exists yet for the trimmed text of glData.TextBox. An
    ''' empty string passes the character loop because the loop body never runs.
    ''' </summary>
    Public Function fCheckYearOK(ByVal sT As String) As Boolean
        Dim counter As Integer
        Dim strChar As String
        fCheckYearOK = True

        sT = UCase(sT)
        For counter = 1 To Len(sT)
            strChar = Mid(sT, counter, 1)
            ' InStr returns 0 when the character is not in the allowed set; the first such
            ' character ends the check.
            If InStr("0123456789 ABCDEFGHIJKLMNOPQRSTUVWXYZ-", strChar) = 0 Then
                fCheckYearOK = False
                Exit Function
            End If

        Next

        ' The existence test reads glData.TextBox directly, not sT; the callers pass that same
        ' text.
        Dim di As New DirectoryInfo(glUserPath & "\seasons\" & Trim(glData.TextBox.Text))
        If di.Exists Then
            fCheckYearOK = False
        End If


    End Function
    ''' <summary>
    ''' Recursively copies every file and subfolder of SourcePath into DestPath, creating the
    ''' destination folders as needed. The source must exist, or GetFiles throws.
    ''' </summary>
    Public Sub CopyDirectory(ByVal SourcePath As String, ByVal DestPath As String)
        Dim di As New DirectoryInfo(SourcePath)
        Dim diTarget As New DirectoryInfo(DestPath)

        If Not diTarget.Exists Then
            diTarget.Create()
        End If

        For Each fi In di.GetFiles()
            ' The True argument overwrites files already at the destination, so copying over an
            ' earlier copy does not fail.
            fi.CopyTo(Path.Combine(diTarget.FullName, fi.Name), True)
        Next fi

        For Each dirSourceSubDir As DirectoryInfo In di.GetDirectories
            CopyDirectory(dirSourceSubDir.FullName, Path.Combine(diTarget.FullName, dirSourceSubDir.Name))
        Next dirSourceSubDir
    End Sub

    ''' <summary>
    ''' Zips the current season folder to &lt;year&gt;.zip in the backup folder, or in
    ''' Internet_Files when bInternet is True. It retries the whole save up to 50 times and shows a
    ''' message only if every try fails.
    ''' </summary>
    Public Sub ZipSeason(Optional ByVal bInternet As Boolean = False)
        Dim sPath As String
        sPath = glUserPath & "backup"
        If bInternet Then
            sPath = glUserPath & "Internet_Files"
        End If
        CreateDir(sPath)
        Dim blnDone As Boolean = False
        Dim intCount As Integer
        ' Each retry builds a new ZipFile, so a failed half-written archive object is not reused.
        Do
            blnDone = True
            Try
                Using zip As ZipFile = New ZipFile
                    zip.AddDirectory(glUserPath & "Seasons\" & glYear)
                    ' The progress handler is attached per archive and writes to mTB, so the
                    ' caller should have pointed mTB at a visible line first.
                    AddHandler zip.SaveProgress, AddressOf zip_SaveProgress
                    zip.Save(sPath & "\" & glYear & ".zip")
                End Using
            Catch ex As Exception
                blnDone = False
                intCount += 1
            End Try
        Loop Until blnDone Or intCount = 50
        If Not blnDone Then
            MsgBox("Cannot Backup File")
        End If
    End Sub
    ''' <summary>
    ''' Zips the whole Internet_Files folder to Internet.zip in the user path, with the same 50-try
    ''' retry as ZipSeason but no progress display.
    ''' </summary>
    Public Sub ZipInternet()
        Dim sPath As String
        sPath = glUserPath
        CreateDir(sPath)
        Dim blnDone As Boolean = False
        Dim intCount As Integer
        ' The old Internet.zip is removed before zipping.
        KillFile(sPath & "\Internet.zip")
        Do
            blnDone = True
            Try
                Using zip As ZipFile = New ZipFile
                    zip.AddDirectory(glUserPath & "Internet_Files")
                    zip.Save(sPath & "\Internet.zip")
                End Using
            Catch ex As Exception
                blnDone = False
                intCount += 1
            End Try
        Loop Until blnDone Or intCount = 50
        If Not blnDone Then
            MsgBox("Cannot Zip File")
        End If
    End Sub
    ''' <summary>
    ''' Updates mTB during ZipSeason's save; only the after-write-entry event does anything.
    ''' </summary>
    Private Sub zip_SaveProgress(ByVal sender As Object, ByVal e As Ionic.Zip.SaveProgressEventArgs)
        Select Case e.EventType
            Case ZipProgressEventType.Saving_Started

            Case ZipProgressEventType.Saving_AfterWriteEntry

                ' Updates fire after the first entry and then at every hundredth. Example:
                ' EntriesSaved 1 shows "2 of N", EntriesSaved 99 shows "100 of N", and 199 shows
                ' "200 of N".
                If (e.EntriesSaved + 1) Mod 100 = 0 Or (e.EntriesSaved) = 1 Then
                    mTB.Text = String.Format(("{0} of {1} files..."), e.EntriesSaved + 1, e.EntriesTotal) & vbCr
                    DoEvents()
                End If
            Case ZipProgressEventType.Saving_Completed

        End Select
    End Sub

    ''' <summary>
    ''' Backup confirm screen: tag 8 runs the backup in MainSeasonOption_Click, and tag 7 cancels.
    ''' </summary>
    Public Sub DisplayBackup()
        Dim stk As StackPanel
        ' backup the season
        SetRPMS()
        With glSeasonW.bdr_mainscreen
            stk = New StackPanel
            stk.Margin = New Thickness(0)
            stk.Width = .Width / 2
            stk.Background = New SolidColorBrush(Colors.White)
            stk.VerticalAlignment = VerticalAlignment.Top
            stk.HorizontalAlignment = HorizontalAlignment.Center
            .Child = stk
            AddStkTB(stk, glYear & " Backup" & vbCr, 0, "CB$", "")
            Dim STR As String = ""
            STR = "This will back up the season to:" & vbCr
            ' The path shown to the user is built separately from the one ZipSeason writes to.
            STR = STR & glUserPath & "\backup\" & glYear & ".zip." & vbCr

            AddStkTB(stk, STR, 0, "CI---$", "")

            Dim stkC As New StackPanel
            stkC.Orientation = Orientation.Horizontal
            stkC.HorizontalAlignment = HorizontalAlignment.Center
            stk.Children.Add(stkC)
            AddStkTB(stk, " ", 0, "", "")
            stkC.Children.Add(Display_Buttons.AddButton("Backup", "8", 41, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 14, 1, False, False, False))
            stkC.Children.Add(Display_Buttons.AddButton("Cancel", "7", 41, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 14, 1, False, False, False))


        End With


    End Sub
    ''' <summary>
    ''' Recovery confirm screen: tag 22 starts the recovery, and tag 7 cancels.
    ''' </summary>
    Public Sub DisplayRecover()
        Dim stk As StackPanel
        SetRPMS()
        With glSeasonW.bdr_mainscreen
            stk = New StackPanel
            stk.Margin = New Thickness(0)
            stk.Width = .Width / 2
            stk.Background = New SolidColorBrush(Colors.White)
            stk.VerticalAlignment = VerticalAlignment.Top
            stk.HorizontalAlignment = HorizontalAlignment.Center
            .Child = stk
            AddStkTB(stk, glYear & " RECOVERY" & vbCr, 0, "CB$", "")
            Dim STR As String = ""
            STR = "This will re-install the season and load your boxscores" & vbCr & " into the season." & vbCr
            STR = STR & "Ensure you have taken a backup of your season first." & vbCr

            AddStkTB(stk, STR, 0, "CI---$", "")

            Dim stkC As New StackPanel
            stkC.Orientation = Orientation.Horizontal
            stkC.HorizontalAlignment = HorizontalAlignment.Center
            stk.Children.Add(stkC)
            AddStkTB(stk, " ", 0, "", "")
            stkC.Children.Add(Display_Buttons.AddButton("Recover", "22", 41, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 14, 1, False, False, False))
            stkC.Children.Add(Display_Buttons.AddButton("Cancel", "7", 41, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 14, 1, False, False, False))


        End With


    End Sub

    ''' <summary>
    ''' Lists the pools found in the Pool folder in a combo box and offers Import (tag 14) or
    ''' Cancel. The chosen pool reaches case 14 through mPoolSel.
    ''' </summary>
    Public Sub DisplayPlayerPool()
        Dim stk As StackPanel
        SetRPMS()
        With glSeasonW.bdr_mainscreen
            stk = New StackPanel
            stk.Margin = New Thickness(2)
            stk.Width = .Width
            stk.Background = New SolidColorBrush(Colors.White)
            stk.VerticalAlignment = VerticalAlignment.Top
            stk.HorizontalAlignment = HorizontalAlignment.Center
            .Child = stk
            AddStkTB(stk, glYear & vbCr, 0, "CB$", "")
            AddStkTB(stk, "Import Player Pool" & vbCr, 0, "CB$", "")


            Dim STR As String = ""
            STR = "Select Pool to Import"
            AddStkTB(stk, STR, 0, "CB$--", "")
            mNoPools = 0
            Dim di As DirectoryInfo = New DirectoryInfo(glUserPath & "Pool")
            ' Only the batter file of each pool is searched for; ImportPlayerPool assumes the
            ' matching _p.re4 file sits beside it.
            Dim aryFi() As FileInfo = di.GetFiles("*b.re4")
            Dim fi As FileInfo
            Dim strA As String
            ReDim mPools(0)
            For Each fi In aryFi
                ' Removing the last six characters drops the _b.re4 suffix. Example: Stars_b.re4
                ' gives Stars.
                strA = Left(fi.Name, Len(fi.Name) - 6)
                mNoPools += 1
                ReDim Preserve mPools(UBound(mPools) + 1)
                mPools(UBound(mPools)) = strA
            Next

            Dim cb As ComboBox
            cb = GetNewComboBox()
            stk.Children.Add(cb)
            cb.MaxHeight = GetFontSize(11, False) * 2
            cb.Margin = New Thickness(2)
            cb.FontSize = GetFontSize(11, False)
            Dim cbi = New ComboBoxItem
            cb.MinWidth = glSeasonW.ActualWidth / 10
            For x = 1 To mNoPools
                cbi = New ComboBoxItem
                cbi.FontSize = GetFontSize(11, False)
                cbi.Margin = New Thickness(2, 2, 5, 2)
                cbi.Foreground = Brushes.Black
                cbi.Content = mPools(x)
                cbi.Tag = Format(x, "")
                cb.Items.Add(cbi)
            Next
            ' The handler is attached before SelectedIndex is set to 0, so the resulting
            ' SelectionChanged event already sets mPoolSel to 1 for the first pool.
            AddHandler cb.SelectionChanged, AddressOf PoolImport_Changed
            cb.SelectedIndex = 0
            glData.Selected = 0
            STR = vbCr & "This option will IMPORT the players from the selected pool, REMOVE the existing players in the season and SET all players to be unattached." & vbCr

            AddStkTB(stk, STR, 0, "I---$", "")

            Dim stkC As New StackPanel
            stkC.Orientation = Orientation.Horizontal
            stkC.HorizontalAlignment = HorizontalAlignment.Center
            stk.Children.Add(stkC)
            AddStkTB(stk, " ", 0, "", "")
            stkC.Children.Add(Display_Buttons.AddButton("Import", "14", 41, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 14, 1, False, False, False))
            stkC.Children.Add(Display_Buttons.AddButton("Cancel", "7", 41, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 14, 1, False, False, False))


        End With


    End Sub
    ''' <summary>
    ''' Lists every other season as a source to roll from and offers Roll (tag 15) or Cancel. The
    ''' chosen season's index in glSeasons reaches RollSeason through glData.Selected.
    ''' </summary>
    Public Sub DisplayRollSeason()
        Dim stk As StackPanel
        SetRPMS()
        With glSeasonW.bdr_mainscreen
            stk = New StackPanel
            stk.Margin = New Thickness(2)
            stk.Width = .Width
            stk.Background = New SolidColorBrush(Colors.White)
            stk.VerticalAlignment = VerticalAlignment.Top
            stk.HorizontalAlignment = HorizontalAlignment.Center
            .Child = stk
            AddStkTB(stk, glYear & vbCr, 0, "CB$", "")
            AddStkTB(stk, "Roll Season" & vbCr, 0, "CB$", "")


            Dim STR As String = ""
            STR = "Select Season to Roll From"
            AddStkTB(stk, STR, 0, "CB$--", "")
            Dim cb As ComboBox
            cb = GetNewComboBox()
            stk.Children.Add(cb)
            cb.MaxHeight = GetFontSize(11, False) * 2
            cb.Margin = New Thickness(2)
            cb.FontSize = GetFontSize(11, False)
            Dim cbi = New ComboBoxItem
            cb.MinWidth = glSeasonW.ActualWidth / 10
            For x = 0 To glSeasons.Count - 1
                ' The current season is left out of the list, so combo positions no longer match
                ' glSeasons positions.
                If glSeasons(x) <> glYear Then
                    cbi = New ComboBoxItem
                    cbi.FontSize = GetFontSize(11, False)
                    cbi.Margin = New Thickness(2, 2, 5, 2)
                    cbi.Foreground = Brushes.Black
                    cbi.Content = glSeasons(x)
                    ' The tag keeps the original glSeasons index. Example: with glSeasons 2019,
                    ' 2020, 2021 and glYear 2020, the items carry tags 0 and 2, and picking the
                    ' second one gives 2, which is 2021.
                    cbi.Tag = Format(x, "")
                    cb.Items.Add(cbi)
                End If
            Next
            ' The handler is attached before SelectedIndex is set, so the initial selection
            ' overwrites the 0 placed in glData.Selected with the first item's real index.
            AddHandler cb.SelectionChanged, AddressOf player_pool_sel
            glData.Selected = 0
            cb.SelectedIndex = 0
            STR = vbCr & "This option will put the players from the ""roll from"" season onto the same teams in the ""roll to"" season." & vbCr
            STR += "Players in the ""roll to"" season which are not in the ""roll from"" season will be left unattached." & vbCr

            AddStkTB(stk, STR, 0, "I---$", "")

            Dim stkC As New StackPanel
            stkC.Orientation = Orientation.Horizontal
            stkC.HorizontalAlignment = HorizontalAlignment.Center
            stk.Children.Add(stkC)
            AddStkTB(stk, " ", 0, "", "")
            stkC.Children.Add(Display_Buttons.AddButton("Roll", "15", 41, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 14, 1, False, False, False))
            stkC.Children.Add(Display_Buttons.AddButton("Cancel", "7", 41, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 14, 1, False, False, False))


        End With


    End Sub
    ''' <summary>
    ''' Copies the selected item's tag, a glSeasons index held as text, into glData.Selected for
    ''' RollSeason.
    ''' </summary>
    Private Sub player_pool_sel(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        Dim x As ComboBoxItem
        x = sender.SelectedItem
        Dim str As String
        str = DirectCast(x.Tag, String)
        glData.Selected = Val(str)


    End Sub
    ''' <summary>
    ''' Copy screen: a new shared text box is created for the target name, which case 11 validates
    ''' and uses when the Copy button (tag 11) is pressed.
    ''' </summary>
    Public Sub DisplayCopy()
        Dim stk As StackPanel
        ' copy the season
        SetRPMS()
        ' glData.TextBox is replaced each time, so case 11 always reads the box currently on
        ' screen.
        glData.TextBox = New TextBox
        glData.TextBox.Text = "Enter Season Name"
        glData.TextBox.FontSize = GetFontSize(12, False)
        glData.TextBox.FontWeight = FontWeights.Bold
        glData.TextBox.Margin = New Thickness(4)
        glData.TextBox.Foreground = Brushes.Black
        With glSeasonW.bdr_mainscreen
            stk = New StackPanel
            stk.Margin = New Thickness(0)
            stk.Width = .Width
            stk.Background = New SolidColorBrush(Colors.White)
            stk.VerticalAlignment = VerticalAlignment.Top
            stk.HorizontalAlignment = HorizontalAlignment.Center
            .Child = stk
            AddStkTB(stk, glYear & vbCr, 0, "CB$", "")
            AddStkTB(stk, "Copy to:-", 0, "---$CB", "")
            stk.Children.Add(glData.TextBox)
            AddStkTB(stk, vbCr & "When entering a season, please only use spaces, the letters A-Z or the numbers 0 to 9" & vbCr, 0, "I---$", "")

            Dim stkC As New StackPanel
            stkC.Orientation = Orientation.Horizontal
            stkC.HorizontalAlignment = HorizontalAlignment.Center
            stk.Children.Add(stkC)
            AddStkTB(stk, " ", 0, "", "")
            stkC.Children.Add(Display_Buttons.AddButton("Copy", "11", 41, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 14, 1, False, False, False))
            stkC.Children.Add(Display_Buttons.AddButton("Cancel", "7", 41, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 14, 1, False, False, False))


        End With


    End Sub
    ''' <summary>
    ''' Rename screen: same layout as the copy screen, with Rename posting tag 12 to
    ''' MainSeasonOption_Click.
    ''' </summary>
    Public Sub DisplayRename()
        Dim stk As StackPanel
        SetRPMS()
        glData.TextBox = New TextBox
        glData.TextBox.Text = "Enter Season Name"
        glData.TextBox.FontSize = GetFontSize(12, False)
        glData.TextBox.FontWeight = FontWeights.Bold
        glData.TextBox.Margin = New Thickness(4)
        glData.TextBox.Foreground = Brushes.Black
        With glSeasonW.bdr_mainscreen
            stk = New StackPanel
            stk.Margin = New Thickness(2)
            stk.Width = .Width
            stk.Background = New SolidColorBrush(Colors.White)
            stk.VerticalAlignment = VerticalAlignment.Top
            stk.HorizontalAlignment = HorizontalAlignment.Center
            .Child = stk
            AddStkTB(stk, glYear & vbCr, 0, "CB$", "")
            AddStkTB(stk, "Rename to:-", 0, "---$CB", "")
            stk.Children.Add(glData.TextBox)
            AddStkTB(stk, vbCr & "When entering a season, please only use spaces, the letters A-Z or the numbers 0 to 9" & vbCr, 0, "I---$", "")

            Dim stkC As New StackPanel
            stkC.Orientation = Orientation.Horizontal
            stkC.HorizontalAlignment = HorizontalAlignment.Center
            stk.Children.Add(stkC)

            AddStkTB(stk, " ", 0, "", "")
            stkC.Children.Add(Display_Buttons.AddButton("Rename", "12", 41, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 14, 1, False, False, False))
            stkC.Children.Add(Display_Buttons.AddButton("Cancel", "7", 41, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 14, 1, False, False, False))


        End With


    End Sub
    ''' <summary>
    ''' Delete confirm screen: DELETE posts tag 13, which removes the season and its output folders,
    ''' and Cancel posts tag 7.
    ''' </summary>
    Public Sub DisplayDelete()
        Dim stk As StackPanel
        SetRPMS()
        With glSeasonW.bdr_mainscreen
            stk = New StackPanel
            stk.Margin = New Thickness(2)
            stk.Width = .Width
            stk.Background = New SolidColorBrush(Colors.White)
            stk.VerticalAlignment = VerticalAlignment.Top
            stk.HorizontalAlignment = HorizontalAlignment.Center
            .Child = stk
            AddStkTB(stk, glYear & vbCr, 0, "CB$", "")
            AddStkTB(stk, "DELETE" & vbCr, 0, "---$CB", "")
            AddStkTB(stk, "You are about to permanently delete this season" & vbCr, 0, "I--$C^B", "")

            Dim stkC As New StackPanel
            stkC.Orientation = Orientation.Horizontal
            stkC.HorizontalAlignment = HorizontalAlignment.Center
            stk.Children.Add(stkC)
            AddStkTB(stk, " ", 0, "", "")
            stkC.Children.Add(Display_Buttons.AddButton("DELETE", "13", 41, 0, 0, True, False, False, True, 1, False, glSeasonW.ActualWidth / 14, 1, False, False, False))
            stkC.Children.Add(Display_Buttons.AddButton("Cancel", "7", 41, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 14, 1, False, False, False))


        End With


    End Sub
    ''' <summary>
    ''' Loads the current season, reads another season's batters, pitchers, options and teams into
    ''' local collections, and moves each current batter onto the team that has the same name as his
    ''' team in that season. Pitchers then copy the team of the batter with the same UID, and the
    ''' season is saved.
    ''' </summary>
    Public Sub RollSeason()
        Dim sFrom As String
        Dim aryB As New Collection(Of c_BattersDB)
        Dim aryP As New Collection(Of c_PitchersDB)
        Dim aryT As New Collection(Of c_TeamsDB)
        Dim aryO As New c_SeasonOptions

        mTB.Text = "Loading Season"
        DoEvents()
        ' The current season must be loaded first, because the loops below change glBattersDB,
        ' glPitchersDB and glTeamsDB in memory before they are saved.
        LoadSaveSeason(True, False)
        ' glData.Selected is a glSeasons index set by player_pool_sel.
        sFrom = glSeasons(glData.Selected)
        LSBinary(aryB, glUserPath & "seasons\" & Trim(sFrom) & "\Batters.re4", True)
        LSBinary(aryP, glUserPath & "seasons\" & Trim(sFrom) & "\Pitchers.re4", True)
        LSxml(aryO, glUserPath & "seasons\" & Trim(sFrom) & "\SeasonOptions.xml", True)
        ' The hook boost option is turned off in the current season's options before they are
        ' saved.
        glSeasonOptions.BFBoost_Hook = False
        LSBinary(aryT, glUserPath & "seasons\" & Trim(sFrom) & "\Teams.re4", True)

        ' sets the between-season data
        For x As Integer = 1 To glBattersDB.Count - 1
            ' Every batter starts unattached. Team stays 0 unless a batter with the same UIDS in
            ' the source season was on a team whose name also exists now.
            glBattersDB(x).Team = 0
            For y As Integer = 1 To aryB.Count - 1
                If aryB(y).UIDS = glBattersDB(x).UIDS Then
                    ' now update
                    For f As Integer = 1 To glTeamsDB.Count - 1
                        If aryB(y).Team > 0 Then

                            ' Teams are matched by name, not by index. Example: a source batter on
                            ' team 3 "Hawks", where "Hawks" is team 5 now, gets Team = 5.
                            If aryT(aryB(y).Team).Name = glTeamsDB(f).Name Then
                                glBattersDB(x).Team = f
                                Exit For
                            End If
                        End If
                    Next
                    Exit For
                End If
            Next
        Next
        ' A pitcher takes the team of the batter with the same UID. A pitcher with no such batter
        ' keeps the Team value he already had.
        For x As Integer = 1 To glBattersDB.Count - 1
            For y As Integer = 1 To glPitchersDB.Count - 1
                If glPitchersDB(y).UID = glBattersDB(x).UID Then
                    glPitchersDB(y).Team = glBattersDB(x).Team
                    Exit For
                End If
            Next
        Next

        mTB.Text = "Saving Season"
        DoEvents()
        LoadSaveSeason(False, False)
    End Sub
    ''' <summary>
    ''' Replaces the current season's players with the pool's batter and pitcher files. It then
    ''' clears all team assignments, real lineup and trade settings, team records, rotations and
    ''' real rosters, deletes the files tied to real lineups and transactions, and reassigns unique
    ''' IDs before resetting and saving the season.
    ''' </summary>
    Public Sub ImportPlayerPool(ByVal sPool As String)
        mTB.Text = "Copying Pool Files" & vbCr
        mTB.Refresh()
        ' The old files are removed first because File.Copy without its overwrite flag throws when
        ' the destination exists.
        KillFile(glUserPath & "Seasons\" & glYear & "\Batters.re4")
        KillFile(glUserPath & "Seasons\" & glYear & "\Pitchers.re4")
        File.Copy(glUserPath & "Pool\" & sPool & "_b.re4", glUserPath & "Seasons\" & glYear & "\Batters.re4")
        File.Copy(glUserPath & "Pool\" & sPool & "_p.re4", glUserPath & "Seasons\" & glYear & "\Pitchers.re4")

        mTB.Text = "Loading Season" & vbCr
        mTB.Refresh()
        ' The season is loaded from the copied pool files, so the clearing loops below act on the
        ' pool's players.
        LoadSaveSeason(True, True)
        mTB.Text = "Clearing Data" & vbCr
        mTB.Refresh()
        For x As Integer = 1 To glBattersDB.Count - 1
            glBattersDB(x).Team = 0
        Next
        For x As Integer = 1 To glPitchersDB.Count - 1
            glPitchersDB(x).Team = 0
        Next
        ' Real lineups and real transactions are switched off, since every player is about to be
        ' unattached.
        glSeasonOptions.RealLU = False
        glSeasonOptions.RealTrans = False
        glSeasonOptions.Trades = 0
        ' Team slots start at 1. Each team's rotation and closer slots 0–5, real batter and
        ' pitcher slots 0–40, and real fielding grid 0–20 by 0–10 are zeroed.
        For t As Integer = 1 To glTeamsDB.Count - 1
            With glTeamsDB(t)
                .W = 0
                .l = 0
                Dim x As Integer
                For x = 0 To 5
                    .Rotation(x) = 0
                    .Closer(x) = 0
                Next
                For x = 0 To 40
                    .Real_B(x) = 0
                    .Real_P(x) = 0
                Next
                For x = 0 To 20
                    For y As Integer = 0 To 10
                        .Real_F(x, y) = 0
                    Next
                Next
            End With
        Next
        mTB.Text = "Removing Files" & vbCr
        mTB.Refresh()

        ' These files hold data for the old players, so they are removed before the season is
        ' reset.
        KillFile(glUserPath & "Seasons\" & glYear & "\" & glYear & "_cards.rep")
        KillFile(glUserPath & "Seasons\" & glYear & "\" & glYear & "_cards.rep")
        KillFile(glUserPath & "Seasons\" & glYear & "\RealLU\*.*")
        KillFile(glUserPath & "Seasons\" & glYear & "\ODRosters.rep")
        KillFile(glUserPath & "Seasons\" & glYear & "\LineupsReal.rep")
        KillFile(glUserPath & "Seasons\" & glYear & "\Trades.rep")
        KillFile(glUserPath & "Seasons\" & glYear & "\Transactions.rep")
        mTB.Text = "Setting Unique IDs" & vbCr
        mTB.Refresh()
        ' New unique IDs are set after the pool is loaded and cleared, and before the season reset
        ' and save that store them.
        SetUID()
        SetNewSeasonStuff()
        mTB.Text = "Resetting Season" & vbCr
        mTB.Refresh()
        ResetSeason(False)
        mTB.Text = "Saving Season" & vbCr
        DoEvents()
        LoadSaveSeason(False, False)

    End Sub
End Module
