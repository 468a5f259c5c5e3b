' The solution and macros IDE macros (Samples.Utilities, VSEditor, MakeAddin), run through the IDE
' stand-in on projects made in the test's folder.
Public Class SolutionTests
    ''' <summary>Makes project folder name with name.vbproj and the files (each holding its own name),
    ''' loads it as the selected project and returns the project file.</summary>
    Private Shared Function LoadProject(ByVal name As String, ByVal ParamArray files As String()) As String
        Dim dir As String = Path.Combine(Folder, name)
        Directory.CreateDirectory(dir)
        For Each f As String In files
            ' Nested entries such as Sub\B.txt need their folder created first, and each file's
            ' text is its own relative path followed by a CRLF.
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(dir, f)))
            File.WriteAllText(Path.Combine(dir, f), f & vbCrLf)
        Next
        File.WriteAllText(Path.Combine(dir, name & ".vbproj"), "<Project Sdk=""Microsoft.NET.Sdk"" />")
        Devenv.Ide.LoadProject(Path.Combine(dir, name & ".vbproj"))
        ' The project file's path is returned so a caller can read it after a macro has edited it,
        ' as the add-in test does with its reference check.
        Return Path.Combine(dir, name & ".vbproj")
    End Function

    <Fact>
    Public Sub ListProjListsTheFilesIndentedByFolder()
        StartIde()
        LoadProject("P", "A.vb", Path.Combine("Sub", "B.txt"))
        Run("Macros.Samples.Utilities.ListProj")
        Dim dir As String = Path.Combine(Folder, "P") & Path.DirectorySeparatorChar
        ' With dir as Folder\P\, the expected listing is dir\Sub\, then four spaces and
        ' dir\Sub\B.txt, then dir\A.vb, each ending in CRLF: the folder comes before A.vb and its
        ' children are indented under it.
        Assert.Equal(String.Format("{0}Sub{1}{2}    {0}Sub{1}B.txt{2}{0}A.vb{2}", dir, Path.DirectorySeparatorChar, vbCrLf), Pane("List Project"))
    End Sub

    <Fact>
    Public Sub ListMacroSamplesListsModulesAndTheirMacros()
        StartIde()
        Run("Macros.Samples.Utilities.ListMacroSamples")
        ' Each module name is expected on its own line, with its macros below it indented by three
        ' spaces, and MakeAddin listed before Utilities.
        Assert.Contains("MakeAddin" & vbCrLf & "   MakeAddinFromMacroProj" & vbCrLf & "Utilities" & vbCrLf & "   AddClassicComRef" & vbCrLf, Pane("List Macros"))
        Assert.DoesNotContain("LineOrientedCommentStart", Pane("List Macros"))
    End Sub

    <Fact>
    Public Sub AddClassicComRefWrapsTheTypeLibraryAndReferencesIt()
        StartIde()
        Dim dll As String = Path.Combine(Path.GetDirectoryName(Devenv.Ide.Dte.FullName), "PublicAssemblies", "TestLib.dll")
        ' The wrapped assembly is expected in PublicAssemblies beside the IDE executable, and it
        ' is deleted first so the File.Exists check proves this run made it.
        File.Delete(dll)
        File.WriteAllText(Path.Combine(Folder, "TestLib.tlb"), "")
        Dim cwd As String = Environment.CurrentDirectory
        ' The macro runs with the test folder as current directory, and Finally restores the old
        ' one even if Run throws, so later tests are unaffected.
        Environment.CurrentDirectory = Folder
        Try
            Run("Macros.Samples.Utilities.AddClassicComRef", Path.Combine(Folder, "TestLib.tlb"), "Samples")
        Finally
            Environment.CurrentDirectory = cwd
        End Try
        Assert.True(File.Exists(dll))
        Assert.Equal(dll, Devenv.Ide.MacrosIde.Solution.Projects.Item("Samples").Object.References.Item("TestLib").Path)
        Assert.Contains("=== References added ===" & Environment.NewLine & "Samples: " & dll & Environment.NewLine, Devenv.Ide.Report())
    End Sub

    <Fact>
    Public Sub PrintItemsInSelectedProjectPrintsThePrintableFiles()
        StartIde()
        ' Before any project is loaded, the macro must answer with a message asking for one
        ' project to be selected.
        Assert.Contains("Select one project", Shown("Macros.Samples.VSEditor.PrintItemsInSelectedProject", "OK"))
        LoadProject("P", "A.vb", Path.Combine("Sub", "B.txt"), "notes")
        Run("Macros.Samples.VSEditor.PrintItemsInSelectedProject")
        Dim printed As String = Devenv.Ide.Printed.ToString()
        Assert.Contains("--- A.vb ---", printed)
        Assert.Contains("--- B.txt ---", printed)
        ' A file without an extension such as notes is not printed, while .vb and .txt files are,
        ' each headed by its bare file name.
        Assert.DoesNotContain("notes", printed)
        ' Documents opened for printing must be closed again afterwards.
        Assert.Empty(Devenv.Ide.DocumentList)
    End Sub

    <Fact>
    Public Sub MakeAddinFromMacroProjMakesTheConnectClassCallEachMacro()
        StartIde()
        Dim macros As String = Path.Combine(Folder, "macros", "MyMacros")
        Directory.CreateDirectory(macros)
        File.WriteAllText(Path.Combine(macros, "Tools.vb"), "Public Module Tools" & vbCrLf & "    Public Sub Hello()" & vbCrLf & "    End Sub" & vbCrLf & "End Module" & vbCrLf)
        File.WriteAllText(Path.Combine(macros, "Shapes.vb"), "Public Enum Kind" & vbCrLf & "    Round" & vbCrLf & "End Enum" & vbCrLf & "Public Class Shapes" & vbCrLf & "End Class" & vbCrLf)
        ' DEVENV_MACROS points at the parent of MyMacros only while the IDE starts, and it is
        ' cleared in Finally so other tests never see it.
        Environment.SetEnvironmentVariable("DEVENV_MACROS", Path.GetDirectoryName(macros))
        Try
            Devenv.Ide.Start()
        Finally
            Environment.SetEnvironmentVariable("DEVENV_MACROS", Nothing)
        End Try
        LoadProject("Empty", "A.vb")
        ' A project without Connect.vb must be refused with this message.
        Assert.Contains("Could not find the proper items", Shown("Macros.Samples.MakeAddin.MakeAddinFromMacroProj", "OK"))
        Directory.CreateDirectory(Path.Combine(Folder, "MyAddin"))
        File.WriteAllText(Path.Combine(Folder, "MyAddin", "Connect.vb"), "Public Class Connect" & vbCrLf & String.Concat({"OnConnection", "QueryStatus", "Exec"}.Select(Function(m) "    Public Sub " & m & "()" & vbCrLf & "    End Sub" & vbCrLf)) & "End Class" & vbCrLf)
        ' No files are passed because Connect.vb, with its three empty subs, already sits in
        ' Folder\MyAddin.
        Dim proj As String = LoadProject("MyAddin")
        ' The answers go to the prompts in order: Yes, then MyMacros as the macro project, then
        ' OK.
        Assert.Contains("Add-in generation complete", Shown("Macros.Samples.MakeAddin.MakeAddinFromMacroProj", "Yes", "MyMacros", "OK"))
        Dim connect As String = Text(Devenv.Ide.DocumentList.First(Function(d) d.Name = "Connect.vb"))
        Assert.Contains("Tools.Hello()", connect)
        Assert.Contains("AddNamedCommand(objAddIn, ""Hello""", connect)
        ' The command name is built as add-in name, class and macro, so Hello becomes
        ' MyAddin.Connect.Hello.
        Assert.Contains("If commandName = ""MyAddin.Connect.Hello""", connect)
        Assert.Contains("Public Sub Hello()", Text(Devenv.Ide.DocumentList.First(Function(d) d.Name = "Tools.vb")))
        ' The class's field is shared, as Exec sets it through the class name.
        Assert.Contains("Public Class Shapes" & vbLf & vbTab & "public shared DTE", Text(Devenv.Ide.DocumentList.Last(Function(d) d.Name = "Shapes.vb")))
        ' Generation must also add a Microsoft.Vsa reference to the project file that LoadProject
        ' returned.
        Assert.Contains("<Reference Include=""Microsoft.Vsa"">", File.ReadAllText(proj))
    End Sub
End Class
