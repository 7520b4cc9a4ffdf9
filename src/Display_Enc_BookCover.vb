Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports Ionic.Zip

''' <summary>
''' The encyclopedia's front page (its book cover): the encyclopedias on disk and the jobs done on
''' them (open, create, update, rename, delete, restore, close), and the switch between the
''' encyclopedia's panels.
''' </summary>
Module Display_Enc_BookCover
    ''' <summary>
    ''' What the right-hand note of the front page shows: 0 the open encyclopedia's seasons, 1 the
    ''' encyclopedias to open, 2 the backups in Backup_E to restore, 3 rename and delete.
    ''' </summary>
    Private mNote As Integer = 1

    ''' <summary>
    ''' Shows encyclopedia section iWhich and collapses the others. 0 is the front page, 1 the
    ''' contents, 3 the create/update/website panel, 4 to 15 the pages; there is no section 2.
    ''' The tab strip (dp_EncMenu) is left to the callers.
    ''' </summary>
    Public Sub HideShowEnc(ByVal iWhich As Integer)
        With glSeasonW
            Dim aPanel() As DockPanel = {.dp_Encyclopedia_Main, .dp_Encyclopedia, Nothing, .dp_Encyclopedia_Create,
                .dp_EncPlayersNew, .dp_EncPlayersDetail, .dp_EncStats, .dp_EncFranchiseDetail, .dp_EncLeaders,
                .dp_EncManager, .dp_EncManagerDetail, .dp_EncHighlights, .dp_EncBox, .dp_EncFranchiseRecord,
                .dp_EncFranchiseYBY, .dp_EncAwards}
            For i As Integer = 0 To UBound(aPanel)
                If aPanel(i) IsNot Nothing Then
                    If i = iWhich Then
                        aPanel(i).Visibility = Visibility.Visible
                    Else
                        aPanel(i).Visibility = Visibility.Collapsed
                    End If
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Builds the front page. bFlag is True on the way in from the main screen. An open
    ''' encyclopedia (glData.Encname set) gets its tabs and the update and options lines.
    ''' </summary>
    Public Sub SetUpMainEncyclopediaScreenNew(ByVal bFlag As Boolean)
        If bFlag Then
            HideMainScreen()
            ' The main screen's tabs stay hidden until EncClose goes back through ShowMainScreenMenu(1).
            glSeasonW.dp_mnumain.Visibility = Visibility.Collapsed
            LoadEncUserOptions()
            glData.Encyclopedia = True
        End If

        Dim bOpen As Boolean = glData.Encname <> ""
        If Not bOpen And mNote <> 2 Then mNote = 1

        Dim wp As New WrapPanel
        wp.HorizontalAlignment = HorizontalAlignment.Center
        With glSeasonW.g_Encyclopedia_New
            .Children.Clear()
            .Width = glSeasonW.ActualWidth
            .Children.Add(wp)
        End With

        'left: what can be done
        Dim sText() As String = Split(" [Open Encyclopedia]* [Create Encyclopedia]* [Restore Encyclopedia]* [Update Encyclopedia]* [Encyclopedia Options]* [Close Encyclopedia]", "*")
        Dim iLink() As Integer = {12, 2, 11, 21, 8, 6}
        Dim grd As Grid = NewNote(If(bOpen, glData.Encname, "Encyclopedia"), 6)
        Dim r As Integer = 0
        For i As Integer = 0 To UBound(iLink)
            If bOpen Or (iLink(i) <> 21 And iLink(i) <> 8) Then
                r += 1
                AddNoteLine(grd, r, sText(i), iLink(i))
            End If
        Next
        wp.Children.Add(grd)

        'right: the list or the options chosen on the left
        Select Case mNote
            Case 0
                grd = NewNote("Seasons", glEncyclopedia.Seasons.Count)
                For i As Integer = 0 To glEncyclopedia.Seasons.Count - 1
                    AddNoteLine(grd, i + 1, " " & glEncyclopedia.Seasons(i).Name & If(glEncyclopedia.Seasons(i).Playoff, " + Playoffs", ""), "")
                Next
            Case 1
                grd = NewNote("Open Encyclopedia", glEncList.Count)
                For i As Integer = 0 To glEncList.Count - 1
                    AddNoteLine(grd, i + 1, " " & glEncList(i), 1, glEncList(i))
                Next
            Case 2
                CreateDir(glUserPath & "Backup_E")
                Dim sFiles() As String = Directory.GetFiles(glUserPath & "Backup_E", "*.zip")
                grd = NewNote("Restore Encyclopedia", sFiles.Length)
                For i As Integer = 0 To UBound(sFiles)
                    Dim sName As String = Path.GetFileNameWithoutExtension(sFiles(i))
                    AddNoteLine(grd, i + 1, " " & sName & " (" & File.GetLastWriteTime(sFiles(i)).ToShortDateString & ")", 13, sName)
                Next
            Case 3
                grd = NewNote("Options", 3)
                ' The new name is typed here; EncRename_Click reads it back from glData.TextBox.
                glData.TextBox = New TextBox
                With glData.TextBox
                    .Text = glData.Encname
                    .Background = New SolidColorBrush(Color.FromRgb(250, 242, 131))
                    .Foreground = Brushes.Black
                    .FontSize = GetFontSize(13)
                    .MinWidth = glSeasonW.ActualWidth / 5
                    .Margin = New Thickness(GetThickness(2))
                    .HorizontalAlignment = HorizontalAlignment.Left
                End With
                Grid.SetRow(glData.TextBox, 1)
                Grid.SetColumn(glData.TextBox, 1)
                grd.Children.Add(glData.TextBox)
                AddGridTBNew(grd, "1:   ", Brushes.Black, 1, 0, "R")
                AddNoteLine(grd, 2, " [Rename Encyclopedia]", 10)
                AddNoteLine(grd, 3, " [Delete Encyclopedia]", 9)
        End Select
        wp.Children.Add(grd)

        HideShowEnc(0)
        If bOpen Then
            glEncData.MenuString = "0102"
            ShowEncMenu()
        Else
            glSeasonW.dp_EncMenu.Visibility = Visibility.Collapsed
        End If
        If bFlag Then ShowMainEncHelp(False)
    End Sub

    ''' <summary>
    ''' A yellow note like the create screen's: a title row and iLines numbered lines.
    ''' </summary>
    Private Function NewNote(ByVal sTitle As String, ByVal iLines As Integer) As Grid
        Dim grd As New Grid
        grd.Background = New SolidColorBrush(Color.FromRgb(250, 242, 131))
        SetGrid(grd, iLines + 1, 2, glSeasonW.ActualHeight / 35, "16")
        grd.Width = glSeasonW.ActualWidth / 4
        grd.Margin = New Thickness(GetThickness(8))
        grd.VerticalAlignment = VerticalAlignment.Top
        AddGridTBNew(grd, " " & UCase(sTitle), Brushes.Black, 0, 1, "LB", 14)

        Dim bd As Border
        For i As Integer = 0 To iLines
            bd = New Border
            bd.BorderBrush = Brushes.LightBlue
            bd.BorderThickness = New Thickness(0, 0, 0, GetThickness(1))
            Grid.SetRow(bd, i)
            Grid.SetColumnSpan(bd, 2)
            grd.Children.Add(bd)
        Next
        ' The double red rule at the right of the number column.
        For i As Integer = 0 To 1
            bd = New Border
            bd.BorderBrush = Brushes.PaleVioletRed
            bd.BorderThickness = New Thickness(0, 0, GetThickness(1), 0)
            bd.Margin = New Thickness(0, 0, GetThickness(4 * i), 0)
            Grid.SetRowSpan(bd, 99)
            grd.Children.Add(bd)
        Next
        Return grd
    End Function

    Private Sub AddNoteLine(ByVal grd As Grid, ByVal iRow As Integer, ByVal sText As String, ByVal sLink As String, Optional ByVal sTag As String = "")
        AddGridTBNew(grd, Format(iRow, "") & ":   ", Brushes.Black, iRow, 0, "R")
        AddGridTBNew(grd, sText, Brushes.Black, iRow, 1, "L", 12, 1, 1, sLink, sTag)
    End Sub

    ''' <summary>
    ''' Opens the encyclopedia named in the Tag (from the front page's list or the main screen).
    ''' </summary>
    Public Sub EncSelect(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        e.Handled = True
        If glData.Lock Then Exit Sub
        If fBlock() Then Exit Sub
        OpenEnc(CStr(CType(sender, FrameworkElement).Tag))
    End Sub

    ''' <summary>
    ''' Loads encyclopedia sName with no player or franchise chosen and shows its front page.
    ''' </summary>
    Private Sub OpenEnc(ByVal sName As String)
        glData.Encname = sName
        glEncData.PlayerID = 0
        glEncData.FranchiseID = 0
        glEncData.PlayerLetter = 0
        glEncData.PlayerDisplay = 1
        LoadEncyclopedia()
        ShowNote(0)
    End Sub

    ''' <summary>
    ''' Redraws the front page with note iNote on the right; from the main screen it enters the
    ''' encyclopedia first.
    ''' </summary>
    Private Sub ShowNote(ByVal iNote As Integer)
        mNote = iNote
        SetUpMainEncyclopediaScreenNew(Not glData.Encyclopedia)
    End Sub

    ''' <summary>
    ''' Shows the list of encyclopedias to open; from the main screen it opens the front page.
    ''' </summary>
    Public Sub EncShowLoad_Click(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        e.Handled = True
        If glData.Lock Then Exit Sub
        If fBlock() Then Exit Sub
        ShowNote(1)
    End Sub

    ''' <summary>
    ''' Leaves the encyclopedia for the main screen.
    ''' </summary>
    Public Sub EncClose(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then Exit Sub
        BookClose()
        glSeasonW.dp_Encyclopedia_Main.Visibility = Visibility.Collapsed
        glSeasonW.dp_EncMenu.Visibility = Visibility.Collapsed
        glData.Encyclopedia = False
        ' MainScreenMenu 0 lets ShowMainScreenMenu(1) redraw the main screen.
        glData.MainScreenMenu = 0
        ShowMainScreenMenu(1)
    End Sub

    Public Sub EncOptions_Click(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then Exit Sub
        ShowNote(3)
    End Sub

    Public Sub EncRestore_Click(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then Exit Sub
        ShowNote(2)
    End Sub

    ''' <summary>
    ''' Backs the open encyclopedia up to Backup_E, then adds seasons to it.
    ''' </summary>
    Public Sub EncUpdate_Click(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then Exit Sub
        ZipEnc()
        DisplayUpdateEncyclopedia()
    End Sub

    ''' <summary>
    ''' Backs the open encyclopedia up to Backup_E, then deletes its folder and its web site.
    ''' </summary>
    Public Sub EncDelete_Click(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then Exit Sub
        ZipEnc()
        DeleteDirectory(glUserPath & "encyclopedia\" & Trim(glData.Encname))
        DeleteDirectory(glUserPath & "EncHTML\" & Trim(glData.Encname))
        DeleteDirectory(glUserPath & "EncHTML\" & Trim(glData.Encname) & "_playoffs")
        glData.Encname = ""
        GetEncyclopedias()
        ShowNote(1)
    End Sub

    ''' <summary>
    ''' Renames the open encyclopedia's folder (and its web site) to the name typed on the options
    ''' note. A rejected name turns the text red.
    ''' </summary>
    Public Sub EncRename_Click(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then Exit Sub
        Dim sNew As String = glData.TextBox.Text
        If Not fEncNameOK(sNew) Then
            glData.TextBox.Foreground = Brushes.DarkRed
            Exit Sub
        End If
        Directory.Move(glUserPath & "encyclopedia\" & Trim(glData.Encname), glUserPath & "encyclopedia\" & sNew)
        For Each sSite As String In {"", "_playoffs"}
            If Directory.Exists(glUserPath & "EncHTML\" & Trim(glData.Encname) & sSite) Then
                Directory.Move(glUserPath & "EncHTML\" & Trim(glData.Encname) & sSite, glUserPath & "EncHTML\" & sNew & sSite)
            End If
        Next
        glData.Encname = sNew
        GetEncyclopedias()
        ShowNote(0)
    End Sub

    ''' <summary>
    ''' Replaces the encyclopedia named in the Tag with its backup Backup_E\name.zip and opens it.
    ''' </summary>
    Public Sub EncRestoreFile_Click(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then Exit Sub
        Dim sName As String = CStr(CType(sender, FrameworkElement).Tag)
        DeleteDirectory(glUserPath & "encyclopedia\" & sName)
        UnZipFile(glUserPath & "Backup_E\" & sName & ".zip", glUserPath & "encyclopedia\" & sName)
        GetEncyclopedias()
        OpenEnc(sName)
    End Sub

    ''' <summary>
    ''' Writes the open encyclopedia's folder to Backup_E\name.zip, replacing an older backup.
    ''' </summary>
    Private Sub ZipEnc()
        CreateDir(glUserPath & "Backup_E")
        Mouse.OverrideCursor = Cursors.Wait
        Using zip As New ZipFile
            zip.AddDirectory(glUserPath & "encyclopedia\" & Trim(glData.Encname))
            zip.Save(glUserPath & "Backup_E\" & Trim(glData.Encname) & ".zip")
        End Using
        Mouse.OverrideCursor = Nothing
    End Sub

    ''' <summary>
    ''' A new encyclopedia name: spaces, letters, digits and "-" only, not blank, not the prompt,
    ''' no leading or trailing space, and no encyclopedia folder of that name yet.
    ''' </summary>
    Public Function fEncNameOK(ByVal sName As String) As Boolean
        If Trim(sName) = "" Or Trim(sName) <> sName Or sName = "Enter Encyclopedia Name" Then Return False
        For i As Integer = 1 To Len(sName)
            If InStr("0123456789 ABCDEFGHIJKLMNOPQRSTUVWXYZ-", UCase(Mid(sName, i, 1))) = 0 Then Return False
        Next
        Return Not Directory.Exists(glUserPath & "encyclopedia\" & sName)
    End Function

End Module
