' The IDE stand-in's solution: the macros IDE's macro projects, loaded project files, the selection.
Partial Public Class Solution
    ''' <summary>The projects, in the order loaded.</summary>
    Public ReadOnly List As New List(Of Project)
    Private selected As Project

    ''' <summary>The solution of the macro projects that the macros IDE shows: each subfolder of the
    ''' macros folder that holds source files (but My, the My namespace's) is a project named after
    ''' it. The macros folder is the DEVENV_MACROS environment variable's, else the src\ folder of the
    ''' repository that holds devenv.exe. The macros IDE's PublicAssemblies folder, beside devenv.exe,
    ''' is made with it.</summary>
    Public Shared Function MacroProjects() As Solution
        Dim macros As New Solution()
        IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Solution).Assembly.Location), "PublicAssemblies"))
        Dim folder As String = Environment.GetEnvironmentVariable("DEVENV_MACROS")
        If String.IsNullOrEmpty(folder) Then
            Dim dir As String = IO.Path.GetDirectoryName(GetType(Solution).Assembly.Location)
            While dir IsNot Nothing AndAlso Not IO.File.Exists(IO.Path.Combine(dir, "src", "App.vbproj"))
                dir = IO.Path.GetDirectoryName(dir)
            End While
            folder = If(dir Is Nothing, "", IO.Path.Combine(dir, "src"))
        End If
        If Not IO.Directory.Exists(folder) Then Return macros
        For Each d As String In IO.Directory.GetDirectories(IO.Path.GetFullPath(folder)).OrderBy(Function(x) x, StringComparer.OrdinalIgnoreCase)
            If IO.Path.GetFileName(d) <> "My" AndAlso Project.SourceFiles(d).Any() Then macros.List.Add(New Project(d, True))
        Next
        Return macros
    End Function

    ''' <summary>Loads a .vbproj or .csproj file as a project of this solution, the one selected.</summary>
    Public Sub AddProject(ByVal fileName As String)
        selected = New Project(fileName, False)
        List.Add(selected)
    End Sub

    ''' <summary>The projects selected in Solution Explorer.</summary>
    Public Function ActiveProjects() As Object()
        Return If(selected Is Nothing, New Object() {}, New Object() {selected})
    End Function
End Class
