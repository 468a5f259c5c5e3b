using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Runtime.CompilerServices;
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
		/// <summary>
		/// Objects that are not COM objects are left alone, so passing a managed object or null
		/// does not release anything.
		/// </summary>
		private static void ReleaseIfComObject(object o)
		{
			if (Marshal.IsComObject(RuntimeHelpers.GetObjectValue(o)))
				Marshal.ReleaseComObject(RuntimeHelpers.GetObjectValue(o));
		}
		/// <summary>
		/// Any exception from the release is caught and dropped. Shutdown can therefore call this
		/// for every reference without stopping partway.
		/// </summary>
		public static void ReleaseObject(object o)
		{
			try {
				ReleaseIfComObject(RuntimeHelpers.GetObjectValue(o));
			} catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				Exception exc = ex;
				ProjectData.ClearProjectError();
			}
		}
	}
}
