Partial Public Class EditPoint

    Public Sub SmartFormat(ByVal Point As EnvDTE.TextPoint) Implements EnvDTE.EditPoint.SmartFormat
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property CodeElement(ByVal Scope As EnvDTE.vsCMElement) As EnvDTE.CodeElement Implements EnvDTE.EditPoint.CodeElement, EnvDTE.TextPoint.CodeElement, EnvDTE.VirtualPoint.CodeElement
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class
