/*
 * Small helpers for stopping the current thread and for releasing COM objects without letting a
 * failure escape.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Runtime.InteropServices;

namespace StyleMacros
{
	[StandardModule()]
	public sealed class _Utility
	{
		public static void StopDebugging()
		{
			System.Threading.Thread.CurrentThread.Abort();
		}
		private static void ReleaseIfComObject(object o)
		{
			// Objects that are not COM wrappers are left alone.
			if (Marshal.IsComObject(o))
				Marshal.ReleaseComObject(o);
		}
		public static void ReleaseObject(object o)
		{
			try {
				ReleaseIfComObject(o);
			} catch (Exception) {
			}
		}
	}
}
