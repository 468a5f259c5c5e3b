' Host-facing object for the macro project. The hosting engine hands it a site, a title and a
' main-window handle, then calls Startup, which asks the site for each environment event source by
' name and for the global DTE, storing them in the EnvironmentEvents and _ApplicationObjects
' modules. It also serves as the VB runtime's host window, so message boxes get an owner and a
' caption. Shutdown releases the site and then every stored object, so SetSite must come before
' Startup and Shutdown must come last.
Option Strict Off
Option Explicit On

Imports Microsoft.Vsa
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.CompilerServices

Namespace RunMacros
Public Class _Startup
    Implements IVbHost
    Implements IWin32Window


#Region "Variables"

    'Used for message boxes
    Public m_VBHost As Microsoft.VisualBasic.CompilerServices.HostServices
    'The site set in SetSite method
    Public m_pSite As IVsaSite
    'Title passed in SetTitle method
    Public m_strTitle As String
    'This is used to track the main window of the Visual Studio process
    Public m_Handle As IntPtr

#End Region

#Region "IVsaEngine methods"

    ''' <summary>
    ''' Must run before Startup and Shutdown, since both call through m_pSite.
    ''' </summary>
    Public Sub SetSite(ByVal o As Microsoft.Vsa.IVsaSite)
        m_pSite = o
    End Sub

    Public Sub SetTitle(ByVal str As String)
        m_strTitle = str
    End Sub

    ''' <summary>
    ''' The handle arrives as an Integer and is widened into an IntPtr; zero means there is no owner
    ''' window.
    ''' </summary>
    Public Sub SetHandle(ByVal int As Integer)
        m_Handle = New IntPtr(int)
    End Sub

#End Region

#Region "IVbHost methods"

    ''' <summary>
    ''' Registers this object as the library's VB host, so runtime dialogs such as the MsgBox in
    ''' RunRemote take their owner from GetParentWindow and their caption from GetWindowTitle.
    ''' </summary>
    Public Sub PushVBHostIntoLibrary()
        m_VBHost = New Microsoft.VisualBasic.CompilerServices.HostServices()

        Microsoft.VisualBasic.CompilerServices.HostServices.VBHost = Me
    End Sub

    Public Function GetParentWindow() As System.Windows.Forms.IWin32Window Implements IVbHost.GetParentWindow
        ' With no handle set, returning Nothing leaves dialogs without an owner rather than
        ' parenting them to a zero handle.
        If m_Handle.Equals(IntPtr.Zero) Then Return Nothing
        Return Me
    End Function

    Public Function GetWindowTitle() As String Implements IVbHost.GetWindowTitle
        Return m_strTitle
    End Function

    Public ReadOnly Property Handle() As System.IntPtr Implements IWin32Window.Handle
        Get
            Return m_Handle
        End Get
    End Property

    Public Sub StartupHelper()
    End Sub

    ''' <summary>
    ''' Each field is released and then cleared, and clearing a WithEvents field also detaches its
    ''' handlers. ReleaseObject swallows any exception, so sources that Startup never set pass
    ''' through without stopping the sequence.
    ''' </summary>
    Public Sub ShutdownHelper()

        ReleaseObject(DTEEvents)
        DTEEvents = Nothing
        ReleaseObject(DocumentEvents)
        DocumentEvents = Nothing
        ReleaseObject(WindowEvents)
        WindowEvents = Nothing
        ReleaseObject(TaskListEvents)
        TaskListEvents = Nothing
        ReleaseObject(FindEvents)
        FindEvents = Nothing
        ReleaseObject(OutputWindowEvents)
        OutputWindowEvents = Nothing
        ReleaseObject(SelectionEvents)
        SelectionEvents = Nothing
        ReleaseObject(BuildEvents)
        BuildEvents = Nothing
        ReleaseObject(SolutionEvents)
        SolutionEvents = Nothing
        ReleaseObject(SolutionItemsEvents)
        SolutionItemsEvents = Nothing
        ReleaseObject(MiscFilesEvents)
        MiscFilesEvents = Nothing
        ReleaseObject(DebuggerEvents)
        DebuggerEvents = Nothing

        ReleaseObject(DTE)
        DTE = Nothing
    End Sub

    Public Sub Startup()
        Me.StartupHelper()

        'This is where the engine Will call back And ask you For 
        'your site instances. For instance if your macro engine needs
        '_DTE object you would ask for it here. 

        Dim o As Object
        ' The first argument names the module that holds the fields and the second names the
        ' field. A Nothing result leaves that field unset, so handlers for that source stay
        ' detached.
        o = m_pSite.GetEventSourceInstance("EnvironmentEvents", "DTEEvents")
        If Not (o Is Nothing) Then
            DTEEvents = CType(o, EnvDTE.DTEEvents)
            o = Nothing
        End If
        o = m_pSite.GetEventSourceInstance("EnvironmentEvents", "DocumentEvents")
        If Not (o Is Nothing) Then
            DocumentEvents = CType(o, EnvDTE.DocumentEvents)
            o = Nothing
        End If
        o = m_pSite.GetEventSourceInstance("EnvironmentEvents", "WindowEvents")
        If Not (o Is Nothing) Then
            WindowEvents = CType(o, EnvDTE.WindowEvents)
            o = Nothing
        End If
        o = m_pSite.GetEventSourceInstance("EnvironmentEvents", "TaskListEvents")
        If Not (o Is Nothing) Then
            TaskListEvents = CType(o, EnvDTE.TaskListEvents)
            o = Nothing
        End If
        o = m_pSite.GetEventSourceInstance("EnvironmentEvents", "FindEvents")
        If Not (o Is Nothing) Then
            FindEvents = CType(o, EnvDTE.FindEvents)
            o = Nothing
        End If
        o = m_pSite.GetEventSourceInstance("EnvironmentEvents", "OutputWindowEvents")
        If Not (o Is Nothing) Then
            OutputWindowEvents = CType(o, EnvDTE.OutputWindowEvents)
            o = Nothing
        End If
        o = m_pSite.GetEventSourceInstance("EnvironmentEvents", "SelectionEvents")
        If Not (o Is Nothing) Then
            SelectionEvents = CType(o, EnvDTE.SelectionEvents)
            o = Nothing
        End If
        o = m_pSite.GetEventSourceInstance("EnvironmentEvents", "BuildEvents")
        If Not (o Is Nothing) Then
            BuildEvents = CType(o, EnvDTE.BuildEvents)
            o = Nothing
        End If
        o = m_pSite.GetEventSourceInstance("EnvironmentEvents", "SolutionEvents")
        If Not (o Is Nothing) Then
            SolutionEvents = CType(o, EnvDTE.SolutionEvents)
            o = Nothing
        End If
        o = m_pSite.GetEventSourceInstance("EnvironmentEvents", "SolutionItemsEvents")
        If Not (o Is Nothing) Then
            SolutionItemsEvents = CType(o, EnvDTE.ProjectItemsEvents)
            o = Nothing
        End If
        o = m_pSite.GetEventSourceInstance("EnvironmentEvents", "MiscFilesEvents")
        If Not (o Is Nothing) Then
            MiscFilesEvents = CType(o, EnvDTE.ProjectItemsEvents)
            o = Nothing
        End If
        o = m_pSite.GetEventSourceInstance("EnvironmentEvents", "DebuggerEvents")
        If Not (o Is Nothing) Then
            DebuggerEvents = CType(o, EnvDTE.DebuggerEvents)
            o = Nothing
        End If
        ' DTE is fetched as a global instance rather than an event source, and RunRemote's macros
        ' use it for the solution, windows and output panes.
        DTE = CType(m_pSite.GetGlobalInstance("DTE"), EnvDTE._DTE)
    End Sub

    Public Sub Shutdown()
        ' The site is released before ShutdownHelper releases the objects that were obtained
        ' through it.
        ReleaseObject(m_pSite)
        m_pSite = Nothing
        Me.ShutdownHelper()
    End Sub

#End Region

End Class
End Namespace
