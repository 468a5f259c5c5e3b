Partial Public Class Find2
    Implements EnvDTE80.Find2

    Public Function Execute() As EnvDTE.vsFindResult Implements EnvDTE80.Find2.Execute, EnvDTE.Find.Execute
        Throw New NotImplementedException()
    End Function

    Public Function FindReplace(ByVal Action As EnvDTE.vsFindAction, ByVal FindWhat As String, Optional ByVal vsFindOptionsValue As Integer = 0, Optional ByVal ReplaceWith As String = "", Optional ByVal Target As EnvDTE.vsFindTarget = EnvDTE.vsFindTarget.vsFindTargetCurrentDocument, Optional ByVal SearchPath As String = "", Optional ByVal FilesOfType As String = "", Optional ByVal ResultsLocation As EnvDTE.vsFindResultsLocation = EnvDTE.vsFindResultsLocation.vsFindResults1) As EnvDTE.vsFindResult Implements EnvDTE80.Find2.FindReplace, EnvDTE.Find.FindReplace
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE80.Find2.DTE, EnvDTE.Find.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Parent]() As EnvDTE.DTE Implements EnvDTE80.Find2.[Parent], EnvDTE.Find.[Parent]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property Action() As EnvDTE.vsFindAction Implements EnvDTE80.Find2.Action, EnvDTE.Find.Action
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As EnvDTE.vsFindAction)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property FindWhat() As String Implements EnvDTE80.Find2.FindWhat, EnvDTE.Find.FindWhat
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property MatchCase() As Boolean Implements EnvDTE80.Find2.MatchCase, EnvDTE.Find.MatchCase
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property MatchWholeWord() As Boolean Implements EnvDTE80.Find2.MatchWholeWord, EnvDTE.Find.MatchWholeWord
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property MatchInHiddenText() As Boolean Implements EnvDTE80.Find2.MatchInHiddenText, EnvDTE.Find.MatchInHiddenText
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Backwards() As Boolean Implements EnvDTE80.Find2.Backwards, EnvDTE.Find.Backwards
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property SearchSubfolders() As Boolean Implements EnvDTE80.Find2.SearchSubfolders, EnvDTE.Find.SearchSubfolders
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property KeepModifiedDocumentsOpen() As Boolean Implements EnvDTE80.Find2.KeepModifiedDocumentsOpen, EnvDTE.Find.KeepModifiedDocumentsOpen
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property PatternSyntax() As EnvDTE.vsFindPatternSyntax Implements EnvDTE80.Find2.PatternSyntax, EnvDTE.Find.PatternSyntax
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As EnvDTE.vsFindPatternSyntax)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property ReplaceWith() As String Implements EnvDTE80.Find2.ReplaceWith, EnvDTE.Find.ReplaceWith
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Target() As EnvDTE.vsFindTarget Implements EnvDTE80.Find2.Target, EnvDTE.Find.Target
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As EnvDTE.vsFindTarget)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property SearchPath() As String Implements EnvDTE80.Find2.SearchPath, EnvDTE.Find.SearchPath
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property FilesOfType() As String Implements EnvDTE80.Find2.FilesOfType, EnvDTE.Find.FilesOfType
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property ResultsLocation() As EnvDTE.vsFindResultsLocation Implements EnvDTE80.Find2.ResultsLocation, EnvDTE.Find.ResultsLocation
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As EnvDTE.vsFindResultsLocation)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property WaitForFindToComplete() As Boolean Implements EnvDTE80.Find2.WaitForFindToComplete
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

End Class

Partial Public Class Find2
    ''' <summary>Edit.Find: the Find dialog with the current options (written by the Find part).</summary>
    Public Sub ShowFind(ByVal args As String)
        Throw New NotImplementedException()
    End Sub
End Class
