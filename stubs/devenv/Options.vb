Partial Public Class Properties
    Implements EnvDTE.Properties

    Public Function [Item](ByVal index As Object) As EnvDTE.Property Implements EnvDTE.Properties.[Item]
        Throw New NotImplementedException()
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.Properties.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property Application() As Object Implements EnvDTE.Properties.Application
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Parent]() As Object Implements EnvDTE.Properties.[Parent]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Count]() As Integer Implements EnvDTE.Properties.[Count]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.Properties.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class [Property]
    Implements EnvDTE.Property

    Public Sub let_Value(ByVal lppvReturn As Object) Implements EnvDTE.Property.let_Value
        Throw New NotImplementedException()
    End Sub

    Public Property Value() As Object Implements EnvDTE.Property.Value
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Object)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property IndexedValue(ByVal Index1 As Object, Optional ByVal Index2 As Object = Nothing, Optional ByVal Index3 As Object = Nothing, Optional ByVal Index4 As Object = Nothing) As Object Implements EnvDTE.Property.IndexedValue
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Object)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property NumIndices() As Short Implements EnvDTE.Property.NumIndices
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Application() As Object Implements EnvDTE.Property.Application
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Parent]() As EnvDTE.Properties Implements EnvDTE.Property.[Parent]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Name]() As String Implements EnvDTE.Property.[Name]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Collection() As EnvDTE.Properties Implements EnvDTE.Property.Collection
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property [Object]() As Object Implements EnvDTE.Property.[Object]
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Object)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.Property.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class FontsAndColorsItems
    Implements EnvDTE.FontsAndColorsItems

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.FontsAndColorsItems.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Throw New NotImplementedException()
    End Function

    Public Function [Item](ByVal index As Object) As EnvDTE.ColorableItems Implements EnvDTE.FontsAndColorsItems.[Item]
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property [Count]() As Integer Implements EnvDTE.FontsAndColorsItems.[Count]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class ColorableItems
    Implements EnvDTE.ColorableItems

    Public ReadOnly Property [Name]() As String Implements EnvDTE.ColorableItems.[Name]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property Foreground() As UInteger Implements EnvDTE.ColorableItems.Foreground
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As UInteger)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Background() As UInteger Implements EnvDTE.ColorableItems.Background
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As UInteger)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Bold() As Boolean Implements EnvDTE.ColorableItems.Bold
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

End Class
