Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Partial Public Class w_Season
    Inherits Window

    ''' <summary>
    ''' Set to stop the quick substitution routines of Engine_Sub_Quick.
    ''' </summary>
    Public NoSub As Boolean

    ''' <summary>
    ''' The start of the program once the splash has shown this window: the globals, the tables,
    ''' the field names and then the main screen.
    ''' </summary>
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        glSeasonW = Me
        glScreenHeight = SystemParameters.PrimaryScreenHeight
        ChangeSize(Me, False)
        mResized = True
        AddHandler KeyDown, AddressOf ActualKeyDown

        InitialLoad()
        InitialiseStadium()
        ShowMainScreenMenu(1)
    End Sub

    ''' <summary>
    ''' CheckClosingSeason returns True when it dealt with the request itself (back to the main
    ''' screen, or nothing to do here); only on the main screen does the window close.
    ''' </summary>
    Private Sub Window_Closing(sender As Object, e As CancelEventArgs)
        e.Cancel = CheckClosingSeason()
    End Sub

    Private Sub Window_Closed(sender As Object, e As EventArgs)
        UnLoadBass()
        Application.Current.Shutdown()
    End Sub

    ''' <summary>
    ''' Stores the window's size and place in the user options once the stored ones have been
    ''' applied at the start.
    ''' </summary>
    Private Sub Window_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        If mResized Then ChangeSize(Me, True)
    End Sub

    ''' <summary>
    ''' The menu number is the number at the end of the tab's name (bdrmenu12 is 12).
    ''' </summary>
    Private Function MenuNo(sender As Object) As Integer
        Dim sName As String = CType(sender, FrameworkElement).Name
        Return Val(sName.Substring(sName.IndexOfAny("0123456789".ToCharArray())))
    End Function

    Private Sub MainMenu_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles bdrmenu1.MouseDown,
            bdrmenu2.MouseDown, bdrmenu3.MouseDown, bdrmenu4.MouseDown, bdrmenu5.MouseDown,
            bdrmenu6.MouseDown, bdrmenu7.MouseDown, bdrmenu8.MouseDown, bdrmenu9.MouseDown,
            bdrmenu10.MouseDown, bdrmenu11.MouseDown, bdrmenu12.MouseDown, bdrmenu13.MouseDown
        e.Handled = True
        ShowMainMenu(MenuNo(sender))
    End Sub

    Private Sub MainScreenMenu_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles bdrmenumain1.MouseDown,
            bdrmenumain2.MouseDown, bdrmenumain3.MouseDown, bdrmenumain4.MouseDown, bdrmenumain5.MouseDown,
            bdrmenumain6.MouseDown, bdrmenumain7.MouseDown, bdrmenumain8.MouseDown
        e.Handled = True
        ShowMainScreenMenu(MenuNo(sender))
    End Sub

    ''' <summary>
    ''' Leaving the usage tab stores the usage first, as DisplayTeam does.
    ''' </summary>
    Private Sub TeamMenu_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles bdrmenuteam1.MouseDown,
            bdrmenuteam2.MouseDown, bdrmenuteam3.MouseDown, bdrmenuteam4.MouseDown, bdrmenuteam5.MouseDown,
            bdrmenuteam6.MouseDown, bdrmenuteam7.MouseDown, bdrmenuteam8.MouseDown, bdrmenuteam9.MouseDown
        e.Handled = True
        If glData.TeamMenu = 7 Then UpdateTeamUsage()
        glData.TeamMenu = MenuNo(sender)
        ShowTeamMenu()
    End Sub

    ''' <summary>
    ''' AddTeamCombo raises NoNo while it rebuilds the list, so only the user's choice changes
    ''' team. Each item's Tag is a team ID; the team is shown again on the tab it is on. The team
    ''' being left gets UpdateTeamData first, as ShowMainMenu gives it.
    ''' </summary>
    Private Sub TeamCombo_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cmbTTeam.SelectionChanged
        If glData.NoNo Or cmbTTeam.SelectedItem Is Nothing Then Exit Sub
        If glData.TeamMenu > 0 Then UpdateTeamData()
        glData.Team = Val(CType(cmbTTeam.SelectedItem, ComboBoxItem).Tag)
        DisplayTeam(glData.TeamMenu)
    End Sub

    ''' <summary>
    ''' The availability cells lead: the names take their vertical offset and the dates their
    ''' horizontal one. The cells lose room to their own bars and the names and dates do not, so
    ''' these get as much room again past their end: all three then reach the end together.
    ''' </summary>
    Private Sub AvCells_ScrollChanged(sender As Object, e As ScrollChangedEventArgs) Handles sv_av_body2.ScrollChanged
        g_av_body1.Margin = New Thickness(0, 0, 0, sv_av_body2.ActualHeight - sv_av_body2.ViewportHeight)
        g_av_header2.Margin = New Thickness(0, 0, sv_av_body2.ActualWidth - sv_av_body2.ViewportWidth, 0)
        sv_av_body1.ScrollToVerticalOffset(sv_av_body2.VerticalOffset)
        sv_av_header2.ScrollToHorizontalOffset(sv_av_body2.HorizontalOffset)
    End Sub

    ''' <summary>
    ''' The names have no bar of their own: the wheel over them scrolls the cells instead, and
    ''' the names follow the cells.
    ''' </summary>
    Private Sub AvNames_PreviewMouseWheel(sender As Object, e As MouseWheelEventArgs) Handles sv_av_body1.PreviewMouseWheel
        e.Handled = True
        sv_av_body2.RaiseEvent(New MouseWheelEventArgs(e.MouseDevice, e.Timestamp, e.Delta) With {.RoutedEvent = UIElement.MouseWheelEvent})
    End Sub

    Private Sub PlayerMenu_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles bdrmenuplayer1.MouseDown,
            bdrmenuplayer2.MouseDown, bdrmenuplayer3.MouseDown, bdrmenuplayer4.MouseDown,
            bdrmenuplayer5.MouseDown, bdrmenuplayer6.MouseDown, bdrmenuplayer7.MouseDown,
            bdrmenuplayer8.MouseDown, bdrmenuplayer9.MouseDown
        e.Handled = True
        ShowPlayerScreenMenu(MenuNo(sender))
    End Sub

    ''' <summary>
    ''' Both option menus (main and stadium). ShowOptionsScreen paints the tabs that cannot be
    ''' chosen light grey; those do nothing.
    ''' </summary>
    Private Sub OptionsMenu_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles bdrmenuoptions1.MouseDown,
            bdrmenuoptions2.MouseDown, bdrmenuoptions3.MouseDown, bdrmenuoptions4.MouseDown,
            bdrmenuoptions5.MouseDown, bdrmenuoptions6.MouseDown, bdrmenuoptions7.MouseDown,
            bdrmenuoptions8.MouseDown, bdrstadiummenuoptions1.MouseDown, bdrstadiummenuoptions2.MouseDown,
            bdrstadiummenuoptions3.MouseDown, bdrstadiummenuoptions4.MouseDown, bdrstadiummenuoptions5.MouseDown,
            bdrstadiummenuoptions6.MouseDown, bdrstadiummenuoptions7.MouseDown
        e.Handled = True
        If CType(CType(sender, Border).Background, SolidColorBrush).Color = Colors.LightGray Then Exit Sub
        ShowOptionsScreen(MenuNo(sender))
    End Sub

    Private Sub StadiumMenu_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles bdrmenustadium1.MouseDown,
            bdrmenustadium2.MouseDown, bdrmenustadium3.MouseDown, bdrmenustadium4.MouseDown
        e.Handled = True
        ShowStadiumScreenMenu(MenuNo(sender))
    End Sub

    Private Sub WebMenu_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles bdrmenuweb1.MouseDown,
            bdrmenuweb2.MouseDown
        e.Handled = True
        ShowRRScreen(MenuNo(sender))
    End Sub

End Class
