' Samples.VSEditor's editing macros, run through the IDE stand-in.
Public Class EditorTests
    <Fact>
    Public Sub CommentRegionCommentsTheSelectedLines()
        StartIde()
        ' Built with explicit CR LF breaks, ending in one, as Lines would produce.
        Dim doc = Open("a.cs", "class A" & vbCrLf & "{" & vbCrLf & "    int x;" & vbCrLf & "}" & vbCrLf)
        Run("Edit.GoTo 2")
        Run("Edit.LineDownExtend")
        Run("Macros.Samples.VSEditor.CommentRegion")
        ' The "//" marker goes at column 1, ahead of any indentation.
        Assert.Equal("class A" & vbCrLf & "//{" & vbCrLf & "//    int x;" & vbCrLf & "}" & vbCrLf, Text(doc))
    End Sub

    <Fact>
    Public Sub CommentRegionUsesTheApostropheInBasic()
        StartIde()
        Dim doc = Open("a.vb", Lines("Module M", "    Sub S()", "    End Sub", "End Module"))
        Run("Edit.GoTo 2")
        Run("Edit.LineDownExtend")
        Run("Macros.Samples.VSEditor.CommentRegion")
        ' In a .vb file the marker is the apostrophe, also placed at column 1.
        Assert.Equal(Lines("Module M", "'    Sub S()", "'    End Sub", "End Module"), Text(doc))
    End Sub

    <Fact>
    Public Sub NewCommentLineStartsACommentOnANewLine()
        StartIde()
        Dim doc = Open("a.cs", Lines("int x;", "int y;"))
        Run("Edit.LineEnd")
        Run("Macros.Samples.VSEditor.NewCommentLine")
        Assert.Equal(Lines("int x;", "// ", "int y;"), Text(doc))
        ' Column 4 lies just after "// ", so typing continues inside the comment.
        Assert.Equal(4, doc.TextDocument.TextSelection.CurrentColumn)
    End Sub

    <Fact>
    Public Sub TopOfBlockGoesUpPastBlankLinesToTheLessIndentedLine()
        StartIde()
        Dim doc = Open("a.cs", Lines("class A", "{", "    void F()", "    {", "        int x;", "", "        int y;", "    }"))
        Run("Edit.GoTo 7")
        Run("Macros.Samples.VSEditor.TopOfBlock")
        Assert.Equal(4, doc.TextDocument.TextSelection.CurrentLine)
        ' Column 5 is the first non-blank character of "    {".
        Assert.Equal(5, doc.TextDocument.TextSelection.CurrentColumn)
    End Sub

    <Fact>
    Public Sub LineEmUpAlignsTheFirstUnalignedColumnAndReturnsOnAnAlignedBlock()
        StartIde()
        Dim doc = Open("a.cs", Lines("class A {", "    int a = 1;", "    string bb = 2;", "    long ccc = 3;", "}"))
        Run("Edit.GoTo 5")
        Run("Edit.LineUpExtend")
        Run("Edit.LineUpExtend")
        Run("Edit.LineUpExtend")
        Run("Macros.Samples.VSEditor.LineEmUp")
        ' The first run pads the type names so that every identifier starts in the column after
        ' "string ": "int" gains four spaces and "long" three.
        Assert.Equal(Lines("class A {", "    int    a = 1;", "    string bb = 2;", "    long   ccc = 3;", "}"), Text(doc))
        ' The third run finds every column aligned; run on a thread of its own so that a run that
        ' never returns fails the test.
        Dim runs As New Threading.Thread(Sub()
                                              ' The second run aligns the "=" signs after the
                                              ' longest identifier, "ccc". The third run finds
                                              ' every column aligned and has to return with the
                                              ' text unchanged.
                                              Run("Macros.Samples.VSEditor.LineEmUp")
                                              Run("Macros.Samples.VSEditor.LineEmUp")
                                          End Sub) With {.IsBackground = True}
        runs.Start()
        Assert.True(runs.Join(30000), "LineEmUp did not return")
        Assert.Equal(Lines("class A {", "    int    a   = 1;", "    string bb  = 2;", "    long   ccc = 3;", "}"), Text(doc))
    End Sub

    <Fact>
    Public Sub FixLineEndsTrimsTheLinesAboveTheBottomLine()
        StartIde()
        Dim doc = Open("a.cpp", Lines("int a = 1 ;  ", "int b;" & vbTab & " ", "int c;  "))
        Run("Edit.GoTo 1")
        Run("Edit.LineDownExtend")
        Run("Edit.LineDownExtend")
        Run("Macros.Samples.VSEditor.FixLineEnds")
        Assert.Equal(Lines("int a = 1;", "int b;", "int c;  "), Text(doc))
    End Sub

    <Fact>
    Public Sub FillCommentParagraphRefillsToTheFillColumn()
        StartIde()
        Dim doc = Open("a.cs", Lines("x", "    // one two", "    // three four five six seven eight nine", "    // ten", "y"))
        Run("Edit.GoTo 3")
        ' The fill column is passed as the command's argument, so no prompt appears.
        Run("Macros.Samples.VSEditor.SetFillColumn 30")
        Run("Macros.Samples.VSEditor.FillCommentParagraph")
        ' The words of all three lines are redistributed under the same "    // " prefix, and the
        ' paragraph stops before "y".
        Assert.Equal(Lines("x", "    // one two three four", "    // five six seven eight ", "    // nine ten", "y"), Text(doc))
        ' A next line whose first word does not fit is filled in its turn.
        Dim nextLine = Open("b.cs", Lines("// aaaa bbbb cccc", "// dddddd eeeeee ffffff gggggg", "// h", "y"))
        Run("Macros.Samples.VSEditor.SetFillColumn 20")
        Run("Macros.Samples.VSEditor.FillCommentParagraph")
        Assert.Equal(Lines("// aaaa bbbb cccc", "// dddddd eeeeee ", "// ffffff gggggg h", "y"), Text(nextLine))
        ' A word longer than the fill column, and a paragraph that ends the document: run on a
        ' thread of its own so that a run that never returns fails the test.
        Dim longWord = Open("c.cs", Lines("x", "// averyveryverylongword", "// bbb ccc ddd eee fff", "y"))
        ' Assigned inside the thread, so the assertion after Join can read the document that the
        ' thread opened.
        Dim atEnd As Devenv.Document = Nothing
        Dim runs As New Threading.Thread(Sub()
                                              ' GoTo acts on c.cs, the document opened last and so
                                              ' the active one.
                                              Run("Edit.GoTo 2")
                                              Run("Macros.Samples.VSEditor.FillCommentParagraph")
                                              ' The last line of this paragraph has no line break
                                              ' and ends the document.
                                              atEnd = Open("d.cs", "// aaa bbb" & vbCrLf & "// ccc")
                                              Run("Macros.Samples.VSEditor.FillCommentParagraph")
                                          End Sub) With {.IsBackground = True}
        runs.Start()
        Assert.True(runs.Join(30000), "FillCommentParagraph did not return")
        ' The over-long word stays alone on its line, and the words after it are refilled, with
        ' "fff" carried onto a new line.
        Assert.Equal(Lines("x", "// averyveryverylongword", "// bbb ccc ddd eee ", "// fff", "y"), Text(longWord))
        ' The two lines join into one, and the result gains a closing CR LF.
        Assert.Equal(Lines("// aaa bbb ccc"), Text(atEnd))
    End Sub

    <Fact>
    Public Sub FillCommentParagraphAsksForTheFillColumnFirst()
        StartIde()
        Dim doc = Open("a.vb", Lines("' aaa bbb ccc ddd", "x"))
        ' No fill column has been set in this fresh IDE, so the macro prompts for one and "12"
        ' answers it; each refilled line keeps the apostrophe marker of the .vb file.
        Run("Macros.Samples.VSEditor.FillCommentParagraph", "12")
        Assert.Equal(Lines("' aaa bbb ", "' ccc ddd", "x"), Text(doc))
    End Sub

    <Theory>
    <InlineData("InsertTime", "T")>
    <InlineData("InsertDate", "D")>
    <InlineData("InsertTimeDate", "D T")>
    Public Sub InsertTimeAndDateInsertTheLongFormsAtTheCaret(ByVal macro As String, ByVal formats As String)
        StartIde()
        Dim doc = Open("a.txt", "ab")
        ' This puts the caret between "a" and "b", so the insertion lands there.
        Run("Edit.CharRight")
        ' The clock is read both before and after the run, so a run that crosses a second boundary
        ' still matches one of the two expected texts.
        Dim before As DateTime = DateTime.Now
        Run("Macros.Samples.VSEditor." & macro)
        ' Builds the expected text from the long time "T" and long date "D" format specifiers,
        ' joined by a space.
        Dim shown As Func(Of DateTime, String) = Function(t) "a" & String.Join(" ", formats.Split(" "c).Select(Function(f) t.ToString(f))) & "b"
        Assert.Contains(Text(doc), {shown(before), shown(DateTime.Now)})
    End Sub

    <Fact>
    Public Sub LineToTopAndCenterScreenScrollThePane()
        StartIde()
        ' Sixty numbered lines give the pane room to scroll.
        Dim doc = Open("a.txt", String.Concat(Enumerable.Range(1, 60).Select(Function(i) "line " & i & vbCrLf)))
        Run("Edit.GoTo 30")
        Run("Macros.Samples.VSEditor.LineToTop")
        ' LineToTop makes the caret's line the top line of the pane.
        Assert.Equal(30, doc.TextDocument.TopLine)
        Run("Macros.Samples.VSEditor.CenterScreen")
        Assert.Equal(10, doc.TextDocument.TopLine)
    End Sub
End Class
