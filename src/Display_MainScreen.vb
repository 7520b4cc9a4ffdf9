Imports System.IO
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports Ionic.Zip

''' <summary>
''' The main (title) screen: the icon bar (stk_icons), the centre panel (bdr_mainscreen) that holds
''' the picture, the slideshow or a dialog, the season tiles (stk_Seasons), the season drop-down
''' (cmb_MainSeason), the last season played (stk_LastSeason) and the encyclopedias (stk_Enc).
''' </summary>
Module Display_MainScreen
    ''' <summary>
    ''' The file chosen in the convert, restore or install list, without its ending. Empty until a
    ''' file is picked.
    ''' </summary>
    Private mSel As String = ""
    ''' <summary>
    ''' The names in that list; combo position i + 1 holds mFiles(i).
    ''' </summary>
    Private mFiles As New Collection(Of String)

    Public Sub ShowMainScreen()
        SetGraphicalBackground()
        SetUPMainScreen()
        ' The slideshow, when running, already fills the centre panel.
        If Not gltmr_SlideShow.IsEnabled Then SetReplayPicture()
    End Sub

    ''' <summary>
    ''' Builds the icon bar, the season list and the encyclopedia list from the current user folder.
    ''' </summary>
    Public Sub SetUPMainScreen()
        GetEncyclopedias()
        ShowMainIcons()
        SetMainSeasons()

        Dim g As New Grid
        SetGridE(g, glEncList.Count + 1, 1, 0, "1")
        ' Link 12 opens the encyclopedia front page, link 1 opens the encyclopedia in the Tag.
        AddGridTBNew(g, "Encyclopedia", Brushes.White, 0, 0, "CBU", 12, 1, 1, "12")
        For i As Integer = 0 To glEncList.Count - 1
            AddGridTBNew(g, glEncList(i), Brushes.White, i + 1, 0, "C", 12, 1, 1, "1", glEncList(i))
        Next
        glSeasonW.stk_Enc.Children.Clear()
        glSeasonW.stk_Enc.Children.Add(g)
    End Sub

    Private Sub ShowMainIcons()
        Dim h As Integer = CInt(glSeasonW.ActualHeight / 20)
        glSeasonW.stk_icons.Children.Clear()
        AddIcon("about", glSeasonW.stk_icons, h, True, 1)
        AddIcon("register", glSeasonW.stk_icons, h, True, 1)
        AddIcon(If(glUserOptions.SlideShow, "camera_on", "camera_off"), glSeasonW.stk_icons, h, True, 1)
        AddIcon(If(glUserOptions.MainSound, "radio_on", "radio_off"), glSeasonW.stk_icons, h, True, 1)
        AddIcon("images", glSeasonW.stk_icons, h, True, 1)
        AddIcon("parkhr", glSeasonW.stk_icons, h, True, 1)
        ' The file icons are greyed out while their folder holds nothing to use.
        AddIcon("masterrestore", glSeasonW.stk_icons, h, Directory.GetFiles(glUserPath & "Master", "*.zip").Length > 0, 1)
        AddIcon("restore", glSeasonW.stk_icons, h, Directory.GetFiles(glUserPath & "Backup", "*.zip").Length > 0, 1)
        AddIcon("convert", glSeasonW.stk_icons, h, Directory.GetFiles(glUserPath & "Import_V3", "*_exp.cnv").Length > 0, 1)
        AddIcon("internet", glSeasonW.stk_icons, h, True, 1)
    End Sub

    ''' <summary>
    ''' Fills the season tiles, the drop-down and the last season line from glSeasons. With bFlag
    ''' False the season list is read again first, because the caller has made, copied, renamed or
    ''' deleted a season.
    ''' </summary>
    Public Sub SetMainSeasons(Optional ByVal bFlag As Boolean = True)
        If Not bFlag Then GetSeasons(False)

        ' Tiles keep the 209:288 ratio of the title pictures; ShowMainScreenMenu uses the same size.
        Dim iHeight As Integer = CInt(glSeasonW.ActualHeight * 0.23)
        Dim iWidth As Integer = iHeight / 288 * 209

        Dim wp As New WrapPanel
        wp.HorizontalAlignment = HorizontalAlignment.Center
        wp.Width = glSeasonW.ActualWidth - glSeasonW.ActualWidth / 30
        glSeasonW.stk_Seasons.Children.Clear()
        glSeasonW.stk_Seasons.Children.Add(wp)
        glSeasonW.stk_LastSeason.Children.Clear()

        Dim cbo As ComboBox = glSeasonW.cmb_MainSeason
        RemoveHandler cbo.SelectionChanged, AddressOf MainSeason_Changed
        cbo.Items.Clear()
        cbo.FontSize = GetFontSize(11)
        AddComboItem(cbo, "Select Season")

        For i As Integer = 0 To glSeasons.Count - 1
            Dim sSeason As String = glSeasons(i)
            ' A season whose draft is still running is carried on from the draft screen, so it is
            ' hidden here; the combo keeps it collapsed so position i + 1 stays glSeasons(i).
            Dim bDraft As Boolean = File.Exists(glUserPath & "seasons\" & sSeason & "\draft.re4")
            AddComboItem(cbo, Trim(sSeason), "", bDraft)
            If Not bDraft Then
                wp.Children.Add(SeasonTile(sSeason, iWidth, iHeight))
                If Trim(sSeason) = Trim(glUserOptions.LastSeason) Then
                    Dim g As New Grid
                    Display_Team.AddGridTB(g, "Last Season: " & Trim(sSeason), Brushes.White, 0, 0, "CB@", 14, 1, 1, sSeason)
                    glSeasonW.stk_LastSeason.Children.Add(g)
                End If
            End If
        Next
        cbo.SelectedIndex = 0
        AddHandler cbo.SelectionChanged, AddressOf MainSeason_Changed
    End Sub

    ''' <summary>
    ''' One season: its title picture, or the blank title with the season name written on it. A
    ''' left click opens the season and a right click shows its file menu (OnSeason_Click).
    ''' </summary>
    Private Function SeasonTile(ByVal sSeason As String, ByVal iWidth As Integer, ByVal iHeight As Integer) As Border
        Dim bd As New Border
        bd.Width = iWidth
        bd.Height = iHeight
        bd.Margin = New Thickness(GetThickness(3))
        bd.Tag = sSeason
        bd.Cursor = Cursors.Hand
        AddHandler bd.MouseDown, AddressOf OnSeason_Click

        Dim grd As New Grid
        bd.Child = grd
        Dim sPic As String = glUserPath & "seasons\" & sSeason & "\" & sSeason & "_Title.jpg"
        Dim bTitle As Boolean = File.Exists(sPic)
        If Not bTitle Then sPic = glPath & "pictures\Title_Blank.jpg"

        Dim bmi As New BitmapImage
        bmi.BeginInit()
        ' OnLoad reads the whole file now, so the season folder is not held open and can be renamed,
        ' deleted or restored while the tile shows.
        bmi.CacheOption = BitmapCacheOption.OnLoad
        bmi.UriSource = New Uri(sPic)
        bmi.EndInit()
        Dim img As New Image
        img.Source = bmi
        img.Stretch = Stretch.Fill
        grd.Children.Add(img)
        If Not bTitle Then Display_Team.AddGridTB(grd, Trim(sSeason), Brushes.Black, 0, 0, "CB.@", 12, 1, 1, sSeason)
        Return bd
    End Function

    ''' <summary>
    ''' A season tile or season text (note "@"): the left button opens the season in the Tag, the
    ''' right button shows that season's file menu (backup, copy, rename, delete, pool, roll).
    ''' </summary>
    Public Sub OnSeason_Click(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        ' Handled stops the click reaching the tile's border a second time.
        e.Handled = True
        If glData.Lock Then Exit Sub
        glYear = CStr(CType(sender, FrameworkElement).Tag)
        If e.ChangedButton = MouseButton.Right Then
            ShowMainSeasonOptions()
        Else
            OpenSeason()
        End If
    End Sub

    Private Sub MainSeason_Changed(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
        e.Handled = True
        Dim iSel As Integer = CType(sender, ComboBox).SelectedIndex
        ' Position 0 is the "Select Season" line, which also comes back when the list is rebuilt.
        If glData.Lock Or iSel < 1 Then Exit Sub
        glYear = glSeasons(iSel - 1)
        OpenSeason()
    End Sub

    Private Sub OpenSeason()
        StopSlideShow()
        LoadSaveSeason(True)
        ShowMainMenu(1)
    End Sub

    ''' <summary>
    ''' Hides the main screen for the encyclopedia or a creation screen. Main screen menus 3 to 5
    ''' (exhibition, season and post-season creation) draw on the creation panel.
    ''' </summary>
    Public Sub HideMainScreen()
        gltmr_SlideShow.Stop()
        glSeasonW.dp_menumain1.Visibility = Visibility.Collapsed
        If glData.MainScreenMenu >= 3 And glData.MainScreenMenu <= 5 Then
            SetBlankBackground()
            glSeasonW.dp_Create_Exhibition.Visibility = Visibility.Visible
        End If
    End Sub

    ''' <summary>
    ''' Leaves a creation screen for the main screen. With bFlag True the season list is read again
    ''' first; a caller passing False has just done that through SetMainSeasons(False).
    ''' </summary>
    Public Sub ShowMainScreen_Ex(Optional ByVal bFlag As Boolean = True)
        glSeasonW.dp_Create_Exhibition.Visibility = Visibility.Hidden
        If bFlag Then GetSeasons(False)
        ShowMainScreenMenu(1)
    End Sub

    ''' <summary>
    ''' The usual picture of the centre panel, shown when the slideshow is off or a dialog closes.
    ''' </summary>
    Public Sub SetReplayPicture()
        With glSeasonW.bdr_mainscreen
            .BorderBrush = Brushes.Transparent
            .Background = New SolidColorBrush(Colors.Transparent)
            .BorderThickness = New Thickness(0)
            .VerticalAlignment = VerticalAlignment.Stretch
            Dim oPic As New Image
            oPic.Source = New BitmapImage(New Uri(glPath & "pictures\replay.png"))
            oPic.Margin = New Thickness(3)
            .Child = oPic
        End With
    End Sub

    ''' <summary>
    ''' Empties the centre panel for a dialog. The slideshow timer is stopped so that its next tick
    ''' cannot replace the dialog; main_cancel starts it again.
    ''' </summary>
    Public Sub SetRPMS()
        gltmr_SlideShow.Stop()
        With glSeasonW.bdr_mainscreen
            .BorderBrush = Brushes.Transparent
            .Background = New SolidColorBrush(Colors.Transparent)
            .BorderThickness = New Thickness(0)
            .Child = Nothing
        End With
    End Sub

    ''' <summary>
    ''' A white dialog box in the centre panel; the caller fills the returned panel.
    ''' </summary>
    Private Function NewDialog() As StackPanel
        Dim bdr As New Border
        bdr.VerticalAlignment = VerticalAlignment.Center
        bdr.HorizontalAlignment = HorizontalAlignment.Center
        bdr.Background = Brushes.White
        bdr.BorderThickness = New Thickness(3)
        bdr.BorderBrush = New SolidColorBrush(glColours.Background)
        glSeasonW.bdr_mainscreen.Child = bdr
        Dim stk As New StackPanel
        stk.Margin = New Thickness(GetThickness(6))
        bdr.Child = stk
        Return stk
    End Function

    ''' <summary>
    ''' A progress box; the returned text block shows each step.
    ''' </summary>
    Private Function ShowProgress(ByVal sTitle As String) As TextBlock
        SetRPMS()
        Dim stk As StackPanel = NewDialog()
        AddStkTB(stk, sTitle & vbCr, 0, "CB$")
        AddStkTB(stk, "Progress" & vbCr, 0, "CI---$")
        AddStkTB(stk, vbCr, 0, "BC---$")
        DoEvents()
        Return CType(stk.Children(stk.Children.Count - 1), TextBlock)
    End Function

    Public Sub ShowAboutScreen()
        SetRPMS()
        glData.Lock = True
        Dim stk As StackPanel = NewDialog()
        AddStkTB(stk, "PC Replay Baseball Version 4" & vbCr, 0, "CB$")
        If glData.Registered Then
            AddStkTB(stk, "Registered" & vbCr, 0, "C$--")
        Else
            AddStkTB(stk, "Evaluation Mode" & vbCr, 0, "C$--")
        End If
        AddStkTB(stk, "Program Directory", 0, "CB$--")
        AddStkTB(stk, glPath & vbCr, 0, "C--P")
        AddStkTB(stk, "Data Directory", 0, "CB$--")
        AddStkTB(stk, glUserPath, 0, "C--D")
        stk.Children.Add(AddButton("Change Data Directory", "1", 399, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 10))
        AddStkTB(stk, vbCr & "With thanks to", 0, "CB$--")
        AddStkTB(stk, "Padres", 0, "C--V")
        AddStkTB(stk, "Pete", 0, "C--E")
        AddStkTB(stk, "Richard" & vbCr, 0, "C--Y")
        stk.Children.Add(AddButton("Close", "1", 39, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 10))
    End Sub

    ''' <summary>
    ''' Closes the dialog in the centre panel and gives the main screen back.
    ''' </summary>
    Public Sub main_cancel(Optional ByVal sender As Object = Nothing, Optional ByVal e As RoutedEventArgs = Nothing)
        Mouse.OverrideCursor = Nothing
        glData.Lock = False
        ' A backup, copy or install may have put files in the folders the icons look at.
        ShowMainIcons()
        SetReplayPicture()
        StartSlideShow()
    End Sub

    ''' <summary>
    ''' The convert, restore and install dialog: the files of sDir ending in sEnd, offered by name,
    ''' and a button of type iType (38 b_convert, 42 b_restore) whose Tag is sTag.
    ''' </summary>
    Private Sub ShowFileList(ByVal sTitle As String, ByVal sText As String, ByVal sDir As String, ByVal sEnd As String, ByVal sButton As String, ByVal iType As Integer, ByVal sTag As String)
        SetRPMS()
        glData.Lock = True
        mSel = ""
        mFiles.Clear()
        Dim stk As StackPanel = NewDialog()
        AddStkTB(stk, sTitle & vbCr, 0, "CB$")
        AddStkTB(stk, sText & vbCr, 0, "CI---$")

        Dim cbo As New ComboBox
        cbo.FontSize = GetFontSize(11)
        cbo.Margin = New Thickness(GetThickness(6))
        cbo.HorizontalAlignment = HorizontalAlignment.Center
        AddComboItem(cbo, "Select Season")
        For Each sFile As String In Directory.GetFiles(sDir, "*" & sEnd)
            Dim sName As String = Path.GetFileName(sFile)
            sName = Left(sName, Len(sName) - Len(sEnd))
            mFiles.Add(sName)
            AddComboItem(cbo, sName)
        Next
        cbo.SelectedIndex = 0
        AddHandler cbo.SelectionChanged, AddressOf FileList_Changed
        stk.Children.Add(cbo)

        Dim stkC As New StackPanel
        stkC.Orientation = Orientation.Horizontal
        stkC.HorizontalAlignment = HorizontalAlignment.Center
        stkC.Children.Add(AddButton(sButton, sTag, iType, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 14))
        stkC.Children.Add(AddButton("Cancel", "1", 39, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 14))
        stk.Children.Add(stkC)
    End Sub

    Private Sub FileList_Changed(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
        e.Handled = True
        Dim iSel As Integer = CType(sender, ComboBox).SelectedIndex
        If iSel > 0 Then
            mSel = mFiles(iSel - 1)
        Else
            mSel = ""
        End If
    End Sub

    ''' <summary>
    ''' Button 38: converts the version 3 export Import_V3\&lt;season&gt;_exp.cnv into a season.
    ''' </summary>
    Public Sub b_convert(ByVal sender As Object, ByVal e As RoutedEventArgs)
        If mSel = "" Then Exit Sub
        glYear = mSel
        Dim tb As TextBlock = ShowProgress(glYear & " V3 Conversion")
        Mouse.OverrideCursor = Cursors.Wait
        ConvertV3(tb)
        Mouse.OverrideCursor = Nothing
        SetMainSeasons(False)
        main_cancel()
    End Sub

    ''' <summary>
    ''' Button 42: replaces the season with the zip of the same name in the folder named by the
    ''' button's Tag: Backup (a season backed up from the season file menu) or Master (a fresh copy).
    ''' </summary>
    Public Sub b_restore(ByVal sender As Object, ByVal e As RoutedEventArgs)
        If mSel = "" Then Exit Sub
        Dim sFolder As String = CStr(CType(sender, FrameworkElement).Tag)
        Dim tb As TextBlock = ShowProgress(mSel & " Install")
        tb.Text = "Installing Season" & vbCr
        DoEvents()
        Mouse.OverrideCursor = Cursors.Wait
        DeleteDirectory(glUserPath & "Seasons\" & mSel)
        UnZipFile(glUserPath & sFolder & "\" & mSel & ".zip", glUserPath & "Seasons\" & mSel)
        Mouse.OverrideCursor = Nothing
        SetMainSeasons(False)
        main_cancel()
    End Sub

    Public Sub UnZipFile(ByVal sZipFile As String, ByVal sDestDir As String)
        Try
            Using zip1 As ZipFile = ZipFile.Read(sZipFile)
                zip1.ExtractAll(sDestDir, ExtractExistingFileAction.OverwriteSilently)
            End Using
        Catch ex As Exception
            MsgBox("Cannot Unzip File" & vbCr & sZipFile)
        End Try
    End Sub

    ''' <summary>
    ''' Button 399 (about screen): moves the user data to another folder.
    ''' </summary>
    Public Sub GetUserDirectory(ByVal sender As Object, ByVal e As RoutedEventArgs)
        GetUserDirectoryNew()
    End Sub

    ''' <summary>
    ''' The icons of the main screen (AddIcon with WhichClick 1); the Tag is the icon name.
    ''' </summary>
    Public Sub OnMainIcon_Click(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        e.Handled = True
        If glData.Lock Then Exit Sub
        Select Case CStr(CType(sender, FrameworkElement).Tag)
            Case "about"
                ShowAboutScreen()
            Case "register"
                SetRPMS()
                ShowRegistrationScreen()
            Case "camera_on"
                glUserOptions.SlideShow = False
                SaveUserOptions()
                StopSlideShow()
                ShowMainIcons()
            Case "camera_off"
                glUserOptions.SlideShow = True
                SaveUserOptions()
                StartSlideShow()
                ShowMainIcons()
            Case "radio_on"
                glUserOptions.MainSound = False
                SaveUserOptions()
                StopMainSound()
                ShowMainIcons()
            Case "radio_off"
                glUserOptions.MainSound = True
                SaveUserOptions()
                StartMainSound()
                ShowMainIcons()
            Case "images"
                ShowMainImages()
            Case "parkhr"
                ShowParkHR()
            Case "masterrestore"
                ShowFileList("Install Season", "This installs a fresh copy of the season from the Master folder." & vbCr & "A season of the same name is replaced.", glUserPath & "Master", ".zip", "Install", 42, "Master")
            Case "restore"
                ShowFileList("Season Restore", "This restores a season backed up to the Backup folder." & vbCr & "A season of the same name is replaced.", glUserPath & "Backup", ".zip", "Restore", 42, "Backup")
            Case "convert"
                ShowFileList("V3 Conversion", "This converts a version 3 season exported to the Import_V3 folder." & vbCr & "A season of the same name is replaced.", glUserPath & "Import_V3", "_exp.cnv", "Convert", 38, "1")
            Case "internet"
                ClientScreen()
            Case "disconnect"
                ' The icon of the connecting screen (Internet_Client_New.OpenClient).
                Internet_General.Disconnect()
                Internet_StopConnecting()
        End Select
    End Sub

    Public Sub OnProgramDir_Click(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        Try
            Process.Start(glPath)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub OnDataDir_Click(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        Try
            Process.Start(glUserPath)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub OnPadres_Click(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        Try
            Process.Start("www.padres.example")
        Catch ex As Exception
        End Try
    End Sub

    Public Sub OnPete_Click(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        Try
            Process.Start("www.pete.example")
        Catch ex As Exception
        End Try
    End Sub

    Public Sub OnRichard_Click(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        Try
            Process.Start("www.richard.example")
        Catch ex As Exception
        End Try
    End Sub

End Module
