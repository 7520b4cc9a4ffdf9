Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows.Shapes

''' <summary>
''' The field on the game screen: the diamond drawn on cnvField and the tokens that RegisterNames
''' put there (FS_ fielders, F_ name plates, IF_ infield depth, BF, BRS_ batter and runners, BRST_
''' steal marks), plus the fielding side's option buttons (stk_pitchoptions).
''' </summary>
Module Display_Field

    ''' <summary>Infield depth for Infield values 0 (normal), 1 (double-play depth) and 2 (drawn in).</summary>
    Private ReadOnly mIF() As String = {"N", "DP", "IN"}
    ''' <summary>True while the three infield depth buttons are open among the pitching options.</summary>
    Private mShowIF As Boolean = False

    ''' <summary>
    ''' Draws the diamond (tagged "Field", which ClearFieldChildren keeps) and sets the points the
    ''' tokens and the runner animation use: glAnim.Bases 0 to 3 (4 is home again) are base centres,
    ''' glAnim.FieldPos 1 to 9 the centre X and top Y of each fielder's token.
    ''' </summary>
    Public Sub DrawField()
        Dim cnv As Canvas = glSeasonW.cnvField
        RemoveTagged("Field")

        Dim W As Double = cnv.ActualWidth
        Dim H As Double = cnv.ActualHeight
        glAnim.CanvasHeight = H
        ' d is both the across and the up distance from home to first base.
        Dim d As Double = H * 0.2
        Dim hX As Double = W / 2
        Dim hY As Double = H * 0.88
        Dim tok As Double = H / 20

        glAnim.Bases(0) = New Point(hX, hY)
        glAnim.Bases(1) = New Point(hX + d, hY - d)
        glAnim.Bases(2) = New Point(hX, hY - d * 2)
        glAnim.Bases(3) = New Point(hX - d, hY - d)
        glAnim.Bases(4) = glAnim.Bases(0)

        ' Fielder centres in units of d from home plate: across (right positive) and up.
        Dim fX() As Double = {0, 0, 0, 1.05, 0.55, -1.05, -0.55, -1.9, 0, 1.9}
        Dim fY() As Double = {0, 1, -0.2, 1.25, 1.9, 1.25, 1.9, 2.9, 3.5, 2.9}
        For i As Integer = 1 To 9
            glAnim.FieldPos(i) = New Point(hX + fX(i) * d, hY - fY(i) * d - tok / 2)
        Next

        'Infield dirt
        Dim dirt As New Polygon
        With dirt
            .Points = New PointCollection From {New Point(hX, hY + tok), New Point(hX + d * 1.3, hY - d * 1.05), New Point(hX, hY - d * 2.6), New Point(hX - d * 1.3, hY - d * 1.05)}
            .Fill = New SolidColorBrush(Color.FromRgb(160, 110, 60))
            .Opacity = 0.5
        End With
        AddFieldShape(dirt)

        'Foul lines run from home to the edges of the canvas.
        AddFieldShape(NewLine(hX, hY, hX - hY, 0))
        AddFieldShape(NewLine(hX, hY, hX + hY, 0))

        'Base paths
        Dim paths As New Polygon
        With paths
            .Points = New PointCollection From {glAnim.Bases(0), glAnim.Bases(1), glAnim.Bases(2), glAnim.Bases(3)}
            .Stroke = Brushes.White
            .StrokeThickness = 2
        End With
        AddFieldShape(paths)

        'Mound
        Dim mound As New Ellipse
        With mound
            .Width = tok
            .Height = tok
            .Fill = New SolidColorBrush(Color.FromRgb(160, 110, 60))
            .SetValue(Canvas.LeftProperty, hX - tok / 2)
            .SetValue(Canvas.TopProperty, hY - d - tok / 2)
        End With
        AddFieldShape(mound)

        'Bases and home plate
        For i As Integer = 0 To 3
            Dim b As New Rectangle
            With b
                .Width = tok / 3
                .Height = tok / 3
                .Fill = Brushes.White
                .RenderTransformOrigin = New Point(0.5, 0.5)
                .RenderTransform = New RotateTransform(45)
                .SetValue(Canvas.LeftProperty, glAnim.Bases(i).X - tok / 6)
                .SetValue(Canvas.TopProperty, glAnim.Bases(i).Y - tok / 6)
            End With
            AddFieldShape(b)
        Next
    End Sub

    Private Function NewLine(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Line
        Dim l As New Line
        l.X1 = x1 : l.Y1 = y1 : l.X2 = x2 : l.Y2 = y2
        l.Stroke = Brushes.White
        l.StrokeThickness = 2
        Return l
    End Function

    Private Sub AddFieldShape(s As Shape)
        s.Tag = "Field"
        s.SnapsToDevicePixels = True
        s.IsHitTestVisible = False
        Panel.SetZIndex(s, -50)
        glSeasonW.cnvField.Children.Add(s)
    End Sub

    ''' <summary>Removes every child of the field canvas carrying this Tag.</summary>
    Private Sub RemoveTagged(sTag As String)
        With glSeasonW.cnvField.Children
            For i As Integer = .Count - 1 To 0 Step -1
                Dim fe As FrameworkElement = TryCast(.Item(i), FrameworkElement)
                If fe IsNot Nothing AndAlso CStr(fe.Tag) = sTag Then .RemoveAt(i)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Removes what the plays put on the field canvas: pop-ups, charts, option markers and sub
    ''' panels (unnamed elements). The named tokens, the diamond and the pictures (ClearFieldPictures
    ''' removes those) stay. bKeepBallpark leaves the ballpark board (bdr_ballpark) showing. Unless
    ''' bTokensSet (the caller has just placed the tokens itself), the fielders hidden under a
    ''' pop-up (pitch.FieldShow) are shown again.
    ''' </summary>
    Public Sub ClearFieldChildren(Optional ByVal bKeepBallpark As Boolean = False, Optional ByVal bTokensSet As Boolean = False)
        With glSeasonW.cnvField.Children
            For i As Integer = .Count - 1 To 0 Step -1
                Dim fe As FrameworkElement = TryCast(.Item(i), FrameworkElement)
                If fe IsNot Nothing AndAlso fe.Name = "" AndAlso Not TypeOf fe Is Image Then
                    If CStr(fe.Tag) <> "Field" Then .RemoveAt(i)
                End If
            Next
        End With
        If Not bKeepBallpark Then
            Dim bp As Border = glSeasonW.FindName("bdr_ballpark")
            If bp IsNot Nothing Then bp.Visibility = Visibility.Collapsed
        End If
        If Not bTokensSet And glGame(glData.RTSGame).pitch IsNot Nothing Then
            If glGame(glData.RTSGame).pitch.FieldShow <> "" Then
                For Each c As Char In glGame(glData.RTSGame).pitch.FieldShow
                    glSeasonW.FindName("FS_" & c).visibility = Visibility.Visible
                Next
                glGame(glData.RTSGame).pitch.FieldShow = ""
            End If
        End If
    End Sub

    ''' <summary>Removes the bunt and re-roll charts (Tag "Bunt") from the field.</summary>
    Public Sub ClearFieldTable()
        If glGame(glData.RTSGame).Auto Then Exit Sub
        RemoveTagged("Bunt")
    End Sub

    ''' <summary>
    ''' The field as it stands before a pitch: the fielding side at their positions with name plate
    ''' and rating, the infield depth, the pitcher's batters faced, the batter and the runners with
    ''' their speed, the steal marks, and the fielding side's option buttons.
    ''' </summary>
    Public Sub UpdateFieldAB()
        If glGame(glData.RTSGame).Auto Then Exit Sub
        Dim iField As Integer = 1 - glGame(glData.RTSGame).Bat
        Dim tok As Double = glSeasonW.cnvField.ActualHeight / 20
        Dim plateW As Double = glSeasonW.cnvField.ActualWidth / 9

        For i As Integer = 1 To 9
            Dim xF As Border = glSeasonW.FindName("FS_" & Format(i, "0"))
            xF.Visibility = Visibility.Visible
            xF.Opacity = 1
            xF.Background = TeamBrush(iField, False)
            xF.BorderBrush = TeamBrush(iField, True)
            xF.BorderThickness = New Thickness(2)
            xF.SetValue(Canvas.LeftProperty, glAnim.FieldPos(i).X - xF.Width / 2)
            xF.SetValue(Canvas.TopProperty, glAnim.FieldPos(i).Y)
            Dim tFS As TextBlock = glSeasonW.FindName("tFS_" & Format(i, "0"))
            tFS.Text = fGetFieldPosShort(i, True)
            tFS.Foreground = TeamBrush(iField, True)

            'Name plate under the token
            Dim fP As Border = glSeasonW.FindName("F_" & Format(i, "0"))
            fP.Width = plateW
            fP.Height = tok * 0.6
            fP.Background = New SolidColorBrush(Colors.Black) With {.Opacity = 0.5}
            fP.SetValue(Canvas.LeftProperty, glAnim.FieldPos(i).X - plateW / 2)
            fP.SetValue(Canvas.TopProperty, glAnim.FieldPos(i).Y + tok)
            fP.Visibility = Visibility.Visible
            Dim tF As TextBlock = glSeasonW.FindName("tF_" & Format(i, "0"))
            tF.Text = ""
            If glGame(glData.RTSGame).Team(iField).Field(i) > 0 Then tF.Text = Trim(fGetFielderName(i))
            tF.Foreground = Brushes.White
            tF.FontSize = GetFontSize(10, False)
            tF.FontWeight = FontWeights.Bold
            tF.TextAlignment = TextAlignment.Center
            tF.VerticalAlignment = VerticalAlignment.Center

            'Fielding rating under the plate: defence, with the arm for the catcher and outfield
            Dim tR As TextBlock = glSeasonW.FindName("tRFS_" & Format(i, "0"))
            tR.Text = ""
            If glGame(glData.RTSGame).Team(iField).Field(i) > 0 Then
                tR.Text = Format(fGetFielderDef(i), "")
                Select Case i
                    Case 2, 7, 8, 9
                        tR.Text &= "-(" & fGetArmString(fGetFielderArm(i)) & ")"
                End Select
            End If
            tR.Width = plateW
            tR.TextAlignment = TextAlignment.Center
            tR.Foreground = Brushes.White
            tR.FontSize = GetFontSize(9, False)
            tR.SetValue(Canvas.LeftProperty, glAnim.FieldPos(i).X - plateW / 2)
            tR.SetValue(Canvas.TopProperty, glAnim.FieldPos(i).Y + tok * 1.6)
            tR.Visibility = Visibility.Visible

            glSeasonW.FindName("tNFS_" & Format(i, "0")).visibility = Visibility.Hidden

            'Infield depth, for the four infielders only
            Dim xIF As Border = glSeasonW.FindName("IF_" & Format(i, "0"))
            If i >= 3 And i <= 6 Then
                xIF.Background = TeamBrush(iField, True)
                xIF.BorderBrush = TeamBrush(iField, False)
                xIF.BorderThickness = New Thickness(2)
                Dim tIF As TextBlock = glSeasonW.FindName("tIF_" & Format(i, "0"))
                tIF.Text = mIF(glGame(glData.RTSGame).Team(iField).Infield(i))
                tIF.Foreground = TeamBrush(iField, False)
                If i = 3 Or i = 4 Then
                    xIF.SetValue(Canvas.LeftProperty, glAnim.FieldPos(i).X - xIF.Width * 1.6)
                Else
                    xIF.SetValue(Canvas.LeftProperty, glAnim.FieldPos(i).X + xIF.Width * 0.6)
                End If
                xIF.SetValue(Canvas.TopProperty, glAnim.FieldPos(i).Y)
                xIF.Visibility = Visibility.Visible
                xIF.Opacity = 1
                Try
                    If glUserOptions.ToolTips Then xIF.ToolTip = GetToolTip("Left-Click", "Infield: Normal, Double Play depth, In", "", "")
                Catch
                End Try
            Else
                xIF.Visibility = Visibility.Hidden
            End If
        Next

        'Batters faced by the pitcher
        Dim xBF As Border = glSeasonW.FindName("BF")
        xBF.Visibility = Visibility.Visible
        xBF.Opacity = 1
        xBF.BorderBrush = Brushes.White
        xBF.BorderThickness = New Thickness(2)
        xBF.Background = Brushes.Green
        xBF.SetValue(Canvas.LeftProperty, glAnim.FieldPos(1).X + xBF.Width)
        xBF.SetValue(Canvas.TopProperty, glAnim.FieldPos(1).Y)
        Dim tBF As TextBlock = glSeasonW.FindName("tBF")
        tBF.Text = Format(fGetBF(glGame(glData.RTSGame).Team(iField).PitcherUp, iField), "")
        tBF.Foreground = Brushes.White
        tBF.FontSize = GetFontSize(11, False)

        DrawBaseRunners(False)
        ShowInfieldOptions(0)
    End Sub

    ''' <summary>
    ''' Redraws the runners after a throwing error in manual input: the runners where the play left
    ''' them (glGame.Bases), with no batter at the plate and no steal marks.
    ''' </summary>
    Public Sub DrawBaseRunnersError()
        If glGame(glData.RTSGame).Auto Then Exit Sub
        DrawBaseRunners(True)
    End Sub

    ''' <summary>
    ''' Batter (slot 0, beside the plate on his batting side) and runners on 1 to 3 with their speed
    ''' and name; bError leaves the plate empty and draws no steal marks.
    ''' </summary>
    Private Sub DrawBaseRunners(bError As Boolean)
        Dim iBat As Integer = glGame(glData.RTSGame).Bat
        Dim plateW As Double = glSeasonW.cnvField.ActualWidth / 9
        For i As Integer = 0 To 3
            glSeasonW.FindName("BR_" & Format(i, "0")).visibility = Visibility.Hidden
            glSeasonW.FindName("gBR_" & Format(i, "0")).visibility = Visibility.Hidden
            glSeasonW.FindName("tRBRS_" & Format(i, "0")).visibility = Visibility.Hidden
            Dim xF As Border = glSeasonW.FindName("BRS_" & Format(i, "0"))
            Dim tN As TextBlock = glSeasonW.FindName("tNBRS_" & Format(i, "0"))
            Dim iLine As Integer
            If i = 0 Then
                iLine = glGame(glData.RTSGame).Team(iBat).Lineup(glGame(glData.RTSGame).Team(iBat).BatterUp)
                If bError Then iLine = 0
            Else
                iLine = glGame(glData.RTSGame).Bases(i)
            End If

            If iLine > 0 Then
                Dim r As c_BattersG = glGame(glData.RTSGame).glTeam(iBat).BatRoster(glGA(glData.RTSGame).Team(iBat).BatStats(iLine).id)
                xF.Background = TeamBrush(iBat, False)
                xF.BorderBrush = TeamBrush(iBat, True)
                xF.BorderThickness = New Thickness(2)
                Dim tS As TextBlock = glSeasonW.FindName("tBRS_" & Format(i, "0"))
                tS.Text = " " & Format(r.Speed, "") & " "
                tS.Foreground = TeamBrush(iBat, True)
                Dim p As Point = GetBasePoint(i)
                If i = 0 Then
                    Select Case fGetBatterHand()
                        Case 1 : p.X -= xF.Width
                        Case 2 : p.X += xF.Width
                    End Select
                End If
                xF.SetValue(Canvas.LeftProperty, p.X)
                xF.SetValue(Canvas.TopProperty, p.Y)
                xF.Visibility = Visibility.Visible
                xF.Opacity = 1

                tN.Width = plateW
                tN.Text = glUIDDB(r.UID).sNameF
                tN.TextAlignment = TextAlignment.Center
                tN.Foreground = Brushes.White
                tN.FontWeight = FontWeights.Bold
                tN.FontSize = GetFontSize(11, False)
                tN.SetValue(Canvas.LeftProperty, p.X + xF.Width / 2 - plateW / 2)
                If i = 0 Then
                    tN.SetValue(Canvas.TopProperty, p.Y + xF.Height)
                Else
                    tN.SetValue(Canvas.TopProperty, p.Y - xF.Height * 0.75)
                End If
                tN.Visibility = Visibility.Visible
                tN.Opacity = 1
            Else
                xF.Visibility = Visibility.Hidden
                tN.Visibility = Visibility.Hidden
            End If

            If i > 0 Then
                'Steal mark: a runner who may go shows S, or his steal rating once sent.
                Dim bS As Border = glSeasonW.FindName("BRST_" & Format(i, "0"))
                Dim tS As TextBlock = glSeasonW.FindName("tBRST_" & Format(i, "0"))
                Dim bCan As Boolean = fManualSteal() Or glGame(glData.RTSGame).Steal.PH(i) Or (i = 1 And glGame(glData.RTSGame).Steal.CanCancel1st)
                If iLine > 0 And Not bError And bCan And fCanISteal(i) Then
                    Dim p As Point = GetBasePoint(i)
                    bS.SetValue(Canvas.LeftProperty, p.X)
                    bS.SetValue(Canvas.TopProperty, p.Y + bS.Height)
                    If glGame(glData.RTSGame).Steal.StealCode(i) <> "" Then
                        tS.Text = glGame(glData.RTSGame).Steal.StealCode(i)
                        bS.Background = Brushes.Yellow
                        tS.Foreground = Brushes.Black
                    Else
                        tS.Text = "S"
                        bS.Background = New SolidColorBrush(Colors.Black) With {.Opacity = 0.5}
                        tS.Foreground = Brushes.White
                    End If
                    bS.BorderBrush = Brushes.White
                    bS.Visibility = Visibility.Visible
                    Try
                        If glUserOptions.ToolTips Then bS.ToolTip = GetToolTip("Left-Click", "Send or hold the runner", "", "")
                    Catch
                    End Try
                Else
                    bS.Visibility = Visibility.Hidden
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Team colours as the tokens use them: team 0 takes colour set 1 and team 1 set 0.
    ''' </summary>
    Private Function TeamBrush(iTeam As Integer, bFore As Boolean) As SolidColorBrush
        Dim lColor As Long
        If bFore Then
            lColor = glTeamsDB(glGA(glData.RTSGame).Team(iTeam).id).ForeColour(1 - iTeam)
        Else
            lColor = glTeamsDB(glGA(glData.RTSGame).Team(iTeam).id).BackColour(1 - iTeam)
        End If
        Return New SolidColorBrush(Color.FromRgb(fRGB_R(lColor), fRGB_G(lColor), fRGB_B(lColor)))
    End Function

    ''' <summary>
    ''' Puts the picture of a fielder who took part in the play above his token; ClearFieldPictures
    ''' removes it when the next pitch starts.
    ''' </summary>
    Public Sub ShowFieldPic(ByVal iFielder As Integer)
        If glGame(glData.RTSGame).Auto Then Exit Sub
        Dim iField As Integer = 1 - glGame(glData.RTSGame).Bat
        If glGame(glData.RTSGame).Team(iField).Field(iFielder) = 0 Then Exit Sub
        Dim s As String = fGetPPic(fGetFielderID(iField, iFielder).UID, glGA(glData.RTSGame).Team(iField).id)
        If s = "" Then Exit Sub
        Dim tok As Double = glSeasonW.cnvField.ActualHeight / 20
        Try
            Dim im As New Image
            With im
                .Source = New BitmapImage(New Uri(s))
                .Height = tok * 2
                .SetValue(Canvas.LeftProperty, glAnim.FieldPos(iFielder).X - tok)
                .SetValue(Canvas.TopProperty, glAnim.FieldPos(iFielder).Y - tok * 2)
            End With
            Panel.SetZIndex(im, 3)
            glSeasonW.cnvField.Children.Add(im)
        Catch
            MsgBox("Picture file error: " & s)
        End Try
    End Sub

    ''' <summary>
    ''' The fielding side sets its infield while no pitch is under way, when it is not left to the
    ''' computer (and, over a network, only on the fielding side's computer).
    ''' </summary>
    Private Function fCanSetInfield() As Boolean
        If glGame(glData.RTSGame).Auto Or glGA(glData.RTSGame).Over Then Return False
        If glGame(glData.RTSGame).AutoOptions.AutoDecide(1 - glGame(glData.RTSGame).Bat) Then Return False
        If glInternet.Connected And Not AmIFieldingTeam() Then Return False
        Return True
    End Function

    ''' <summary>
    ''' MouseDown on an infielder's depth mark (IF_n or its text, Tag n): moves that infielder
    ''' through normal, double-play depth and drawn in.
    ''' </summary>
    Public Sub InfieldChanged(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        If glData.Lock Then Exit Sub
        If Not fCanSetInfield() Then Exit Sub
        Dim iPos As Integer = Val(CType(sender, FrameworkElement).Tag)
        If iPos < 3 Or iPos > 6 Then Exit Sub
        With glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat)
            .Infield(iPos) += 1
            If .Infield(iPos) > 2 Then .Infield(iPos) = 0
        End With
        UpdateFieldAB()
    End Sub

    ''' <summary>
    ''' The fielding side's buttons in stk_pitchoptions: its logo (or team button), IBB and the
    ''' infield depth for all four infielders. Opacity works as in ShowOptionIcons.
    ''' </summary>
    Public Sub ShowInfieldOptions(ByVal Opacity As Single)
        If glGame(glData.RTSGame).Auto Then Exit Sub
        Dim iField As Integer = 1 - glGame(glData.RTSGame).Bat
        If glUserOptions.AutoHideIcons = False Then Opacity = 1
        Dim IWidth As Integer = glSeasonW.ActualWidth / 30
        glSeasonW.stk_pitchoptions.Children.Clear()
        If glInternet.Connected Then
            If AmIBattingTeam() Then Exit Sub
        End If

        Dim im As String = fGetTeamLogo(glGA(glData.RTSGame).Team(iField).id, "")
        If im <> "" Then
            Try
                Dim Img As New Image
                With Img
                    .Source = New BitmapImage(New Uri(glUserPath & "pictures\logos\" & im))
                    .Margin = New Thickness(1)
                    .Height = glSeasonW.ActualHeight / 25
                    AddHandler .MouseEnter, AddressOf PitchEnter
                    AddHandler .MouseDown, AddressOf Display_SubsNew.ShowFullSubs
                    Try
                        If glUserOptions.ToolTips Then .ToolTip = GetToolTip("Substitutions", "Left click to make fielding team substitutions.", "", "")
                    Catch
                    End Try
                End With
                glSeasonW.stk_pitchoptions.Children.Add(Img)
            Catch
                MsgBox("Picture file error: " & glUserPath & "pictures\logos\" & im)
            End Try
        Else
            glSeasonW.stk_pitchoptions.Children.Add(TeamButton(iField))
        End If

        If BlockDice() = False And glGA(glData.RTSGame).Over = False Then
            ' The intentional walk is the fielding side's call (fIBB asks its AutoAtBat).
            If glGame(glData.RTSGame).AutoOptions.AutoAtBat(iField) = False Then
                glSeasonW.stk_pitchoptions.Children.Add(AddButton("IBB", "6", 22, 0, 0, True, glGame(glData.RTSGame).ThisPBP.IBB, False, False, Opacity, False, IWidth))
            End If
            If fCanSetInfield() Then
                glSeasonW.stk_pitchoptions.Children.Add(AddButton("IF", "7", 22, 0, 0, True, mShowIF, False, False, Opacity, False, IWidth))
                If mShowIF Then
                    For v As Integer = 0 To 2
                        Dim bAll As Boolean = True
                        For p As Integer = 3 To 6
                            If glGame(glData.RTSGame).Team(iField).Infield(p) <> v Then bAll = False
                        Next
                        glSeasonW.stk_pitchoptions.Children.Add(AddButton(mIF(v), Format(10 + v, ""), 2, 0, 0, True, bAll, False, False, Opacity, False, IWidth))
                    Next
                End If
            End If
        End If

        Dim ih As Integer = glSeasonW.ActualHeight / 25
        glSeasonW.stk_pitchoptions.SetValue(Canvas.RightProperty, 5.0)
        glSeasonW.stk_pitchoptions.SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualHeight - glSeasonW.grd_dice.Height * 1.1 - ih)
        glSeasonW.stk_pitchoptions.Visibility = Visibility.Visible
    End Sub

    ''' <summary>
    ''' AddButton types 2 and 22: IBB (Tag 6) toggles the intentional walk, IF (Tag 7) opens the
    ''' depth buttons, and Tags 10 to 12 set all four infielders to normal, DP depth or in.
    ''' </summary>
    Public Sub IF_Click(sender As Object, e As RoutedEventArgs)
        e.Handled = True
        If glData.Lock Then Exit Sub
        Dim iTag As Integer = Val(CType(sender, FrameworkElement).Tag)
        Select Case iTag
            Case 6
                ' The batting options' toggle: IBB clears the bunt and the hit and run.
                Display_Dice.OnBatOption_Click(sender, e)
            Case 7
                mShowIF = Not mShowIF
            Case 10 To 12
                For p As Integer = 3 To 6
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(p) = iTag - 10
                Next
                mShowIF = False
                UpdateFieldAB()
        End Select
        ShowInfieldOptions(1)
    End Sub

End Module
