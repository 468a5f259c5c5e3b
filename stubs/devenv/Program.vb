' The plain stand-in for the IDE (devenv.exe): it opens the files and projects named on its command
' line, runs each /command through DTE.ExecuteCommand, and prints what the IDE would be showing.
Public Module Program
    <STAThread()>
    Public Function Main(ByVal args As String()) As Integer
        Ide.Start()
        Dim failed As Boolean = False
        Dim i As Integer = 0
        While i < args.Length
            Dim arg As String = args(i)
            Try
                If arg.Equals("/command", StringComparison.OrdinalIgnoreCase) AndAlso i + 1 < args.Length Then
                    i += 1
                    Dim line As String = args(i).Trim()
                    Dim space As Integer = line.IndexOf(" "c)
                    If space < 0 Then
                        Ide.Dte.ExecuteCommand(line)
                    Else
                        Ide.Dte.ExecuteCommand(line.Substring(0, space), line.Substring(space + 1).Trim())
                    End If
                ElseIf arg.EndsWith("proj", StringComparison.OrdinalIgnoreCase) Then
                    Ide.LoadProject(arg)
                Else
                    Ide.OpenFile(arg)
                End If
            Catch ex As Exception
                Console.WriteLine(Ide.Describe(ex))
                failed = True
                Exit While
            End Try
            i += 1
        End While
        Ide.Shutdown()
        Console.Write(Ide.Report())
        Return If(failed, 1, 0)
    End Function
End Module
