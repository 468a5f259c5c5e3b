' The IDE stand-in's ItemOperations: new files (ItemOperations.Project.vb adds items to projects).
Partial Public Class ItemOperations
    Implements EnvDTE.ItemOperations

    ''' <summary>
    ''' Throws in this stub, unlike Visual Studio, which opens the file and returns its window.
    ''' </summary>
    Public Function OpenFile(ByVal FileName As String, Optional ByVal ViewKind As String = "{00000000-0000-0000-0000-000000000000}") As EnvDTE.Window Implements EnvDTE.ItemOperations.OpenFile
        Throw New NotImplementedException()
    End Function

    ''' <summary>Opens a new unsaved document from the template (only text files here), named
    ''' TextFile1.txt, TextFile2.txt ... unless Name is given, as the active document.</summary>
    Public Function NewFile(Optional ByVal [Item] As String = "General\Text File", Optional ByVal [Name] As String = "", Optional ByVal ViewKind As String = "{00000000-0000-0000-0000-000000000000}") As EnvDTE.Window Implements EnvDTE.ItemOperations.NewFile
        Dim n As Integer = 1
        While Ide.DocumentList.Any(Function(d) d.FullName = "TextFile" & n & ".txt")
            n += 1
        End While
        ' ViewKind is ignored and Item is never read, so every template gives an empty text
        ' document; Visual Studio honours both.
        Dim doc As New Document(If([Name] <> "", [Name], "TextFile" & n & ".txt"), "") With {.Saved = False}
        Ide.AddDocument(doc)
        Return doc.Window
    End Function

    Public Function IsFileOpen(ByVal FileName As String, Optional ByVal ViewKind As String = "{FFFFFFFF-FFFF-FFFF-FFFF-FFFFFFFFFFFF}") As Boolean Implements EnvDTE.ItemOperations.IsFileOpen
        Throw New NotImplementedException()
    End Function

    Public Function AddExistingItem(ByVal FileName As String) As EnvDTE.ProjectItem Implements EnvDTE.ItemOperations.AddExistingItem
        Throw New NotImplementedException()
    End Function

    Public Function Navigate(Optional ByVal URL As String = "", Optional ByVal Options As EnvDTE.vsNavigateOptions = EnvDTE.vsNavigateOptions.vsNavigateOptionsDefault) As EnvDTE.Window Implements EnvDTE.ItemOperations.Navigate
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.ItemOperations.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Parent]() As EnvDTE.DTE Implements EnvDTE.ItemOperations.[Parent]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property PromptToSave() As EnvDTE.vsPromptResult Implements EnvDTE.ItemOperations.PromptToSave
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class
