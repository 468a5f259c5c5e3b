' Torlara's style files: what StyleSchema.SaveToFile writes, DeSerializeFromFile reads back.
Public Class StyleSchemaTests

    ''' <summary>
    ''' The schema's name, font family and size, then each item's name, both colours as OLE values
    ''' and its bold flag, are flattened into one string, so Assert.Equal compares whole schemas.
    ''' </summary>
    Private Shared Function Describe(ByVal schema As Torlara.StyleSchema) As String
        Dim text As String = schema.Name & " " & schema.Font.FontFamily.Name & " " & schema.Font.Size
        For Each item As Torlara.StyleItem In schema.StyleItems
            text &= "; " & item.Name & " " & ColorTranslator.ToOle(item.Foreground) & " " & ColorTranslator.ToOle(item.Background) & " " & item.Bold
        Next
        Return text
    End Function

    <Fact>
    Public Sub SavedFileReadsBackTheSameFontAndItems()
        Dim schema As New Torlara.StyleSchema("mine")
        ' A fractional size of 10.5 checks that the size comes back unrounded.
        schema.Font = New Font(FontFamily.GenericMonospace, 10.5F)
        schema.StyleItems.Add(New Torlara.StyleItem("Comment", &H8000UI, &HFFFFFFUI, False))
        ' The two items differ in boldness, so both flag values are round-tripped.
        schema.StyleItems.Add(New Torlara.StyleItem("Keyword", &HFF0000UI, &H20304UI, True))
        Dim fileName As String = Path.GetTempFileName()
        Try
            schema.SaveToFile(fileName)
            Assert.Equal(Describe(schema), Describe(Torlara.StyleSchema.DeSerializeFromFile(fileName)))
        Finally
            File.Delete(fileName)
        End Try
    End Sub

    <Fact>
    Public Sub MissingFileReadsAsNothing()
        ' A fresh GUID name gives a file that does not exist, and reading it must return Nothing
        ' rather than throw.
        Assert.Null(Torlara.StyleSchema.DeSerializeFromFile(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".vss8")))
    End Sub
End Class
