' The IDE stand-in's Document: its project item.
Partial Public Class Document
    Private item As ProjectItem

    ''' <summary>The document's project item; a file opened alone belongs to Miscellaneous Files.</summary>
    Public ReadOnly Property ProjectItem() As EnvDTE.ProjectItem Implements EnvDTE.Document.ProjectItem
        Get
            If item Is Nothing Then item = New ProjectItem(FullName) With {.OpenDocument = Me}
            Return item
        End Get
    End Property
End Class
