/*
 * Acts as the macro project's host object: the host hands it a site, a title and a window handle,
 * and Startup then pulls the environment event sources and the DTE object from that site into
 * EnvironmentEvents and _ApplicationObjects. Shutdown releases the site and then, through
 * ShutdownHelper, every stored COM object, clearing each holder. It also serves as the Visual
 * Basic library's host, answering parent window and title requests from the values it was given.
 */
using System;
using Microsoft.Vsa;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;
using EnvDTE;

namespace StyleMacros
{
	public class _Startup : IVbHost, IWin32Window
	{

		#region IVbHost Members
		
		public IVsaSite m_pSite;
		public string m_strTitle;
		public IntPtr m_Handle;
		public HostServices m_VBHost;
		
		public _Startup()
		{
		}


		public void SetSite(IVsaSite o)
		{
			m_pSite = o;
		}


		public void SetTitle(string str)
		{
			m_strTitle = str;
		}


		public void SetHandle(int @int)
		{
			// The handle arrives as an int and is widened to IntPtr; zero means no parent window,
			// which GetParentWindow checks.
			this.m_Handle = new IntPtr(@int);
		}


		public void PushVBHostIntoLibrary()
		{
			m_VBHost = new HostServices();
			// Makes this object the host that the Visual Basic library asks for the parent window
			// and title, so message boxes use the values given to SetHandle and SetTitle.
			HostServices.VBHost = this;
		}


		public IWin32Window GetParentWindow()
		{
			// Without a handle there is no window to own dialogs, so null is returned; otherwise
			// this object serves as the window, with Handle returning the stored value.
			if (m_Handle.Equals(IntPtr.Zero))
				return null;
			
			return this;
		}


		public string GetWindowTitle()
		{
			return m_strTitle;
		}

		#endregion
		
		#region IWin32Window Members
		
		public IntPtr Handle {
			get { return m_Handle; }
		}
		
		#endregion
		public void StartupHelper()
		{
		}


		public void ShutdownHelper()
		{
			// ReleaseObject swallows any exception, so a holder Startup never filled, or a failing
			// release, does not stop the rest; each holder is cleared right after its release so a
			// released object is not handed out again.
			_Utility.ReleaseObject(EnvironmentEvents.DTEEvents);
			EnvironmentEvents.DTEEvents = null;
			_Utility.ReleaseObject(EnvironmentEvents.DocumentEvents);
			EnvironmentEvents.DocumentEvents = null;
			_Utility.ReleaseObject(EnvironmentEvents.WindowEvents);
			EnvironmentEvents.WindowEvents = null;
			_Utility.ReleaseObject(EnvironmentEvents.TaskListEvents);
			EnvironmentEvents.TaskListEvents = null;
			_Utility.ReleaseObject(EnvironmentEvents.FindEvents);
			EnvironmentEvents.FindEvents = null;
			_Utility.ReleaseObject(EnvironmentEvents.OutputWindowEvents);
			EnvironmentEvents.OutputWindowEvents = null;
			_Utility.ReleaseObject(EnvironmentEvents.SelectionEvents);
			EnvironmentEvents.SelectionEvents = null;
			_Utility.ReleaseObject(EnvironmentEvents.BuildEvents);
			EnvironmentEvents.BuildEvents = null;
			_Utility.ReleaseObject(EnvironmentEvents.SolutionEvents);
			EnvironmentEvents.SolutionEvents = null;
			_Utility.ReleaseObject(EnvironmentEvents.SolutionItemsEvents);
			EnvironmentEvents.SolutionItemsEvents = null;
			_Utility.ReleaseObject(EnvironmentEvents.MiscFilesEvents);
			EnvironmentEvents.MiscFilesEvents = null;
			_Utility.ReleaseObject(EnvironmentEvents.DebuggerEvents);
			EnvironmentEvents.DebuggerEvents = null;
			_Utility.ReleaseObject(_ApplicationObjects.DTE);
			_ApplicationObjects.DTE = null;
		}


