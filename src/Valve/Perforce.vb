' Runs Perforce command-line operations on the active IDE document and reports success in an
' Output window pane. Each of the three current-file commands hands p4.exe and the document's
' quoted path to EZRunCommand. EZRunCommand finds the executable on PATH and walks up from the
' document path until a directory containing p4config turns up. It then runs the process there and
' returns whether it exited with code zero. Failures are shown in a message box, successes are
' written to the "Perforce" pane through OutputDebugStr, and every step reads the DTE that
' _Startup.Startup stores in _ApplicationObjects.
Imports System
Imports EnvDTE
Imports EnvDTE80
Imports EnvDTE90
Imports System.Diagnostics
Imports System.IO

Namespace Valve
Public Module Perforce

#Region "Macro support functions (p4 stuff)"
    ''' <summary>
    ''' Splits PATH on semicolons and adds a backslash to any entry without a trailing separator,
    ''' then returns the first entry plus exeName that exists as a file. For example, "C:\tools"
    ''' becomes a check of "C:\tools\p4.exe". Returns "" when no entry matches.
    ''' </summary>
    Function FindInPath(ByVal exeName As String)
        Dim p4path As Object = System.Environment.GetEnvironmentVariable("Path")
        Dim paths As Object = Split(p4path, ";")
        Dim curPath As Object
        curPath = ""
        For Each curPath In paths
            If Not Right(curPath, 1) = "\" And Not Right(curPath, 1) = "/" Then
                curPath = curPath + "\"
            End If
            If System.IO.File.Exists(curPath + exeName) Then
                FindInPath = curPath + exeName
                Return FindInPath
            End If
        Next
        FindInPath = ""
    End Function
    ''' <summary>
    ''' Turns forward slashes into backslashes and cuts everything from the last backslash:
    ''' "C:\src\a.cpp" gives "C:\src", then "C:", then "" because "C:" has no backslash. That final
    ''' "" is what ends the search loop in EZRunCommand.
    ''' </summary>
    Function StripLastDir(ByVal curPath As String)
        Dim tchunk
        Dim slashIndex
        tchunk = curPath.Replace("/", "\")
        With tchunk
            slashIndex = .LastIndexOf("\")
        End With
        If slashIndex = -1 Then
            StripLastDir = ""
        Else
            StripLastDir = Left(tchunk, slashIndex)
        End If
    End Function

    'This runs the program specified by exeName with the specified arguments and start directrory
    Function EZRunCommand(ByVal exeName As String, ByVal args As String, ByVal p4StartDir As String)
        Dim exePath = FindInPath(exeName)
        If exePath = "" Then
            MsgBox("Can't find " + exeName + " in path.")
            EZRunCommand = False
            Exit Function
        End If
        
        Dim curDir = p4StartDir
        Dim p4ConfigLocation
        p4ConfigLocation = ""
        ' The walk starts at the path passed in, which may be a file: "C:\src\a.cpp\p4config" does
        ' not exist, so the next step checks "C:\src" and so on up to "C:\p4config". The loop ends
        ' when a match clears curDir or when StripLastDir returns "".
        While curDir <> ""
            If System.IO.File.Exists(curDir + "\p4config") Then
                p4ConfigLocation = curDir
                curDir = ""
            Else
                curDir = StripLastDir(curDir)
            End If
        End While
        
        If p4ConfigLocation = "" Then
            MsgBox("Can't find p4config file above " + p4StartDir)
            EZRunCommand = False
            Exit Function
        End If
        
        ' The child runs in the directory where p4config was found, with no window and only
        ' standard error captured.
        Dim pProcess = New System.Diagnostics.Process()
        pProcess.StartInfo.UseShellExecute = False
        pProcess.StartInfo.RedirectStandardError = True
        pProcess.StartInfo.Arguments = args
        pProcess.StartInfo.FileName = exePath
        pProcess.StartInfo.CreateNoWindow = True
        pProcess.StartInfo.WorkingDirectory = p4ConfigLocation
        pProcess.Start()

        ' Standard error is read to the end before WaitForExit, so the child cannot block on a
        ' full error pipe while this side waits for it to exit.
        Dim strError = pProcess.StandardError.ReadToEnd()
        pProcess.WaitForExit()
        ' A non-zero exit code shows the captured error text and returns False; zero returns True.
        If pProcess.ExitCode <> 0 Then
            MsgBox(strError)
            EZRunCommand = False
        Else
            EZRunCommand = True
        End If
        pProcess.Dispose()
    End Function

    ''' <summary>
    ''' Finds the Output window through the DTE and scans its panes, starting at index 1, for an
    ''' exact case-sensitive name match. The first match is activated and receives str plus a
    ''' newline. If no pane matches, one with that name is created and written to.
    ''' </summary>
    Sub OutputDebugStr(ByVal str As String, Optional ByVal pane As String = "Debug")
        Dim win As EnvDTE.Window
        win = _ApplicationObjects.DTE.Windows.Item(EnvDTE.Constants.vsWindowKindOutput)
        Dim outputWindow As EnvDTE.OutputWindow
        outputWindow = win.Object
        Dim outputPane As OutputWindowPane
        Dim found As Boolean = False

        For i As Integer = 1 To outputWindow.OutputWindowPanes.Count
            outputPane = outputWindow.OutputWindowPanes.Item(i)
            If String.Compare(outputPane.Name, pane) = 0 And found = False Then
                outputPane.Activate()
                outputPane.OutputString(str + Environment.NewLine)
                found = True
                Exit For
            End If
        Next

        If Not found Then
            outputPane = outputWindow.OutputWindowPanes.Add(pane)
            outputPane.Activate()
            outputPane.OutputString(str + Environment.NewLine)
        End If
    End Sub

    Sub EditCurrentFile()
        ' The path is wrapped in quotes so a path with spaces reaches p4 as one argument. The same
        ' path also serves as the start of the p4config search.
        If EZRunCommand("p4.exe", "edit """ + _ApplicationObjects.DTE.ActiveDocument.FullName + """", _ApplicationObjects.DTE.ActiveDocument.FullName) Then
            OutputDebugStr(_ApplicationObjects.DTE.ActiveDocument.FullName + " edited successfully.", "Perforce")
        End If
    End Sub
    
    Sub AddCurrentFile()
        If EZRunCommand("p4.exe", "add  """ + _ApplicationObjects.DTE.ActiveDocument.FullName + """", _ApplicationObjects.DTE.ActiveDocument.FullName) Then
            OutputDebugStr(_ApplicationObjects.DTE.ActiveDocument.FullName + " added successfully.", "Perforce")
        End If
    End Sub
    
    Sub RevertCurrentFile()
        If EZRunCommand("p4.exe", "revert  """ + _ApplicationObjects.DTE.ActiveDocument.FullName + """", _ApplicationObjects.DTE.ActiveDocument.FullName) Then
            OutputDebugStr(_ApplicationObjects.DTE.ActiveDocument.FullName + " reverted successfully.", "Perforce")
        End If
    End Sub

#End Region 'Macro support (p4 stuff)


End Module
End Namespace
