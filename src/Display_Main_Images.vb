Imports System.Net
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

''' <summary>
''' Builds and rebuilds the contents of one shared message window for graphics downloads. Every
''' screen replaces the child of bdr_message, so the season in mYear and the window in msg carry
''' over from the picker to the progress view and then to the manual download view.
''' </summary>
Module Display_Main_Images

    ''' <summary>
    ''' Season Download button, kept in a field so the combo handler can show it only while a real
    ''' season is chosen.
    ''' </summary>
    Private SDButton As Controls.Border
    ''' <summary>
    ''' The dialog that every screen draws into. A new one is created only when ShowMainImages runs
    ''' without bReshow, and later screens reuse it while it is open.
    ''' </summary>
    Private msg As New w_message
    ''' <summary>
    ''' Progress line written by zip_InstallProgress. It must point at a live TextBlock before
    ''' fUnZipGraphics starts extracting.
    ''' </summary>
    Private mTB As TextBlock
    ''' <summary>
    ''' True only while ShowMainImages builds the combo, so selection events raised during
    ''' construction are ignored.
    ''' </summary>
    Private mFirst As Boolean = False

    ''' <summary>
    ''' Trimmed season text chosen in the combo, or empty for the placeholder. It forms the download
    ''' address, the zip file name and the manual package name.
    ''' </summary>
    Private mYear As String = ""

    ''' <summary>
    ''' With bReshow False, a fresh owned window is built and shown modally, and the call returns
    ''' only after it closes. With bReshow True, the open window just gets a new picker grid, which
    ''' is how the other screens return to it.
    ''' </summary>
    Public Sub ShowMainImages(Optional bReshow As Boolean = False)

        If Not bReshow Then
            msg = New w_message
            msg.Owner = glSeasonW
            msg.WindowStartupLocation = WindowStartupLocation.CenterOwner
        End If

        With msg
            Dim mainGrid As New Grid

            mainGrid.Margin = New Thickness(GetThickness(4))
            .bdr_message.Child = mainGrid

            .bdr_message.BorderThickness = New Thickness(5)
            .bdr_message.BorderBrush = New SolidColorBrush(glColours.Background)
            .bdr_message.CornerRadius = New CornerRadius(GetThickness(6))
            .bdr_message.Background = Brushes.White

            ' The panel is half the owner's width and 15/30, also half, of its height, so a 1200
            ' by 800 owner gives 600 by 400.
            .bdr_message.Width = glSeasonW.ActualWidth / 2
            .bdr_message.Height = glSeasonW.ActualHeight / 30 * 15
            .Background = Brushes.Transparent

            SetGrid(mainGrid, 16)

            Dim sp As StackPanel

            AddGridTB(mainGrid, "Season Graphics Download", Brushes.Black, 0, 0, "CB", 12)
            AddGridTB(mainGrid, "This will automatically install user created player photos, team logos and manager photos for the selected season.", Brushes.Black, 1, 0, "CI.", 11)

            Dim cbo1 As New ComboBox

            ' Set before the combo is created and filled, so SeasonDownLoad_Change skips any
            ' events until the form is complete.
            mFirst = True
            ' Rows 4, 8 and 12 are spacers between the three sections, each a fortieth of the
            ' owner height: 20 for an 800 high owner.
            mainGrid.RowDefinitions(4).Height = New GridLength(glSeasonW.ActualHeight / 40)
            mainGrid.RowDefinitions(8).Height = New GridLength(glSeasonW.ActualHeight / 40)
            mainGrid.RowDefinitions(12).Height = New GridLength(glSeasonW.ActualHeight / 40)

            cbo1.SelectedIndex = 0
            cbo1.FontSize = GetFontSize(11)
            cbo1.Margin = New Thickness(fGetMargin(6))

            cbo1.HorizontalAlignment = HorizontalAlignment.Center

            AddHandler cbo1.SelectionChanged, AddressOf SeasonDownLoad_Change

            ' The placeholder takes index 0, so each season sits one index above its position in
            ' glSeasons.
            AddComboItem(cbo1, "Select Season for Download", "", False)

            For i As Integer = 0 To glSeasons.Count - 1
                AddComboItem(cbo1, Trim(glSeasons(i)), "", False)
            Next

            Grid.SetRow(cbo1, 2)
            mainGrid.Children.Add(cbo1)

            sp = New StackPanel

            sp.Orientation = Orientation.Horizontal
            Grid.SetRow(sp, 3)
            sp.HorizontalAlignment = HorizontalAlignment.Center

            SDButton = New Controls.Border
            SDButton = AddButton("Download", "1", -2, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 15)
            ' Hidden until a season is picked, since the download needs mYear.
            SDButton.Visibility = Visibility.Hidden
            sp.Children.Add(SDButton)
            mainGrid.Children.Add(sp)

            AddGridTB(mainGrid, "Ballpark Graphics Download", Brushes.Black, 5, 0, "CB", 12)
            AddGridTB(mainGrid, "This will download a file through your web browser containing all the available ballpark graphics." & vbCr & "This is a VERY LARGE file (250 MB)." & vbCr & "When downloaded, you will need to manually install by clicking the downloaded file ReplayBallParkPackV4.exe", Brushes.Black, 7, 0, "CI.", 11)

            sp = New StackPanel

            sp.Orientation = Orientation.Horizontal
            Grid.SetRow(sp, 6)
            sp.HorizontalAlignment = HorizontalAlignment.Center
            sp.Children.Add(AddButton("Download", "2", -3, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 15))

            mainGrid.Children.Add(sp)

            AddGridTB(mainGrid, "Slideshow Graphics / Intro Sounds Download", Brushes.Black, 9, 0, "CB", 12)
            AddGridTB(mainGrid, "This will download a file through your web browser containing graphics which can be used for the main screen slideshow. It also includes sound files for use on the main screen and also at the start of a game" & vbCr & "This is a LARGE file (71 MB)." & vbCr & "When downloaded, you will need to manually install by clicking the downloaded file ReplayBaseball_IntroSplash.exe", Brushes.Black, 11, 0, "CI.", 11)

            sp = New StackPanel

            sp.Orientation = Orientation.Horizontal
            Grid.SetRow(sp, 10)
            sp.HorizontalAlignment = HorizontalAlignment.Center
            sp.Children.Add(AddButton("Download", "2", -4, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 15))

            mainGrid.Children.Add(sp)

            AddGridTB(mainGrid, "These files have been collated and provided by users of the game. LansaDex does not hold any copyright on the images and the download method supplied is for your convenience and personal use only.", Brushes.DarkRed, 13, 0, "CI.", 11)
            sp = New StackPanel

            sp.Orientation = Orientation.Horizontal
            Grid.SetRow(sp, 15)
            sp.HorizontalAlignment = HorizontalAlignment.Center

            sp.Children.Add(AddButton("Close", "2", -1, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 15))
            mainGrid.Children.Add(sp)

        End With

        mFirst = False

        ' Clears any wait cursor left by a failed or finished download before the picker shows
        ' again.
        Mouse.OverrideCursor = Nothing

        ' On a reshow the window is already showing modally, so ShowDialog is not called a second
        ' time.
        If Not bReshow Then
            msg.ShowDialog()
        End If
    End Sub

    Public Sub OnBallparks_Click(sender As Object, e As RoutedEventArgs)
        'downloads a file from our website with all the baseprk graphics packaged as an EXE

        Try
            ' A bare address passed to Process.Start is opened by the shell, normally in the
            ' default browser, so the download happens outside this program. Any failure to launch
            ' is caught and nothing is reported.
            Process.Start("www.baseball-graphics.example/replay/Graphics/ReplayBallParkPackV4.exe")
        Catch ex As Exception

        End Try

    End Sub

    Public Sub OnSplash_Click(sender As Object, e As RoutedEventArgs)
        'downloads a file from our website with the slideshow graphics and intro sounds packaged as an EXE

        Try
            Process.Start("www.baseball-graphics.example/replay/Graphics/ReplayBaseball_IntroSplash.exe")
        Catch ex As Exception

        End Try

    End Sub

    Private Sub SeasonDownLoad_Change(sender As Object, e As SelectionChangedEventArgs)

        ' Marks the routed event handled so it does not bubble to parent elements.
        e.Handled = True

        If mFirst Then Exit Sub

        ' With the placeholder at 0, choosing index 3 sets mYear to glSeasons(2) and reveals the
        ' button. Going back to 0 clears mYear and hides it.
        If sender.selectedindex > 0 Then
            mYear = Trim(glSeasons(sender.selectedindex - 1))
            SDButton.Visibility = Visibility.Visible
        Else
            mYear = ""
            SDButton.Visibility = Visibility.Hidden
        End If

    End Sub

    ''' <summary>
    ''' Runs the automatic install in order: delete any old zip, download, confirm it opens as a
    ''' zip, check and extract it. It then either reports success and returns to the picker, or
    ''' switches to the manual download screen.
    ''' </summary>
    Public Sub SeasonGraphic_Download()

        Mouse.OverrideCursor = Cursors.Wait

        ' Forces TLS 1.2 process-wide before the WebClient connects.
        System.Net.ServicePointManager.Expect100Continue = True
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12

        Dim cWebLoc As String = "http://www.baseball-graphics.example/replay/Graphics/" & mYear & "_graphics.zip"

        Dim mainGrid As New Grid
        Dim newTB As New TextBlock

        mainGrid.Margin = New Thickness(GetThickness(4))

        ' Removes an earlier copy first, so a stale or partial archive from a prior attempt is not
        ' read.
        KillFile(glUserPath & "Downloads\" & mYear & "_Graphics.zip")
        With msg
            .bdr_message.Child = mainGrid
            .bdr_message.BorderThickness = New Thickness(5)
            .bdr_message.BorderBrush = New SolidColorBrush(glColours.Background)
            .bdr_message.CornerRadius = New CornerRadius(GetThickness(6))
            .bdr_message.Background = Brushes.White

            .Background = Brushes.Transparent

            SetGrid(mainGrid, 5)

            AddGridTB(mainGrid, "Checking for " & mYear & " download file", Brushes.Black, 0, 0, "C", 12)
            ' Refresh and DoEvents let the status lines paint before the blocking download below
            ' holds the UI thread.
            mainGrid.Refresh()
            DoEvents()
            AddGridTB(mainGrid, "Downloading " & mYear & " File", Brushes.Black, 1, 0, "C", 12)
            mainGrid.Refresh()
            DoEvents()

            Try

                Dim wcWebClient As New System.Net.WebClient

                ' Blocks until the file is saved. Any failure, network or disk, falls to the catch
                ' and the manual screen.
                wcWebClient.DownloadFile(cWebLoc, glUserPath & "Downloads\" & mYear & "_Graphics.zip")
            Catch ex As Exception

                Mouse.OverrideCursor = Nothing

                ShowAltGraphicsDowload(" must be manually downloaded")

                Exit Sub
            End Try

            ' A download that does not open as a zip, such as an error page saved under the zip
            ' name, is deleted by fFirstUnZipGraphics and reported as not available.
            If Not fFirstUnZipGraphics() Then


                Mouse.OverrideCursor = Nothing

                ShowAltGraphicsDowload(" is not available")

            Else

                AddGridTB(mainGrid, "Installing " & mYear & " File", Brushes.Black, 2, 0, "C", 12)
                ' Empty row-3 line reserved for extraction progress.
                AddGridTB(mainGrid, "", Brushes.Black, 3, 0, "C", 12)
                mainGrid.Refresh()

                ' The empty TextBlock just added is the last child, so it becomes the target for
                ' zip_InstallProgress. This must happen before fUnZipGraphics runs.
                mTB = mainGrid.Children(mainGrid.Children.Count - 1)
                DoEvents()

                If Not fUnZipGraphics() Then


                    Mouse.OverrideCursor = Nothing

                    ShowAltGraphicsDowload(" This season must be manually downloaded")

                Else


                    Mouse.OverrideCursor = Nothing

                    RooMessage("Success", mYear & " Graphics Installed")
                    ' Rebuilds the picker in the same open window, which resets the combo to the
                    ' placeholder and hides the season button again.
                    ShowMainImages(True)

                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Replaces the window contents with a screen offering the full season package through the
    ''' browser. sMessage is appended straight after mYear, and each caller here passes text that
    ''' starts with a space.
    ''' </summary>
    Public Sub ShowAltGraphicsDowload(sMessage As String)


        Mouse.OverrideCursor = Nothing

        Dim mainGrid As New Grid
        ' This local hides the module field, so the progress target is left unchanged here.
        Dim mTB As New TextBlock

        mainGrid.Margin = New Thickness(GetThickness(4))

        ' The automatic-install zip is deleted whenever this screen appears.
        KillFile(glUserPath & "Downloads\" & mYear & "_Graphics.zip")
        With msg
            .bdr_message.Child = mainGrid
            .bdr_message.BorderThickness = New Thickness(5)
            .bdr_message.BorderBrush = New SolidColorBrush(glColours.Background)
            .bdr_message.CornerRadius = New CornerRadius(GetThickness(6))
            .bdr_message.Background = Brushes.White

            .Background = Brushes.Transparent

            SetGrid(mainGrid, 6)

            AddGridTB(mainGrid, mYear & sMessage, Brushes.Black, 0, 0, "C", 12)

            AddGridTB(mainGrid, "This season's graphics must be manually downloaded", Brushes.Black, 1, 0, "C", 12)

            Dim sp As New StackPanel

            sp.Orientation = Orientation.Horizontal

            Grid.SetRow(sp, 3)
            sp.HorizontalAlignment = HorizontalAlignment.Center
            sp.Children.Add(AddButton("Download", "1", -5, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 15))
            mainGrid.Children.Add(sp)

            AddGridTB(mainGrid, "This will download a file through your web browser containing the season graphics." & vbCr & "When downloaded, you will need to manually install by clicking the downloaded file ReplayBaseball_Graphics_Pack_" & mYear & ".exe", Brushes.Black, 4, 0, "CI.", 11)

            sp = New StackPanel

            sp.Orientation = Orientation.Horizontal

            Grid.SetRow(sp, 5)
            sp.HorizontalAlignment = HorizontalAlignment.Center
            sp.Children.Add(AddButton("Close", "2", -6, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 15))
            mainGrid.Children.Add(sp)

        End With

    End Sub

    ''' <summary>
    ''' Opens the per-season package named after mYear in the browser, then returns the window to
    ''' the picker whether or not the launch worked.
    ''' </summary>
    Public Sub DownloadAlt_Click()
        'downloads a file from our website with all the season graphics packaged as an EXE

        Try
            Process.Start("www.baseball-graphics.example/replay/Graphics/ReplayBaseball_Graphics_Pack_" & mYear & ".exe")
        Catch ex As Exception

        End Try

        ShowMainImages(True)

    End Sub

    Public Sub CloseAlt_Click()
        ShowMainImages(True)

    End Sub

    ''' <summary>
    ''' Opens and immediately closes the archive only to prove it parses. A read error deletes the
    ''' file and returns False.
    ''' </summary>
    Public Function fFirstUnZipGraphics() As Boolean

        Try
            Using zip = Ionic.Zip.ZipFile.Read(glUserPath & "\downloads\" & mYear & "_graphics.zip")

            End Using
            Return True
        Catch
            KillFile(glUserPath & "\downloads\" & mYear & "_graphics.zip")

            Return False
        End Try


    End Function
    ''' <summary>
    ''' Extracts into the Pictures folder after checking every entry path, returning True only after
    ''' one complete extraction.
    ''' </summary>
    Public Function fUnZipGraphics() As Boolean

        Dim bOK As Boolean
        Dim k As Integer

        CreateDir(glUserPath & "\Pictures_Test\")

        Try
            Using zip = Ionic.Zip.ZipFile.Read(glUserPath & "\downloads\" & mYear & "_graphics.zip")
                ' A failed path check is thrown, so the outer catch deletes the archive and
                ' returns False without extracting anything.
                If Not fEntriesInFolder(zip, glUserPath & "\Pictures\") Then
                    Throw New System.IO.InvalidDataException("Archive entry path is outside the extraction folder")
                End If
                bOK = True
                k = 0
                AddHandler zip.ExtractProgress, AddressOf zip_InstallProgress
                ' Each pass reruns ExtractAll, and DoNotOverwrite keeps files already on disk,
                ' including ones written by an earlier failed pass. k counts failures, so the loop
                ' stops at the first success or the tenth failure.
                Do
                    bOK = True
                    Try
                        zip.ExtractAll(glUserPath & "\Pictures\", Ionic.Zip.ExtractExistingFileAction.DoNotOverwrite)
                    Catch ex As Exception
                        bOK = False
                        k = k + 1

                    End Try

                Loop Until k = 10 Or bOK
                Return bOK
            End Using
        Catch
            KillFile(glUserPath & "\downloads\" & mYear & "_graphics.zip")
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Returns False as soon as any entry, once resolved to a full path, would land outside
    ''' sFolder.
    ''' </summary>
    Private Function fEntriesInFolder(zip As Ionic.Zip.ZipFile, sFolder As String) As Boolean
        Dim sBase As String = System.IO.Path.GetFullPath(sFolder)
        ' The trailing separator stops a sibling such as Pictures2 from passing the prefix test
        ' against Pictures.
        If Not sBase.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
            sBase &= System.IO.Path.DirectorySeparatorChar
        End If
        For Each entry As Ionic.Zip.ZipEntry In zip
            ' GetFullPath collapses .. segments, so an entry named ..\x.jpg resolves into the
            ' parent folder and fails the comparison below. An absolute entry name replaces the
            ' base in Combine and fails the same way.
            Dim sTarget As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(sBase, entry.FileName))
            ' Windows paths are case-insensitive, hence the ordinal ignore-case comparison.
            If Not sTarget.StartsWith(sBase, StringComparison.OrdinalIgnoreCase) Then
                Return False
            End If
        Next
        Return True
    End Function

    Private Sub zip_InstallProgress(ByVal sender As Object, ByVal e As Ionic.Zip.ExtractProgressEventArgs)

        Select Case e.EventType
            Case Ionic.Zip.ZipProgressEventType.Extracting_AfterExtractEntry
                ' Updates after the first entry and whenever the next count is a multiple of 100,
                ' so at 99 extracted it shows "100 of N". This keeps repaints through DoEvents
                ' infrequent on large archives.
                If (e.EntriesExtracted + 1) Mod 100 = 0 Or e.EntriesExtracted = 1 Then
                    mTB.Text = String.Format("{0} of {1} files...", e.EntriesExtracted + 1, e.EntriesTotal) & vbCr
                    DoEvents()
                End If
        End Select


    End Sub

    ''' <summary>
    ''' Closing msg ends the modal ShowDialog started in ShowMainImages.
    ''' </summary>
    Public Sub SeasonGraphic_Close()
        msg.Close()
    End Sub

    ''' <summary>
    ''' Checks a file with a HEAD request, so no body is transferred. Addresses with other schemes
    ''' throw instead of returning False, so callers must handle that exception.
    ''' </summary>
    Public Function fDoesInternetFileExist1(location As Uri) As Boolean
        ' Only accept requests to resources addreed with scheme http and https
        If Not String.Equals(location.Scheme, Uri.UriSchemeHttp, StringComparison.InvariantCultureIgnoreCase) _
                    And Not String.Equals(location.Scheme, Uri.UriSchemeHttps, StringComparison.InvariantCultureIgnoreCase) Then
            Throw New NotSupportedException("URI scheme is not supported")
        End If

        ' Every HttpRequest requires a WebRequest object, it is the factory
        ' method for creating HttpRequest, it is static
        Dim request = WebRequest.Create(location)

        ' Set the HttpRequest to HEAD
        request.Method = WebRequestMethods.Http.Head

        ' Server response timeout to make your system more responsive, connection timout setted to 20 seconds

        request.Timeout = 20000

        ' A try-catch block for reading the web page, using statement with IDisposable response disposes the response and stream object automatically
        Try
            ' GetResponse throws a WebException for error statuses such as 404 and for timeouts,
            ' and the catch turns these into False. Only non-error statuses reach the Select
            ' below.
            Using response = request.GetResponse()
                ' Only a 200 OK response counts as found
                Select Case DirectCast(response, HttpWebResponse).StatusCode
                    Case HttpStatusCode.OK
                        ' The web page must respond with the same url (in case of redirect)
                        If response.ResponseUri <> location Then
                            response.Close()
                            Return False
                        End If
                        response.Close()
                        Return True
                    Case HttpStatusCode.MultipleChoices
                        response.Close()
                        Return False
                End Select
                response.Close()
                Return False
            End Using
            ' Catch console may be useful for server timeout exceptions or protocol errors
        Catch ex As WebException
            ' Exceptions other than WebException are not caught and reach the caller.
            Return False
        End Try

    End Function

    ' This function closes the response once the file is found
    Public Function fDoesInternetFileExist(location As Uri) As Boolean
        ' Unlike the HEAD check, this uses the default GET method and counts any response that
        ' does not throw as found, whatever its final address.
        Dim request = WebRequest.Create(location)
        Try
            Dim response = request.GetResponse()
            response.Close()

            Return True

        Catch ex As WebException
            Dim webResponse = ex.Response

            Return False

        End Try
    End Function

End Module
