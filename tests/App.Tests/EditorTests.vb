' Samples.VSEditor's editing macros, run through the IDE stand-in.
Public Class EditorTests
    <Fact>
    Public Sub CommentRegionCommentsTheSelectedLines()
        StartIde()
        Dim doc = Open("a.cs", "class A" & vbCrLf & "{" & vbCrLf & "    int x;" & vbCrLf & "}" & vbCrLf)
        Run("Edit.GoTo 2")
        Run("Edit.LineDownExtend")
        Run("Macros.Samples.VSEditor.CommentRegion")
        Assert.Equal("class A" & vbCrLf & "//{" & vbCrLf & "//    int x;" & vbCrLf & "}" & vbCrLf, Text(doc))
    End Sub
End Class
