' Stand-in for Bass.Net (Un4seen.Bass), the BASS audio library: sound output is a device, so this
' plays nothing. It keeps the state the program reads back: a stream handle for a file that exists
' (0 and an error code for one that does not), playing / paused / stopped, and freed. As nothing
' plays, a stream made without BASS_SAMPLE_LOOP has ended as soon as it is played; a looped one
' plays until it is stopped.
Namespace Un4seen.Bass
    Public Enum BASSFlag
        BASS_DEFAULT = 0
        BASS_SAMPLE_LOOP = 4
        BASS_STREAM_AUTOFREE = &H40000
    End Enum

    Public Enum BASSAttribute
        BASS_ATTRIB_VOL = 2
    End Enum

    Public Enum BASSActive
        BASS_ACTIVE_STOPPED = 0
        BASS_ACTIVE_PLAYING = 1
        BASS_ACTIVE_PAUSED = 3
    End Enum

    Public Enum BASSInit
        BASS_DEVICE_DEFAULT = 0
    End Enum

    Public Enum BASSError
        BASS_OK = 0
        BASS_ERROR_FILEOPEN = 2
        BASS_ERROR_HANDLE = 5
        BASS_ERROR_INIT = 8
        BASS_ERROR_ALREADY = 14
        BASS_ERROR_ILLPARAM = 20
    End Enum

    Public NotInheritable Class BassNet
        Public Shared OmitCheckVersion As Boolean
        Public Shared Sub Registration(eMail As String, registrationKey As String)
        End Sub
    End Class

    Public NotInheritable Class Bass
        Private Shared ReadOnly Streams As New Dictionary(Of Integer, BASSActive)
        Private Shared ReadOnly Looped As New HashSet(Of Integer)
        Private Shared NextHandle As Integer = 1
        Private Shared Initialised As Boolean
        Private Shared LastError As BASSError = BASSError.BASS_OK

        Private Shared Function Fail(code As BASSError) As Boolean
            LastError = code
            Return False
        End Function

        Private Shared Function Known(handle As Integer) As Boolean
            If Streams.ContainsKey(handle) Then LastError = BASSError.BASS_OK : Return True
            Return Fail(BASSError.BASS_ERROR_HANDLE)
        End Function

        ''' <summary>Loads the native library from a folder; there is none to load here.</summary>
        Public Shared Function LoadMe(path As String) As Boolean
            ' In this stub LoadMe loads nothing and always returns True, whereas Bass.Net loads
            ' the native library from the given folder.
            Return True
        End Function

        Public Shared Function BASS_Init(device As Integer, freq As Integer, flags As BASSInit, win As IntPtr) As Boolean
            If Initialised Then Return Fail(BASSError.BASS_ERROR_ALREADY)
            Initialised = True
            LastError = BASSError.BASS_OK
            Return True
        End Function

        Public Shared Function BASS_Free() As Boolean
            If Not Initialised Then Return Fail(BASSError.BASS_ERROR_INIT)
            Streams.Clear()
            Looped.Clear()
            Initialised = False
            LastError = BASSError.BASS_OK
            Return True
        End Function

        ''' <summary>
        ''' Only the file's existence is checked: offset, length and the audio format are ignored.
        ''' BASS_STREAM_AUTOFREE never frees the stream, unlike in BASS.
        ''' </summary>
        Public Shared Function BASS_StreamCreateFile(file As String, offset As Long, length As Long, flags As BASSFlag) As Integer
            If Not Initialised Then Fail(BASSError.BASS_ERROR_INIT) : Return 0
            If String.IsNullOrEmpty(file) OrElse Not IO.File.Exists(file) Then Fail(BASSError.BASS_ERROR_FILEOPEN) : Return 0
            Dim handle As Integer = NextHandle
            NextHandle += 1
            Streams(handle) = BASSActive.BASS_ACTIVE_STOPPED
            If flags.HasFlag(BASSFlag.BASS_SAMPLE_LOOP) Then Looped.Add(handle)
            LastError = BASSError.BASS_OK
            Return handle
        End Function

        Public Shared Function BASS_StreamFree(handle As Integer) As Boolean
            If Not Known(handle) Then Return False
            Streams.Remove(handle)
            Looped.Remove(handle)
            Return True
        End Function

        Public Shared Function BASS_ChannelPlay(handle As Integer, restart As Boolean) As Boolean
            If Not Known(handle) Then Return False
            ' The restart flag is ignored, and a stream without BASS_SAMPLE_LOOP stops at once,
            ' where BASS would play it to its end.
            Streams(handle) = If(Looped.Contains(handle), BASSActive.BASS_ACTIVE_PLAYING, BASSActive.BASS_ACTIVE_STOPPED)
            Return True
        End Function

        Public Shared Function BASS_ChannelPause(handle As Integer) As Boolean
            If Not Known(handle) Then Return False
            If Streams(handle) <> BASSActive.BASS_ACTIVE_PLAYING Then Return Fail(BASSError.BASS_ERROR_ALREADY)
            Streams(handle) = BASSActive.BASS_ACTIVE_PAUSED
            Return True
        End Function

        Public Shared Function BASS_ChannelStop(handle As Integer) As Boolean
            If Not Known(handle) Then Return False
            Streams(handle) = BASSActive.BASS_ACTIVE_STOPPED
            Return True
        End Function

        Public Shared Function BASS_ChannelIsActive(handle As Integer) As BASSActive
            If Not Streams.ContainsKey(handle) Then Return BASSActive.BASS_ACTIVE_STOPPED
            Return Streams(handle)
        End Function

        ''' <summary>
        ''' Unlike BASS, this keeps no volume.
        ''' </summary>
        Public Shared Function BASS_ChannelSetAttribute(handle As Integer, attrib As BASSAttribute, value As Single) As Boolean
            If Not Known(handle) Then Return False
            If value < 0 Then Return Fail(BASSError.BASS_ERROR_ILLPARAM)
            Return True
        End Function

        Public Shared Function BASS_ErrorGetCode() As BASSError
            Return LastError
        End Function
    End Class
End Namespace
