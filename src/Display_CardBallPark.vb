' Builds the ballpark cards shown in the season game window and the smaller pop-up strip used to
' resolve a single ballpark column. DisplayBallpark is the entry point for the full card. It hands
' off to the portrait or landscape two-dice layout when the park and options call for two dice, to
' the RAFT layout when the park and BPRAFT option enable it, and otherwise draws the one-die card
' itself. DisplayBallparkV4_New likewise hands off to DisplayBallparkV4_New2D6; both fill the
' named border bdr_ballpark with a grid, add clickable dice through ShowBPEDice or ShowBPEDice2D6,
' and leave a hidden tagged frame that HighlightBPE later moves over the chosen column. Every
' builder reads the current game's park, dice, pitch and play state from glGame(glData.RTSGame),
' and the display routines return early in auto games (the card builders only for the main card,
' iWhich 0).
Imports System
Imports System.Data
Imports System.Linq
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows.Media.Effects

Module Display_CardBallPark

    ''' <summary>
    ''' Decides whether a park flagged for two dice is drawn with its two-dice tables. A zero first
    ''' entry in the one-die Column 2 table forces True whatever the season option says; otherwise
    ''' the season option BP2D6 decides. Both dispatchers in this module combine the result with
    ''' Park.D26.
    ''' </summary>
    Function f2D6(ByVal Park As c_BallParkDB) As Boolean
        If Park.Col2(1) = 0 Then Return True

        Return glSeasonOptions.BP2D6
    End Function

    ''' <summary>
    ''' Returns the park's RAFT flag unchanged.
    ''' </summary>
    Function fRAFT(ByVal Park As c_BallParkDB) As Boolean
        Return Park.bRAFT
    End Function
    ''' <summary>
    ''' Fills the pop-up border bdr_ballpark with a one-die strip for a single ballpark column (2, 3
    ''' or 6). The strip has a header with the park name and column caption, a row of die faces 1 to
    ''' 6, the park's card value under each face, and the result each face would give for the
    ''' current pitch, batter and fielder. It is placed near the fielder for Column 2 and near the
    ''' top or a corner of the field otherwise, and a clickable red die is added beside it.
    ''' </summary>
    Public Sub DisplayBallparkV4_New(ByVal iColumn As Integer)
        ' Auto games get no pop-up at all.
        If glGame(glData.RTSGame).Auto Then Exit Sub

        ' Parks drawn with two dice use the two-dice strip instead, so everything below handles
        ' only the one-die tables.
        If glGame(glData.RTSGame).Park.D26 And f2D6(glGame(glData.RTSGame).Park) = True Then
            DisplayBallparkV4_New2D6(iColumn)
            Exit Sub
        End If

        ' Color1 colours the die-face text and Color2 fills the band behind the face row; both
        ' come from team 1 of the current game.
        Dim Color1 As Windows.Media.Color = Windows.Media.Color.FromRgb(fRGB_R(glTeamsDB(glGA(glData.RTSGame).Team(1).id).ForeColour(0)), fRGB_G(glTeamsDB(glGA(glData.RTSGame).Team(1).id).ForeColour(0)), fRGB_B(glTeamsDB(glGA(glData.RTSGame).Team(1).id).ForeColour(0)))
        Dim Color2 As Windows.Media.Color = Windows.Media.Color.FromRgb(fRGB_R(glTeamsDB(glGA(glData.RTSGame).Team(1).id).BackColour(0)), fRGB_G(glTeamsDB(glGA(glData.RTSGame).Team(1).id).BackColour(0)), fRGB_B(glTeamsDB(glGA(glData.RTSGame).Team(1).id).BackColour(0)))

        ' Declared as Object, so the property sets below are resolved at run time by name; each
        ' call replaces the border's child with a freshly built grid.
        Dim bdr As Object = glSeasonW.FindName("bdr_ballpark")

        bdr.horizontalalignment = HorizontalAlignment.Center
        bdr.background = New SolidColorBrush(Colors.White)
        bdr.borderbrush = New SolidColorBrush(Colors.White)
        bdr.borderthickness = New Thickness(2)
        bdr.opacity = 1
        ' The strip width is about 22% of the season window's actual width at the moment it is
        ' drawn.
        bdr.width = glSeasonW.ActualWidth / 4.6

        If iColumn = 2 Then
            ' The ActualWidth * 0 term contributes nothing, so the top edge is simply
            ' glData.BPTop.
            bdr.SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualWidth * 0 + glData.BPTop * 1.0)
            ' Column 2 centres the strip on the fielder shape FS_n, n being ThisPBP.Fielder(1):
            ' its canvas Left plus half its width gives the centre, then half the strip width is
            ' subtracted. If no element with that name exists, FindName returns Nothing and the
            ' member call fails.
            Dim fX As Single = glSeasonW.FindName("FS_" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1), "")).getvalue(Canvas.LeftProperty)
            fX += glSeasonW.FindName("FS_" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1), "")).width / 2
            bdr.SetValue(Canvas.LeftProperty, fX - bdr.width / 2)
        End If

        If iColumn = 3 Then
            ' A foul-pop roll (RarePlayRoll_Initial = 1) puts the strip in the lower right of the
            ' field canvas, 85% down and one strip width plus 5% in from the right edge; an
            ' ordinary Column 3 roll centres it 13.5% down the animation canvas.
            If glGame(glData.RTSGame).Dice.RarePlayRoll_Initial = 1 Then
                bdr.SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualHeight * 0.85)
                bdr.SetValue(Canvas.LeftProperty, glSeasonW.cnvField.ActualWidth - bdr.width * 1.05)
            Else
                bdr.SetValue(Canvas.TopProperty, glAnim.CanvasHeight * 0.135)
                bdr.SetValue(Canvas.LeftProperty, (glSeasonW.cnvField.ActualWidth / 2) - bdr.width / 2)
            End If

        End If
        ' Column 6 is centred 1% down the animation canvas. Any other column value leaves the
        ' border wherever it was last placed.
        If iColumn = 6 Then
            bdr.SetValue(Canvas.TopProperty, glAnim.CanvasHeight * 0.01)
            bdr.SetValue(Canvas.LeftProperty, (glSeasonW.cnvField.ActualWidth / 2) - bdr.width / 2)

        End If

        Dim g As New Grid
        g.Margin = New Thickness(3)
        ' Rows 0 to 4 hold park name, caption, die faces, card values and results. A foul pop
        ' writes no results, so only rows 0 to 3 are created.
        Dim iMax As Integer = 4
        If glGame(glData.RTSGame).Dice.RarePlayRoll_Initial = 1 Then iMax = 3
        For iRow = 0 To iMax Step 1
            g.RowDefinitions.Add(New RowDefinition)
        Next
        ' Column 0 holds the row labels, columns 1 to 6 the die faces, column 7 the die image
        ' added by ShowBPEDice.
        For iCol = 0 To 7
            g.ColumnDefinitions.Add(New ColumnDefinition)
        Next
        ' Coloured band behind the die-face row, spanning the label column and the six face
        ' columns; it is added before any text so the text drawn later sits on top of it.
        Dim bdr1 As New Border
        Grid.SetColumnSpan(bdr1, 7)
        Grid.SetRow(bdr1, 2)
        bdr1.VerticalAlignment = Windows.VerticalAlignment.Stretch
        bdr1.HorizontalAlignment = Windows.HorizontalAlignment.Stretch
        bdr1.Background = New SolidColorBrush(Color2)
        g.Children.Add(bdr1)


        Dim s As String = ""
        Dim s2 As String
        Dim s1 As String
        Dim iSize As Integer

        ' The park name has two parts: the first is upper-cased and the second is appended only
        ' when it has non-blank text, e.g. "field" and "North" give "FIELD North".
        If Len(Trim(glGame(glData.RTSGame).Park.PName(1))) > 0 Then
            s = UCase(Trim(glGame(glData.RTSGame).Park.PName(0))) & " " & Trim(glGame(glData.RTSGame).Park.PName(1))
        Else
            s = UCase(Trim(glGame(glData.RTSGame).Park.PName(0)))
        End If

        AddTB(g, s, GetFontSize(14, False), 0, 0, Colors.Black, "CB", 1, 8, 2, 0, "", False)

        s1 = ""


        iSize = 16

        ' Sets the caption (s) and the label for column 0 of the value row (s1). Column 3 uses a
        ' smaller font for its "result" label. A column other than 2, 3 or 6 keeps the park name
        ' as caption and an empty label.
        Select Case iColumn
            Case 2
                s1 = "55"
                s = "Col 2: Looping drive to outfield"
            Case 3
                iSize = 10
                s1 = "result"
                If glGame(glData.RTSGame).Dice.RarePlayRoll_Initial = 1 Then
                    s = "FOUL POPS"
                Else
                    s1 = "result"
                    s = "Col 3: OUT or SINGLE"
                End If
            Case 6
                If fGetBatterHand() = 2 Then
                    s1 = "LHB"
                Else
                    s1 = "RHB"
                End If
                s = "Col 6: HOME RUN or SINGLE"
        End Select

        AddTB(g, s, GetFontSize(10, False), 1, 0, Colors.Black, "CB", 1, 8, 0, 0, "", False)
        AddTB(g, "DIE#", GetFontSize(10, False), 2, 0, Color1, "CB", 1, 1, 0, 0, "", False)
        AddTB(g, s1, GetFontSize(iSize, False), 3, 0, Colors.Black, "CB", 1, 1, 0, 0, "", False)

        ' For Column 3 with the RerollFielders option, GetTBCFielder runs before any row is built;
        ' the Column 3 rows read ThisPBP.Fielder(1) only after this call, so whatever it leaves
        ' there is what they show.
        If iColumn = 3 And glSeasonOptions.RerollFielders Then GetTBCFielder()

        ' One pass per die face 1 to 6. Each pass writes the face number in row 2, the card value
        ' or outcome in row 3 and, when one was set, the result in row 4. Results start green;
        ' fielder plays and outs switch to red and a plain foul to black.
        For iRow = 1 To 6 Step 1
            s = Format(iRow, "")
            AddTB(g, s, GetFontSize(12, False), 2, iRow, Color1, "C", 1, 1, 0, 0, "", False)
            s1 = ""
            Dim Color1N As Color = Colors.Green

            Select Case iColumn
                Case 2
                    s = Format(glGame(glData.RTSGame).Park.Col2(iRow), "")
                    ' The fielder's defence rating is compared with the park's value for this
                    ' face; only a strictly greater rating gives the F play in red. Example: value
                    ' 4 with rating 5 shows F8 for fielder 8, while a rating of 4 shows 1B.
                    If fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) > glGame(glData.RTSGame).Park.Col2(iRow) Then
                        s1 = "F" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1), "")
                        Color1N = Colors.Red
                    Else
                        s1 = "1B"
                    End If
                Case 3
                    If glGame(glData.RTSGame).Dice.RarePlayRoll_Initial = 1 Then
                        ' Foul pop: faces above Park.Foul show Foul, faces up to Park.Foul show FO
                        ' plus a fielder number. The text goes in row 3 and no row-4 result is
                        ' written, matching the four-row grid.
                        If iRow > glGame(glData.RTSGame).Park.Foul Then
                            s = "Foul"
                            Color1N = Colors.Black
                        Else
                            ' This writes game state from the display: Dice(3) of 1 or 2 gives
                            ' fielder 2, and 3 to 6 give the fielder of the same number. It runs
                            ' again for every caught face, always with the same outcome since
                            ' Dice(3) does not change in the loop; a Dice(3) outside 1 to 6 leaves
                            ' the fielder as it was.
                            Select Case glGame(glData.RTSGame).Dice.Dice(3)
                                Case 1, 2
                                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                                Case 3
                                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3
                                Case 4
                                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4
                                Case 5
                                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 5
                                Case 6
                                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6
                            End Select
                            s = "FO" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1), "")
                            Color1N = Colors.Red
                        End If
                    Else
                        s = Format(glGame(glData.RTSGame).Park.Col3(iRow), "")
                        ' The Column 3 outcome is the pitch value plus the park's number for this
                        ' face. Example: pitch 1 and park value 2 total 3, an out text from
                        ' GetCol3BPOut; park value 4 totals 5, a fly to a fielder; a total of 7 or
                        ' more, or below 2, is a single.
                        Dim idN As Integer = glGame(glData.RTSGame).pitch.pitch + glGame(glData.RTSGame).Park.Col3(iRow)

                        Select Case idN
                            Case 2, 3
                                s1 = GetCol3BPOut(idN)
                                Color1N = Colors.Red
                            Case 4 To 6
                                Dim [iF] As Integer = glGame(glData.RTSGame).ThisPBP.Fielder(1)
                                ' Without a chosen fielder, the fielder number is the digit of
                                ' "978" at position idN - 3: total 4 gives 9, 5 gives 7 and 6
                                ' gives 8. A fielder already in ThisPBP.Fielder(1) is shown for
                                ' all three totals instead.
                                If [iF] = 0 Then
                                    'Possible fielders are defined by the string "978". 
                                    [iF] = Val(Mid$("978", idN - 3, 1))
                                End If
                                s1 = "F" & Format([iF], "")
                                Color1N = Colors.Red
                            Case Else
                                s1 = "1B"
                        End Select
                    End If

                Case 6
                    Dim iT As Integer = 0
                    If fGetBatterHand() = 2 Then
                        s = Format(glGame(glData.RTSGame).Park.Col6L(iRow), "")
                        iT = glGame(glData.RTSGame).Park.Col6L(iRow)
                    Else
                        s = Format(glGame(glData.RTSGame).Park.Col6R(iRow), "")
                        iT = glGame(glData.RTSGame).Park.Col6R(iRow)
                    End If
                    ' Column 6 adds the pitch value to the park's left- or right-handed entry for
                    ' this face, fGetBatterHand() = 2 choosing the left-handed table. Totals 7 to
                    ' 10 are singles; 11 is a single and 12 a home run, each with ? when the
                    ' Col6HR option is on; any other total is a home run, with ? when the pitch
                    ' code's Raised value is positive. Example: pitch 3 and entry 9 give 12, shown
                    ' HR or HR?.
                    Dim id As Integer = glGame(glData.RTSGame).pitch.pitch + iT
                    Select Case id
                        Case 7 To 10
                            s1 = "1B"
                        Case 11
                            s1 = "1B"
                            If glSeasonOptions.Col6HR Then s1 = "1B?"
                        Case 12
                            s1 = "HR"
                            If glSeasonOptions.Col6HR Then s1 = "HR?"
                        Case Else
                            s1 = "HR"
                            If glGame(glData.RTSGame).pitch.PitchCode.Raised > 0 Then
                                s1 = s1 & "?"
                            End If
                    End Select

                Case Else

            End Select
            ' The value goes in row 3; row 4 is written only when a result text exists, so
            ' foul-pop faces leave it empty.
            AddTB(g, s, GetFontSize(14, False), 3, iRow, Colors.Black, "CB", 1, 1, 0, 0, "", False)
            If s1 <> "" Then AddTB(g, s1, GetFontSize(14, False), 4, iRow, Color1N, "CB", 1, 1, 0, 0, "", False)

        Next

        ' Hidden frame tagged "High". HighlightBPE finds it by that tag, moves it to row 3 of the
        ' chosen column and makes it visible; spanning two rows it frames both value and result,
        ' while on a foul-pop strip it frames only the value row.
        Dim bdr2 As New Border
        bdr2.BorderBrush = New SolidColorBrush(Colors.Black)
        bdr2.CornerRadius = New CornerRadius(0)
        bdr2.BorderThickness = New Thickness(2)
        bdr2.Margin = New Thickness(5, 2, 5, 0)
        If glGame(glData.RTSGame).Dice.RarePlayRoll_Initial <> 1 Then Grid.SetRowSpan(bdr2, 2)
        bdr2.VerticalAlignment = Windows.VerticalAlignment.Stretch
        bdr2.HorizontalAlignment = Windows.HorizontalAlignment.Stretch
        bdr2.Visibility = Visibility.Hidden
        bdr2.Tag = "High"
        g.Children.Add(bdr2)

        ' Adds the clickable red die in column 7, spanning rows 2 and 3, and records it in the
        ' game's dice slots.
        ShowBPEDice(g)

        bdr.child = g
        ' Z-index 4 lifts the strip above canvas siblings that have a lower Z-index.
        Panel.SetZIndex(glSeasonW.FindName("bdr_ballpark"), 4)

        bdr.visibility = Visibility.Visible
        bdr = Nothing

    End Sub

    ''' <summary>
    ''' Two-dice version of the pop-up strip. Row 2 shows, for each band, the range of two-dice
    ''' results that leads to it, taken by GetRange from consecutive entries of the park's ...New
    ''' boundary arrays, and row 3 shows the band's own number, which is what the outcome rules use.
    ''' Nine columns leave room for a red and a white die, added by ShowBPEDice2D6.
    ''' </summary>
    Public Sub DisplayBallparkV4_New2D6(ByVal iColumn As Integer)
        If glGame(glData.RTSGame).Auto Then Exit Sub


        Dim Color1 As Windows.Media.Color = Windows.Media.Color.FromRgb(fRGB_R(glTeamsDB(glGA(glData.RTSGame).Team(1).id).ForeColour(0)), fRGB_G(glTeamsDB(glGA(glData.RTSGame).Team(1).id).ForeColour(0)), fRGB_B(glTeamsDB(glGA(glData.RTSGame).Team(1).id).ForeColour(0)))
        Dim Color2 As Windows.Media.Color = Windows.Media.Color.FromRgb(fRGB_R(glTeamsDB(glGA(glData.RTSGame).Team(1).id).BackColour(0)), fRGB_G(glTeamsDB(glGA(glData.RTSGame).Team(1).id).BackColour(0)), fRGB_B(glTeamsDB(glGA(glData.RTSGame).Team(1).id).BackColour(0)))
        Dim bdr As Object = glSeasonW.FindName("bdr_ballpark")

        bdr.horizontalalignment = HorizontalAlignment.Center
        bdr.background = New SolidColorBrush(Colors.White)
        bdr.borderbrush = New SolidColorBrush(Colors.White)
        bdr.borderthickness = New Thickness(2)
        bdr.opacity = 1
        ' One-eighth wider than the one-die strip for the extra column. A foul-pop strip keeps the
        ' one-die width because two of its columns are collapsed below.
        bdr.width = glSeasonW.ActualWidth / 4.6 * 9 / 8
        If glGame(glData.RTSGame).Dice.RarePlayRoll_Initial = 1 Then
            bdr.width = glSeasonW.ActualWidth / 4.6
        End If

        If iColumn = 2 Then
            bdr.SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualWidth * 0 + glData.BPTop * 1.0)
            Dim fX As Single = glSeasonW.FindName("FS_" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1), "")).getvalue(Canvas.LeftProperty)
            fX += glSeasonW.FindName("FS_" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1), "")).width / 2
            bdr.SetValue(Canvas.LeftProperty, fX - bdr.width / 2)
        End If
        If iColumn = 3 Then
            If glGame(glData.RTSGame).Dice.RarePlayRoll_Initial = 1 Then
                bdr.SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualHeight * 0.85)
                bdr.SetValue(Canvas.LeftProperty, glSeasonW.cnvField.ActualWidth - bdr.width * 1.05)
            Else
                bdr.SetValue(Canvas.TopProperty, glAnim.CanvasHeight * 0.135)
                bdr.SetValue(Canvas.LeftProperty, (glSeasonW.cnvField.ActualWidth / 2) - bdr.width / 2)
            End If

        End If
        If iColumn = 6 Then
            bdr.SetValue(Canvas.TopProperty, glAnim.CanvasHeight * 0.01)
            bdr.SetValue(Canvas.LeftProperty, (glSeasonW.cnvField.ActualWidth / 2) - bdr.width / 2)
        End If

        Dim g As New Grid
        g.Margin = New Thickness(3)
        Dim iMax As Integer = 4
        If glGame(glData.RTSGame).Dice.RarePlayRoll_Initial = 1 Then iMax = 3
        For iRow = 0 To iMax Step 1
            g.RowDefinitions.Add(New RowDefinition)
        Next
        ' Columns 0 to 8: labels, six bands, red die (7) and white die (8).
        For iCol = 0 To 8
            g.ColumnDefinitions.Add(New ColumnDefinition)
        Next
        ' A foul pop fills only bands 3 and 4, so bands 2 and 5 are collapsed to zero width; bands
        ' 1 and 6 remain but stay empty.
        If glGame(glData.RTSGame).Dice.RarePlayRoll_Initial = 1 Then
            g.ColumnDefinitions(2).Width = New GridLength(0)
            g.ColumnDefinitions(5).Width = New GridLength(0)
        End If
        Dim bdr1 As New Border


        Grid.SetColumnSpan(bdr1, 7)
        Grid.SetRow(bdr1, 2)
        bdr1.VerticalAlignment = Windows.VerticalAlignment.Stretch
        bdr1.HorizontalAlignment = Windows.HorizontalAlignment.Stretch
        bdr1.Background = New SolidColorBrush(Color2)
        g.Children.Add(bdr1)

        Dim s As String = ""
        Dim s2 As String
        Dim s1 As String
        Dim iSize As Integer

        If Len(Trim(glGame(glData.RTSGame).Park.PName(1))) > 0 Then
            s = UCase(Trim(glGame(glData.RTSGame).Park.PName(0))) & " " & Trim(glGame(glData.RTSGame).Park.PName(1))
        Else
            s = UCase(Trim(glGame(glData.RTSGame).Park.PName(0)))
        End If

        AddTB(g, s, GetFontSize(14, False), 0, 0, Colors.Black, "CB", 1, 8, 2, 0, "", False)

        s1 = ""


        iSize = 16


        Select Case iColumn
            Case 2
                ' A Bat value of 60 turns Column 2 into the gap-drive variant: label 60 and
                ' doubles instead of singles on the bands not taken by the fielder.
                If glGame(glData.RTSGame).pitch.Bat = 60 Then
                    s1 = "60"
                    s = "Col 2: Drive toward gap in outfield"
                Else
                    s1 = "55"
                    s = "Col 2: Looping drive to outfield"
                End If
            Case 3
                iSize = 10
                s1 = "result"
                If glGame(glData.RTSGame).Dice.RarePlayRoll_Initial = 1 Then
                    s = "FOUL POPS"


                Else
                    s1 = "result"
                    s = "Col 3: OUT or SINGLE"
                End If
            Case 6
                If fGetBatterHand() = 2 Then
                    s1 = "LHB"
                Else
                    s1 = "RHB"
                End If
                s = "Col 6: HOME RUN or SINGLE"
        End Select

        AddTB(g, s, GetFontSize(10, False), 1, 0, Colors.Black, "CB", 1, 8, 0, 0, "", False)
        AddTB(g, "DIE#", GetFontSize(10, False), 2, 0, Color1, "CB", 1, 1, 0, 0, "", False)
        AddTB(g, s1, GetFontSize(iSize, False), 3, 0, Colors.Black, "CB", 1, 1, 0, 0, "", False)

        If iColumn = 3 And glSeasonOptions.RerollFielders Then GetTBCFielder()

        ' The first Select writes the range labels into row 2; the second fills the value and
        ' result rows for the same band.
        For iRow = 1 To 6 Step 1
            Select Case iColumn
                Case 2
                    ' Column 2 has five bands: band i covers results after Col2New(i - 1) up to
                    ' Col2New(i), and band 6 is blanked.
                    s = GetRange(glGame(glData.RTSGame).Park.Col2New(iRow - 1), glGame(glData.RTSGame).Park.Col2New(iRow))
                    If iRow = 6 Then s = ""
                Case 3
                    ' A foul pop uses two bands: band 3 covers 11 up to FoulNew and band 4
                    ' everything after FoulNew up to 66; the rest are blank. Example: FoulNew 24
                    ' gives 11-24 and 25-66.
                    If glGame(glData.RTSGame).Dice.RarePlayRoll_Initial = 1 Then
                        Select Case iRow
                            Case 1, 2, 5, 6
                                s = ""
                            Case 3
                                s = GetRange(0, glGame(glData.RTSGame).Park.FoulNew)
                            Case 4
                                s = GetRange(glGame(glData.RTSGame).Park.FoulNew, 66)
                        End Select
                    Else
                        ' Column 3 and Column 6 have six bands built from seven boundaries,
                        ' indices 0 to 6.
                        s = GetRange(glGame(glData.RTSGame).Park.Col3New(iRow - 1), glGame(glData.RTSGame).Park.Col3New(iRow))
                    End If


                Case 6
                    If fGetBatterHand() = 2 Then
                        s = GetRange(glGame(glData.RTSGame).Park.Col6LNew(iRow - 1), glGame(glData.RTSGame).Park.Col6LNew(iRow))
                    Else
                        s = GetRange(glGame(glData.RTSGame).Park.Col6RNew(iRow - 1), glGame(glData.RTSGame).Park.Col6RNew(iRow))
                    End If

            End Select

            ' Range labels such as 25-66 use the smaller size-10 font.
            AddTB(g, s, GetFontSize(10, False), 2, iRow, Color1, "CB", 1, 1, 0, 0, "", False)


            s1 = ""
            Dim Color1N As Color = Colors.Green

            Select Case iColumn
                Case 2
                    s = Format(iRow, "")
                    ' Here the band number itself is compared with the fielder's defence rating:
                    ' bands numbered below the rating go to the fielder in red and the rest are
                    ' hits. Example: rating 3 gives F plays on bands 1 and 2 and hits on bands 3
                    ' to 5.
                    If fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) > iRow Then
                        s1 = "F" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1), "")
                        Color1N = Colors.Red
                    Else
                        If glGame(glData.RTSGame).pitch.Bat = 60 Then
                            s1 = "2B"
                        Else
                            s1 = "1B"
                        End If
                    End If
                    ' Column 2 has no sixth band, so its value and result are cleared after being
                    ' computed.
                    If iRow = 6 Then
                        s = ""
                        s1 = ""
                    End If

                Case 3
                    If glGame(glData.RTSGame).Dice.RarePlayRoll_Initial = 1 Then
                        s = ""
                        ' Band 4 is the foul and band 3 the catch; unlike the one-die strip, the
                        ' cell is fixed by band, not by Park.Foul.
                        If iRow = 4 Then
                            s = "Foul"
                            Color1N = Colors.Black
                        ElseIf iRow = 3 Then
                            ' Same Dice(3) mapping as the one-die strip, again written into
                            ' ThisPBP.Fielder(1).
                            Select Case glGame(glData.RTSGame).Dice.Dice(3)
                                Case 1, 2
                                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                                Case 3
                                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3
                                Case 4
                                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4
                                Case 5
                                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 5
                                Case 6
                                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6
                            End Select
                            s = "FO" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1), "")
                            Color1N = Colors.Red
                        End If
                    Else
                        ' Bands 1 to 5 use their own number as the Column 3 value; band 6 shows
                        ' and counts as 62. Example: pitch 2 with band 6 totals 64, which falls to
                        ' the single case.
                        Dim idN As Integer = iRow
                        s = Format(iRow, "")
                        If iRow = 6 Then
                            s = "62"
                            idN = 62
                        End If

                        ' Example: band 2 with pitch 1 totals 3 and shows GetCol3BPOut(3); band 4
                        ' with pitch 1 totals 5 and shows fielder 7 unless a fielder is already
                        ' chosen.
                        idN = idN + glGame(glData.RTSGame).pitch.pitch
                        Select Case idN
                            Case 2, 3
                                s1 = GetCol3BPOut(idN)
                                Color1N = Colors.Red
                            Case 4 To 6
                                Dim [iF] As Integer = glGame(glData.RTSGame).ThisPBP.Fielder(1)
                                If [iF] = 0 Then
                                    [iF] = Val(Mid$("978", idN - 3, 1))
                                End If
                                s1 = "F" & Format([iF], "")
                                Color1N = Colors.Red
                            Case Else
                                s1 = "1B"
                        End Select
                    End If

                Case 6
                    Dim iT As Integer = 0

                    ' Column 6 bands are numbered 6 to 11 in place of park values, so the total is
                    ' pitch plus band plus 5, mapped as on the one-die strip. Example: band 6 with
                    ' pitch 1 totals 12, a home run.
                    s = Format(iRow + 5, "")
                    iT = iRow + 5
                    Dim id As Integer = glGame(glData.RTSGame).pitch.pitch + iT

                    Select Case id
                        Case 7 To 10
                            s1 = "1B"
                        Case 11
                            s1 = "1B"
                            If glSeasonOptions.Col6HR Then s1 = "1B?"

                        Case 12
                            s1 = "HR"
                            If glSeasonOptions.Col6HR Then s1 = "HR?"
                        Case Else
                            s1 = "HR"
                            If glGame(glData.RTSGame).pitch.PitchCode.Raised > 0 Then
                                s1 = s1 & "?"
                            End If
                    End Select

                Case Else

            End Select
            AddTB(g, s, GetFontSize(14, False), 3, iRow, Colors.Black, "CB", 1, 1, 0, 0, "", False)
            If s1 <> "" Then AddTB(g, s1, GetFontSize(14, False), 4, iRow, Color1N, "CB", 1, 1, 0, 0, "", False)

        Next

        Dim bdr2 As New Border
        bdr2.BorderBrush = New SolidColorBrush(Colors.Black)
        bdr2.CornerRadius = New CornerRadius(0)
        bdr2.BorderThickness = New Thickness(2)
        bdr2.Margin = New Thickness(5, 2, 5, 0)
        If glGame(glData.RTSGame).Dice.RarePlayRoll_Initial <> 1 Then Grid.SetRowSpan(bdr2, 2)
        bdr2.VerticalAlignment = Windows.VerticalAlignment.Stretch
        bdr2.HorizontalAlignment = Windows.HorizontalAlignment.Stretch
        bdr2.Visibility = Visibility.Hidden
        bdr2.Tag = "High"
        g.Children.Add(bdr2)

        ' Adds the red and white dice in columns 7 and 8 across rows 3 and 4.
        ShowBPEDice2D6(g)

        bdr.child = g
        Panel.SetZIndex(glSeasonW.FindName("bdr_ballpark"), 4)

        bdr.visibility = Visibility.Visible
        bdr = Nothing

    End Sub

    ''' <summary>
    ''' Builds the out text for a Column 3 total of 2 or 3 from the base state. The first number is
    ''' the total minus one, joined by a hyphen to a digit chosen from the lead-runner value, the
    ''' outs and the occupied bases. Examples: total 2 with lead-runner value 0 gives 1-3; total 3
    ''' with value 1 gives 2-6; total 3 with value 3 and Bases(1) and Bases(2) occupied gives 2U.
    ''' </summary>
    Public Function GetCol3BPOut(ByVal iTot As Integer) As String
        Dim sOut As String = Format(iTot - 1, "") & "-"
        Dim iLR As Integer = fGetLeadRunner()
        Dim bIsOut As Boolean = True
        ' A lead-runner value of 0 or two outs gives 3 whatever the bases hold.
        If iLR = 0 Or glGame(glData.RTSGame).Outs = 2 Then
            sOut = sOut & "3"
            bIsOut = False
        ElseIf iLR = 1 Then
            sOut = sOut & "6"
            bIsOut = False
        ElseIf iLR = 2 Then
            If glGame(glData.RTSGame).Bases(1) > 0 Then
                sOut = sOut & "5"
                bIsOut = False
            End If
        ElseIf iLR = 3 Then
            If glGame(glData.RTSGame).Bases(1) > 0 And glGame(glData.RTSGame).Bases(2) > 0 Then
                If iTot = 3 Then
                    sOut = "2U"
                Else
                    sOut = sOut & "2"
                End If
                bIsOut = False
            End If
        End If
        ' bIsOut marks that no rule above chose a digit, so 3 is the fallback, which also covers
        ' lead-runner values above 3.
        If bIsOut Then sOut = sOut & "3"
        Return sOut
    End Function

    ''' <summary>
    ''' Moves the hidden highlight frame of the pop-up strip to row 3 of the given grid column and
    ''' shows it. It must run after DisplayBallparkV4_New or its two-dice variant has attached a
    ''' Grid to bdr_ballpark, since it casts the border's child to Grid; only the first Border
    ''' tagged High is used.
    ''' </summary>
    Public Sub HighlightBPE(Column As Integer)
        If glGame(glData.RTSGame).Auto Then Exit Sub

        Dim bdr As Object = glSeasonW.FindName("bdr_ballpark")
        Dim g As Grid = CType(bdr.child, Grid)
        Dim c As Integer

        For c = 0 To g.Children.Count - 1 Step 1
            ' Full type names are compared, so only exact Border instances are examined; the
            ' coloured band is also a Border but has no tag, so the tag test passes over it.
            If g.Children.Item(c).GetType.FullName = GetType(Border).FullName Then
                Dim bdr1 As Border = g.Children.Item(c)
                If bdr1.Tag = "High" Then
                    Grid.SetRow(bdr1, 3)
                    Grid.SetColumn(bdr1, Column)
                    bdr1.Visibility = Visibility.Visible
                    Exit For
                End If
            End If
        Next
        g = Nothing
        bdr = Nothing
    End Sub
    ''' <summary>
    ''' Adds a clickable red and white die to a two-dice strip grid after clearing the previous dice
    ''' display and names. Each die claims the first free slot (ID 0) among slots 1 to 4: the slot
    ''' stores its own index in ID, its colour letter in WhichDice and its image in glDiceImage, and
    ''' mouse-down on the image goes to Display_Dice.OnDice_Click.
    ''' </summary>
    Public Sub ShowBPEDice2D6(ByVal g As Grid)
        Dim iDR As Integer = 0
        Dim iDW As Integer = 0

        If glGame(glData.RTSGame).Auto Then Exit Sub

        ' bdr 2: show the dice which are clickable only if that type of die CAN be used. 

        ClearDiceDisplay()

        ' Die images are 1.2 times the height of the FS_1 fielder shape.
        Dim fH As Single = glSeasonW.FindName("FS_1").height * 1.2

        ClearDiceNames()

        ' If no slot has ID 0, iDR stays 0 and the red die is stored in element 0 of glDiceImage.
        For iD = 1 To 4 Step 1
            If glGame(glData.RTSGame).Dice.ID(iD) = 0 Then
                glGame(glData.RTSGame).Dice.ID(iD) = iD
                glGame(glData.RTSGame).Dice.WhichDice(iD) = "R"
                iDR = iD
                Exit For
            End If
        Next
        ' The red die has just written a non-zero ID into its slot, so this search lands on a
        ' later free slot, never the same one.
        For iD = 1 To 4 Step 1
            If glGame(glData.RTSGame).Dice.ID(iD) = 0 Then
                glGame(glData.RTSGame).Dice.ID(iD) = iD
                glGame(glData.RTSGame).Dice.WhichDice(iD) = "W"
                iDW = iD
                Exit For
            End If
        Next

        'Display the Red Die

        Dim s As String = GetDiceHolder("R")
        ' GetDiceHolder supplies the image path for the colour; the Uri constructor throws if it
        ' is not a valid URI.
        Dim biDice As New BitmapImage(New Uri(s))

        glDiceImage(iDR) = New Image
        With glDiceImage(iDR)
            .Source = biDice
            ' Both images get Tag Y and the same Name BPEG; FindResource throws if the
            ' DisplayImage style cannot be found from the image.
            .Tag = "Y"
            .Name = "BPEG"
            .Style = .FindResource("DisplayImage")
            .HorizontalAlignment = Windows.HorizontalAlignment.Center
            .VerticalAlignment = Windows.VerticalAlignment.Center
            .Margin = New Thickness(2, 0, 2, 0)
            .Height = fH
            .MaxHeight = fH
            AddHandler .MouseDown, AddressOf Display_Dice.OnDice_Click
        End With
        ' Row 3 with a span of two puts the red die beside the band number and result rows, in the
        ' first column after the six bands.
        Grid.SetRow(glDiceImage(iDR), 3)
        Grid.SetRowSpan(glDiceImage(iDR), 2)
        Grid.SetColumn(glDiceImage(iDR), 7)
        g.Children.Add(glDiceImage(iDR))

        'Display the White Die

        s = GetDiceHolder("W")
        biDice = New BitmapImage(New Uri(s))
        glDiceImage(iDW) = New Image
        With glDiceImage(iDW)
            .Source = biDice
            .Tag = "Y"
            .Name = "BPEG"
            .Style = .FindResource("DisplayImage")
            .HorizontalAlignment = Windows.HorizontalAlignment.Center
            .VerticalAlignment = Windows.VerticalAlignment.Center
            .Margin = New Thickness(2, 0, 2, 0)
            .Height = fH
            .MaxHeight = fH
            AddHandler .MouseDown, AddressOf Display_Dice.OnDice_Click
        End With
        ' The white die takes the last column, 8, next to the red one.
        Grid.SetRow(glDiceImage(iDW), 3)
        Grid.SetRowSpan(glDiceImage(iDW), 2)
        Grid.SetColumn(glDiceImage(iDW), 8)
        g.Children.Add(glDiceImage(iDW))

    End Sub
    ''' <summary>
    ''' One-die counterpart of ShowBPEDice2D6: clears the dice display and names, claims the first
    ''' free slot for a red die only, and places it in column 7 spanning rows 2 and 3 of the one-die
    ''' strip.
    ''' </summary>
    Public Sub ShowBPEDice(ByVal g As Grid)
        Dim iDR As Integer = 0

        If glGame(glData.RTSGame).Auto Then Exit Sub

        ' bdr 2: show the dice which are clickable only if that type of die CAN be used. 

        ClearDiceDisplay()

        Dim fH As Single = glSeasonW.FindName("FS_1").height * 1.2

        ClearDiceNames()

        For iD = 1 To 4 Step 1
            If glGame(glData.RTSGame).Dice.ID(iD) = 0 Then
                glGame(glData.RTSGame).Dice.ID(iD) = iD
                glGame(glData.RTSGame).Dice.WhichDice(iD) = "R"
                iDR = iD
                Exit For
            End If
        Next


        'Display the Red Die

        Dim s As String = GetDiceHolder("R")
        Dim biDice As New BitmapImage(New Uri(s))

        glDiceImage(iDR) = New Image
        With glDiceImage(iDR)
            .Source = biDice
            .Tag = "Y"
            .Name = "BPEG"
            .Style = .FindResource("DisplayImage")
            .HorizontalAlignment = Windows.HorizontalAlignment.Center
            .VerticalAlignment = Windows.VerticalAlignment.Center
            .Margin = New Thickness(2, 0, 2, 0)
            .Height = fH
            .MaxHeight = fH
            AddHandler .MouseDown, AddressOf Display_Dice.OnDice_Click
        End With
        ' One row higher than on the two-dice strip, beside the face and value rows.
        Grid.SetRow(glDiceImage(iDR), 2)
        Grid.SetRowSpan(glDiceImage(iDR), 2)
        Grid.SetColumn(glDiceImage(iDR), 7)
        g.Children.Add(glDiceImage(iDR))


    End Sub


    ''' <summary>
    ''' Adds a stroked rectangle over a block of grid cells. Note picks the edge it keeps to (B
    ''' bottom, T top, L left, R right) while it stretches along the other axis; any other Note
    ''' leaves both alignments at the default Stretch, outlining the whole block.
    ''' </summary>
    Public Sub DrawGLine(ByVal g As Grid, ByVal iRow As Integer, iColumn As Integer, iRowSpan As Integer, iColSpan As Integer, Color As Color, Note As String, Thickness As Integer)
        Dim L As New System.Windows.Shapes.Rectangle

        L.Stroke = New SolidColorBrush(Color)
        L.SnapsToDevicePixels = True
        L.StrokeThickness = Thickness

        Grid.SetRow(L, iRow)
        Grid.SetRowSpan(L, iRowSpan)
        Grid.SetColumnSpan(L, iColSpan)
        Grid.SetColumn(L, iColumn)

        Select Case Note
            Case "B"
                L.HorizontalAlignment = HorizontalAlignment.Stretch
                L.VerticalAlignment = VerticalAlignment.Bottom
            Case "T"
                L.HorizontalAlignment = HorizontalAlignment.Stretch
                L.VerticalAlignment = VerticalAlignment.Top
            Case "L"
                L.HorizontalAlignment = HorizontalAlignment.Left
                L.VerticalAlignment = VerticalAlignment.Stretch
            Case "R"
                L.HorizontalAlignment = HorizontalAlignment.Right
                L.VerticalAlignment = VerticalAlignment.Stretch
        End Select
        g.Children.Add(L)

    End Sub

    ''' <summary>
    ''' Landscape layout of the two-dice card, drawn into one of three grids chosen by iWhich: 0 the
    ''' main card, 1 g_BallparkCardS2D6 and 2 g_BallparkCardT2D6. Rows and columns are swapped
    ''' relative to the portrait card: Column 6 runs across the top three rows (left-handed ranges,
    ''' band numbers 6 to 11, right-handed ranges), and a nested grid below holds the Column 2 and
    ''' Column 3 ranges beside the park picture and the foul-pop line.
    ''' </summary>
    Public Sub DisplayBallpark2D6Land(Optional ByVal Column As Integer = 0, Optional ByVal iWhich As Integer = 0)
        'You can set Column to override the glData.Column. This is to show the card 
        'a bit differently when resolving the hit location. 

        If iWhich = 0 Then
            ' Only the main card is skipped in auto games; the other two are drawn regardless.
            If glGame(glData.RTSGame).Auto Then Exit Sub
        End If
        Dim iSize7 As Single = GetFontSize(14, True)
        Dim iSize6 As Single = GetFontSize(12, True)
        Dim iSize5 As Single = GetFontSize(10, True)

        Dim br As New SolidColorBrush(Colors.DarkRed)
        Dim fH As Single = 0

        Dim g As New Grid
        Select Case iWhich
            Case 0
                g = glSeasonW.g_BallparkCard2D6
                ' The bat card and stadium sizes are captured the first time SeasonWH is still 0
                ' and reused afterwards; every card builder in this module sizes its card from
                ' these values.
                If glData.SeasonWH = 0 Then
                    glData.SeasonWH = glSeasonW.bdr_BatCard.ActualHeight
                    glData.SeasonWW = glSeasonW.bdr_BatCard.Width
                    glData.SeasonFullW = glSeasonW.g_Stadium.ActualWidth
                End If
                ' Landscape swaps the bat card's dimensions: width is 1.2 times its height, capped
                ' at 95% of a quarter of the stadium width, and height is the bat card's width.
                ' Example: bat card height 400 and stadium width 1600 give 480, capped to 380.
                glSeasonW.bdr_BallparkCard2D6.Width = glData.SeasonWH * 1.2
                If glSeasonW.bdr_BallparkCard2D6.Width > glData.SeasonFullW / 4 * 0.95 Then glSeasonW.bdr_BallparkCard2D6.Width = glData.SeasonFullW / 4 * 0.95
                glSeasonW.bdr_BallparkCard2D6.Height = glData.SeasonWW
                fH = glSeasonW.bdr_BallparkCard2D6.Height
                ' Any exception while building the tooltip is caught and ignored, so the card is
                ' still drawn.
                Try
                    If glUserOptions.ToolTips Then
                        glSeasonW.bdr_BallparkCard2D6.ToolTip = GetToolTip("Right-Click", "Toggle Park Display/Fielding Team Lineup", "", "")
                    End If
                Catch
                End Try
                ' Mouse-down on the card is routed to Display_GamePC.ToggleBP.
                AddHandler glSeasonW.bdr_BallparkCard2D6.MouseDown, AddressOf Display_GamePC.ToggleBP
            Case 1
                g = glSeasonW.g_BallparkCardS2D6
                fH = glSeasonW.bdr_BallparkCardS2D6.Height
            Case 2
                g = glSeasonW.g_BallparkCardT2D6
                fH = glSeasonW.bdr_BallparkCardT2D6.Height

        End Select
        With g
            .Margin = New Thickness(4)
            .Background = Brushes.White
            ' The row unit f is the card height divided by 11.5; SetGrid builds 11 rows and 9
            ' columns, the nine-digit string matching the nine columns. Clearing the children
            ' afterwards lets the same grid be redrawn without leftovers from an earlier card.
            Dim f As Single = fH / 11.5
            SetGrid(g, 11, 9, f, "112222222")
            .Children.Clear()

            Dim s As String = ""
            Dim s1 As String

            If Len(Trim(glGame(glData.RTSGame).Park.PName(1))) > 0 Then
                s = UCase(Trim(glGame(glData.RTSGame).Park.PName(0))) & " " & Trim(glGame(glData.RTSGame).Park.PName(1))
            Else
                s = UCase(Trim(glGame(glData.RTSGame).Park.PName(0)))
            End If

            ' Team-colour band behind the Column 6 band numbers (row 1) and rule lines under rows
            ' 0 and 2, from column 2 rightwards.
            AddBorder(g, 1, 2, GetTeamColor(glGA(glData.RTSGame).Team(1).id, 2), GetTeamColor(glGA(glData.RTSGame).Team(1).id, 2), 1, 7, 0, "")
            DrawGLine(g, 0, 2, 1, 7, GetTeamColor(glGA(glData.RTSGame).Team(1).id, 3), "B", GetThickness(2))
            DrawGLine(g, 2, 2, 1, 7, GetTeamColor(glGA(glData.RTSGame).Team(1).id, 2), "B", GetThickness(2))

            ' The park name runs down column 0 across all 11 rows.
            AddTB(g, s, GetFontSize(15, True), 0, 0, Colors.Black, "CB", 11, 1, 2, 0, "", True)

            ' A team with year 3000 is labelled with the A-F prefix instead of a year; the team
            ' line runs down column 1.
            If glGame(glData.RTSGame).glTeam(1).Year = 3000 Then
                s = "A-F " & Trim(glGame(glData.RTSGame).glTeam(1).Name)
            Else
                s = Trim(glGame(glData.RTSGame).glTeam(1).Year) & " " & Trim(glGame(glData.RTSGame).glTeam(1).Name)
            End If
            AddTB(g, s, iSize6, 0, 1, Colors.Black, "CI", 11, 1, 4, 0, "", True)
            AddTB(g, "LHB", iSize6, 0, 2, Colors.Black, "CB", 1, 1, 6, 0, "", False)
            AddTB(g, "RHB", iSize6, 2, 2, Colors.Black, "CB", 1, 1, 6, 0, "", False)


            AddTB(g, "Col 6", iSize6, 1, 2, GetTeamColor(glGA(glData.RTSGame).Team(1).id, 1), "CB", 1, 1, 4, 0, "", False)

            ' Nested grid covering rows 3 to 10 and columns 2 to 8: its column 0 holds Column 2
            ' ranges, column 1 band numbers, column 2 Column 3 ranges, and column 3 the park
            ' picture with the foul-pop line in the last row.
            Dim bdr As New Grid
            g.Children.Add(bdr)
            Grid.SetRow(bdr, 3)
            Grid.SetRowSpan(bdr, 8)
            Grid.SetColumn(bdr, 2)
            Grid.SetColumnSpan(bdr, 7)

            SetGrid(bdr, 8, 4, f, "2129")

            AddTB(bdr, "Col 2", iSize6, 0, 0, Colors.Black, "CB", 1, 1, 6, 0, "", False)
            AddTB(bdr, "Col 3", iSize6, 0, 2, Colors.Black, "CB", 1, 1, 6, 0, "", False)

            ' Headers sit in nested row 1, so band rows run from nested row 2.
            AddTB(bdr, "55+60", iSize5, 1, 0, Colors.DarkRed, "CB", 1, 1, 4, 0, "", False)
            AddTB(bdr, "Hit?", iSize5, 1, 2, Colors.DarkRed, "CB", 1, 1, 4, 0, "", False)

            DrawGLine(bdr, 1, 0, 1, 3, Colors.Black, "B", 1)

            ' Light grey shading on nested rows 2, 4 and 6 of both range columns and on outer
            ' columns 3, 5 and 7 of the Column 6 rows, giving alternating bands.
            AddBorder(bdr, 6, 0, Colors.LightGray, Colors.LightGray, 1, 1, 1, "")
            AddBorder(bdr, 2, 0, Colors.LightGray, Colors.LightGray, 1, 1, 1, "")
            AddBorder(bdr, 4, 0, Colors.LightGray, Colors.LightGray, 1, 1, 1, "")

            AddBorder(bdr, 6, 2, Colors.LightGray, Colors.LightGray, 1, 1, 1, "")
            AddBorder(bdr, 2, 2, Colors.LightGray, Colors.LightGray, 1, 1, 1, "")
            AddBorder(bdr, 4, 2, Colors.LightGray, Colors.LightGray, 1, 1, 1, "")

            AddBorder(g, 0, 3, Colors.LightGray, Colors.LightGray, 1, 1, 1, "")
            AddBorder(g, 0, 5, Colors.LightGray, Colors.LightGray, 1, 1, 1, "")
            AddBorder(g, 0, 7, Colors.LightGray, Colors.LightGray, 1, 1, 1, "")

            AddBorder(g, 2, 3, Colors.LightGray, Colors.LightGray, 1, 1, 1, "")
            AddBorder(g, 2, 5, Colors.LightGray, Colors.LightGray, 1, 1, 1, "")
            AddBorder(g, 2, 7, Colors.LightGray, Colors.LightGray, 1, 1, 1, "")

            'Add Ballpark Image
            Dim sFile As String = ""
            ' The T card (iWhich 2) shows the picture of the park belonging to glData.Team; the
            ' others show the current game's park. The table ranges below always come from the
            ' current game's park.
            If iWhich = 2 Then
                sFile = fGetBallParkPic(glParkDB(glTeamsDB(glData.Team).Park), 3, True, False)

            Else
                sFile = fGetBallParkPic(glGame(glData.RTSGame).Park, 3, False, False)
            End If
            ' No picture is added when fGetBallParkPic returns an empty path.
            If sFile <> "" Then
                AddGridImage(sFile, bdr, 0, 3, 7, 1, True, 0, "", True)
            End If

            Dim iD As Color
            ' Each pass fills one band of every table: Column 6 ranges in outer columns 3 to 8
            ' (row 0 left-handed, row 2 right-handed) with numbers 6 to 11 between them, and
            ' Column 2 and Column 3 ranges in nested rows 2 to 7.
            For iRow = 1 To 6 Step 1
                s = GetRange(glGame(glData.RTSGame).Park.Col6LNew(iRow - 1), glGame(glData.RTSGame).Park.Col6LNew(iRow))
                iD = Colors.Black

                AddTB(g, s, iSize5, 0, 2 + iRow, iD, "CB", 1, 1, 6, 0, "", False)

                s = Format(iRow + 5, "")
                AddTB(g, s, iSize6, 1, 2 + iRow, GetTeamColor(glGA(glData.RTSGame).Team(1).id, 1), "CB", 1, 1, 4, 0, "", False)

                s = GetRange(glGame(glData.RTSGame).Park.Col6RNew(iRow - 1), glGame(glData.RTSGame).Park.Col6RNew(iRow))
                AddTB(g, s, iSize5, 2, 2 + iRow, iD, "CB", 1, 1, 6, 0, "", False)

                ' Column 2 has only five bands, so the sixth pass skips it.
                If iRow < 6 Then
                    s = GetRange(glGame(glData.RTSGame).Park.Col2New(iRow - 1), glGame(glData.RTSGame).Park.Col2New(iRow))
                    iD = Colors.Black
                    AddTB(bdr, s, iSize5, 1 + iRow, 0, iD, "CB", 1, 1, 6, 0, "", False)
                End If

                ' The sixth Column 3 band is labelled 62, the value the two-dice pop-up uses for
                ' it.
                s = Format(iRow, "")
                If iRow = 6 Then s = "62"
                AddTB(bdr, s, iSize6, 1 + iRow, 1, Colors.DarkRed, "CB", 1, 1, 4, 0, "", False)

                s = GetRange(glGame(glData.RTSGame).Park.Col3New(iRow - 1), glGame(glData.RTSGame).Park.Col3New(iRow))
                iD = Colors.Black
                AddTB(bdr, s, iSize5, 1 + iRow, 2, iD, "CB", 1, 1, 6, 0, "", False)


            Next
            s = ""

            DrawGLine(g, 0, 2, 11, 1, Colors.Black, "L", 1)

            ' Foul-pop line: a tan three-column grid in the last nested row under the picture
            ' holding the label, the caught range and the foul range.
            Dim gFoul As New Grid
            bdr.Children.Add(gFoul)
            Grid.SetRow(gFoul, 7)
            Grid.SetColumn(gFoul, 3)
            Grid.SetColumnSpan(gFoul, 1)
            SetGrid(gFoul, 1, 3, f, "111")
            AddBorder(gFoul, 0, 0, Color.FromRgb(245, 221, 185), Color.FromRgb(245, 221, 185), 1, 3, 0, "")

            iD = Colors.Black
            AddTB(gFoul, "Foul pops:", GetFontSize(10, True), 0, 0, Colors.Black, "LI", 1, 1, 4, 0, "", False)
            ' FoulNew 0 means no caught range and only the foul text appears; 66 or more means no
            ' foul range. Example: FoulNew 24 prints 11-24 foul out and 25-66 foul.
            If glGame(glData.RTSGame).Park.FoulNew <> 0 Then
                s = GetRange(0, glGame(glData.RTSGame).Park.FoulNew)
                s = s & " foul out"
                AddTB(gFoul, s, GetFontSize(9, True), 0, 1, iD, "L", 1, 3, 6, 0, "", False)
            End If

            s = ""
            If glGame(glData.RTSGame).Park.FoulNew < 66 Then
                s = GetRange(glGame(glData.RTSGame).Park.FoulNew, 66)
                s = s & " foul"
                AddTB(gFoul, s, GetFontSize(9, True), 0, 2, iD, "R", 1, 3, 6, 0, "", False)
            End If

        End With

        ' Shows the card just drawn; for iWhich 1 the one-die S card is collapsed so only one of
        ' the pair is visible. iWhich 2 changes no visibility here.
        Select Case iWhich
            Case 0
                glSeasonW.bdr_BallparkCard2D6.Visibility = Visibility.Visible
            Case 1
                glSeasonW.bdr_BallparkCardS2D6.Visibility = Visibility.Visible
                glSeasonW.bdr_BallparkCardS.Visibility = Visibility.Collapsed
        End Select

    End Sub
    ''' <summary>
    ''' Portrait layout of the two-dice card, with the same iWhich targets as the other layouts and
    ''' the grids shared with the one-die and RAFT cards. From the top: park name, team, Column 6
    ''' left-handed ranges, band numbers 6 to 11, right-handed ranges, Column 2 heading, band
    ''' numbers and ranges, park picture, Column 3 heading, band numbers and ranges, and foul pops.
    ''' A non-zero Column greys every table except the one being resolved, 7 standing for the foul
    ''' pops.
    ''' </summary>
    Public Sub DisplayBallpark2D6(Optional ByVal Column As Integer = 0, Optional ByVal iWhich As Integer = 0)
        'You can set Column to override the glData.Column. This is to show the card 
        'a bit differently when resolving the hit location. 

        If iWhich = 0 Then
            If glGame(glData.RTSGame).Auto Then Exit Sub
        End If
        Dim iSize7 As Single = GetFontSize(14, True)
        Dim iSize6 As Single = GetFontSize(12, True)
        Dim iSize5 As Single = GetFontSize(10, True)
        Dim iSize4 As Single = GetFontSize(9, True)

        Dim br As New SolidColorBrush(Colors.DarkRed)
        Dim fH As Single = 0

        Dim g As New Grid
        Select Case iWhich
            Case 0
                g = glSeasonW.g_BallparkCard
                If glData.SeasonWH = 0 Then
                    glData.SeasonWH = glSeasonW.bdr_BatCard.ActualHeight
                    glData.SeasonWW = glSeasonW.bdr_BatCard.Width
                    glData.SeasonFullW = glSeasonW.g_Stadium.ActualWidth
                End If
                ' Portrait keeps the bat card's height and width unchanged.
                glSeasonW.bdr_BallparkCard.Height = glData.SeasonWH
                glSeasonW.bdr_BallparkCard.Width = glData.SeasonWW
                fH = glSeasonW.bdr_BallparkCard.Height
                Try
                    If glUserOptions.ToolTips Then
                        glSeasonW.bdr_BallparkCard.ToolTip = GetToolTip("Right-Click", "Toggle Park Display/Fielding Team Lineup", "", "")
                    End If
                Catch
                End Try
                AddHandler glSeasonW.bdr_BallparkCard.MouseDown, AddressOf Display_GamePC.ToggleBP
            Case 1
                g = glSeasonW.g_BallparkCardS
                fH = glSeasonW.bdr_BallparkCardS.Height
            Case 2
                g = glSeasonW.g_BallparkCardT
                fH = glSeasonW.bdr_BallparkCardT.Height
        End Select

        With g
            .Margin = New Thickness(4)
            .Background = Brushes.White
            ' The row unit is a 21.5th of the card height, and row 8, the picture row, is then set
            ' to nine units.
            Dim f As Single = fH / 21.5
            SetGrid(g, 13, 7, f, "1111111")
            .RowDefinitions(8).Height = New GridLength(f * 9, GridUnitType.Pixel)

            .Children.Clear()

            Dim s As String = ""
            Dim s1 As String

            If Len(Trim(glGame(glData.RTSGame).Park.PName(1))) > 0 Then
                s = UCase(Trim(glGame(glData.RTSGame).Park.PName(0))) & " " & Trim(glGame(glData.RTSGame).Park.PName(1))
            Else
                s = UCase(Trim(glGame(glData.RTSGame).Park.PName(0)))
            End If

            ' Background bands: team colour behind the band-number row 3, blue-grey across the
            ' Column 2 rows 5 to 7, green across the Column 3 rows 9 to 11 and tan behind the foul
            ' row 12.
            AddBorder(g, 3, 0, GetTeamColor(glGA(glData.RTSGame).Team(1).id, 2), GetTeamColor(glGA(glData.RTSGame).Team(1).id, 2), 1, 7, 0, "")
            AddBorder(g, 5, 0, Color.FromRgb(212, 227, 230), Color.FromRgb(212, 227, 230), 3, 7, 0, "")
            AddBorder(g, 9, 0, Color.FromRgb(207, 227, 207), Color.FromRgb(207, 227, 207), 3, 7, 0, "")
            AddBorder(g, 12, 0, Color.FromRgb(245, 221, 185), Color.FromRgb(245, 221, 185), 1, 7, 0, "")

            AddTB(g, s, GetFontSize(14, True), 0, 0, Colors.Black, "C", 1, 7, 2, 0, "", False)

            If glGame(glData.RTSGame).glTeam(1).Year = 3000 Then
                s = "A-F " & Trim(glGame(glData.RTSGame).glTeam(1).Name)
            Else
                s = Trim(glGame(glData.RTSGame).glTeam(1).Year) & " " & Trim(glGame(glData.RTSGame).glTeam(1).Name)
            End If
            AddTB(g, s, iSize6, 1, 0, Colors.Black, "CI", 1, 7, 4, 0, "", False)

            DrawGLine(g, 6, 2, 1, 7, Colors.Black, "B", 1)
            DrawGLine(g, 10, 1, 1, 7, Colors.Black, "B", 1)

            s = "Col 2: Looping drive to outfield"
            s = "Column 2"

            AddTB(g, s, iSize5, 5, 1, Colors.Black, "CB", 1, 7, 4, 0, "", False)

            s = "Col 3: Short fly out or SINGLE"
            s = "Column 3"
            AddTB(g, s, iSize5, 9, 0, Colors.Black, "CB", 1, 7, 4, 0, "", False)

            AddTB(g, "LHB", iSize6, 2, 0, Colors.Black, "CB", 1, 1, 6, 0, "", False)
            AddTB(g, "RHB", iSize6, 4, 0, Colors.Black, "CB", 1, 1, 6, 0, "", False)

            AddTB(g, "dice#", iSize5, 7, 0, Colors.Black, "CB", 1, 2, 4, 0, "", False)

            ' The 55+60 and dice# labels fill the first two columns of rows 6 and 7, so the five
            ' Column 2 bands sit in columns 2 to 6.
            AddTB(g, "55+60", iSize6, 6, 0, Colors.DarkRed, "CB", 1, 2, 4, 0, "", False)
            AddTB(g, "dice#", iSize5, 11, 0, Colors.Black, "CB", 1, 1, 4, 0, "", False)

            AddTB(g, "Foul pops:", GetFontSize(9, True), 12, 0, Colors.Black, "LI", 1, 2, 4, 0, "", False)

            AddBorder(g, 2, 1, Colors.LightGray, Colors.LightGray, 1, 1, 1, "")
            AddBorder(g, 2, 3, Colors.LightGray, Colors.LightGray, 1, 1, 1, "")
            AddBorder(g, 2, 5, Colors.LightGray, Colors.LightGray, 1, 1, 1, "")

            AddBorder(g, 4, 1, Colors.LightGray, Colors.LightGray, 1, 1, 1, "")
            AddBorder(g, 4, 3, Colors.LightGray, Colors.LightGray, 1, 1, 1, "")
            AddBorder(g, 4, 5, Colors.LightGray, Colors.LightGray, 1, 1, 1, "")

            'Add Ballpark Image
            Dim sFile As String = ""
            If iWhich = 2 Then
                sFile = fGetBallParkPic(glParkDB(glTeamsDB(glData.Team).Park), 3, True, False)
            Else
                sFile = fGetBallParkPic(glGame(glData.RTSGame).Park, 3, False, False)
            End If
            If sFile <> "" Then
                AddGridImage(sFile, g, 8, 0, 1, 7, True, 0, "", False)
            End If

            Dim iD As Color
            For iRow = 1 To 6 Step 1
                s = GetRange(glGame(glData.RTSGame).Park.Col6LNew(iRow - 1), glGame(glData.RTSGame).Park.Col6LNew(iRow))
                iD = Colors.Black
                ' Grey-out rule: with Column 0 every table stays black; otherwise only the table
                ' whose column number matches stays black. Example: Column 3 greys Column 6,
                ' Column 2 and the foul line.
                If Column <> 0 And Column <> 6 Then
                    iD = Colors.Gray
                End If


                AddTB(g, s, iSize4, 2, iRow, iD, "CB", 1, 1, 6, 0, "", False)

                s = GetRange(glGame(glData.RTSGame).Park.Col6RNew(iRow - 1), glGame(glData.RTSGame).Park.Col6RNew(iRow))
                AddTB(g, s, iSize4, 4, iRow, iD, "CB", 1, 1, 6, 0, "", False)

                s = Format(iRow + 5, "")
                AddTB(g, s, iSize6, 3, iRow, GetTeamColor(glGA(glData.RTSGame).Team(1).id, 1), "CB", 1, 1, 4, 0, "", False)
                s = Format(iRow, "")
                ' Column 2 band numbers 1 to 5 shift one column right to line up with their
                ' ranges; Column 3 uses columns 1 to 6 and labels its sixth band 62.
                If iRow < 6 Then AddTB(g, s, iSize6, 6, 1 + iRow, Colors.DarkRed, "CB", 1, 1, 4, 0, "", False)
                If iRow = 6 Then s = "62"
                AddTB(g, s, iSize6, 10, iRow, Colors.DarkRed, "CB", 1, 1, 4, 0, "", False)

                If iRow < 6 Then
                    s = GetRange(glGame(glData.RTSGame).Park.Col2New(iRow - 1), glGame(glData.RTSGame).Park.Col2New(iRow))
                    iD = Colors.Black
                    If Column <> 0 And Column <> 2 Then
                        iD = Colors.Gray
                    End If
                    AddTB(g, s, iSize4, 7, 1 + iRow, iD, "CB", 1, 1, 6, 0, "", False)
                End If


                s = GetRange(glGame(glData.RTSGame).Park.Col3New(iRow - 1), glGame(glData.RTSGame).Park.Col3New(iRow))
                iD = Colors.Black
                If Column <> 0 And Column <> 3 Then
                    iD = Colors.Gray
                End If
                AddTB(g, s, iSize4, 11, iRow, iD, "CB", 1, 1, 6, 0, "", False)

            Next
            s = ""

            iD = Colors.Black
            If Column <> 0 And Column <> 7 Then
                iD = Colors.Gray
            End If

            ' FoulNew 0 omits the caught range and 66 or more omits the foul range.
            If glGame(glData.RTSGame).Park.FoulNew <> 0 Then
                s = GetRange(0, glGame(glData.RTSGame).Park.FoulNew)
                s = s & " foul out"
                AddTB(g, s, GetFontSize(9, True), 12, 2, iD, "L", 1, 3, 6, 0, "", False)
            End If

            s = ""
            If glGame(glData.RTSGame).Park.FoulNew < 66 Then
                s = GetRange(glGame(glData.RTSGame).Park.FoulNew, 66)
                s = s & " foul"
                AddTB(g, s, GetFontSize(9, True), 12, 5, iD, "C", 1, 4, 6, 0, "", False)
            End If

        End With

        ' For iWhich 1 the two-dice S card is collapsed so only this card shows.
        Select Case iWhich
            Case 0
                glSeasonW.bdr_BallparkCard.Visibility = Visibility.Visible
            Case 1
                glSeasonW.bdr_BallparkCardS.Visibility = Visibility.Visible
                glSeasonW.bdr_BallparkCardS2D6.Visibility = Visibility.Collapsed
        End Select

    End Sub
    ''' <summary>
    ''' Formats one band of a two-dice table from two boundaries on a two-digit scale whose digits
    ''' run 1 to 6: D1, the previous band's upper bound, is excluded and D2, this band's upper
    ''' bound, is included. The start is D1 stepped to the next value on that scale. Examples: (23,
    ''' 35) gives 24-35, (26, 34) gives 31-34, (23, 24) gives 24 and (0, 16) gives 11-16.
    ''' </summary>
    Public Function GetRange(ByVal D1 As Integer, ByVal D2 As Integer) As String

        Dim iD10 As Integer
        Dim iD1 As Integer
        Dim s As String

        ' Both bounds 0 means an empty band, shown as a dash.
        If D1 = 0 And D2 = 0 Then
            s = "-"
        ElseIf D1 = 0 Then
            s = "11"
        ElseIf D1 = 66 And D2 = 66 Then
            s = "-"
        ElseIf D2 = 0 Then
            s = "-"
        Else
            ' Splits D1 into tens and units; Int drops the fraction of D1 / 10, so 45 gives 4 and
            ' 5.
            iD10 = Int(D1 / 10)
            iD1 = D1 - iD10 * 10
            ' A units digit of 6 rolls over to the next tens with units 1 (36 becomes 41); any
            ' other units digit goes up by one (35 becomes 36).
            If iD1 = 6 Then
                iD10 = iD10 + 1
                iD1 = 1
            Else
                iD1 = iD1 + 1
            End If

            D1 = iD10 * 10 + iD1

            s = Format(D1, "")
        End If

        ' Only a band whose start differs from its end gets the -D2 suffix, so a one-value band
        ' prints a single number.
        If D1 <> D2 Then
            If D2 <> 0 Then
                s = s + "-" & CStr(D2)
            End If
        End If

        If s = "11-11" Then s = "11"

        Return s
    End Function
    ''' <summary>
    ''' RAFT layout of the card, using the same grids and iWhich handling as the one-die card.
    ''' Results come from glRaftTables, indexed by the park's RAFT table numbers and a cell
    ''' position; a cell of 1 gives HR (1B for Column 4) and anything else 1b (Out for Column 4),
    ''' shaded gold and grey respectively. Column 2 is a single signed modifier, and foul pops use
    ''' the one-die Park.Foul value.
    ''' </summary>
    Public Sub DisplayBallparkRAFT(Optional ByVal Column As Integer = 0, Optional ByVal iWhich As Integer = 0)
        'You can set Column to override the glData.Column. This is to show the card 
        'a bit differently when resolving the hit location. 

        If iWhich = 0 Then
            If glGame(glData.RTSGame).Auto Then Exit Sub
        End If

        Dim iSize7 As Single = GetFontSize(14, True)
        Dim iSize6 As Single = GetFontSize(12, True)


        Dim fH As Single = 0

        Dim g As New Grid
        Select Case iWhich
            Case 0
                g = glSeasonW.g_BallparkCard
                If glData.SeasonWH = 0 Then
                    glData.SeasonWH = glSeasonW.bdr_BatCard.ActualHeight
                    glData.SeasonWW = glSeasonW.bdr_BatCard.Width
                    glData.SeasonFullW = glSeasonW.g_Stadium.ActualWidth
                End If

                glSeasonW.bdr_BallparkCard.Height = glData.SeasonWH
                glSeasonW.bdr_BallparkCard.Width = glData.SeasonWW
                fH = glSeasonW.bdr_BallparkCard.Height
                Try
                    If glUserOptions.ToolTips Then
                        glSeasonW.bdr_BallparkCard.ToolTip = GetToolTip("Right-Click", "Toggle Park Display/Fielding Team Lineup", "", "")
                    End If
                Catch
                End Try
                AddHandler glSeasonW.bdr_BallparkCard.MouseDown, AddressOf Display_GamePC.ToggleBP
            Case 1
                g = glSeasonW.g_BallparkCardS
                fH = glSeasonW.bdr_BallparkCardS.Height
            Case 2
                g = glSeasonW.g_BallparkCardT
                fH = glSeasonW.bdr_BallparkCardT.Height

        End Select

        With g
            .Margin = New Thickness(4)
            .Background = Brushes.White
            ' The row unit is a 20.5th of the card height; row 7, the picture row, is set to eight
            ' units.
            Dim f As Single = fH / 20.5
            SetGrid(g, 13, 7, f, "3222222222")
            .RowDefinitions(7).Height = New GridLength(f * 8, GridUnitType.Pixel)

            .Children.Clear()

            Dim bdr As New Border
            bdr.Background = New SolidColorBrush(Color.FromRgb(247, 238, 213))
            Grid.SetRow(bdr, 2)
            Grid.SetRowSpan(bdr, 99)
            Grid.SetColumnSpan(bdr, 99)

            Dim s As String = ""

            If Len(Trim(glGame(glData.RTSGame).Park.PName(1))) > 0 Then
                s = UCase(Trim(glGame(glData.RTSGame).Park.PName(0))) & " " & Trim(glGame(glData.RTSGame).Park.PName(1))
            Else
                s = UCase(Trim(glGame(glData.RTSGame).Park.PName(0)))
            End If

            ' Cream bands behind the Column 4 heading (row 8), the Column 2 modifier (row 11) and
            ' the foul row (12).
            AddBorder(g, 11, 0, Color.FromRgb(245, 238, 213), Color.FromRgb(245, 238, 213), 1, 7, 0, "")
            AddBorder(g, 12, 0, Color.FromRgb(245, 238, 213), Color.FromRgb(245, 238, 213), 1, 7, 0, "")
            AddBorder(g, 8, 0, Color.FromRgb(245, 238, 213), Color.FromRgb(245, 238, 213), 1, 7, 0, "")

            AddTB(g, s, GetFontSize(14, True), 0, 0, Colors.Black, "C", 1, 7, 2, 0, "", False)

            If glGame(glData.RTSGame).glTeam(1).Year = 3000 Then
                s = "A-F " & Trim(glGame(glData.RTSGame).glTeam(1).Name)
            Else
                s = Trim(glGame(glData.RTSGame).glTeam(1).Year) & " " & Trim(glGame(glData.RTSGame).glTeam(1).Name)
            End If
            AddTB(g, s, iSize6, 1, 0, Colors.Black, "CI", 1, 7, 4, 0, "", False)

            ' Black rules from AddBPBorder, whose four integers are left, top, right and bottom
            ' thickness: side and top rules on the column 0 label cells, and two full-width
            ' borders drawing the top and bottom rules of row 4.
            g.Children.Add(AddBPBorder(2, 0, 1, 1, 1, 0))
            g.Children.Add(AddBPBorder(3, 0, 1, 1, 1, 0))
            g.Children.Add(AddBPBorder(4, 0, 0, 2, 0, 0, True))
            g.Children.Add(AddBPBorder(4, 0, 0, 0, 0, 2, True))
            g.Children.Add(AddBPBorder(5, 0, 1, 0, 1, 0))
            g.Children.Add(AddBPBorder(6, 0, 1, 1, 1, 1))

            g.Children.Add(AddBPBorder(9, 0, 1, 1, 1, 0))
            g.Children.Add(AddBPBorder(10, 0, 1, 1, 1, 1))

            AddTB(g, "11", iSize6, 2, 0, Colors.DarkRed, "CB", 1, 1, 4, 0, "", False)
            AddTB(g, "12", iSize6, 3, 0, Colors.DarkRed, "CB", 1, 1, 4, 0, "", False)

            AddBorder(g, 4, 0, GetTeamColor(glGA(glData.RTSGame).Team(1).id, 2), GetTeamColor(glGA(glData.RTSGame).Team(1).id, 2), 1, 7, 0, "")
            AddTB(g, "Col 6", GetFontSize(10, False), 4, 0, GetTeamColor(glGA(glData.RTSGame).Team(1).id, 1), "CB", 1, 1, 4, 0, "", False)

            AddTB(g, "11", iSize6, 5, 0, Colors.DarkRed, "CB", 1, 1, 4, 0, "", False)
            AddTB(g, "12", iSize6, 6, 0, Colors.DarkRed, "CB", 1, 1, 4, 0, "", False)

            AddTB(g, "Col 4", iSize6, 8, 0, Colors.Black, "CB", 1, 1, 4, 0, "", False)
            AddTB(g, "20", iSize6, 9, 0, Colors.DarkRed, "CB", 1, 1, 4, 0, "", False)

            AddTB(g, "21", iSize6, 10, 0, Colors.DarkRed, "CB", 1, 1, 4, 0, "", False)
            AddTB(g, "FOUL POP", GetFontSize(9, True), 12, 0, Colors.Black, "CB", 1, 2, 4, 0, "", False)

            'Add Ballpark Image
            Dim sFile As String = ""
            If iWhich = 2 Then
                sFile = fGetBallParkPic(glParkDB(glTeamsDB(glData.Team).Park), 3, True, False)
            Else
                sFile = fGetBallParkPic(glGame(glData.RTSGame).Park, 3, False, False)
            End If
            If sFile <> "" Then
                AddGridImage(sFile, g, 7, 0, 1, 7, True, 0, "", False)
            End If

            Dim iD As Color
            For iRow = 1 To 6 Step 1
                ' Left-handed Column 6: table positions 13 to 18 give row 11 for faces 1 to 6, and
                ' 19 to 24 give row 12. Each cell is shaded before its text is added so the text
                ' draws over the shading.
                If glRaftTables(glGame(glData.RTSGame).Park.RAFT_Col6_LHB, 12 + iRow) = "1" Then s = "HR" Else s = "1b"

                If s = "HR" Then g.Children.Add(AddGreenBorder(2, iRow))
                If s = "1b" Then g.Children.Add(AddLightGreenBorder(2, iRow))

                iD = Colors.Black
                AddTB(g, s, iSize6, 2, iRow, iD, "C", 1, 1, 6, 0, "", False)

                If glRaftTables(glGame(glData.RTSGame).Park.RAFT_Col6_LHB, 18 + iRow) = "1" Then s = "HR" Else s = "1b"

                If s = "HR" Then g.Children.Add(AddGreenBorder(3, iRow))
                If s = "1b" Then g.Children.Add(AddLightGreenBorder(3, iRow))
                AddTB(g, s, iSize6, 3, iRow, iD, "C", 1, 1, 6, 0, "", False)

                ' The right-handed rows 11 and 12 read the same positions from the RHB table and
                ' are drawn in grid rows 5 and 6.
                If glRaftTables(glGame(glData.RTSGame).Park.RAFT_Col6_RHB, 12 + iRow) = "1" Then s = "HR" Else s = "1b"
                If s = "HR" Then g.Children.Add(AddGreenBorder(5, iRow))
                If s = "1b" Then g.Children.Add(AddLightGreenBorder(5, iRow))
                AddTB(g, s, iSize6, 5, iRow, iD, "C", 1, 1, 6, 0, "", False)

                If glRaftTables(glGame(glData.RTSGame).Park.RAFT_Col6_RHB, 18 + iRow) = "1" Then s = "HR" Else s = "1b"
                If s = "HR" Then g.Children.Add(AddGreenBorder(6, iRow))
                If s = "1b" Then g.Children.Add(AddLightGreenBorder(6, iRow))
                AddTB(g, s, iSize6, 6, iRow, iD, "C", 1, 1, 6, 0, "", False)

                ' Column 4 reads positions 1 to 6 for row 20 and 7 to 12 for row 21.
                If glRaftTables(glGame(glData.RTSGame).Park.RAFT_Col4, iRow) = "1" Then s = "1B" Else s = "Out"
                If s = "1B" Then g.Children.Add(AddGreenBorder(9, iRow))
                If s = "Out" Then g.Children.Add(AddLightGreenBorder(9, iRow))
                AddTB(g, s, iSize6, 9, iRow, iD, "C", 1, 1, 6, 0, "", False)

                If glRaftTables(glGame(glData.RTSGame).Park.RAFT_Col4, 6 + iRow) = "1" Then s = "1B" Else s = "Out"
                If s = "1B" Then g.Children.Add(AddGreenBorder(10, iRow))
                If s = "Out" Then g.Children.Add(AddLightGreenBorder(10, iRow))
                AddTB(g, s, iSize6, 10, iRow, iD, "C", 1, 1, 6, 0, "", False)

                ' Die faces 1 to 6 label the columns in the team-colour band (row 4, two points
                ' larger) and in the Column 4 heading row 8.
                s = Format(iRow, "")
                AddTB(g, s, iSize6 + 2, 4, iRow, GetTeamColor(glGA(glData.RTSGame).Team(1).id, 1), "CB", 1, 1, 4, 0, "", False)
                AddTB(g, s, iSize6, 8, iRow, Colors.Black, "CB", 1, 1, 4, 0, "", False)

            Next

            s = "Column 2: "
            ' Column 2 modifier: 0 shows --, a negative value keeps its own minus sign and a
            ' positive one gets a plus, e.g. -2 or +3.
            Select Case glGame(glData.RTSGame).Park.RAFT_Col2
                Case 0
                    s = s & "--"
                Case Is < 0
                    s = s & glGame(glData.RTSGame).Park.RAFT_Col2
                Case Else
                    s = s & "+" & glGame(glData.RTSGame).Park.RAFT_Col2
            End Select
            AddTB(g, s, iSize6, 11, 0, Colors.Black, "CB", 1, 7, 4, 0, "", False)

            s = ""

            iD = Colors.Black
            If Column <> 0 And Column <> 7 Then
                iD = Colors.Gray
            End If

            ' One-die foul split: faces 1 to Park.Foul are caught and the rest foul. Example: Foul
            ' 3 shows 1-3 foul out and 4-6 foul; Foul 1 shows 1 foul out; Foul 5 leaves 6 foul;
            ' Foul 0 gives only 1-6 foul and Foul 6 only 1-6 foul out.
            If glGame(glData.RTSGame).Park.Foul <> 0 Then
                If glGame(glData.RTSGame).Park.Foul > 1 Then
                    s = "1-" & Format(glGame(glData.RTSGame).Park.Foul, "")
                Else
                    s = "1"
                End If

                s = s & " foul out"
                AddTB(g, s, iSize6, 12, 2, iD, "CB", 1, 3, 6, 0, "", False)
            End If

            s = ""
            If glGame(glData.RTSGame).Park.Foul < 6 Then
                If glGame(glData.RTSGame).Park.Foul < 5 Then
                    s = Format(glGame(glData.RTSGame).Park.Foul + 1, "") & "-6"
                Else
                    s = "6"
                End If

                s = s & " foul"
                AddTB(g, s, iSize6, 12, 5, iD, "CB", 1, 2, 6, 0, "", False)
            End If

        End With

        Select Case iWhich
            Case 0
                glSeasonW.bdr_BallparkCard.Visibility = Visibility.Visible
            Case 1
                glSeasonW.bdr_BallparkCardS.Visibility = Visibility.Visible
                glSeasonW.bdr_BallparkCardS2D6.Visibility = Visibility.Collapsed
        End Select

    End Sub


    ''' <summary>
    ''' Creates a stretched black outline for one grid cell with separate side thicknesses; the
    ''' caller adds it to the grid.
    ''' </summary>
    Public Function AddBPBorder(ByVal iRow As Integer, ByVal iCol As Integer, ByVal iLeft As Integer, ByVal iTop As Integer, ByVal iRight As Integer, ByVal iBottom As Integer, Optional ByVal bSpan As Boolean = False) As Border

        Dim bdr As New Border
        Grid.SetRow(bdr, iRow)
        ' A span of 99 exceeds every column count used here; the Grid clamps a span to the columns
        ' that exist, so the border reaches the right edge.
        If bSpan = True Then Grid.SetColumnSpan(bdr, 99) 'This goes full length

        Grid.SetColumn(bdr, iCol)
        bdr.HorizontalAlignment = HorizontalAlignment.Stretch
        bdr.VerticalAlignment = VerticalAlignment.Stretch

        bdr.BorderBrush = Brushes.Black
        bdr.BorderThickness = New Thickness(iLeft, iTop, iRight, iBottom)

        Return bdr

    End Function
    ''' <summary>
    ''' Creates a filled highlight for one grid cell. The later background assignment wins, so the
    ''' fill is gold, and the brush opacity ends at 0.6 after the With block below.
    ''' </summary>
    Public Function AddGreenBorder(ByVal iRow As Integer, ByVal iCol As Integer) As Border

        Dim bdr As New Border

        With bdr
            .Background = New SolidColorBrush(Color.FromRgb(245, 230, 180))
            .Background = New SolidColorBrush(Colors.Gold)
            .Background.Opacity = 0.75
            .HorizontalAlignment = HorizontalAlignment.Stretch
            .VerticalAlignment = VerticalAlignment.Stretch
        End With

        Grid.SetRow(bdr, iRow)
        Grid.SetColumn(bdr, iCol)
        With bdr.Background
            .Opacity = 0.6
        End With

        Return bdr

    End Function
    ''' <summary>
    ''' Pale grey fill (RGB 200, 200, 200) at 30% opacity for one grid cell; the RAFT card uses it
    ''' for 1b and Out cells.
    ''' </summary>
    Public Function AddLightGreenBorder(ByVal iRow As Integer, ByVal iCol As Integer) As Border

        Dim bdr As New Border

        With bdr
            .Background = New SolidColorBrush(Color.FromRgb(200, 200, 200))
            .HorizontalAlignment = HorizontalAlignment.Stretch
            .VerticalAlignment = VerticalAlignment.Stretch

        End With

        Grid.SetRow(bdr, iRow)
        Grid.SetColumn(bdr, iCol)
        With bdr.Background
            .Opacity = 0.3
        End With

        Return bdr

    End Function
    ''' <summary>
    ''' Red fill at 40% opacity for one grid cell.
    ''' </summary>
    Public Function AddRedBorder(ByVal iRow As Integer, ByVal iCol As Integer) As Border

        Dim bdr As New Border

        With bdr
            .Background = New SolidColorBrush(Colors.Red)
            .HorizontalAlignment = HorizontalAlignment.Stretch
            .VerticalAlignment = VerticalAlignment.Stretch
        End With

        Grid.SetRow(bdr, iRow)
        Grid.SetColumn(bdr, iCol)
        With bdr.Background
            .Opacity = 0.4
        End With

        Return bdr

    End Function
    ''' <summary>
    ''' Entry point for the full ballpark card. It picks the layout and, when neither the two-dice
    ''' nor the RAFT tables are in use, draws the one-die card: Column 6 values for left- and
    ''' right-handed batters under die faces 1 to 6, Column 2 and Column 3 values with their own
    ''' face rows, the park picture and the foul-pop split. Column greys every table but the one
    ''' being resolved; iWhich picks the main, S or T grid as in the other layouts.
    ''' </summary>
    Public Sub DisplayBallpark(Optional ByVal Column As Integer = 0, Optional ByVal iWhich As Integer = 0)
        'You can set Column to override the glData.Column. This is to show the card 
        'a bit differently when resolving the hit location. 
        If iWhich = 0 Then
            If glGame(glData.RTSGame).Auto Then Exit Sub
        End If
        ' Two-dice parks go to the landscape or portrait layout according to the LandStadium user
        ' option; the called layout repeats the auto check.
        If glGame(glData.RTSGame).Park.D26 = True And f2D6(glGame(glData.RTSGame).Park) = True Then
            If glUserOptions.LandStadium = True Then
                DisplayBallpark2D6Land(Column, iWhich)
            Else
                DisplayBallpark2D6(Column, iWhich)
            End If
            Exit Sub
        End If


        ' RAFT needs both the park flag and the BPRAFT season option.
        If glGame(glData.RTSGame).Park.bRAFT = True And glSeasonOptions.BPRAFT = True Then
            DisplayBallparkRAFT(Column, iWhich)
            Exit Sub
        End If

        Dim iSize7 As Single = GetFontSize(14, True)
        Dim iSize6 As Single = GetFontSize(12, True)

        Dim fH As Single = 0

        Dim g As New Grid
        Select Case iWhich
            Case 0
                g = glSeasonW.g_BallparkCard
                If glData.SeasonWH = 0 Then
                    glData.SeasonWH = glSeasonW.bdr_BatCard.ActualHeight
                    glData.SeasonWW = glSeasonW.bdr_BatCard.Width
                    glData.SeasonFullW = glSeasonW.g_Stadium.ActualWidth
                End If

                glSeasonW.bdr_BallparkCard.Height = glData.SeasonWH
                glSeasonW.bdr_BallparkCard.Width = glData.SeasonWW
                fH = glSeasonW.bdr_BallparkCard.Height
                Try
                    If glUserOptions.ToolTips Then
                        glSeasonW.bdr_BallparkCard.ToolTip = GetToolTip("Right-Click", "Toggle Park Display/Fielding Team Lineup", "", "")
                    End If
                Catch
                End Try

                AddHandler glSeasonW.bdr_BallparkCard.MouseDown, AddressOf Display_GamePC.ToggleBP
            Case 1
                g = glSeasonW.g_BallparkCardS
                fH = glSeasonW.bdr_BallparkCardS.Height
            Case 2
                g = glSeasonW.g_BallparkCardT
                fH = glSeasonW.bdr_BallparkCardT.Height

        End Select

        With g
            .Margin = New Thickness(4)
            .Background = Brushes.White
            Dim f As Single = fH / 21.5
            ' Same row unit and nine-unit picture row 8 as the portrait two-dice card.
            SetGrid(g, 13, 7, f, "2111111")
            .RowDefinitions(8).Height = New GridLength(f * 9, GridUnitType.Pixel)

            .Children.Clear()


            Dim s As String = ""
            Dim s1 As String

            If Len(Trim(glGame(glData.RTSGame).Park.PName(1))) > 0 Then
                s = UCase(Trim(glGame(glData.RTSGame).Park.PName(0))) & " " & Trim(glGame(glData.RTSGame).Park.PName(1))
            Else
                s = UCase(Trim(glGame(glData.RTSGame).Park.PName(0)))
            End If
            ' Bands: team colour behind the die-face row 4, blue-grey across Column 2 rows 5 to 7,
            ' green across Column 3 rows 9 to 11, tan behind foul row 12.
            AddBorder(g, 4, 0, GetTeamColor(glGA(glData.RTSGame).Team(1).id, 2), GetTeamColor(glGA(glData.RTSGame).Team(1).id, 2), 1, 7, 0, "")
            AddBorder(g, 5, 0, Color.FromRgb(212, 227, 230), Color.FromRgb(212, 227, 230), 3, 7, 0, "")
            AddBorder(g, 9, 0, Color.FromRgb(207, 227, 207), Color.FromRgb(207, 227, 207), 3, 7, 0, "")
            AddBorder(g, 12, 0, Color.FromRgb(245, 221, 185), Color.FromRgb(245, 221, 185), 1, 7, 0, "")

            AddTB(g, s, GetFontSize(14, True), 0, 0, Colors.Black, "C", 1, 7, 2, 0, "", False)

            If glGame(glData.RTSGame).glTeam(1).Year = 3000 Then
                s = "A-F " & Trim(glGame(glData.RTSGame).glTeam(1).Name)
            Else
                s = Trim(glGame(glData.RTSGame).glTeam(1).Year) & " " & Trim(glGame(glData.RTSGame).glTeam(1).Name)
            End If
            AddTB(g, s, iSize6, 1, 0, Colors.Black, "CI", 1, 7, 4, 0, "", False)

            s = "Col 2: Looping drive to outfield"
            AddTB(g, s, iSize6, 5, 0, Colors.Black, "CB", 1, 7, 4, 0, "", False)

            s = "Col 3: Short fly out or SINGLE"
            AddTB(g, s, iSize6, 9, 0, Colors.Black, "CB", 1, 7, 4, 0, "", False)

            AddTB(g, "LHB", iSize6, 2, 0, Colors.Black, "CB", 1, 1, 6, 0, "", False)
            AddTB(g, "RHB", iSize6, 3, 0, Colors.Black, "CB", 1, 1, 6, 0, "", False)

            AddTB(g, "DIE#", iSize6, 4, 0, GetTeamColor(glGA(glData.RTSGame).Team(1).id, 1), "CB", 1, 1, 4, 0, "", False)
            AddTB(g, "DIE#", iSize6, 6, 0, Colors.Black, "CB", 1, 1, 4, 0, "", False)
            AddTB(g, "55", iSize6, 7, 0, Colors.Black, "CB", 1, 1, 4, 0, "", False)

            AddTB(g, "DIE#", iSize6, 10, 0, Colors.Black, "CB", 1, 1, 4, 0, "", False)
            AddTB(g, "result", iSize6, 11, 0, Colors.Black, "CB", 1, 1, 4, 0, "", False)

            AddTB(g, "FOUL POP", GetFontSize(9, True), 12, 0, Colors.Black, "CB", 1, 1, 4, 0, "", False)


            'Add Ballpark Image
            Dim sFile As String = ""
            If iWhich = 2 Then
                sFile = fGetBallParkPic(glParkDB(glTeamsDB(glData.Team).Park), 3, True, False)
            Else
                sFile = fGetBallParkPic(glGame(glData.RTSGame).Park, 3, False, False)
            End If
            If sFile <> "" Then
                AddGridImage(sFile, g, 8, 0, 1, 7, True, 0, "", False)
            End If

            Dim iD As Color
            ' Die face n occupies grid column n in every table; HighLightBallPark relies on this
            ' when it places its frame at column Dice(4).
            For iRow = 1 To 6 Step 1
                s = Format(glGame(glData.RTSGame).Park.Col6L(iRow), "")
                iD = Colors.Black
                If Column <> 0 And Column <> 6 Then
                    iD = Colors.Gray
                End If
                AddTB(g, s, iSize6, 2, iRow, iD, "CB", 1, 1, 6, 0, "", False)

                s = Format(glGame(glData.RTSGame).Park.Col6R(iRow), "")
                AddTB(g, s, iSize6, 3, iRow, iD, "CB", 1, 1, 6, 0, "", False)

                s = Format(iRow, "")
                AddTB(g, s, iSize6, 4, iRow, GetTeamColor(glGA(glData.RTSGame).Team(1).id, 1), "CB", 1, 1, 4, 0, "", False)
                AddTB(g, s, iSize6, 6, iRow, Colors.Black, "CB", 1, 1, 4, 0, "", False)
                AddTB(g, s, iSize6, 10, iRow, Colors.Black, "CB", 1, 1, 4, 0, "", False)

                s = Format(glGame(glData.RTSGame).Park.Col2(iRow), "")
                iD = Colors.Black
                If Column <> 0 And Column <> 2 Then
                    iD = Colors.Gray
                End If
                AddTB(g, s, iSize6, 7, iRow, iD, "CB", 1, 1, 6, 0, "", False)

                s = Format(glGame(glData.RTSGame).Park.Col3(iRow), "")
                iD = Colors.Black
                If Column <> 0 And Column <> 3 Then
                    iD = Colors.Gray
                End If
                AddTB(g, s, iSize6, 11, iRow, iD, "CB", 1, 1, 6, 0, "", False)

            Next
            s = ""

            iD = Colors.Black
            If Column <> 0 And Column <> 7 Then
                iD = Colors.Gray
            End If

            ' Same one-die foul split as the RAFT card, with the caught text starting in column 1.
            If glGame(glData.RTSGame).Park.Foul <> 0 Then
                If glGame(glData.RTSGame).Park.Foul > 1 Then
                    s = "1-" & Format(glGame(glData.RTSGame).Park.Foul, "")
                Else
                    s = "1"
                End If

                s = s & " foul out"
                AddTB(g, s, iSize6, 12, 1, iD, "CB", 1, 3, 6, 0, "", False)
            End If

            s = ""
            If glGame(glData.RTSGame).Park.Foul < 6 Then
                If glGame(glData.RTSGame).Park.Foul < 5 Then
                    s = Format(glGame(glData.RTSGame).Park.Foul + 1, "") & "-6"
                Else
                    s = "6"
                End If

                s = s & " foul"
                AddTB(g, s, iSize6, 12, 5, iD, "CB", 1, 2, 6, 0, "", False)
            End If

        End With

        Select Case iWhich
            Case 0
                glSeasonW.bdr_BallparkCard.Visibility = Visibility.Visible
            Case 1
                glSeasonW.bdr_BallparkCardS.Visibility = Visibility.Visible
                glSeasonW.bdr_BallparkCardS2D6.Visibility = Visibility.Collapsed
        End Select

    End Sub


    ''' <summary>
    ''' Adds a blue 2-pixel frame over one cell of the main card grid, the row chosen by the column
    ''' being resolved and the column by the dice, matching the rows DisplayBallpark uses for the
    ''' one-die card. Frames are only added here; they disappear when a card builder next clears the
    ''' grid's children.
    ''' </summary>
    Public Sub HighLightBallPark(Optional ByVal Col As Integer = 0)
        If glGame(glData.RTSGame).Auto Then Exit Sub

        'This basically displays a blue border over the specified die. 
        Dim g As Grid = glSeasonW.g_BallparkCard
        Dim bdr As New Border
        bdr.BorderThickness = New Thickness(2)
        bdr.Margin = New Thickness(0)
        bdr.BorderBrush = Brushes.Blue
        ' Col 0 means the column of the current play.
        If Col = 0 Then Col = glGame(glData.RTSGame).ThisPBP.Column

        Select Case Col
            Case 2
                Grid.SetRow(bdr, 7)
                ' Rows 7 and 11 are the Column 2 and Column 3 value rows of the one-die card, and
                ' Dice(4) picks the face column 1 to 6.
                Grid.SetColumn(bdr, glGame(glData.RTSGame).Dice.Dice(4))
            Case 3
                Grid.SetRow(bdr, 11)
                Grid.SetColumn(bdr, glGame(glData.RTSGame).Dice.Dice(4))
            Case 6
                ' Column 6 frames the left-handed row 2 or the right-handed row 3 according to the
                ' batter's hand.
                If fGetBatterHand() = 2 Then
                    Grid.SetRow(bdr, 2)
                Else
                    Grid.SetRow(bdr, 3)
                End If
                Grid.SetColumn(bdr, glGame(glData.RTSGame).Dice.Dice(4))
            Case 7
                Grid.SetRow(bdr, 12)
                ' Foul pops frame the foul text (columns 5 and 6) when the fielder die is above
                ' Park.Foul and the foul-out text (columns 1 to 3) otherwise, where
                ' DisplayBallpark wrote them. Any other Col leaves the frame at row 0, column 0.
                If glGame(glData.RTSGame).Dice.FielderDie > glGame(glData.RTSGame).Park.Foul Then
                    Grid.SetColumn(bdr, 5)
                    Grid.SetColumnSpan(bdr, 2)
                Else
                    Grid.SetColumn(bdr, 1)
                    Grid.SetColumnSpan(bdr, 3)
                End If
        End Select
        g.Children.Add(bdr)


    End Sub
End Module
