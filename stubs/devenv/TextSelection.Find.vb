Partial Public Class TextSelection

    Public Sub Copy() Implements EnvDTE.TextSelection.Copy
        Throw New NotImplementedException()
    End Sub

    Public Sub Cut() Implements EnvDTE.TextSelection.Cut
        Throw New NotImplementedException()
    End Sub

    Public Sub Paste() Implements EnvDTE.TextSelection.Paste
        Throw New NotImplementedException()
    End Sub

    Public Function FindPattern(ByVal Pattern As String, ByVal vsFindOptionsValue As Integer, ByRef Tags As EnvDTE.TextRanges) As Boolean Implements EnvDTE.TextSelection.FindPattern
        Throw New NotImplementedException()
    End Function

    Public Function ReplacePattern(ByVal Pattern As String, ByVal Replace As String, ByVal vsFindOptionsValue As Integer, ByRef Tags As EnvDTE.TextRanges) As Boolean Implements EnvDTE.TextSelection.ReplacePattern
        Throw New NotImplementedException()
    End Function

    Public Function FindText(ByVal Pattern As String, Optional ByVal vsFindOptionsValue As Integer = 0) As Boolean Implements EnvDTE.TextSelection.FindText
        Throw New NotImplementedException()
    End Function

    Public Function ReplaceText(ByVal Pattern As String, ByVal Replace As String, Optional ByVal vsFindOptionsValue As Integer = 0) As Boolean Implements EnvDTE.TextSelection.ReplaceText
        Throw New NotImplementedException()
    End Function

End Class
