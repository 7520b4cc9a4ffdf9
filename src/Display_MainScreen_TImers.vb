' Drives the main screen's background media: a looping random intro sound played through the BASS
' audio library and a random splash-picture slideshow. Each Start routine checks that its folder
' exists, its user option is on and the folder has files. It then plays or shows one item and
' starts a timer whose tick picks the next random item. Stream handles live in glSound; an intro
' handle is freed before its field is given a new stream.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Module Display_MainScreen_TImers
    Public Sub StartMainSound()

        Dim dirinfo As IO.DirectoryInfo = New IO.DirectoryInfo(glUserPath & "sounds\intros")

		If dirinfo.Exists = True And glUserOptions.MainSound = True Then
			Dim lCount As Integer = dirinfo.GetFiles.Length
			If lCount > 0 Then
				PlayIntroSound()
				gltmr_MainSound.Start()
			End If
		End If

    End Sub
    Public Sub StopMainSound()

		' A zero handle means no stream is held, so nothing is stopped or freed; the timer is
		' stopped either way, so the tick cannot start another intro.
		If Not glSound.MainSoundChannel = 0 Then
			If Un4seen.Bass.Bass.BASS_ChannelIsActive(CInt(glSound.MainSoundChannel)) Then
				Un4seen.Bass.Bass.BASS_ChannelStop(CInt(glSound.MainSoundChannel))
			End If
			Un4seen.Bass.Bass.BASS_StreamFree(CInt(glSound.MainSoundChannel))
		End If

		gltmr_MainSound.Stop()

    End Sub
    Public Sub PlayIntroSound()

        Dim dirinfo As IO.DirectoryInfo = New IO.DirectoryInfo(glUserPath & "sounds\intros")
        Dim fnum As Integer = dirinfo.GetFiles.Length
        ' pnum counts down over the listing to pick the file at zero-based position pnum, e.g.
        ' pnum 2 selects the third file GetFiles returns; if pnum falls outside the listing, fFile
        ' stays empty.
        Dim pnum As Integer = fRand(fnum) - 1
        Dim fFile As String = ""
        For Each foundFile As IO.FileInfo In dirinfo.GetFiles
            If pnum = 0 Then
                fFile = foundFile.FullName
                Exit For
            Else
                pnum -= 1
            End If
        Next
        If Not glSound.MainSoundChannel = 0 Then
            Un4seen.Bass.Bass.BASS_StreamFree(CInt(glSound.MainSoundChannel))
        End If
        ' BASS returns 0 when the stream cannot be created; the handle is stored either way, and
        ' on 0 the error code is logged instead of playing.
        Dim s As Integer = Un4seen.Bass.Bass.BASS_StreamCreateFile(fFile, 0, 0, Un4seen.Bass.BASSFlag.BASS_DEFAULT)
        glSound.MainSoundChannel = s
        Un4seen.Bass.Bass.BASS_ChannelSetAttribute(CInt(glSound.MainSoundChannel), Un4seen.Bass.BASSAttribute.BASS_ATTRIB_VOL, fGetVolume)
        If s <> 0 Then
            Un4seen.Bass.Bass.BASS_ChannelPlay(s, False)
        Else
            Debug.Print("Error = {0}", Un4seen.Bass.Bass.BASS_ErrorGetCode())
            Un4seen.Bass.Bass.BASS_StreamFree(s)
        End If
    End Sub
    ''' <summary>
    ''' Same random pick as PlayIntroSound, but from the game_intro folder and on its own channel;
    ''' no timer follows it, so it plays once.
    ''' </summary>
    Public Sub PlayGameIntroSound()

        Dim dirinfo As IO.DirectoryInfo = New IO.DirectoryInfo(glUserPath & "sounds\game_intro")
        Dim fnum As Integer = dirinfo.GetFiles.Length
        Dim pnum As Integer = fRand(fnum) - 1
        Dim fFile As String = ""
        For Each foundFile As IO.FileInfo In dirinfo.GetFiles
            If pnum = 0 Then
                fFile = foundFile.FullName
                Exit For
            Else
                pnum -= 1
            End If
        Next
        If Not glSound.GameIntroSoundChannel = 0 Then
            Un4seen.Bass.Bass.BASS_StreamFree(CInt(glSound.GameIntroSoundChannel))
        End If
        Dim s As Integer = Un4seen.Bass.Bass.BASS_StreamCreateFile(fFile, 0, 0, Un4seen.Bass.BASSFlag.BASS_DEFAULT)
        glSound.GameIntroSoundChannel = s
        Un4seen.Bass.Bass.BASS_ChannelSetAttribute(CInt(glSound.GameIntroSoundChannel), Un4seen.Bass.BASSAttribute.BASS_ATTRIB_VOL, fGetVolume)
        If s <> 0 Then
            Un4seen.Bass.Bass.BASS_ChannelPlay(s, False)
        Else
            Debug.Print("Error = {0}", Un4seen.Bass.Bass.BASS_ErrorGetCode())
            Un4seen.Bass.Bass.BASS_StreamFree(s)
        End If
    End Sub

    Public Sub StartSlideShow()
        Const sFolderName As String = "pictures\splash"
        Dim dirinfo As IO.DirectoryInfo = New IO.DirectoryInfo(glUserPath & sFolderName)
		' Skipped while connected; StopSlideShow returns early in the same state unless a
		' slideshow is still running, so the two stay paired.
		If glInternet.Connected = True Then Exit Sub
		If dirinfo.Exists = True And glUserOptions.SlideShow = True Then
			Dim lCount As Integer = dirinfo.GetFiles.Length
			If lCount > 0 Then
				ShowSplash()
				gltmr_SlideShow.Start()
			End If
		End If

    End Sub
    Public Sub StopSlideShow()

		If glInternet.Connected = True And Not gltmr_SlideShow.IsEnabled Then Exit Sub

		gltmr_SlideShow.Stop()
		' Offline this always runs, so the replay picture is restored whenever the slideshow is
		' stopped.
		SetReplayPicture()

	End Sub

	Public Sub ShowSplash()

		Dim fFolder As String = glUserPath & "pictures\splash"
		Dim dirinfo As IO.DirectoryInfo = New IO.DirectoryInfo(fFolder)
		Dim fnum As Integer = dirinfo.GetFiles.Length
		Dim pnum As Integer = fRand(fnum) - 1
		Dim fFile As String = ""
		For Each foundFile As IO.FileInfo In dirinfo.GetFiles
			If pnum = 0 Then
				fFile = foundFile.FullName
				Exit For
			Else
				pnum -= 1
			End If
		Next

		' The border is made transparent and stretched before the picture loads; if loading fails
		' the method exits and the previous child stays in place.
		With glSeasonW.bdr_mainscreen
			.BorderBrush = Brushes.Transparent
			.Background = New SolidColorBrush(Colors.Transparent)
			.BorderThickness = New Thickness(0)
			.VerticalAlignment = Windows.VerticalAlignment.Stretch

			Dim oPic As New Image
			Try
				oPic.Source = New BitmapImage(New Uri(fFile))
			Catch ex As Exception
				Debug.Print("Splash load failed: {0}", ex.Message)
				Exit Sub
			End Try
			oPic.Margin = New Thickness(3)

			.Child = oPic
		End With

    End Sub
    Public Sub SlideShow_Tick(sender As Object, e As System.EventArgs)

        ' Each tick shows a fresh random picture, which may repeat the current one.
        ShowSplash()

	End Sub

	Public Sub MainSound_Tick(sender As Object, e As EventArgs)

		' Polls the intro stream; once it has stopped, its handle is freed and zeroed and another
		' random intro starts, giving continuous playback until StopMainSound stops the timer.
		If Un4seen.Bass.Bass.BASS_ChannelIsActive(CInt(glSound.MainSoundChannel)) = Un4seen.Bass.BASSActive.BASS_ACTIVE_STOPPED Then
			Un4seen.Bass.Bass.BASS_StreamFree(CInt(glSound.MainSoundChannel))
			glSound.MainSoundChannel = 0
			PlayIntroSound()
		End If

	End Sub

End Module
