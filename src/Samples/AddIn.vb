' Connects a script project to its host environment. The host first gives _Startup its site
' through SetSite and its title through SetTitle, then calls Startup, which copies each
' environment event source and the DTE global from the site into shared module fields. Shutdown
' later releases the site and then every one of those fields. Once PushVBHostIntoLibrary has run,
' _Startup also supplies the owner window and title that the Visual Basic runtime asks for.
' _Utility holds the release helper used throughout teardown, which swallows failures so the
' remaining releases still run.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace Samples
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Class _Startup
        Implements IWin32Window, Microsoft.VisualBasic.CompilerServices.IVbHost

        ''' <summary>
        ''' Must be set through SetSite before Startup runs, because Startup calls methods on it
        ''' without checking for Nothing. Shutdown releases it and then clears it.
        ''' </summary>
        Public m_pSite As Microsoft.Vsa.IVsaSite
        Public m_strTitle As String
        ''' <summary>
        ''' While this stays IntPtr.Zero, GetParentWindow reports no parent window.
        ''' </summary>
        Public m_Handle As System.IntPtr
        Public m_VBHost As Microsoft.VisualBasic.CompilerServices.HostServices

        Public Sub SetSite(ByVal o As Microsoft.Vsa.IVsaSite)
            m_pSite = o
        End Sub

        Public Sub SetTitle(ByVal str As String)
            m_strTitle = str
        End Sub

        ''' <summary>
        ''' Creating HostServices and pointing its VBHost at this object lets the runtime query this
        ''' object through the IVbHost members below for a parent window and a title.
        ''' </summary>
        Public Sub PushVBHostIntoLibrary()
            m_VBHost = New Microsoft.VisualBasic.CompilerServices.HostServices
            m_VBHost.VBHost = Me
        End Sub

        Public Function GetParentWindow() As System.Windows.Forms.IWin32Window Implements Microsoft.VisualBasic.CompilerServices.IVbHost.GetParentWindow
            ' This object is offered as the owner window only when a non-zero handle exists. A
            ' zero handle returns Nothing, so the runtime gets no owner.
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

        Public Sub StartupHelper()
            '' Put any startup stuff here that you wish.
        End Sub

        ''' <summary>
        ''' Each event source is released before its field is cleared, and the DTE object is handled
        ''' last. ReleaseObject discards any exception, so one failed release does not stop the rest
        ''' of the teardown.
        ''' </summary>
        Public Sub ShutdownHelper()
            'EnvironmentEvents
            _Utility.ReleaseObject(EnvironmentEvents.DTEEvents)
            EnvironmentEvents.DTEEvents = Nothing
            _Utility.ReleaseObject(EnvironmentEvents.DocumentEvents)
            EnvironmentEvents.DocumentEvents = Nothing
            _Utility.ReleaseObject(EnvironmentEvents.WindowEvents)
            EnvironmentEvents.WindowEvents = Nothing
            _Utility.ReleaseObject(EnvironmentEvents.TaskListEvents)
            EnvironmentEvents.TaskListEvents = Nothing
            _Utility.ReleaseObject(EnvironmentEvents.FindEvents)
            EnvironmentEvents.FindEvents = Nothing
            _Utility.ReleaseObject(EnvironmentEvents.OutputWindowEvents)
            EnvironmentEvents.OutputWindowEvents = Nothing
            _Utility.ReleaseObject(EnvironmentEvents.SelectionEvents)
            EnvironmentEvents.SelectionEvents = Nothing
            _Utility.ReleaseObject(EnvironmentEvents.SolutionItemsEvents)
            EnvironmentEvents.SolutionItemsEvents = Nothing
            _Utility.ReleaseObject(EnvironmentEvents.MiscFilesEvents)
            EnvironmentEvents.MiscFilesEvents = Nothing
            _Utility.ReleaseObject(EnvironmentEvents.DebuggerEvents)
            EnvironmentEvents.DebuggerEvents = Nothing

            'ApplicationObject
            _Utility.ReleaseObject(_ApplicationObjects.DTE)
            _ApplicationObjects.DTE = Nothing

        End Sub

        Public Sub Startup()

            ' Runs before any event source is fetched, so code placed in StartupHelper cannot rely
            ' on EnvironmentEvents or the DTE object yet.
            StartupHelper()

            'EnvironmentEvents
            Dim objEventSource As Object
            ' Each field is assigned only when the site actually returns a source. For example, if
            ' the site returns Nothing for "FindEvents", EnvironmentEvents.FindEvents keeps
            ' whatever value it already held.
            objEventSource = m_pSite.GetEventSourceInstance("EnvironmentEvents", "DTEEvents")
            If Not objEventSource Is Nothing Then
                EnvironmentEvents.DTEEvents = CType(objEventSource, EnvDTE.DTEEvents)
                objEventSource = Nothing
            End If
            objEventSource = m_pSite.GetEventSourceInstance("EnvironmentEvents", "DocumentEvents")
            If Not objEventSource Is Nothing Then
                EnvironmentEvents.DocumentEvents = CType(objEventSource, EnvDTE.DocumentEvents)
                objEventSource = Nothing
            End If
            objEventSource = m_pSite.GetEventSourceInstance("EnvironmentEvents", "WindowEvents")
            If Not objEventSource Is Nothing Then
                EnvironmentEvents.WindowEvents = CType(objEventSource, EnvDTE.WindowEvents)
                objEventSource = Nothing
            End If
            objEventSource = m_pSite.GetEventSourceInstance("EnvironmentEvents", "TaskListEvents")
            If Not objEventSource Is Nothing Then
                EnvironmentEvents.TaskListEvents = CType(objEventSource, EnvDTE.TaskListEvents)
                objEventSource = Nothing
            End If
            objEventSource = m_pSite.GetEventSourceInstance("EnvironmentEvents", "FindEvents")
            If Not objEventSource Is Nothing Then
                EnvironmentEvents.FindEvents = CType(objEventSource, EnvDTE.FindEvents)
                objEventSource = Nothing
            End If
            objEventSource = m_pSite.GetEventSourceInstance("EnvironmentEvents", "OutputWindowEvents")
            If Not objEventSource Is Nothing Then
                EnvironmentEvents.OutputWindowEvents = CType(objEventSource, EnvDTE.OutputWindowEvents)
                objEventSource = Nothing
            End If
            objEventSource = m_pSite.GetEventSourceInstance("EnvironmentEvents", "SelectionEvents")
            If Not objEventSource Is Nothing Then
                EnvironmentEvents.SelectionEvents = CType(objEventSource, EnvDTE.SelectionEvents)
                objEventSource = Nothing
            End If
            objEventSource = m_pSite.GetEventSourceInstance("EnvironmentEvents", "SolutionItemsEvents")
            If Not objEventSource Is Nothing Then
                ' SolutionItemsEvents and MiscFilesEvents are requested under different names but
                ' are both cast to ProjectItemsEvents.
                EnvironmentEvents.SolutionItemsEvents = CType(objEventSource, EnvDTE.ProjectItemsEvents)
                objEventSource = Nothing
            End If
            objEventSource = m_pSite.GetEventSourceInstance("EnvironmentEvents", "MiscFilesEvents")
            If Not objEventSource Is Nothing Then
                EnvironmentEvents.MiscFilesEvents = CType(objEventSource, EnvDTE.ProjectItemsEvents)
                objEventSource = Nothing
            End If
            objEventSource = m_pSite.GetEventSourceInstance("EnvironmentEvents", "DebuggerEvents")
            If Not objEventSource Is Nothing Then
                EnvironmentEvents.DebuggerEvents = CType(objEventSource, EnvDTE.DebuggerEvents)
                objEventSource = Nothing
            End If


            'ApplicationObjects
            _ApplicationObjects.DTE = CType(m_pSite.GetGlobalInstance("DTE"), EnvDTE._DTE)

        End Sub

        ''' <summary>
        ''' The site is released before ShutdownHelper runs, so nothing after this point can fetch
        ''' sources through m_pSite.
        ''' </summary>
        Public Sub Shutdown()
            _Utility.ReleaseObject(m_pSite)
            m_pSite = Nothing

            ShutdownHelper()
        End Sub

    End Class

    Public Module _Utility

        Public Sub StopDebugging()
            ' Aborts the thread that calls it, ending whatever script code is running on that
            ' thread.
            System.Threading.Thread.CurrentThread.Abort()
        End Sub

        Private Sub ReleaseIfComObject(ByVal o As Object)
            ' Only COM wrappers are released here; ordinary managed objects pass through
            ' unchanged.
            If System.Runtime.InteropServices.Marshal.IsComObject(o) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(o)
            End If
        End Sub

        Public Sub ReleaseObject(ByVal o As Object)
            ' Any exception raised while releasing is caught and ignored, so callers never see a
            ' release failure.
            Try
                ReleaseIfComObject(o)
            Catch exc As System.Exception

            End Try
        End Sub

    End Module
End Namespace
