' The IDE stand-in's EditPoint: its code model members (CodeElement, SmartFormat).
Partial Public Class EditPoint

    ''' <summary>Indents the lines from here to the point by their block depth.</summary>
    Public Sub SmartFormat(ByVal Point As EnvDTE.TextPoint) Implements EnvDTE.EditPoint.SmartFormat
        CodeSyntax.SmartFormat(Document, Offset, OffsetOf(Point))
    End Sub

    ''' <summary>The innermost code element of the kind around this point, else Nothing.</summary>
    Public ReadOnly Property CodeElement(ByVal Scope As EnvDTE.vsCMElement) As EnvDTE.CodeElement Implements EnvDTE.EditPoint.CodeElement, EnvDTE.TextPoint.CodeElement, EnvDTE.VirtualPoint.CodeElement
        Get
            Return New FileCodeModel(Document.Document).ElementAt(Offset, Scope)
        End Get
    End Property

End Class
