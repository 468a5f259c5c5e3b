' The IDE stand-in's EditPoint: its find and clipboard members, which no macro calls.
Partial Public Class EditPoint

    ''' <summary>
    ''' All five members here throw NotImplementedException, while Visual Studio carries out the
    ''' copy, cut, paste, find or replace.
    ''' </summary>
    Public Sub Copy(ByVal PointOrCount As Object, Optional ByVal Append As Boolean = False) Implements EnvDTE.EditPoint.Copy
        Throw New NotImplementedException()
    End Sub

    Public Sub Cut(ByVal PointOrCount As Object, Optional ByVal Append As Boolean = False) Implements EnvDTE.EditPoint.Cut
        Throw New NotImplementedException()
    End Sub

    Public Sub Paste() Implements EnvDTE.EditPoint.Paste
        Throw New NotImplementedException()
    End Sub

    Public Function FindPattern(ByVal Pattern As String, Optional ByVal vsFindOptionsValue As Integer = 0, Optional ByRef EndPoint As EnvDTE.EditPoint = Nothing, Optional ByRef Tags As EnvDTE.TextRanges = Nothing) As Boolean Implements EnvDTE.EditPoint.FindPattern
        Throw New NotImplementedException()
    End Function

    Public Function ReplacePattern(ByVal Point As EnvDTE.TextPoint, ByVal Pattern As String, ByVal Replace As String, Optional ByVal vsFindOptionsValue As Integer = 0, Optional ByRef Tags As EnvDTE.TextRanges = Nothing) As Boolean Implements EnvDTE.EditPoint.ReplacePattern
        Throw New NotImplementedException()
    End Function

End Class
