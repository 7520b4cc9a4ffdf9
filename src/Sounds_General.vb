' Plays and releases game sound effects through the BASS audio library, keeping each stream handle
' in a field of the shared glSound object so that the next call can free the old stream before
' creating a new one. Each PlayMP3 routine builds a path under the sounds folder of glUserPath,
' creates a stream, applies the volume from fGetVolume and starts it, and does nothing for
' automatic games. The sound timer handler reads glSound.SoundSequence three characters at a time.
' It waits for the crowd or chartbook stream to stop before it passes the next code to
' PlayChartBookSound. CloseSounds frees the tracked streams, replaces glSound and stops both
' timers.
Imports Un4seen.Bass

Module Sounds_General
#Region "Play Sound Functions"
    ''' <summary>
    ''' Builds a dice clip name from how many of the four dice slots hold a nonzero ID, plus a
    ''' random variant from fRand(12). For example, three dice with DiceSound 2 give
    ''' "Dice\felt\3d6felt-" followed by that number.
    ''' </summary>
    Public Sub Sounds_Dice()
        Dim sFile As String
        Dim i As Integer, iDice As Integer
        ' Exits when table-top sound is off or the current game plays itself automatically.
        If Not glUserOptions.TableTopSound Or glGame(glData.RTSGame).Auto Then Exit Sub

        For i = 1 To 4
            If glGame(glData.RTSGame).Dice.ID(i) <> 0 Then
                iDice += 1
            End If
        Next

        ' Wood is the default for any DiceSound value other than 2 or 3; the Select below
        ' overwrites it only for felt or box.
        sFile = "Dice\wood\" & Format(iDice) & "d6wood-" & fRand(12)
        Select Case glUserOptions.DiceSound
            Case 2
                sFile = "Dice\felt\" & Format(iDice) & "d6felt-" & fRand(12)
            Case 3
                sFile = "Dice\box\" & Format(iDice) & "d6box-" & fRand(12)
        End Select

        PlayMP3_Dice(sFile)
    End Sub
    ''' <summary>
    ''' Stops the main sound and any existing background stream first, so only one crowd loop exists
    ''' at a time.
    ''' </summary>
    Public Sub SetStadiumSounds()
        If glUserOptions.MainSound Then StopMainSound()
        StopBackground()
        If Not glUserOptions.InGameSound Or Not glUserOptions.BackGroundSound Or glGame(glData.RTSGame).Auto Then
            ' A zero handle makes PauseBackground, ResumeBackground and StopBackground return at
            ' once.
            glSound.BackgroundChannel = 0
        Else
            ' BASS_SAMPLE_LOOP makes the crowd loop repeat until StopBackground frees it.
            Dim channel As Integer = Bass.BASS_StreamCreateFile(glUserPath & "sounds\crowd_loop_new.mp3", 0, 0, BASSFlag.BASS_SAMPLE_LOOP)
            glSound.BackgroundChannel = channel
            Bass.BASS_ChannelSetAttribute(glSound.BackgroundChannel, BASSAttribute.BASS_ATTRIB_VOL, fGetVolume)

            ' BASS returns zero when the stream could not be created, so the error code is printed
            ' instead of playing.
            If channel <> 0 Then
                Bass.BASS_ChannelPlay(channel, False)
            Else
                Debug.Print("Error = {0}", Bass.BASS_ErrorGetCode())
                Bass.BASS_StreamFree(channel)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Pauses only a playing stream, so a second call has no further effect.
    ''' </summary>
    Public Sub PauseBackground()
        If glSound.BackgroundChannel = 0 Then Exit Sub

        If Bass.BASS_ChannelIsActive(glSound.BackgroundChannel) = BASSActive.BASS_ACTIVE_PLAYING Then
            Bass.BASS_ChannelPause(glSound.BackgroundChannel)
        End If
    End Sub
    Public Sub StopBackground()
        If glSound.BackgroundChannel = 0 Then Exit Sub

        ' The handle is stopped, freed and then reset to 0 so that later pause, resume or stop
        ' calls exit early instead of using a freed handle.
        Bass.BASS_ChannelStop(glSound.BackgroundChannel)
        Bass.BASS_StreamFree(glSound.BackgroundChannel)
        glSound.BackgroundChannel = 0
    End Sub
    Public Sub ResumeBackground()
        If glSound.BackgroundChannel = 0 Then Exit Sub

        ' Resumes only a paused stream. Playing from the current position (restart False)
        ' continues where the pause left off.
        If Bass.BASS_ChannelIsActive(glSound.BackgroundChannel) = BASSActive.BASS_ACTIVE_PAUSED Then
            Bass.BASS_ChannelPlay(glSound.BackgroundChannel, False)
        End If

    End Sub
    ''' <summary>
    ''' Goes through eight handles of glSound in turn and skips the zero ones. The handles are not
    ''' reset one by one, because the whole object is replaced afterwards.
    ''' </summary>
    Public Sub CloseSounds()
        Dim i As Integer
        Dim Channel As Long

        With glSound
            For i = 1 To 8
                Select Case i
                    Case 1 : Channel = .Chart_Crowd
                    Case 2 : Channel = .Chart_Run
                    Case 3 : Channel = .DiceChannel
                    Case 4 : Channel = .RadioChannel
                    Case 5 : Channel = .BackgroundChannel
                    Case 6 : Channel = .CommercialChannel
                    Case 7 : Channel = .Run
                    Case 8 : Channel = .Inn
                End Select
                If Channel <> 0 Then
                    ' BASS_ChannelIsActive returns a state enum, and any nonzero state (playing,
                    ' paused or stalled) counts as true here and leads to a stop.
                    If Bass.BASS_ChannelIsActive(Channel) Then
                        Bass.BASS_ChannelStop(Channel)
                    End If
                    Bass.BASS_StreamFree(Channel)
                End If
            Next
        End With
        ' A fresh object replaces the old one, so glSound no longer holds any handle freed in the
        ' loop above.
        glSound = New c_Sound()

        gltmr_Radio.Stop()
        gltmr_Sound.Stop()
    End Sub
    Public Sub ClosePreGameSound()
        If Bass.BASS_ChannelIsActive(glSound.GameIntroSoundChannel) Then Bass.BASS_ChannelStop(glSound.GameIntroSoundChannel)
        Bass.BASS_StreamFree(glSound.GameIntroSoundChannel)
    End Sub
    Public Sub CloseCommercial()
        If glSound.CommercialChannel <> 0 Then
            If Bass.BASS_ChannelIsActive(glSound.CommercialChannel) Then
                Bass.BASS_ChannelStop(glSound.CommercialChannel)
            End If
            Bass.BASS_StreamFree(glSound.CommercialChannel)
        End If
    End Sub
    ''' <summary>
    ''' Freeing the previous crowd stream first means a new clip replaces the old one instead of
    ''' overlapping it. Unlike Run and Inn, this ignores the InGameSound option.
    ''' </summary>
    Public Sub PlayMP3_Crowd(ByVal sFile As String)
        If glGame(glData.RTSGame).Auto Then Exit Sub
        If glSound.Chart_Crowd <> 0 Then
            Bass.BASS_StreamFree(glSound.Chart_Crowd)
        End If

        Dim channel As Integer
        channel = Bass.BASS_StreamCreateFile(glUserPath & "sounds\" & sFile & ".mp3", 0, 0, BASSFlag.BASS_DEFAULT)
        glSound.Chart_Crowd = channel
        ' The volume is applied before the handle is checked; a zero handle falls through to the
        ' error branch below.
        Bass.BASS_ChannelSetAttribute(glSound.Chart_Crowd, BASSAttribute.BASS_ATTRIB_VOL, fGetVolume)

        If channel <> 0 Then
            Bass.BASS_ChannelPlay(channel, False)
        Else
            Debug.Print("Error = {0}", Bass.BASS_ErrorGetCode())
            Bass.BASS_StreamFree(channel)
        End If
    End Sub
    Public Sub PlayMP3_Run(ByVal sFile As String)
        ' Run and Inn sounds are also skipped while the game's Input flag is set.
        If Not glUserOptions.InGameSound Or glGame(glData.RTSGame).Auto Then Exit Sub
        If glGame(glData.RTSGame).Input Then Exit Sub
        If glSound.Run <> 0 Then
            Bass.BASS_StreamFree(glSound.Run)
        End If

        Dim channel As Integer
        channel = Bass.BASS_StreamCreateFile(glUserPath & "sounds\" & sFile & ".mp3", 0, 0, BASSFlag.BASS_DEFAULT)
        glSound.Run = channel
        Bass.BASS_ChannelSetAttribute(glSound.Run, BASSAttribute.BASS_ATTRIB_VOL, fGetVolume)

        If channel <> 0 Then
            Bass.BASS_ChannelPlay(channel, False)
        Else
            Debug.Print("Error = {0}", Bass.BASS_ErrorGetCode())
            Bass.BASS_StreamFree(channel)
        End If
    End Sub
    Public Sub PlayMP3_Inn(ByVal sFile As String)
        If Not glUserOptions.InGameSound Or glGame(glData.RTSGame).Auto Then Exit Sub
        If glGame(glData.RTSGame).Input Then Exit Sub
        If glSound.Inn <> 0 Then
            Bass.BASS_StreamFree(glSound.Inn)
        End If

        Dim channel As Integer
        channel = Bass.BASS_StreamCreateFile(glUserPath & "sounds\" & sFile & ".mp3", 0, 0, BASSFlag.BASS_DEFAULT)
        glSound.Inn = channel
        Bass.BASS_ChannelSetAttribute(glSound.Inn, BASSAttribute.BASS_ATTRIB_VOL, fGetVolume)

        If channel <> 0 Then
            Bass.BASS_ChannelPlay(channel, False)
        Else
            Debug.Print("Error = {0}", Bass.BASS_ErrorGetCode())
            Bass.BASS_StreamFree(channel)
        End If
    End Sub
    Public Sub PlayMP3_Dice(ByVal sFile As String)
        If glGame(glData.RTSGame).Auto Then Exit Sub
        If glSound.DiceChannel <> 0 Then
            Bass.BASS_StreamFree(glSound.DiceChannel)
        End If

        Dim channel As Integer
        channel = Bass.BASS_StreamCreateFile(glUserPath & "sounds\" & sFile & ".mp3", 0, 0, BASSFlag.BASS_DEFAULT)
        glSound.DiceChannel = channel
        Bass.BASS_ChannelSetAttribute(glSound.DiceChannel, BASSAttribute.BASS_ATTRIB_VOL, fGetVolume)

        If channel <> 0 Then
            Bass.BASS_ChannelPlay(channel, False)
        Else
            Debug.Print("Error = {0}", Bass.BASS_ErrorGetCode())
            Bass.BASS_StreamFree(channel)
        End If
    End Sub
    ''' <summary>
    ''' Halves the user volume when Radio_Booth is on; for example, Volume 0.8 gives 0.4 for every
    ''' stream created here.
    ''' </summary>
    Public Function fGetVolume() As Single
        Dim Volume As Single = glUserOptions.Volume
        If glUserOptions.Radio_Booth Then Volume /= 2
        Return Volume
    End Function
    ''' <summary>
    ''' Plays into Chart_Run, the stream that the timer handler polls for every sequence code
    ''' outside the crowd list.
    ''' </summary>
    Public Sub PlayMP3_Chartbook(ByVal sFile As String)
        If glGame(glData.RTSGame).Auto Then Exit Sub
        If glSound.Chart_Run <> 0 Then
            Bass.BASS_StreamFree(glSound.Chart_Run)
        End If

        Dim channel As Integer
        channel = Bass.BASS_StreamCreateFile(glUserPath & "sounds\" & sFile & ".mp3", 0, 0, BASSFlag.BASS_DEFAULT)
        glSound.Chart_Run = channel
        Bass.BASS_ChannelSetAttribute(glSound.Chart_Run, BASSAttribute.BASS_ATTRIB_VOL, fGetVolume)
        If channel <> 0 Then
            Bass.BASS_ChannelPlay(channel, False)
        Else
            Debug.Print("Error = {0}", Bass.BASS_ErrorGetCode())
            Bass.BASS_StreamFree(channel)
        End If
    End Sub
    ''' <summary>
    ''' The timer handler processes one sequence code per tick at most. If the stream it waits on is
    ''' still playing, nothing changes and the next tick checks again. For example, with "005012"
    ''' and no crowd stream, a tick strips the sequence to "012" and plays 5. Later ticks wait for
    ''' Chart_Run to stop before playing 12.
    ''' </summary>
    Public Sub dispatcherSound_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim C As Integer

        With glSound
            ' When the sequence is empty, finished streams are freed and cleared, and the timer
            ' stops until new codes are queued.
            If .SoundSequence = "" Then
                If .Chart_Run <> 0 Then
                    If Bass.BASS_ChannelIsActive(.Chart_Run) = BASSActive.BASS_ACTIVE_STOPPED Then
                        Bass.BASS_StreamFree(.Chart_Run)
                        .Chart_Run = 0
                    End If
                End If
                If .Chart_Crowd <> 0 Then
                    If Bass.BASS_ChannelIsActive(.Chart_Crowd) = BASSActive.BASS_ACTIVE_STOPPED Then
                        Bass.BASS_StreamFree(.Chart_Crowd)
                        .Chart_Crowd = 0
                    End If
                End If
                gltmr_Sound.Stop()
                Exit Sub
            End If

            ' Val reads the leading three characters as a number, so "012" becomes 12.
            C = Val(Microsoft.VisualBasic.Left$(.SoundSequence, 3))
            Select Case C
                ' These codes wait on the crowd stream. All other codes wait on the chartbook
                ' stream.
                Case 5, 8, 9, 10, 11, 19, 21, 23, 26, 29
                    If .Chart_Crowd <> 0 Then
                        If Bass.BASS_ChannelIsActive(.Chart_Crowd) = BASSActive.BASS_ACTIVE_STOPPED Then
                            Bass.BASS_StreamFree(.Chart_Crowd)
                            .Chart_Crowd = 0
                            .SoundSequence = Microsoft.VisualBasic.Right$(.SoundSequence, Len(.SoundSequence) - 3)

                            ' Codes of 100 or more are removed from the sequence without playing
                            ' anything.
                            If C > 99 Then
                            Else
                                PlayChartBookSound(C)
                            End If
                        End If
                    Else
                        .SoundSequence = Microsoft.VisualBasic.Right$(.SoundSequence, Len(.SoundSequence) - 3)

                        If C > 99 Then
                        Else
                            PlayChartBookSound(C)
                        End If
                    End If

                Case Else
                    If .Chart_Run <> 0 Then
                        If Bass.BASS_ChannelIsActive(.Chart_Run) = BASSActive.BASS_ACTIVE_STOPPED Then
                            Bass.BASS_StreamFree(.Chart_Run)
                            .Chart_Run = 0
                            .SoundSequence = Microsoft.VisualBasic.Right$(.SoundSequence, Len(.SoundSequence) - 3)

                            If C > 99 Then
                            Else
                                PlayChartBookSound(C)
                            End If
                            ' In this branch the timer stops as soon as the last code has started.
                            ' In the crowd branch the empty-sequence check on the next tick stops
                            ' it instead.
                            If .SoundSequence = "" Then
                                gltmr_Sound.Stop()
                            End If
                        End If
                    Else
                        .SoundSequence = Microsoft.VisualBasic.Right$(.SoundSequence, Len(.SoundSequence) - 3)

                        If C > 99 Then
                        Else
                            PlayChartBookSound(C)
                        End If
                    End If

            End Select
        End With
    End Sub
#End Region
End Module
