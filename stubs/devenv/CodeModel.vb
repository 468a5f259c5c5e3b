Partial Public Class FileCodeModel
    Implements EnvDTE.FileCodeModel

    Public Function CodeElementFromPoint(ByVal Point As EnvDTE.TextPoint, ByVal Scope As EnvDTE.vsCMElement) As EnvDTE.CodeElement Implements EnvDTE.FileCodeModel.CodeElementFromPoint
        Throw New NotImplementedException()
    End Function

    Public Function AddNamespace(ByVal [Name] As String, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeNamespace Implements EnvDTE.FileCodeModel.AddNamespace
        Throw New NotImplementedException()
    End Function

    Public Function AddClass(ByVal [Name] As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal ImplementedInterfaces As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault) As EnvDTE.CodeClass Implements EnvDTE.FileCodeModel.AddClass
        Throw New NotImplementedException()
    End Function

    Public Function AddInterface(ByVal [Name] As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault) As EnvDTE.CodeInterface Implements EnvDTE.FileCodeModel.AddInterface
        Throw New NotImplementedException()
    End Function

    Public Function AddFunction(ByVal [Name] As String, ByVal Kind As EnvDTE.vsCMFunction, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault) As EnvDTE.CodeFunction Implements EnvDTE.FileCodeModel.AddFunction
        Throw New NotImplementedException()
    End Function

    Public Function AddVariable(ByVal [Name] As String, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault) As EnvDTE.CodeVariable Implements EnvDTE.FileCodeModel.AddVariable
        Throw New NotImplementedException()
    End Function

    Public Function AddAttribute(ByVal [Name] As String, ByVal Value As String, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeAttribute Implements EnvDTE.FileCodeModel.AddAttribute
        Throw New NotImplementedException()
    End Function

    Public Function AddStruct(ByVal [Name] As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal ImplementedInterfaces As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault) As EnvDTE.CodeStruct Implements EnvDTE.FileCodeModel.AddStruct
        Throw New NotImplementedException()
    End Function

    Public Function AddEnum(ByVal [Name] As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault) As EnvDTE.CodeEnum Implements EnvDTE.FileCodeModel.AddEnum
        Throw New NotImplementedException()
    End Function

    Public Function AddDelegate(ByVal [Name] As String, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault) As EnvDTE.CodeDelegate Implements EnvDTE.FileCodeModel.AddDelegate
        Throw New NotImplementedException()
    End Function

    Public Sub Remove(ByVal Element As Object) Implements EnvDTE.FileCodeModel.Remove
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.FileCodeModel.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Parent]() As EnvDTE.ProjectItem Implements EnvDTE.FileCodeModel.[Parent]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Language() As String Implements EnvDTE.FileCodeModel.Language
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property CodeElements() As EnvDTE.CodeElements Implements EnvDTE.FileCodeModel.CodeElements
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class CodeElements
    Implements EnvDTE.CodeElements

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.CodeElements.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Throw New NotImplementedException()
    End Function

    Public Function [Item](ByVal index As Object) As EnvDTE.CodeElement Implements EnvDTE.CodeElements.[Item]
        Throw New NotImplementedException()
    End Function

    Public Sub Reserved1(ByVal Element As Object) Implements EnvDTE.CodeElements.Reserved1
        Throw New NotImplementedException()
    End Sub

    Public Function CreateUniqueID(ByVal Prefix As String, ByRef NewName As String) As Boolean Implements EnvDTE.CodeElements.CreateUniqueID
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.CodeElements.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Parent]() As Object Implements EnvDTE.CodeElements.[Parent]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Count]() As Integer Implements EnvDTE.CodeElements.[Count]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Partial Public Class FileCodeModel
    Public ReadOnly Document As Document

    ''' <summary>The code model of the document's text (written by the code model part).</summary>
    Public Sub New(ByVal document As Document)
        Me.Document = document
    End Sub
End Class
