''' <summary>
''' gltmr_Internet (started by Client_Connect): brings what the link received to the UI thread.
''' </summary>
Module Internet_Timer
    Public Sub Internet_Tick(sender As Object, e As EventArgs)
        gltmr_Internet.Stop()
        If _TheClient Is Nothing Then Exit Sub

        ' The link could not be opened.
        If _TheClient.Failed <> "" Then
            Dim sError As String = _TheClient.Failed
            Disconnect()
            MsgBox(sError)
            Internet_StopConnecting()
            Exit Sub
        End If

        ' The link has just come up: the client introduces itself ("#CLIENT:name%computer:text").
        If _TheClient.Connected And Not glInternet.ClientConnects Then
            glInternet.ClientConnects = True
            glInternet.Connected = True
            glInternet.AmIServer = _TheClient.IsServer
            glInternet.AmIClient = Not _TheClient.IsServer
            If glInternet.AmIClient Then
                SendMessage("#CLIENT:" & Environment.UserName & "%" & Environment.MachineName & ": has connected")
                AddToChat("Connected to the server")
            End If
        End If

        ' The timer stays stopped while the messages are handled, so a dialog they open cannot
        ' let a second tick in.
        Dim sData As String = _TheClient.Receive()
        Do While sData IsNot Nothing
            ' A file comes with its bytes; they are stored in the user folder under its name and
            ' InternetData gets "#FILE:SENT" & name.
            If Left(sData, 10) = "#FILE:SENT" Then
                Dim s() As String = Split(sData, ":")
                File.WriteAllBytes(glUserPath & Mid(s(1), 5), Convert.FromBase64String(s(2)))
                sData = s(0) & ":" & s(1)
            End If
            InternetData(sData)
            If _TheClient Is Nothing Then Exit Sub
            sData = _TheClient.Receive()
        Loop
        gltmr_Internet.Start()
    End Sub
End Module
