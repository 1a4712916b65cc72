' Exposes the application object, computer, user, log and the project's WPF windows as properties
' in the My namespace, and is compiled only when the project's _MyType constant is not "Empty".
' The computer, user, log and window-container objects each come from a private
' ThreadSafeObjectProvider field through its GetInstance call. The MyWindows container gives one
' lazily created instance per window class: each getter routes its backing field through the
' shared Create__Instance__ helper. Each setter accepts only Nothing and clears the field, so the
' next read builds a new window.
#If _MyType <> "Empty" Then

Namespace My
    ''' <summary>
    ''' Module used to define the properties that are available in the My Namespace for WPF projects.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Module MyWpfExtension
        ''' <summary>
        ''' Each provider field backs exactly one My property below, and each property's value is
        ''' whatever that provider's GetInstance returns.
        ''' </summary>
        Private s_Computer As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Devices.Computer)
        Private s_User As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.ApplicationServices.User)
        Private s_Windows As New ThreadSafeObjectProvider(Of MyWindows)
        Private s_Log As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Logging.Log)

        ''' <summary>
        ''' Provides access to the WPF application object for the current application.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Application() As Application
            Get
                ' CType turns a Nothing Application.Current into Nothing. It throws
                ' InvalidCastException if the running application object is not this project's
                ' Application class.
                Return CType(Global.System.Windows.Application.Current, Application)
            End Get
        End Property

        ''' <summary>
        ''' Returns information about the host computer.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
            Get
                Return s_Computer.GetInstance()
            End Get
        End Property

        ''' <summary>
        ''' Returns information for the current user.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property [User]() As Global.Microsoft.VisualBasic.ApplicationServices.User
            Get
                Return s_User.GetInstance()
            End Get
        End Property

        ''' <summary>
        ''' Returns the Application Log.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Log() As Global.Microsoft.VisualBasic.Logging.Log
            Get
                Return s_Log.GetInstance
            End Get
        End Property
        ''' <summary>
        ''' Provides access to WPF windows defined in this project.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Windows() As MyWindows
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                Return s_Windows.GetInstance()
            End Get
        End Property

        ''' <summary>
        ''' The per-window properties below are written out and built around the create and dispose
        ''' methods.
        ''' </summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
        Friend NotInheritable Class MyWindows

            ''' <summary>
            ''' ThreadStatic gives each thread its own table, starting as Nothing, of window types
            ''' whose constructors are currently running on that thread.
            ''' </summary>
            <Global.System.ThreadStatic()> _
            Private Shared s_WindowBeingCreated As Global.System.Collections.Hashtable

            ''' <summary>
            ''' Returns the existing instance unchanged, or constructs a new T when it is Nothing.
            ''' If T's own constructor reads the same My.Windows property again, the type is already
            ''' in the table, so the call throws instead of recursing without end.
            ''' </summary>
            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Shared Function Create__Instance__(Of T As {New, Global.System.Windows.Window})( _
                                   ByVal instance As T) As T
                If instance Is Nothing Then
                    If s_WindowBeingCreated IsNot Nothing Then
                        If s_WindowBeingCreated.ContainsKey(GetType(T)) Then
                            Throw New Global.System.InvalidOperationException( _
                                "The window cannot be accessed via My.Windows from the Window constructor.")
                        End If
                    Else
                        ' The table is created lazily the first time a window is built on this
                        ' thread.
                        s_WindowBeingCreated = New Global.System.Collections.Hashtable()
                    End If
                    ' The key is added only after the check above, so Add never meets a duplicate
                    ' type.
                    s_WindowBeingCreated.Add(GetType(T), Nothing)
                    Try
                        Return New T()
                    Finally
                        ' Finally removes the key even if the constructor throws, so a later
                        ' access can try to construct the window again.
                        s_WindowBeingCreated.Remove(GetType(T))
                    End Try
                End If
                Return instance
            End Function
            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Sub Dispose__Instance__(Of T As Global.System.Windows.Window)( _
                                   ByRef instance As T)
                ' Only the caller's reference is cleared; the window object is neither closed nor
                ' disposed here.
                instance = Nothing
            End Sub


            ''' <summary>
            ''' Reading creates the window on first use. Writing Nothing drops the cached instance,
            ''' so for example setting About to Nothing and reading it again yields a freshly
            ''' constructed About.
            ''' </summary>
            Public Property About() As About
                Get
                    Me.m_About = Create__Instance__(Of About)(Me.m_About)
                    Return Me.m_About
                End Get
                Set(ByVal value As About)
                    ' Assigning the current instance, including Nothing when nothing is cached, is
                    ' a no-op.
                    If value Is Me.m_About Then Return
                    If value IsNot Nothing Then
                        Throw New Global.System.ArgumentException( _
                            "Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Me.m_About)
                End Set
            End Property
            ''' <summary>
            ''' The field is public, so code that writes it directly skips the setter's Nothing-only
            ''' check.
            ''' </summary>
            Public m_About As About
            ''' <summary>
            ''' Follows the same create-on-read, clear-on-Nothing pattern as About.
            ''' </summary>
            Public Property Feedback() As Feedback
                Get
                    Me.m_Feedback = Create__Instance__(Of Feedback)(Me.m_Feedback)
                    Return Me.m_Feedback
                End Get
                Set(ByVal value As Feedback)
                    If value Is Me.m_Feedback Then Return
                    If value IsNot Nothing Then
                        Throw New Global.System.ArgumentException( _
                            "Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Me.m_Feedback)
                End Set
            End Property
            Public m_Feedback As Feedback
            ''' <summary>
            ''' Follows the same create-on-read, clear-on-Nothing pattern as About.
            ''' </summary>
            Public Property MainWindow() As MainWindow
                Get
                    Me.m_MainWindow = Create__Instance__(Of MainWindow)(Me.m_MainWindow)
                    Return Me.m_MainWindow
                End Get
                Set(ByVal value As MainWindow)
                    If value Is Me.m_MainWindow Then Return
                    If value IsNot Nothing Then
                        Throw New Global.System.ArgumentException( _
                            "Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Me.m_MainWindow)
                End Set
            End Property
            Public m_MainWindow As MainWindow
            ''' <summary>
            ''' Follows the same create-on-read, clear-on-Nothing pattern as About; this property
            ''' returns the Settings window, not the saved application settings.
            ''' </summary>
            Public Property Settings() As Settings
                Get
                    Me.m_Settings = Create__Instance__(Of Settings)(Me.m_Settings)
                    Return Me.m_Settings
                End Get
                Set(ByVal value As Settings)
                    If value Is Me.m_Settings Then Return
                    If value IsNot Nothing Then
                        Throw New Global.System.ArgumentException( _
                            "Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Me.m_Settings)
                End Set
            End Property
            Public m_Settings As Settings
            <Global.System.Diagnostics.DebuggerHidden()> _
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Sub New()
                MyBase.New()
            End Sub
            ''' <summary>
            ''' Equals, GetHashCode and ToString only delegate to Object; they are overridden so the
            ''' Never attribute keeps them out of editor member listings.
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overloads Overrides Function Equals(ByVal o As Object) As Boolean
                Return MyBase.Equals(o)
            End Function
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overloads Overrides Function GetHashCode() As Integer
                Return MyBase.GetHashCode
            End Function
            ''' <summary>
            ''' This overload shadows Object.GetType for callers inside the assembly and always
            ''' reports MyWindows.
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Friend Overloads Function [GetType]() As Global.System.Type
                Return GetType(MyWindows)
            End Function
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overloads Overrides Function ToString() As String
                Return MyBase.ToString
            End Function
        End Class

    End Module
End Namespace

#End If
