Partial Public Class ItemOperations

    Public Function AddNewItem(Optional ByVal [Item] As String = "General\Text File", Optional ByVal [Name] As String = "") As EnvDTE.ProjectItem Implements EnvDTE.ItemOperations.AddNewItem
        Throw New NotImplementedException()
    End Function

End Class
