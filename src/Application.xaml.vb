Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Partial Public Class Application
    Inherits System.Windows.Application

    ''' <summary>
    ''' Called when [startup].
    ''' </summary>
    ''' <param name="e">The <see cref="StartupEventArgs" /> instance containing the event data.</param>
    Protected Overrides Sub OnStartup(ByVal e As StartupEventArgs)
        ' Class handlers apply to every TextBox in the app. The first click on an unfocused box
        ' only focuses it, so the SelectAll done on focus is not undone by placing the caret.
        EventManager.RegisterClassHandler(GetType(TextBox), UIElement.PreviewMouseLeftButtonDownEvent, New MouseButtonEventHandler(AddressOf SelectivelyIgnoreMouseButton))
        EventManager.RegisterClassHandler(GetType(TextBox), UIElement.GotKeyboardFocusEvent, New RoutedEventHandler(AddressOf SelectAllText))
        EventManager.RegisterClassHandler(GetType(TextBox), Control.MouseDoubleClickEvent, New RoutedEventHandler(AddressOf SelectAllText))
        MyBase.OnStartup(e)
    End Sub

    ''' <summary>
    ''' Appdispatchers the unhandled exception.
    ''' </summary>
    ''' <param name="sender">The <see cref="Object" /> instance containing the event data.</param>
    ''' <param name="e">The <see cref="System.Windows.Threading.DispatcherUnhandledExceptionEventArgs" /> instance containing the event data.</param>
    Private Sub AppDispatcherUnhandledException(ByVal sender As Object, ByVal e As System.Windows.Threading.DispatcherUnhandledExceptionEventArgs)
        ' e.Handled is never set, so once the box is closed WPF's default handling ends the
        ' process, as the message says.
        MsgBox("The following Error has occured and the program will now close:" & vbCr & e.Exception.Message, , "PC Replay Baseball V4")
    End Sub

    ''' <summary>
    ''' Handles the HeaderClicked event of the dg_Draft control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="RoutedEventArgs"/> instance containing the event data.</param>
    Public Sub dg_Draft_HeaderClicked(sender As Object, e As RoutedEventArgs)
        Dim headerClicked = DirectCast(sender, Primitives.DataGridColumnHeader)
        ' DisplayIndex is the header's current on-screen position, so if columns are reordered the
        ' ColSort entry follows the position, not the column. Sort is set before SortDraft runs.
        glRep.Sort = glData.ColSort(headerClicked.DisplayIndex)

        SortDraft()
    End Sub

    ''' <summary>
    ''' Handles the HeaderClicked event of the dg_Trade control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="RoutedEventArgs"/> instance containing the event data.</param>
    Public Sub dg_Trade_HeaderClicked(sender As Object, e As RoutedEventArgs)
        Dim headerClicked = DirectCast(sender, Primitives.DataGridColumnHeader)

        TradeSort(glData.ColSort(headerClicked.DisplayIndex))


    End Sub


    ''' <summary>
    ''' Selectivelies the ignore mouse button.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="RoutedEventArgs"/> instance containing the event data.</param>
    Private Sub SelectivelyIgnoreMouseButton(sender As Object, e As RoutedEventArgs)
        ' Find the TextBox
        Dim parent As DependencyObject = TryCast(e.OriginalSource, UIElement)
        ' The click usually lands on a part inside the TextBox template, so this walks up to the
        ' TextBox. Anything that is not a UIElement skips the walk, and the click passes through
        ' unchanged.
        While parent IsNot Nothing AndAlso Not TypeOf parent Is TextBox
            parent = VisualTreeHelper.GetParent(parent)
        End While

        If parent IsNot Nothing Then
            Dim textBox = DirectCast(parent, TextBox)
            ' An already focused box keeps normal clicking, so the caret can be placed.
            If Not textBox.IsKeyboardFocusWithin Then
                ' If the text box is not yet focused, give it the focus and
                ' stop further processing of this click event.
                textBox.Focus()
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selects all text.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="RoutedEventArgs"/> instance containing the event data.</param>
    Private Sub SelectAllText(sender As Object, e As RoutedEventArgs)
        ' Acts only when the event originated on the TextBox itself.
        Dim textBox = TryCast(e.OriginalSource, TextBox)
        If textBox IsNot Nothing Then textBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Gets information about the application's assembly.
    ''' </summary>
    Friend ReadOnly Property Info As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        <DebuggerHidden()>
        Get
            Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property


End Class
