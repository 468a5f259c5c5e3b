Partial Public Class UIHierarchy
    Implements EnvDTE.UIHierarchy

    Public Function GetItem(ByVal Names As String) As EnvDTE.UIHierarchyItem Implements EnvDTE.UIHierarchy.GetItem
        Throw New NotImplementedException()
    End Function

    Public Sub SelectUp(ByVal How As EnvDTE.vsUISelectionType, ByVal [Count] As Integer) Implements EnvDTE.UIHierarchy.SelectUp
        Throw New NotImplementedException()
    End Sub

    Public Sub SelectDown(ByVal How As EnvDTE.vsUISelectionType, ByVal [Count] As Integer) Implements EnvDTE.UIHierarchy.SelectDown
        Throw New NotImplementedException()
    End Sub

    Public Sub DoDefaultAction() Implements EnvDTE.UIHierarchy.DoDefaultAction
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.UIHierarchy.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Parent]() As EnvDTE.Window Implements EnvDTE.UIHierarchy.[Parent]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property UIHierarchyItems() As EnvDTE.UIHierarchyItems Implements EnvDTE.UIHierarchy.UIHierarchyItems
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property SelectedItems() As Object Implements EnvDTE.UIHierarchy.SelectedItems
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class UIHierarchyItems
    Implements EnvDTE.UIHierarchyItems

    Public Function [Item](ByVal index As Object) As EnvDTE.UIHierarchyItem Implements EnvDTE.UIHierarchyItems.[Item]
        Throw New NotImplementedException()
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.UIHierarchyItems.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.UIHierarchyItems.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Parent]() As Object Implements EnvDTE.UIHierarchyItems.[Parent]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Count]() As Integer Implements EnvDTE.UIHierarchyItems.[Count]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property Expanded() As Boolean Implements EnvDTE.UIHierarchyItems.Expanded
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

End Class

Public Class UIHierarchyItem
    Implements EnvDTE.UIHierarchyItem

    Public Sub [Select](ByVal How As EnvDTE.vsUISelectionType) Implements EnvDTE.UIHierarchyItem.[Select]
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.UIHierarchyItem.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Collection() As EnvDTE.UIHierarchyItems Implements EnvDTE.UIHierarchyItem.Collection
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Name]() As String Implements EnvDTE.UIHierarchyItem.[Name]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property UIHierarchyItems() As EnvDTE.UIHierarchyItems Implements EnvDTE.UIHierarchyItem.UIHierarchyItems
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Object]() As Object Implements EnvDTE.UIHierarchyItem.[Object]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IsSelected() As Boolean Implements EnvDTE.UIHierarchyItem.IsSelected
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class
