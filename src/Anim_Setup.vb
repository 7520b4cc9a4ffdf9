' Lays out the baseball field animation on the season window's field canvas and resets it between
' uses. CreateAnimation sizes, shapes and positions the fielder, infield-label, BF and base-runner
' tokens, using one twentieth of the canvas height as the unit, so it only gives useful sizes once
' the canvas has been laid out. SetAnimation resets the animation state: it calls SetUpAnimation
' to colour and place the tokens for the current game's fielding and batting teams, then
' ClearAnimation to hide the transient pieces, then resets glAnim's runner bookkeeping. Every
' element is reached by name through FindName and late-bound Object variables, so each named
' element must exist in the window. DrawGridLines overlays a labelled 20×20 grid whose cells match
' that token size unit.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes

Module Anim_Setup
    ''' <summary>
    ''' One-time styling pass: the size and position of every token derive from
    ''' cnvField.ActualHeight, which WPF reports as 0 before layout, so calling this too early
    ''' yields zero-sized tokens.
    ''' </summary>
    Public Sub CreateAnimation()
        Dim iToken As Integer, xValue As Single = 1
        Dim iRunner As Integer
        ' Timings scale linearly with the user's animation speed option, e.g. animspeed 1.5 gives
        ' BaseRunSpeed 300 and PitchTime 150.
        glAnim.BaseRunSpeed = 200 * glUserOptions.animspeed
        glAnim.PitchTime = 100 * glUserOptions.animspeed
        ' Declared as Object so property sets are resolved at run time; if FindName finds no
        ' element it returns Nothing and the next member access throws.
        Dim xF As Object = Nothing
        Dim xT As Object = Nothing
        For iToken = 1 To 9
            xF = glSeasonW.FindName("FS_" & Format(iToken, "0"))
            xF.CornerRadius = New CornerRadius(14)
            ' Tokens are square with side ActualHeight/20, e.g. a 600-pixel-high canvas gives
            ' 30×30 tokens.
            xF.Height = glSeasonW.cnvField.ActualHeight / 20
            xF.Width = glSeasonW.cnvField.ActualHeight / 20
            ' BorderWidth is overwritten on every assignment in this method; the last one is the
            ' BF token, so it ends as ActualHeight/20.
            glAnim.BorderWidth = xF.Width
            xT = glSeasonW.FindName("tFS_" & Format(iToken, "0"))
            xT.text = fGetFieldPosShort(iToken, True)
            xT.TextAlignment = TextAlignment.Center
            xT.HorizontalAlignment = HorizontalAlignment.Center
            xT.VerticalAlignment = VerticalAlignment.Center
            xT.FontSize = GetFontSize(14, False)
            xT.FontWeight = FontWeights.Bold
            xT = Nothing
            xT = glSeasonW.FindName("tIF_" & Format(iToken, "0"))
            xT.TextAlignment = TextAlignment.Center
            xT.HorizontalAlignment = HorizontalAlignment.Center
            xT.VerticalAlignment = VerticalAlignment.Center
            xT.FontSize = GetFontSize(12, False)
            xT.FontWeight = FontWeights.Bold
            ' The tag holds the fielder number as text, "1" to "9", and the matching IF_ border
            ' gets the same tag below.
            xT.tag = Format(iToken, "0")
            xT = Nothing
            'Set base start point
            xF.SetValue(Canvas.LeftProperty, glAnim.FieldPos(iToken).X - xF.Width / 2)
            xF.SetValue(Canvas.TopProperty, glAnim.FieldPos(iToken).Y)
            xF = Nothing

            ' The companion IF_ token is 10% wider and sits to the right of the fielder. With
            ' height 20 it is 22 wide, and its Left is X + 12.1, while the FS_ token spans X − 10
            ' to X + 10.
            Dim xIF As Object = glSeasonW.FindName("IF_" & Format(iToken, "0"))
            xIF.CornerRadius = New CornerRadius(14)
            xIF.Height = glSeasonW.cnvField.ActualHeight / 20
            xIF.Width = glSeasonW.cnvField.ActualHeight / 20 * 1.1
            xIF.tag = Format(iToken, "0")
            glAnim.BorderWidth = xIF.Width
            xT = glSeasonW.FindName("tIF_" & Format(iToken, "0"))
            ' The label starts empty, so the IF_ token shows no text until something fills it.
            xT.text = ""
            xT.TextAlignment = TextAlignment.Center
            xT.HorizontalAlignment = HorizontalAlignment.Center
            xT.VerticalAlignment = VerticalAlignment.Center
            xT.FontSize = GetFontSize(14, False)
            xT.FontWeight = FontWeights.Bold
            xT = Nothing
            xIF.SetValue(Canvas.LeftProperty, glAnim.FieldPos(iToken).X + xIF.Width / 2 * 1.1)
            xIF.SetValue(Canvas.TopProperty, glAnim.FieldPos(iToken).Y)
            xIF = Nothing
        Next iToken
        ' BF is placed one token width to the right of fielder 1's position, on the same row.
        xF = glSeasonW.FindName("BF")
        xF.CornerRadius = New CornerRadius(14)
        xF.Height = glSeasonW.cnvField.ActualHeight / 20
        xF.Width = glSeasonW.cnvField.ActualHeight / 20
        glAnim.BorderWidth = xF.Width
        xT = glSeasonW.FindName("tBF")
        xT.TextAlignment = TextAlignment.Center
        xT.HorizontalAlignment = HorizontalAlignment.Center
        xT.VerticalAlignment = VerticalAlignment.Center
        xT.FontWeight = FontWeights.Bold
        xT = Nothing
        xF.SetValue(Canvas.LeftProperty, glAnim.FieldPos(1).X + xF.Width)
        xF.SetValue(Canvas.TopProperty, glAnim.FieldPos(1).Y)
        xF = Nothing
        ' Slot 0 is the batter and slots 1 to 3 are the bases, matching the Pinch Hitter and Pinch
        ' Runner tooltips that SetUpAnimation assigns.
        For iRunner = 0 To 3
            xF = glSeasonW.FindName("BRS_" & Format(iRunner, "0"))
            xF.CornerRadius = New CornerRadius(0)
            xF.BorderThickness = New Thickness(3)
            xT = glSeasonW.FindName("tBRS_" & Format(iRunner, "0"))
            xT.TextAlignment = TextAlignment.Center
            xT.HorizontalAlignment = HorizontalAlignment.Center
            xT.VerticalAlignment = VerticalAlignment.Center
            xT.FontSize = GetFontSize(14, False)
            xT.FontWeight = FontWeights.Bold
            xT = Nothing

            xF.Width = glSeasonW.cnvField.ActualHeight / 20
            xF.Height = glSeasonW.cnvField.ActualHeight / 20
            ' These offsets centre the square on Bases(iRunner): Left = X − w/2 and Top = Y − h/2.
            xF.SetValue(Canvas.LeftProperty, glAnim.Bases(iRunner).X - xF.Width / 2)
            xF.SetValue(Canvas.TopProperty, glAnim.Bases(iRunner).Y - xF.Height / 2)
            xF = Nothing

            ' In this block xT holds the BRST_ border and xF holds its text block, the reverse of
            ' the roles above.
            xT = glSeasonW.FindName("BRST_" & Format(iRunner, "0"))
            xT.CornerRadius = New CornerRadius(14)
            xT.BorderThickness = New Thickness(3)
            xF = glSeasonW.FindName("tBRST_" & Format(iRunner, "0"))
            xF.TextAlignment = TextAlignment.Center
            xF.HorizontalAlignment = HorizontalAlignment.Center
            xF.VerticalAlignment = VerticalAlignment.Center
            xF.FontSize = GetFontSize(14, False)
            xF.FontWeight = FontWeights.Bold
            xF = Nothing

            xT.Width = glSeasonW.cnvField.ActualHeight / 20
            xT.Height = glSeasonW.cnvField.ActualHeight / 20
            xT.SetValue(Canvas.LeftProperty, glAnim.Bases(iRunner).X - xT.Width / 2)
            ' Adding one height stacks BRST_ directly under BRS_. For a base at Y 300 and h 30,
            ' BRS_ has Top 285 and BRST_ has Top 315.
            xT.SetValue(Canvas.TopProperty, glAnim.Bases(iRunner).Y - xT.Height / 2 + xT.height)
            xT = Nothing
        Next iRunner
    End Sub
    ''' <summary>
    ''' Hides the pieces that should not show at the start of an animation: ejections, the BF token,
    ''' the IF_ labels and the tNFS_/tRFS_ texts. It then removes the image children.
    ''' </summary>
    Public Sub ClearAnimation()
        Call ClearEjections()
        glSeasonW.cnv_FieldSetup.FindName("BF").visibility = Visibility.Hidden
        For iToken = 1 To 9
            glSeasonW.cnvField.FindName("IF_" & Format(iToken, "0")).visibility = Visibility.Hidden
            glSeasonW.cnvField.FindName("tNFS_" & Format(iToken, "0")).visibility = Visibility.Hidden
            glSeasonW.cnvField.FindName("tRFS_" & Format(iToken, "0")).visibility = Visibility.Hidden
        Next iToken
        ClearFieldPictures()
    End Sub
    ''' <summary>
    ''' Removes every Image on the field canvas except those tagged "Replay". Lines, grids and other
    ''' element types are left alone.
    ''' </summary>
    Public Sub ClearFieldPictures()
        Dim cnvField As Canvas = glSeasonW.cnvField
        Dim bFound As Boolean = False
        Do
            bFound = False
            ' The scan restarts after each removal because removing a child shifts the later
            ' indices and the For bound was fixed at the start. The cost grows with the square of
            ' the child count.
            For iCtl As Integer = 0 To cnvField.Children.Count - 1
                ' Comparing full type names matches only the exact Image type, so a class derived
                ' from Image is not removed.
                If cnvField.Children(iCtl).GetType.FullName = GetType(Image).FullName Then
                    Dim imgIn As Image = cnvField.Children(iCtl)
                    ' Tag is compared late-bound as a string. An image with no Tag compares like
                    ' an empty string and is therefore removed.
                    If imgIn.Tag <> "Replay" Then
                        cnvField.Children.Remove(cnvField.Children(iCtl))
                        bFound = True
                        Exit For
                    End If
                End If
            Next iCtl
        Loop While bFound
        cnvField = Nothing
    End Sub
    ''' <summary>
    ''' Colours and places every token for the current game. Fielders take the colours of the
    ''' fielding side (Team index 1 − Bat) and runners the colours of the batting side (Team index
    ''' Bat).
    ''' </summary>
    Public Sub SetUpAnimation()
        Dim iToken As Integer
        Dim xF As Object
        For iToken = 1 To 9
            glSeasonW.cnvField.FindName("F_" & Format(iToken, "0")).visibility = Visibility.Hidden
            xF = glSeasonW.cnvField.FindName("FS_" & Format(iToken, "0"))
            xF.visibility = Visibility.Visible
            xF.opacity = 1
            Dim iser As Integer = 0
            ' iser picks which colour set to use. It is 1 when the fielding side is team 0, e.g.
            ' Bat = 1 gives fielding team 0 and iser = 1.
            If 1 - glGame(glData.RTSGame).Bat = 0 Then iser = 1
            Dim lColor As Long = glTeamsDB(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).id).ForeColour(iser)
            xF.BorderBrush = New SolidColorBrush(Color.FromRgb(fRGB_R(lColor), fRGB_G(lColor), fRGB_B(lColor)))
            xF.BorderThickness = New Windows.Thickness(2)
            lColor = glTeamsDB(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).id).BackColour(iser)
            xF.Background = New SolidColorBrush(Color.FromRgb(fRGB_R(lColor), fRGB_G(lColor), fRGB_B(lColor)))
            ' Fielder 1 offers the bullpen and the others offer substitution. The empty Catch
            ' swallows any tooltip failure so the styling still completes.
            If iToken = 1 Then
                Try
                    If glUserOptions.ToolTips Then xF.ToolTip = GetToolTip("Left-Click", "Bullpen", "", "")
                Catch
                End Try
            Else
                Try
                    If glUserOptions.ToolTips Then xF.ToolTip = GetToolTip("Left-Click", "Defensive Substitution", "", "")
                Catch
                End Try
            End If
            Dim xT As Object = glSeasonW.FindName("tFS_" & Format(iToken, "0"))
            With xT
                lColor = glTeamsDB(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).id).ForeColour(iser)
                .Foreground = New SolidColorBrush(Color.FromRgb(fRGB_R(lColor), fRGB_G(lColor), fRGB_B(lColor)))
            End With
            'Set base start point
            xF.SetValue(Canvas.LeftProperty, glAnim.FieldPos(iToken).X - xF.Width / 2)
            xF.SetValue(Canvas.TopProperty, glAnim.FieldPos(iToken).Y)
            xF = Nothing


            ' The IF_ token inverts the FS_ scheme: the back colour becomes its border and text,
            ' and the fore colour becomes its fill.
            xF = glSeasonW.cnvField.FindName("IF_" & Format(iToken, "0"))
            xF.opacity = 1
            Dim iser2 As Integer = 0
            If 1 - glGame(glData.RTSGame).Bat = 0 Then iser2 = 1
            lColor = glTeamsDB(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).id).BackColour(iser2)
            xF.BorderBrush = New SolidColorBrush(Color.FromRgb(fRGB_R(lColor), fRGB_G(lColor), fRGB_B(lColor)))
            xF.BorderThickness = New Windows.Thickness(2)
            lColor = glTeamsDB(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).id).ForeColour(iser2)
            xF.Background = New SolidColorBrush(Color.FromRgb(fRGB_R(lColor), fRGB_G(lColor), fRGB_B(lColor)))
            xT = glSeasonW.FindName("tIF_" & Format(iToken, "0"))
            With xT
                lColor = glTeamsDB(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).id).BackColour(iser2)
                .Foreground = New SolidColorBrush(Color.FromRgb(fRGB_R(lColor), fRGB_G(lColor), fRGB_B(lColor)))



                .Text = ""
            End With
            'Set base start point
            If iToken = 3 Or iToken = 4 Then
                xF.SetValue(Canvas.LeftProperty, glAnim.FieldPos(iToken).X - xF.width * 1.6)
            Else
                xF.SetValue(Canvas.LeftProperty, glAnim.FieldPos(iToken).X + xF.width * 0.6)
            End If
            xF.SetValue(Canvas.TopProperty, glAnim.FieldPos(iToken).Y)
            xF = Nothing
        Next iToken
        ' BF uses a fixed white-on-green look, whatever the teams are.
        xF = glSeasonW.cnvField.FindName("BF")
        xF.visibility = Visibility.Visible
        xF.opacity = 1
        xF.BorderBrush = New SolidColorBrush(Colors.White)
        xF.BorderThickness = New Thickness(2)
        xF.Background = New SolidColorBrush(Colors.Green)
        xF.SetValue(Canvas.LeftProperty, glAnim.FieldPos(1).X + xF.Width)
        xF.SetValue(Canvas.TopProperty, glAnim.FieldPos(1).Y)
        xF = Nothing

        For iToken = 0 To 3
            ' iPlay is the id in the batting team's BatStats entry at the index stored in
            ' ThisPBP.Base for this slot. A value of 0 or less hides the runner token below.
            Dim iPlay As Integer = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).ThisPBP.Base(iToken)).id
            glSeasonW.cnvField.FindName("BR_" & Format(iToken, "0")).visibility = Windows.Visibility.Hidden
            glSeasonW.cnvField.FindName("gBR_" & Format(iToken, "0")).visibility = Windows.Visibility.Hidden
            xF = glSeasonW.cnvField.FindName("BRS_" & Format(iToken, "0"))
            Dim iser As Integer = 0
            ' For runners iser is 1 when the batting side is team 0, the mirror of the fielders'
            ' test.
            If glGame(glData.RTSGame).Bat = 0 Then iser = 1
            Dim lColor As Long = glTeamsDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).HighColour(iser)
            lColor = glTeamsDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).BackColour(iser)
            xF.Background = New SolidColorBrush(Color.FromRgb(fRGB_R(lColor), fRGB_G(lColor), fRGB_B(lColor)))
            lColor = glTeamsDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).ForeColour(iser)
            xF.BorderBrush = New SolidColorBrush(Color.FromRgb(fRGB_R(lColor), fRGB_G(lColor), fRGB_B(lColor)))
            xF.BorderThickness = New Thickness(2)
            Try
                If iToken = 0 Then
                    If glUserOptions.ToolTips Then xF.ToolTip = GetToolTip("Left-Click", "Pinch Hitter", "", "")
                Else
                    If glUserOptions.ToolTips Then xF.ToolTip = GetToolTip("Left-Click", "Pinch Runner", "", "")
                End If
            Catch
            End Try
            Dim xT = glSeasonW.FindName("tBRS_" & Format(iToken, "0"))
            With xT
                lColor = glTeamsDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).ForeColour(iser)
                .Foreground = New SolidColorBrush(Color.FromRgb(fRGB_R(lColor), fRGB_G(lColor), fRGB_B(lColor)))
                ' The runner's speed rating is padded with a space on each side.
                Dim strSpeed As String = " " & Format(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(iPlay).Speed) & " "
                .Text = strSpeed
            End With
            xT = Nothing

            Dim xPoint As Point = GetBasePoint(iToken)
            If iToken = 0 Then
                ' The batter token shifts one width left when fGetBatterHand returns 1 and one
                ' width right when it returns 2. Any other value leaves Canvas.Left at its
                ' previous value.
                Select Case fGetBatterHand()
                    Case 1 'RHH
                        xF.SetValue(Canvas.LeftProperty, xPoint.X - xF.Width * 1)
                    Case 2 'LHH
                        xF.SetValue(Canvas.LeftProperty, xPoint.X + xF.Width * 1)
                End Select
            Else
                xF.SetValue(Canvas.LeftProperty, xPoint.X)
            End If
            xF.SetValue(Canvas.TopProperty, xPoint.Y)

            If iPlay > 0 Then
                xF.Visibility = Visibility.Visible
            Else
                xF.Visibility = Visibility.Hidden
            End If
            xF.Opacity = 1
            xF = Nothing
            ' The name label copies F_1's width. For bases 1 to 3 it is centred over the runner
            ' token and raised by three quarters of the token height; the batter's label is not
            ' repositioned here.
            xF = glSeasonW.FindName("tNBRS_" & Format(iToken, "0"))
            xF.width = glSeasonW.FindName("F_1").width
            If iToken <> 0 Then
                xF.SetValue(Canvas.LeftProperty, glSeasonW.cnvField.FindName("BRS_" & Format(iToken, "0")).GetValue(Canvas.LeftProperty) _
                            + glSeasonW.cnvField.FindName("BRS_" & Format(iToken, "0")).Width / 2 - xF.width / 2)
                ' Example: with BRS_ Left 100, Top 200, size 30 and label width 60, the label gets
                ' Left 100 + 15 − 30 = 85 and Top 200 − 22.5 = 177.5.
                xF.SetValue(Canvas.TopProperty, glSeasonW.cnvField.FindName("BRS_" & Format(iToken, "0")).getvalue(Canvas.TopProperty) _
                            - (glSeasonW.cnvField.FindName("BRS_" & Format(iToken, "0")).height * 0.75))
                xF.textalignment = TextAlignment.Center
            End If
            ' The name comes from glUIDDB through the roster entry's UID.
            xF.Text = glUIDDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(iPlay).UID).sNameF
            xF.foreground = Brushes.White
            xF.fontweight = FontWeights.Bold
            xF.fontsize = GetFontSize(11, False)
            xF.visibility = Visibility.Visible
            xF.Opacity = 1
            xF = Nothing

        Next iToken
        Call ClearFieldChildren(False, True)
    End Sub
    ''' <summary>
    ''' Returns the top-left corner that centres a BRS_-sized token on the given base. All slots use
    ''' BRS_0's size.
    ''' </summary>
    Public Function GetBasePoint(iBase As Integer)
        Dim xPoint As New Point
        ' Point is a structure, so the adjustments below change only this copy and not
        ' glAnim.Bases. For example, a base at (300, 200) with a 20×20 token gives (290, 190).
        xPoint = glAnim.Bases(iBase)
        xPoint.X -= glSeasonW.FindName("BRS_0").Width / 2
        xPoint.Y -= glSeasonW.FindName("BRS_0").Height / 2
        Return xPoint
    End Function
    ''' <summary>
    ''' Runs once per start and skips games in Auto mode. AminStarted is set before any work, so
    ''' repeat calls return at once until that flag is cleared.
    ''' </summary>
    Public Sub SetAnimation()
        'Set objects for the field
        If glGame(glData.RTSGame).pitch.AminStarted Then Exit Sub
        If glGame(glData.RTSGame).Auto Then Exit Sub
        glGame(glData.RTSGame).pitch.AminStarted = True
        Call SetUpAnimation()
        ' ClearAnimation runs after SetUpAnimation, so BF and the IF_ tokens end up hidden even
        ' though SetUpAnimation made BF visible.
        Call ClearAnimation()
        glAnim.Roo_Anim.Clear()
        ' New Integer(4, 4) gives a fresh 5×5 array indexed 0 to 4 in each dimension, with every
        ' element 0.
        glAnim.TimeatBase = New Integer(4, 4) {}
        For iToken As Integer = 0 To 3
            ' Each runner slot starts on its own base, with no pending advance and nothing scored.
            glAnim.WhereBase(iToken) = iToken
            glAnim.AdvanceTo(iToken) = 0
            glAnim.AlreadyScored(iToken) = 0
        Next iToken
        glAnim.TimeGone = 0
        glAnim.Notes = ""
        glAnim.RunnersStart = 0
        glAnim.AllOver = False
    End Sub
    ''' <summary>
    ''' Debug overlay that divides the field canvas into 20×20 cells. Each cell is labelled
    ''' "row/column", so positions such as glAnim.FieldPos can be read against the same
    ''' ActualHeight/20 unit the tokens use.
    ''' </summary>
    Public Sub DrawGridLines()
        Dim cnvField As Canvas = glSeasonW.cnvField
        Dim iNum As Integer
        For iNum = 1 To 19
            Dim xL As New Line
            xL.Stroke = New SolidColorBrush(Colors.Yellow)
            xL.SnapsToDevicePixels = False
            xL.StrokeThickness = 2
            ' Nineteen interior lines per direction give 20 equal strips, e.g. a width of 800 puts
            ' vertical lines at 40, 80 and so on up to 760.
            xL.X1 = cnvField.ActualWidth / 20 * iNum
            xL.X2 = xL.X1
            xL.Y1 = 0
            xL.Y2 = cnvField.ActualHeight
            cnvField.Children.Add(xL)
        Next iNum
        For iNum = 1 To 19
            Dim xL As New Line
            xL.Stroke = New SolidColorBrush(Colors.Yellow)
            xL.SnapsToDevicePixels = False
            xL.StrokeThickness = 2
            xL.Y1 = cnvField.ActualHeight / 20 * iNum
            xL.Y2 = xL.Y1
            xL.X1 = 0
            xL.X2 = cnvField.ActualWidth
            cnvField.Children.Add(xL)
        Next iNum
        Dim grdLines As New Grid
        grdLines.Width = cnvField.ActualWidth
        grdLines.Height = cnvField.ActualHeight
        cnvField.Children.Add(grdLines)
        ' Columns are added only while filling row 0, so the grid ends with exactly 20 rows and 20
        ' columns. Each label is placed in its own cell.
        For iNum = 0 To 19
            grdLines.RowDefinitions.Add(New RowDefinition)
            For iCol = 0 To 19
                If iNum = 0 Then grdLines.ColumnDefinitions.Add(New ColumnDefinition)
                Dim txt As New TextBlock
                txt.VerticalAlignment = VerticalAlignment.Center
                txt.HorizontalAlignment = HorizontalAlignment.Center
                txt.TextAlignment = TextAlignment.Center
                txt.Text = Format(iNum, "0") & "/" & Format(iCol, "0")
                txt.Foreground = Brushes.Yellow
                txt.FontWeight = FontWeights.Bold
                txt.FontSize = GetFontSize(10, False)
                Grid.SetRow(txt, iNum)
                Grid.SetColumn(txt, iCol)

                grdLines.Children.Add(txt)
            Next iCol
        Next iNum
        cnvField = Nothing
    End Sub


End Module
