' Runs the main window of an image viewer: one image at a time is loaded from a startup path, the
' open dialog or a file drop, and the other images of its folder are stepped through with Back,
' Next or the arrow keys. Each of those routes fills the shared fields FilePath, FileDimensions,
' FileSize and FileExtension, which the info panel's hover handlers show and copy. The startup,
' dialog and drop routes also set FolderPath, which Back and Next need before they list anything.
' On load the search patterns are filled and the translation dictionary merged before any text is
' looked up by resource key. The remaining handlers fade tooltips and the tool panel, pin the
' panel, transform the image, open other windows and may offer a newer version from an XML feed.
Imports Microsoft.Win32
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Media.Imaging
Imports System.Reflection
Imports System.Xml


Public Class MainWindow

    Public FileToOpen As String
    ''' <summary>
    ''' Full path of the shown image; Back and Next look it up in the folder listing to find their
    ''' place, and the Path hover writes it to the description block.
    ''' </summary>
    Public FilePath As String
    Public FileDimensions As String
    Public FileSize As String
    Public FileExtension As String
    ''' <summary>
    ''' Starts True and flips on each Pin click. While False the image spans two grid rows and the
    ''' tool panel and glow fade with the mouse; switching back to True sets one row and stops that
    ''' fading.
    ''' </summary>
    Public PinStatus As Boolean = True
    ''' <summary>
    ''' The shown file's position in the list that Back and Next build on each press. A file that
    ''' is not listed gives -1, so Next shows entry 0 and Back wraps to the last entry.
    ''' </summary>
    Private ImageIndex As Integer = -1
    ''' <summary>
    ''' Folder of the image opened at startup, from the dialog or by drop; the literal text "null"
    ''' means none yet, and Back and Next test for it first. Back and Next never change it, so
    ''' stepping stays in one folder.
    ''' </summary>
    Private FolderPath As String = "null"
    ''' <summary>
    ''' Search patterns filled by Fill_FilesEXT_Array; Back and Next read indexes 0 to 8 in order,
    ''' and that order sets the order of the listing they step through.
    ''' </summary>
    Private FilesEXT(9) As String

#Region "Window Events"

    ''' <summary>
    ''' Runs once the window has loaded. The update check comes first, and its modal prompt can
    ''' appear before the startup image is shown. The pattern array and the translation dictionary
    ''' are set up next, and the dictionary must be merged before the FindResource calls below,
    ''' because FindResource throws when a key is missing.
    ''' </summary>
    Private Sub Window_Main_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If My.Settings.UpdateCheckStartup = True Then UpdateCheck()

        ' The startup path arrives through the application's Properties bag; without it the window
        ' opens empty, and Back and Next do nothing until an image is opened.
        If (Application.Current.Properties("StartupFileName") IsNot Nothing) Then
            Dim arg As String
            Dim W As Integer
            Dim H As Integer
            Dim Info As System.IO.FileInfo
            arg = Application.Current.Properties("StartupFileName").ToString
            ' The path must be absolute, since a Uri built with UriKind.Absolute throws on a
            ' relative one. The size is read in pixels from the decoded source, so a 1920 by 1080
            ' image gives "1920x1080".
            Me.Image_Main.Source = New BitmapImage(New Uri(arg, UriKind.Absolute))
            W = CType(Image_Main.Source, BitmapSource).PixelWidth
            H = CType(Image_Main.Source, BitmapSource).PixelHeight
            Info = New System.IO.FileInfo(arg)
            FilePath = arg
            FileDimensions = W.ToString & "x" & H.ToString
            FileSize = Get_FileSize(Info.Length)
            FileExtension = Info.Extension
            TextBlock_FileName.Text = Path.GetFileName(arg)
            ' Setting FolderPath here is what lets Back and Next work right after startup.
            FolderPath = Path.GetDirectoryName(arg)
        End If
        ' Allowing drops lets PreviewDragOver and PreviewDrop below receive files dragged onto the
        ' window.
        Me.AllowDrop = True

        Fill_FilesEXT_Array()
        SetLanguageDictionary()

        'Default Tooltip texts
        TextBlock_Path.Text = Me.FindResource("Path").ToString
        TextBlock_Dimensions.Text = Me.FindResource("Dimensions").ToString
        TextBlock_Size.Text = Me.FindResource("Size").ToString
        TextBlock_Extension.Text = Me.FindResource("Extension").ToString
    End Sub

#End Region

