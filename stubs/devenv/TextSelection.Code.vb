' The IDE stand-in's TextSelection: SmartFormat.
Partial Public Class TextSelection

    ''' <summary>Indents the selected lines by their block depth.</summary>
    Public Sub SmartFormat() Implements EnvDTE.TextSelection.SmartFormat
        CodeSyntax.SmartFormat(Document, Top, Bottom)
    End Sub

End Class
