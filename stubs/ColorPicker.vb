' Stand-in for ColorPickerControls' ColorPickerStandardDialog (a WPF colour dialog that no registry
' here serves). A small window in which the user picks a colour with red, green and blue sliders.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Namespace ColorPickerControls.Dialogs
    Public Class ColorPickerStandardDialog
        Inherits Window

        Private ReadOnly Sliders(2) As Slider
        Private ReadOnly Preview As New Border With {.Height = 40, .Margin = New Thickness(4)}

        Public Property SelectedColor As Color

        Public Property InitialColor As Color
            Get
                Return mInitial
            End Get
            Set(value As Color)
                mInitial = value
                Sliders(0).Value = value.R
                Sliders(1).Value = value.G
                Sliders(2).Value = value.B
            End Set
        End Property
        Private mInitial As Color = Colors.White

        Public Sub New()
            Title = "Colour"
            SizeToContent = SizeToContent.WidthAndHeight
            ResizeMode = ResizeMode.NoResize
            Dim stk As New StackPanel With {.Width = 260, .Margin = New Thickness(8)}
            Dim names() As String = {"Red", "Green", "Blue"}
            For i As Integer = 0 To 2
                stk.Children.Add(New TextBlock With {.Text = names(i)})
                Sliders(i) = New Slider With {.Minimum = 0, .Maximum = 255, .IsSnapToTickEnabled = True, .TickFrequency = 1}
                AddHandler Sliders(i).ValueChanged, Sub(s, e) ShowColour()
                stk.Children.Add(Sliders(i))
            Next
            stk.Children.Add(Preview)
            Dim buttons As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right}
            Dim ok As New Button With {.Content = "OK", .Width = 70, .Margin = New Thickness(4), .IsDefault = True}
            Dim cancel As New Button With {.Content = "Cancel", .Width = 70, .Margin = New Thickness(4), .IsCancel = True}
            AddHandler ok.Click, Sub(s, e) DialogResult = True
            buttons.Children.Add(ok)
            buttons.Children.Add(cancel)
            stk.Children.Add(buttons)
            Content = stk
            ShowColour()
        End Sub

        Private Sub ShowColour()
            If Sliders(2) Is Nothing Then Return
            SelectedColor = Color.FromRgb(CByte(Sliders(0).Value), CByte(Sliders(1).Value), CByte(Sliders(2).Value))
            Preview.Background = New SolidColorBrush(SelectedColor)
        End Sub
    End Class
End Namespace
