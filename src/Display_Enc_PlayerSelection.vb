' Builds the encyclopedia screen that lists pitchers or batters whose surname starts with a chosen
' letter, with an A–Z letter bar and 174-entry pages. ShowPlayerSelection reads the global
' encyclopedia data, counts the matches, then draws the current page. Module-level mStart and
' mCount carry the paging position and match total between redraws. Letter clicks restart at the
' first page, PlayerMinus and PlayerPlus move by one page, and Player_Select opens the detail view
' for a listed player.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Display_Enc_PlayerSelection
    Dim mStop As Integer
    Dim mStart As Integer = 0
    Dim mCount As Integer = 0

    Public Sub ShowPlayerSelection(ByVal bFirst As Boolean)
        ' A fresh selection, such as a new letter, always restarts paging at the first match;
        ' paging calls pass False so mStart is kept.
        If bFirst Then mStart = 1

        SetGridE(glSeasonW.g_EncPlayersNew, 2, 1, 0, "1", True)

        ' Clears any previously chosen player, so the detail view shows nothing until a name is
        ' picked.
        glEncData.PlayerID = 0
        glEncData.PlayerSortID = 0
        glEncData.PlayerDisplay = 1
        ' The title row takes one twentieth of the window height; the list grid goes in row 1.
        glSeasonW.g_EncPlayersNew.RowDefinitions(0).Height = New System.Windows.GridLength(glSeasonW.ActualHeight / 20)

        With glSeasonW.g_EncPlayersNew
            .Margin = New System.Windows.Thickness(GetThickness(3), GetThickness(0), GetThickness(3), GetThickness(10))
            .HorizontalAlignment = Windows.HorizontalAlignment.Stretch
            .VerticalAlignment = Windows.VerticalAlignment.Stretch
            .Width = glSeasonW.ActualWidth * 0.99
            .Height = glSeasonW.ActualHeight
        End With

        If glEncData.PlayerPitcher Then
            AddGridTBNew(glSeasonW.g_EncPlayersNew, glData.Encname & " Individual Pitcher Records", Brushes.Black, 0, 0, "CBF", 24, 1, 99, "", "")
        Else
            AddGridTBNew(glSeasonW.g_EncPlayersNew, glData.Encname & " Individual Batter Records", Brushes.Black, 0, 0, "CBF", 24, 1, 99, "", "")
        End If

        Dim g As New Grid
        SetGrid(g, 31, 6, CSng(glSeasonW.ActualHeight / 36), "4444444")
        glSeasonW.g_EncPlayersNew.Children.Add(g)
        Grid.SetRow(g, 1)
        g.HorizontalAlignment = Windows.HorizontalAlignment.Stretch
        g.VerticalAlignment = Windows.VerticalAlignment.Top
        g.Width = glSeasonW.ActualWidth * 0.97

        Dim sp As New StackPanel
        sp.Orientation = Orientation.Horizontal
        g.Children.Add(sp)
        Grid.SetColumnSpan(sp, 99)
        sp.HorizontalAlignment = Windows.HorizontalAlignment.Center

        'letters menu
        For n As Int32 = 1 To 26
            Dim b1 As New Border
            sp.Children.Add(b1)
            b1.BorderBrush = Brushes.Black
            b1.BorderThickness = New Thickness(GetThickness(1))
            b1.Width = glSeasonW.ActualWidth / 40
            b1.Margin = New System.Windows.Thickness(GetThickness(2))
            b1.Background = Brushes.Transparent
            Dim tData As New TextBlock
            b1.Child = tData
            Grid.SetRow(b1, n - 1)
            Grid.SetColumn(b1, 6)
            b1.VerticalAlignment = Windows.VerticalAlignment.Center
            b1.HorizontalAlignment = Windows.HorizontalAlignment.Right
            tData.Foreground = Brushes.Black
            tData.Background = Brushes.Transparent
            tData.FontSize = GetFontSize(12, False)
            If glEncData.PlayerLetter = n Then b1.Background = Brushes.LightGray
            ' Chr(64 + n) maps 1..26 to "A".."Z", and the same n goes into the Tag, which
            ' PlayerLetter_Click reads back.
            tData.Text = UCase(Chr(64 + n))
            tData.TextWrapping = Windows.TextWrapping.NoWrap
            tData.TextTrimming = TextTrimming.None
            tData.VerticalAlignment = Windows.VerticalAlignment.Center
            b1.Tag = n
            tData.IsHitTestVisible = False
            tData.TextAlignment = Windows.TextAlignment.Center
            tData.FontWeight = FontWeights.Bold
            tData.FontFamily = New Windows.Media.FontFamily(New Uri("pack://application:,,,/Fonts/"), "./#Swis721 Cn BT")
            SetFF(tData, 12)
            AddHandler b1.MouseDown, AddressOf PlayerLetter_Click
            b1.Cursor = System.Windows.Input.Cursors.Hand
        Next n

        Dim iCol As Int32 = 1
        Dim iRow As Int32 = 0
        ' The first pass only counts matches so the footer can decide on paging; the second pass
        ' repeats the same filter and draws one page.
        mCount = 0
        For i = 1 To UBound(glEncPlayerSort)
            With glEncUID(glEncPlayerSort(i))
                Dim myValueR As Int32 = .BatStatR(0)
                ' The Playoff flag switches both the stats and the pitcher flag from
                ' regular-season to playoff values.
                If glEncyclopedia.Playoff Then myValueR = .BatStatP(0)
                Dim myValueR2 As Int32 = .PitchStatR(0)
                If glEncyclopedia.Playoff Then myValueR2 = .PitchStatP(0)
                ' Players with no positive first batting or pitching stat for the chosen season
                ' type are left out.
                If myValueR > 0 Or myValueR2 > 0 Then
                    If UCase(Left(.sName, 1)) = UCase(Chr(glEncData.PlayerLetter + 64)) Then
                        Dim b As Boolean
                        If glEncyclopedia.Playoff Then
                            If glEncData.PlayerPitcher Then b = .IsPitcherP Else b = Not .IsPitcherP
                        Else
                            If glEncData.PlayerPitcher Then b = .IsPitcherR Else b = Not .IsPitcherR
                        End If
                        If b Then mCount += 1
                    End If
                End If
            End With
        Next

        Dim iNow As Int32 = 0
        For i = 1 To UBound(glEncPlayerSort)
            With glEncUID(glEncPlayerSort(i))
                Dim myValueR As Int32 = .BatStatR(0)
                If glEncyclopedia.Playoff Then myValueR = .BatStatP(0)
                Dim myValueR2 As Int32 = .PitchStatR(0)
                If glEncyclopedia.Playoff Then myValueR2 = .PitchStatP(0)
                If myValueR > 0 Or myValueR2 > 0 Then
                    If UCase(Left(.sName, 1)) = UCase(Chr(glEncData.PlayerLetter + 64)) Then
                        Dim b As Boolean
                        If glEncyclopedia.Playoff Then
                            If glEncData.PlayerPitcher Then b = .IsPitcherP Else b = Not .IsPitcherP
                        Else
                            If glEncData.PlayerPitcher Then b = .IsPitcherR Else b = Not .IsPitcherR
                        End If
                        If b Then
                            iNow += 1
                            ' Matches before mStart are counted but not drawn, which skips earlier
                            ' pages.
                            If iNow < mStart Then b = False
                        End If
                        If b Then
                            ' Columns 2..30 give 29 entries per row, and rows 0..5 give six rows,
                            ' so a page holds 29 × 6 = 174 entries, the step used by PlayerMinus
                            ' and PlayerPlus.
                            iCol += 1
                            If iCol = 31 Then
                                iCol = 2
                                iRow += 1
                            End If
                            ' Reaching row 6 means the page is full, so the loop stops.
                            If iRow = 6 Then Exit For
                            Dim ss As String = .sName & ", " & .cName
                            Dim xyy As String = .StartY
                            ' A career that ends in a later year gets a two-digit suffix, for
                            ' example StartY 1998 and EndYear 2003 give "1998-03".
                            If Not .StartY = .EndYear Then xyy += "-" & Format(Microsoft.VisualBasic.Right(CStr(.EndYear), 2), "")
                            ss = ss & " [" & xyy & "]" & "    "
                            ' The loop index i, a position in glEncPlayerSort, is passed as text
                            ' for the entry's tag.
                            AddGridTBNew(g, ss, Brushes.Black, iCol, iRow, "L", 12, 1, 1, CStr(7), Format(i, ""))
                        End If
                    End If
                End If
            End With
        Next

        ' Paging links appear only when the matches exceed one page. For example, 200 matches with
        ' mStart 1 show NEXT only; after PlayerPlus sets mStart to 175, they show PREV only.
        If mCount > 174 Then AddSelectFooter(g)
        If bFirst Then ShowPlayerSelHelp(False)

        glEncData.MenuString = "0102"
        ShowEncMenu()
        HideShowEnc(4)
    End Sub

    Public Sub PlayerLetter_Click(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        ' The click is marked handled first, and nothing changes while fBlock returns True.
        e.Handled = True : If fBlock() Then Exit Sub
        glEncData.PlayerLetter = Val(CType(sender, System.Windows.FrameworkElement).Tag)
        ShowPlayerSelection(True)
    End Sub


    Public Sub Player_Select(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        e.Handled = True : If fBlock() Then Exit Sub
        ' The sender's Tag is read as a position in glEncPlayerSort, which yields the player ID,
        ' and the position is kept as PlayerSortID.
        glEncData.PlayerID = glEncPlayerSort(Val(CType(sender, System.Windows.FrameworkElement).Tag))
        glEncData.PlayerSortID = Val(CType(sender, System.Windows.FrameworkElement).Tag)
        ShowPlayerDetailVeryNew(True)
        glEncData.MenuString = "0102" : ShowEncMenu()
    End Sub

    Public Sub AddSelectFooter(ByVal g As System.Windows.Controls.Grid)
        If Not mStart = 1 Then g.Children.Add(AddMenuLink(3, "<PREV PAGE", "", 1, 1))
        ' A next link appears only when matches remain past this page.
        If mCount >= mStart + 174 Then g.Children.Add(AddMenuLink(4, "NEXT PAGE>", "", 2, 1))
    End Sub


    Public Sub PlayerMinus()
        ' No lower bound is checked here; only the footer's PREV link, which is hidden on the
        ' first page, keeps mStart at 1 or higher.
        mStart -= 174
        ShowPlayerSelection(False)
    End Sub

    Public Sub PlayerPlus()
        mStart += 174
        ShowPlayerSelection(False)
    End Sub

End Module
