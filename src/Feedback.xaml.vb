Imports System.Security.Cryptography
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Navigation

''' <summary>
''' Shows a feedback window whose texts come from a translation dictionary picked by the saved
''' language setting and merged on load, before each label and tooltip is looked up. Send checks
''' that a subject and a body are given, turns the chosen subject's position into a fixed English
''' subject, and builds a mailto URI that the shell opens in the default mail client. The window can
''' be dragged by its background, links open in their default handler, and Cancel closes it.
''' </summary>
Class Feedback
    Private Sub Window_Feedback_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Window_Feedback.Loaded
        ' Merge the translation first, because FindResource throws when a key is found nowhere.
        SetLanguageDictionary()

        ' FindResource looks in this window's resources, including the dictionary just merged,
        ' before the application's resources, so the translated strings replace whatever the
        ' markup set.
        TextBlock_FeedbackMessage.Text = Me.FindResource("FeedbackMessage").ToString()
        ComboBoxItem_Feedbacks.Content = Me.FindResource("Feedbacks").ToString()
        ComboBoxItem_BugReports.Content = Me.FindResource("BugReports").ToString()
        ComboBoxItem_Suggestions.Content = Me.FindResource("Suggestions").ToString()
        ComboBoxItem_Other.Content = Me.FindResource("Other").ToString()
        Button_Send.ToolTip = Me.FindResource("FeedbackSend").ToString()
        Button_Cancel.ToolTip = Me.FindResource("FeedbackCancel").ToString()
    End Sub


    Private Sub Button_Send_Click(sender As Object, e As RoutedEventArgs) Handles Button_Send.Click
        If ComboBox_Feedback_Subject.SelectedItem Is Nothing Or TextBox_Feedback_Body.Text = String.Empty Then
            MessageBox.Show("Please, fill all forms!")
            Return
        End If
        Dim sb As New StringBuilder
        sb.Append("mailto:feedback@developer.example")
        ' The subject is matched by position and stays in English whatever the interface language.
        ' For example, index 1 gives "Bug Reports", so the combo items must stay in the order
        ' Feedbacks, Bug Reports, Suggestions, Other.
        Dim index As Integer = ComboBox_Feedback_Subject.SelectedIndex
        Dim subject As String
        Select Case index
            Case 0
                subject = "Feedbacks"
            Case 1
                subject = "Bug Reports"
            Case 2
                subject = "Suggestions"
            Case 3
                subject = "Other"
        End Select
        ' The subject is prefixed with the program name. With index 2 and the body "a b", the URI
        ' ends in ": Suggestions&body=a%20b".
        sb.Append("?subject=MetroViewer: " + subject)
        ' The body is percent-encoded so its text can't add mailto fields; "a&b" becomes "a%26b".
        sb.Append("&body=" + Uri.EscapeDataString(TextBox_Feedback_Body.Text))
        Dim clientEmail As New Process
        clientEmail.StartInfo.FileName = sb.ToString()
        ' Shell execute hands the mailto URI to the default e-mail client instead of running it as
        ' a file.
        clientEmail.StartInfo.UseShellExecute = True
        clientEmail.StartInfo.RedirectStandardOutput = False
        clientEmail.Start()
        ' Dispose frees only this Process object; the mail client keeps running.
        clientEmail.Dispose()
        MessageBox.Show("Thank you! Now your default e-mail client will be opened...")
        ' Resetting the form makes a repeated click show the warning instead of sending again.
        ComboBox_Feedback_Subject.SelectedIndex = -1
        TextBox_Feedback_Body.Text = ""
    End Sub

    Private Sub Button_Cancel_Click(sender As Object, e As RoutedEventArgs) Handles Button_Cancel.Click
        ' Window_Feedback is the named root window, so closing it ends this dialog.
        Window_Feedback.Close()
    End Sub
    ''' <summary>
    ''' DragMove needs the left button held down, which this event guarantees, so the window can be
    ''' moved by its background.
    ''' </summary>
    Private Sub Window_Feedback_MouseLeftButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles Me.MouseLeftButtonDown
        Me.DragMove()
    End Sub
    Private Sub Hyperlink_RequestNavigate(ByVal sender As Object, ByVal e As RequestNavigateEventArgs)
        ' The link's absolute URI goes through the shell to the system's default handler. Setting
        ' Handled stops the hyperlink from also navigating on its own.
        Process.Start(New ProcessStartInfo(e.Uri.AbsoluteUri))
        e.Handled = True
    End Sub
    Private Sub SetLanguageDictionary()
        Dim dict As New ResourceDictionary()
        ' Settings 0 to 7 map to the languages in the order listed. For example, 2 loads
        ' Finnish.xaml, resolved relative to the application's resources.
        Select Case My.Settings.Language
            Case 0
                dict.Source = New Uri("Translations/Czech.xaml", UriKind.Relative)
            Case 1
                dict.Source = New Uri("Translations/English.xaml", UriKind.Relative)
            Case 2
                dict.Source = New Uri("Translations/Finnish.xaml", UriKind.Relative)
            Case 3
                dict.Source = New Uri("Translations/French.xaml", UriKind.Relative)
            Case 4
                dict.Source = New Uri("Translations/Indonesian.xaml", UriKind.Relative)
            Case 5
                dict.Source = New Uri("Translations/Italian.xaml", UriKind.Relative)
            Case 6
                dict.Source = New Uri("Translations/Polish.xaml", UriKind.Relative)
            Case 7
                dict.Source = New Uri("Translations/Romanian.xaml", UriKind.Relative)
        End Select
        ' The dictionary is merged into this window only, so the translation applies to the window
        ' and its children. A value outside 0 to 7 adds a dictionary that has no source and no
        ' keys.
        Me.Window_Feedback.Resources.MergedDictionaries.Add(dict)
    End Sub
End Class
