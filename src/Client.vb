Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' The TCP link between two copies of the program in an internet game. The copy that plays the
''' server listens on the endpoint and accepts one client; the other copy connects to it. Each
''' message is one line of text. A background thread reads the lines into a queue, which
''' Internet_Timer.Internet_Tick empties on the UI thread.
''' </summary>
Public Class Client
    Implements IDisposable

    Private ReadOnly mEP As IPEndPoint
    Private ReadOnly mLock As New Object
    Private ReadOnly mQueue As New Queue(Of String)
    Private mListener As TcpListener
    Private mTcp As TcpClient
    Private mWriter As StreamWriter
    Private mServer As Boolean
    Private mConnected As Boolean
    Private mClosing As Boolean
    Private mFailed As String = ""

    Public Sub New(ByVal EP As IPEndPoint)
        mEP = EP
    End Sub

    ''' <summary>
    ''' Starts the link in the background. bListen waits for a client on the endpoint. Otherwise
    ''' the endpoint is called; with bEither, a call that finds no server turns into waiting for a
    ''' client on the same endpoint.
    ''' </summary>
    Public Sub Connect(ByVal bListen As Boolean, ByVal bEither As Boolean)
        Dim th As New Thread(Sub() Run(bListen, bEither))
        th.IsBackground = True
        th.Start()
    End Sub

    Private Sub Run(ByVal bListen As Boolean, ByVal bEither As Boolean)
        Try
            If Not bListen Then
                Dim tcp As New TcpClient(mEP.AddressFamily)
                SyncLock mLock
                    mTcp = tcp
                End SyncLock
                Try
                    tcp.Connect(mEP)
                Catch ex As SocketException When bEither And Not mClosing
                    tcp.Close()
                    bListen = True
                End Try
            End If
            If bListen Then
                Dim lst As New TcpListener(mEP)
                SyncLock mLock
                    If mClosing Then Exit Sub
                    mListener = lst
                End SyncLock
                lst.Start()
                Dim tcp As TcpClient = lst.AcceptTcpClient()
                lst.Stop()
                SyncLock mLock
                    mTcp = tcp
                End SyncLock
            End If

            Dim ns As NetworkStream = mTcp.GetStream()
            Dim sr As New StreamReader(ns, New UTF8Encoding(False))
            SyncLock mLock
                mWriter = New StreamWriter(ns, New UTF8Encoding(False)) With {.AutoFlush = True, .NewLine = vbLf}
                mServer = bListen
                mConnected = True
            End SyncLock
            Do
                Dim sLine As String = sr.ReadLine()
                If sLine Is Nothing Then Exit Do
                SyncLock mLock
                    mQueue.Enqueue(sLine)
                End SyncLock
            Loop
        Catch ex As Exception
            SyncLock mLock
                If Not mConnected And Not mClosing Then mFailed = ex.Message
            End SyncLock
        End Try
        ' The other copy closed the link, or it broke: InternetData handles this as #DISCONNECT.
        ' A link closed here (Dispose) reports nothing.
        SyncLock mLock
            If mConnected And Not mClosing Then mQueue.Enqueue("#DISCONNECT")
        End SyncLock
    End Sub

    ''' <summary>
    ''' True once the link is up.
    ''' </summary>
    Public ReadOnly Property Connected As Boolean
        Get
            SyncLock mLock
                Return mConnected
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' True when this end waited for the other copy (the server side).
    ''' </summary>
    Public ReadOnly Property IsServer As Boolean
        Get
            SyncLock mLock
                Return mServer
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' The error that kept the link from coming up, or "".
    ''' </summary>
    Public ReadOnly Property Failed As String
        Get
            SyncLock mLock
                Return mFailed
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Sends one message as one line. Nothing is sent before the link is up.
    ''' </summary>
    Public Sub Send(ByVal sMsg As String)
        SyncLock mLock
            If mWriter Is Nothing Or mClosing Then Exit Sub
            Try
                mWriter.WriteLine(Replace(Replace(sMsg, vbCr, " "), vbLf, " "))
            Catch ex As Exception
                ' A broken link is reported by the reading thread.
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Sends a file as the line "#FILE:SENT" &amp; name &amp; ":" &amp; its bytes in base 64.
    ''' </summary>
    Public Sub SendFile(ByVal sFile As String)
        Send("#FILE:SENT" & IO.Path.GetFileName(sFile) & ":" & Convert.ToBase64String(File.ReadAllBytes(sFile)))
    End Sub

    ''' <summary>
    ''' The next line received, or Nothing when none is waiting.
    ''' </summary>
    Public Function Receive() As String
        SyncLock mLock
            If mQueue.Count = 0 Then Return Nothing
            Return mQueue.Dequeue()
        End SyncLock
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        SyncLock mLock
            mClosing = True
            If mListener IsNot Nothing Then mListener.Stop()
            If mTcp IsNot Nothing Then mTcp.Close()
        End SyncLock
    End Sub

End Class
