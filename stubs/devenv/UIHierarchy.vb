' The IDE stand-in's UIHierarchy of a tool window (Macro Explorer): items by name, each with its own items.
Partial Public Class UIHierarchy
    Implements EnvDTE.UIHierarchy

    Private ReadOnly top As New UIHierarchyItems(Nothing)

    ''' <summary>The item at a backslash-separated path of names from a top item.</summary>
    Public Function GetItem(ByVal Names As String) As EnvDTE.UIHierarchyItem Implements EnvDTE.UIHierarchy.GetItem
        Dim found As UIHierarchyItem = Nothing
        For Each part As String In Names.Split("\"c)
            found = CType(If(found Is Nothing, top, found.UIHierarchyItems), UIHierarchyItems).Item(part)
        Next
        Return found
    End Function

    Public ReadOnly Property UIHierarchyItems() As EnvDTE.UIHierarchyItems Implements EnvDTE.UIHierarchy.UIHierarchyItems
        Get
            Return top
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.UIHierarchy.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    ''' <summary>
    ''' SelectUp, SelectDown and DoDefaultAction throw in this stub, unlike EnvDTE, where they move
    ''' the selection among items and run an item's default action.
    ''' </summary>
    Public Sub SelectUp(ByVal How As EnvDTE.vsUISelectionType, ByVal [Count] As Integer) Implements EnvDTE.UIHierarchy.SelectUp
        Throw New NotImplementedException()
    End Sub

    Public Sub SelectDown(ByVal How As EnvDTE.vsUISelectionType, ByVal [Count] As Integer) Implements EnvDTE.UIHierarchy.SelectDown
        Throw New NotImplementedException()
    End Sub

    Public Sub DoDefaultAction() Implements EnvDTE.UIHierarchy.DoDefaultAction
        Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' Parent throws here, unlike EnvDTE, where it gives the tool window that holds the hierarchy.
    ''' </summary>
    Public ReadOnly Property [Parent]() As EnvDTE.Window Implements EnvDTE.UIHierarchy.[Parent]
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

    Private ReadOnly List As New List(Of UIHierarchyItem)
    Private ReadOnly owner As Object

    Public Sub New(ByVal owner As Object)
        Me.owner = owner
    End Sub

    Public Function Add(ByVal name As String) As UIHierarchyItem
        Dim item As New UIHierarchyItem(name, Me)
        List.Add(item)
        Return item
    End Function

    ''' <summary>An item by 1-based index or by name.</summary>
    Public Function [Item](ByVal index As Object) As EnvDTE.UIHierarchyItem Implements EnvDTE.UIHierarchyItems.[Item]
        Return Ide.ItemOf(List, index, Function(i, name) String.Equals(i.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.UIHierarchyItems.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Return List.GetEnumerator()
    End Function

    Public ReadOnly Property [Count]() As Integer Implements EnvDTE.UIHierarchyItems.[Count]
        Get
            Return List.Count
        End Get
    End Property

    Public ReadOnly Property [Parent]() As Object Implements EnvDTE.UIHierarchyItems.[Parent]
        Get
            Return owner
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.UIHierarchyItems.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    ''' <summary>
    ''' Expanded throws both ways here, unlike EnvDTE, where it reads or sets whether the items show
    ''' expanded.
    ''' </summary>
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

    Private ReadOnly itemName As String
    Private ReadOnly owner As UIHierarchyItems
    Private ReadOnly children As UIHierarchyItems

    Public Sub New(ByVal name As String, ByVal owner As UIHierarchyItems)
        itemName = name
        Me.owner = owner
        children = New UIHierarchyItems(Me)
    End Sub

    Public ReadOnly Property [Name]() As String Implements EnvDTE.UIHierarchyItem.[Name]
        Get
            Return itemName
        End Get
    End Property

    Public ReadOnly Property UIHierarchyItems() As EnvDTE.UIHierarchyItems Implements EnvDTE.UIHierarchyItem.UIHierarchyItems
        Get
            Return children
        End Get
    End Property

    Public ReadOnly Property Collection() As EnvDTE.UIHierarchyItems Implements EnvDTE.UIHierarchyItem.Collection
        Get
            Return owner
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.UIHierarchyItem.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    Public Sub [Select](ByVal How As EnvDTE.vsUISelectionType) Implements EnvDTE.UIHierarchyItem.[Select]
        Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' Object throws in this stub, unlike EnvDTE, where it returns the object the item stands for.
    ''' </summary>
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
