Partial Public Class Document

    Public Sub PrintOut() Implements EnvDTE.Document.PrintOut
        Throw New NotImplementedException()
    End Sub

End Class
