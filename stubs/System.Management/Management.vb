' Stand-in for System.Management, whose Mono build throws NotImplementedException: the members
' RunRemote calls. Win32_Process.Create starts the command line on this machine, which stands in
' for the build host, in the given folder.
Imports System.Collections.Generic

Namespace System.Management
    Public Class ManagementBaseObject
        Private ReadOnly values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Sub SetPropertyValue(ByVal propertyName As String, ByVal propertyValue As Object)
            values(propertyName) = propertyValue
        End Sub

        Public Function GetPropertyValue(ByVal propertyName As String) As Object
            Dim value As Object = Nothing
            values.TryGetValue(propertyName, value)
            Return value
        End Function
    End Class

    Public Class ManagementClass
        Inherits ManagementBaseObject
        Private ReadOnly className As String

        Public Sub New(ByVal scope As String, ByVal className As String, ByVal options As Object)
            If Not scope.StartsWith("\\") OrElse Not scope.EndsWith("\root\cimv2", StringComparison.OrdinalIgnoreCase) Then
                Throw New ManagementException("Invalid namespace " & scope)
            End If
            If Not String.Equals(className, "Win32_Process", StringComparison.OrdinalIgnoreCase) Then
                Throw New ManagementException("Not found " & className)
            End If
            Me.className = className
        End Sub

        Public Function GetMethodParameters(ByVal methodName As String) As ManagementBaseObject
            If methodName <> "Create" Then Throw New ManagementException("Method not found " & methodName)
            Return New ManagementBaseObject()
        End Function

        ''' <summary>Win32_Process.Create: the first word of CommandLine is the program (its file
        ''' name is looked up on PATH when the Windows path does not exist here), the rest its
        ''' arguments; it runs in CurrentDirectory and is not waited for.</summary>
        Public Function InvokeMethod(ByVal methodName As String, ByVal inParameters As ManagementBaseObject, ByVal options As Object) As ManagementBaseObject
            GetMethodParameters(methodName)
            Dim commandLine As String = CStr(inParameters.GetPropertyValue("CommandLine")).Trim()
            Dim split As Integer = commandLine.IndexOf(" "c)
            Dim program As String = If(split < 0, commandLine, commandLine.Substring(0, split))
            Dim arguments As String = If(split < 0, "", commandLine.Substring(split + 1))
            If Not IO.File.Exists(program) Then program = IO.Path.GetFileName(program.Replace("\"c, "/"c))
            ' Mono splits Arguments as a shell does, so each backslash of the Windows command line is
            ' doubled to reach the program as it was written.
            Dim info As New Diagnostics.ProcessStartInfo(program, arguments.Replace("\", "\\"))
            info.UseShellExecute = False
            Dim folder As Object = inParameters.GetPropertyValue("CurrentDirectory")
            If folder IsNot Nothing Then info.WorkingDirectory = CStr(folder)
            Dim started As Diagnostics.Process = Diagnostics.Process.Start(info)
            Dim result As New ManagementBaseObject()
            result.SetPropertyValue("ProcessId", started.Id)
            result.SetPropertyValue("ReturnValue", 0)
            Return result
        End Function
    End Class

    Public Class ManagementException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace
