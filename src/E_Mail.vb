' Emails a season file over an authenticated SSL SMTP connection, either to one recipient or to
' every team with a profile address. SingleTeam selects the recipient, the attachment and the
' subject together. Each failure path clears the mouse cursor override, reports the error through
' RooMessage and returns without sending.
Imports System.Net.Mail
Imports System.Windows.Input

Module E_Mail
	Public Sub SendEMail(SingleTeam As Boolean)
		Using msg As New MailMessage()
		msg.From = New MailAddress("league.results@mail.example", "PCReplayBaseball")

		Dim EMailAddress As String = ""
		If SingleTeam Then
			' An AdminProfileEMail of 0 means the commissioner address is used. Any other value
			' indexes the team whose profile address is used.
			If glSeasonOptions.AdminProfileEMail = 0 Then
				EMailAddress = glSeasonOptions.CommishEMail
			Else
				EMailAddress = glTeamsDB(glSeasonOptions.AdminProfileEMail).Profile.EMail
			End If
		Else
			For i As Integer = 1 To glTeamsDB.Count - 1
				If glTeamsDB(i).Profile.EMail <> "" Then
					' "1" is a marker meaning at least one team from index 1 upward has an
					' address, and the real addresses are added below.
					EMailAddress = "1"
					Exit For
				End If
			Next
		End If

		If EMailAddress = "" Then
			Mouse.OverrideCursor = Nothing
			RooMessage("E-Mail Error", "No Valid Address to Send to", False)
			Exit Sub
		End If

		If EMailAddress = "1" Then
			msg.[To].Clear()

			Try
				' A malformed address throws partway through the loop, which aborts the whole send
				' rather than skipping that team.
				For i As Integer = 1 To glTeamsDB.Count - 1
					If glTeamsDB(i).Profile.EMail <> "" Then
						msg.[To].Add(glTeamsDB(i).Profile.EMail)
					End If
				Next
			Catch
				Mouse.OverrideCursor = Nothing
				RooMessage("E-Mail Error", "Invalid E-Mail Address", False)
				Exit Sub
			End Try

			Try
				msg.Attachments.Add(New Attachment(glSeasonOptions.EMailAttach_Admin))
			Catch
				Mouse.OverrideCursor = Nothing
				RooMessage("E-Mail Error", "Unable to attach file", False)
				Exit Sub
			End Try
		Else
			Try
				msg.[To].Add(EMailAddress)
			Catch
				Mouse.OverrideCursor = Nothing
				RooMessage("E-Mail Error", "Invalid E-Mail Address", False)
				Exit Sub
			End Try

			Try
				msg.Attachments.Add(New Attachment(glSeasonOptions.EMailAttach_Team))
			Catch
				Mouse.OverrideCursor = Nothing
				RooMessage("E-Mail Error", "Unable to attach file", False)
				Exit Sub
			End Try
		End If

		msg.Priority = MailPriority.High

		If SingleTeam Then
			msg.Subject = fGetNameTShort(glSeasonOptions.AdminProfileEMail, False) & " Manager File"
		Else
			msg.Subject = glYear & " Commissioner File"
		End If

		msg.Body = ""
		msg.IsBodyHtml = True
		' Port 587 with EnableSsl upgrades the connection to TLS before the credentials are sent.
		' Both Using blocks dispose the client and the message, including its attachments.
		Using smtp As New SmtpClient()
		smtp.Host = "smtp.mail.yahoo.com"
		smtp.Port = 587
		smtp.EnableSsl = True
		smtp.UseDefaultCredentials = False
		smtp.Credentials = New System.Net.NetworkCredential("league.sender@mail.example", "YOUR_SMTP_PASSWORD")
		smtp.DeliveryMethod = SmtpDeliveryMethod.Network

		Try
			smtp.Send(msg)
		Catch
			Mouse.OverrideCursor = Nothing
			RooMessage("E-Mail Error", "Unable to send message", False)
			Exit Sub
		End Try
		End Using

		' The success message is reached only after Send returns without an exception.
		Mouse.OverrideCursor = Nothing
		RooMessage("E-Mail", "Message Sent", False)
		End Using
	End Sub
End Module
