Partial Public Class TextSelection

    Public Sub SmartFormat() Implements EnvDTE.TextSelection.SmartFormat
        Throw New NotImplementedException()
    End Sub

End Class
