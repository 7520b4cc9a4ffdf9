' Plays one random commercial clip from the user's sounds\commercials folder through BASS, unless
' commercials are off or the game is auto-continuing. One draw over the combined mp3 and wav count
' picks the file type, and a second draw picks a file position within that type. The previous
' commercial stream is freed before the new one is stored.
Option Explicit On

Imports Un4seen.Bass.Misc
Imports Un4seen.Bass

Module Sounds_Commercials
    Public Sub PlayCommercial()
        If Not glUserOptions.Commercials Then Exit Sub
        If glGame(glData.RTSGame).AutoContinue Then Exit Sub

        Dim comPath As String = glUserPath & "sounds\commercials"
        Dim comDir As New System.IO.DirectoryInfo(comPath)
        Dim zADS As String = ""

        If comDir.Exists Then
            Dim zRand As Integer, sAmp As Integer, sWAV As Integer
            Dim sString As String = ""
            sAmp = comDir.GetFiles("*.mp3").Length
            sWAV = comDir.GetFiles("*.wav").Length
            zRand = 0
            sString = "*.mp3"
            If sAmp + sWAV > 0 Then
                zRand = CInt(fRand(CUInt(sAmp + sWAV)))

                ' A draw above the mp3 count switches to the wav list.
                If zRand > sAmp Then 'wav
                    sString = "*.wav"
                    zRand = CInt(fRand(CUInt(sWAV)))
                Else
                    zRand = CInt(fRand(CUInt(sAmp)))
                End If
            End If

            Dim x As Integer = 0
            ' Positions count from 1, so a draw of 0, or an empty folder, leaves zADS empty and
            ' nothing plays.
            For Each fi As System.IO.FileInfo In comDir.GetFiles(sString)
                x += 1
                If x = zRand Then
                    zADS = fi.FullName
                    Exit For
                End If
            Next
        End If

        If zADS <> "" Then
            If glSound.CommercialChannel <> 0 Then
                Bass.BASS_StreamFree(CInt(glSound.CommercialChannel))
            End If
            Dim stream As Integer = Bass.BASS_StreamCreateFile(zADS, 0, 0, BASSFlag.BASS_DEFAULT)
            glSound.CommercialChannel = stream
            Bass.BASS_ChannelSetAttribute(CInt(glSound.CommercialChannel), BASSAttribute.BASS_ATTRIB_VOL, fGetVolume())

            ' play the channel (music/sound)
            If stream <> 0 Then
                Bass.BASS_ChannelPlay(stream, False) ' play it!
            Else
                ' A zero handle means BASS could not open the file, so the error code is printed
                ' instead of playing.
                Debug.Print("Error = {0}", Bass.BASS_ErrorGetCode())
                Bass.BASS_StreamFree(stream)
            End If

        End If

    End Sub

End Module