		/// <summary>
		/// SetSite must come first, because every lookup below goes through m_pSite and throws if
		/// it is unset.
		/// </summary>
		public void Startup()
		{
			StartupHelper();
			// A null source leaves that holder as it was; a source of another type throws
			// InvalidCastException and stops the remaining lookups, DTE included.
			object eventSource = m_pSite.GetEventSourceInstance("EnvironmentEvents", "DTEEvents");
			if (eventSource != null) {
				EnvironmentEvents.DTEEvents = (DTEEvents) eventSource;
				// Clearing eventSource means the next lookup starts from null, so an earlier source
				// is never assigned to the wrong holder.
				eventSource = null;
			}
			eventSource = m_pSite.GetEventSourceInstance("EnvironmentEvents", "DocumentEvents");
			if (eventSource != null) {
				EnvironmentEvents.DocumentEvents = (DocumentEvents) eventSource;
				eventSource = null;
			}
			eventSource = m_pSite.GetEventSourceInstance("EnvironmentEvents", "WindowEvents");
			if (eventSource != null) {
				EnvironmentEvents.WindowEvents = (WindowEvents) eventSource;
				eventSource = null;
			}
			eventSource = m_pSite.GetEventSourceInstance("EnvironmentEvents", "TaskListEvents");
			if (eventSource != null) {
				EnvironmentEvents.TaskListEvents = (TaskListEvents) eventSource;
				eventSource = null;
			}
			eventSource = m_pSite.GetEventSourceInstance("EnvironmentEvents", "FindEvents");
			if (eventSource != null) {
				EnvironmentEvents.FindEvents = (FindEvents) eventSource;
				eventSource = null;
			}
			eventSource = m_pSite.GetEventSourceInstance("EnvironmentEvents", "OutputWindowEvents");
			if (eventSource != null) {
				EnvironmentEvents.OutputWindowEvents = (OutputWindowEvents) eventSource;
				eventSource = null;
			}
			eventSource = m_pSite.GetEventSourceInstance("EnvironmentEvents", "SelectionEvents");
			if (eventSource != null) {
				EnvironmentEvents.SelectionEvents = (SelectionEvents) eventSource;
				eventSource = null;
			}
			eventSource = m_pSite.GetEventSourceInstance("EnvironmentEvents", "BuildEvents");
			if (eventSource != null) {
				EnvironmentEvents.BuildEvents = (BuildEvents) eventSource;
				eventSource = null;
			}
			eventSource = m_pSite.GetEventSourceInstance("EnvironmentEvents", "SolutionEvents");
			if (eventSource != null) {
				EnvironmentEvents.SolutionEvents = (SolutionEvents) eventSource;
				eventSource = null;
			}
			eventSource = m_pSite.GetEventSourceInstance("EnvironmentEvents", "SolutionItemsEvents");
			if (eventSource != null) {
				EnvironmentEvents.SolutionItemsEvents = (ProjectItemsEvents) eventSource;
				eventSource = null;
			}
			eventSource = m_pSite.GetEventSourceInstance("EnvironmentEvents", "MiscFilesEvents");
			if (eventSource != null) {
				EnvironmentEvents.MiscFilesEvents = (ProjectItemsEvents) eventSource;
				eventSource = null;
			}
			eventSource = m_pSite.GetEventSourceInstance("EnvironmentEvents", "DebuggerEvents");
			if (eventSource != null) {
				EnvironmentEvents.DebuggerEvents = (DebuggerEvents) eventSource;
				eventSource = null;
			}
			// DTE is fetched last, so StyleManager's entry points, which read it, cannot work
			// until this step has run.
			_ApplicationObjects.DTE = (_DTE) m_pSite.GetGlobalInstance("DTE");
		}


		public void Shutdown()
		{
			// The site is released and cleared before the event objects and DTE, so Startup cannot
			// run again without a new SetSite.
			_Utility.ReleaseObject(m_pSite);
			m_pSite = null;
			ShutdownHelper();
		}
	}
}