#Region "TitleBar Events"

    ''' <summary>
    ''' Toggles between normal and maximized without touching the size caps that the maximize button
    ''' sets; a minimized window has no matching case and is left as it is.
    ''' </summary>
    Private Sub WindowButton_Fullscreen_Click(sender As Object, e As RoutedEventArgs) Handles WindowButton_FullScreen.Click
        Select Case Window_Main.WindowState
            Case WindowState.Normal
                Window_Main.WindowState = WindowState.Maximized
            Case WindowState.Maximized
                Window_Main.WindowState = WindowState.Normal
        End Select
    End Sub

    Private Sub WindowButton_Minimize_Click(sender As Object, e As RoutedEventArgs) Handles WindowButton_Minimize.Click
        Window_Main.WindowState = WindowState.Minimized
    End Sub

    ''' <summary>
    ''' Maximizing finds the monitor under the cursor through Windows Forms. On the primary screen
    ''' the window's maximum size is capped at the maximized primary screen size; on any other
    ''' screen the caps are lifted. Restoring lifts the caps again, so later resizing is not held to
    ''' them.
    ''' </summary>
    Private Sub WindowButton_Maximize_Click(sender As Object, e As RoutedEventArgs) Handles WindowButton_Maximize.Click
        Select Case Window_Main.WindowState
            Case WindowState.Normal
                Dim Point As System.Drawing.Point = System.Windows.Forms.Cursor.Position
                Dim Monitor As System.Windows.Forms.Screen = System.Windows.Forms.Screen.FromPoint(Point)
                If Monitor.Primary = True Then
                    Me.MaxHeight = SystemParameters.MaximizedPrimaryScreenHeight
                    Me.MaxWidth = SystemParameters.MaximizedPrimaryScreenWidth
                Else
                    Me.MaxHeight = Double.PositiveInfinity
                    Me.MaxWidth = Double.PositiveInfinity
                End If
                WindowState = WindowState.Maximized
            Case WindowState.Maximized
                Me.MaxHeight = Double.PositiveInfinity
                Me.MaxWidth = Double.PositiveInfinity
                WindowState = WindowState.Normal
        End Select
    End Sub

    Private Sub WindowButton_Exit_Click(sender As Object, e As RoutedEventArgs) Handles WindowButton_Exit.Click
        System.Windows.Application.Current.Shutdown()
    End Sub

#End Region

#Region "Info Panel Events"

    ''' <summary>
    ''' The header shows a fixed hint, while each field's own hover writes that field's value into
    ''' the separate description block.
    ''' </summary>
    Private Sub StackPanel_InfoHeader_MouseEnter(sender As Object, e As MouseEventArgs) Handles StackPanel_InfoHeader.MouseEnter
        TextBlock_Tooltip.Text = Me.FindResource("CopyToClipboard").ToString
        TextBlock_Tooltip.BeginAnimation(TextBlock.OpacityProperty, Get_FadeInAnimation())
    End Sub
    Private Sub StackPanel_InfoHeader_MouseLeave(sender As Object, e As MouseEventArgs) Handles StackPanel_InfoHeader.MouseLeave
        Hide_Tooltip()
    End Sub

    ''' <summary>
    ''' Hovering a field writes its current value into the shared description block and fades it in
    ''' over one second; leaving fades the block out but keeps its text.
    ''' </summary>
    Private Sub TextBlock_Path_MouseEnter(sender As Object, e As MouseEventArgs) Handles TextBlock_Path.MouseEnter
        TextBlock_Path.Foreground = Brushes.Black
        TextBlock_Path.Cursor = Cursors.Hand
        TextBlock_Description.Text = FilePath
        TextBlock_Description.BeginAnimation(TextBlock.OpacityProperty, Get_FadeInAnimation())
    End Sub
    Private Sub TextBlock_Path_MouseLeave(sender As Object, e As MouseEventArgs) Handles TextBlock_Path.MouseLeave
        TextBlock_Path.Foreground = Brushes.LightSteelBlue
        TextBlock_Path.Cursor = Cursors.Arrow
        TextBlock_Description.BeginAnimation(TextBlock.OpacityProperty, Get_FadeOutAnimation())
    End Sub
    ''' <summary>
    ''' Copies whatever the description block holds, which is the value the last hover wrote there,
    ''' so a click copies the field being hovered.
    ''' </summary>
    Private Sub TextBlock_Path_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles TextBlock_Path.MouseLeftButtonDown
        TextBlock_Path.Cursor = Cursors.Hand
        Clipboard.SetText(TextBlock_Description.Text)
    End Sub

    Private Sub TextBlock_Dimension_MouseEnter(sender As Object, e As MouseEventArgs) Handles TextBlock_Dimensions.MouseEnter
        TextBlock_Dimensions.Foreground = Brushes.Black
        TextBlock_Dimensions.Cursor = Cursors.Hand
        TextBlock_Description.Text = FileDimensions
        TextBlock_Description.BeginAnimation(TextBlock.OpacityProperty, Get_FadeInAnimation())
    End Sub
    Private Sub TextBlock_Dimension_MouseLeave(sender As Object, e As MouseEventArgs) Handles TextBlock_Dimensions.MouseLeave
        TextBlock_Dimensions.Foreground = Brushes.LightSteelBlue
        TextBlock_Dimensions.Cursor = Cursors.Arrow
        TextBlock_Description.BeginAnimation(TextBlock.OpacityProperty, Get_FadeOutAnimation())
    End Sub
    ''' <summary>
    ''' Same copy rule as the path field: the text comes from the description block, not from
    ''' FileDimensions directly.
    ''' </summary>
    Private Sub TextBlock_Dimension_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles TextBlock_Dimensions.MouseLeftButtonDown
        Clipboard.SetText(TextBlock_Description.Text)
    End Sub

    Private Sub TextBlock_Size_MouseEnter(sender As Object, e As MouseEventArgs) Handles TextBlock_Size.MouseEnter
        TextBlock_Size.Foreground = Brushes.Black
        TextBlock_Size.Cursor = Cursors.Hand
        TextBlock_Description.Text = FileSize
        TextBlock_Description.BeginAnimation(TextBlock.OpacityProperty, Get_FadeInAnimation())
    End Sub
    Private Sub TextBlock_Size_MouseLeave(sender As Object, e As MouseEventArgs) Handles TextBlock_Size.MouseLeave
        TextBlock_Size.Foreground = Brushes.LightSteelBlue
        TextBlock_Size.Cursor = Cursors.Arrow
        TextBlock_Description.BeginAnimation(TextBlock.OpacityProperty, Get_FadeOutAnimation())
    End Sub
    Private Sub TextBlock_Size_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles TextBlock_Size.MouseLeftButtonDown
        TextBlock_Size.Cursor = Cursors.Hand
        Clipboard.SetText(TextBlock_Description.Text)
    End Sub

    Private Sub TextBlock_Extension_MouseEnter(sender As Object, e As MouseEventArgs) Handles TextBlock_Extension.MouseEnter
        TextBlock_Extension.Foreground = Brushes.Black
        TextBlock_Extension.Cursor = Cursors.Hand
        TextBlock_Description.Text = FileExtension
        TextBlock_Description.BeginAnimation(TextBlock.OpacityProperty, Get_FadeInAnimation())
    End Sub
    Private Sub TextBlock_Extension_MouseLeave(sender As Object, e As MouseEventArgs) Handles TextBlock_Extension.MouseLeave
        TextBlock_Extension.Foreground = Brushes.LightSteelBlue
        TextBlock_Extension.Cursor = Cursors.Arrow
        TextBlock_Description.BeginAnimation(TextBlock.OpacityProperty, Get_FadeOutAnimation())
    End Sub
    Private Sub TextBlock_Extension_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles TextBlock_Extension.MouseLeftButtonDown
        TextBlock_Extension.Cursor = Cursors.Hand
        Clipboard.SetText(TextBlock_Description.Text)
    End Sub

