' Helpers for macros and shutdown: ending the running macro's thread, and releasing COM wrappers
' without letting errors escape.
Option Strict Off
Option Explicit On

Imports System.Threading

Namespace RunMacros
Public Module _Utility
    Sub StopDebugging()
        System.Threading.Thread.CurrentThread.Abort()
    End Sub
    Private Sub ReleaseIfComObject(ByVal o As Object)
        If System.Runtime.InteropServices.Marshal.IsComObject(o) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(o)
        End If
    End Sub
    ''' <summary>
    ''' Used by ShutdownHelper; any exception, including one for a Nothing argument, is swallowed.
    ''' </summary>
    Sub ReleaseObject(ByVal o As Object)
        Try : ReleaseIfComObject(o) : Catch ex As Exception : End Try
    End Sub
End Module
End Namespace
