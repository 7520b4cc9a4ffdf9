Imports System.Net
Imports System.Net.Sockets
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

''' <summary>
''' Internet play between two copies of the program. The connect screen (Internet_Client_New) opens
''' the link; the copy whose glInternet.AmIServer is set (data\test.txt "internet=server") waits
''' for the other one, the copy marked client calls it, and an unmarked copy calls and waits when no
''' server answers. Every message is a line "#NAME:field:field..." that InternetData reads. The
''' server owns the season and the game: it sends the game as a file, and both copies then play the
''' same pitches, the batting copy rolling the dice.
''' </summary>
Module Internet_General
    Public _TheClient As Client
    Public _ServerOrClient As Object

    ''' <summary>
    ''' Set when this copy has sent its starting lineup for the game being set up.
    ''' </summary>
    Private mLineupSent As Boolean

    Public Function GetEPClient(ByVal sIP As String, ByVal iPort As Integer) As IPEndPoint
        Dim oIP As IPAddress = Nothing
        If Not IPAddress.TryParse(Trim(sIP), oIP) Then
            ' A computer name: its first IPv4 address, else its first address.
            Dim oAll() As IPAddress = Dns.GetHostAddresses(Trim(sIP))
            oIP = oAll(0)
            For Each oA As IPAddress In oAll
                If oA.AddressFamily = AddressFamily.InterNetwork Then oIP = oA : Exit For
            Next
        End If
        Return New IPEndPoint(oIP, iPort)
    End Function

    Public Sub Client_Connect()
        glInternet.ClientConnects = False
        _TheClient.Connect(glInternet.AmIServer, Not glInternet.AmIServer And Not glInternet.AmIClient)
        gltmr_Internet.Start()
    End Sub

    Public Sub DisposeAll(ByVal oConn As Object)
        Dim oD As IDisposable = TryCast(oConn, IDisposable)
        If oD IsNot Nothing Then oD.Dispose()
    End Sub

    ''' <summary>
    ''' Closes the link. The other copy reads the end of the link as #DISCONNECT.
    ''' </summary>
    Public Sub Disconnect()
        gltmr_Internet.Stop()
        DisposeAll(_ServerOrClient)
        _ServerOrClient = Nothing
        _TheClient = Nothing
        glInternet.Connected = False
        glInternet.ClientConnects = False
        glInternet.OnGameScreenMe = False
        glInternet.OnGameScreenHim = False
        glInternet.OnGameScreenBoth = False
        ClearInternetPlay()
    End Sub

    Public Sub SendMessage(ByVal sMsg As String)
        If _TheClient Is Nothing Then Exit Sub
        _TheClient.Send(sMsg)
    End Sub

    Public Sub SetInternet()
        gltmr_Internet.Interval = TimeSpan.FromMilliseconds(100)
    End Sub

    ''' <summary>
    ''' Keeps the line in glInternet.Message and shows it.
    ''' </summary>
    Public Sub AddToChat(ByVal sText As String)
        glInternet.Message &= sText & vbCrLf
        RooMessage("INTERNET", sText, False)
    End Sub

    ''' <summary>
    ''' A button of the connect screen: type 4 connects, type 2 cancels, type 5 sends the chat line.
    ''' </summary>
    Public Function AddInternetButton(ByVal Text As String, ByVal Type As Integer, ByVal iRow As Integer, ByVal iCol As Integer, ByVal bRed As Boolean, ByVal bBlack As Boolean) As Border
        Dim bdr As Border = AddPrintButton(Text, 0, iRow, iCol, bRed, bBlack)
        bdr.Tag = Type
        Select Case Type
            Case 4
                AddHandler bdr.Child.MouseDown, AddressOf Internet_Connect
            Case 2
                AddHandler bdr.Child.MouseDown, AddressOf Internet_CloseClient
            Case 5
                AddHandler bdr.Child.MouseDown, AddressOf Internet_SendChat
        End Select
        Return bdr
    End Function

    ''' <summary>
    ''' The server chooses the team it manages; the client gets the other one.
    ''' </summary>
    Public Sub InternetTeam()
        Mouse.OverrideCursor = Nothing
        Dim sHome As String = Trim(glTeamsDB(glGA(0).Team(1).id).Name)
        Dim sVisitor As String = Trim(glTeamsDB(glGA(0).Team(0).id).Name)
        If MsgBox("Manage the home team, " & sHome & "?" & vbCr & "No: manage the visitors, " & sVisitor & ".", MsgBoxStyle.YesNo, "Internet Game") = MsgBoxResult.Yes Then
            glGame(0).Internet.ServerTeam = 1
        Else
            glGame(0).Internet.ServerTeam = 0
        End If
    End Sub

    ''' <summary>
    ''' The server sends game 0 to the client as Internet.zip: Header.xml (c_InternetHeader),
    ''' GA.sav and Game.sav, and for an exhibition the season itself. bFlag: a saved game, which
    ''' goes straight to the stadium; otherwise both copies set up their lineups first.
    ''' </summary>
    Public Sub SendInternetGame(ByVal bFlag As Boolean)
        Dim sDir As String = glUserPath & "Internet_Files\"
        RemoveFiles(glUserPath & "Internet_Files")
        Dim hdr As New c_InternetHeader With {.Year = glYear, .Saved = bFlag, .GameID = glGA(0).id, .Exhibition = glSeasonOptions.Exhibition}
        SerializeXml(hdr, sDir & "Header.xml")
        SerializeBinary(glGA(0), sDir & "GA.sav")
        SerializeBinary(glGame(0), sDir & "Game.sav")
        If hdr.Exhibition Then ZipSeason(True)
        ZipInternet()
        StartInternetGame()
        If _TheClient IsNot Nothing Then _TheClient.SendFile(glUserPath & "Internet.zip")
    End Sub

    ''' <summary>
    ''' The client opens the game the server sent (DownloadFile's file in the user folder).
    ''' </summary>
    Public Sub DownloadFile(ByVal sFile As String)
        Dim sDir As String = glUserPath & "Internet_Files\"
        RemoveFiles(glUserPath & "Internet_Files")
        UnZipFile(glUserPath & sFile, glUserPath & "Internet_Files")
        Dim hdr As New c_InternetHeader
        DeSerializeXml(hdr, sDir & "Header.xml")
        If hdr.Exhibition Then
            UnZipFile(sDir & hdr.Year & ".zip", glUserPath & "Seasons\" & hdr.Year)
            GetSeasons(False)
        End If
        ' The season must be registered here too.
        If Not glSeasons.Contains(hdr.Year) Then
            SendMessage("#REGISTER")
            RooMessage("UNREGISTERED SEASON", "Season " & hdr.Year & " is not registered on this machine", False)
            Exit Sub
        End If
        glYear = hdr.Year
        LoadSaveSeason(True)
        ShowMainMenu(1)
        glGA.Clear()
        glGA.Add(New c_GA)
        glGame.Clear()
        glGame.Add(New c_Game)
        glData.RTSGame = 0
        DeSerializeBinary(glGA(0), sDir & "GA.sav")
        DeSerializeBinary(glGame(0), sDir & "Game.sav")
        StartInternetGame()
        If hdr.Saved Then
            SendMessage("#STADIUMSAVE")
            LoadStadium()
        Else
            ShowMainMenu(7)
        End If
    End Sub

    ''' <summary>
    ''' A new game starts with neither copy on the game screen and no play or lineup exchanged.
    ''' </summary>
    Private Sub StartInternetGame()
        glInternet.OnGameScreenMe = False
        glInternet.OnGameScreenHim = False
        glInternet.OnGameScreenBoth = False
        glInternet.StartingLU = ""
        mLineupSent = False
        ClearInternetPlay()
    End Sub

    ''' <summary>
    ''' Sends the starting pitcher and lineup of the team this copy manages, once a game:
    ''' "#PITCHER:pitcher:slot" and "#LINEUP:" with the nine lineup entries and then the nine field
    ''' entries of Starters, separated by commas. Game setup (PlayBall) calls it online, and on the
    ''' server goes on only when glInternet.StartingLU holds the other lineup; ReceiveInternetLineup
    ''' calls PlayBall again when that lineup comes later.
    ''' </summary>
    Public Sub SendInternetLineup()
        If mLineupSent Then Exit Sub
        mLineupSent = True
        With glGame(glData.RTSGame)
            Dim t As Integer = 1 - .Bat
            If AmIBattingTeam() Then t = .Bat
            SendMessage("#PITCHER:" & Format(.Starters.Pitcher(t)) & ":" & Format(.Starters.PitcherSlot(t)))
            Dim sLU As String = ""
            For i As Integer = 1 To 9
                sLU &= Format(.Starters.Lineup(i, t)) & ","
            Next
            For i As Integer = 1 To 9
                sLU &= Format(.Starters.Field(i, t))
                If i < 9 Then sLU &= ","
            Next
            SendMessage("#LINEUP:" & sLU)
        End With
    End Sub

    Public Sub ReceiveInternetPitcher()
        With glGame(glData.RTSGame)
            Dim t As Integer = .Bat
            If AmIBattingTeam() Then t = 1 - .Bat
            .Starters.Pitcher(t) = glInternet.Pitcher
            .Starters.PitcherSlot(t) = glInternet.PitcherSlot
        End With
    End Sub

    Public Sub ReceiveInternetLineup()
        Dim s() As String = Split(glInternet.StartingLU, ",")
        With glGame(glData.RTSGame)
            Dim t As Integer = .Bat
            If AmIBattingTeam() Then t = 1 - .Bat
            For i As Integer = 1 To 9
                .Starters.Lineup(i, t) = Val(s(i - 1))
                .Starters.Field(i, t) = Val(s(i + 8))
            Next
        End With
        If mLineupSent Then Display_GameSetup.PlayBall()
    End Sub

    ''' <summary>
    ''' The fielding copy has wound up: "#WINDUP:IBB:infield 3:4:5:6:its substitution records".
    ''' </summary>
    Public Sub SendWindup()
        With glGame(glData.RTSGame)
            Dim t As Integer = 1 - .Bat
            SendMessage("#WINDUP:" & Format(CInt(.ThisPBP.IBB)) & ":" & Format(.Team(t).Infield(3)) & ":" & Format(.Team(t).Infield(4)) & ":" &
                        Format(.Team(t).Infield(5)) & ":" & Format(.Team(t).Infield(6)) & ":" & glInternet.SubString)
        End With
        glInternet.SubString = ""
        glInternet.Windup = True
        SetStartOfPitchDice()
    End Sub

    ''' <summary>
    ''' The batting copy receives the windup and may now pitch.
    ''' </summary>
    Public Sub ParsePitchDecision(ByVal sCmd As String)
        Dim s() As String = Split(sCmd, ":")
        With glGame(glData.RTSGame)
            Dim t As Integer = 1 - .Bat
            .ThisPBP.IBB = Val(s(1)) <> 0
            For i As Integer = 3 To 6
                .Team(t).Infield(i) = Val(s(i - 1))
            Next
            ApplyInternetSubs(t, s(6))
        End With
        glInternet.Windup = True
        Game_Control.DisplayNewAB(False, False, False)
    End Sub

    ''' <summary>
    ''' The batting copy sends its substitutions ("#SUBS:records"); both copies then wait for a new
    ''' windup, so the fielding side can answer them.
    ''' </summary>
    Public Sub SendInternetSub()
        SendMessage("#SUBS:" & glInternet.SubString)
        glInternet.SubString = ""
        glInternet.Windup = False
        SetStartOfPitchDice()
    End Sub

    Public Sub ParseInternetSub(ByVal sCmd As String)
        Dim s() As String = Split(sCmd, ":")
        ApplyInternetSubs(glGame(glData.RTSGame).Bat, s(1))
        glInternet.Windup = False
        Game_Control.DisplayNewAB(False, False, False)
    End Sub

    ''' <summary>
    ''' Posts the other copy's 10-character substitution records for team t. Applying them must
    ''' not queue them for sending back, so this copy's own queue is kept.
    ''' </summary>
    Private Sub ApplyInternetSubs(ByVal t As Integer, ByVal sSubs As String)
        If sSubs = "" Then Exit Sub
        Dim sKeep As String = glInternet.SubString
        With glGame(glData.RTSGame).Team(t)
            For i As Integer = 1 To Len(sSubs) Step 10
                .Subs &= Mid(sSubs, i, 10)
                .SubPosted &= "0"
            Next
        End With
        MakeActualSubs(t)
        glInternet.SubString = sKeep
    End Sub

    ''' <summary>
    ''' The batting copy has rolled the pitch (PrePitch): "#PITCH:" with the dice string, the
    ''' re-roll dice, and the batting choices (hit and run, bunt, bunt type, hold at third, mode).
    ''' </summary>
    Public Sub SendStartOfPitch()
        With glGame(glData.RTSGame)
            SendMessage("#PITCH:" & .FielderDieS & ":" & Format(.Dice.RerollFielder36) & ":" & Format(.Dice.RerollFielder361) & ":" &
                        Format(.Dice.RerollFielder6) & ":" & Format(.Dice.Col25155) & ":" & Format(CInt(.ThisPBP.HR)) & ":" &
                        Format(CInt(.ThisPBP.Bunt)) & ":" & Format(.pitch.BuntType) & ":" & Format(CInt(.pitch.BuntHold3)) & ":" & Format(.Mode(.Bat)))
        End With
    End Sub

    ''' <summary>
    ''' The fielding copy plays the pitch the batting copy rolled, as a click on the dice would.
    ''' </summary>
    Public Sub ParseInternetPitch(ByVal sCmd As String)
        Dim s() As String = Split(sCmd, ":")
        With glGame(glData.RTSGame)
            .FielderDieS = s(1)
            .Dice.RerollFielder36 = Val(s(2))
            .Dice.RerollFielder361 = Val(s(3))
            .Dice.RerollFielder6 = Val(s(4))
            .Dice.Col25155 = Val(s(5))
            .ThisPBP.HR = Val(s(6)) <> 0
            .ThisPBP.Bunt = Val(s(7)) <> 0
            .pitch.BuntType = Val(s(8))
            .pitch.BuntHold3 = Val(s(9)) <> 0
            .Mode(.Bat) = Val(s(10))
        End With
        glInternet.StartPlay = True
        SetStartOfPitchDice()
        glData.LockSub = True
        SetForNextAction()
    End Sub

End Module