#End Region

#Region "Main Window Events"

    ''' <summary>
    ''' Each click flips PinStatus and swaps the pin icon. Going from True to False gives the image
    ''' two grid rows, and the tool panel handlers start fading; going back sets one row.
    ''' </summary>
    Private Sub Button_Pin_Click(sender As Object, e As RoutedEventArgs) Handles Button_Pin.Click
        If PinStatus = True Then
            'Pin image
            Image_Pin.Source = New BitmapImage(New Uri("Images\Pin.png", UriKind.Relative))
            Image_Main.SetValue(Grid.RowSpanProperty, 2)
            PinStatus = False
        ElseIf PinStatus = False Then
            'Unpin image
            Image_Pin.Source = New BitmapImage(New Uri("Images\Unpin.png", UriKind.Relative))
            Image_Main.SetValue(Grid.RowSpanProperty, 1)
            PinStatus = True
        End If
    End Sub

    ''' <summary>
    ''' Builds a fresh listing of the folder on every press, so images added or removed since the
    ''' last press are taken into account. It then steps one entry back, wrapping past the start,
    ''' and shows that file with its fields.
    ''' </summary>
    Private Sub Button_Back_Click(sender As Object, e As RoutedEventArgs) Handles Button_Back.Click
        If FolderPath = "null" Then
            'If no Folder was opened, cancel, Button cannot work without knowing the Folder
            Exit Sub
        Else
            'Variables
            Dim Info As System.IO.FileInfo
            Dim Dir As DirectoryInfo
            Dim File() As FileInfo
            Dim W As Integer
            Dim H As Integer
            Dim FilesList As New List(Of String)

            'List all Images in current Folder to FilesList() Array
            Dir = New DirectoryInfo(FolderPath)
            ' Files are grouped by pattern in FilesEXT order, so "a.png" comes after "z.jpg".
            For x = 0 To 8
                ' DirectoryInfo.GetFiles with a pattern searches this folder only, without
                ' subfolders.
                File = Dir.GetFiles(FilesEXT(x))
                For Each i As FileInfo In File
                    ' "*.jpe" also matches .jpeg files, so each file is listed once.
                    If Not FilesList.Contains(i.FullName) Then FilesList.Add(i.FullName)
                Next
            Next
            ' A folder with no matching images leaves the shown image and every field as they are.
            If FilesList.Count = 0 Then Exit Sub

            'Decrease ImageIndex
            ImageIndex = FilesList.IndexOf(FilePath)
            ' Example with three entries: when entry 0 is shown this gives -1, which the wrap
            ' below turns into 2, the last entry.
            ImageIndex -= 1

            'Go to last item, if Index is lower than First item of FilesList() Array
            If ImageIndex >= FilesList.Count OrElse ImageIndex < 0 Then ImageIndex = FilesList.Count - 1

            'Get Info about Image file
            Info = New System.IO.FileInfo(FilesList.Item(ImageIndex))
            ' FilePath must take the new entry so the next press finds its place from here.
            FilePath = FilesList.Item(ImageIndex)
            FileSize = Get_FileSize(Info.Length)
            FileExtension = Info.Extension
            TextBlock_FileName.Text = Path.GetFileName(FilesList.Item(ImageIndex))

            'Show Image with animations
            Image_Main.BeginAnimation(Image.OpacityProperty, Get_FadeOutAnimation())
            Image_Main.Source = New BitmapImage(New Uri(FilesList.Item(ImageIndex), UriKind.Absolute))
            W = CType(Image_Main.Source, BitmapSource).PixelWidth
            H = CType(Image_Main.Source, BitmapSource).PixelHeight
            ' The dimensions are read after the new source is set, so they describe the new image.
            FileDimensions = W.ToString & "x" & H.ToString
            ' BeginAnimation on the same property replaces the fade-out started above, so the new
            ' image appears by fading from 0 to 1 over one second.
            Image_Main.BeginAnimation(Image.OpacityProperty, Get_FadeInAnimation())
        End If
    End Sub

    ''' <summary>
    ''' Shows the open dialog starting in the user's Pictures folder. Its filter offers seven
    ''' choices, from JPEG through all image files to all files. Only a confirmed choice changes the
    ''' image and fields; a cancel leaves everything as it was.
    ''' </summary>
    Private Sub Button_Open_Click(sender As Object, e As RoutedEventArgs) Handles Button_Open.Click
        Dim OpenDialog As New OpenFileDialog()
        With OpenDialog
            'Default Location
            .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)

            'Supported File formats
            .Filter = "JPEG (*.jpg;*.jpeg;*.jpe;*.jfif)|*.jpeg;*.jpg;*.jpe;*.jfif|PNG (*.png)|*.png|" & _
               "Bitmap (*.bmp;*.dib)|*.bmp;*.dib|GIF (*.gif)|*.gif|Icon (*.ico)|*.ico|All image files|*.jpeg;*.jpg;*.jpe;*.jfif;*.png;*.bmp;*.dib;*.gif;*.ico|" & _
               "All files|*.*"
            .Title = "Select image"

            'If user selects a file, then open it
            If (.ShowDialog = True) Then
                ' The image is decoded before the fields change, and the folder is stored so Back
                ' and Next can list it.
                Me.Image_Main.Source = New BitmapImage(New Uri(OpenDialog.FileName, UriKind.Absolute))
                Dim W As Integer, H As Integer, Info As System.IO.FileInfo
                W = CType(Image_Main.Source, BitmapSource).PixelWidth
                H = CType(Image_Main.Source, BitmapSource).PixelHeight
                Info = New System.IO.FileInfo(OpenDialog.FileName)
                FilePath = OpenDialog.FileName
                FileDimensions = W.ToString & "x" & H.ToString
                FileSize = Get_FileSize(Info.Length)
                FileExtension = Info.Extension
                TextBlock_FileName.Text = Path.GetFileName(.FileName)
                FolderPath = Path.GetDirectoryName(.FileName)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Mirror of Button_Back_Click with the same listing and the same empty-folder exit, but the
    ''' index steps forward and wraps to entry 0.
    ''' </summary>
    Private Sub Button_Next_Click(sender As Object, e As RoutedEventArgs) Handles Button_Next.Click
        If FolderPath = "null" Then
            'If no Folder was opened, cancel, Button cannot work without knowing the Folder
            Exit Sub
        Else
            'Variables
            Dim Info As System.IO.FileInfo
            Dim Dir As DirectoryInfo
            Dim File() As FileInfo
            Dim W As Integer
            Dim H As Integer
            Dim FilesList As New List(Of String)

            'List all Images in current Folder to FilesList() Array
            Dir = New DirectoryInfo(FolderPath)
            For x = 0 To 8
                ' Same pattern order as in Back, so both buttons walk the same listing in opposite
                ' directions.
                File = Dir.GetFiles(FilesEXT(x))
                For Each i As FileInfo In File
                    ' "*.jpe" also matches .jpeg files, so each file is listed once.
                    If Not FilesList.Contains(i.FullName) Then FilesList.Add(i.FullName)
                Next
            Next
            If FilesList.Count = 0 Then Exit Sub

            'Increase ImageIndex
            ImageIndex = FilesList.IndexOf(FilePath)
            ' Example with three entries: when entry 2 is shown this gives 3, which is past the
            ' end and becomes 0.
            ImageIndex += 1

            'Return to first item, if Index is larger than last item of FilesList() Array
            If ImageIndex >= FilesList.Count OrElse ImageIndex < 0 Then ImageIndex = 0

            'Get Info about Image file
            Info = New System.IO.FileInfo(FilesList.Item(ImageIndex))
            FilePath = FilesList.Item(ImageIndex)
            FileSize = Get_FileSize(Info.Length)
            FileExtension = Info.Extension
            TextBlock_FileName.Text = Path.GetFileName(FilesList.Item(ImageIndex))

            'Show Image with animations
            Image_Main.BeginAnimation(Image.OpacityProperty, Get_FadeOutAnimation())
            Image_Main.Source = New BitmapImage(New Uri(FilesList.Item(ImageIndex), UriKind.Absolute))
            W = CType(Image_Main.Source, BitmapSource).PixelWidth
            H = CType(Image_Main.Source, BitmapSource).PixelHeight
            FileDimensions = W.ToString & "x" & H.ToString
            Image_Main.BeginAnimation(Image.OpacityProperty, Get_FadeInAnimation())
        End If
    End Sub

    ''' <summary>
    ''' Sets a fixed scale of 2 rather than multiplying the current one, so repeated clicks stay at
    ''' double size. The new transform replaces any rotation set by the rotate button.
    ''' </summary>
    Private Sub Button_ZoomIn_Click(sender As Object, e As RoutedEventArgs)
        Dim myTransform As New ScaleTransform
        With myTransform
            .ScaleX = 2
            .ScaleY = 2
        End With
        Me.Image_Main.RenderTransform = myTransform
    End Sub

    ''' <summary>
    ''' Scale 1 is the image's normal size; this transform also replaces any rotation.
    ''' </summary>
    Private Sub Button_ZoomOut_Click(sender As Object, e As RoutedEventArgs)
        Dim myTransform As New ScaleTransform
        With myTransform
            .ScaleX = 1
            .ScaleY = 1
        End With
        Me.Image_Main.RenderTransform = myTransform
    End Sub

    ''' <summary>
    ''' Reads the current angle only when the render transform is a rotation, so after a zoom it
    ''' starts again from 0. Each click adds 90 degrees without wrapping, giving 90, 180, 270, 360,
    ''' 450 and so on.
    ''' </summary>
    Private Sub Button_Rotate_Click(sender As Object, e As RoutedEventArgs)
        Dim ImageAngle As Integer = 0

        Dim Transform As RotateTransform = TryCast(Me.Image_Main.RenderTransform, RotateTransform)
        If Transform Is Nothing Then Transform = New RotateTransform(0)
        ImageAngle = Transform.Angle + 90
        Transform = New RotateTransform(ImageAngle)
        Me.Image_Main.RenderTransform = Transform
    End Sub

    ''' <summary>
    ''' Each click creates and shows a new modeless window, so several can be open at once; Feedback
    ''' and About below work the same way.
    ''' </summary>
    Private Sub Button_Settings_Click(sender As Object, e As RoutedEventArgs) Handles Button_Settings.Click
        Dim MySettings As New Settings
        MySettings.Show()
    End Sub

    Private Sub Button_Feedback_Click(sender As Object, e As RoutedEventArgs) Handles Button_Feedback.Click
        Dim MyFeedback As New Feedback
        MyFeedback.Show()
    End Sub

    Private Sub Button_About_Click(sender As Object, e As RoutedEventArgs) Handles Button_About.Click
        Dim MyAbout As New About
        MyAbout.Show()
    End Sub

    ''' <summary>
    ''' Returns a new one-second opacity animation from 0 to 1 on each call, so each element runs
    ''' its own copy. Because From is set, an element that is already fully visible jumps to 0
    ''' before fading in.
    ''' </summary>
    Function Get_FadeInAnimation() As AnimationTimeline
        Dim da As New DoubleAnimation
        da.From = 0
        da.To = 1
        da.Duration = New Duration(TimeSpan.FromSeconds(1))
        Return da
    End Function

    ''' <summary>
    ''' Counterpart from 1 to 0; because From is fixed at 1, an element that is already hidden jumps
    ''' to full opacity before fading out.
    ''' </summary>
    Function Get_FadeOutAnimation() As AnimationTimeline
        Dim da As New DoubleAnimation
        da.From = 1
        da.To = 0
        da.Duration = New Duration(TimeSpan.FromSeconds(1))
        Return da
    End Function

    ''' <summary>
    ''' Handles presses anywhere in the window. Buttons mark the press handled, so clicking them
    ''' does not start a drag.
    ''' </summary>
    Private Sub Window_Main_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseLeftButtonDown
        Me.DragMove()
    End Sub

    ''' <summary>
    ''' A double click on the info panel toggles maximized and normal, like the full-screen button,
    ''' and leaves the size caps unchanged.
    ''' </summary>
    Private Sub StackPanel_Info_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles StackPanel_Info.MouseDown
        If e.ClickCount = 2 Then
            If Window_Main.WindowState = WindowState.Maximized Then
                Window_Main.WindowState = WindowState.Normal
            Else
                Window_Main.WindowState = WindowState.Maximized
            End If
        End If
    End Sub

    ''' <summary>
    ''' The tool panel and glow fade with the mouse only while PinStatus is False; while it is True
    ''' they keep whatever opacity they last had.
    ''' </summary>
    Private Sub StackPanel_Tools_MouseEnter(sender As Object, e As MouseEventArgs) Handles StackPanel_Tools.MouseEnter
        If Me.PinStatus = False Then
            Me.StackPanel_Tools.BeginAnimation(StackPanel.OpacityProperty, Get_FadeInAnimation)
            Me.Ellipse_Glow.BeginAnimation(System.Windows.Shapes.Ellipse.OpacityProperty, Get_FadeInAnimation)
        End If
    End Sub

    Private Sub StackPanel_Tools_MouseLeave(sender As Object, e As MouseEventArgs) Handles StackPanel_Tools.MouseLeave
        If Me.PinStatus = False Then
            Me.StackPanel_Tools.BeginAnimation(StackPanel.OpacityProperty, Get_FadeOutAnimation)
            Me.Ellipse_Glow.BeginAnimation(System.Windows.Shapes.Ellipse.OpacityProperty, Get_FadeOutAnimation)
        End If
    End Sub

    ''' <summary>
    ''' Accepting every effect in the preview stage lets any drag end in a drop on the window;
    ''' PreviewDrop then decides what to do with the data.
    ''' </summary>
    Private Sub Window_Main_PreviewDragOver(sender As Object, e As DragEventArgs) Handles Me.PreviewDragOver
        e.Effects = DragDropEffects.All
    End Sub

    ''' <summary>
    ''' Takes only the first path of a file drop and shows it the way the open dialog does. Any
    ''' exception, for example when the dropped data is not a file list or the file cannot be read
    ''' as an image, ends the updates at that point and shows a message. Fields set before that
    ''' point keep their new values.
    ''' </summary>
    Private Sub Window_Main_PreviewDrop(sender As Object, e As DragEventArgs) Handles Me.PreviewDrop
        Try
            Dim TempInput As String
            TempInput = CType(e.Data.GetData(DataFormats.FileDrop), System.Array).GetValue(0).ToString
            Me.Image_Main.Source = New BitmapImage(New Uri(TempInput, UriKind.Absolute))
            ' FilePath is set only after the new source is built, so a drop that fails there
            ' leaves the old path.
            FilePath = TempInput

            'Get Info about Image file
            Dim W As Integer = CType(Image_Main.Source, BitmapSource).PixelWidth
            Dim H As Integer = CType(Image_Main.Source, BitmapSource).PixelHeight
            Dim Info As System.IO.FileInfo = New System.IO.FileInfo(FilePath)
            FileDimensions = W.ToString & "x" & H.ToString
            FileSize = Get_FileSize(Info.Length)
            FileExtension = Info.Extension
            TextBlock_FileName.Text = Path.GetFileName(FilePath)
            FolderPath = Path.GetDirectoryName(FilePath)
        Catch ex As Exception
            MessageBox.Show("Error during Drag & Drop!")
        End Try
    End Sub

    Private Sub Window_Main_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
    End Sub

    ''' <summary>
    ''' The Left and Right arrows call the Back and Next handlers directly. The key arguments pass
    ''' as routed event arguments, which those handlers don't read.
    ''' </summary>
    Private Sub Window_Main_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        'ImageSlider
        If e.Key = Key.Left Then
            Button_Back_Click(sender, e)
        End If
        If e.Key = Key.Right Then
            Button_Next_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Picks the largest 1024-based unit the byte count reaches and formats the quotient with up to
    ''' two decimals and no trailing zeros, using the current culture's decimal separator. For
    ''' example, 1536 gives "1.5 KB", 1500 gives "1.46 KB", 1048576 gives "1 MB" and 500 gives "500
    ''' Bytes". Rounding happens after the unit is chosen, so 1048575 gives "1024 KB". Zero or a
    ''' negative count gives "0 Bytes".
    ''' </summary>
    Public Shared Function Get_FileSize(ByVal Bytes As Long) As String
        If Bytes >= 1073741824 Then
            Dim size As Decimal = Decimal.Divide(Bytes, 1073741824)
            Return String.Format("{0:##.##} GB", size)
        ElseIf Bytes >= 1048576 Then
            Dim size As Decimal = Decimal.Divide(Bytes, 1048576)
            Return String.Format("{0:##.##} MB", size)
        ElseIf Bytes >= 1024 Then
            Dim size As Decimal = Decimal.Divide(Bytes, 1024)
            Return String.Format("{0:##.##} KB", size)
        ElseIf Bytes > 0 And Bytes < 1024 Then
            Dim size As Decimal = Bytes
            Return String.Format("{0:##.##} Bytes", size)
        Else
            Return "0 Bytes"
        End If
    End Function

