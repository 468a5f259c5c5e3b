' The IDE stand-in's ItemOperations: new items added to the selected project.
Partial Public Class ItemOperations

    ''' <summary>Writes a file made from the template ("...\Module", else empty) into the
    ''' selected project's folder, adds it to the project and opens it.</summary>
    Public Function AddNewItem(Optional ByVal [Item] As String = "General\Text File", Optional ByVal [Name] As String = "") As EnvDTE.ProjectItem Implements EnvDTE.ItemOperations.AddNewItem
        Dim selected As Object() = Ide.Dte.SolutionObject.ActiveProjects()
        If selected.Length <> 1 Then Throw New InvalidOperationException("Select one project in Solution Explorer.")
        Dim proj As Project = selected(0)
        Dim file As String = IO.Path.Combine(proj.Folder, Name)
        Dim typeName As String = IO.Path.GetFileNameWithoutExtension(Name)
        Select Case Item.Substring(Item.LastIndexOf("\"c) + 1)
            Case "Module" : IO.File.WriteAllText(file, "Module " & typeName & vbCrLf & vbCrLf & "End Module" & vbCrLf)
            Case Else : IO.File.WriteAllText(file, "")
        End Select
        Dim added As ProjectItem = CType(proj.ProjectItems, ProjectItems).Add(file)
        Ide.OpenFile(file)
        Return added
    End Function

End Class
