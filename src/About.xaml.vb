' Handles the About window's events: the close button closes the window, a left-button press drags
' it, and a hyperlink navigation handler starts a process for the link's address.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Navigation
Class About

    Private Sub Window_About_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Window_About.Loaded

    End Sub

    Private Sub Button_Close_Click(sender As Object, e As RoutedEventArgs) Handles Button_Close.Click
        Window_About.Close()
    End Sub
    Private Sub Window_About_MouseLeftButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles Me.MouseLeftButtonDown
        ' DragMove only works while the left button is held, which this handler guarantees.
        Me.DragMove()
    End Sub
    Private Sub Hyperlink_RequestNavigate(ByVal sender As Object, ByVal e As RequestNavigateEventArgs)
        Process.Start(New ProcessStartInfo(e.Uri.AbsoluteUri))
        ' Marking the event handled stops further handling of the navigation request.
        e.Handled = True
    End Sub
End Class
