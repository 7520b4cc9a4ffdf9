' Builds and shows modal pop-up windows over the season window glSeasonW. Each one is a w_message
' whose bordered panel gets a freshly built grid of text blocks and buttons. The three display
' routines all store their window in the shared field msg before calling ShowDialog, which blocks
' until the window closes. CloseMessageDialog and ContinueUD close whatever msg currently holds
' and leave glData.ReturnCode as "Close" or empty, so after ShowDialog returns a caller can tell
' which of them ended the dialog. Sizes are fractions of the owner window's current size, so the
' owner must already be laid out.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Library_MessageBox
    ''' <summary>
    ''' Every display routine overwrites this field and both closing routines act on it, so only one
    ''' message window is tracked at a time.
    ''' </summary>
    Dim msg As w_message
    Public Sub RooMessage(ByVal Header As String, ByVal Message As String, Optional ByVal bLarge As Boolean = False)
        msg = New w_message With {
            .Owner = glSeasonW
        }
        With msg
            ' Without bLarge the height is fixed at 5.5 thirtieths of the owner, e.g. an owner 900
            ' high gives 165. With bLarge the height is left to SizeToContent below.
            If Not bLarge Then .Height = glSeasonW.ActualHeight / 30 * 5.5
            .Width = glSeasonW.ActualWidth / 5
            .WindowStartupLocation = WindowStartupLocation.CenterOwner
            Dim g As New Grid()
            .bdr_message.Child = g
            .bdr_message.BorderThickness = New Thickness(5)
            .bdr_message.BorderBrush = New SolidColorBrush(glColours.Background)
            .bdr_message.CornerRadius = New CornerRadius(12, 12, 12, 12)
            .bdr_message.Background = Brushes.White
            .Background = Brushes.Transparent
            ' The large variant passes 0 to SetGrid where the small one passes a fifteenth of the
            ' owner's height.
            If bLarge Then
                SetGrid(g, 3, 1, 0, "11")
                .SizeToContent = SizeToContent.Height
            Else
                SetGrid(g, 3, 1, glSeasonW.ActualHeight / 15, "11")
            End If
            g.Margin = New Thickness(4)
            g.VerticalAlignment = VerticalAlignment.Center
            g.Background = Brushes.Transparent
            AddGridTB(g, Header, Brushes.Black, 0, 0, "CB", 12)
            AddGridTB(g, Message, Brushes.Black, 1, 0, "C.", 10)
            g.Children.Add(AddPrintButton("Close", 3, 2))
        End With
        msg.ShowDialog()
    End Sub
    Public Sub RooMessageUD(ByVal Header As String, ByVal Message As String, Optional ByVal MessageB As String = "", Optional ByVal bCancel As Boolean = False)
        msg = New w_message With {
            .Owner = glSeasonW
        }
        With msg
            .Width = glSeasonW.ActualWidth / 3
            ' Centres horizontally using only the widths, e.g. an owner 1200 wide gives a window
            ' 400 wide at Left 400.
            .Left = (glSeasonW.ActualWidth / 2) - (.Width / 2)
            Dim g As New Grid()
            .bdr_message.Child = g
            .bdr_message.BorderThickness = New Thickness(5)
            .bdr_message.BorderBrush = New SolidColorBrush(glColours.Background)
            .bdr_message.CornerRadius = New CornerRadius(12, 12, 0, 0)
            .bdr_message.Background = Brushes.White
            .Background = Brushes.Transparent
            ' Eight rows: header, spacer, Message, spacer, MessageB, spacer, the optional Cancel
            ' button and the Continue button. The spacer rows 1, 3 and 5 are each set to a
            ' fortieth of the owner's height.
            SetGrid(g, 8, 1, 0, "11")
            .SizeToContent = SizeToContent.Height
            g.Margin = New Thickness(4)
            g.VerticalAlignment = VerticalAlignment.Center
            g.Background = Brushes.Transparent
            AddGridTB(g, Header, Brushes.Black, 0, 0, "CB", 14)
            g.RowDefinitions(1).Height = New GridLength(glSeasonW.ActualHeight / 40)
            AddGridTB(g, Message, Brushes.Black, 2, 0, "C.", 12)
            g.RowDefinitions(3).Height = New GridLength(glSeasonW.ActualHeight / 40)
            AddGridTB(g, MessageB, Brushes.Black, 4, 0, "CB.", 12)
            g.RowDefinitions(5).Height = New GridLength(glSeasonW.ActualHeight / 40)
            If bCancel Then g.Children.Add(AddPrintButton("Cancel", 3, 6))
            g.Children.Add(AddPrintButton("Continue", 7, 7))
        End With

        msg.ShowDialog()
    End Sub

    Public Sub ShowFieldingSubs(ByVal iTeam As Integer)
        ' Nothing is shown while the current game runs in auto or auto-continue mode, and
        ' glData.SubString is then left untouched.
        If glGame(glData.RTSGame).AutoContinue = True Or glGame(glData.RTSGame).Auto = True Then Exit Sub
        Dim iRow As Integer = glSeasonW.ActualHeight / 30
        Dim sa() As String = Split(glData.SubString, ":")
        ' Cleared once read, so a later call does not show the same substitutions again.
        glData.SubString = ""
        ' The row count is one per substitution line plus three, e.g. "A:B" splits into two lines,
        ' giving 5 rows and a window 5.5 thirtieths of the owner high.
        Dim i As Integer = UBound(sa) + 1 + 3
        msg = New w_message With {
            .Owner = glSeasonW
        }
        With msg
            .Height = glSeasonW.ActualHeight / 30 * (i + 0.5)
            .Width = glSeasonW.ActualWidth / 3.5
            .WindowStartupLocation = WindowStartupLocation.CenterOwner
            Dim g As New Grid()
            .bdr_message.Child = g
            .bdr_message.BorderThickness = New Thickness(5)
            ' Team index 0 takes its colours from GetTeamColorR and any other team from
            ' GetTeamColor. Argument 3 is used for the border, 2 for the fill and 1 for the text.
            If iTeam = 0 Then
                .bdr_message.BorderBrush = New SolidColorBrush(GetTeamColorR(glGA(glData.RTSGame).Team(iTeam).id, 3))
            Else
                .bdr_message.BorderBrush = New SolidColorBrush(GetTeamColor(glGA(glData.RTSGame).Team(iTeam).id, 3))
            End If
            .bdr_message.CornerRadius = New CornerRadius(6, 6, 6, 6)
            If iTeam = 0 Then
                .bdr_message.Background = New SolidColorBrush(GetTeamColorR(glGA(glData.RTSGame).Team(iTeam).id, 2))
            Else
                .bdr_message.Background = New SolidColorBrush(GetTeamColor(glGA(glData.RTSGame).Team(iTeam).id, 2))
            End If
            .Background = Brushes.Transparent
            Dim TC As Brush
            If iTeam = 0 Then
                TC = New SolidColorBrush(GetTeamColorR(glGA(glData.RTSGame).Team(iTeam).id, 1))
            Else
                TC = New SolidColorBrush(GetTeamColor(glGA(glData.RTSGame).Team(iTeam).id, 1))
            End If

            SetGrid(g, i, 2, glSeasonW.ActualHeight / 30, "15")

            ' Team Name
            AddGridTB(g, glTeamsDB(glGA(glData.RTSGame).Team(iTeam).id).Name, TC, 0, 1, "CB", 12)
            AddGridTB(g, "Defensive Substitution", TC, 1, 1, "CB", 12)

            ' Team Logo
            Dim ss As String = fGetTeamLogo(glGA(glData.RTSGame).Team(iTeam).id)
            If ss <> "" Then
                Try
                    Dim imgBmp As New Imaging.BitmapImage(New Uri(glUserPath & "pictures\logos\" & ss))
                    Dim Picture As New Image()
                    With Picture
                        .Source = imgBmp
                        .Margin = New Thickness(1)
                        .Height = glSeasonW.ActualHeight / 30 * 1.9
                        ' The logo sits beside the two title rows, spanning rows 0 and 1.
                        System.Windows.Controls.Grid.SetRowSpan(Picture, 2)
                        g.Children.Add(Picture)
                    End With
                Catch
                    ' A logo that fails to load only produces a notice, and the dialog is still
                    ' shown without it.
                    MsgBox("Picture file error: " & glUserPath & "pictures\logos\" & ss)
                End Try
            End If

            g.Margin = New Thickness(4)
            g.VerticalAlignment = VerticalAlignment.Center
            g.Background = Brushes.Transparent
            For i2 = 0 To UBound(sa)
                ' Substitution lines fill column 1 from row 2 downwards, below the team name and
                ' the title.
                AddGridTB(g, sa(i2), TC, 2 + i2, 1, "C", 12, 1, 99)
            Next

            g.Children.Add(AddPrintButton(" Close ", 3, 99, 1))
        End With

        msg.ShowDialog()
    End Sub

    ''' <summary>
    ''' Both closers need msg to have been set by an earlier display call. Before that it is
    ''' Nothing, and Close throws a NullReferenceException.
    ''' </summary>
    Public Sub CloseMessageDialog()
        glData.ReturnCode = "Close"
        msg.Close()
    End Sub
    Public Sub ContinueUD()
        glData.ReturnCode = ""
        msg.Close()
    End Sub

End Module
