' Lists the single teams saved as ".rst" files in the user's Teams folder and deletes the chosen
' one through a modal dialog. DeleteST scans the folder, stores each team name in the 1-based mST
' array and builds the dialog with a combo box of those names. This module's own
' Pool_DeleteChanged stores the chosen slot in mSelST. ST_Delete_OK deletes that file and calls
' DeleteST again while teams remain; ST_Delete_Cancel only closes the dialog.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Delete_Single_Team
    Dim msg As w_message = New w_message()
    Private mST() As String
    Private mNoST As Integer
    Private mSelST As Integer
    Public Sub DeleteST()

        ' The count is reset on every call because DeleteST runs again after each deletion.
        mNoST = 0
        Dim NoFiles As New DirectoryInfo(glUserPath & "Teams")
        Dim gFiles As FileInfo()

        gFiles = NoFiles.GetFiles("*.rst")

        ' Slot 0 stays empty so that team names sit at positions 1 to mNoST.
        ReDim mST(0)
        For Each mFileI As System.IO.FileInfo In gFiles        'loop through all files in the folder 
            Dim plname As String
            ' Dropping the last four characters removes ".rst", so "Hawks.rst" becomes "Hawks".
            plname = Left(mFileI.Name, Len(mFileI.Name) - 4)
            mNoST += 1
            ReDim Preserve mST(UBound(mST) + 1)
            mST(UBound(mST)) = plname
        Next

        ' With no team files the dialog is never shown.
        If mNoST = 0 Then Exit Sub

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

        Display_Team.AddGridTB(gr, "Single Team Deletion", Brushes.Black, 0, 0, "CB", 13, 1, 1)

        Dim CB2 As New ComboBox
        Grid.SetRow(CB2, 1)
        gr.Children.Add(CB2)

        With CB2
            .Items.Clear()
            .FontSize = GetFontSize(10)
            .Text = "Use Existing Players"
            Dim cMenu As ComboBoxItem = New ComboBoxItem
            CB2.SelectedIndex = 0
            ' Items are added in mST order, so combo index i-1 holds mST(i).
            For i = 1 To UBound(mST)
                cMenu = New ComboBoxItem
                cMenu.Content = Trim(mST(i))
                cMenu.Tag = Format(i, "")
                .FontSize = GetFontSize(10)
                .Items.Add(cMenu)
            Next

            .Margin = New Thickness(GetFontSize(5), 0, GetFontSize(5), 0)
            .IsEnabled = True
            AddHandler .SelectionChanged, AddressOf Pool_DeleteChanged
        End With

        ' Defaults to the first team, which matches combo index 0.
        mSelST = 1

        gr.Children.Add(AddButton("DELETE", "", STDeleteOK, 3, 0, True, , , True, 1, , glSeasonW.ActualWidth / 20))
        gr.Children.Add(AddButton("Cancel", "", STDeleteCancel, 4, 0, True,,, , 1, , glSeasonW.ActualWidth / 20))
        msg.ShowDialog()


    End Sub
    Public Sub ST_Delete_Cancel(sender As Object, e As System.Windows.RoutedEventArgs)
        e.Handled = True
        msg.Close()
        msg = Nothing
    End Sub
    Public Sub ST_Delete_OK(sender As Object, e As System.Windows.RoutedEventArgs)
        e.Handled = True

        KillFile(glUserPath & "Teams\" & mST(mSelST) & ".rst")
        mNoST -= 1

        msg.Close()
        msg = Nothing
        ' Calling DeleteST again rescans the folder, so the new dialog lists only the teams that
        ' are left.
        If mNoST > 0 Then
            DeleteST()
        Else
            glSeasonW.stkDraftRoster.Children.Clear()
        End If


    End Sub
    Private Sub Pool_DeleteChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Adding 1 maps the zero-based combo index to the 1-based mST slot; this module's private
        ' handler writes mSelST, not the pool module's mSelPool.
        mSelST = sender.selectedindex + 1
    End Sub

End Module
