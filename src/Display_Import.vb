' Builds the screen for importing players from a stored season into the current league, and
' carries out the import. ShowImport lays out a season combo, a team combo, a player combo, two
' preview cards and two buttons. Picking a season loads that season's team, batter and pitcher
' files into module fields. Picking a team lists its batters, and picking a batter previews its
' card plus any matching pitcher card. ImportTeam and ImportPlayer copy rows into glBattersDB and
' glPitchersDB, skipping rows whose UIDS and Year are already there, and ImportPitcher links each
' pitcher to the batter row appended last.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Display_Import

    ''' <summary>
    ''' Name of the chosen season, read from glSeasons and used to build the season folder path.
    ''' </summary>
    Private mYear As String
    ''' <summary>
    ''' Rows loaded from the selected season's Batters.re4 and Pitchers.re4. The import routines
    ''' copy rows from these into glBattersDB and glPitchersDB.
    ''' </summary>
    Private mBattersDB As Collection(Of c_BattersDB)
    Private mPitchersDB As Collection(Of c_PitchersDB)

    Private mTeamsDB As Collection(Of c_TeamsDB)
    ''' <summary>
    ''' Maps team combo positions to mTeamsDB indexes. Slot 0 stays 0 for the "Select Team" item,
    ''' and slots from 1 on hold indexes sorted by Year, then Name.
    ''' </summary>
    Private mTeamSort() As Integer

    ''' <summary>
    ''' Maps player combo positions to mBattersDB indexes for the chosen team. Slot 0 is reserved
    ''' for the "Select Player" item.
    ''' </summary>
    Private mPlayers() As Integer

    '------------------------
    Private mImportTeam As Border
    Private mImportPlayer As Border
    '------------------------
    Private mBatCard As New Border
    Private mPitchCard As New Border
    Private mTeamCombo As New ComboBox
    Private mPlayerCombo As New ComboBox

    ''' <summary>
    ''' mTeamsDB index of the chosen team, compared against the Team field of season batters and
    ''' pitchers.
    ''' </summary>
    Private mTeam As Integer = 0
    ''' <summary>
    ''' The row that ImportBatter reads from mBattersDB and that ImportPitcher reads from
    ''' mPitchersDB, so callers set it to a batter or pitcher index just before each call.
    ''' </summary>
    Private mThisPlayer As Integer = 0
    ''' <summary>
    ''' mPitchersDB index of the pitcher matched to the previewed batter, or 0 when there is none.
    ''' </summary>
    Private mThisPitcher As Integer = 0

    Private mPlayerCard As New Border

    Public Sub ShowImport()
        Call SetTradingHeader()

        mThisPlayer = 0
        mThisPitcher = 0
        mTeam = 0

        mYear = ""
        '---------------------------------------------------------------------------------
        Dim S As New StackPanel
        glSeasonW.dg_Draft.Visibility = Windows.Visibility.Collapsed
        glSeasonW.g_Trading.Visibility = Windows.Visibility.Collapsed

        ' Emptying the grid first lets repeated calls rebuild the screen from scratch.
        With glSeasonW.g_TradeImport
            .Visibility = Visibility.Visible
            .RowDefinitions.Clear()
            .ColumnDefinitions.Clear()
            .Children.Clear()
            .Background = Brushes.Transparent
        End With

        Call SetGrid(glSeasonW.g_TradeImport, 1, 1, 0, "1")
        '---------------------------------------------------------------------------------
        Dim mContent As New StackPanel

        glSeasonW.g_TradeImport.Children.Add(mContent)
        '---------------------------------------------------------------------------------
        Dim sImport As New StackPanel

        With sImport
            .Orientation = Orientation.Vertical
            .Margin = New Thickness(fGetMargin(15))
            .Width = glSeasonW.ActualWidth / 4
            .Background = New SolidColorBrush(Colors.Black)
            .Background.Opacity = 0.2
        End With

        ' Both buttons must exist before the season handler fires further down, because
        ' ImportSeason_Changed sets their visibility.
        mImportPlayer = AddButton("Import Player", "1", 901, 0, 0, True, False, False, False, 1, False, CInt(glSeasonW.ActualWidth / 10), 1, False, False, False)
        mImportTeam = AddButton("Import Team", "1", 900, 0, 0, True, False, False, False, 1, False, CInt(glSeasonW.ActualWidth / 10), 1, False, False, False)
        sImport.Children.Add(mImportTeam)
        sImport.Children.Add(mImportPlayer)
        '---------------------------------------------------------------------------------
        Dim sChoose As New StackPanel

        mContent.Children.Add(sChoose)

        With sChoose
            .Orientation = Orientation.Vertical
            .Margin = New Thickness(fGetMargin(15))
            .Width = glSeasonW.ActualWidth / 4
            .Background = New SolidColorBrush(Colors.Black)
            .Background.Opacity = 0.2
        End With
        '---------------------------------------------------------------------------------
        Dim cbo_Time As New ComboBox

        With cbo_Time
            .Items.Clear()
            .FontSize = GetFontSize(12, False)
            .FontWeight = FontWeights.Bold
            .Width = glSeasonW.ActualWidth / 8
            .Margin = New Thickness(fGetMargin(10))

            For i = 0 To glSeasons.Count - 1
                Dim mCombo As New ComboBoxItem
                mCombo.FontWeight = FontWeights.Normal
                mCombo.Foreground = Brushes.Black

                mCombo.Content = Trim(glSeasons.Item(i))
                mCombo.FontSize = GetFontSize(11, False)
                ' Seasons with a draft.re4 file keep their item but it is collapsed. Combo
                ' positions therefore still equal glSeasons indexes, which ImportSeason_Changed
                ' relies on.
                If System.IO.File.Exists(glUserPath & "seasons\" & glSeasons.Item(i) & "\draft.re4") = True Then mCombo.Visibility = Windows.Visibility.Collapsed
                .Items.Add(mCombo)
            Next
        End With

        sChoose.Children.Add(cbo_Time)

        mTeamCombo = New ComboBox
        mTeamCombo.Width = glSeasonW.ActualWidth / 8
        mTeamCombo.Margin = New Thickness(fGetMargin(10))
        sChoose.Children.Add(mTeamCombo)
        '-----------------------------------------------------
        mPlayerCombo = New ComboBox
        mPlayerCombo.Visibility = Windows.Visibility.Hidden
        sChoose.Children.Add(mPlayerCombo)
        '---------------------------------------------------------------------------------
        '---------------------------------------------------------------------------------
        AddHandler cbo_Time.SelectionChanged, AddressOf ImportSeason_Changed
        cbo_Time.SelectedIndex = 0
        '---------------------------------------------------------------------------------
        mPlayerCombo.Width = glSeasonW.ActualWidth / 8
        mPlayerCombo.Margin = New Thickness(fGetMargin(10))
        '---------------------------------------------------------------------------------
        Dim sPreview As New StackPanel

        mContent.Children.Add(sPreview)
        sPreview.Margin = New Thickness(fGetMargin(15))
        sPreview.Background = New SolidColorBrush(Colors.Black)
        sPreview.Background.Opacity = 0.2
        sPreview.HorizontalAlignment = HorizontalAlignment.Center
        sPreview.Orientation = Orientation.Horizontal
        '----------------------------------------------------------------------
        mBatCard = GetNewBatterCard()
        mBatCard.HorizontalAlignment = HorizontalAlignment.Center
        mBatCard.Margin = New Thickness(10)
        mBatCard.Height = glSeasonW.ActualHeight / 2.6
        mBatCard.Width = mBatCard.Height * 0.72
        mBatCard.VerticalAlignment = VerticalAlignment.Top
        '----------------------------------------------------------------------
        mPitchCard = GetNewBatterCard()
        mPitchCard.HorizontalAlignment = HorizontalAlignment.Center
        mPitchCard.Margin = New Thickness(10)
        mPitchCard.Height = glSeasonW.ActualHeight / 2.6
        ' Width comes from the batter card's height, which uses the same formula as this card's
        ' height, so both cards end up the same size.
        mPitchCard.Width = mBatCard.Height * 0.72
        mPitchCard.VerticalAlignment = VerticalAlignment.Top
        '######################################################################
        mBatCard.Visibility = Visibility.Hidden
        ' Hidden keeps the batter card's layout space, while Collapsed removes the pitcher card
        ' from layout until a matching pitcher is shown.
        mPitchCard.Visibility = Visibility.Collapsed
        '----------------------------------------------------------------------
        sPreview.Children.Add(mBatCard)
        sPreview.Children.Add(mPitchCard)

        ' Added after sPreview, so the import buttons sit below the preview cards.
        mContent.Children.Add(sImport)
    End Sub

    Private Sub ImportSeason_Changed(sender As Object, e As SelectionChangedEventArgs)
        ' -1 arrives when the combo's selection is cleared. sender is an Object, so selectedindex
        ' is resolved at run time.
        If sender.selectedindex = -1 Then Exit Sub

        mYear = glSeasons.Item(sender.selectedindex)
        Dim sPath As String = glUserPath & "seasons\" & Trim(mYear) & "\"

        LSBinary(mTeamsDB, sPath & "Teams.re4", True)
        LSBinary(mBattersDB, sPath & "Batters.re4", True)
        LSBinary(mPitchersDB, sPath & "Pitchers.re4", True)

        ' ReDim fills every slot with 0 and the loop starts at 1, so slot 0 keeps pointing at team
        ' 0 for the placeholder item.
        ReDim mTeamSort(0 To mTeamsDB.Count - 1)
        For i = 1 To mTeamsDB.Count - 1
            mTeamSort(i) = i
        Next

        Dim sDone = True
        Dim enddo As Boolean

        ' Bubble sort over slots 1 and up, repeated until a pass makes no swap. For example, slot
        ' 1 (1990, "B") and slot 2 (1985, "A") swap because 1990 > 1985, while two teams of the
        ' same year are ordered by Name.
        Do
            sDone = True
            For i = 1 To mTeamsDB.Count - 2
                enddo = False

                If mTeamsDB(mTeamSort(i)).Year > mTeamsDB(mTeamSort(i + 1)).Year Then enddo = True
                If mTeamsDB(mTeamSort(i)).Year = mTeamsDB(mTeamSort(i + 1)).Year Then If mTeamsDB(mTeamSort(i)).Name > mTeamsDB(mTeamSort(i + 1)).Name Then enddo = True

                If enddo = True Then
                    Dim p As Integer = mTeamSort(i)
                    mTeamSort(i) = mTeamSort(i + 1)
                    mTeamSort(i + 1) = p
                    sDone = False
                End If
            Next
        Loop Until sDone = True
        '=============================================================================================================================
        mPlayerCombo.Visibility = Visibility.Hidden
        mThisPlayer = 0
        mThisPitcher = 0
        mImportTeam.Visibility = Visibility.Hidden
        mImportPlayer.Visibility = Visibility.Hidden
        mBatCard.Visibility = Windows.Visibility.Hidden
        mPitchCard.Visibility = Windows.Visibility.Hidden
        '==========================================================================================================================
        mTeamCombo.Items.Clear()
        mTeamCombo.FontSize = GetFontSize(12, False)
        mTeamCombo.FontWeight = FontWeights.Bold

        For i = 0 To mTeamsDB.Count - 1
            Dim mItem As New ComboBoxItem
            mItem.Foreground = Brushes.Black
            mItem.FontSize = GetFontSize(11, False)
            mItem.FontWeight = FontWeights.Normal

            Dim sTeam As String = "Select Team"

            If i > 0 = True Then
                sTeam = Format(mTeamsDB.Item(mTeamSort(i)).Year) & " " & Trim(mTeamsDB.Item(mTeamSort(i)).Name)
                ' Teams with Year 3000 show an "AF" prefix instead of the year.
                If mTeamsDB.Item(mTeamSort(i)).Year = 3000 Then sTeam = "AF " & Trim(mTeamsDB.Item(mTeamSort(i)).Name)
            End If

            mItem.Content = sTeam
            mTeamCombo.Items.Add(mItem)
        Next

        ' Removing before adding keeps a single subscription however many times the season
        ' changes. RemoveHandler does nothing when the handler is not attached.
        RemoveHandler mTeamCombo.SelectionChanged, AddressOf ImportTeam_Changed
        AddHandler mTeamCombo.SelectionChanged, AddressOf ImportTeam_Changed
        ' Items.Clear left the selection at -1, so this raises SelectionChanged, and
        ' ImportTeam_Changed returns at once for index 0.
        mTeamCombo.SelectedIndex = 0
    End Sub

    Private Sub ImportTeam_Changed(sender As Object, e As SelectionChangedEventArgs)
        ' Index 0 is the "Select Team" placeholder and -1 means nothing is selected.
        If sender.selectedindex < 1 Then Exit Sub

        mTeam = mTeamSort(sender.selectedindex)
        If mTeam < 1 Then Exit Sub

        ' Slot 0 holds 0 for "Select Player", and matches are appended from slot 1.
        ReDim mPlayers(0)

        For i = 1 To mBattersDB.Count - 1
            If mBattersDB(i).Team = mTeam Then
                ' Grows by one for each matching batter, so a team with three batters ends with
                ' UBound 3. Row 0 of mBattersDB is never considered.
                ReDim Preserve mPlayers(0 To UBound(mPlayers) + 1)
                mPlayers(UBound(mPlayers)) = i
            End If
        Next

        Dim sDone As Boolean = False
        Dim enddo As Boolean

        Do While sDone = False
            sDone = True
            For i = 1 To UBound(mPlayers) - 1
                enddo = False

                ' The sort key is sName followed directly by cName. For example, "Smith" and "Al"
                ' give "SmithAl", which sorts before "SmithBo". With one player the For loop does
                ' not run.
                If (mBattersDB(mPlayers(i)).sName & mBattersDB(mPlayers(i)).cName) > (mBattersDB(mPlayers(i + 1)).sName & mBattersDB(mPlayers(i + 1)).cName) Then enddo = True

                If enddo = True Then
                    Dim p As Integer = mPlayers(i)
                    mPlayers(i) = mPlayers(i + 1)
                    mPlayers(i + 1) = p
                    sDone = False
                End If
            Next
        Loop
        '===========================================================================================================================
        mPlayerCombo.Visibility = Visibility.Visible
        mThisPlayer = 0
        mThisPitcher = 0
        mImportTeam.Visibility = Visibility.Visible
        mImportPlayer.Visibility = Visibility.Hidden
        mBatCard.Visibility = Windows.Visibility.Hidden
        mPitchCard.Visibility = Windows.Visibility.Hidden
        '==========================================================================================================================
        mPlayerCombo.Items.Clear()
        mPlayerCombo.FontSize = GetFontSize(12, False)
        mPlayerCombo.FontWeight = FontWeights.Bold

        For i = 0 To UBound(mPlayers)
            Dim mItem As New ComboBoxItem
            mItem.FontWeight = FontWeights.Normal
            mItem.Foreground = Brushes.Black
            mItem.FontSize = GetFontSize(11, False)
            mItem.Foreground = Brushes.Black
            Dim sPlayer As String = "Select Player"
            If i > 0 Then sPlayer = mBattersDB.Item(mPlayers(i)).sName & ", " & mBattersDB.Item(mPlayers(i)).cName
            mItem.Content = sPlayer

            mPlayerCombo.Items.Add(mItem)
        Next

        ' Same remove-then-add pattern as the team combo, so a single handler stays attached.
        RemoveHandler mPlayerCombo.SelectionChanged, AddressOf ImportPlayer_Changed
        AddHandler mPlayerCombo.SelectionChanged, AddressOf ImportPlayer_Changed
        mPlayerCombo.SelectedIndex = 0
    End Sub

    Public Sub ImportTeam()
        ' Returns the player combo to its placeholder. ImportPlayer_Changed exits for index 0.
        mPlayerCombo.SelectedIndex = 0
        mBatCard.Visibility = Visibility.Hidden
        mPitchCard.Visibility = Windows.Visibility.Hidden
        mImportPlayer.Visibility = Visibility.Hidden
        mImportTeam.Visibility = Visibility.Hidden

        DoEvents()

        For i = 1 To mBattersDB.Count - 1
            ' "a = b = True" parses as "(a = b) = True", so this is a plain team match.
            If mBattersDB(i).Team = mTeam = True Then
                '---------------------------------------------------------------
                Dim sDupe = False
                ' A row counts as already imported when both UIDS and Year match an existing
                ' glBattersDB row.
                For n = 1 To glBattersDB.Count - 1
                    If (glBattersDB(n).UIDS = mBattersDB(i).UIDS = True) Then
                        If glBattersDB(n).Year = mBattersDB(i).Year = True Then
                            sDupe = True
                            Exit For
                        End If
                    End If
                Next
                '--------------------------------------------------------------
                'set player
                If sDupe = False Then
                    ' ImportBatter reads mThisPlayer, so it is set first.
                    mThisPlayer = i
                    Call ImportBatter()

                    ' Pitcher rows are matched by same team and same UIDS. They are only checked
                    ' when the batter was new, so a pitcher whose batter already exists is not
                    ' imported by this loop.
                    For n = 1 To mPitchersDB.Count - 1
                        If mPitchersDB(n).Team = mTeam = True And mPitchersDB(n).UIDS = mBattersDB(i).UIDS = True Then

                            sDupe = False
                            For y = 1 To glPitchersDB.Count - 1
                                If (glPitchersDB(y).UIDS = mPitchersDB(n).UIDS = True) Then
                                    If glPitchersDB(y).Year = mPitchersDB(n).Year = True Then
                                        sDupe = True
                                        Exit For
                                    End If
                                End If
                            Next

                            If sDupe = False Then
                                ' mThisPlayer now holds a pitcher index for ImportPitcher, which
                                ' takes its UID from the batter appended just before.
                                mThisPlayer = n
                                Call ImportPitcher()
                            End If
                        End If

                    Next
                End If
            End If
        Next

        ' Resets the team combo to its placeholder. ImportTeam_Changed returns for index 0, so the
        ' player list is not rebuilt.
        mTeamCombo.SelectedIndex = 0
    End Sub

    Public Sub ImportPlayer()
        Dim sDupe As Boolean

        Dim madeit As Boolean = False
        Dim iBatRow As Integer = 0
        '--------------------------------------------------------------------
        sDupe = False
        ' iBatRow remembers which existing row matched, so a newly imported pitcher can be linked
        ' to it.
        For n = 1 To glBattersDB.Count - 1
            If (glBattersDB(n).UIDS = mBattersDB(mThisPlayer).UIDS = True) Then
                If glBattersDB(n).Year = mBattersDB(mThisPlayer).Year = True Then
                    sDupe = True
                    iBatRow = n
                    Exit For
                End If
            End If
        Next

        If sDupe = False Then
            Call ImportBatter()
            madeit = True
        End If

        ' mThisPitcher is only set by ImportPlayer_Changed, when a matching pitcher was found.
        If mThisPitcher > 0 Then
            ' ImportPitcher reads mThisPlayer as a pitcher index. After this line mThisPlayer
            ' keeps that pitcher index.
            mThisPlayer = mThisPitcher
            sDupe = False

            For y = 1 To glPitchersDB.Count - 1
                If (glPitchersDB(y).UIDS = mPitchersDB(mThisPlayer).UIDS = True) Then
                    If glPitchersDB(y).Year = mPitchersDB(mThisPlayer).Year = True Then
                        sDupe = True
                        Exit For
                    End If
                End If
            Next

            If sDupe = False Then
                Call ImportPitcher()
                ' When the batter was already present, ImportPitcher linked to whatever batter was
                ' appended last, so the UID is replaced with the existing row's UID.
                If iBatRow > 0 Then glPitchersDB(glPitchersDB.Count - 1).UID = glBattersDB(iBatRow).UID
                madeit = True
            End If
        End If
        '-----------------------------------------------------------------------
        If madeit = True Then
            mPlayerCombo.SelectedIndex = 0
            mBatCard.Visibility = Windows.Visibility.Hidden
            mPitchCard.Visibility = Windows.Visibility.Hidden
            mImportPlayer.Visibility = Visibility.Hidden
        End If
    End Sub

    Public Sub ImportBatter()
        ' The row is appended, so its new index is glBattersDB.Count - 1.
        glBattersDB.Add(mBattersDB(mThisPlayer))

        With glBattersDB.Item(glBattersDB.Count - 1)
            ' id equals the row's position. For example, with 40 rows before the Add, both the
            ' index and id are 40.
            .id = glBattersDB.Count - 1
            ' The season's Team value indexes mTeamsDB, so it is cleared here.
            .Team = 0
            .OrigTeam = 0
            ' ReDim without Preserve gives a fresh 203 by 2 array (bounds 0 to 202 and 0 to 1)
            ' filled with default values.
            ReDim glBattersDB.Item(glBattersDB.Count - 1).Profile.INJ(202, 1)
            '-----------------------------------------------------------------
            glBatStreaksDB.Add(New c_Stats1_COL(4))
            '----------------------------------------------------------------------
        End With

        ' AddUID reads the last row of glBattersDB, so it must run after the Add above.
        Call AddUID()
    End Sub

    Public Sub ImportPitcher()
        glPitchersDB.Add(mPitchersDB(mThisPlayer))
        '----------------------------------------------------------------------
        With glPitchersDB(glPitchersDB.Count - 1)
            ' ReDim without Preserve gives each array 201 fresh default elements, indexes 0 to
            ' 200.
            ReDim .Profile.Starter(0 To 200)
            ReDim .Profile.FAT_Relief(0 To 200)
            ReDim .Profile.FAT_Starter(0 To 200)
            ReDim .Profile.INJ(202, 1)
            .id = glPitchersDB.Count - 1
            .Team = 0
            .OrigTeam = 0
            ReDim .Profile.INJ(202, 1)
            '--------------------------------------------------------------------
        End With

        ' Depends on the matching batter having been appended to glBattersDB just before this
        ' call.
        glPitchersDB(glPitchersDB.Count - 1).UID = glBattersDB(glBattersDB.Count - 1).UID
    End Sub

    Public Sub AddUID()
        ' Appends one new entry to each of five global collections: glUIDDB, glLogP_Index,
        ' glGameLog_P, glGameLog_B and glLogB_Index.
        glUIDDB.Add(New c_UIDDB)
        '-------------------------------------------------------------------------
        glLogP_Index.Add(New c_Stats1_COL(200))
        glGameLog_P.Add(New c_TGames_COL)
        glGameLog_B.Add(New c_TGames_COL)
        glLogB_Index.Add(New c_Stats1_COL(200))
        '-------------------------------------------------------------------------
        With glUIDDB.Item(glUIDDB.Count - 1)
            .cName = glBattersDB.Item(glBattersDB.Count - 1).cName
            .sName = glBattersDB.Item(glBattersDB.Count - 1).sName
            .Year = glBattersDB.Item(glBattersDB.Count - 1).Year
            ' The glUIDDB entry stores the batter's UIDS, while the batter's UID gets the entry's
            ' index below.
            .UID = glBattersDB.Item(glBattersDB.Count - 1).UIDS
        End With
        '--------------------------------------------------------------------
        glBattersDB.Item(glBattersDB.Count - 1).UID = glUIDDB.Count - 1
        Call SetRealUIDNames()
    End Sub

    Private Sub ImportPlayer_Changed(sender As Object, e As SelectionChangedEventArgs)
        ' Index 0 is the "Select Player" placeholder and -1 means nothing is selected.
        If sender.selectedindex < 1 Then Exit Sub

        ' Converts the combo position into an mBattersDB row.
        mThisPlayer = mPlayers(sender.selectedindex)
        mThisPitcher = 0
        Dim [sTop] As Integer
        '------------------------------------------------------------------------------------------------
        Call ShowBatCard(5, 0, False, mBatCard, mBattersDB(mThisPlayer), mTeamsDB(mTeam))
        mBatCard.Visibility = Visibility.Visible
        mBatCard.HorizontalAlignment = HorizontalAlignment.Center
        mPitchCard.HorizontalAlignment = HorizontalAlignment.Center
        mImportPlayer.Visibility = Visibility.Visible
        '----------------------------------------------------------------------
        [sTop] = 0

        For i = 1 To mPitchersDB.Count - 1
            ' The pitcher search matches UID, not UIDS, together with Team, and the first match
            ' wins.
            If mPitchersDB(i).UID = mBattersDB(mThisPlayer).UID = True Then
                If mPitchersDB(i).Team = mBattersDB(mThisPlayer).Team = True Then
                    [sTop] = i
                    Exit For
                End If
            End If
        Next

        ' sTop stays 0 when no pitcher matched, because pitcher row 0 is never checked.
        If [sTop] > 0 Then
            Call ShowPitchCard(5, 0, "N", mPitchCard, mPitchersDB([sTop]), mTeamsDB.Item(mTeam), 0)
            mThisPitcher = [sTop]
            mPitchCard.Visibility = Visibility.Visible
        Else
            mPitchCard.Visibility = Visibility.Collapsed
        End If
        '-----------------------------------------------------------------------------

    End Sub
End Module
