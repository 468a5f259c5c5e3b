' The IDE stand-in's ProjectItem: a file or folder of a project, or a file opened alone
' (Miscellaneous Files).
Public Class ProjectItem
    Implements EnvDTE.ProjectItem

    Public ReadOnly FileName As String
    Public OpenDocument As Document
    ''' <summary>The name shown, where it is not the file name (a macro project's item).</summary>
    Public ItemName As String
    Public Project As Project
    ''' <summary>The collection that holds the item, and a folder's own items.</summary>
    Public Owner, Items As ProjectItems

    Public Sub New(ByVal fileName As String)
        Me.FileName = fileName
    End Sub

    Public ReadOnly Property FileNames(ByVal index As Short) As String Implements EnvDTE.ProjectItem.FileNames
        Get
            ' The index is ignored, so every index gives the one FileName; the real FileNames
            ' takes a 1-based index into the item's files.
            Return FileName
        End Get
    End Property

    Public Property [Name]() As String Implements EnvDTE.ProjectItem.[Name]
        Get
            Return If(ItemName, System.IO.Path.GetFileName(FileName.TrimEnd(System.IO.Path.DirectorySeparatorChar)))
        End Get
        Set(ByVal value As String)
            ' Throws, unlike the real Name setter, which renames the item.
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.ProjectItem.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    ''' <summary>The code model of the item's text, in its document (opened if it is not).</summary>
    Public ReadOnly Property FileCodeModel() As EnvDTE.FileCodeModel Implements EnvDTE.ProjectItem.FileCodeModel
        Get
            ' Load adds the file to the open documents and windows, so after reading
            ' FileCodeModel, IsOpen and Document report the file open; the real IDE gives the code
            ' model without opening the file.
            Return New FileCodeModel(Load())
        End Get
    End Property

    ''' <summary>The item's open document, else the file opened in the background (not active).</summary>
    Private Function Load() As Document
        Dim doc As Document = If(OpenDocument, Ide.DocumentList.FirstOrDefault(Function(d) d.FullName = FileName))
        If doc Is Nothing Then
            doc = New Document(FileName, System.IO.File.ReadAllText(FileName))
            Ide.DocumentList.Add(doc)
            Ide.WindowList.Add(doc.Window)
        End If
        Return doc
    End Function

    ''' <summary>
    ''' ViewKind is ignored here and in IsOpen; any view kind opens or finds the same text document.
    ''' </summary>
    Public Function Open(Optional ByVal ViewKind As String = "{00000000-0000-0000-0000-000000000000}") As EnvDTE.Window Implements EnvDTE.ProjectItem.Open
        Return Load().Window
    End Function

    Public ReadOnly Property IsOpen(Optional ByVal ViewKind As String = "{FFFFFFFF-FFFF-FFFF-FFFF-FFFFFFFFFFFF}") As Boolean Implements EnvDTE.ProjectItem.IsOpen
        Get
            Return Document IsNot Nothing
        End Get
    End Property

    ''' <summary>A folder's items; a file's is an empty collection.</summary>
    Public ReadOnly Property ProjectItems() As EnvDTE.ProjectItems Implements EnvDTE.ProjectItem.ProjectItems
        Get
            If Items Is Nothing Then Items = New ProjectItems(Project, Me)
            Return Items
        End Get
    End Property

    Public ReadOnly Property Collection() As EnvDTE.ProjectItems Implements EnvDTE.ProjectItem.Collection
        Get
            Return Owner
        End Get
    End Property

    Public ReadOnly Property ContainingProject() As EnvDTE.Project Implements EnvDTE.ProjectItem.ContainingProject
        Get
            Return Project
        End Get
    End Property

    Public ReadOnly Property FileCount() As Short Implements EnvDTE.ProjectItem.FileCount
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property Document() As EnvDTE.Document Implements EnvDTE.ProjectItem.Document
        Get
            Return Ide.DocumentList.FirstOrDefault(Function(d) d.FullName = FileName)
        End Get
    End Property

    Public Function SaveAs(ByVal NewFileName As String) As Boolean Implements EnvDTE.ProjectItem.SaveAs
        Throw New NotImplementedException()
    End Function

    Public Sub Remove() Implements EnvDTE.ProjectItem.Remove
        Throw New NotImplementedException()
    End Sub

    Public Sub ExpandView() Implements EnvDTE.ProjectItem.ExpandView
        Throw New NotImplementedException()
    End Sub

    Public Sub Save(Optional ByVal FileName As String = "") Implements EnvDTE.ProjectItem.Save
        Throw New NotImplementedException()
    End Sub

    Public Sub [Delete]() Implements EnvDTE.ProjectItem.[Delete]
        Throw New NotImplementedException()
    End Sub

    Public Property IsDirty() As Boolean Implements EnvDTE.ProjectItem.IsDirty
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Properties() As EnvDTE.Properties Implements EnvDTE.ProjectItem.Properties
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Kind() As String Implements EnvDTE.ProjectItem.Kind
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Object]() As Object Implements EnvDTE.ProjectItem.[Object]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE.ProjectItem.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderNames() As Object Implements EnvDTE.ProjectItem.ExtenderNames
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID() As String Implements EnvDTE.ProjectItem.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property Saved() As Boolean Implements EnvDTE.ProjectItem.Saved
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property ConfigurationManager() As EnvDTE.ConfigurationManager Implements EnvDTE.ProjectItem.ConfigurationManager
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property SubProject() As EnvDTE.Project Implements EnvDTE.ProjectItem.SubProject
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class
