Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

''' <summary>
''' Player bio cards and the ballpark card toggle on the game screen.
''' </summary>
Module Display_GamePC

    ''' <summary>
    ''' MouseDown on the game screen's batter or pitcher card (Tag "0:B:id" with a glBattersDB
    ''' index, "0:P:id" with a glPitchersDB index): shows the player's bio card on the field (a
    ''' Border tagged "PC"); a click on it puts the cards back (ClearFieldPC).
    ''' </summary>
    Public Sub GamePlayerCard(sender As Object, e As MouseButtonEventArgs)
        ' The card handlers are added on every redraw; handling the click stops the repeats.
        e.Handled = True
        If glGame(glData.RTSGame).Auto Then Exit Sub
        Dim s() As String = Split(CStr(CType(sender, FrameworkElement).Tag), ":")
        If UBound(s) < 2 Then Exit Sub
        ClearFieldPCLite()

        Dim iID As Integer = Val(s(2))
        Dim iUID As Integer, iTeam As Integer, sHand As String
        If s(1) = "P" Then
            iUID = glPitchersDB(iID).UID
            iTeam = glPitchersDB(iID).Team
            sHand = "Throws: " & Mid("RL", Math.Max(1, Math.Min(2, glPitchersDB(iID).Throws)), 1)
        Else
            iUID = glBattersDB(iID).UID
            iTeam = glBattersDB(iID).Team
            sHand = "Bats: " & Mid("RLB", Math.Max(1, Math.Min(3, glBattersDB(iID).Bats)), 1)
        End If
        Dim bio As c_Bio = GetBio(iUID)

        Dim h As Single = glSeasonW.ActualHeight / 35
        Dim bdr As New Border
        With bdr
            .Tag = "PC"
            .Background = Brushes.White
            .BorderBrush = New SolidColorBrush(glColours.Background)
            .BorderThickness = New Thickness(3)
            .CornerRadius = New CornerRadius(6)
            .Padding = New Thickness(6)
            .Width = glSeasonW.cnvField.ActualWidth / 2.5
        End With
        Dim g As New Grid
        SetGrid(g, 7, 2, h, "13")
        bdr.Child = g

        Dim sPic As String = fGetPPic(iUID, iTeam)
        If sPic <> "" Then
            Try
                Dim im As New Image
                im.Source = New BitmapImage(New Uri(sPic))
                im.MaxHeight = h * 6
                im.Margin = New Thickness(2)
                Grid.SetRow(im, 1)
                Grid.SetRowSpan(im, 6)
                g.Children.Add(im)
            Catch
                MsgBox("Picture file error: " & sPic)
            End Try
        End If

        AddGridTB(g, fGetFullName(iUID), Brushes.Black, 0, 0, "CB", 14, 1, 2)
        If iTeam > 0 Then AddGridTB(g, fGetNameT(iTeam), Brushes.Black, 1, 1, "L", 12)
        If bio IsNot Nothing Then
            With bio
                If .p_Nickname <> "" Then AddGridTB(g, """" & Trim(.p_Nickname) & """", Brushes.Black, 2, 1, "LI", 11)
                If .b_Year > 0 Then
                    AddGridTB(g, "Born: " & fGetDateG(Math.Max(1, .b_Day), Math.Max(1, .b_Month), .b_Year), Brushes.Black, 3, 1, "L.", 11)
                    Dim sPlace As String = Trim(.b_City)
                    If Trim(.b_State) <> "" Then sPlace &= ", " & Trim(.b_State)
                    If Trim(.b_Country) <> "" Then sPlace &= ", " & Trim(.b_Country)
                    AddGridTB(g, sPlace, Brushes.Black, 4, 1, "L.", 11)
                End If
                If .p_Height > 0 Then AddGridTB(g, Format(.p_Height \ 12, "") & "' " & Format(.p_Height Mod 12, "") & """  " & Format(.p_Weight, "") & " lb", Brushes.Black, 5, 1, "L", 11)
            End With
        End If
        AddGridTB(g, sHand, Brushes.Black, 6, 1, "L", 11)

        AddHandler bdr.MouseDown, AddressOf ClearFieldPC
        Try
            If glUserOptions.ToolTips Then bdr.ToolTip = GetToolTip("Left-Click", "Close player bio card")
        Catch
        End Try
        bdr.SetValue(Canvas.LeftProperty, glSeasonW.cnvField.ActualWidth / 2 - bdr.Width / 2)
        bdr.SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualHeight * 0.1)
        Panel.SetZIndex(bdr, 999)
        glSeasonW.cnvField.Children.Add(bdr)
    End Sub

    ''' <summary>
    ''' Right-click on the ballpark card, or on the fielding side's lineup card standing in for it:
    ''' swaps the two.
    ''' </summary>
    Public Sub ToggleBP(sender As Object, e As MouseButtonEventArgs)
        If e.ChangedButton <> MouseButton.Right Then Exit Sub
        ' The card handlers are added on every redraw; handling the click stops the repeats.
        e.Handled = True
        If glSeasonW.bdr_Lineup1.Visibility = Visibility.Visible Then
            glSeasonW.bdr_Lineup1.Visibility = Visibility.Collapsed
            ShowCorrectBallPark()
        Else
            glSeasonW.bdr_BallparkCard.Visibility = Visibility.Collapsed
            glSeasonW.bdr_BallparkCard2D6.Visibility = Visibility.Collapsed
            glSeasonW.bdr_Lineup1.Visibility = Visibility.Visible
        End If
    End Sub

End Module
