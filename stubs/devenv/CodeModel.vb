' The IDE stand-in's FileCodeModel and CodeElements (the element classes: CodeModel.Elements.vb).
Partial Public Class FileCodeModel
    Implements EnvDTE.FileCodeModel

    Public Function CodeElementFromPoint(ByVal Point As EnvDTE.TextPoint, ByVal Scope As EnvDTE.vsCMElement) As EnvDTE.CodeElement Implements EnvDTE.FileCodeModel.CodeElementFromPoint
        ' Gives Nothing when no element of Scope encloses the point, where Visual Studio throws
        ' instead. Point must be this stub's EditPoint or the cast fails, while Visual Studio
        ' accepts any TextPoint.
        Return ElementAt(CType(Point, EditPoint).Offset, Scope)
    End Function

    ''' <summary>
    ''' This and every other Add method, and Remove, throw NotImplementedException here, where
    ''' Visual Studio's code model inserts or deletes the element in the source file.
    ''' </summary>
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
            Return Ide.Dte
        End Get
    End Property

    Public ReadOnly Property [Parent]() As EnvDTE.ProjectItem Implements EnvDTE.FileCodeModel.[Parent]
        Get
            Return Document.ProjectItem
        End Get
    End Property

    Public ReadOnly Property Language() As String Implements EnvDTE.FileCodeModel.Language
        Get
            ' Any language but C# reports Visual Basic here, so a C/C++ or plain text document
            ' also gives vsCMLanguageVB, while Visual Studio reports the file's own language.
            Return If(Document.TextDocument.LanguageName = "CSharp", EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp, EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB)
        End Get
    End Property

    Public ReadOnly Property CodeElements() As EnvDTE.CodeElements Implements EnvDTE.FileCodeModel.CodeElements
        Get
            Return New CodeElements(Me, New Integer() {}, Me)
        End Get
    End Property

End Class

' The elements at one level of a code model, as the text is when they are asked for.
Public Class CodeElements
    Implements EnvDTE.CodeElements

    Private ReadOnly items As New List(Of EnvDTE.CodeElement)
    Private ReadOnly owner As Object

    Public Sub New(ByVal model As FileCodeModel, ByVal path As Integer(), ByVal owner As Object)
        Me.owner = owner
        Dim nodes As List(Of Microsoft.CodeAnalysis.SyntaxNode) = CodeSyntax.Children(model.Resolve(path))
        For i As Integer = 0 To nodes.Count - 1
            items.Add(model.Wrap(path.Concat({i}).ToArray(), owner, nodes(i)))
        Next
    End Sub

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.CodeElements.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Return items.GetEnumerator()
    End Function

    Public Function [Item](ByVal index As Object) As EnvDTE.CodeElement Implements EnvDTE.CodeElements.[Item]
        If TypeOf index Is String Then
            Dim found As EnvDTE.CodeElement = items.FirstOrDefault(Function(e) e.Name = CStr(index))
            If found IsNot Nothing Then Return found
        ElseIf IsNumeric(index) AndAlso CInt(index) >= 1 AndAlso CInt(index) <= items.Count Then
            Return items(CInt(index) - 1)
        End If
        Throw New ArgumentException("The parameter is incorrect.")
    End Function

    Public Sub Reserved1(ByVal Element As Object) Implements EnvDTE.CodeElements.Reserved1
        Throw New NotImplementedException()
    End Sub

    Public Function CreateUniqueID(ByVal Prefix As String, ByRef NewName As String) As Boolean Implements EnvDTE.CodeElements.CreateUniqueID
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.CodeElements.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    Public ReadOnly Property [Parent]() As Object Implements EnvDTE.CodeElements.[Parent]
        Get
            Return owner
        End Get
    End Property

    Public ReadOnly Property [Count]() As Integer Implements EnvDTE.CodeElements.[Count]
        Get
            Return items.Count
        End Get
    End Property

End Class

Partial Public Class FileCodeModel
    Public ReadOnly Document As Document
    Private parsed As String
    Private root As Microsoft.CodeAnalysis.SyntaxNode

    ''' <summary>The code model of the document's text: Roslyn's syntax tree of a C# or Visual
    ''' Basic document, parsed again when the text has changed; other documents have no elements.</summary>
    Public Sub New(ByVal document As Document)
        Me.Document = document
    End Sub

    ''' <summary>The node at a path of child element indexes in the current text.</summary>
    Public Function Resolve(ByVal path As Integer()) As Microsoft.CodeAnalysis.SyntaxNode
        Dim text As String = Document.TextDocument.Buffer.Text
        If root Is Nothing OrElse text <> parsed Then
            parsed = text
            Select Case Document.TextDocument.LanguageName
                Case "CSharp" : root = Microsoft.CodeAnalysis.CSharp.CSharpSyntaxTree.ParseText(text).GetRoot()
                Case "Basic" : root = Microsoft.CodeAnalysis.VisualBasic.VisualBasicSyntaxTree.ParseText(text).GetRoot()
                Case Else : root = Microsoft.CodeAnalysis.CSharp.CSharpSyntaxTree.ParseText("").GetRoot()
            End Select
        End If
        Dim n As Microsoft.CodeAnalysis.SyntaxNode = root
        For Each i As Integer In path
            Dim below As List(Of Microsoft.CodeAnalysis.SyntaxNode) = CodeSyntax.Children(n)
            If i >= below.Count Then Throw New InvalidOperationException("The code element no longer exists.")
            n = below(i)
        Next
        Return n
    End Function

    Public Function Wrap(ByVal path As Integer(), ByVal owner As Object, ByVal node As Microsoft.CodeAnalysis.SyntaxNode) As EnvDTE.CodeElement
        Select Case CodeSyntax.KindOf(node)
            Case EnvDTE.vsCMElement.vsCMElementNamespace : Return New CodeNamespace(Me, path, owner)
            Case EnvDTE.vsCMElement.vsCMElementFunction, EnvDTE.vsCMElement.vsCMElementProperty, EnvDTE.vsCMElement.vsCMElementVariable : Return New CodeMember(Me, path, owner)
            Case EnvDTE.vsCMElement.vsCMElementParameter : Return New CodeParameter(Me, path, owner)
            Case Else : Return New CodeType(Me, path, owner)
        End Select
    End Function

    ''' <summary>The innermost element of the kind around offset, else Nothing.</summary>
    Public Function ElementAt(ByVal offset As Integer, ByVal kind As EnvDTE.vsCMElement) As EnvDTE.CodeElement
        Dim found As EnvDTE.CodeElement = Nothing
        Dim level As EnvDTE.CodeElements = CodeElements
        Do
            Dim inner As CodeNode = level.Cast(Of CodeNode)().FirstOrDefault(Function(e) e.Holds(offset))
            If inner Is Nothing Then Return found
            If CodeSyntax.KindOf(inner.Node) = kind Then found = CType(inner, EnvDTE.CodeElement)
            level = New CodeElements(Me, inner.Path, inner)
        Loop
    End Function
End Class