#End Region

#Region "Private Subs"

    ''' <summary>
    ''' Nine patterns in the order Back and Next list them: the JPEG group first, then PNG, BMP,
    ''' DIB, GIF and ICO. Window_Main_Loaded calls this before either button can list a folder.
    ''' </summary>
    Private Sub Fill_FilesEXT_Array()
        FilesEXT(0) = "*.jpeg"
        FilesEXT(1) = "*.jpg"
        FilesEXT(2) = "*.jpe"
        FilesEXT(3) = "*.jfif"
        FilesEXT(4) = "*.png"
        FilesEXT(5) = "*.bmp"
        FilesEXT(6) = "*.dib"
        FilesEXT(7) = "*.gif"
        FilesEXT(8) = "*.ico"
    End Sub

    ''' <summary>
    ''' Merges the translation dictionary chosen by the Language setting, from 0 to 7, into the
    ''' window's resources, where the FindResource calls in this window look up their texts. A value
    ''' outside that range merges a dictionary with no source.
    ''' </summary>
    Private Sub SetLanguageDictionary()

        Dim CurrentTranslationFile As New ResourceDictionary

        Select Case My.Settings.Language

            Case 0 'Czech
                CurrentTranslationFile.Source = New Uri("Translations/Czech.xaml", UriKind.Relative)

            Case 1 'English
                CurrentTranslationFile.Source = New Uri("Translations/English.xaml", UriKind.Relative)

            Case 2 'Finnish
                CurrentTranslationFile.Source = New Uri("Translations/Finnish.xaml", UriKind.Relative)

            Case 3 'French
                CurrentTranslationFile.Source = New Uri("Translations/French.xaml", UriKind.Relative)

            Case 4 'Indonesian
                CurrentTranslationFile.Source = New Uri("Translations/Indonesian.xaml", UriKind.Relative)

            Case 5 'Italian
                CurrentTranslationFile.Source = New Uri("Translations/Italian.xaml", UriKind.Relative)

            Case 6 'Polish
                CurrentTranslationFile.Source = New Uri("Translations/Polish.xaml", UriKind.Relative)

            Case 7 'Romanian
                CurrentTranslationFile.Source = New Uri("Translations/Romanian.xaml", UriKind.Relative)

        End Select
        ' Merged dictionaries are searched after the window's own resource entries, so a key
        ' defined directly on the window takes precedence over a translation.
        Me.Resources.MergedDictionaries.Add(CurrentTranslationFile)
    End Sub

    ''' <summary>
    ''' Hands the link's absolute URI to Process.Start and marks the event handled, so the
    ''' hyperlink's own navigation stops there.
    ''' </summary>
    Private Sub Hyperlink_RequestNavigate(ByVal sender As Object, ByVal e As System.Windows.Navigation.RequestNavigateEventArgs)
        Process.Start(New ProcessStartInfo(e.Uri.AbsoluteUri))
        e.Handled = True
    End Sub

    Private Sub UpdateCheck()
        Dim Assembly As Assembly = Assembly.GetEntryAssembly()
        Dim Name As AssemblyName = Assembly.GetName()
        Dim Version As Version = Name.Version
        Dim Latest As String = ""

        Dim latestxml As String = "https://updates.example/metroviewer/latest.xml"
        Dim xmlDoc As New XmlDocument()
        Dim readerSettings As New XmlReaderSettings()
        ' With DTDs prohibited the reader throws on a document type declaration instead of
        ' processing it; that exception lands in the catch below and the check is skipped.
        readerSettings.DtdProcessing = DtdProcessing.Prohibit
        Try
            Using reader As XmlReader = XmlReader.Create(latestxml, readerSettings)
                xmlDoc.Load(reader)
            End Using
        Catch ex As Exception
            ' Offline or no feed: the check is skipped so the viewer still starts.
            Exit Sub
        End Try
        Dim nodelist As XmlNodeList = xmlDoc.SelectNodes("/version/latest")
        Dim node As XmlNode
        ' With several latest elements the loop keeps the last one's first child text.
        For Each node In nodelist
            Latest = node.ChildNodes.Item(0).InnerText
        Next

        Dim AssemblyVersion As String = "v" & Version.ToString
        Dim Newest As Version = Nothing
        If Not (AssemblyVersion = Latest OrElse (System.Version.TryParse(Latest.TrimStart("v"c), Newest) AndAlso Version > Newest)) Then
            Dim msg As String = "Do you want to Download MetroViewer " & Latest.ToString & "?"
            Dim cp As String = "New Version of MetroViewer is Available!"
            Dim button As MessageBoxButton = MessageBoxButton.YesNo
            Dim icon As MessageBoxImage = MessageBoxImage.Question
            Select Case MessageBox.Show(msg, cp, button, icon)
                Case MessageBoxResult.Yes
                    System.Diagnostics.Process.Start(New ProcessStartInfo("https://downloads.example/metroviewer/"))
                    MessageBox.Show("Your Download will start soon! Thanks for using MetroViewer!")
                Case MessageBoxResult.No
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Fades the shared tooltip out over one second but keeps its text, which the next MouseEnter
    ''' overwrites.
    ''' </summary>
    Private Sub Hide_Tooltip()
        TextBlock_Tooltip.BeginAnimation(TextBlock.OpacityProperty, Get_FadeOutAnimation)
    End Sub

    Private Sub ShowTooltips()
    End Sub


#End Region

#Region "Tooltip Info Subs"

    'Pin - Unpin button
    Private Sub Button_Pin_MouseEnter(sender As Object, e As RoutedEventArgs) Handles Button_Pin.MouseEnter
        ' Every button in this region follows the same pattern: entering looks up the button's
        ' text by resource key and fades the tooltip in, and leaving calls Hide_Tooltip.
        TextBlock_Tooltip.Text = Me.FindResource("PinUnpin").ToString
        TextBlock_Tooltip.BeginAnimation(TextBlock.OpacityProperty, Get_FadeInAnimation())
    End Sub
    Private Sub Button_Pin_MouseLeave(sender As Object, e As RoutedEventArgs) Handles Button_Pin.MouseLeave
        Hide_Tooltip()
    End Sub

    'Back Button
    Private Sub Button_Back_MouseEnter(sender As Object, e As RoutedEventArgs) Handles Button_Back.MouseEnter
        ' The resource keys here differ from the button names, such as PreviousImage for Back, so
        ' each translation dictionary must define these exact keys or FindResource throws on
        ' hover.
        TextBlock_Tooltip.Text = Me.FindResource("PreviousImage").ToString
        TextBlock_Tooltip.BeginAnimation(TextBlock.OpacityProperty, Get_FadeInAnimation())
    End Sub
    Private Sub Button_Back_MouseLeave(sender As Object, e As RoutedEventArgs) Handles Button_Back.MouseLeave
        Hide_Tooltip()
    End Sub

    'Open Button
    Private Sub Button_Open_MouseEnter(sender As Object, e As RoutedEventArgs) Handles Button_Open.MouseEnter
        TextBlock_Tooltip.Text = Me.FindResource("OpenImage").ToString
        TextBlock_Tooltip.BeginAnimation(TextBlock.OpacityProperty, Get_FadeInAnimation())
    End Sub
    Private Sub Button_Open_MouseLeave(sender As Object, e As RoutedEventArgs) Handles Button_Open.MouseLeave
        Hide_Tooltip()
    End Sub

    'Next Button
    Private Sub Button_Next_MouseEnter(sender As Object, e As RoutedEventArgs) Handles Button_Next.MouseEnter
        TextBlock_Tooltip.Text = Me.FindResource("NextImage").ToString
        TextBlock_Tooltip.BeginAnimation(TextBlock.OpacityProperty, Get_FadeInAnimation())
    End Sub
    Private Sub Button_Next_MouseLeave(sender As Object, e As RoutedEventArgs) Handles Button_Next.MouseLeave
        Hide_Tooltip()
    End Sub

    'Settings Button
    Private Sub Button_Settings_MouseEnter(sender As Object, e As RoutedEventArgs) Handles Button_Settings.MouseEnter
        TextBlock_Tooltip.Text = Me.FindResource("Settings").ToString
        TextBlock_Tooltip.BeginAnimation(TextBlock.OpacityProperty, Get_FadeInAnimation())
    End Sub
    Private Sub Button_Settings_MouseLeave(sender As Object, e As RoutedEventArgs) Handles Button_Settings.MouseLeave
        Hide_Tooltip()
    End Sub

    'Feedback Button
    Private Sub Button_Feedback_MouseEnter(sender As Object, e As RoutedEventArgs) Handles Button_Feedback.MouseEnter
        TextBlock_Tooltip.Text = Me.FindResource("SendFeedback").ToString
        TextBlock_Tooltip.BeginAnimation(TextBlock.OpacityProperty, Get_FadeInAnimation())
    End Sub
    Private Sub Button_Feedback_MouseLeave(sender As Object, e As RoutedEventArgs) Handles Button_Feedback.MouseLeave
        Hide_Tooltip()
    End Sub

    'About Button
    Private Sub Button_About_MouseEnter(sender As Object, e As RoutedEventArgs) Handles Button_About.MouseEnter
        TextBlock_Tooltip.Text = Me.FindResource("AboutMetroViewer").ToString
        TextBlock_Tooltip.BeginAnimation(TextBlock.OpacityProperty, Get_FadeInAnimation())
    End Sub
    Private Sub Button_About_MouseLeave(sender As Object, e As RoutedEventArgs) Handles Button_About.MouseLeave
        Hide_Tooltip()
    End Sub

#End Region

End Class
