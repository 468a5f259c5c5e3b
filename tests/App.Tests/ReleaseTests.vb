' Valve.Perforce, RunMacros.RunRemote and QuickRouteMacros.UploadDevelopmentVersion through the IDE
' stand-in; the C:, D: and J: drives are folders in MacroHost.Folder (WINDRIVES).
Public Class ReleaseTests
    ''' <summary>
    ''' Writes the text at a path relative to Folder, creating parent folders first, and returns the
    ''' full path.
    ''' </summary>
    Private Shared Function Put(ByVal name As String, ByVal text As String) As String
        Dim file As String = Path.Combine(Folder, name)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllText(file, text)
        Return file
    End Function

    Private Shared Sub StartOnDrives()
        StartIde()
        ' Drive-letter paths used by the macros resolve to folders under Folder through WINDRIVES.
        Environment.SetEnvironmentVariable("WINDRIVES", Folder)
    End Sub

    <Fact>
    Public Sub PerforceEditThenRevertRestoresTheDepotTextAndAddOpensANewFile()
        StartIde()
        ' The config file in "ws" names "depot" as its root, and depot's a.cpp holds the text that
        ' revert restores.
        Put("ws/p4config", "P4ROOT=depot")
        Put("ws/depot/a.cpp", "head")
        Dim a As String = Put("ws/a.cpp", "head"), b As String = Put("ws/b.cpp", "new")
        Devenv.Ide.OpenFile(a)
        Run("Macros.Valve.Perforce.EditCurrentFile")
        ' This change, made after the checkout, is what revert discards.
        IO.File.WriteAllText(a, "changed")
        Run("Macros.Valve.Perforce.RevertCurrentFile")
        Assert.Equal("head", IO.File.ReadAllText(a))
        Devenv.Ide.OpenFile(b)
        ' b.cpp has no depot copy, so the edit is refused with this message, and "OK" closes it.
        Assert.Contains(b & " - file(s) not on client.", Shown("Macros.Valve.Perforce.EditCurrentFile", "OK"))
        Run("Macros.Valve.Perforce.AddCurrentFile")
        ' The pane gets one LF-ended line for each successful action, in order; the refused edit
        ' of b.cpp adds nothing.
        Assert.Equal(String.Format("{0} edited successfully.{2}{0} reverted successfully.{2}{1} added successfully.{2}", a, b, vbLf), Pane("Perforce"))
        Devenv.Ide.OpenFile(Put("other/c.cpp", ""))
        ' c.cpp lies outside "ws", and no folder above it holds a config file.
        Assert.Contains("Can't find p4config file above", Shown("Macros.Valve.Perforce.EditCurrentFile", "OK"))
    End Sub

    <Fact>
    Public Sub RemoteBuildShowsTheLogWithErrorsAndWarningsAsTasks()
        StartOnDrives()
        ' The project declares only the Debug and Ship configurations.
        Devenv.Ide.LoadProject(Put("App/App.csproj", "<Project><PropertyGroup><Configurations>Debug;Ship</Configurations></PropertyGroup></Project>"))
        ' With no cmd on the build host's PATH the build cannot start, and the macro ends after
        ' saying so. Should it wait for a log instead, one written later ends the wait.
        Dim pathWas As String = Environment.GetEnvironmentVariable("PATH")
        ' This PATH holds no cmd, so the build has nothing to start.
        Environment.SetEnvironmentVariable("PATH", "/usr/bin:/bin")
        Try
            Using guard As New Threading.Timer(Sub(s) Put("J:/papyrus/src/BuildVC70/s_build.txt", "never started"), Nothing, 30000, -1)
                Assert.Contains("Не получилось запустить удаленный процесс", Shown("Macros.RunMacros.RunRemote.remote_build", "OK"))
            End Using
        Finally
            Environment.SetEnvironmentVariable("PATH", pathWas)
        End Try
        ' When the build cannot start, the macro never creates its output pane.
        Assert.DoesNotContain(Devenv.Ide.OutputWindow.Panes.List, Function(p) p.Name = "Удаленная сборка")
        ' The drive-rooted part is combined under Folder, so it lands inside the test's folder.
        Dim user As String = Path.Combine(Folder, "D:/develop/locals", Environment.UserName, "papyrus")
        ' The script waits two seconds, writes its two arguments and three log lines converted to
        ' CP866, then moves the finished log into place in one step, so the log never appears
        ' half-written.
        Put(user & "/src/BuildVC70/s_build.bat", "sleep 2; printf 'Сборка %s %s\na(1) : error C1: нет\na(2) : warning C2: x\n0 error(s), 0 warning(s)\n' $1 $2 | iconv -f UTF-8 -t CP866 >s.tmp; mv s.tmp s_build.txt")
        ' The log of an earlier build, still there while this one runs, is not taken for its log.
        Put(user & "/src/BuildVC70/s_build.txt", "old build")
        Directory.CreateDirectory(Path.Combine(Folder, "J:"))
        ' J:/papyrus is a symbolic link to the user's folder, so the script and its log can be
        ' reached by both paths.
        Diagnostics.Process.Start("ln", "-s " & user & " " & Path.Combine(Folder, "J:/papyrus")).WaitForExit()
        ' Release is not one of the project's configurations, so selecting it throws.
        Assert.ThrowsAny(Of Exception)(Sub() Run("Build.SolutionConfigurations Release"))
        ' The selected configuration, Ship, is what the script receives as its second argument.
        Run("Build.SolutionConfigurations Ship")
        ' Should the script not run, a log written later ends the macro's wait, and the test fails.
        Using guard As New Threading.Timer(Sub(s) IO.File.WriteAllText(user & "/src/BuildVC70/s_build.txt", "timed out"), Nothing, 60000, -1)
            Run("Macros.RunMacros.RunRemote.remote_build")
        End Using
        ' The log appears decoded from CP866, each line preceded by a CR; its first line shows the
        ' arguments "/build" and "Ship", and the elapsed time starts with 00:00:0 because the
        ' script takes about two seconds.
        Assert.Contains(vbCr & "Сборка /build Ship" & vbCr & "a(1) : error C1: нет" & vbCr & "a(2) : warning C2: x" & vbCr & "0 error(s), 0 warning(s)" & vbCr & "ЗАТРАЧЕННОЕ ВРЕМЯ: 00:00:0", Pane("Удаленная сборка"))
        Assert.DoesNotContain("old build", Pane("Удаленная сборка"))
        ' The error line becomes a high-priority task prefixed ERROR and the warning line a medium
        ' one prefixed WARNING; the summary line gives no task.
        Assert.Equal({"High ERROR: a(1) : error C1: нет", "Medium WARNING: a(2) : warning C2: x"}, Devenv.Ide.Tasks)
    End Sub

    Private Const Trunk As String = "C:/dev/QuickRoute/trunk/"

    Private Shared Sub MakeTrunk()
        StartOnDrives()
        ' Nine projects, each with an AssemblyInfo at version 2.3.0.0.
        For Each p As String In {"GPSDeviceReaders/GarminUSBReader", "GPSDeviceReaders/PolarRS800CXReader", "Publishers/DOMAPublisher", "QuickRoute.BusinessEntities", "QuickRoute.Common", "QuickRoute.Controls", "QuickRoute.PropertyControls", "QuickRoute.Resources", "QuickRoute.UI"}
            Put(Trunk & p & "/Properties/AssemblyInfo.cs", "[assembly: AssemblyVersion(""2.3.0.0"")]" & vbLf & "[assembly: AssemblyFileVersion(""2.3.0.0"")]" & vbLf)
        Next
        ' The setup file starts with a placeholder product code and version 2.3.0.
        Put(Trunk & "QuickRoute.Setup/QuickRoute.Setup.vdproj", """ProductCode"" = ""8:{1}""" & vbLf & """ProductVersion"" = ""8:2.3.0""" & vbLf)
    End Sub

    <Fact>
    Public Sub SetNewVersionWritesEveryAssemblyInfoAndTheSetupButNotForABadVersion()
        MakeTrunk()
        Run("Macros.QuickRouteMacros.UploadDevelopmentVersion.A_SetNewVersion", "3.1.4")
        Dim infos As String() = Directory.GetFiles(Path.Combine(Folder, Trunk), "AssemblyInfo.cs", SearchOption.AllDirectories)
        ' Both attributes in each AssemblyInfo take the answer exactly as given, 3.1.4, with no
        ' fourth part added.
        Assert.All(infos, Sub(f) Assert.Equal("[assembly: AssemblyVersion(""3.1.4"")]" & vbLf & "[assembly: AssemblyFileVersion(""3.1.4"")]" & vbLf, IO.File.ReadAllText(f)))
        Dim setup As String = IO.File.ReadAllText(Path.Combine(Folder, Trunk, "QuickRoute.Setup/QuickRoute.Setup.vdproj"))
        ' The product code is replaced by a fresh upper-case GUID in braces, and the product
        ' version becomes 3.1.4.
        Assert.Matches("^""ProductCode"" = ""8:\{[0-9A-F-]{36}\}""\n""ProductVersion"" = ""8:3.1.4""\n$", setup)
        ' "3.x" makes the run throw, and neither the setup file nor any AssemblyInfo changes.
        Assert.ThrowsAny(Of Exception)(Sub() Run("Macros.QuickRouteMacros.UploadDevelopmentVersion.A_SetNewVersion", "3.x"))
        Assert.Equal(setup, IO.File.ReadAllText(Path.Combine(Folder, Trunk, "QuickRoute.Setup/QuickRoute.Setup.vdproj")))
        Assert.All(infos, Sub(f) Assert.Contains("3.1.4", IO.File.ReadAllText(f)))
    End Sub

    <Fact>
    Public Sub BuildBuildsEachProjectInDebugAndRelease()
        StartIde()
        Put("App/A.cs", "public class A { }")
        ' The project targets the highest framework version that the installed SDK supports.
        Devenv.Ide.LoadProject(Put("App/App.csproj", "<Project Sdk=""Microsoft.NET.Sdk""><PropertyGroup><TargetFramework>net$(NETCoreAppMaximumVersion)</TargetFramework></PropertyGroup></Project>"))
        Run("Macros.QuickRouteMacros.UploadDevelopmentVersion.B_Build")
        ' The two successes are the Debug and Release builds of the single project.
        Assert.EndsWith("========== Build: 2 succeeded, 0 failed ==========" & vbCrLf, Pane("Build"))
        ' A Release output exists, so one of the two builds was Release.
        Assert.Single(Directory.GetFiles(Path.Combine(Folder, "App/bin/Release"), "App.dll", SearchOption.AllDirectories))
    End Sub

    <Fact>
    Public Sub UploadSendsTheSetupAndSetsTheDevelopmentVersion()
        MakeTrunk()
        Dim exe As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/routedownloads/bin/Debug/net48/routedownloads.exe"))
        ' The server runs under mono from Folder, with its output redirected so that the test can
        ' wait for its first line.
        Dim server As Diagnostics.Process = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("mono", """" & exe & """") With {.WorkingDirectory = Folder, .UseShellExecute = False, .RedirectStandardOutput = True})
        Try
            server.StandardOutput.ReadLine() ' it listens
            ' With no setup to send, the upload fails and the page keeps the version it had.
            Assert.DoesNotContain("Succeeded!", Shown("Macros.QuickRouteMacros.UploadDevelopmentVersion.C_Upload", "OK"))
            Assert.DoesNotContain("Development version: 2.3.0", New Net.WebClient().DownloadString("http://www.routedownloads.example/quickroute/download/"))
            ' A 70000-character setup file for the second upload to send.
            Dim msi As String = Put(Trunk & "QuickRoute.Setup/Release/QuickRoute.Setup.msi", New String("m"c, 70000))
            Assert.Contains("[dialog] App: Succeeded!", Shown("Macros.QuickRouteMacros.UploadDevelopmentVersion.C_Upload", "OK"))
            Assert.Equal(IO.File.ReadAllText(msi), IO.File.ReadAllText(Path.Combine(Folder, "routedownloads/quickroute/download/QuickRoute_2.3.0.0_Setup.msi")))
            Assert.Contains("Development version: 2.3.0", New Net.WebClient().DownloadString("http://www.routedownloads.example/quickroute/download/"))
        Finally
            ' Kills the server even when an assertion has failed.
            server.Kill()
        End Try
    End Sub
End Class
