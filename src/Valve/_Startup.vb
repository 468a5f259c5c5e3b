' Acts as the host object for this project inside the IDE macro runtime. It implements IVbHost, so
' Visual Basic runtime code that consults HostServices.VBHost can ask it for a parent window and
' title. It implements IWin32Window to expose the stored handle. SetSite must come before Startup,
' because Startup asks that site for each named source in the "EnvironmentEvents" group and stores
' the ones found in the EnvironmentEvents module. Startup then fetches the global DTE into
' _ApplicationObjects. Shutdown releases the site, and ShutdownHelper then releases every event
' source and the DTE and clears each reference.
Imports System
Imports EnvDTE
Imports EnvDTE80
Imports EnvDTE90
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports Microsoft.Vsa
Imports VBReference = Microsoft.VisualBasic.CompilerServices
Imports System.Windows.Forms

Namespace Valve
''' <summary>
''' Marks the class so the debugger steps over its code instead of into it.
''' </summary>
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class _Startup
    Implements VBReference.IVbHost
    Implements System.Windows.Forms.IWin32Window

    ''' <summary>
    ''' Supplies the event sources and the DTE global. It is set by SetSite, read by Startup, and
    ''' released and cleared by Shutdown.
    ''' </summary>
    Public m_pSite As Microsoft.Vsa.IVsaSite = Nothing
    Public m_strTitle As String
    ''' <summary>
    ''' Returned through Handle. While it is IntPtr.Zero, GetParentWindow gives Nothing, so callers
    ''' get no owner window.
    ''' </summary>
    Public m_Handle As System.IntPtr
    Public m_VBHost As VBReference.HostServices

    Public Sub SetSite(ByVal o As Microsoft.Vsa.IVsaSite)
        m_pSite = o
    End Sub

    Public Sub SetTitle(ByVal str As String)
        m_strTitle = str
    End Sub

    ''' <summary>
    ''' Registers this object as the shared HostServices.VBHost, so later runtime lookups reach
    ''' GetParentWindow and GetWindowTitle here.
    ''' </summary>
    Public Sub PushVBHostIntoLibrary()
        m_VBHost = New VBReference.HostServices()
        VBReference.HostServices.VBHost = Me
    End Sub

    ''' <summary>
    ''' Returns this object only when a handle is set; the returned window is the one exposed by
    ''' Handle.
    ''' </summary>
    Public Function GetParentWindow() As System.Windows.Forms.IWin32Window Implements Microsoft.VisualBasic.CompilerServices.IVbHost.GetParentWindow
        If m_Handle.Equals(IntPtr.Zero) Then
            Return Nothing
        Else
            Return Me
        End If
    End Function

    Public Function GetWindowTitle() As String Implements Microsoft.VisualBasic.CompilerServices.IVbHost.GetWindowTitle
        Return m_strTitle
    End Function

    ReadOnly Property Handle() As System.IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return m_Handle
        End Get
    End Property

#Region "IDTExtensibility2 Members"
    Public Sub StartupHelper()
    
    End Sub

    ''' <summary>
    ''' Each field is passed to ReleaseObject while it still holds the reference and is only then
    ''' set to Nothing. Setting a WithEvents field to Nothing also detaches the Handles methods
    ''' bound to it. The DTE is released after all event sources.
    ''' </summary>
    Public Sub ShutdownHelper()
        ReleaseObject(EnvironmentEvents.DebuggerEvents)
        EnvironmentEvents.DebuggerEvents = Nothing

        ReleaseObject(EnvironmentEvents.MiscFilesEvents)
        EnvironmentEvents.MiscFilesEvents = Nothing

        ReleaseObject(EnvironmentEvents.SolutionItemsEvents)
        EnvironmentEvents.SolutionItemsEvents = Nothing

        ReleaseObject(EnvironmentEvents.SolutionEvents)
        EnvironmentEvents.SolutionEvents = Nothing

        ReleaseObject(EnvironmentEvents.BuildEvents)
        EnvironmentEvents.BuildEvents = Nothing

        ReleaseObject(EnvironmentEvents.SelectionEvents)
        EnvironmentEvents.SelectionEvents = Nothing

        ReleaseObject(EnvironmentEvents.OutputWindowEvents)
        EnvironmentEvents.OutputWindowEvents = Nothing

        ReleaseObject(EnvironmentEvents.FindEvents)
        EnvironmentEvents.FindEvents = Nothing

        ReleaseObject(EnvironmentEvents.TaskListEvents)
        EnvironmentEvents.TaskListEvents = Nothing

        ReleaseObject(EnvironmentEvents.WindowEvents)
        EnvironmentEvents.WindowEvents = Nothing

        ReleaseObject(EnvironmentEvents.DocumentEvents)
        EnvironmentEvents.DocumentEvents = Nothing

        ReleaseObject(EnvironmentEvents.DTEEvents)
        EnvironmentEvents.DTEEvents = Nothing

        ReleaseObject(_ApplicationObjects.DTE)
        _ApplicationObjects.DTE = Nothing
    End Sub

    ''' <summary>
    ''' Each source is requested by name within the "EnvironmentEvents" group. When the site returns
    ''' Nothing, the field keeps its previous value.
    ''' </summary>
    Public Sub Startup()
    
        StartupHelper()
        Dim puo As Object = Nothing

        puo = m_pSite.GetEventSourceInstance("EnvironmentEvents", "DebuggerEvents")
        If Not puo Is Nothing Then
            ' DirectCast needs the returned object to already implement the target interface, or
            ' it throws InvalidCastException. Assigning it to the WithEvents field wires up any
            ' Handles methods.
            EnvironmentEvents.DebuggerEvents = DirectCast(puo, EnvDTE.DebuggerEvents)
            puo = Nothing
        End If

        puo = m_pSite.GetEventSourceInstance("EnvironmentEvents", "MiscFilesEvents")
        If Not puo Is Nothing Then
            EnvironmentEvents.MiscFilesEvents = DirectCast(puo, EnvDTE.ProjectItemsEvents)
            puo = Nothing
        End If

        puo = m_pSite.GetEventSourceInstance("EnvironmentEvents", "SolutionItemsEvents")
        If Not puo Is Nothing Then
            EnvironmentEvents.SolutionItemsEvents = DirectCast(puo, EnvDTE.ProjectItemsEvents)
            puo = Nothing
        End If

        puo = m_pSite.GetEventSourceInstance("EnvironmentEvents", "SolutionEvents")
        If Not puo Is Nothing Then
            EnvironmentEvents.SolutionEvents = DirectCast(puo, EnvDTE.SolutionEvents)
            puo = Nothing
        End If

        puo = m_pSite.GetEventSourceInstance("EnvironmentEvents", "BuildEvents")
        If Not puo Is Nothing Then
            EnvironmentEvents.BuildEvents = DirectCast(puo, EnvDTE.BuildEvents)
            puo = Nothing
        End If

        puo = m_pSite.GetEventSourceInstance("EnvironmentEvents", "SelectionEvents")
        If Not puo Is Nothing Then
            EnvironmentEvents.SelectionEvents = DirectCast(puo, EnvDTE.SelectionEvents)
            puo = Nothing
        End If

        puo = m_pSite.GetEventSourceInstance("EnvironmentEvents", "OutputWindowEvents")
        If Not puo Is Nothing Then
            EnvironmentEvents.OutputWindowEvents = DirectCast(puo, EnvDTE.OutputWindowEvents)
            puo = Nothing
        End If

        puo = m_pSite.GetEventSourceInstance("EnvironmentEvents", "FindEvents")
        If Not puo Is Nothing Then
            EnvironmentEvents.FindEvents = DirectCast(puo, EnvDTE.FindEvents)
            puo = Nothing
        End If

        puo = m_pSite.GetEventSourceInstance("EnvironmentEvents", "TaskListEvents")
        If Not puo Is Nothing Then
            EnvironmentEvents.TaskListEvents = DirectCast(puo, EnvDTE.TaskListEvents)
            puo = Nothing
        End If

        puo = m_pSite.GetEventSourceInstance("EnvironmentEvents", "WindowEvents")
        If Not puo Is Nothing Then
            EnvironmentEvents.WindowEvents = DirectCast(puo, EnvDTE.WindowEvents)
            puo = Nothing
        End If

        puo = m_pSite.GetEventSourceInstance("EnvironmentEvents", "DocumentEvents")
        If Not puo Is Nothing Then
            EnvironmentEvents.DocumentEvents = DirectCast(puo, EnvDTE.DocumentEvents)
            puo = Nothing
        End If

        puo = m_pSite.GetEventSourceInstance("EnvironmentEvents", "DTEEvents")
        If Not puo Is Nothing Then
            EnvironmentEvents.DTEEvents = DirectCast(puo, EnvDTE.DTEEvents)
            puo = Nothing
        End If

        ' Fetched last and without a Nothing check. The Perforce module reads the DTE through
        ' _ApplicationObjects, so it depends on this assignment.
        _ApplicationObjects.DTE = DirectCast(m_pSite.GetGlobalInstance("DTE"), EnvDTE._DTE)
    End Sub

    ''' <summary>
    ''' The site is released before the event sources, so Startup needs a new SetSite call before it
    ''' can run again.
    ''' </summary>
    Public Sub Shutdown()
        ReleaseObject(m_pSite)
        m_pSite = Nothing

        ShutdownHelper()
    End Sub
#End Region
End Class
End Namespace
