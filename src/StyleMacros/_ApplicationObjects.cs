/*
 * Holds the IDE's DTE object, one copy per context.
 */
using System;
using EnvDTE;

namespace StyleMacros
{
	
	[Microsoft.VisualBasic.CompilerServices.StandardModule()]
	public sealed class _ApplicationObjects
	{
		[ContextStatic()]
		public static _DTE DTE;
	}
}
