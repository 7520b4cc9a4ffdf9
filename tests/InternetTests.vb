Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports PC_Replay_Baseball
Imports Xunit

' Internet play: two copies of the program joined by Client over this machine's loopback address.
Public Class InternetTests
    ''' <summary>
    ''' Lets the system choose a free loopback port for a listener and then stops the listener, so
    ''' both Client copies can use that port.
    ''' </summary>
    Private Shared Function FreeEndPoint() As IPEndPoint
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim iPort As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return GetEPClient("127.0.0.1", iPort)
    End Function

    ''' <summary>
    ''' Polls Receive every 10 ms and treats Nothing as no message yet, giving up with Nothing after
    ''' iMs (5000 ms by default).
    ''' </summary>
    Private Shared Function WaitFor(c As Client, Optional iMs As Integer = 5000) As String
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do
            Dim s As String = c.Receive()
            If s IsNot Nothing Then Return s
            Thread.Sleep(10)
        Loop While sw.ElapsedMilliseconds < iMs
        Return Nothing
    End Function

    ''' <summary>
    ''' Polls Connected for up to 5 s, then asserts, with the Failed text in the message if the link
    ''' never came up.
    ''' </summary>
    Private Shared Sub WaitUp(c As Client)
        Dim sw As Stopwatch = Stopwatch.StartNew()
        While Not c.Connected And sw.ElapsedMilliseconds < 5000
            Thread.Sleep(10)
        End While
        Assert.True(c.Connected, "link did not come up: " & c.Failed)
    End Sub

    <Fact>
    Public Sub MessagesCrossBothWaysAndAClosedCopyIsADisconnect()
        Dim ep As IPEndPoint = FreeEndPoint()
        Using server As New Client(ep)
            server.Connect(True, False)
            ' Gives the server 200 ms to start before the client calls it.
            Thread.Sleep(200)
            Dim client As New Client(ep)
            client.Connect(False, False)
            WaitUp(client)
            WaitUp(server)
            Assert.True(server.IsServer)
            Assert.False(client.IsServer)

            client.Send("#STADIUM")
            Assert.Equal("#STADIUM", WaitFor(server))
            server.Send("#OPTION:2" & vbCrLf & "x")
            ' The vbCrLf in the sent text is expected to arrive as two spaces.
            Assert.Equal("#OPTION:2  x", WaitFor(client))

            ' Disposing one side is expected to reach the other side as the message #DISCONNECT.
            client.Dispose()
            Assert.Equal("#DISCONNECT", WaitFor(server))
        End Using
    End Sub

    <Fact>
    Public Sub ACallThatFindsNoServerFailsWithoutALink()
        Using c As New Client(FreeEndPoint())
            c.Connect(False, False)
            Dim sw As Stopwatch = Stopwatch.StartNew()
            ' An empty Failed string counts as no failure yet; the loop waits up to 5 s for it to
            ' change.
            While c.Failed = "" And sw.ElapsedMilliseconds < 5000
                Thread.Sleep(10)
            End While
            Assert.NotEqual("", c.Failed)
            Assert.False(c.Connected)
            ' On a link that never came up, Send is expected not to throw and Receive to give
            ' Nothing.
            c.Send("#CLOSE")
            Assert.Null(c.Receive())
        End Using
    End Sub

    <Fact>
    Public Sub ACopyThatFindsNoServerWaitsForTheOther()
        Dim ep As IPEndPoint = FreeEndPoint()
        Using first As New Client(ep), second As New Client(ep)
            ' Both copies call as clients with the second flag True; the first finds no server and
            ' is expected to become one, and the second, starting 500 ms later, joins it.
            first.Connect(False, True)
            Thread.Sleep(500)
            second.Connect(False, True)
            WaitUp(first)
            WaitUp(second)
            Assert.True(first.IsServer)
            Assert.False(second.IsServer)
        End Using
    End Sub
End Class
