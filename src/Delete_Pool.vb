' Lists the player pools found as "*b.re4" files in the user's Pool folder and deletes the chosen
' one through a modal dialog. DeletePool scans the folder, stores each pool name in the 1-based
' mPool array and builds the dialog with a combo box of those names. Pool_DeleteChanged turns the
' combo index into an mPool slot held in mSelPool. Pool_Delete_OK deletes that pool's two files
' and calls DeletePool again while pools remain; Pool_Delete_Cancel just closes the dialog.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Delete_Pool
    Dim msg As w_message = New w_message()
    Private mPool() As String
    Private mNoPools As Integer
    Private mSelPool As Integer
    Public Sub DeletePool()

        ' The count is reset on every call because DeletePool runs again after each deletion.
        mNoPools = 0
        Dim NoFiles As New DirectoryInfo(glUserPath & "Pool")
        Dim gFiles As FileInfo()

        gFiles = NoFiles.GetFiles("*b.re4")

        ' Slot 0 stays empty so that names sit at positions 1 to mNoPools.
        ReDim mPool(0)
        For Each mFileI As System.IO.FileInfo In gFiles        'loop through all files in the folder 
            Dim plname As String
            ' Dropping the last six characters removes the "_b.re4" ending, so "Stars_b.re4"
            ' becomes "Stars".
            plname = Left(mFileI.Name, Len(mFileI.Name) - 6)
            mNoPools += 1
            ReDim Preserve mPool(UBound(mPool) + 1)
            mPool(UBound(mPool)) = plname
        Next

        ' With no pool files the dialog is never shown.
        If mNoPools = 0 Then Exit Sub

        msg = New w_message


        msg.SizeToContent = System.Windows.SizeToContent.Height
        msg.Owner = glSeasonW
        msg.Width = glSeasonW.ActualWidth / 6

        msg.bdr_message.BorderThickness = New Thickness(5)
        msg.bdr_message.BorderBrush = New SolidColorBrush(glColours.Background)
        msg.bdr_message.CornerRadius = New System.Windows.CornerRadius(GetThickness(8))
        msg.bdr_message.Background = Brushes.White
        msg.Background = Brushes.Transparent
        Dim gr As Grid = New Grid
        SetGrid(gr, 5, 1, glSeasonW.ActualHeight / 25, "1")
        msg.bdr_message.Child = gr

        Display_Team.AddGridTB(gr, "Player Pool Deletion", Brushes.Black, 0, 0, "CB", 13, 1, 1)

        Dim CB2 As New ComboBox
        Grid.SetRow(CB2, 1)
        gr.Children.Add(CB2)

        With CB2
            .Items.Clear()
            .FontSize = GetFontSize(10)
            .Text = "Use Existing Players"
            Dim cMenu As ComboBoxItem = New ComboBoxItem
            CB2.SelectedIndex = 0
            ' Items are added in mPool order, so combo index i-1 holds mPool(i).
            For i = 1 To UBound(mPool)
                cMenu = New ComboBoxItem
                cMenu.Content = Trim(mPool(i))
                cMenu.Tag = Format(i, "")
                .FontSize = GetFontSize(10)
                .Items.Add(cMenu)
            Next

            .Margin = New Thickness(GetFontSize(5), 0, GetFontSize(5), 0)
            .IsEnabled = True
            AddHandler .SelectionChanged, AddressOf Pool_DeleteChanged
        End With

        ' Defaults to the first name, which matches combo index 0.
        mSelPool = 1

        gr.Children.Add(AddButton("DELETE", "", PoolDeleteOK, 3, 0, True, , , True, 1, , glSeasonW.ActualWidth / 20))
        gr.Children.Add(AddButton("Cancel", "", PoolDeleteCancel, 4, 0, True,,, , 1, , glSeasonW.ActualWidth / 20))
        msg.ShowDialog()


    End Sub
    Public Sub Pool_Delete_Cancel(sender As Object, e As System.Windows.RoutedEventArgs)
        e.Handled = True
        msg.Close()
        msg = Nothing
    End Sub
    Public Sub Pool_Delete_OK(sender As Object, e As System.Windows.RoutedEventArgs)
        e.Handled = True

        ' A pool is a pair of files sharing one name, and both are removed.
        KillFile(glUserPath & "Pool\" & mPool(mSelPool) & "_b.re4")
        KillFile(glUserPath & "Pool\" & mPool(mSelPool) & "_P.re4")
        mNoPools -= 1

        msg.Close()
        msg = Nothing
        ' Calling DeletePool again rescans the folder, so the new dialog lists only the pools that
        ' are left.
        If mNoPools > 0 Then
            DeletePool()
        Else
            glSeasonW.stkDraftRoster.Children.Clear()
        End If


    End Sub
    Private Sub Pool_DeleteChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Adding 1 maps the zero-based combo index to the 1-based mPool slot, so index 0 gives
        ' mPool(1).
        mSelPool = sender.selectedindex + 1
    End Sub

End Module
