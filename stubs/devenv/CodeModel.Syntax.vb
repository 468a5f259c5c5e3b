Imports Microsoft.CodeAnalysis
Imports CS = Microsoft.CodeAnalysis.CSharp.Syntax
Imports VBS = Microsoft.CodeAnalysis.VisualBasic.Syntax

' The IDE stand-in's code model over Roslyn's syntax trees: which nodes are code elements, their
' names, kinds, access, types and the text ranges of their parts; and SmartFormat's block depths.
Public Module CodeSyntax
    ''' <summary>The nodes that are code elements just below n: a namespace's or type's members
    ''' (each variable of a field on its own), or a function's, delegate's or property's parameters.</summary>
    Public Function Children(ByVal n As SyntaxNode) As List(Of SyntaxNode)
        Dim found As New List(Of SyntaxNode)
        Dim h As Object = Header(n)
        If TypeOf h Is CS.BaseMethodDeclarationSyntax OrElse TypeOf h Is CS.DelegateDeclarationSyntax OrElse TypeOf h Is CS.IndexerDeclarationSyntax OrElse TypeOf h Is VBS.MethodBaseSyntax Then
            If h.ParameterList IsNot Nothing Then found.AddRange(CType(h.ParameterList.Parameters, IEnumerable(Of SyntaxNode)))
            Return found
        End If
        If KindOf(n) = EnvDTE.vsCMElement.vsCMElementProperty OrElse KindOf(n) = EnvDTE.vsCMElement.vsCMElementVariable OrElse KindOf(n) = EnvDTE.vsCMElement.vsCMElementParameter Then Return found
        For Each c As SyntaxNode In n.ChildNodes()
            If TypeOf c Is CS.FieldDeclarationSyntax Then
                found.AddRange(CType(c, CS.FieldDeclarationSyntax).Declaration.Variables)
            ElseIf TypeOf c Is VBS.FieldDeclarationSyntax Then
                found.AddRange(CType(c, VBS.FieldDeclarationSyntax).Declarators.SelectMany(Function(d) d.Names))
            ElseIf KindOf(c) <> EnvDTE.vsCMElement.vsCMElementOther Then
                found.Add(c)
            End If
        Next
        Return found
    End Function

    Public Function KindOf(ByVal n As SyntaxNode) As EnvDTE.vsCMElement
        Select Case True
            Case TypeOf n Is CS.BaseNamespaceDeclarationSyntax, TypeOf n Is VBS.NamespaceBlockSyntax : Return EnvDTE.vsCMElement.vsCMElementNamespace
            Case TypeOf n Is CS.ClassDeclarationSyntax, TypeOf n Is CS.RecordDeclarationSyntax, TypeOf n Is VBS.ClassBlockSyntax : Return EnvDTE.vsCMElement.vsCMElementClass
            Case TypeOf n Is VBS.ModuleBlockSyntax : Return EnvDTE.vsCMElement.vsCMElementModule
            Case TypeOf n Is CS.StructDeclarationSyntax, TypeOf n Is VBS.StructureBlockSyntax : Return EnvDTE.vsCMElement.vsCMElementStruct
            Case TypeOf n Is CS.InterfaceDeclarationSyntax, TypeOf n Is VBS.InterfaceBlockSyntax : Return EnvDTE.vsCMElement.vsCMElementInterface
            Case TypeOf n Is CS.EnumDeclarationSyntax, TypeOf n Is VBS.EnumBlockSyntax : Return EnvDTE.vsCMElement.vsCMElementEnum
            Case TypeOf n Is CS.DelegateDeclarationSyntax, TypeOf n Is VBS.DelegateStatementSyntax : Return EnvDTE.vsCMElement.vsCMElementDelegate
            Case TypeOf n Is CS.BaseMethodDeclarationSyntax, TypeOf n Is VBS.MethodBlockBaseSyntax, TypeOf n Is VBS.MethodStatementSyntax, TypeOf n Is VBS.DeclareStatementSyntax : Return EnvDTE.vsCMElement.vsCMElementFunction
            Case TypeOf n Is CS.PropertyDeclarationSyntax, TypeOf n Is CS.IndexerDeclarationSyntax, TypeOf n Is VBS.PropertyBlockSyntax, TypeOf n Is VBS.PropertyStatementSyntax : Return EnvDTE.vsCMElement.vsCMElementProperty
            Case TypeOf n Is CS.VariableDeclaratorSyntax, TypeOf n Is CS.EnumMemberDeclarationSyntax, TypeOf n Is VBS.ModifiedIdentifierSyntax, TypeOf n Is VBS.EnumMemberDeclarationSyntax : Return EnvDTE.vsCMElement.vsCMElementVariable
            Case TypeOf n Is CS.ParameterSyntax, TypeOf n Is VBS.ParameterSyntax : Return EnvDTE.vsCMElement.vsCMElementParameter
        End Select
        Return EnvDTE.vsCMElement.vsCMElementOther
    End Function

    ''' <summary>A Visual Basic block's opening statement (Class ..., Sub ...), else the node itself.</summary>
    Public Function Header(ByVal n As SyntaxNode) As SyntaxNode
        Return If(IsBlock(n), n.ChildNodes().First(), n)
    End Function

    Private Function IsBlock(ByVal n As SyntaxNode) As Boolean
        Return TypeOf n Is VisualBasic.VisualBasicSyntaxNode AndAlso n.GetType().Name.EndsWith("BlockSyntax")
    End Function

    ''' <summary>The declaration a variable belongs to, else the node itself.</summary>
    Private Function Declaration(ByVal n As SyntaxNode) As SyntaxNode
        If KindOf(n) <> EnvDTE.vsCMElement.vsCMElementVariable Then Return n
        Return If(n.Ancestors().FirstOrDefault(Function(a) TypeOf a Is CS.FieldDeclarationSyntax OrElse TypeOf a Is VBS.FieldDeclarationSyntax), n)
    End Function

    Private Function NamePart(ByVal n As SyntaxNode) As SyntaxNodeOrToken
        Dim h As SyntaxNode = Header(n)
        For Each name As String In {"Identifier", "Name", "NewKeyword", "OperatorToken", "ThisKeyword"}
            Dim p As Reflection.PropertyInfo = h.GetType().GetProperty(name)
            Dim v As Object = If(p Is Nothing, Nothing, p.GetValue(h))
            If TypeOf v Is VBS.ModifiedIdentifierSyntax Then v = CType(v, VBS.ModifiedIdentifierSyntax).Identifier
            If TypeOf v Is SyntaxToken Then Return CType(v, SyntaxToken)
            If TypeOf v Is SyntaxNode Then Return CType(v, SyntaxNode)
        Next
        Return h
    End Function

    Public Function NameText(ByVal n As SyntaxNode) As String
        Dim part As SyntaxNodeOrToken = NamePart(n)
        Return If(part.IsToken, part.AsToken().ValueText, part.ToString())
    End Function

    ''' <summary>Access from the modifiers, else each language's default for where n stands.</summary>
    Public Function AccessOf(ByVal n As SyntaxNode) As EnvDTE.vsCMAccess
        Dim h As SyntaxNode = Header(Declaration(n))
        Dim p As Reflection.PropertyInfo = h.GetType().GetProperty("Modifiers")
        Dim mods As String = " " & If(p Is Nothing, "", p.GetValue(h).ToString().ToLowerInvariant()) & " "
        If mods.Contains(" public ") Then Return EnvDTE.vsCMAccess.vsCMAccessPublic
        If mods.Contains(" protected ") AndAlso (mods.Contains(" internal ") OrElse mods.Contains(" friend ")) Then Return EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected
        If mods.Contains(" protected ") Then Return EnvDTE.vsCMAccess.vsCMAccessProtected
        If mods.Contains(" internal ") OrElse mods.Contains(" friend ") Then Return EnvDTE.vsCMAccess.vsCMAccessProject
        If mods.Contains(" private ") Then Return EnvDTE.vsCMAccess.vsCMAccessPrivate
        Dim owner As EnvDTE.vsCMElement = KindOf(If(n.Ancestors().FirstOrDefault(Function(a) KindOf(a) <> EnvDTE.vsCMElement.vsCMElementOther), n.SyntaxTree.GetRoot()))
        If owner = EnvDTE.vsCMElement.vsCMElementInterface OrElse owner = EnvDTE.vsCMElement.vsCMElementEnum Then Return EnvDTE.vsCMAccess.vsCMAccessPublic
        Dim isType As Boolean = KindOf(n) <> EnvDTE.vsCMElement.vsCMElementFunction AndAlso KindOf(n) <> EnvDTE.vsCMElement.vsCMElementProperty AndAlso KindOf(n) <> EnvDTE.vsCMElement.vsCMElementVariable
        If isType AndAlso (owner = EnvDTE.vsCMElement.vsCMElementOther OrElse owner = EnvDTE.vsCMElement.vsCMElementNamespace) Then Return EnvDTE.vsCMAccess.vsCMAccessProject
        If TypeOf n Is VisualBasic.VisualBasicSyntaxNode AndAlso KindOf(n) <> EnvDTE.vsCMElement.vsCMElementVariable Then Return EnvDTE.vsCMAccess.vsCMAccessPublic
        Return EnvDTE.vsCMAccess.vsCMAccessPrivate
    End Function

    ''' <summary>The declared type's text: a return, property, variable or parameter type; a
    ''' Visual Basic Sub is Void and a missing As clause Object.</summary>
    Public Function TypeText(ByVal n As SyntaxNode) As String
        Dim h As Object = Header(If(TypeOf n Is CS.VariableDeclaratorSyntax, n.Parent, If(TypeOf n Is VBS.ModifiedIdentifierSyntax, n.Parent, n)))
        If TypeOf h Is CSharp.CSharpSyntaxNode Then
            Dim p As Reflection.PropertyInfo = If(h.GetType().GetProperty("ReturnType"), h.GetType().GetProperty("Type"))
            Return If(p?.GetValue(h), "").ToString()
        End If
        If CType(h, SyntaxNode).ChildTokens().Any(Function(t) String.Equals(t.Text, "Sub", StringComparison.OrdinalIgnoreCase)) Then Return "Void"
        Dim asClause As Object = If(h.GetType().GetProperty("AsClause") Is Nothing, Nothing, h.AsClause)
        If TypeOf asClause Is VBS.SimpleAsClauseSyntax Then Return asClause.Type.ToString()
        If TypeOf asClause Is VBS.AsNewClauseSyntax Then Return asClause.NewExpression.Type.ToString()
        Return "Object"
    End Function

    ''' <summary>The start and end offsets of a part of the element n, as the EnvDTE docs name the
    ''' parts: the whole without or with attributes, the header (declaration line) without or with
    ''' attributes, the body inside its delimiters (from the line after an opening delimiter that
    ''' ends its line, to the start of the closing delimiter's line where it begins it), the name.</summary>
    Public Function Range(ByVal n As SyntaxNode, ByVal part As EnvDTE.vsCMPart, ByVal text As String) As Integer()
        Dim d As SyntaxNode = Declaration(n)
        Dim h As SyntaxNode = Header(d)
        Dim afterAttributes As Integer = h.ChildNodesAndTokens().First(Function(c) Not (TypeOf c.AsNode() Is CS.AttributeListSyntax OrElse TypeOf c.AsNode() Is VBS.AttributeListSyntax)).SpanStart
        Dim open As Integer = -1, close As Integer = -1
        If IsBlock(d) Then
            open = h.Span.End
            close = d.ChildNodes().Last().SpanStart
        ElseIf TypeOf d Is CSharp.CSharpSyntaxNode Then
            Dim holder As SyntaxNode = If(If(CType(TryCast(d, CS.BaseMethodDeclarationSyntax)?.Body, SyntaxNode), TryCast(d, CS.BasePropertyDeclarationSyntax)?.AccessorList), d)
            Dim braces As SyntaxToken() = holder.ChildTokens().Where(Function(t) t.Text = "{" OrElse t.Text = "}").ToArray()
            If braces.Length = 2 Then open = braces(0).Span.End : close = braces(1).SpanStart
        End If
        Dim headerEnd As Integer = If(IsBlock(d), h.Span.End, If(open < 0, d.Span.End, d.FindToken(open - 1).GetPreviousToken().Span.End))
        Select Case part
            Case EnvDTE.vsCMPart.vsCMPartWhole : Return {afterAttributes, d.Span.End}
            Case EnvDTE.vsCMPart.vsCMPartWholeWithAttributes : Return {d.SpanStart, d.Span.End}
            Case EnvDTE.vsCMPart.vsCMPartHeader : Return {afterAttributes, headerEnd}
            Case EnvDTE.vsCMPart.vsCMPartHeaderWithAttributes : Return {d.SpanStart, headerEnd}
            Case EnvDTE.vsCMPart.vsCMPartName : Return {NamePart(n).Span.Start, NamePart(n).Span.End}
            Case EnvDTE.vsCMPart.vsCMPartBody
                If open < 0 Then Throw New Runtime.InteropServices.COMException("The element has no body.")
                Dim lineEnd As Integer = text.IndexOfAny({ControlChars.Cr, ControlChars.Lf}, open)
                If lineEnd >= 0 AndAlso text.Substring(open, lineEnd - open).Trim() = "" Then open = lineEnd + If(text(lineEnd) = ControlChars.Cr AndAlso lineEnd + 1 < text.Length AndAlso text(lineEnd + 1) = ControlChars.Lf, 2, 1)
                Dim lineStart As Integer = text.LastIndexOfAny({ControlChars.Cr, ControlChars.Lf}, Math.Max(close - 1, 0)) + 1
                If close > 0 AndAlso text.Substring(lineStart, close - lineStart).Trim() = "" Then close = lineStart
                Return {Math.Min(open, close), close}
        End Select
        ' Any other part, vsCMPartNavigate included, throws NotImplementedException in this stub.
        ' Visual Studio's code model does give a point for vsCMPartNavigate.
        Throw New NotImplementedException()
    End Function

    ''' <summary>The block depth of the line whose first character is at pos: braces around it
    ''' (Visual Basic: the blocks whose body holds it, Else, Catch and Finally at their block's own
    ''' depth). A line starting with a closing delimiter is at its block's depth.</summary>
    Public Function Depths(ByVal text As String, ByVal basic As Boolean, ByVal positions As IEnumerable(Of Integer)) As List(Of Integer)
        If Not basic Then
            Dim tokens As List(Of SyntaxToken) = CSharp.SyntaxFactory.ParseTokens(text).ToList()
            Return positions.Select(Function(pos) tokens.Sum(Function(t) If(t.SpanStart >= pos, 0, If(t.Text = "{", 1, If(t.Text = "}", -1, 0)))) - If(tokens.Any(Function(t) t.SpanStart = pos AndAlso t.Text = "}"), 1, 0)).ToList()
        End If
        Dim root As SyntaxNode = VisualBasic.VisualBasicSyntaxTree.ParseText(text).GetRoot()
        Return positions.Select(Function(pos)
                                    Dim t As SyntaxToken = root.FindToken(pos)
                                    Dim inTrivia As Boolean = pos < t.SpanStart
                                    Dim depth As Integer = 0
                                    For Each a As SyntaxNode In t.Parent.AncestorsAndSelf().Where(Function(x) IsBlock(x) AndAlso Not IsSubBlock(x))
                                        Dim c As SyntaxNode = a.ChildNodes().FirstOrDefault(Function(x) x.FullSpan.Contains(t.SpanStart))
                                        If c Is Nothing OrElse c Is a.ChildNodes().First() Then Continue For
                                        If Not inTrivia AndAlso (TypeOf c Is VBS.EndBlockStatementSyntax OrElse TypeOf c Is VBS.NextStatementSyntax OrElse TypeOf c Is VBS.LoopStatementSyntax) Then Continue For
                                        If Not inTrivia AndAlso IsSubBlock(c) AndAlso c.ChildNodes().First().FullSpan.Contains(t.SpanStart) Then Continue For
                                        depth += 1
                                    Next
                                    Return depth
                                End Function).ToList()
    End Function

    Private Function IsSubBlock(ByVal n As SyntaxNode) As Boolean
        Return TypeOf n Is VBS.ElseBlockSyntax OrElse TypeOf n Is VBS.ElseIfBlockSyntax OrElse TypeOf n Is VBS.CatchBlockSyntax OrElse TypeOf n Is VBS.FinallyBlockSyntax
    End Function

    ''' <summary>Indents the lines from offset a to b (a line the range only reaches the start of
    ''' is left out) by their block depth, four spaces a level; blank lines and lines already so
    ''' indented stay as they are.</summary>
    Public Sub SmartFormat(ByVal doc As TextDocument, ByVal a As Integer, ByVal b As Integer)
        Dim buffer As TextBuffer = doc.Buffer
        Dim first As Integer = buffer.LineOf(Math.Min(a, b)), last As Integer = buffer.LineOf(Math.Max(a, b))
        If last > first AndAlso Math.Max(a, b) = buffer.LineStart(last) Then last -= 1
        Dim lines As Integer() = Enumerable.Range(first, last - first + 1).Where(Function(l) buffer.LineText(l).Trim() <> "").ToArray()
        Dim blanks As Integer() = lines.Select(Function(l) buffer.LineText(l).Length - buffer.LineText(l).TrimStart(" "c, ControlChars.Tab).Length).ToArray()
        Dim levels As List(Of Integer) = Depths(buffer.Text, doc.LanguageName = "Basic", lines.Select(Function(l, i) buffer.LineStart(l) + blanks(i)))
        For i As Integer = lines.Length - 1 To 0 Step -1
            ' Each level is always four spaces, and the existing indent is replaced wholesale in
            ' this stub. Visual Studio's SmartFormat instead follows the editor's tab and indent
            ' settings for the language.
            Dim indent As New String(" "c, 4 * Math.Max(0, levels(i)))
            If buffer.LineText(lines(i)).Substring(0, blanks(i)) <> indent Then buffer.Replace(buffer.LineStart(lines(i)), blanks(i), indent)
        Next
    End Sub
End Module

''' <summary>What every code element shares: the element is found again by its path of child
''' indexes in the model's current syntax tree, so its points follow the document's edits.</summary>
Public MustInherit Class CodeNode
    Public ReadOnly Model As FileCodeModel
    Public ReadOnly Path As Integer()
    Public ReadOnly Owner As Object

    Public Sub New(ByVal model As FileCodeModel, ByVal path As Integer(), ByVal owner As Object)
        Me.Model = model
        Me.Path = path
        Me.Owner = owner
    End Sub

    Public ReadOnly Property Node() As SyntaxNode
        Get
            Return Model.Resolve(Path)
        End Get
    End Property

    Protected Function Point(ByVal part As EnvDTE.vsCMPart, ByVal atEnd As Boolean) As EnvDTE.TextPoint
        Return New EditPoint(Model.Document.TextDocument, CodeSyntax.Range(Node, part, Model.Document.TextDocument.Buffer.Text)(If(atEnd, 1, 0)))
    End Function

    Protected Function QualifiedName() As String
        Return If(TypeOf Owner Is CodeNode, CType(Owner, CodeNode).QualifiedName() & ".", "") & CodeSyntax.NameText(Node)
    End Function

    Protected Function Elements() As CodeElements
        Return New CodeElements(Model, Path, Me)
    End Function

    ''' <summary>Whether offset lies in the element with its attributes.</summary>
    Public Function Holds(ByVal offset As Integer) As Boolean
        Dim r As Integer() = CodeSyntax.Range(Node, EnvDTE.vsCMPart.vsCMPartWholeWithAttributes, "")
        Return r(0) <= offset AndAlso offset <= r(1)
    End Function

    Protected Function LanguageGuid() As String
        Return If(TypeOf Node Is CSharp.CSharpSyntaxNode, EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp, EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB)
    End Function
End Class
