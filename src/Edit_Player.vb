' Lets the user edit one player's fielding ratings and batting and throwing hand on the season
' window, then writes them back into glBattersDB and glPitchersDB. EditPlayerRatings finds the
' player's batter row, and a pitcher row if one exists, by matching glData.PID and
' glData.PlayerTeam. It copies the fielding values into the mRat buffer and calls ShowPlayerEdit
' to build the editing grid. Edits reach only the module fields, through RatingChanged and the
' hand handlers, until PostRatingChanges stores them and reloads the screen through
' EditPlayerRatings.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Edit_Player
    Dim mG As Grid
    ''' <summary>
    ''' Buffer of edited ratings: rows 1 to 9 follow Fielding(x) (1 P, 2 C, 3 1B, 4 2B, 5 3B, 6 SS,
    ''' 7 LF, 8 CF, 9 RF), and columns are 1 Def, 2 FError, 3 Arm (passed ball for the catcher).
    ''' Index 0 in either dimension is never used.
    ''' </summary>
    Dim mRat(9, 3) As Single
    Dim mBat As Integer = 0
    ''' <summary>
    ''' Index into glPitchersDB; 0 means the player has no pitcher row, because the search loop
    ''' starts at 1.
    ''' </summary>
    Dim mPitch As Integer = 0
    ''' <summary>
    ''' Hand codes shared with the radio button Tags: 1 Right, 2 Left, 3 Both.
    ''' </summary>
    Dim mBats As Integer = 0
    Dim mThrows As Integer = 0

    Public Sub EditPlayerRatings()
        Dim x As Integer
        ' Reset so a player without a pitcher row does not inherit the previous player's pitcher
        ' index, which would show the Throws group.
        mPitch = 0

        For x = 1 To glBattersDB.Count - 1
            If glBattersDB(x).UID = glData.PID And glBattersDB(x).Team = glData.PlayerTeam Then
                mBat = x
                Exit For
            End If
        Next

        For x = 1 To glPitchersDB.Count - 1
            If glPitchersDB(x).UID = glData.PID And glPitchersDB(x).Team = glData.PlayerTeam Then
                mPitch = x
                Exit For
            End If
        Next x
        ' Ratings are copied rather than edited in place, so nothing changes in the lists until
        ' PostRatingChanges runs.
        For x = 1 To 9
            mRat(x, 1) = glBattersDB(mBat).Fielding(x).Def
            mRat(x, 2) = glBattersDB(mBat).Fielding(x).FError
            mRat(x, 3) = glBattersDB(mBat).Fielding(x).Arm
        Next x

        mBats = glBattersDB(mBat).Bats
        If mPitch > 0 Then mThrows = glPitchersDB(mPitch).Throws
        ShowPlayerEdit()
    End Sub

    Public Sub ShowPlayerEdit()
        Dim x As Integer
        Dim y As Integer
        Dim z As Integer

        Dim tb As TextBox
        Dim rb As RadioButton
        Dim sP As StackPanel

        Dim mRows As Single
        Dim mCell As Single
        Dim mText As String

        ' Clearing first lets repeated calls, such as the reload after posting, replace the screen
        ' rather than stack copies of it.
        glSeasonW.stk_playerstats.Children.Clear()

        mG = New Grid
        glSeasonW.stk_playerstats.Children.Add(mG)
        mG.Background = New SolidColorBrush(Colors.Black)
        mG.Background.Opacity = 0.1

        mRows = glSeasonW.ActualHeight / 30
        mCell = glSeasonW.ActualHeight / 45
        SetGrid(mG, 11, 9, mRows, "111111119")

        ' The first eight columns are narrow rating columns at 1/30 of the window width each. The
        ' ninth takes 75% of the width for the instruction text.
        For x = 0 To 7
            mG.ColumnDefinitions(x).Width = New GridLength(glSeasonW.ActualWidth / 30)
        Next
        mG.ColumnDefinitions(8).Width = New GridLength(glSeasonW.ActualWidth * 0.75)

        mG.Children.Clear()
        mG.Margin = New Thickness(2)

        ' Labels in column 0 (P, 1B, 2B, 3B, SS) head rows 1 to 5, whose boxes fill columns 1 to
        ' 3. Labels in column 4 (C, LF, CF, RF) head boxes in columns 5 to 7.
        AddGridTB(mG, "P", Brushes.Black, 1, 0, "CB", 11, 1, 1, "", "")
        AddGridTB(mG, "1B", Brushes.Black, 2, 0, "CB", 11, 1, 1, "", "")
        AddGridTB(mG, "2B", Brushes.Black, 3, 0, "CB", 11, 1, 1, "", "")
        AddGridTB(mG, "3B", Brushes.Black, 4, 0, "CB", 11, 1, 1, "", "")
        AddGridTB(mG, "SS", Brushes.Black, 5, 0, "CB", 11, 1, 1, "", "")
        AddGridTB(mG, "C", Brushes.Black, 1, 4, "CB", 11, 1, 1, "", "")
        AddGridTB(mG, "LF", Brushes.Black, 3, 4, "CB", 11, 1, 1, "", "")
        AddGridTB(mG, "CF", Brushes.Black, 4, 4, "CB", 11, 1, 1, "", "")
        AddGridTB(mG, "RF", Brushes.Black, 5, 4, "CB", 11, 1, 1, "", "")

        AddGridTB(mG, "Def", Brushes.Black, 0, 1, "CB", 11, 1, 1, "", "")
        AddGridTB(mG, "Err", Brushes.Black, 0, 2, "CB", 11, 1, 1, "", "")
        AddGridTB(mG, "Def", Brushes.Black, 0, 5, "CB", 11, 1, 1, "", "")
        AddGridTB(mG, "Err", Brushes.Black, 0, 6, "CB", 11, 1, 1, "", "")
        AddGridTB(mG, "PB", Brushes.Black, 0, 7, "CB", 11, 1, 1, "", "")
        AddGridTB(mG, "Def", Brushes.Black, 2, 5, "CB", 11, 1, 1, "", "")
        AddGridTB(mG, "Err", Brushes.Black, 2, 6, "CB", 11, 1, 1, "", "")
        AddGridTB(mG, "Arm", Brushes.Black, 2, 7, "CB", 11, 1, 1, "", "")
        AddGridTB(mG, "  Any changes made on this screen will be permanent.", Brushes.Black, 0, 8, "LIB", 11, 1, 1, "", "")
        AddGridTB(mG, "  If you need to revert back to the original ratings, make sure you have a note of them.", Brushes.Black, 1, 8, "LIB", 11, 1, 1, "", "")
        AddGridTB(mG, "  Def values must be between 1 and 5. 1 is best for infielders (including pitchers) and 5 best for catchers and outfielders.", Brushes.Black, 2, 8, "LI", 11, 1, 1, "", "")
        AddGridTB(mG, "  Err values must be between 11 and 66, with each digit between 1 and 6. 11 is worst and 66 is best.", Brushes.Black, 3, 8, "LI", 11, 1, 1, "", "")
        AddGridTB(mG, "  Arm values must be between 1 and 5. 1 is worst and 6 is best.", Brushes.Black, 4, 8, "LI", 11, 1, 1, "", "")
        AddGridTB(mG, "  Catcher Passed Ball values must be between 0 and 6. 0 is worst and 6 is best.", Brushes.Black, 5, 8, "LI", 11, 1, 1, "", "")
        AddGridTB(mG, "  If you attempt to post an incorrect rating, the rating will not be accepted and the line will be blank.", Brushes.Black, 6, 8, "LI", 11, 1, 1, "", "")

        AddGridTB(mG, "Bats", Brushes.Black, 7, 0, "CB", 11, 1, 1, "", "")

        For x = 1 To 3
            mText = ""
            Select Case x
                Case 1
                    mText = "Right"
                Case 2
                    mText = "Left"
                Case 3
                    mText = "Both"
            End Select

            rb = GetOptionsRadioButton(mText)

            rb.Tag = Format(x)
            rb.GroupName = "bathand"
            rb.Name = "bathand_" & Format(x)
            RegisterName(rb.Name, rb)
            ' IsChecked is set before the handler is attached, so the initial selection does not
            ' run BatHand_Checked.
            rb.IsChecked = mBats = x
            AddHandler rb.Checked, AddressOf BatHand_Checked
            Grid.SetRow(rb, 6 + x)
            Grid.SetColumn(rb, 1)
            Grid.SetColumnSpan(rb, 2)

            mG.Children.Add(rb)
        Next

        ' The Throws choice is offered only when a pitcher row was found, since only that row
        ' stores it.
        If mPitch > 0 Then
            AddGridTB(mG, "Throws", Brushes.Black, 7, 4, "CB", 11, 1, 1, "", "")

            For x = 1 To 3
                mText = ""
                Select Case x
                    Case 1
                        mText = "Right"
                    Case 2
                        mText = "Left"
                    Case 3
                        mText = "Both"
                End Select

                rb = GetOptionsRadioButton(mText)

                rb.Tag = Format(x)
                rb.GroupName = "pitchhand"
                rb.Name = "pitchhand_" & Format(x)
                RegisterName(rb.Name, rb)
                rb.IsChecked = mThrows = x
                AddHandler rb.Checked, AddressOf PitchHand_Checked
                Grid.SetRow(rb, 6 + x)
                Grid.SetColumn(rb, 5)
                Grid.SetColumnSpan(rb, 2)

                mG.Children.Add(rb)
            Next
        End If

        ' Builds 27 boxes, one per mRat cell. A stored 0 is shown as an empty box.
        For y = 1 To 9
            For z = 1 To 3
                tb = New TextBox
                tb.FontSize = GetFontSize(11, False)
                tb.Foreground = Brushes.Black
                tb.TextAlignment = TextAlignment.Center
                tb.Text = Format(mRat(y, z))
                If mRat(y, z) = 0 Then tb.Text = ""

                Dim rc As Integer = 0
                Dim rr As Integer = 0
                Dim vis As Boolean = True

                ' Maps a position to its cell. For example y=8, z=2 gives rr=4 and rc=4, so the
                ' box sits at row 4, column 6: the CF Err cell.
                Select Case y
                    Case 1
                        rr = 1
                        vis = False
                    Case 3 To 6
                        rr = y - 1
                        vis = False
                    Case 2
                        rr = 1
                        rc = 4
                    Case 7 To 9
                        rc = 4
                        rr = y - 4
                End Select
                tb.Margin = New Thickness(2)
                Grid.SetRow(tb, rr)
                Grid.SetColumn(tb, z + rc)
                ' Pitcher and infield arm boxes are hidden but still exist and keep their handler.
                ' Their mRat values are still written back on posting.
                If vis = False And z = 3 Then tb.Visibility = Visibility.Hidden

                ' The handler is attached after Text is filled, so loading the values does not run
                ' RatingChanged.
                AddHandler tb.TextChanged, AddressOf RatingChanged
                ' Tag is the two-digit string position-then-column, for example "73" for the LF
                ' arm. RatingChanged splits it back into y and z.
                tb.Tag = Format(y) & Format(z)

                mG.Children.Add(tb)
            Next
        Next

        sP = New StackPanel
        sP.Orientation = Orientation.Horizontal
        sP.HorizontalAlignment = HorizontalAlignment.Center
        sP.Children.Add(AddButton(" Post Rating Adjustments ", "", 993, 0, 0, True, False, False, True, 1, False, 0, 1, False, False, False))
        glSeasonW.stk_playerstats.Children.Add(sP)
    End Sub

    Public Sub BatHand_Checked(sender As Object, e As RoutedEventArgs)
        Dim ts As Object = DirectCast(e.Source, FrameworkElement).Tag
        ' Tag holds "1" to "3" from ShowPlayerEdit, and Val turns it into the hand code.
        mBats = Val(ts)
    End Sub

    Public Sub PitchHand_Checked(sender As Object, e As RoutedEventArgs)
        Dim ts As Object = DirectCast(e.Source, FrameworkElement).Tag
        mThrows = Val(ts)
    End Sub

    ''' <summary>
    ''' A value that fails its range check is ignored, so mRat keeps its previous value while the
    ''' box shows the rejected text. Val returns 0 for empty or non-numeric text, and 0 passes every
    ''' check, so clearing a box stores 0.
    ''' </summary>
    Private Sub RatingChanged(sender As Object, e As TextChangedEventArgs)
        Dim ts As Object = DirectCast(sender, FrameworkElement).Tag
        Dim y As Integer = Val(Left(ts, 1))
        Dim z As Integer = Val(Right(ts, Len(ts) - 1))
        Dim m As Single = Val(sender.text)
        Dim t As Integer
        Dim u As Integer

        Select Case z
            Case 1
                If m < 0 Or m > 5 Then
                    Exit Sub
                End If
            Case 2
                ' Splits an error rating into its two digits. For example, 34 gives t=3 and u=4
                ' and is accepted, while 17 gives u=7 and 70 gives t=7, and both are rejected. 0
                ' skips the check so the cell can be cleared.
                t = Int(m / 10)
                u = m - t * 10

                If m <> 0 Then
                    If t < 1 Or t > 6 Or u < 1 Or u > 6 Then
                        Exit Sub
                    End If
                End If
            Case 3
                ' Column 3 for the catcher is the passed ball rating, allowed from 0 to 6. For
                ' every other position it is the arm rating, from 0 to 5.
                If y = 2 Then
                    If m < 0 Or m > 6 Then
                        Exit Sub
                    End If
                Else
                    If m < 0 Or m > 5 Then
                        Exit Sub
                    End If
                End If
        End Select
        mRat(y, z) = m
    End Sub

    ''' <summary>
    ''' Normalises each position before storing. A position with Def or Err at 0 has both zeroed.
    ''' The catcher also loses passed ball, but a nonzero Def and Err with a passed ball of 0 is
    ''' kept. An outfielder needs all three values nonzero: for example, LF with Def 2, Err 35 and
    ''' Arm 0 is stored as all zeros.
    ''' </summary>
    Public Sub PostRatingChanges()
        Dim x As Integer

        For x = 1 To 9
            If mRat(x, 1) = 0 Or mRat(x, 2) = 0 Then
                mRat(x, 1) = 0
                mRat(x, 2) = 0
            End If

            Select Case x
                Case 2
                    If mRat(x, 1) = 0 Or mRat(x, 2) = 0 Then
                        mRat(x, 1) = 0
                        mRat(x, 2) = 0
                        mRat(x, 3) = 0
                    End If
                Case 7 To 9
                    If mRat(x, 1) = 0 Or mRat(x, 2) = 0 Or mRat(x, 3) = 0 Then
                        mRat(x, 1) = 0
                        mRat(x, 2) = 0
                        mRat(x, 3) = 0
                    End If
            End Select
        Next x

        For x = 1 To 9
            glBattersDB(mBat).Fielding(x).Def = mRat(x, 1)
            glBattersDB(mBat).Fielding(x).FError = mRat(x, 2)
            glBattersDB(mBat).Fielding(x).Arm = mRat(x, 3)
        Next

        glBattersDB(mBat).Bats = mBats
        ' There is no Exit For, so every pitcher row with the same UID and Team gets the hand and
        ' the position 1 (pitcher) Def and Err.
        For x = 1 To glPitchersDB.Count - 1
            If glBattersDB(mBat).UID = glPitchersDB(x).UID Then
                If glBattersDB(mBat).Team = glPitchersDB(x).Team Then
                    glPitchersDB(x).Throws = mThrows
                    glPitchersDB(x).Fielding.Def = glBattersDB(mBat).Fielding(1).Def
                    glPitchersDB(x).Fielding.FError = glBattersDB(mBat).Fielding(1).FError
                End If
            End If
        Next x

        ' Reloads from the lists and redraws, so the screen shows what was actually stored, with
        ' zeroed cells shown blank.
        EditPlayerRatings()
    End Sub


End Module
