' Holds the code behind the settings window. On load it copies the stored language index and the
' startup update-check flag into the controls, and Apply writes them back and saves them. Changing
' the language selection refreshes the translator credit line. The update button reads a version
' feed, compares it with the entry assembly's version and offers to open the download page.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Resources
Imports System.Windows.Markup
Imports System.Windows.Controls.Primitives
Imports System.Xml
Imports System.IO
Imports System.Windows.Navigation

Public Class Settings



    ''' <summary>
    ''' Setting SelectedIndex can itself raise SelectionChanged, so the credits may be refreshed
    ''' twice during load.
    ''' </summary>
    Private Sub Window_Settings_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Window_Settings.Loaded
        Hyperlink_Translation.NavigateUri = New System.Uri("http://www.harborlight.example/forum/viewtopic.php?f=6&t=9")
        ' The stored setting is the raw combo index, so the order of the combo items must match
        ' both the saved values and the cases in SetLanguageCredits.
        ComboBox_Languages.SelectedIndex = My.Settings.Language
        SetLanguageCredits()
        CheckBox_UpdateCheck.IsChecked = My.Settings.UpdateCheckStartup
    End Sub

    Private Sub Button_Apply_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Button_Apply.Click
        ' Nothing is persisted until Save, so Cancel or closing the window leaves the stored
        ' settings untouched.
        My.Settings.Language = ComboBox_Languages.SelectedIndex
        My.Settings.UpdateCheckStartup = CBool(CheckBox_UpdateCheck.IsChecked)
        My.Settings.Save()
        Window_Settings.Close()
    End Sub

    Private Sub Button_Cancel_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Button_Cancel.Click
        Window_Settings.Close()
    End Sub

    Private Sub ComboBox_Languages_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles ComboBox_Languages.SelectionChanged
        SetLanguageCredits()
    End Sub

    ''' <summary>
    ''' Because DragMove runs on any left press the window itself receives, the window can be moved
    ''' by dragging its body.
    ''' </summary>
    Private Sub Window_Settings_MouseLeftButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles MyBase.MouseLeftButtonDown
        Me.DragMove()
    End Sub

    ''' <summary>
    ''' Opens the link's absolute URI in an external process and marks the event handled, so WPF
    ''' does not also try to navigate.
    ''' </summary>
    Private Sub Hyperlink_RequestNavigate(ByVal sender As System.Object, ByVal e As System.Windows.Navigation.RequestNavigateEventArgs)
        System.Diagnostics.Process.Start(New ProcessStartInfo(e.Uri.AbsoluteUri))
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Picks the translator name and link for the selected language index. Index 1 hides the credit
    ''' line through Opacity 0, which keeps its layout space and leaves the previous link in place.
    ''' Any index outside 0 to 7, such as -1 when nothing is selected, matches no case and leaves
    ''' the credits unchanged.
    ''' </summary>
    Private Sub SetLanguageCredits()
        Dim File As ResourceDictionary = New ResourceDictionary()
        Select Case Me.ComboBox_Languages.SelectedIndex
            Case 0
                Me.Run_TranslatorsName.Text = "Moonpetal"
                Me.Hyperlink_Credits.NavigateUri = New Uri("http://moonpetal.example/")
                Me.TextBlock_Credits.Opacity = 1

            Case 1
                Me.Run_TranslatorsName.Text = ""
                Me.TextBlock_Credits.Opacity = 0

            Case 2
                Me.Run_TranslatorsName.Text = "Copperleaf"
                Me.Hyperlink_Credits.NavigateUri = New Uri("http://copperleaf.example/")
                Me.TextBlock_Credits.Opacity = 1

            Case 3
                Me.Run_TranslatorsName.Text = "Meadowlark"
                Me.Hyperlink_Credits.NavigateUri = New Uri("http://meadowlark.example/")
                Me.TextBlock_Credits.Opacity = 1

            Case 4
                Me.Run_TranslatorsName.Text = "Stonebridge"
                Me.Hyperlink_Credits.NavigateUri = New Uri("http://stonebridge.example/")
                Me.TextBlock_Credits.Opacity = 1

            Case 5
                Me.Run_TranslatorsName.Text = "Harborlight"
                Me.Hyperlink_Credits.NavigateUri = New Uri("http://www.harborlight.example/")
                Me.TextBlock_Credits.Opacity = 1

            Case 6
                Me.Run_TranslatorsName.Text = "Tidewater"
                Me.Hyperlink_Credits.NavigateUri = New Uri("http://tidewater.example/")
                Me.TextBlock_Credits.Opacity = 1

            Case 7
                Me.Run_TranslatorsName.Text = "Quillfeather"
                Me.Hyperlink_Credits.NavigateUri = New Uri("http://quillfeather.example/")
                Me.TextBlock_Credits.Opacity = 1
        End Select
        Me.Resources.MergedDictionaries.Add(File)
    End Sub

    Private Sub Button_UpdateCheck_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Button_UpdateCheck.Click
        Call UpdateCheck()
    End Sub

    Private Sub UpdateCheck()
        ' The installed version is the one recorded on the entry assembly.
        Dim assembly As Reflection.Assembly = Reflection.Assembly.GetEntryAssembly()
        Dim assemblyName As Reflection.AssemblyName = assembly.GetName

        Dim CurrentVersion As Version = assemblyName.Version
        Dim LatestVersion As String = ""

        Dim UpdateUrl As String = "https://www.harborlight.example/metroviewer/latest.xml"
        Dim fields As XmlNode
        Dim fieldlist As XmlNodeList
        Dim xmlDoc As XmlDocument = New XmlDocument

        Dim versions As String
        Dim mess, cap As String

        Dim btn As MessageBoxButton
        Dim icn As MessageBoxImage
        Dim readerSettings As XmlReaderSettings = New XmlReaderSettings
        ' With DTD processing prohibited, a feed that contains a DTD fails to load and ends in the
        ' error message below.
        readerSettings.DtdProcessing = DtdProcessing.Prohibit
        ' The feed is fetched synchronously on the UI thread. A network or parse error ends the
        ' check with a message.
        Try
            Using reader As XmlReader = XmlReader.Create(UpdateUrl, readerSettings)
                xmlDoc.Load(reader)
            End Using
        Catch ex As Exception
            MessageBox.Show("Could not check for updates!")
            Exit Sub
        End Try
        ' Only the first child's text of the last matching latest element is kept. If none match,
        ' LatestVersion stays an empty string.
        fieldlist = xmlDoc.SelectNodes("/version/latest")

        For Each fields In fieldlist
            LatestVersion = fields.ChildNodes.Item(0).InnerText
        Next

        versions = "v" + CurrentVersion.ToString
        Dim Latest As Version = Nothing
        If versions = LatestVersion OrElse (Version.TryParse(LatestVersion.TrimStart("v"c), Latest) AndAlso CurrentVersion > Latest) Then
            MessageBox.Show("You have the latest Version of MetroViewer (v" + CurrentVersion.ToString + ") installed!")
        Else
            mess = "Do you want to Download MetroViewer " + LatestVersion.ToString + "?"
            cap = "New Version of MetroViewer is Available!"
            btn = MessageBoxButton.YesNo
            icn = MessageBoxImage.Question

            ' Yes opens the download page in an external process; No closes the dialog without
            ' further action.
            Select Case MessageBox.Show(mess, cap, btn, icn)
                Case MessageBoxResult.Yes
                    System.Diagnostics.Process.Start(New ProcessStartInfo("https://www.deviantart.com/download/174270419/"))
                    MessageBox.Show("Your Download will start soon! Thanks for using MetroViewer!")
                Case MessageBoxResult.No
            End Select
        End If
    End Sub
End Class
