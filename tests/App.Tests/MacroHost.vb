' Test helper: starts the IDE stand-in afresh, opens files made in a folder of the test's own, and
' runs commands and macros through DTE.ExecuteCommand as devenv does.
Public Module MacroHost
    Public Folder As String

    ''' <summary>A fresh IDE with a new empty working folder, and no answers left by an earlier test.</summary>
    Public Sub StartIde()
        Devenv.Ide.Answers.Clear()
        Folder = Path.Combine(Path.GetTempPath(), "macrotest-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Devenv.Ide.Start()
    End Sub

    ''' <summary>The lines joined, each ending in CR LF.</summary>
    Public Function Lines(ByVal ParamArray text As String()) As String
        Return String.Join(vbCrLf, text) & vbCrLf
    End Function

    ''' <summary>Writes a file into the folder and opens it, caret at line 1, column 1.</summary>
    Public Function Open(ByVal name As String, ByVal text As String) As Devenv.Document
        File.WriteAllText(Path.Combine(Folder, name), text)
        Return Devenv.Ide.OpenFile(Path.Combine(Folder, name))
    End Function

    ''' <summary>Runs each command ("Name args"), answering the dialogs with answers in order.</summary>
    Public Sub Run(ByVal command As String, ByVal ParamArray answers As String())
        For Each answer As String In answers
            Devenv.Ide.Answers.Enqueue(answer)
        Next
        Dim space As Integer = command.IndexOf(" "c)
        ' Should a dialog be left unanswered, the guard cancels the open dialogs after a minute, so
        ' that the test fails rather than waits for ever.
        Using guard As New Threading.Timer(AddressOf CancelDialogs, Nothing, 60000, -1)
            If space < 0 Then
                Devenv.Ide.Dte.ExecuteCommand(command)
            Else
                Devenv.Ide.Dte.ExecuteCommand(command.Substring(0, space), command.Substring(space + 1))
            End If
        End Using
    End Sub

    Private Sub CancelDialogs(ByVal state As Object)
        Devenv.Ide.MainForm.BeginInvoke(New Windows.Forms.MethodInvoker(
            Sub()
                For Each dialog As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().Where(Function(f) f IsNot Devenv.Ide.MainForm).ToList()
                    dialog.DialogResult = Windows.Forms.DialogResult.Cancel
                Next
            End Sub))
    End Sub

    ''' <summary>Runs the command as Run does and returns what devenv printed, its dialogs among it.</summary>
    Public Function Shown(ByVal command As String, ByVal ParamArray answers As String()) As String
        Dim out As New StringWriter(), was As TextWriter = Console.Out
        Console.SetOut(out)
        Try
            Run(command, answers)
        Finally
            Console.SetOut(was)
        End Try
        Return out.ToString()
    End Function

    ''' <summary>The text of the Output pane called name.</summary>
    Public Function Pane(ByVal name As String) As String
        Return Devenv.Ide.OutputWindow.Panes.List.First(Function(p) p.Name = name).Text.ToString()
    End Function

    Public Function Text(ByVal doc As Devenv.Document) As String
        Return doc.TextDocument.Buffer.Text
    End Function
End Module
