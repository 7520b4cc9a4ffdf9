' Builds the encyclopedia's row of page tabs, dispatches clicks on them, and plays its page
' sounds. glEncData.MenuString is a run of two-digit page codes, which ShowEncMenu expands for a
' selected player and turns into one tab Border per code, tagged with that code. NewMenu_Click
' reads the code back from the tag, plays PageFlip or BookClose, clears selection fields in
' glEncData and switches the visible panel through HideShowEnc. Most cases then set MenuString
' back to '0102' and rebuild the tabs. Both sound routines go through the BASS library and return
' at once when the encyclopedia sound option is off.
Imports Un4seen.Bass

Module Display_Enc_Menu
    Public Sub ShowEncMenu()

        With m_Def_Globals.glSeasonW.stk_EncMenu


            .Children.Clear()
            Dim sPlayer As String = ""

            ' With a player selected, each '02' gains the Players-letter tab, plus the player-name
            ' tab unless the player detail panel is already visible, and '03' is dropped. For
            ' example, '0102' with the detail panel hidden becomes '01020708'.
            If glEncData.PlayerLetter > 0 Then

                If glEncData.PlayerID > 0 Then

                    If m_Def_Globals.glSeasonW.dp_EncPlayersDetail.Visibility = Visibility.Visible Then
                        glEncData.MenuString = Replace(glEncData.MenuString, "02", "0207")

                    Else
                        glEncData.MenuString = Replace(glEncData.MenuString, "02", "020708")

                    End If

                    glEncData.MenuString = Replace(glEncData.MenuString, "03", "")

                End If
            End If

            ' Each pass reads one two-character code starting at 1 + (midx - 1) * 2. For '010204',
            ' midx 3 reads '04' and shows the franchise name.
            For midx As Integer = 1 To Len(glEncData.MenuString) / 2
                Dim sMsg As String = ""
                Select Case Val(Mid(glEncData.MenuString, 1 + (midx - 1) * 2, 2))
                    Case 1
                        sMsg = "Front Page"
                    Case 2
                        sMsg = "Record Book"
                    Case 3
                        sMsg = "Tour Schedule"
                    Case 4
                        sMsg = glEncFranchise(glEncData.FranchiseID).Name
                    Case 5
                        sMsg = "Leaders"
                    Case 6
                        sMsg = "Statistics"
                    Case 7
                        ' Letter 1 maps to Chr(65), which is 'A'.
                        sMsg = "Players-" & Chr(64 + glEncData.PlayerLetter)
                    Case 8
                        sMsg = GetEncUIDName(glEncData.PlayerID)
                    Case 9
                        sMsg = "Managers"
                    Case 10
                        sMsg = "Highlights"
                    Case 11, 12
                        sMsg = "Franchise Records"
                    Case 13
                        sMsg = "Awards"

                End Select

                ' The tag is the code without its leading zero, so '04' becomes '4', and sPlayer
                ' stays empty here. midx, the tab's position, picks its colour.
                .Children.Add(MenuNew(Format(Val(Mid(glEncData.MenuString, 1 + (midx - 1) * 2, 2)), "") & sPlayer, sMsg, midx))
            Next
            ' Visibility value 0 is Visibility.Visible.
            .Visibility = 0
        End With
        m_Def_Globals.glSeasonW.dp_EncMenu.Visibility = 0
    End Sub
    ''' <summary>
    ''' Formats a glEncUID name as sName, a comma, then initials. A cName with '.' as its second
    ''' character is kept whole. One ending in '.' becomes its first letter, '.', and its last two
    ''' characters, so 'AB.' gives 'A.B.'. Otherwise only the first letter and '.' are kept, so
    ''' 'Abc' gives 'A.'.
    ''' </summary>
    Public Function GetEncUIDName(UID As Integer) As String
        With glEncUID(UID)
            If Mid(.cName, 2, 1) = "." Then
                Return .sName & "," & .cName
            ElseIf Right(.cName, 1) = "." Then
                Return .sName & "," & Left(.cName, 1) & "." & Right(.cName, 2)
            End If
            Return .sName & "," & Left(.cName, 1) & "."

        End With

    End Function
    Public Function MenuNew(tag As String, Text As String, iLoop As Integer) As Border
        Dim mnu As New Border, mgrid As New Grid, mlabel As New Label, bdr As Border
        With mnu
            .Padding = New Thickness(GetThickness(2), 0, GetThickness(2), 0)
            .BorderThickness = New Thickness(GetThickness(2), GetThickness(2), GetThickness(2), 0)
            .CornerRadius = New CornerRadius(GetThickness(6), GetThickness(6), 0, 0)
            .Margin = New Thickness(GetThickness(2), 0, GetThickness(2), 0)
            .MaxHeight = m_Def_Globals.glSeasonW.ActualHeight / 35
            .MinWidth = m_Def_Globals.glSeasonW.ActualWidth / 10
            .Tag = tag
            ' Colours cycle every four tabs: positions 1 and 5 are green, 2 and 6 red, 3 and 7
            ' light yellow, and 4 and 8 blue.
            Select Case iLoop
                Case 1, 5
                    .Background = New SolidColorBrush(Colors.LawnGreen)
                Case 2, 6
                    .Background = New SolidColorBrush(Colors.Red)
                Case 3, 7
                    .Background = New SolidColorBrush(Colors.LightYellow)
                Case 4, 8
                    .Background = New SolidColorBrush(Colors.RoyalBlue)
            End Select
            ' Each tab gets its own new brush, so its Opacity can be changed; the shared Brushes
            ' values are frozen and would throw.
            .Background.Opacity = 0.5
            ' The handler sits on the outer Border, so clicks on the label bubble up to it and
            ' sender is always this Border carrying the code tag.
            AddHandler mnu.MouseDown, AddressOf NewMenu_Click

        End With

        With mlabel
            .Content = Text
            .Width = m_Def_Globals.glSeasonW.ActualWidth / 12
            .Margin = New Thickness(0)
            .Padding = New Thickness(0)
            .FontSize = GetFontSize(12)
            .FontWeight = FontWeights.Normal
            .Background = Brushes.White
            .HorizontalContentAlignment = HorizontalAlignment.Center

            .HorizontalAlignment = HorizontalAlignment.Center
            .VerticalAlignment = VerticalAlignment.Top
            .Foreground = New SolidColorBrush(Colors.Black)
        End With
        mgrid.Children.Add(mlabel)
        mgrid.HorizontalAlignment = HorizontalAlignment.Center
        mgrid.VerticalAlignment = VerticalAlignment.Center
        bdr = New Border
        bdr.HorizontalAlignment = HorizontalAlignment.Stretch
        bdr.VerticalAlignment = VerticalAlignment.Stretch
        ' A second border in the same colour at 0.2 opacity is layered over the label by ZIndex 1,
        ' tinting it.
        Select Case iLoop
            Case 1, 5
                bdr.Background = New SolidColorBrush(Colors.LawnGreen)
            Case 2, 6
                bdr.Background = New SolidColorBrush(Colors.Red)
            Case 3, 7
                bdr.Background = New SolidColorBrush(Colors.LightYellow)
            Case 4, 8
                bdr.Background = New SolidColorBrush(Colors.RoyalBlue)
        End Select

        bdr.Background.Opacity = 0.2
        Panel.SetZIndex(bdr, 1)
        mgrid.Children.Add(bdr)
        mnu.Child = mgrid


        Return mnu
    End Function

    Public Sub NewMenu_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() = True Then
            Exit Sub
        End If
        ' The tag is split on ':' and only the leading number chooses the action. Codes 3 and 8
        ' match no case, so clicking those tabs does nothing beyond marking the event handled.
        Dim sFunc() As String = Split(CType(sender, FrameworkElement).Tag, ":")
        Select Case Val(sFunc(0))

            ' Front Page saves options, plays the closing sound and clears the player, franchise
            ' and letter selection before rebuilding the main screen.
            Case 1
                SaveEncOptions()
                BookClose()
                glEncData.PlayerID = 0
                glEncData.FranchiseID = 0
                glEncData.PlayerLetter = 0
                glEncData.PlayerDisplay = 1

                SetUpMainEncyclopediaScreenNew(False)

            Case 2
                PageFlip()
                glEncData.PlayerID = 0
                glEncData.FranchiseID = 0
                glEncData.PlayerLetter = 0
                glEncData.PlayerDisplay = 1
                ShowEncContents()

            Case 4
                PageFlip()
                HideShowEnc(7)
                glEncData.MenuString = "0102"
                ShowEncMenu()
            Case 5
                PageFlip()
                glEncData.FranchiseID = 0
                HideShowEnc(8)
                glEncData.MenuString = "0102"
                ShowEncMenu()
            Case 6
                PageFlip()
                HideShowEnc(6)

                ' Statistics does not clear FranchiseID, so the franchise tab is kept when it was
                ' already in the menu.
                If InStr(glEncData.MenuString, "04") > 0 Then
                    glEncData.MenuString = "010204"
                Else
                    glEncData.MenuString = "0102"

                End If
                ShowEncMenu()
            Case 7
                PageFlip()
                glEncData.FranchiseID = 0
                ShowPlayerSelection(False)
            Case 9
                PageFlip()
                glEncData.FranchiseID = 0
                HideShowEnc(9)
                glEncData.MenuString = "0102"
                ShowEncMenu()
            Case 10
                PageFlip()
                glEncData.FranchiseID = 0
                HideShowEnc(11)
                glEncData.MenuString = "0102"
                ShowEncMenu()
            Case 11
                PageFlip()
                glEncData.FranchiseID = 0
                glEncData.FRR = False
                glEncData.FRY = False
                HideShowEnc(13)
                glEncData.MenuString = "0102"
                ShowEncMenu()
            Case 12
                PageFlip()
                glEncData.FranchiseID = 0
                glEncData.FRR = False
                glEncData.FRY = False
                HideShowEnc(14)
                glEncData.MenuString = "0102"
                ShowEncMenu()
            Case 13
                PageFlip()
                HideShowEnc(15)
                glEncData.MenuString = "0102"
                ShowEncMenu()

        End Select


    End Sub
    Public Sub PageFlip()
        If glEncUserOptions.Sounds = False Then
            Exit Sub
        End If
        ' BASS_STREAM_AUTOFREE has BASS free the stream once playback ends. The volume comes from
        ' the general user options, while the on/off switch is the encyclopedia option.
        Dim stream As Integer = Bass.BASS_StreamCreateFile(glPath & "pictures\encyclopedia\pageflip.mp3", 0, 0, BASSFlag.BASS_STREAM_AUTOFREE)
        Bass.BASS_ChannelSetAttribute(stream, BASSAttribute.BASS_ATTRIB_VOL, glUserOptions.Volume)
        If (stream <> 0) Then
            'play the channel 
            Bass.BASS_ChannelPlay(stream, False)
        Else

            ' A zero handle means the stream could not be created, and the BASS error code is
            ' written to debug output.
            Debug.Print("Error = {0}", Bass.BASS_ErrorGetCode())
            Bass.BASS_StreamFree(stream)
        End If


    End Sub
    ''' <summary>
    ''' Same as PageFlip but with the book-closing sound, which NewMenu_Click plays when returning
    ''' to the Front Page.
    ''' </summary>
    Public Sub BookClose()
        If glEncUserOptions.Sounds = False Then
            Exit Sub
        End If
        Dim stream As Integer = Bass.BASS_StreamCreateFile(glPath & "pictures\encyclopedia\bookclose.mp3", 0, 0, BASSFlag.BASS_STREAM_AUTOFREE)
        Bass.BASS_ChannelSetAttribute(stream, BASSAttribute.BASS_ATTRIB_VOL, glUserOptions.Volume)
        If (stream <> 0) Then

            Bass.BASS_ChannelPlay(stream, False)
        Else

            Debug.Print("Error = {0}", Bass.BASS_ErrorGetCode())
            Bass.BASS_StreamFree(stream)
        End If


    End Sub


End Module
