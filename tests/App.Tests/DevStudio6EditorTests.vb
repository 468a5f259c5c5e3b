' Samples.DevStudio6Editor's editing macros, run through the IDE stand-in.
Public Class DevStudio6EditorTests
    ''' <summary>
    ''' The full command prefix of the macro module; each test appends a macro name to it and runs
    ''' the result through Run.
    ''' </summary>
    Private Const Macro As String = "Macros.Samples.DevStudio6Editor."

    <Fact>
    Public Sub CommentOutWrapsACppSelectionInABlockComment()
        StartIde()
        ' Lines ends every line with CR LF, the last one included, so each expected text below
        ' also ends in CR LF.
        Dim doc = Open("a.cpp", Lines("int a;", "int b;"))
        Run("Edit.GoTo 2")
        Run("Edit.LineEndExtend")
        Run(Macro & "CommentOut")
        Assert.Equal(Lines("int a;", "/*int b;*/"), Text(doc))
    End Sub

    <Fact>
    Public Sub CommentOutMarksEachLineOfADefSelection()
        StartIde()
        Dim doc = Open("a.def", Lines("LIBRARY foo", "EXPORTS", "  Fn1", "  Fn2"))
        Run("Edit.GoTo 2")
        Run("Edit.LineDownExtend")
        Run(Macro & "CommentOut")
        Assert.Equal(Lines("LIBRARY foo", " ; EXPORTS", " ;   Fn1", "  Fn2"), Text(doc))
    End Sub

    <Fact>
    Public Sub CommentOutSaysATextFileIsNotRecognized()
        StartIde()
        Dim doc = Open("a.txt", Lines("hello"))
        Run("Edit.LineEndExtend")
        ' Shown captures the console, where the dialog text appears, and "OK" answers the message
        ' box; the next assertion checks that the buffer did not change.
        Assert.Contains("because the file type was unrecognized", Shown(Macro & "CommentOut", "OK"))
        Assert.Equal(Lines("hello"), Text(doc))
    End Sub

    <Fact>
    Public Sub ToggleCommentStyleSwapsLineAndBlockComments()
        StartIde()
        Dim doc = Open("a.cpp", Lines("int a; // first", "/* second */"))
        ' The three word moves leave the caret at the "//", so the extension selects only "//
        ' first" and the code before it stays as it was.
        Run("Edit.WordRight")
        Run("Edit.WordRight")
        Run("Edit.WordRight")
        Run("Edit.LineEndExtend")
        Run(Macro & "ToggleCommentStyle")
        Run("Edit.GoTo 2")
        Run("Edit.LineEndExtend")
        Run(Macro & "ToggleCommentStyle")
        Assert.Equal(Lines("int a; /* first*/", "//second "), Text(doc))
        Dim unclosed = Open("b.cpp", Lines("/* open", "int b;"))
        Run("Edit.LineEndExtend")
        Run(Macro & "ToggleCommentStyle")
        Assert.Equal(Lines("//open", "int b;"), Text(unclosed))
    End Sub

    <Fact>
    Public Sub AddRevisionMarksGoesBelowTheLeadingLineComments()
        StartIde()
        Dim doc = Open("a.cpp", Lines("// a.cpp", "// header", "int a;"))
        Run(Macro & "AddRevisionMarks")
        ' The expected entry is a blank line, a 35-star opener, four fixed lines and a closing
        ' star line, all separated by LF rather than CR LF.
        Dim entry As String = vbLf & "/*" & New String("*"c, 35) & vbLf & "  REVISION LOG ENTRY" & vbLf & "  Revision By: ..." & vbLf & "  Revised on (now)" & vbLf & "  Comments: ..." & vbLf & " " & New String("*"c, 35) & "*/" & vbLf
        ' The date on the "Revised on" line differs from run to run, so it is replaced with a
        ' fixed token before comparing; the entry lands below both leading "//" lines and above
        ' "int a;".
        Assert.Equal(Lines("// a.cpp", "// header") & entry & Lines("int a;"), System.Text.RegularExpressions.Regex.Replace(Text(doc), "Revised on [^\n]+", "Revised on (now)"))
    End Sub

    <Theory>
    <InlineData("int Foo(int a, char b);")>
    <InlineData("int Foo (int a, char b);")>
    Public Sub AddFunctionDescriptionListsBothParameters(ByVal prototype As String)
        StartIde()
        Dim doc = Open("a.cpp", Lines("int x;", prototype))
        Run("Edit.GoTo 2")
        Run("Edit.LineEndExtend")
        Run(Macro & "AddFunctionDescription")
        Assert.Equal("int x;" & vbCrLf & vbLf & "// Function name   : Foo" & vbLf & "// Description     : " & vbLf & "// Return type     : int " & vbLf &
            "// Argument        : int a" & vbLf & "// Argument        : char b" & vbLf & vbLf & Lines(prototype), Text(doc))
    End Sub

    <Theory>
    <InlineData("ifdefOut", "#ifdef ")>
    <InlineData("ifndefOut", "#ifndef ")>
    Public Sub PoundDefOutWrapsAndIndentsTheSelectedLines(ByVal name As String, ByVal directive As String)
        StartIde()
        Dim doc = Open("a.cpp", Lines("if (x) {", "    y();", "}", "int z;"))
        Run("Edit.LineDownExtend")
        Run("Edit.LineDownExtend")
        Run("Edit.LineEndExtend")
        ' "DEBUG" answers the identifier prompt.
        Run(Macro & name, "DEBUG")
        ' Each selected line gets a tab in front and keeps its CR LF. The directive and "#endif
        ' //DEBUG" lines use LF, and the CR LF that ended "}" now follows the "#endif" line.
        Assert.Equal(vbLf & directive & "DEBUG" & vbLf & vbTab & "if (x) {" & vbCrLf & vbTab & "    y();" & vbCrLf & vbTab & "}" & vbLf & "#endif //DEBUG" & vbLf & vbCrLf & Lines("int z;"), Text(doc))
    End Sub

    <Fact>
    Public Sub IfdefOutRefusesAnInvalidIdentifier()
        StartIde()
        Dim doc = Open("a.cpp", Lines("int a;"))
        Run("Edit.LineEndExtend")
        ' An identifier that starts with a digit is refused with this message, and the document
        ' stays unchanged.
        Assert.Contains("""9bad"" is not a valid C identifier.", Shown(Macro & "ifdefOut", "9bad", "OK"))
        Assert.Equal(Lines("int a;"), Text(doc))
    End Sub

    <Fact>
    Public Sub OneTimeIncludeGuardsAHeader()
        StartIde()
        Dim doc = Open("foo.h", Lines("int f();"))
        Run(Macro & "OneTimeInclude", "OK")
        ' The guard name is the file name upper-cased, with its dot turned into an underscore and
        ' double underscores around it: foo.h gives __FOO_H__; "#endif" comes after the final CR
        ' LF, with an LF before it and nothing after.
        Assert.Equal("#ifndef __FOO_H__" & vbLf & "#define __FOO_H__" & vbLf & Lines("int f();") & vbLf & "#endif //__FOO_H__", Text(doc))
    End Sub

    <Fact>
    Public Sub OneTimeIncludeRefusesACppFile()
        StartIde()
        Dim doc = Open("a.cpp", Lines("int a;"))
        ' "a.cpp" gets the refusal text and is left unchanged.
        Assert.Contains("This macro can only be run on .h or .hpp files", Shown(Macro & "OneTimeInclude", "OK"))
        Assert.Equal(Lines("int a;"), Text(doc))
    End Sub

    <Fact>
    Public Sub MultiplePastesPastesTheCopiedTextOnLinesOfItsOwn()
        StartIde()
        Dim doc = Open("a.txt", Lines("abc", "x"))
        Run("Edit.LineEndExtend")
        Run("Edit.Copy")
        Run("Edit.GoTo 2")
        Run(Macro & "MultiplePastes", "3")
        Assert.Equal(Lines("abc", "abc" & vbLf & "abc" & vbLf & "abc" & vbLf & "x"), Text(doc))
    End Sub
End Class
