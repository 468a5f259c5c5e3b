' Starts a batch build on a remote server through WMI, waits until the build's log file is free,
' then replays the log into a new Output window pane, turning error and warning lines into Task
' List items. The two public macros differ only in the switch they pass to run_remote_devenv. That
' method reads the active configuration, launches cmd on the server, polls the log path, replays
' it and reports elapsed time. The remote process is never waited on directly; an unlocked log
' file is the only sign that the build has finished.
Option Strict Off
Option Explicit On

Imports System
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.IO.File
Imports System.IO.StreamReader

Namespace RunMacros
Public Module RunRemote

    ''' <summary>
    ''' Win32 Sleep blocks the calling thread for the given milliseconds; it spaces out the polls of
    ''' the log.
    ''' </summary>
    Declare Sub Sleep Lib "kernel32" Alias "Sleep" (ByVal dwMilliseconds As Integer)

    Private Const serverName As String = "buildhost.example"
    Private Const cmdShell As String = "c:\windows\system32\cmd /c"
    Private Const cmdBuild As String = "s_build.bat"
    Private Const buildLog As String = "s_build.txt"
    Private Const usersRemoteDir As String = "D:\develop\locals\"
    Private Const userLocalDir As String = "J:"
    Private Const ppSubPath As String = "\papyrus\src\BuildVC70\"
    Private Const switchBuild As String = "/build"
    Private Const switchReBuild As String = "/rebuild"
    Private Const logWaitMinutes As Integer = 120

    Sub remote_build()
        run_remote_devenv(switchBuild)
    End Sub

    Sub remote_rebuild()
        run_remote_devenv(switchReBuild)
    End Sub

    ''' <summary>
    ''' Needs an open solution with at least one project, because item 1 of the 1-based Projects
    ''' collection is read outside any Try.
    ''' </summary>
    Private Sub run_remote_devenv(ByRef switch As String)
        'get user's Solution config
        Dim SolutionName As Object
        With DTE
            ' The first project's active configuration name, e.g. Debug, becomes the last argument
            ' of the remote batch command.
            SolutionName = .Solution.Projects.Item(1).ConfigurationManager.ActiveConfiguration.ConfigurationName
        End With

        Dim currentLine As String
        Dim myOutput As EnvDTE.OutputWindowPane

        Dim fileExists As Boolean
        Dim remoteOn As StreamReader
        Dim StartTimeT As Object

        Dim UserName As Object
        UserName = Environment.UserName

        'run remote build
        Dim strQuery As String
        Dim objStartup As System.Management.ManagementBaseObject
        Dim objSWbemObjectSet As System.Management.ManagementClass
        Try
            objSWbemObjectSet = New _
            System.Management.ManagementClass("\\" & serverName & "\root\cimv2", "Win32_Process", Nothing)
            objStartup = objSWbemObjectSet.GetMethodParameters("Create")
            ' For user someuser, /build and configuration Debug, this yields
            ' c:\windows\system32\cmd /c
            ' D:\develop\locals\someuser\papyrus\src\BuildVC70\s_build.bat /build Debug.
            strQuery = cmdShell & " " & usersRemoteDir & UserName & ppSubPath & cmdBuild & " " & switch & " " & SolutionName

            objStartup.SetPropertyValue("CommandLine", strQuery)
            objStartup.SetPropertyValue("CurrentDirectory", usersRemoteDir & UserName & ppSubPath)
            ' The log of an earlier build goes first, so that only this build's log ends the wait.
            Delete(userLocalDir + ppSubPath + buildLog)
            ' Taken just before launch and subtracted at the end to give the elapsed time.
            StartTimeT = Microsoft.VisualBasic.TimeOfDay
            ' Win32_Process.Create starts the process on the server and returns without waiting
            ' for the build to finish.
            objSWbemObjectSet.InvokeMethod("Create", objStartup, Nothing)
        Catch ex As Exception
            ' After a failed launch the message is shown and there is no log to wait for.
            MsgBox("Не получилось запустить удаленный процесс на " & serverName & ", потому что: " & ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Ошибка")
            Exit Sub
        End Try

        ' A new pane is added on every run, named for a build or a rebuild according to the
        ' switch.
        If switch.Equals(switchBuild) Then
            myOutput = DTE.Windows.Item(EnvDTE.Constants.vsWindowKindOutput).Object.OutputWindowPanes.Add("Удаленная" & " сборка")
        Else
            myOutput = DTE.Windows.Item(EnvDTE.Constants.vsWindowKindOutput).Object.OutputWindowPanes.Add("Удаленная" & " пересборка")
        End If
        DTE.Windows.Item(EnvDTE.Constants.vsWindowKindOutput).Activate()
        myOutput.Activate()

        myOutput.OutputString("ОЖИДАНИЕ ГОТОВНОСТИ УДАЛЕННОГО ФАЙЛА ВЫВОДА," & _
                                " ЭТО МОЖЕТ ЗАНЯТЬ НЕСКОЛЬКО МИНУТ...")
        fileExists = False
        ' Opening the log for writing works only when no other process holds it, which ends the
        ' wait. Polls every 1024 ms for at most logWaitMinutes.
        Dim waitStart As Date = Now
        While Not fileExists And Now.Subtract(waitStart).TotalMinutes < logWaitMinutes
            Dim eRemote As Exception
            Try
                ' Exists is checked first because OpenWrite would create a missing file, which
                ' would end the wait before the build had written anything.
                If Exists(userLocalDir + ppSubPath + buildLog) Then
                    OpenWrite(userLocalDir + ppSubPath + buildLog).Close()
                    fileExists = True
                End If
            Catch eRemote
                ' An I/O exception from a log still held open by the build lands here and keeps
                ' the loop polling.
                fileExists = False
            End Try
            Sleep(1024)
        End While
        ' After the timeout the method stops without reading a possibly partial log.
        If Not fileExists Then
            myOutput.OutputString(vbCr & "ФАЙЛ ВЫВОДА НЕ ПОЯВИЛСЯ ЗА " & logWaitMinutes & " МИНУТ" & vbCr)
            Exit Sub
        End If
        myOutput.OutputString("Время окончания: " & Today() & " " & TimeOfDay() & vbCr)

        'show build events
        remoteOn = New StreamReader(userLocalDir + ppSubPath + buildLog, System.Text.Encoding.GetEncoding("cp866"))
        While remoteOn.Peek >= 0
            currentLine = remoteOn.ReadLine()
            ' Fatal errors are tested first because such lines also contain " error" and would
            ' otherwise be tagged ERROR.
            If currentLine.IndexOf("fatal error") > -1 Then
                myOutput.OutputTaskItemString(currentLine & vbCr, _
                                EnvDTE.vsTaskPriority.vsTaskPriorityHigh, _
                                "FATAL", EnvDTE.vsTaskIcon.vsTaskIconSquiggle, _
                                "", 0, currentLine, True)
            ElseIf currentLine.IndexOf(" error") > -1 And currentLine.IndexOf("0 error") < 0 Then
                ' Reached for lines with " error" but not "0 error", so "c.cpp(12) : error C2065"
                ' becomes a high-priority task. A summary like "0 error(s), 2 warning(s)" skips
                ' this branch and becomes a warning.
                myOutput.OutputTaskItemString(currentLine & vbCr, _
                                EnvDTE.vsTaskPriority.vsTaskPriorityHigh, _
                                "ERROR", EnvDTE.vsTaskIcon.vsTaskIconSquiggle, _
                                "", 0, currentLine, True)
            ElseIf currentLine.IndexOf(" warning") > -1 And currentLine.IndexOf("0 warning") < 0 Then
                myOutput.OutputTaskItemString(currentLine & vbCr, _
                                EnvDTE.vsTaskPriority.vsTaskPriorityMedium, _
                                "WARNING", EnvDTE.vsTaskIcon.vsTaskIconCompile, _
                                "", 0, currentLine, True)
            Else
                myOutput.OutputString(currentLine & vbCr)
            End If
        End While
        remoteOn.Close()

        ' Measured from just before launch to the end of the replay, so it includes all the
        ' polling time.
        myOutput.OutputString("ЗАТРАЧЕННОЕ ВРЕМЯ: " & (TimeOfDay().Subtract(StartTimeT)).ToString())
    End Sub

End Module
End Namespace
