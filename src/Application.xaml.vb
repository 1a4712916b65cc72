Class Application
    ''' <summary> 
    ''' Starts the application and opens MainWindow. 
    ''' </summary> 
    Protected Overrides Sub OnStartup(e As System.Windows.StartupEventArgs)

        'If the program is started with arguments that were dragged 
        'on it in Windows Explorer, this code will set the first 
        'argument as the StartupFileName. 
        If e.Args IsNot Nothing AndAlso e.Args.Count > 0 Then
            ' Only the first argument is kept, and anything reading Properties must use this exact
            ' key.
            Me.Properties("StartupFileName") = e.Args(0)
        End If


        MyBase.OnStartup(e)
    End Sub
End Class
