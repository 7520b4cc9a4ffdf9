' Builds the framed, glass-styled buttons used across the program's screens, each returned as a
' Border wrapping a Button so callers can place it in a Grid cell. AddButton sets the look from
' flags whose precedence decides conflicts, then uses the integer Type to choose which Click
' handler, if any, is attached and sometimes a tooltip or a layout tweak. AddExButton is a smaller
' variant with a fixed style and always the same Click handler; it also registers the border under
' its Tag so it can be looked up by name. Both read shared globals (glColours, glData, glSeasonW,
' glUserOptions), so those must be set before either is called.
Imports System.Windows
Imports System.Windows.Media

Module Display_Buttons

    ''' <summary>
    ''' Returns the outer Border, with the Button as its only child and Tag copied onto the Button,
    ''' so a handler can read sender.Tag to see which button was pressed. Type has two jobs: it
    ''' picks the team-coloured styling for a few values and selects the Click handler in the Select
    ''' Case at the end. Conflicting flags resolve by fixed precedence: Red beats Black, which beats
    ''' Highlight. For example, Red and Highlight both True give the red template, a dark red border
    ''' and white text.
    ''' </summary>
    Public Function AddButton(ByVal Text As String, ByVal Tag As String, ByVal Type As Integer,
                                 Optional ByVal iRow As Integer = 0, Optional ByVal iCol As Integer = 0,
                                 Optional ByVal Enabled As Boolean = True, Optional ByVal Highlight As Boolean = False,
                                 Optional ByVal Stretch As Boolean = False, Optional ByVal Red As Boolean = False,
                                 Optional ByVal Opacity As Integer = 1, Optional ByVal Black As Boolean = False,
                                 Optional Width As Integer = 0, Optional ByVal colspan As Integer = 1,
                                 Optional ByVal bBig As Boolean = False, Optional ByVal bHuge As Boolean = False,
                                 Optional ByVal bEnc As Boolean = False) As Controls.Border

        ' B1 is the visible frame and the value returned. B2, created further down, does the
        ' clicking.
        Dim B1 As New Controls.Border
        With B1
            .Margin = New Thickness(3, 1, 3, 1)
            ' Opacity is an Integer, so only whole values reach the border. The default of 1 draws
            ' it fully opaque.
            .Opacity = Opacity
        End With

        ' The column span is set on every call, default 1. Like the row and column set further
        ' down, it only affects layout once the caller adds the border to a Grid.
        Controls.Grid.SetColumnSpan(B1, colspan)
        B1.Background = New SolidColorBrush(glColours.Background)

        B1.Background = New SolidColorBrush(Media.Colors.White)

        ' A Width of 0 or less leaves the width unset, so the border sizes to its content, or to
        ' its cell when Stretch is on.
        If Width > 0 Then
            B1.Width = Width
        End If

        ' Huge buttons scale with the season window's current height. For example, an ActualHeight
        ' of 600 gives 600 / 30 * 1.5 = 30. The same height is given to the inner button later.
        ' This margin replaces the 3,1,3,1 margin set above.
        If bHuge = True Then
            B1.Height = (glSeasonW.ActualHeight / 30) * 1.5
            B1.Margin = New Thickness(GetThickness(5))
        End If

        If Highlight = True Then
            B1.Background = New SolidColorBrush(Media.Color.FromRgb(253, 236, 117))
        End If

        ' Border colour precedence is Red, then Black, then a team colour for the listed Type
        ' values, then the shared background colour. The foreground below follows the same order,
        ' with Highlight inserted after Black.
        If Red = True Then
            B1.BorderBrush = New SolidColorBrush(Media.Colors.DarkRed)
        ElseIf Black = True Then
            B1.BorderBrush = New SolidColorBrush(Media.Colors.Black)
        Else
            ' Of these Types, only 10 and 28–31 also get a click handler below. Type 2000 has no
            ' matching Case, so it gets the team-coloured look but no handler.
            If Type = 28 Or Type = 29 Or Type = 30 Or Type = 31 Or Type = 10 Or Type = 2000 Then
                B1.BorderBrush = New SolidColorBrush(GetTeamColor(glData.Team, 2))
            Else
                B1.BorderBrush = New SolidColorBrush(glColours.Background)
            End If
        End If

        ' Every background set earlier is replaced here, so the border always ends transparent.
        ' Any visible colour comes from the button template chosen below and from the border
        ' brush.
        B1.Background = Media.Brushes.Transparent

        B1.BorderThickness = New Thickness(1)
        B1.HorizontalAlignment = HorizontalAlignment.Center
        B1.VerticalAlignment = VerticalAlignment.Top
        ' Stretch only affects the horizontal alignment of the outer border. Vertical alignment
        ' stays Top.
        If Stretch = True Then
            B1.HorizontalAlignment = HorizontalAlignment.Stretch
        End If
        B1.CornerRadius = New CornerRadius(4)
        B1.SnapsToDevicePixels = True

        ' Attached Grid properties are stored on the border, not on the button, because the border
        ' is the element the caller places in the grid.
        Controls.Grid.SetRow(B1, iRow)
        Controls.Grid.SetColumn(B1, iCol)

        ' Neither IsCancel nor IsDefault is set, so Enter and Escape do not trigger this button.
        Dim B2 As New Controls.Button
        B2.IsCancel = False : B2.IsDefault = False
        If Red = True Then
            ' FindResource searches up from B2 to the application resources. It throws if the key
            ' is missing, so all three template keys must be defined where B2 can reach them.
            B2.Template = B2.FindResource("GlassButton_Red")
        ElseIf Highlight = True Then
            B2.Template = B2.FindResource("GlassButton_Yellow")
        Else
            B2.Template = B2.FindResource("GlassButton_Black")
        End If

        B2.Background = Media.Brushes.Transparent
        If Red = True Then
            B2.Foreground = New SolidColorBrush(Media.Colors.White)
        ElseIf Black = True Then
            B2.Foreground = New SolidColorBrush(Media.Colors.Black)
        ElseIf Highlight = True Then
            B2.Foreground = New SolidColorBrush(Media.Colors.Black)
        Else
            If Type = 28 Or Type = 29 Or Type = 30 Or Type = 31 Or Type = 10 Or Type = 2000 Then
                B2.Foreground = New SolidColorBrush(GetTeamColor(glData.Team, 2))
            Else
                B2.Foreground = New SolidColorBrush(glColours.Background)
            End If
        End If

        ' The base size is 10, or 12 when bBig is set. bHuge changes only the height, not the font
        ' size.
        B2.FontSize = GetFontSize(10, False)
        If bBig = True Then B2.FontSize = GetFontSize(12, False)
        If bHuge = True Then B2.Height = (glSeasonW.ActualHeight / 30) * 1.5
        B2.FontWeight = FontWeights.Bold

        B2.VerticalAlignment = VerticalAlignment.Center

        B2.Content = Text

        B1.Child = B2

        B2.Tag = Tag

        ' A disabled button is hidden but still takes up its grid cell, unlike AddExButton, which
        ' collapses it. It also never gets a Click handler, because the handler switch sits only
        ' in the Else branch.
        If Enabled = False Then
            B1.Visibility = Visibility.Hidden
            B1.Opacity = 0.5
            B1.BorderBrush = Media.Brushes.White
        Else
            With B2
                ' Each Case attaches one module method to Click. A Type with no Case, including
                ' 941 and 58, which are listed with empty bodies, produces a button that does
                ' nothing when pressed. PoolDeleteOK, PoolDeleteCancel, STDeleteOK and
                ' STDeleteCancel are named constants and must not clash with any literal value
                ' here.
                Select Case Type
                    Case 1999
                        AddHandler .Click, AddressOf file_LoadSaveSeason.FixStartDate

                    Case 20000 : AddHandler B2.Click, AddressOf Display_Options_New.ClearClosersNew
                    Case 20001 : AddHandler B2.Click, AddressOf Display_Options_New.SetCloserUsageNew

                    Case 901 : AddHandler B2.Click, AddressOf Display_Import.ImportPlayer
                    Case 941

                    Case 993 : AddHandler B2.Click, AddressOf Edit_Player.PostRatingChanges
                    Case 994 : AddHandler B2.Click, AddressOf Edit_Fielding.PostFieldStats
                    Case 995 : AddHandler B2.Click, AddressOf Edit_Pitching.PostPitchStats
                    Case 996 : AddHandler B2.Click, AddressOf Edit_Batting.PostBatStats
                    Case 997 : AddHandler B2.Click, AddressOf Display_Trading.TradeMe
                    Case 998 : AddHandler B2.Click, AddressOf Display_Trading.QuickTrade

                    Case -6 : AddHandler B2.Click, AddressOf Display_Main_Images.CloseAlt_Click
                    Case -5 : AddHandler B2.Click, AddressOf Display_Main_Images.DownloadAlt_Click

                    Case -4 : AddHandler B2.Click, AddressOf Display_Main_Images.OnSplash_Click
                    Case -3 : AddHandler B2.Click, AddressOf Display_Main_Images.OnBallparks_Click
                    Case -2 : AddHandler B2.Click, AddressOf Display_Main_Images.SeasonGraphic_Download
                    Case -1 : AddHandler B2.Click, AddressOf Display_Main_Images.SeasonGraphic_Close

                    Case 1 : AddHandler B2.Click, AddressOf Game_Autoplay.AP_Click
                    ' Types 2 and 22 share the same handler. Only 22 also adds a tooltip.
                    Case 2 : AddHandler B2.Click, AddressOf Display_Field.IF_Click
                    Case 3 : AddHandler B2.Click, AddressOf Engine_Sub_Quick.Sub_Click
                    Case 4 : AddHandler B2.Click, AddressOf Display_Schedule.Nav_Click
                    Case 5 : AddHandler B2.Click, AddressOf Create_Exhibition.EX_Click

                    Case 6 : AddHandler B2.Click, AddressOf Game_RTS.RTS_Click
                    Case 7 : AddHandler B2.Click, AddressOf Display_GameSetup.PitcherButton_Click
                    Case 8 : AddHandler B2.Click, AddressOf Display_GameSetup.BatterButton_Click
                    Case 9 : AddHandler B2.Click, AddressOf Display_GameSetup.LuButton_Click
                    Case 10 : AddHandler B2.Click, AddressOf Display_GameSetup.LU_Click
                    Case 11 : AddHandler B2.Click, AddressOf Game_Score.ScoreButton_Click
                    Case 12 : AddHandler B2.Click, AddressOf Game_Score.ScoreSubPos_Click
                    Case 13 : AddHandler B2.Click, AddressOf Game_Score.ScoreSubConfirm_Click
                    Case 14 : AddHandler B2.Click, AddressOf Game_Score.ScoreSubConfirmP_Click
                    Case 15 : AddHandler B2.Click, AddressOf Game_Score.ScoreSubCloseField_Click
                    Case 16 : AddHandler B2.Click, AddressOf Display_GameSetup.GameSetupLoad_Click
                    Case 17 : AddHandler B2.Click, AddressOf Display_GameSetup.GameSetupSave_Click
                    Case 18 : AddHandler B2.Click, AddressOf Display_Scenario.ScenarioButton_Click

                    Case 19 : AddHandler B2.Click, AddressOf Season_Refresh.Refresh_Season
                    Case 20 : AddHandler B2.Click, AddressOf Display_Options_New.AddGame
                    Case 21 : AddHandler B2.Click, AddressOf Display_RTSFinish.RTSAction
                    Case 22 : AddHandler B2.Click, AddressOf Display_Field.IF_Click
                        ' The tooltip text depends on the Tag. A Tag of "6" gets the
                        ' intentional-walk text and any other Tag gets the infield text. Tooltips
                        ' are only added when the user option is on, and any exception while
                        ' building one is swallowed, so the button is still returned without it.
                        Try
                            If Tag = "6" Then
                                If glUserOptions.ToolTips = True Then B1.ToolTip = GetToolTip("Intentional Walk", "Toggle Intentional Walk.", "", "")
                            Else
                                If glUserOptions.ToolTips = True Then B1.ToolTip = GetToolTip("Infield Settings", "Set Infield Positioning.", "", "")
                            End If
                        Catch
                        End Try
                    Case 23 : AddHandler B2.Click, AddressOf Display_Dice.OnBatOption_Click
                        Try
                            ' The tooltip is chosen by the button's caption, so callers must pass
                            ' exactly "BUNT", "SAC", "SQZ" or "H&R". Any other caption falls to
                            ' the baserunning-strategy tooltip.
                            Select Case Text
                                Case "BUNT"
                                    Try
                                        If glUserOptions.ToolTips = True Then B1.ToolTip = GetToolTip("Bunt", "for a single.", "", "")
                                    Catch
                                    End Try
                                Case "SAC"
                                    ' The SAC tooltip reads the current game's base state. It
                                    ' needs glData.RTSGame to index a valid entry in glGame whose
                                    ' Bases array has an element 3. Any error there is caught by
                                    ' the outer Try, and the button is left without a tooltip.
                                    If glGame(glData.RTSGame).Bases(3) > 0 Then
                                        Try
                                            If glUserOptions.ToolTips = True Then B1.ToolTip = GetToolTip("Bunt", "Sacrifice Bunt.  Runner on 3rd holds.", "", "")
                                        Catch
                                        End Try
                                    Else
                                        Try
                                            If glUserOptions.ToolTips = True Then B1.ToolTip = GetToolTip("Bunt", "Sacrifice Bunt.", "", "")
                                        Catch
                                        End Try
                                    End If

                                Case "SQZ"
                                    Try
                                        If glUserOptions.ToolTips = True Then B1.ToolTip = GetToolTip("Bunt", "Squeeze Bunt.", "", "")
                                    Catch
                                    End Try
                                Case "H&R"
                                    Try
                                        If glUserOptions.ToolTips = True Then B1.ToolTip = GetToolTip("Hit and Run", "Toggle Option.", "", "")
                                    Catch
                                    End Try
                                Case Else
                                    Try
                                        If glUserOptions.ToolTips = True Then B1.ToolTip = GetToolTip("Baserunning Strategy", "Toggle Strategy.", "", "")
                                    Catch
                                    End Try
                            End Select
                        Catch
                        End Try
                    Case 24 : AddHandler B2.Click, AddressOf Display_Options_Reset.ActualReset_Click

                    Case 25 : AddHandler B2.Click, AddressOf Display_Team_Availability.AltButton_Click

                    Case 26 : AddHandler B2.Click, AddressOf Display_Team.HomeColor_Click
                    Case 27 : AddHandler B2.Click, AddressOf Display_Team.RoadColor_Click

                    Case 28 : AddHandler B2.Click, AddressOf Display_Team_Lineups.TeamLineupB_Click
                    Case 29 : AddHandler B2.Click, AddressOf Display_Team_Lineups.LUT_Click
                    Case 30 : AddHandler B2.Click, AddressOf Display_Team_Lineups.LuButtonT_Click
                    Case 31 : AddHandler B2.Click, AddressOf Display_Team_Lineups.GameSetupLoadT_Click
                    Case 32 : AddHandler B2.Click, AddressOf Display_Team_Lineups.GameSetupSaveT_Click

                    Case 33 : AddHandler B2.Click, AddressOf Display_Options_New.Controlteams_Click
                    Case 34 : AddHandler B2.Click, AddressOf RR_Bind.BindRR
                    Case 35 : AddHandler B2.Click, AddressOf RR_Stats.RRStats
                    Case 36 : AddHandler B2.Click, AddressOf Web_Team.WebTeam
                    Case 37 : AddHandler B2.Click, AddressOf Display_RR.CustomRR
                    Case 38 : AddHandler B2.Click, AddressOf Display_MainScreen.b_convert
                    Case 39 : AddHandler B2.Click, AddressOf Display_MainScreen.main_cancel
                    Case 40 : AddHandler B2.Click, AddressOf Display_RR.HTMLKIll
                    Case 41 : AddHandler B2.Click, AddressOf Display_MainSeasonOptions.MainSeasonOption_Click

                    Case 42 : AddHandler B2.Click, AddressOf Display_MainScreen.b_restore
                    Case 43 : AddHandler B2.Click, AddressOf Create_Season.Season_Lock
                    Case 44 : AddHandler B2.Click, AddressOf Display_Options_New.Profileteams_Click
                    Case 45 : AddHandler B2.Click, AddressOf Display_Options_New.Admin_Action
                    Case 46 : AddHandler B2.Click, AddressOf Display_Team_Profile.Team_Admin
                    Case 47 : AddHandler B2.Click, AddressOf Display_Options_New.Admin_Profile
                    Case 48 : AddHandler B2.Click, AddressOf Display_Options_New.Admin_Import
                    Case 49 : AddHandler B2.Click, AddressOf Display_Options_New.Profile_LoadALL

                    Case 50 : AddHandler B2.Click, AddressOf Display_AIAP.AIDecisions_Click

                    Case 51 : AddHandler B2.Click, AddressOf Display_Team.TeamClose_Click
                    Case 52 : AddHandler B2.Click, AddressOf Display_Team.PlayerClose_Click

                    Case 53 : AddHandler B2.Click, AddressOf Display_Leaders.LeaderTop10

                    Case 54 : AddHandler B2.Click, AddressOf Start_Register.ASG_Clicked

                    Case 55 : AddHandler B2.Click, AddressOf Start_Register.ClipBoard_clicked

                    ' This button alone gets a fixed name, and it is passed to RegisterName along
                    ' with the button, so other code can look it up by that name later.
                    Case 56 : B2.Name = "btn_registerscreen"
                        RegisterName(B2.Name, B2)
                        AddHandler B2.Click, AddressOf Start_Register.Register_Clicked
                    Case 57 : AddHandler B2.Click, AddressOf Start_Register.Register_Cancel

                    Case 58

                    Case 59 : AddHandler B2.Click, AddressOf Display_Draft_Main.Draft_Filter
                    Case 60 : AddHandler B2.Click, AddressOf Display_Draft_Main.Draft_Select_Click
                    Case 61 : AddHandler B2.Click, AddressOf Display_Draft_Main.DraftCancel_Select
                    Case 62 : AddHandler B2.Click, AddressOf Display_Draft_Main.DraftSkip_Select
                    Case 63 : AddHandler B2.Click, AddressOf Display_Draft.RandomDraft_Click
                        ' Only this Type moves the inner button to the left edge of its border.
                        B2.HorizontalAlignment = HorizontalAlignment.Left
                    Case 64 : AddHandler B2.Click, AddressOf Display_Draft_Main.DraftRoster_Click
                    Case 65 : AddHandler B2.Click, AddressOf Display_Draft_Roster.DraftRoster_Close

                    Case 66 : AddHandler B2.Click, AddressOf Delete_Pool.DeletePool
                    Case 67 : AddHandler B2.Click, AddressOf Display_Pool.Pool_Create

                    Case 68 : AddHandler B2.Click, AddressOf Display_ParkHR.Park_Store
                    Case 69 : AddHandler B2.Click, AddressOf Display_ParkHR.Park_Close

                    Case 70 : AddHandler B2.Click, AddressOf Display_Draft_Main.Draft_ALLAI
                    Case 71 : AddHandler B2.Click, AddressOf Display_Draft_Main.Draft_NOAI
                    Case 72 : AddHandler B2.Click, AddressOf Draft_Engine.Draft_AutoRound
                    Case 73 : AddHandler B2.Click, AddressOf Draft_Engine.Draft_AutoFinish
                    Case 74 : AddHandler B2.Click, AddressOf Draft_Engine.Draft_ReOrder
                    Case 75 : AddHandler B2.Click, AddressOf Draft_Engine.Draft_ReStart
                    Case 76 : AddHandler B2.Click, AddressOf Draft_Engine.Draft_Save
                    Case 77 : AddHandler B2.Click, AddressOf Display_Draft_Main.Draft_AIPick
                    Case 78 : AddHandler B2.Click, AddressOf Draft_Engine.Draft_Over
                    Case 79 : AddHandler B2.Click, AddressOf Display_Draft_Review.Draft_Review

                    Case 80 : AddHandler B2.Click, AddressOf Display_SingleTeam.SingleTeamStart
                        ' This overrides the alignment set earlier, including Stretch, so this
                        ' border always sits at the right of its cell.
                        B1.HorizontalAlignment = HorizontalAlignment.Right
                    Case 81 : AddHandler B2.Click, AddressOf Display_SingleTeam.SingleTeamDraft
                    Case 82 : AddHandler B2.Click, AddressOf Display_SingleTeam.SingleTeamCancel

                    Case PoolDeleteOK : AddHandler B2.Click, AddressOf Delete_Pool.Pool_Delete_OK
                    Case PoolDeleteCancel : AddHandler B2.Click, AddressOf Delete_Pool.Pool_Delete_Cancel
                    Case 85 : AddHandler B2.Click, AddressOf Delete_Single_Team.DeleteST
                        ' This replaces both the default margin and the bHuge margin for this
                        ' Type.
                        B1.Margin = New Thickness(GetThickness(5))
                    Case STDeleteOK : AddHandler B2.Click, AddressOf Delete_Single_Team.ST_Delete_OK
                    Case STDeleteCancel : AddHandler B2.Click, AddressOf Delete_Single_Team.ST_Delete_Cancel

                    Case 88 : AddHandler B2.Click, AddressOf Display_SubsNew.SubNewPosSel_Click
                        Try
                            If glUserOptions.ToolTips = True Then B1.ToolTip = GetToolTip("Fielding Position", "Select fielding position to change.", "", "")
                        Catch
                        End Try
                    Case 89 : AddHandler B2.Click, AddressOf Display_SubsNew.SubPitcherPlus_Click
                    Case 90 : AddHandler B2.Click, AddressOf Display_Input.InputFinish_Click


                    Case 91 : AddHandler B2.Click, AddressOf Display_Team_Edit.TE_HomeColor_Click
                    Case 92 : AddHandler B2.Click, AddressOf Display_Team_Edit.TE_RoadColor_Click
                    Case 93 : AddHandler B2.Click, AddressOf Display_SingleTeam.ST_HomeColor_Click
                    Case 94 : AddHandler B2.Click, AddressOf Display_SingleTeam.ST_RoadColor_Click

                    Case 95 : AddHandler B2.Click, AddressOf Display_Draft_Main.Draft_Continue
                    Case 96 : AddHandler B2.Click, AddressOf Display_Draft_Main.Draft_Stop

                    Case 97 : AddHandler B2.Click, AddressOf Game_Playoff_Update.Playoff_Change_OK
                    Case 98 : AddHandler B2.Click, AddressOf Game_Playoff_Update.Playoff_Change_Cancel

                    Case 99 : AddHandler B2.Click, AddressOf Display_Options_New.SeasonToTeamStats

                    Case 100 : AddHandler B2.Click, AddressOf Web_Team.WebTeamFull

                    Case 123 : AddHandler B2.Click, AddressOf Display_BoxScore.BoxScroll
                    Case 201 : AddHandler B2.Click, AddressOf Display_Enc_Create.Create_Enc_Clicked
                    Case 399 : AddHandler B2.Click, AddressOf Display_MainScreen.GetUserDirectory

                    Case 666 : AddHandler B2.Click, AddressOf Draft_Engine.CompleteDraft
                    Case 900 : AddHandler B2.Click, AddressOf Display_Import.ImportTeam

                    Case 777 : AddHandler B2.Click, AddressOf Team_Card_Stats.ExportTeamCardStats
                    Case 778 : AddHandler B2.Click, AddressOf Team_Card_Lineups.TeamCardLineup

                    Case 999 : AddHandler B2.Click, AddressOf Help_Show.Help_Close
                End Select
            End With
        End If
        ' The border is returned even when no handler was attached, so callers always get an
        ' element to place.
        Return B1
    End Function

    ''' <summary>
    ''' Unlike AddButton, every button made here gets the same style and always gets
    ''' Create_Exhibition.EX_Click. The Enabled flag only controls visibility. The Tag also becomes
    ''' the border's Name, so each Tag passed in must be a valid WPF element name.
    ''' </summary>
    Public Function AddExButton(ByVal Text As String, ByVal Tag As String, ByVal Type As Integer,
                               Optional ByVal iRow As Integer = 0, Optional ByVal iCol As Integer = 0,
                               Optional ByVal Enabled As Boolean = True, Optional ByVal iWidth As Integer = 0) As Controls.Border

        Dim B1 As New Controls.Border
        With B1
            ' The style is fixed: white background, a border in the shared background colour, a
            ' 1.5-wide stroke and centred vertically. Only the width can be changed, through
            ' iWidth, and 0 or less leaves it unset.
            .Margin = New Thickness(3, 1, 3, 1)
            .Background = New SolidColorBrush(Media.Colors.White)
            .BorderBrush = New SolidColorBrush(glColours.Background)
            .BorderThickness = New Thickness(1.5)
            .CornerRadius = New CornerRadius(4)
            .VerticalAlignment = VerticalAlignment.Center
            If iWidth > 0 Then .Width = iWidth
            .SnapsToDevicePixels = True
        End With

        Dim B2 As New Controls.Button
        ' The only template used here is the black glass one, so the same FindResource rule
        ' applies: the key must be reachable from the button.
        B2.Template = B2.FindResource("GlassButton_Black")
        B2.Background = Media.Brushes.Transparent
        B2.Foreground = New SolidColorBrush(glColours.Background)

        B2.FontSize = GetFontSize(11, False)
        B2.FontWeight = FontWeights.Bold
        B2.VerticalAlignment = VerticalAlignment.Center
        B2.Margin = New Thickness(2)
        B2.Padding = New Thickness(2, 0, 2, 0)
        B2.Content = Text

        ' The border, not the button, gets the Name. The WPF Name setter rejects strings that are
        ' not valid identifiers, so a Tag containing spaces or starting with a digit fails here
        ' before RegisterName is reached.
        B1.Name = Tag
        RegisterName(B1.Name, B1)

        B1.Child = B2
        B2.Tag = Tag
        ' A disabled button is Collapsed, so unlike AddButton it gives up its layout space. Its
        ' Click handler is still attached below.
        If Enabled = True Then
            B1.Visibility = Visibility.Visible
        Else
            B1.Visibility = Visibility.Collapsed
        End If

        ' Every button from this function shares this handler, so EX_Click must tell buttons apart
        ' by the Tag copied onto B2.
        With B2
            AddHandler .Click, AddressOf Create_Exhibition.EX_Click
        End With

        Return B1
    End Function

End Module
