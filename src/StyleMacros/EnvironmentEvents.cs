/*
 * Holds one per-context slot for each of the twelve environment event objects the macro host can
 * hand out: DTE, document, window, task list, find, output window, selection, build, solution,
 * solution items, misc files and debugger. _Startup.Startup fills the slots it can get from the
 * site, and _Startup.ShutdownHelper releases each one and sets it back to null. A slot is
 * therefore null before startup, after shutdown, or when the site returned no source for it.
 * Readers go through the static properties, and the class itself does nothing with the objects.
 */
using System;
using System.Runtime.CompilerServices;
using EnvDTE;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace StyleMacros
{
	[StandardModule()]
	public sealed class EnvironmentEvents
	{
		
		#region  DTEEvents 

		/// <summary>
		/// ContextStatic gives each context its own copy of the field, so a value set in one
		/// context is not seen from another; the same holds for every slot below.
		/// </summary>
		[ContextStatic()]
		private static EnvDTE.DTEEvents _DTEEvents;

		public static DTEEvents DTEEvents {
			get { return _DTEEvents; }
			// Synchronized on a static accessor locks on the type, so the setters of all slots are
			// serialized against each other; the getter takes no lock.
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_DTEEvents = value;
			}
		}
		#endregion
		
		#region  DocumentEvents 

		[ContextStatic()]
		private static EnvDTE.DocumentEvents _DocumentEvents;

		public static DocumentEvents DocumentEvents {
			get { return _DocumentEvents; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_DocumentEvents = value;
			}
		}
		#endregion
		
		#region  WindowEvents 

		[ContextStatic()]
		private static EnvDTE.WindowEvents _WindowEvents;

		public static WindowEvents WindowEvents {
			get { return _WindowEvents; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_WindowEvents = value;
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
				_TaskListEvents = value;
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
				_FindEvents = value;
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
				_OutputWindowEvents = value;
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
				_SelectionEvents = value;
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
				_BuildEvents = value;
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
				_SolutionEvents = value;
			}
		}
		#endregion
		
		#region  SolutionItemsEvents 

		/// <summary>
		/// SolutionItemsEvents and MiscFilesEvents both hold ProjectItemsEvents, and the two slots
		/// are filled from different source names, so they must not be swapped.
		/// </summary>
		[ContextStatic()]
		private static EnvDTE.ProjectItemsEvents _SolutionItemsEvents;

		public static ProjectItemsEvents SolutionItemsEvents {
			get { return _SolutionItemsEvents; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_SolutionItemsEvents = value;
			}
		}
		#endregion
		
		#region  MiscFilesEvents 

		[ContextStatic()]
		private static EnvDTE.ProjectItemsEvents _MiscFilesEvents;

		public static ProjectItemsEvents MiscFilesEvents {
			get { return _MiscFilesEvents; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_MiscFilesEvents = value;
			}
		}
		#endregion
		
		#region  DebuggerEvents 

		[ContextStatic()]
		private static EnvDTE.DebuggerEvents _DebuggerEvents;

		public static DebuggerEvents DebuggerEvents {
			get { return _DebuggerEvents; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_DebuggerEvents = value;
			}
		}
		#endregion
	}
}
