Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Internet_Client_New
	Private msg As w_message

	''' <summary>
	''' mPort and mIPAddress hold the endpoint. ClientScreen resets them to defaults, the text
	''' handlers update them, and OpenClient reads them.
	''' </summary>
	Private mPort As Integer
	Private mIPAddress As String
	''' <summary>
	''' Built by OpenClient and read by Internet_SendChat, which therefore needs OpenClient to have
	''' run first.
	''' </summary>
	Private mChat As TextBox
	''' <summary>
	''' Replaces the main screen's content with a connect form and sets glData.Lock.
	''' Internet_Connect, Internet_CloseClient and Internet_StopConnecting are the routines here
	''' that clear it again.
	''' </summary>
	Public Sub ClientScreen()
		If glUserOptions.SlideShow = True Then StopSlideShow()
		glData.Lock = True
		With glSeasonW.bdr_mainscreen
			.BorderBrush = Brushes.Transparent
			.Background = New SolidColorBrush(Colors.Transparent)
			Dim newBorder As New Border
			newBorder.VerticalAlignment = VerticalAlignment.Center
			newBorder.HorizontalAlignment = HorizontalAlignment.Center
			newBorder.Background = Brushes.White
			newBorder.BorderThickness = New Thickness With {.Bottom = 3, .Top = 3, .Left = 3, .Right = 3}
			newBorder.BorderBrush = New SolidColorBrush(glColours.Background)
			.Child = newBorder
			Dim newstackpanel As New StackPanel
			newBorder.Child = newstackpanel

			' Takes the screen border's current rendered width, so the panel spans it.
			newstackpanel.Width = .ActualWidth


			Dim newgrid As New Grid
			newstackpanel.Children.Add(newgrid)
			SetGrid(newgrid, 5, 2, glSeasonW.ActualHeight / 30, "11")
			newgrid.Margin = New Thickness(4)
			newgrid.Background = Brushes.Transparent
				Dim lbl As String = "Connect to Server"
			AddGridTB(newgrid, lbl, Brushes.Black, 0, 0, "CB", 12, 1, 2, "", "")

			Dim Tb As TextBox
			AddGridTB(newgrid, "IP Address: ", Brushes.Black, 1, 0, "RB", 12, 1, 1, "", "")
			Tb = New TextBox With {.Margin = New Thickness(3),
					.Width = glSeasonW.ActualWidth / 15,
					.TextAlignment = TextAlignment.Left,
					.HorizontalAlignment = HorizontalAlignment.Left,
					.FontSize = GetFontSize(11, False),
					.FontWeight = FontWeights.Bold}
			' The defaults are reset each time the form opens, so values typed earlier are not
			' kept.
			mIPAddress = "127.0.0.1"
			Grid.SetRow(Tb, 1)
			Grid.SetColumn(Tb, 1)
			Tb.Text = Format(mIPAddress)
			newgrid.Children.Add(Tb)
			' The handler is attached after Text is set, so the initial fill does not fire it.
			AddHandler Tb.TextChanged, AddressOf ClientIPChanged
			AddGridTB(newgrid, "Port: ", Brushes.Black, 2, 0, "RB", 12, 1, 1, "", "")
				Tb = New TextBox With {.Margin = New Thickness(3),
				 .Width = glSeasonW.ActualWidth / 15,
				 .TextAlignment = TextAlignment.Left,
				 .HorizontalAlignment = HorizontalAlignment.Left,
				 .FontSize = GetFontSize(11, False),
				 .FontWeight = FontWeights.Bold}
			mPort = 32158
			Grid.SetRow(Tb, 2)
			Grid.SetColumn(Tb, 1)
			Tb.Text = Format(mPort)
			AddHandler Tb.TextChanged, AddressOf ClientPortChanged
			newgrid.Children.Add(Tb)

			newgrid.Children.Add(AddInternetButton("Connect", 4, 3, 0, False, False))
			newgrid.Children.Add(AddInternetButton("Cancel", 2, 3, 1, False, False))
		End With
	End Sub
    ''' <summary>
    ''' Sender is read late-bound, and every keystroke overwrites the address without any check.
    ''' </summary>
    Private Sub ClientIPChanged(sender As Object, e As TextChangedEventArgs)
        mIPAddress = sender.text
    End Sub
    Private Sub ClientPortChanged(sender As Object, e As TextChangedEventArgs)
        ' Val reads the leading digits only: "321x" gives 321, and "abc" or empty text gives 0.
        mPort = Val(sender.text)
    End Sub
    ''' <summary>
    ''' Unlocks the screen before OpenClient replaces it with the connecting panel.
    ''' </summary>
    Public Sub Internet_Connect()
        SetReplayPicture()
        glData.Lock = False
        OpenClient()
    End Sub
    Public Sub Internet_CloseClient()
        SetReplayPicture()
        glData.Lock = False
    End Sub
    ''' <summary>
    ''' Shows a "Connecting...." panel with a chat line and Send button. It then disposes the
    ''' previous connection object and builds a Client from the stored address and port.
    ''' </summary>
    Public Sub OpenClient()
        With glSeasonW.bdr_mainscreen
            .BorderBrush = Brushes.Transparent
            .Background = New SolidColorBrush(Colors.Transparent)
            Dim newBorder As New Border
            newBorder.VerticalAlignment = VerticalAlignment.Center
            newBorder.HorizontalAlignment = HorizontalAlignment.Center
            newBorder.Background = Brushes.White
            newBorder.BorderThickness = New Thickness With {.Bottom = 3, .Top = 3, .Left = 3, .Right = 3}
            newBorder.BorderBrush = New SolidColorBrush(glColours.Background)
            .Child = newBorder
            Dim newstackpanel As New StackPanel
            newBorder.Child = newstackpanel

            newstackpanel.Width = .ActualWidth


            Dim vspPanel As New StackPanel With {
                .Orientation = Orientation.Horizontal,
                .HorizontalAlignment = HorizontalAlignment.Right}
            AddIcon("disconnect", vspPanel, glSeasonW.ActualHeight / 20, True, 1, False)
            newstackpanel.Children.Add(vspPanel)


            Dim newgrid As New Grid
            newstackpanel.Children.Add(newgrid)
            SetGrid(newgrid, 4, 1, glSeasonW.ActualHeight / 30, "1")
            newgrid.Margin = New Thickness(4)
            newgrid.Background = Brushes.Transparent
            Dim lbl As String = "Connecting...."
            AddGridTB(newgrid, lbl, Brushes.Black, 0, 0, "CB", 12, 1, 2, "", "")
            ' A chat line for the other copy (Internet_SendChat).
            mChat = New TextBox With {.Margin = New Thickness(3),
                .Width = glSeasonW.ActualWidth / 3,
                .TextAlignment = TextAlignment.Left,
                .HorizontalAlignment = HorizontalAlignment.Center,
                .FontSize = GetFontSize(11, False)}
            Grid.SetRow(mChat, 1)
            newgrid.Children.Add(mChat)
            newgrid.Children.Add(AddInternetButton("Send", 5, 2, 0, False, False))
        End With

        DisposeAll(_ServerOrClient)
        Try
            _TheClient = New Client(GetEPClient(mIPAddress, mPort))
        Catch Ex As Exception
            ' On failure the message is shown and the routine returns, leaving the connecting
            ' panel on screen and no new connection stored.
            MsgBox(Ex.Message)
            Return
        End Try

        ' Stored only after construction succeeds, and before Client_Connect is called.
        _ServerOrClient = _TheClient
        Client_Connect()
    End Sub
    ''' <summary>
    ''' Sends the chat line and shows it here. InternetData keeps a #CHAT message only up to its
    ''' next '#' or ':', so the line goes without them.
    ''' </summary>
    Public Sub Internet_SendChat()
        ' For example, "score 3:2 #1" is sent as "#CHAT:score 3 2  1".
        Dim sText As String = Replace(Replace(mChat.Text, "#", " "), ":", " ")
        SendMessage("#CHAT:" & sText)
        ' The local echo shows the same cleaned text the other side receives.
        AddToChat(sText)
        mChat.Text = ""
    End Sub
    Public Sub Internet_StopConnecting()
        ' Starts the slideshow again without checking glUserOptions.SlideShow, which ClientScreen
        ' checked before stopping it.
        StartSlideShow()
        SetReplayPicture()
        glData.Lock = False

    End Sub

End Module
