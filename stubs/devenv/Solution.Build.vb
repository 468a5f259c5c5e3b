' The IDE stand-in's Build.BatchBuild: the solution's projects built with the .NET SDK's `dotnet build`;
' and the solution configuration that Build.SolutionConfigurations chooses.
Partial Public Class Solution
    ''' <summary>The solution configuration, each project's active configuration.</summary>
    Public ActiveConfiguration As String = "Debug"

    ''' <summary>Build.SolutionConfigurations name: the configuration box, among the projects' configurations.</summary>
    Public Sub ChooseConfiguration(ByVal name As String)
        Dim found As String = List.SelectMany(Function(p) p.ConfigurationNames()).FirstOrDefault(Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase))
        If found Is Nothing Then Throw New ArgumentException("The solution has no configuration """ & name & """.")
        ActiveConfiguration = found
        Ide.Setting("Solution configuration", found)
    End Sub

    ''' <summary>Build.BatchBuild: each project in Debug and Release, output in the "Build" pane.</summary>
    Public Sub BatchBuild()
        Dim panes As EnvDTE.OutputWindowPanes = Ide.OutputWindow.OutputWindowPanes
        Dim pane As EnvDTE.OutputWindowPane = panes.Cast(Of EnvDTE.OutputWindowPane)().FirstOrDefault(Function(p) p.Name = "Build")
        If pane Is Nothing Then pane = panes.Add("Build")
        pane.Activate()
        Dim succeeded As Integer = 0, failed As Integer = 0
        For Each proj As EnvDTE.Project In Ide.Dte.Solution.Projects
            For Each config As String In {"Debug", "Release"}
                pane.OutputString("------ Build started: Project: " & proj.Name & ", Configuration: " & config & " ------" & vbCrLf)
                Dim info As New Diagnostics.ProcessStartInfo("dotnet", "build """ & proj.FullName & """ -c " & config) With {
                    .UseShellExecute = False, .RedirectStandardOutput = True}
                Using build As Diagnostics.Process = Diagnostics.Process.Start(info)
                    pane.OutputString(build.StandardOutput.ReadToEnd())
                    build.WaitForExit()
                    If build.ExitCode = 0 Then succeeded += 1 Else failed += 1
                End Using
            Next
        Next
        pane.OutputString(String.Format("========== Build: {0} succeeded, {1} failed ==========", succeeded, failed) & vbCrLf)
    End Sub
End Class
