using System;
using System.Runtime.CompilerServices;
using EnvDTE;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace StyleMacros
{
	/// <summary>
	/// Holds one reference per IDE event source, filled by _Startup.Startup and cleared by
	/// _Startup.ShutdownHelper. Every property below follows the same pattern.
	/// </summary>
	[StandardModule()]
	public sealed class EnvironmentEvents
	{
		
		#region  DTEEvents 

		/// <summary>
		/// ContextStatic gives each context its own copy of the field, so a value set in one
		/// context is not seen from another.
		/// </summary>
		[ContextStatic()]
		private static EnvDTE.DTEEvents _DTEEvents;

		/// <summary>
		/// Null is a valid value and means the source is not held. ShutdownHelper sets it to null
		/// after releasing the object.
		/// </summary>
		public static DTEEvents DTEEvents {
			get { return _DTEEvents; }
			// Synchronized on a static accessor locks on the type. That lock is shared by every
			// setter in this class, so only one assignment runs at a time.
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				// This runs before the new value replaces the old one, so the old source is still
				// reachable here.
				if (_DTEEvents != null) {
				}
				
				_DTEEvents = value;
				// This runs after the assignment, so only the new source is reachable here.
				if (_DTEEvents != null) {
				}
			}
		}
		#endregion
		
		#region  DocumentEvents 

		[ContextStatic()]
		private static EnvDTE.DocumentEvents _DocumentEvents;

		/// <summary>
		/// Same pattern as DTEEvents: it is filled at startup and set to null at shutdown.
		/// </summary>
		public static DocumentEvents DocumentEvents {
			get { return _DocumentEvents; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_DocumentEvents != null) {
				}
				
				_DocumentEvents = value;
				if (_DocumentEvents != null) {
				}
			}
		}
		#endregion
		
		#region  WindowEvents 

		[ContextStatic()]
		private static EnvDTE.WindowEvents _WindowEvents;

		/// <summary>
		/// Same pattern as DTEEvents: it is filled at startup and set to null at shutdown.
		/// </summary>
		public static WindowEvents WindowEvents {
			get { return _WindowEvents; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_WindowEvents != null) {
				}
				
				_WindowEvents = value;
				if (_WindowEvents != null) {
				}
			}
		}
		#endregion
		
		#region  TaskListEvents 

		[ContextStatic()]
		private static EnvDTE.TaskListEvents _TaskListEvents;

		public static TaskListEvents TaskListEvents {
			get { return _TaskListEvents; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_TaskListEvents != null) {
				}
				
				_TaskListEvents = value;
				if (_TaskListEvents != null) {
				}
			}
		}
		#endregion
		
		#region  FindEvents 

		[ContextStatic()]
		private static EnvDTE.FindEvents _FindEvents;

		public static FindEvents FindEvents {
			get { return _FindEvents; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_FindEvents != null) {
				}
				
				_FindEvents = value;
				if (_FindEvents != null) {
				}
			}
		}
		#endregion
		
		#region  OutputWindowEvents 

		[ContextStatic()]
		private static EnvDTE.OutputWindowEvents _OutputWindowEvents;

		public static OutputWindowEvents OutputWindowEvents {
			get { return _OutputWindowEvents; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_OutputWindowEvents != null) {
				}
				
				_OutputWindowEvents = value;
				if (_OutputWindowEvents != null) {
				}
			}
		}
		#endregion
		
		#region  SelectionEvents 

		[ContextStatic()]
		private static EnvDTE.SelectionEvents _SelectionEvents;

		public static SelectionEvents SelectionEvents {
			get { return _SelectionEvents; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_SelectionEvents != null) {
				}
				
				_SelectionEvents = value;
				if (_SelectionEvents != null) {
				}
			}
		}
		#endregion
		
		#region  BuildEvents 

		[ContextStatic()]
		private static EnvDTE.BuildEvents _BuildEvents;

		public static BuildEvents BuildEvents {
			get { return _BuildEvents; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_BuildEvents != null) {
				}
				
				_BuildEvents = value;
				if (_BuildEvents != null) {
				}
			}
		}
		#endregion
		
		#region  SolutionEvents 

		[ContextStatic()]
		private static EnvDTE.SolutionEvents _SolutionEvents;

		public static SolutionEvents SolutionEvents {
			get { return _SolutionEvents; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_SolutionEvents != null) {
				}
				
				_SolutionEvents = value;
				if (_SolutionEvents != null) {
				}
			}
		}
		#endregion
		
		#region  SolutionItemsEvents 

		[ContextStatic()]
		private static EnvDTE.ProjectItemsEvents _SolutionItemsEvents;

		/// <summary>
		/// The type is ProjectItemsEvents, which is shared with MiscFilesEvents. The two are kept
		/// apart only by the name used in Startup.
		/// </summary>
		public static ProjectItemsEvents SolutionItemsEvents {
			get { return _SolutionItemsEvents; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_SolutionItemsEvents != null) {
				}
				
				_SolutionItemsEvents = value;
				if (_SolutionItemsEvents != null) {
				}
			}
		}
		#endregion
		
		#region  MiscFilesEvents 

		[ContextStatic()]
		private static EnvDTE.ProjectItemsEvents _MiscFilesEvents;

		/// <summary>
		/// This shares the ProjectItemsEvents type with SolutionItemsEvents. It is filled from the
		/// "MiscFilesEvents" source name.
		/// </summary>
		public static ProjectItemsEvents MiscFilesEvents {
			get { return _MiscFilesEvents; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_MiscFilesEvents != null) {
				}
				
				_MiscFilesEvents = value;
				if (_MiscFilesEvents != null) {
				}
			}
		}
		#endregion
		
		#region  DebuggerEvents 

		[ContextStatic()]
		private static EnvDTE.DebuggerEvents _DebuggerEvents;

		/// <summary>
		/// Same pattern as DTEEvents: it is filled at startup and set to null at shutdown.
		/// </summary>
		public static DebuggerEvents DebuggerEvents {
			get { return _DebuggerEvents; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_DebuggerEvents != null) {
				}
				
				_DebuggerEvents = value;
				if (_DebuggerEvents != null) {
				}
			}
		}
		#endregion
	}
}
