Imports System.Text.RegularExpressions

' The IDE stand-in's solution: projects loaded from project files or a macros folder, their items,
' configuration, and VSProject references.
Partial Public Class Solution
    Implements EnvDTE.Solution

    ''' <summary>A project by 1-based index or by name.</summary>
    Public Function [Item](ByVal index As Object) As EnvDTE.Project Implements EnvDTE._Solution.[Item]
        Return Ide.ItemOf(List, index, Function(p, name) String.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE._Solution.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Return List.ToList().GetEnumerator()
    End Function

    Public ReadOnly Property [Count]() As Integer Implements EnvDTE._Solution.[Count]
        Get
            Return List.Count
        End Get
    End Property

    Public ReadOnly Property Projects() As EnvDTE.Projects Implements EnvDTE._Solution.Projects
        Get
            Return New Projects(Me)
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE._Solution.DTE, EnvDTE._Solution.[Parent]
        Get
            Return Ide.Dte
        End Get
    End Property

    Public Sub SaveAs(ByVal FileName As String) Implements EnvDTE._Solution.SaveAs
        Throw New NotImplementedException()
    End Sub

    Public Function AddFromTemplate(ByVal FileName As String, ByVal Destination As String, ByVal ProjectName As String, Optional ByVal Exclusive As Boolean = False) As EnvDTE.Project Implements EnvDTE._Solution.AddFromTemplate
        Throw New NotImplementedException()
    End Function

    Public Function AddFromFile(ByVal FileName As String, Optional ByVal Exclusive As Boolean = False) As EnvDTE.Project Implements EnvDTE._Solution.AddFromFile
        ' Throws, unlike the real AddFromFile, which loads a project; projects join this solution
        ' only through AddProject or MacroProjects.
        Throw New NotImplementedException()
    End Function

    Public Sub Open(ByVal FileName As String) Implements EnvDTE._Solution.Open
        Throw New NotImplementedException()
    End Sub

    Public Sub Close(Optional ByVal SaveFirst As Boolean = False) Implements EnvDTE._Solution.Close
        Throw New NotImplementedException()
    End Sub

    Public Sub Remove(ByVal proj As EnvDTE.Project) Implements EnvDTE._Solution.Remove
        Throw New NotImplementedException()
    End Sub

    Public Sub Create(ByVal Destination As String, ByVal [Name] As String) Implements EnvDTE._Solution.Create
        Throw New NotImplementedException()
    End Sub

    Public Function FindProjectItem(ByVal FileName As String) As EnvDTE.ProjectItem Implements EnvDTE._Solution.FindProjectItem
        Throw New NotImplementedException()
    End Function

    Public Function ProjectItemsTemplatePath(ByVal ProjectKind As String) As String Implements EnvDTE._Solution.ProjectItemsTemplatePath
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property FileName() As String Implements EnvDTE._Solution.FileName
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Properties() As EnvDTE.Properties Implements EnvDTE._Solution.Properties
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property IsDirty() As Boolean Implements EnvDTE._Solution.IsDirty
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property TemplatePath(ByVal ProjectType As String) As String Implements EnvDTE._Solution.TemplatePath
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property FullName() As String Implements EnvDTE._Solution.FullName
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property Saved() As Boolean Implements EnvDTE._Solution.Saved
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Globals() As EnvDTE.Globals Implements EnvDTE._Solution.Globals
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property AddIns() As EnvDTE.AddIns Implements EnvDTE._Solution.AddIns
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE._Solution.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderNames() As Object Implements EnvDTE._Solution.ExtenderNames
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID() As String Implements EnvDTE._Solution.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IsOpen() As Boolean Implements EnvDTE._Solution.IsOpen
        Get
            ' Throws, though the real IsOpen reports whether a solution is loaded.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property SolutionBuild() As EnvDTE.SolutionBuild Implements EnvDTE._Solution.SolutionBuild
        Get
            ' Throws; building goes through BatchBuild and the configuration through
            ' ChooseConfiguration rather than through a SolutionBuild object as in the real IDE.
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class Projects
    Implements EnvDTE.Projects

    Private ReadOnly sln As Solution

    Public Sub New(ByVal sln As Solution)
        Me.sln = sln
    End Sub

    Public Function [Item](ByVal index As Object) As EnvDTE.Project Implements EnvDTE.Projects.[Item]
        Return sln.Item(index)
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.Projects.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Return sln.GetEnumerator()
    End Function

    Public ReadOnly Property [Count]() As Integer Implements EnvDTE.Projects.[Count]
        Get
            Return sln.Count
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.Projects.DTE, EnvDTE.Projects.[Parent]
        Get
            Return Ide.Dte
        End Get
    End Property

    Public ReadOnly Property Properties() As EnvDTE.Properties Implements EnvDTE.Projects.Properties
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Kind() As String Implements EnvDTE.Projects.Kind
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class Project
    Implements EnvDTE.Project

    ''' <summary>The project file, or a macro project's folder.</summary>
    Private ReadOnly path As String
    Public ReadOnly IsMacroProject As Boolean
    Private items As ProjectItems
    Private vsProj As VSProject

    Public Sub New(ByVal path As String, ByVal isMacroProject As Boolean)
        Me.path = path
        Me.IsMacroProject = isMacroProject
    End Sub

    ''' <summary>The folder that holds the project's items.</summary>
    Public ReadOnly Property Folder() As String
        Get
            Return If(IsMacroProject, path, System.IO.Path.GetDirectoryName(path))
        End Get
    End Property

    ''' <summary>The source files directly in a folder, by name.</summary>
    Public Shared Function SourceFiles(ByVal dir As String) As IEnumerable(Of String)
        Return System.IO.Directory.GetFiles(dir).Where(Function(f) {".vb", ".cs"}.Contains(System.IO.Path.GetExtension(f).ToLowerInvariant())).OrderBy(Function(f) f, StringComparer.OrdinalIgnoreCase)
    End Function

    ''' <summary>A macro project's built assembly: the macro assembly with types in its namespace.</summary>
    Public Function BuiltAssembly() As System.Reflection.Assembly
        Return Macros.Assemblies().FirstOrDefault(Function(a) a.GetTypes().Any(Function(t) t.Namespace = Name))
    End Function

    Public Property [Name]() As String Implements EnvDTE.Project.[Name]
        Get
            Return If(IsMacroProject, System.IO.Path.GetFileName(path), System.IO.Path.GetFileNameWithoutExtension(path))
        End Get
        Set(ByVal value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    ''' <summary>
    ''' One path serves FileName, FullName and UniqueName, while the real UniqueName is the
    ''' project's path relative to the solution folder; a macro project gives its folder here, not a
    ''' project file.
    ''' </summary>
    Public ReadOnly Property FileName() As String Implements EnvDTE.Project.FileName, EnvDTE.Project.FullName, EnvDTE.Project.UniqueName
        Get
            Return path
        End Get
    End Property

    ''' <summary>A macro project's source files, each named without its extension; else the files
    ''' and folders of the project's folder.</summary>
    Public ReadOnly Property ProjectItems() As EnvDTE.ProjectItems Implements EnvDTE.Project.ProjectItems
        Get
            If items Is Nothing Then
                items = New ProjectItems(Me, Me)
                If IsMacroProject Then
                    For Each f As String In SourceFiles(path)
                        items.Add(f).ItemName = System.IO.Path.GetFileNameWithoutExtension(f)
                    Next
                Else
                    ' Items come from the folder on disk, not from the project file's item
                    ' entries, so a file on disk that the project leaves out still appears, while
                    ' bin, obj and dot folders and the project file itself are skipped.
                    items.Fill(Folder)
                End If
            End If
            Return items
        End Get
    End Property

    Public ReadOnly Property [Object]() As Object Implements EnvDTE.Project.[Object]
        Get
            If vsProj Is Nothing Then vsProj = New VSProject(Me)
            Return vsProj
        End Get
    End Property

    ''' <summary>The configurations the project file names (its Configurations property or its
    ''' $(Configuration) conditions), else Debug and Release.</summary>
    Public Function ConfigurationNames() As List(Of String)
        Dim text As String = If(IsMacroProject OrElse Not System.IO.File.Exists(path), "", System.IO.File.ReadAllText(path))
        Dim names As New List(Of String)
        For Each m As Match In Regex.Matches(text, "<Configurations>([^<]*)</Configurations>|'\$\(Configuration\)(?:\|\$\(Platform\))?'\s*==\s*'([^|']+)")
            names.AddRange((m.Groups(1).Value & ";" & m.Groups(2).Value).Split(";"c).Select(Function(n) n.Trim()).Where(Function(n) n <> ""))
        Next
        Return If(names.Count > 0, names.Distinct().ToList(), New List(Of String) From {"Debug", "Release"})
    End Function

    Public ReadOnly Property ConfigurationManager() As EnvDTE.ConfigurationManager Implements EnvDTE.Project.ConfigurationManager
        Get
            ' A new manager on each call; only its ActiveConfiguration and DTE answer, and every
            ' other member throws.
            Return New ConfigurationManager()
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.Project.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    Public Sub SaveAs(ByVal NewFileName As String) Implements EnvDTE.Project.SaveAs
        Throw New NotImplementedException()
    End Sub

    Public Sub Save(Optional ByVal FileName As String = "") Implements EnvDTE.Project.Save
        Throw New NotImplementedException()
    End Sub

    Public Sub [Delete]() Implements EnvDTE.Project.[Delete]
        Throw New NotImplementedException()
    End Sub

    Public Property IsDirty() As Boolean Implements EnvDTE.Project.IsDirty
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Collection() As EnvDTE.Projects Implements EnvDTE.Project.Collection
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Kind() As String Implements EnvDTE.Project.Kind
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Properties() As EnvDTE.Properties Implements EnvDTE.Project.Properties
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE.Project.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderNames() As Object Implements EnvDTE.Project.ExtenderNames
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID() As String Implements EnvDTE.Project.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property Saved() As Boolean Implements EnvDTE.Project.Saved
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Globals() As EnvDTE.Globals Implements EnvDTE.Project.Globals
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ParentProjectItem() As EnvDTE.ProjectItem Implements EnvDTE.Project.ParentProjectItem
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property CodeModel() As EnvDTE.CodeModel Implements EnvDTE.Project.CodeModel
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class ProjectItems
    Implements EnvDTE.ProjectItems

    Private ReadOnly List As New List(Of ProjectItem)
    Private ReadOnly proj As Project
    Private ReadOnly owner As Object

    Public Sub New(ByVal proj As Project, ByVal owner As Object)
        Me.proj = proj
        Me.owner = owner
    End Sub

    ''' <summary>Adds the file or folder as an item of this collection.</summary>
    Public Function Add(ByVal fileName As String) As ProjectItem
        Dim item As New ProjectItem(fileName) With {.Project = proj, .Owner = Me}
        List.Add(item)
        Return item
    End Function

    ''' <summary>Adds a folder's subfolders (each with its own items) and files, but build output and
    ''' the project file.</summary>
    Public Sub Fill(ByVal dir As String)
        For Each d As String In System.IO.Directory.GetDirectories(dir).OrderBy(Function(x) x, StringComparer.OrdinalIgnoreCase)
            Dim name As String = System.IO.Path.GetFileName(d).ToLowerInvariant()
            If name = "bin" OrElse name = "obj" OrElse name.StartsWith(".") Then Continue For
            Dim folder As ProjectItem = Add(d & System.IO.Path.DirectorySeparatorChar)
            folder.Items = New ProjectItems(proj, folder)
            folder.Items.Fill(d)
        Next
        For Each f As String In System.IO.Directory.GetFiles(dir).OrderBy(Function(x) x, StringComparer.OrdinalIgnoreCase)
            If f <> proj.FileName Then Add(f)
        Next
    End Sub

    ''' <summary>An item by 1-based index or by name.</summary>
    Public Function [Item](ByVal index As Object) As EnvDTE.ProjectItem Implements EnvDTE.ProjectItems.[Item]
        Return Ide.ItemOf(List, index, Function(i, name) String.Equals(i.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.ProjectItems.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Return List.ToList().GetEnumerator()
    End Function

    Public ReadOnly Property [Parent]() As Object Implements EnvDTE.ProjectItems.[Parent]
        Get
            Return owner
        End Get
    End Property

    Public ReadOnly Property [Count]() As Integer Implements EnvDTE.ProjectItems.[Count]
        Get
            Return List.Count
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.ProjectItems.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    Public ReadOnly Property ContainingProject() As EnvDTE.Project Implements EnvDTE.ProjectItems.ContainingProject
        Get
            Return proj
        End Get
    End Property

    Public Function AddFromFile(ByVal FileName As String) As EnvDTE.ProjectItem Implements EnvDTE.ProjectItems.AddFromFile
        Throw New NotImplementedException()
    End Function

    Public Function AddFromTemplate(ByVal FileName As String, ByVal [Name] As String) As EnvDTE.ProjectItem Implements EnvDTE.ProjectItems.AddFromTemplate
        Throw New NotImplementedException()
    End Function

    Public Function AddFromDirectory(ByVal Directory As String) As EnvDTE.ProjectItem Implements EnvDTE.ProjectItems.AddFromDirectory
        Throw New NotImplementedException()
    End Function

    Public Function AddFolder(ByVal [Name] As String, Optional ByVal Kind As String = "{6BB5F8EF-4483-11D3-8BCF-00C04F8EC28C}") As EnvDTE.ProjectItem Implements EnvDTE.ProjectItems.AddFolder
        ' Throws, unlike the real AddFolder; folders appear only as Fill finds them on disk.
        Throw New NotImplementedException()
    End Function

    Public Function AddFromFileCopy(ByVal FilePath As String) As EnvDTE.ProjectItem Implements EnvDTE.ProjectItems.AddFromFileCopy
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property Kind() As String Implements EnvDTE.ProjectItems.Kind
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class


Public Class ConfigurationManager
    Implements EnvDTE.ConfigurationManager

    Public ReadOnly Property ActiveConfiguration() As EnvDTE.Configuration Implements EnvDTE.ConfigurationManager.ActiveConfiguration
        Get
            Return New Configuration()
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.ConfigurationManager.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.ConfigurationManager.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Throw New NotImplementedException()
    End Function

    Public Function [Item](ByVal index As Object, Optional ByVal Platform As String = "") As EnvDTE.Configuration Implements EnvDTE.ConfigurationManager.[Item]
        Throw New NotImplementedException()
    End Function

    Public Function ConfigurationRow(ByVal [Name] As String) As EnvDTE.Configurations Implements EnvDTE.ConfigurationManager.ConfigurationRow
        Throw New NotImplementedException()
    End Function

    Public Function AddConfigurationRow(ByVal NewName As String, ByVal ExistingName As String, ByVal Propagate As Boolean) As EnvDTE.Configurations Implements EnvDTE.ConfigurationManager.AddConfigurationRow
        Throw New NotImplementedException()
    End Function

    Public Sub DeleteConfigurationRow(ByVal [Name] As String) Implements EnvDTE.ConfigurationManager.DeleteConfigurationRow
        Throw New NotImplementedException()
    End Sub

    Public Function Platform(ByVal [Name] As String) As EnvDTE.Configurations Implements EnvDTE.ConfigurationManager.Platform
        Throw New NotImplementedException()
    End Function

    Public Function AddPlatform(ByVal NewName As String, ByVal ExistingName As String, ByVal Propagate As Boolean) As EnvDTE.Configurations Implements EnvDTE.ConfigurationManager.AddPlatform
        Throw New NotImplementedException()
    End Function

    Public Sub DeletePlatform(ByVal [Name] As String) Implements EnvDTE.ConfigurationManager.DeletePlatform
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property [Parent]() As Object Implements EnvDTE.ConfigurationManager.[Parent]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Count]() As Integer Implements EnvDTE.ConfigurationManager.[Count]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ConfigurationRowNames() As Object Implements EnvDTE.ConfigurationManager.ConfigurationRowNames
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property PlatformNames() As Object Implements EnvDTE.ConfigurationManager.PlatformNames
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property SupportedPlatforms() As Object Implements EnvDTE.ConfigurationManager.SupportedPlatforms
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class Configuration
    Implements EnvDTE.Configuration

    Public ReadOnly Property ConfigurationName() As String Implements EnvDTE.Configuration.ConfigurationName
        Get
            ' Every project reports the solution's ActiveConfiguration, whereas in the real IDE a
            ' project's active configuration can differ from the solution configuration.
            Return Ide.Dte.SolutionObject.ActiveConfiguration
        End Get
    End Property

    Public ReadOnly Property PlatformName() As String Implements EnvDTE.Configuration.PlatformName
        Get
            ' Fixed; the project file's platforms are never read, while the real PlatformName
            ' gives the project's active platform, such as x64.
            Return "Any CPU"
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.Configuration.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    Public ReadOnly Property Collection() As EnvDTE.ConfigurationManager Implements EnvDTE.Configuration.Collection
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Type]() As EnvDTE.vsConfigurationType Implements EnvDTE.Configuration.[Type]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Owner() As Object Implements EnvDTE.Configuration.Owner
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Properties() As EnvDTE.Properties Implements EnvDTE.Configuration.Properties
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IsBuildable() As Boolean Implements EnvDTE.Configuration.IsBuildable
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IsRunable() As Boolean Implements EnvDTE.Configuration.IsRunable
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IsDeployable() As Boolean Implements EnvDTE.Configuration.IsDeployable
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Object]() As Object Implements EnvDTE.Configuration.[Object]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE.Configuration.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderNames() As Object Implements EnvDTE.Configuration.ExtenderNames
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID() As String Implements EnvDTE.Configuration.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property OutputGroups() As EnvDTE.OutputGroups Implements EnvDTE.Configuration.OutputGroups
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class VSProject
    Implements VSLangProj.VSProject

    Private ReadOnly proj As Project
    Private refs As References

    Public Sub New(ByVal proj As Project)
        Me.proj = proj
    End Sub

    Public ReadOnly Property References() As VSLangProj.References Implements VSLangProj.VSProject.References
        Get
            If refs Is Nothing Then refs = New References(proj)
            Return refs
        End Get
    End Property

    Public ReadOnly Property Project() As EnvDTE.Project Implements VSLangProj.VSProject.Project
        Get
            Return proj
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements VSLangProj.VSProject.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    Public Function CreateWebReferencesFolder() As EnvDTE.ProjectItem Implements VSLangProj.VSProject.CreateWebReferencesFolder
        Throw New NotImplementedException()
    End Function

    Public Function AddWebReference(ByVal bstrUrl As String) As EnvDTE.ProjectItem Implements VSLangProj.VSProject.AddWebReference
        Throw New NotImplementedException()
    End Function

    Public Sub Refresh() Implements VSLangProj.VSProject.Refresh
        Throw New NotImplementedException()
    End Sub

    Public Sub CopyProject(ByVal bstrDestFolder As String, ByVal bstrDestUNCPath As String, ByVal copyProjectOption As VSLangProj.prjCopyProjectOption, ByVal bstrUsername As String, ByVal bstrPassword As String) Implements VSLangProj.VSProject.CopyProject
        Throw New NotImplementedException()
    End Sub

    Public Sub Exec(ByVal command As VSLangProj.prjExecCommand, ByVal bSuppressUI As Integer, ByVal varIn As Object, ByRef pVarOut As Object) Implements VSLangProj.VSProject.Exec
        Throw New NotImplementedException()
    End Sub

    Public Sub GenerateKeyPairFiles(ByVal strPublicPrivateFile As String, Optional ByVal strPublicOnlyFile As String = "0") Implements VSLangProj.VSProject.GenerateKeyPairFiles
        Throw New NotImplementedException()
    End Sub

    Public Function GetUniqueFilename(ByVal pDispatch As Object, ByVal bstrRoot As String, ByVal bstrDesiredExt As String) As String Implements VSLangProj.VSProject.GetUniqueFilename
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property BuildManager() As VSLangProj.BuildManager Implements VSLangProj.VSProject.BuildManager
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property WebReferencesFolder() As EnvDTE.ProjectItem Implements VSLangProj.VSProject.WebReferencesFolder
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property TemplatePath() As String Implements VSLangProj.VSProject.TemplatePath
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property WorkOffline() As Boolean Implements VSLangProj.VSProject.WorkOffline
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property [Imports]() As VSLangProj.Imports Implements VSLangProj.VSProject.[Imports]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Events() As VSLangProj.VSProjectEvents Implements VSLangProj.VSProject.Events
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class References
    Implements VSLangProj.References

    Private ReadOnly List As New List(Of Reference)
    Private ReadOnly proj As Project

    ''' <summary>A macro project's: the assemblies its built assembly references; else the project
    ''' file's Reference items.</summary>
    Public Sub New(ByVal proj As Project)
        Me.proj = proj
        If proj.IsMacroProject Then
            Dim built As System.Reflection.Assembly = proj.BuiltAssembly()
            If built Is Nothing Then Return
            For Each name As System.Reflection.AssemblyName In built.GetReferencedAssemblies()
                List.Add(New Reference(Me, name.Name, LocationOf(name.FullName)))
            Next
        Else
            ' Only Reference items are read, so ProjectReference items, which the real References
            ' list also shows, are left out.
            For Each r As XElement In XDocument.Load(proj.FileName).Descendants().Where(Function(e) e.Name.LocalName = "Reference")
                Dim name As String = r.@Include.Split(","c)(0).Trim()
                Dim hint As XElement = r.Elements().FirstOrDefault(Function(e) e.Name.LocalName = "HintPath")
                List.Add(New Reference(Me, name, If(hint Is Nothing, LocationOf(name), System.IO.Path.Combine(proj.Folder, hint.Value))))
            Next
        End If
    End Sub

    ''' <summary>Where the named assembly loads from, or "" where it does not.</summary>
    Private Shared Function LocationOf(ByVal assemblyName As String) As String
        Try
            ' The path comes from loading the assembly into this process, so it is the runtime's
            ' own copy, or empty where it will not load; the real Path is the file the project's
            ' build resolves.
            Return System.Reflection.Assembly.Load(assemblyName).Location
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>Adds the assembly at bstrPath (or a bare "Name.dll" the framework serves), unless a
    ''' reference of that name is there; a project file gets it as a Reference item.</summary>
    Public Function Add(ByVal bstrPath As String) As VSLangProj.Reference Implements VSLangProj.References.Add
        Dim file As String = bstrPath.Replace("\"c, System.IO.Path.DirectorySeparatorChar)
        Dim name As String = System.IO.Path.GetFileNameWithoutExtension(file)
        Dim found As Reference = List.FirstOrDefault(Function(r) String.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase))
        If found IsNot Nothing Then Return found
        If Not System.IO.Path.IsPathRooted(file) Then file = ""
        found = New Reference(Me, name, If(file = "", LocationOf(name), file))
        List.Add(found)
        Ide.ReferencesAdded.Add(proj.Name & ": " & found.Path)
        If Not proj.IsMacroProject Then
            ' The project file is rewritten at once, whereas the real Add changes the loaded
            ' project and leaves the file to be written when the project is saved.
            Dim doc As XDocument = XDocument.Load(proj.FileName)
            Dim ns As XNamespace = doc.Root.Name.Namespace
            Dim group As XElement = doc.Root.Elements(ns + "ItemGroup").FirstOrDefault(Function(g) g.Elements(ns + "Reference").Any())
            If group Is Nothing Then
                group = New XElement(ns + "ItemGroup")
                doc.Root.Add(group)
            End If
            group.Add(New XElement(ns + "Reference", New XAttribute("Include", name), If(file = "", Nothing, New XElement(ns + "HintPath", file))))
            System.IO.File.WriteAllText(proj.FileName, If(doc.Declaration Is Nothing, "", doc.Declaration.ToString() & vbCrLf) & doc.ToString() & vbCrLf)
        End If
        Return found
    End Function

    ''' <summary>A reference by 1-based index or by name.</summary>
    Public Function [Item](ByVal index As Object) As VSLangProj.Reference Implements VSLangProj.References.[Item]
        If TypeOf index Is String Then Return List.FirstOrDefault(Function(r) String.Equals(r.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
        Return List(CInt(index) - 1)
    End Function

    Public Function Find(ByVal bstrIdentity As String) As VSLangProj.Reference Implements VSLangProj.References.Find
        Return Item(bstrIdentity)
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements VSLangProj.References.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Return List.ToList().GetEnumerator()
    End Function

    Public ReadOnly Property [Count]() As Integer Implements VSLangProj.References.[Count]
        Get
            Return List.Count
        End Get
    End Property

    Public ReadOnly Property ContainingProject() As EnvDTE.Project Implements VSLangProj.References.ContainingProject
        Get
            Return proj
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements VSLangProj.References.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    Public ReadOnly Property [Parent]() As Object Implements VSLangProj.References.[Parent]
        Get
            Return proj.Object
        End Get
    End Property

    Public Function AddActiveX(ByVal bstrTypeLibGuid As String, Optional ByVal lMajorVer As Integer = 0, Optional ByVal lMinorVer As Integer = 0, Optional ByVal lLocaleId As Integer = 0, Optional ByVal bstrWrapperTool As String = "") As VSLangProj.Reference Implements VSLangProj.References.AddActiveX
        Throw New NotImplementedException()
    End Function

    Public Function AddProject(ByVal pProject As EnvDTE.Project) As VSLangProj.Reference Implements VSLangProj.References.AddProject
        ' Throws, unlike the real AddProject, which adds a project-to-project reference.
        Throw New NotImplementedException()
    End Function

End Class

Public Class Reference
    Implements VSLangProj.Reference

    Private ReadOnly refs As References
    Private ReadOnly refName, refPath As String

    Public Sub New(ByVal refs As References, ByVal name As String, ByVal path As String)
        Me.refs = refs
        refName = name
        refPath = path
    End Sub

    Public ReadOnly Property [Name]() As String Implements VSLangProj.Reference.[Name], VSLangProj.Reference.Identity
        Get
            Return refName
        End Get
    End Property

    Public ReadOnly Property Path() As String Implements VSLangProj.Reference.Path
        Get
            Return refPath
        End Get
    End Property

    Public ReadOnly Property Collection() As VSLangProj.References Implements VSLangProj.Reference.Collection
        Get
            Return refs
        End Get
    End Property

    Public ReadOnly Property ContainingProject() As EnvDTE.Project Implements VSLangProj.Reference.ContainingProject
        Get
            Return refs.ContainingProject
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements VSLangProj.Reference.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    Public Sub Remove() Implements VSLangProj.Reference.Remove
        ' Throws, unlike the real Remove, which drops the reference from its project.
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property [Type]() As VSLangProj.prjReferenceType Implements VSLangProj.Reference.[Type]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Description() As String Implements VSLangProj.Reference.Description
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Culture() As String Implements VSLangProj.Reference.Culture
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property MajorVersion() As Integer Implements VSLangProj.Reference.MajorVersion
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property MinorVersion() As Integer Implements VSLangProj.Reference.MinorVersion
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property RevisionNumber() As Integer Implements VSLangProj.Reference.RevisionNumber
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property BuildNumber() As Integer Implements VSLangProj.Reference.BuildNumber
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property StrongName() As Boolean Implements VSLangProj.Reference.StrongName
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property SourceProject() As EnvDTE.Project Implements VSLangProj.Reference.SourceProject
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property CopyLocal() As Boolean Implements VSLangProj.Reference.CopyLocal
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements VSLangProj.Reference.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderNames() As Object Implements VSLangProj.Reference.ExtenderNames
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID() As String Implements VSLangProj.Reference.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property PublicKeyToken() As String Implements VSLangProj.Reference.PublicKeyToken
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Version() As String Implements VSLangProj.Reference.Version
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class
