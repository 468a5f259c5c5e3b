' Samples' code model macros (doc comments, outlining, function moves, indenting), run through the
' IDE stand-in.
Public Class CodeModelTests
    <Fact>
    Public Sub InsertDocCommentsStubsEachMethodOfTheFirstType()
        StartIde()
        Dim cs = Open("a.cs", Lines("namespace N", "{", "    class C", "    {", "        int F(int a, int b) { return a; }", "        void G(string s) { }", "    }", "}"))
        Run("Macros.Samples.Utilities.InsertDocComments")
        ' Builds the doc comment block the macro should insert: the summary lines, then one param
        ' line per parameter, then an empty line, each tab-indented. For example, stub("///", "G",
        ' {"s"}) gives five lines: "<summary>", "Summary of G.", "</summary>", "<param
        ' name=s></param>" and a bare "/// ".
        Dim stub = Function(c As String, name As String, params As String()) String.Concat({"<summary>", "Summary of " & name & ".", "</summary>"}.Concat(params.Select(Function(p) "<param name=" & p & "></param>")).Concat({""}).Select(Function(l) vbTab & c & " " & l & vbCrLf))
        ' Each method of the first type gets its block directly above its declaration. The blocks
        ' start with a tab whatever the method's own indentation.
        Assert.Equal(Lines("namespace N", "{", "    class C", "    {") & stub("///", "F", {"a", "b"}) & Lines("        int F(int a, int b) { return a; }") & stub("///", "G", {"s"}) & Lines("        void G(string s) { }", "    }", "}"), Text(cs))
        Dim vb = Open("b.vb", Lines("Module M", "    Sub S(x As Integer)", "    End Sub", "End Module"))
        ' The second run checks that the Visual Basic file just opened gets ''' comments in the
        ' same layout.
        Run("Macros.Samples.Utilities.InsertDocComments")
        Assert.Equal(Lines("Module M") & stub("'''", "S", {"x"}) & Lines("    Sub S(x As Integer)", "    End Sub", "End Module"), Text(vb))
    End Sub

    <Fact>
    Public Sub InsertDocCommentsFailsWhereTheFileStartsWithNoType()
        StartIde()
        Dim doc = Open("a.vb", Lines("Namespace A", "    Namespace B", "    End Namespace", "End Namespace"))
        ' ThrowsAny accepts any exception type, so the message check on the described exception is
        ' what pins down the failure: a file whose top level holds only namespaces and no type.
        Dim ex = Assert.ThrowsAny(Of Exception)(Sub() Run("Macros.Samples.Utilities.InsertDocComments"))
        Assert.Contains("Didn't find a type definition", Devenv.Ide.Describe(ex))
        ' A failed run must leave the document unchanged.
        Assert.DoesNotContain("<summary>", Text(doc))
    End Sub

    <Fact>
    Public Sub MakeAddinCallsOnlyPublicMacrosWithOptionalStringParameters()
        StartIde()
        Dim doc = Open("m.vb", Lines("Module M", "    Sub A(Optional ByVal s As String = """")", "    End Sub", "    Private Sub B()", "    End Sub", "    Sub C(ByVal s As String)", "    End Sub", "    Sub D(Optional ByVal n As Integer = 0)", "    End Sub", "End Module"))
        Dim members = CType(doc.ProjectItem.FileCodeModel.CodeElements.Item("M"), EnvDTE.CodeType).Members
        ' Only A qualifies. B is private, C's String parameter isn't optional, and D's optional
        ' parameter is an Integer rather than a String.
        Assert.Equal({True, False, False, False}, {"A", "B", "C", "D"}.Select(Function(n) CBool(Samples.MakeAddin.IsMacroCallableFunction(CType(members.Item(n), EnvDTE.CodeFunction)))))
    End Sub

    <Fact>
    Public Sub OutlineCodeCollapsesNamespaceClassAndMultiLineFunctions()
        StartIde()
        Open("a.cs", Lines("using System;", "namespace N", "{", "    class C", "    {", "        void F()", "        {", "        }", "        void G() { }", "    }", "}"))
        Run("Macros.Samples.VSEditor.OutlineCode")
        Assert.Equal({"a.cs (6,17)-(8,10)", "a.cs (4,12)-(10,6)", "a.cs (2,12)-(11,2)"}, Devenv.Ide.Outlined)
    End Sub

    <Fact>
    Public Sub OneFunctionViewCollapsesAllButTheFunctionAroundTheCaret()
        StartIde()
        Dim doc = Open("a.vb", Lines("Module M", "    Sub A()", "    End Sub", "    Sub B()", "        Beep()", "    End Sub", "    Sub C()", "    End Sub", "End Module"))
        Run("Edit.GoTo 5")
        Run("Macros.Samples.VSEditor.OneFunctionView")
        ' Collapsed are the module header and A, up to the start of B's line, and everything from
        ' C to the start of the line after End Module. B stays open around the caret.
        Assert.Equal({"a.vb (1,1)-(4,1)", "a.vb (7,1)-(10,1)"}, Devenv.Ide.Outlined)
        Assert.Equal(5, doc.TextDocument.TextSelection.Active.Line)
    End Sub

    <Fact>
    Public Sub BeginningOfFunctionMovesTheCaretToTheHeader()
        StartIde()
        Dim doc = Open("a.cs", Lines("class C", "{", "    [Obsolete]", "    void F()", "    {", "        F();", "    }", "}"))
        Run("Edit.GoTo 6")
        Run("Macros.Samples.VSEditor.BeginningOfFunction")
        ' The caret lands on "void F()" at column 5, after its four spaces of indent, not on the
        ' [Obsolete] line above it.
        Assert.Equal({4, 5}, {doc.TextDocument.TextSelection.Active.Line, doc.TextDocument.TextSelection.Active.LineCharOffset})
    End Sub

    <Fact>
    Public Sub EmacsStyleIndentLineIndentsTheLineToItsDepth()
        StartIde()
        Dim doc = Open("a.cs", Lines("class C", "{", "    void F()", "    {", "  F();", "    }", "}"))
        Run("Edit.GoTo 5")
        Run("Macros.Samples.VSEditor.EmacsStyleIndentLine")
        ' The two-space line sits two levels deep, so it is re-indented to eight spaces.
        Assert.Equal(Lines("class C", "{", "    void F()", "    {", "        F();", "    }", "}"), Text(doc))
    End Sub
End Class
