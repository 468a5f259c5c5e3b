Public Class WindowConfigurations
    Implements EnvDTE.WindowConfigurations

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.WindowConfigurations.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Throw New NotImplementedException()
    End Function

    Public Function [Item](ByVal index As Object) As EnvDTE.WindowConfiguration Implements EnvDTE.WindowConfigurations.[Item]
        Throw New NotImplementedException()
    End Function

    Public Function Add(ByVal [Name] As String) As EnvDTE.WindowConfiguration Implements EnvDTE.WindowConfigurations.Add
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.WindowConfigurations.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Parent]() As EnvDTE.DTE Implements EnvDTE.WindowConfigurations.[Parent]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Count]() As Integer Implements EnvDTE.WindowConfigurations.[Count]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ActiveConfigurationName() As String Implements EnvDTE.WindowConfigurations.ActiveConfigurationName
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class WindowConfiguration
    Implements EnvDTE.WindowConfiguration

    Public Sub Apply(Optional ByVal FromCustomViews As Boolean = True) Implements EnvDTE.WindowConfiguration.Apply
        Throw New NotImplementedException()
    End Sub

    Public Sub [Delete]() Implements EnvDTE.WindowConfiguration.[Delete]
        Throw New NotImplementedException()
    End Sub

    Public Sub Update() Implements EnvDTE.WindowConfiguration.Update
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property [Name]() As String Implements EnvDTE.WindowConfiguration.[Name]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.WindowConfiguration.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Collection() As EnvDTE.WindowConfigurations Implements EnvDTE.WindowConfiguration.Collection
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class
