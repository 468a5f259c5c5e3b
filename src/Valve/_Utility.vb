' Holds shared helpers. StopDebugging aborts the current thread. ReleaseObject releases COM
' references, skips other objects, and swallows any exception, so ShutdownHelper continues through
' every field.
Imports System
Imports EnvDTE
Imports EnvDTE80
Imports EnvDTE90
Namespace Valve
Public Module _Utility
#Region "Debugging"
    Sub StopDebugging()
        Threading.Thread.CurrentThread.Abort()
    End Sub
#End Region 'Debugging

#Region "Release COM Object"

    Private Sub ReleaseIfComObject(ByVal o As Object)
        If Runtime.InteropServices.Marshal.IsComObject(o) Then
            Runtime.InteropServices.Marshal.ReleaseComObject(o)
        End If
    End Sub

    Public Sub ReleaseObject(ByVal o As Object)
        Try
            ReleaseIfComObject(o)
        Catch ex As Exception

        End Try
    End Sub
#End Region

End Module
End Namespace
