' Handles program registration. RegisterAppSen configures the licensing object and stores the
' machine ID in glData.MID. ShowRegistrationScreen builds a panel in the main window's border that
' shows that ID, a registration box and buttons, and sets glData.Lock. The remaining subs are
' event handlers for that screen, and a registration ID counts only when it starts with "RBB:".
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Start_Register
	Public Sub RegisterAppSen()

		'Initiate AppSentinel

		globjAppSentinel.UserLevelSecurity = True
		globjAppSentinel.TrialDays = "5"
		globjAppSentinel.TrialRuns = "0"
		globjAppSentinel.RememberMID = True
		globjAppSentinel.UseMACAddress = False
		globjAppSentinel.ApplicationRental = False
		globjAppSentinel.LogFile = glUserPath & "data\apps.dat"
		globjAppSentinel.RentalNoticeDays = "6"
		globjAppSentinel.FileMask = "ReplayBB"
		globjAppSentinel.RegistrySubkey = "Fenlato\ReplayBaseball\"

		' Authorization: Do not call CheckMachineID() for licensed applications.
		globjAppSentinel.CheckRegistration()
        ' The MID is the trimmed evaluation ID followed by the trimmed machine ID; if both are
        ' empty, a fixed value is used.
        glData.MID = Trim(globjAppSentinel.EvaluationID) & Trim(globjAppSentinel.MachineID)
        If glData.MID = "" Then glData.MID = "MACHINE-ID-PLACEHOLDER"
        ' When lineup\1111.txt exists under glPath, its first line replaces whatever MID was
        ' computed above.
        If IO.File.Exists(glPath & "data\lineup\1111.txt") Then
            Dim objfile As FileStream = New FileStream(glPath & "data\lineup\1111.txt", FileMode.Open, FileAccess.Read)
            Dim objSR As StreamReader = New StreamReader(objfile)
            glData.MID = objSR.ReadLine()
            objSR.Close()
            objfile.Close()
            objSR = Nothing
            objfile = Nothing
        Else
            ' OSArchitecture is an enum where X86 is 0 and X64 is 1, so this replaces the MID only
            ' on later architectures such as Arm or Arm64.
            If Runtime.InteropServices.RuntimeInformation.OSArchitecture > 1 Then glData.MID = "MACHINE-ID-PLACEHOLDER"
        End If

	End Sub
	Public Sub ShowRegistrationScreen()
		' Lock stays True until Register_Clicked or Register_Cancel clears it.
		glData.Lock = True
		With glSeasonW.bdr_mainscreen
			.BorderBrush = Brushes.Transparent
			.Background = New SolidColorBrush(Colors.Transparent)
			Dim bdr As New Border
			bdr.VerticalAlignment = VerticalAlignment.Center
			bdr.HorizontalAlignment = HorizontalAlignment.Center
			bdr.Background = Brushes.White
			bdr.BorderThickness = New Thickness(3)
			bdr.BorderBrush = New SolidColorBrush(glColours.Background)
			.Child = bdr
			Dim stk As New StackPanel
			bdr.Child = stk
			Dim btn As New Button
			Dim stb As String
			stb = "PC Replay Baseball Version 4 Registration Screen." & vbCr
			AddStkTB(stk, stb, 0, "--$BUC")
			stb = "You must purchase the game from www.gamesite.example prior to requesting a Registration ID."
			AddStkTB(stk, stb, 0, "--$")
			stk.Children.Add(AddButton("Visit Publisher Website", 1, 54, glSeasonW.ActualWidth / 10))
			stb = vbCr & "To initially register the program, click the copy to clipboard button.  Then open an e-mail," & vbCr & "click on the body of the e-mail, right-click and select paste." & vbCr
			AddStkTB(stk, stb, 0, "--$")
			stb = "e-mail this code to support@gamesite.example" & vbCr
			AddStkTB(stk, stb, 0, "--$")
            stb = "Machine ID: "
            AddStkTB(stk, stb, 0, "--$B")
            stb = glData.MID & vbCr
            AddStkTB(stk, stb, 0, "--$")
            stk.Children.Add(AddButton("Copy to Clipboard", 1, 55, glSeasonW.ActualWidth / 10))
            stb = "Registration ID"
            AddStkTB(stk, stb, 0, "--$B")
            Dim txt As New TextBox
            txt.Margin = New Thickness(5)
            txt.Name = "txt_registration"
            txt.Background = Brushes.LightGray
            txt.FontSize = GetFontSize(9)
            txt.MaxWidth = glSeasonW.ActualWidth / 2
            txt.TextWrapping = TextWrapping.Wrap
            txt.Text = ""
            ' If the clipboard already holds text starting with "RBB:", that text is pre-filled as
            ' the registration ID.
            Dim x = Trim(Clipboard.GetText)
            If Left(x, 4) = "RBB:" Then txt.Text = x
            ' Clicking the box re-reads the clipboard through ID_Mousedown, and registering the
            ' name lets FindName locate the box later.
            AddHandler txt.PreviewMouseDown, AddressOf ID_Mousedown
            RegisterName(txt.Name, txt)
            stk.Children.Add(txt)

            Dim bstk As New StackPanel
            bstk.Orientation = Orientation.Horizontal
            bstk.HorizontalAlignment = HorizontalAlignment.Center
            bstk.Children.Add(AddButton("Register", 1, 56, glSeasonW.ActualWidth / 10))
            bstk.Children.Add(AddButton("Cancel", 1, 57, glSeasonW.ActualWidth / 10))
            stk.Children.Add(bstk)
        End With
	End Sub

	Public Sub ID_Mousedown(ByVal sender As Object, ByVal e As Input.MouseButtonEventArgs)
		Dim x = Trim(Clipboard.GetText)
		If Left(x, 4) = "RBB:" Then
			' FindName returns Object, so these late-bound calls depend on the found controls
			' having Text and IsEnabled members.
			glSeasonW.FindName("txt_registration").Text = x
			glSeasonW.FindName("btn_registerscreen").isenabled = True
		End If

	End Sub
	Public Sub ASG_Clicked(ByVal sender As Object, ByVal e As RoutedEventArgs)
		Try
			' Any failure to launch the site is ignored.
			Process.Start("www.gamesite.example")
		Catch ex As Exception
		End Try
	End Sub
	Public Sub Register_Clicked(ByVal sender As Object, ByVal e As RoutedEventArgs)
		Dim y = Trim(glSeasonW.FindName("txt_registration").Text)
		' Text that does not start with "RBB:" is not saved, and the screen stays as it is.
		If Left(y, 4) <> "RBB:" Then Exit Sub
		' The ID is written as the first line of registration.txt, which is created when absent.
		Dim objfile As FileStream = New FileStream(glUserPath & "\data\registration.txt", FileMode.OpenOrCreate, FileAccess.Write)
		Dim filewriter As StreamWriter = New StreamWriter(objfile)
		filewriter.WriteLine(y)
		filewriter.Close()
		objfile.Close()
		With glSeasonW.bdr_mainscreen
			Dim stk As New StackPanel
			AddStkTB(stk, "Registering Seasons....", 0, "--")
			.Child = stk
		End With
		' DoEvents lets the "Registering Seasons" message appear before GetSeasons and the
		' following calls run.
		DoEvents()
		GetSeasons()
		SetMainSeasons()
		SetReplayPicture()
		StartSlideShow()
		glData.Lock = False
	End Sub

	Public Sub Register_Cancel(ByVal sender As Object, ByVal e As RoutedEventArgs)
		' Cancel skips saving and reloading seasons, and only restores the picture and slideshow
		' and releases the lock.
		SetReplayPicture()
		StartSlideShow()
		glData.Lock = False
	End Sub
	Public Sub ClipBoard_clicked(ByVal sender As Object, ByVal e As RoutedEventArgs)
		' The copied text carries the product name and the trimmed MID, ready to paste into an
		' e-mail.
		Clipboard.Clear()
		Clipboard.SetText("Product: PC Replay Baseball" & vbCrLf & "Machine ID: " & Trim(glData.MID))
		RooMessage("MACHINE ID", "Copied to Clipboard." & vbCr & "Open e-mail - right-click and paste.")
	End Sub

End Module
