' The IDE stand-in's Document: printing, to the stand-in printer (Ide.Printed).
Partial Public Class Document

    ''' <summary>Prints the document: a header line with its name, then its text.</summary>
    Public Sub PrintOut() Implements EnvDTE.Document.PrintOut
        Dim text As String = TextDocument.Buffer.Text
        Ide.Printed.AppendLine("--- " & Name & " ---").Append(text)
        If text <> "" AndAlso Not text.EndsWith(vbLf) AndAlso Not text.EndsWith(vbCr) Then Ide.Printed.AppendLine()
    End Sub

End Class
