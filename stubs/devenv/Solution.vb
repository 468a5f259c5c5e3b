Partial Public Class Solution
    Implements EnvDTE.Solution

    Public Function [Item](ByVal index As Object) As EnvDTE.Project Implements EnvDTE._Solution.[Item]
        Throw New NotImplementedException()
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE._Solution.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Throw New NotImplementedException()
    End Function

    Public Sub SaveAs(ByVal FileName As String) Implements EnvDTE._Solution.SaveAs
        Throw New NotImplementedException()
    End Sub

    Public Function AddFromTemplate(ByVal FileName As String, ByVal Destination As String, ByVal ProjectName As String, Optional ByVal Exclusive As Boolean = False) As EnvDTE.Project Implements EnvDTE._Solution.AddFromTemplate
        Throw New NotImplementedException()
    End Function

    Public Function AddFromFile(ByVal FileName As String, Optional ByVal Exclusive As Boolean = False) As EnvDTE.Project Implements EnvDTE._Solution.AddFromFile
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

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE._Solution.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Parent]() As EnvDTE.DTE Implements EnvDTE._Solution.[Parent]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Count]() As Integer Implements EnvDTE._Solution.[Count]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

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
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property SolutionBuild() As EnvDTE.SolutionBuild Implements EnvDTE._Solution.SolutionBuild
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Projects() As EnvDTE.Projects Implements EnvDTE._Solution.Projects
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class Projects
    Implements EnvDTE.Projects

    Public Function [Item](ByVal index As Object) As EnvDTE.Project Implements EnvDTE.Projects.[Item]
        Throw New NotImplementedException()
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.Projects.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property [Parent]() As EnvDTE.DTE Implements EnvDTE.Projects.[Parent]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Count]() As Integer Implements EnvDTE.Projects.[Count]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.Projects.DTE
        Get
            Throw New NotImplementedException()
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

    Public Sub SaveAs(ByVal NewFileName As String) Implements EnvDTE.Project.SaveAs
        Throw New NotImplementedException()
    End Sub

    Public Sub Save(Optional ByVal FileName As String = "") Implements EnvDTE.Project.Save
        Throw New NotImplementedException()
    End Sub

    Public Sub [Delete]() Implements EnvDTE.Project.[Delete]
        Throw New NotImplementedException()
    End Sub

    Public Property [Name]() As String Implements EnvDTE.Project.[Name]
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property FileName() As String Implements EnvDTE.Project.FileName
        Get
            Throw New NotImplementedException()
        End Get
    End Property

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

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.Project.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Kind() As String Implements EnvDTE.Project.Kind
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ProjectItems() As EnvDTE.ProjectItems Implements EnvDTE.Project.ProjectItems
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Properties() As EnvDTE.Properties Implements EnvDTE.Project.Properties
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property UniqueName() As String Implements EnvDTE.Project.UniqueName
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Object]() As Object Implements EnvDTE.Project.[Object]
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

    Public ReadOnly Property FullName() As String Implements EnvDTE.Project.FullName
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

    Public ReadOnly Property ConfigurationManager() As EnvDTE.ConfigurationManager Implements EnvDTE.Project.ConfigurationManager
        Get
            Throw New NotImplementedException()
        End Get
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

    Public Function [Item](ByVal index As Object) As EnvDTE.ProjectItem Implements EnvDTE.ProjectItems.[Item]
        Throw New NotImplementedException()
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.ProjectItems.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Throw New NotImplementedException()
    End Function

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
        Throw New NotImplementedException()
    End Function

    Public Function AddFromFileCopy(ByVal FilePath As String) As EnvDTE.ProjectItem Implements EnvDTE.ProjectItems.AddFromFileCopy
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property [Parent]() As Object Implements EnvDTE.ProjectItems.[Parent]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Count]() As Integer Implements EnvDTE.ProjectItems.[Count]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.ProjectItems.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Kind() As String Implements EnvDTE.ProjectItems.Kind
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ContainingProject() As EnvDTE.Project Implements EnvDTE.ProjectItems.ContainingProject
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class


Public Class ConfigurationManager
    Implements EnvDTE.ConfigurationManager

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

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.ConfigurationManager.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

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

    Public ReadOnly Property ActiveConfiguration() As EnvDTE.Configuration Implements EnvDTE.ConfigurationManager.ActiveConfiguration
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class Configuration
    Implements EnvDTE.Configuration

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.Configuration.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Collection() As EnvDTE.ConfigurationManager Implements EnvDTE.Configuration.Collection
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ConfigurationName() As String Implements EnvDTE.Configuration.ConfigurationName
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property PlatformName() As String Implements EnvDTE.Configuration.PlatformName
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

    Public ReadOnly Property References() As VSLangProj.References Implements VSLangProj.VSProject.References
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property BuildManager() As VSLangProj.BuildManager Implements VSLangProj.VSProject.BuildManager
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements VSLangProj.VSProject.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Project() As EnvDTE.Project Implements VSLangProj.VSProject.Project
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

    Public Function [Item](ByVal index As Object) As VSLangProj.Reference Implements VSLangProj.References.[Item]
        Throw New NotImplementedException()
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements VSLangProj.References.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Throw New NotImplementedException()
    End Function

    Public Function Find(ByVal bstrIdentity As String) As VSLangProj.Reference Implements VSLangProj.References.Find
        Throw New NotImplementedException()
    End Function

    Public Function Add(ByVal bstrPath As String) As VSLangProj.Reference Implements VSLangProj.References.Add
        Throw New NotImplementedException()
    End Function

    Public Function AddActiveX(ByVal bstrTypeLibGuid As String, Optional ByVal lMajorVer As Integer = 0, Optional ByVal lMinorVer As Integer = 0, Optional ByVal lLocaleId As Integer = 0, Optional ByVal bstrWrapperTool As String = "") As VSLangProj.Reference Implements VSLangProj.References.AddActiveX
        Throw New NotImplementedException()
    End Function

    Public Function AddProject(ByVal pProject As EnvDTE.Project) As VSLangProj.Reference Implements VSLangProj.References.AddProject
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements VSLangProj.References.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Parent]() As Object Implements VSLangProj.References.[Parent]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ContainingProject() As EnvDTE.Project Implements VSLangProj.References.ContainingProject
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Count]() As Integer Implements VSLangProj.References.[Count]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class Reference
    Implements VSLangProj.Reference

    Public Sub Remove() Implements VSLangProj.Reference.Remove
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements VSLangProj.Reference.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Collection() As VSLangProj.References Implements VSLangProj.Reference.Collection
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ContainingProject() As EnvDTE.Project Implements VSLangProj.Reference.ContainingProject
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Name]() As String Implements VSLangProj.Reference.[Name]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Type]() As VSLangProj.prjReferenceType Implements VSLangProj.Reference.[Type]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Identity() As String Implements VSLangProj.Reference.Identity
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Path() As String Implements VSLangProj.Reference.Path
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
