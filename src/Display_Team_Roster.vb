' Builds the team roster view in the season window, with a two-tab header for batters and pitchers
' and a wrapping grid of player cards for the current team. ShowTeamRoster records the chosen tab
' in glData.TeamProfile, redraws the header and then calls ShowActualRoster. ShowActualRoster
' reads that shared profile to decide which records from glBattersDB to show. It sorts the chosen
' records by name and adds one bordered card per player to g_Team_Lineup_Selection.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Module Display_Team_Roster
    ''' <summary>
    ''' ID is the selected tab, 1 for batters and 2 for pitchers. It is stored before
    ''' ShowActualRoster runs because that routine filters and labels cards by glData.TeamProfile,
    ''' not by a parameter. The wait cursor is cleared only after the whole roster has been rebuilt.
    ''' </summary>
    Sub ShowTeamRoster(ID As Integer)
        glData.TeamProfile = ID
        Mouse.OverrideCursor = Cursors.Wait
        glSeasonW.sv_teamlineup.MaxHeight = glSeasonW.ActualHeight
        glSeasonW.sv_teamlineup.Height = glSeasonW.ActualHeight * 0.8
        glSeasonW.sv_teamlineup.Margin = New Thickness(0, 0, 0, 10)

        With glSeasonW.stk_Team_Lineup_Header
            .Children.Clear()
            .Height = glSeasonW.ActualHeight / 40

            ' Each pass builds one tab. The tab whose number equals ID swaps the team's two
            ' colours, with colour 2 as the background and colour 1 as the text, so the active tab
            ' is highlighted. The tag passed to MenuBorder is n + 10, giving "11" and "12".
            For n = 1 To 2
                Dim sPos() As String = Split("Batters:Pitchers", ":")
                Dim clrBack As Brush = New SolidColorBrush(GetTeamColor(glData.Team, 1))
                Dim clrFore As Brush = New SolidColorBrush(GetTeamColor(glData.Team, 2))
                Dim clrScheme As Brush = New SolidColorBrush(GetTeamColor(glData.Team, 2))
                If n = ID Then
                    clrBack = clrScheme
                    clrFore = New SolidColorBrush(GetTeamColor(glData.Team, 1))
                End If
                .Children.Add(MenuBorder(Format(n + 10, ""), sPos(n - 1), clrScheme, clrFore, clrBack, "", 0))
            Next
        End With
        ShowActualRoster()
        glSeasonW.g_Team_Lineup_Footer.Visibility = Visibility.Collapsed
        glSeasonW.g_lineup_HeaderT.Visibility = Visibility.Collapsed
        Mouse.OverrideCursor = Nothing
    End Sub

    Sub ShowActualRoster()
        Dim NumPos As Integer
        Dim Ind() As Integer
        ReDim Ind(0)
        With glSeasonW.g_Team_Lineup_Selection_Header
            .Children.Clear()
            .ColumnDefinitions.Clear()
            .RowDefinitions.Clear()
        End With
        With glSeasonW.g_Team_Lineup_Selection
            .Background = New SolidColorBrush(Colors.White)
            .Background.Opacity = 0.3
            .Children.Clear()
            .ColumnDefinitions.Clear()
            .RowDefinitions.Clear()
        End With

        ' Index 0 of glBattersDB is never examined. Ind is also 1-based, so after this loop
        ' Ind(1..NumPos) holds the matching database indexes and Ind(0) stays unused.
        For n = 1 To glBattersDB.Count - 1
            If glBattersDB(n).Team = glData.Team Then
                ' This single record, matched by index, surname and year together, is left out of
                ' the roster.
                If n = 102 And glBattersDB(n).sName = "Behrman" And glBattersDB(n).Year = 1947 Then
                Else
                    ' The pitchers tab takes records that fIsPitcher(n, True, False) accepts. The
                    ' batters tab takes every non-pitcher plus anyone fIsBoth accepts, so a player
                    ' can appear on both tabs.
                    If ((glData.TeamProfile = 2 And fIsPitcher(n, True, False)) Or
                        (glData.TeamProfile = 1 And ((fIsPitcher(n, False, False) = False) Or
                                                    fIsBoth(n)))) Then
                        NumPos += 1
                        ReDim Preserve Ind(NumPos)
                        Ind(NumPos) = n
                    End If
                End If
            End If
        Next

        Dim z As Boolean
        Dim q, t As Integer
        ' This is a bubble sort on the concatenated surname and first name. Passes repeat until
        ' one makes no swap. For example, "Smith"+"Al" gives "SmithAl", which sorts before
        ' "SmithBob", so those two stay in order. With zero or one match the inner loop does not
        ' run and the loop exits after one pass.
        Do
            z = True
            For q = 1 To NumPos - 1
                If Trim(glBattersDB(Ind(q)).sName) & Trim(glBattersDB(Ind(q)).cName) > Trim(glBattersDB(Ind(q + 1)).sName) & Trim(glBattersDB(Ind(q + 1)).cName) Then
                    t = Ind(q)
                    Ind(q) = Ind(q + 1)
                    Ind(q + 1) = t
                    z = False
                End If
            Next
        Loop While z = False

        Dim wpPicture As WrapPanel = New WrapPanel()
        wpPicture.Orientation = Orientation.Horizontal
        wpPicture.MaxWidth = glSeasonW.ActualWidth * 0.9
        For n = 1 To NumPos
            Dim p As Integer = Ind(n)
            Dim VB As c_Bio = GetBio(glBattersDB(p).UID)

            Dim bdrPlayer As Border
            bdrPlayer = New Border()
            With bdrPlayer
                .BorderBrush = New SolidColorBrush(GetTeamColor(glData.Team, 2))
                .BorderThickness = New Thickness(2)
                .CornerRadius = New CornerRadius(3)
                .Margin = New Thickness(2)
            End With

            ' Each card is a 3-row by 4-column grid sized from the window's current dimensions.
            ' The cards therefore scale with the window at the time they are built and do not
            ' resize afterwards.
            Dim Gd As Grid
            Gd = New Grid()
            bdrPlayer.Child = Gd
            For nn = 0 To 2
                Dim rowSec As RowDefinition = New RowDefinition
                rowSec.Height = New GridLength(glSeasonW.ActualHeight / 40)
                Gd.RowDefinitions.Add(rowSec)
            Next
            For nc = 0 To 3
                Dim ColSec As ColumnDefinition = New ColumnDefinition()
                ColSec.Width = New GridLength(glSeasonW.ActualWidth / 20)
                Gd.ColumnDefinitions.Add(ColSec)
            Next


            Dim sText As String
            Dim sPic As String

            sText = ""

            If glData.TeamProfile = 1 Then
                Select Case glBattersDB(p).Bats
                    Case 1
                        sText = "RHB"
                    Case 2
                        sText = "LHB"
                    Case 3
                        sText = "SWITCH"
                End Select
            Else
                ' Pitcher details are reached through the player's UID, mapped by
                ' glUIDDB(...).ReverseID_PID(0) to an index in glPitchersDB. The Switch flag
                ' overrides the RHP/LHP label.
                Select Case glPitchersDB(glUIDDB(glBattersDB(p).UID).ReverseID_PID(0)).Throws
                    Case 1
                        sText = "RHP"
                    Case 2
                        sText = "LHP"
                End Select
                If glPitchersDB(glUIDDB(glBattersDB(p).UID).ReverseID_PID(0)).Switch = True Then sText = "SWITCH"
            End If

            AddGridTB(Gd, sText, Brushes.Black, 1, 1, "L", 12, 1, 1, "", "")

            sText = Trim(glBattersDB(p).cName) & " " & Trim(glBattersDB(p).sName)
            ' The name tag is "4:" followed by the UID padded to four digits, so UID 37 gives
            ' "4:0037".
            AddGridTB(Gd, sText, Brushes.Black, 0, 1, "CBZ", 14, 1, 3, "4:" & Right("0000" & Format(glBattersDB(p).UID, ""), 4), "")

            sText = ""
            If VB.p_Height > 0 Then
                ' p_Height is split into feet and remaining units of twelve. For example, 74 gives
                ' Int(74/12) = 6 and 74 - 72 = 2, shown as "Ht: 6'2".
                sText = "Ht: " & Format(Int(VB.p_Height / 12), "") & "'" & Format(VB.p_Height - Int(VB.p_Height / 12) * 12, "")
            End If
            AddGridTB(Gd, sText, Brushes.Black, 2, 1, "L", 12, 1, 1, "", "")

            sText = ""
            If VB.p_Weight > 0 Then sText = "Wt: " & Format(VB.p_Weight, "")
            AddGridTB(Gd, sText, Brushes.Black, 2, 2, "L", 12, 1, 1, "", "")

            sText = ""
            If glData.TeamProfile = 2 Then
                sText = "Starter"
                Dim f As Integer = glUIDDB(glBattersDB(p).UID).ReverseID_PID(0)
                ' Calc_R is Real_T(3) minus Real_T(4). For example, Real_T(3) = 30 and Real_T(4) =
                ' 10 give Calc_G = 10 and Calc_R = 20, which labels the pitcher "Reliever". A
                ' pitcher with Calc_G = 0 is also labelled "Reliever".
                Dim Calc_G As Integer = CInt(glPitchersDB(f).Stats.Real_T(4))
                Dim Calc_R As Integer = CInt(glPitchersDB(f).Stats.Real_T(3) - glPitchersDB(f).Stats.Real_T(4))
                If Calc_R > Calc_G Or Calc_G = 0 Then
                    sText = "Reliever"
                End If
            Else
                ' Positions 1 to 9 with a positive Def rating are joined with commas, for example
                ' "1B, OF".
                For nposition = 1 To 9
                    If glBattersDB(p).Fielding(nposition).Def > 0 Then
                        If sText = "" Then
                            sText = fGetFieldPosShort(nposition, True)
                        Else
                            sText = sText & ", " & fGetFieldPosShort(nposition, True)
                        End If
                    End If
                Next
            End If
            AddGridTB(Gd, sText, Brushes.Black, 1, 2, "LB", 12, 1, 2, "", "")

            sText = ""
            If glBattersDB(p).Age > 0 Then sText = "Age: " & Format(glBattersDB(p).Age, "")
            AddGridTB(Gd, sText, Brushes.Black, 2, 3, "L", 12, 1, 2, "", "")

            sPic = fGetPPic(glBattersDB(p).UID, glData.Team)
            If sPic <> "" Then
                ' The picture is placed in column 0 and spans all three rows. If the bitmap cannot
                ' be created, a message box names the file, and the card is still added without
                ' the picture.
                Try
                    Dim ImageDisplay As Image = New Image()
                    Dim BitOne As New BitmapImage(New Uri(sPic))
                    With ImageDisplay
                        .Source = BitOne
                        .HorizontalAlignment = HorizontalAlignment.Left
                        .VerticalAlignment = VerticalAlignment.Stretch
                        .Margin = New Thickness(5, 2, 10, 2)
                        Grid.SetRowSpan(ImageDisplay, 3)
                        Gd.Children.Add(ImageDisplay)
                    End With
                Catch
                    MsgBox("Picture file error: " & sPic)
                End Try
            End If
            wpPicture.Children.Add(bdrPlayer)
        Next
        ' All cards go into a single WrapPanel capped at 90% of the window width, so cards flow
        ' onto new rows as that width fills.
        glSeasonW.g_Team_Lineup_Selection.Children.Add(wpPicture)


        glSeasonW.g_lineupT.Visibility = Visibility.Collapsed
    End Sub
End Module
