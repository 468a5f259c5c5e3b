' The IDE stand-in's TextSelection: its clipboard and find members.
Partial Public Class TextSelection

    ''' <summary>Copies the selected text to the clipboard.</summary>
    Public Sub Copy() Implements EnvDTE.TextSelection.Copy
        If Not IsEmpty Then System.Windows.Forms.Clipboard.SetText([Text])
    End Sub

    Public Sub Cut() Implements EnvDTE.TextSelection.Cut
        Throw New NotImplementedException()
    End Sub

    ''' <summary>Puts the clipboard's text in place of the selection, the caret after it.</summary>
    Public Sub Paste() Implements EnvDTE.TextSelection.Paste
        If System.Windows.Forms.Clipboard.ContainsText() Then [Text] = System.Windows.Forms.Clipboard.GetText()
    End Sub

    Public Function FindPattern(ByVal Pattern As String, ByVal vsFindOptionsValue As Integer, ByRef Tags As EnvDTE.TextRanges) As Boolean Implements EnvDTE.TextSelection.FindPattern
        Throw New NotImplementedException()
    End Function

    Public Function ReplacePattern(ByVal Pattern As String, ByVal Replace As String, ByVal vsFindOptionsValue As Integer, ByRef Tags As EnvDTE.TextRanges) As Boolean Implements EnvDTE.TextSelection.ReplacePattern
        Throw New NotImplementedException()
    End Function

    ''' <summary>Finds the text from the active point on, wrapping at the end, and selects it.</summary>
    Public Function FindText(ByVal Pattern As String, Optional ByVal vsFindOptionsValue As Integer = 0) As Boolean Implements EnvDTE.TextSelection.FindText
        Return Find2.Search(Me, Pattern, vsFindOptionsValue, 0, Document.Buffer.Text.Length)
    End Function

    Public Function ReplaceText(ByVal Pattern As String, ByVal Replace As String, Optional ByVal vsFindOptionsValue As Integer = 0) As Boolean Implements EnvDTE.TextSelection.ReplaceText
        Throw New NotImplementedException()
    End Function

End Class
