' The IDE stand-in's text of one document, with the edit points that move along with its edits.
Public Class TextBuffer
    Public Text As String
    Public Changed As Boolean
    Public Edited As Boolean
    Private ReadOnly points As New List(Of WeakReference)
    Private starts As List(Of Integer)

    Public Sub New(ByVal text As String)
        Me.Text = text
    End Sub

    Public Sub Track(ByVal point As EditPoint)
        points.Add(New WeakReference(point))
    End Sub

    ''' <summary>Replaces length characters at offset with newText. Points after the change move
    ''' with it, points inside it go to its end (or stay, where the new text is as long as the
    ''' old), and mover goes to the end of the new text.</summary>
    Public Sub Replace(ByVal offset As Integer, ByVal length As Integer, ByVal newText As String, Optional ByVal mover As EditPoint = Nothing)
        If length = 0 AndAlso newText.Length = 0 Then Return
        Text = Text.Remove(offset, length).Insert(offset, newText)
        Changed = True
        Edited = True
        starts = Nothing
        points.RemoveAll(Function(w) Not w.IsAlive)
        For Each w As WeakReference In points
            Dim p As EditPoint = CType(w.Target, EditPoint)
            If p Is Nothing Then Continue For
            If p Is mover Then
                p.Offset = offset + newText.Length
            ElseIf p.Offset >= offset + length AndAlso p.Offset > offset Then
                p.Offset += newText.Length - length
            ElseIf p.Offset > offset AndAlso newText.Length <> length Then
                p.Offset = offset + newText.Length
            End If
        Next
    End Sub

    ''' <summary>The line break this text uses most: its first one, else CR LF.</summary>
    Public Function NewLine() As String
        Dim i As Integer = Text.IndexOfAny(New Char() {ControlChars.Cr, ControlChars.Lf})
        If i < 0 Then Return vbCrLf
        If Text(i) = ControlChars.Cr AndAlso i + 1 < Text.Length AndAlso Text(i + 1) = ControlChars.Lf Then Return vbCrLf
        Return Text(i).ToString()
    End Function

    Private Function LineStarts() As List(Of Integer)
        If starts Is Nothing Then
            starts = New List(Of Integer) From {0}
            Dim i As Integer = 0
            While i < Text.Length
                If Text(i) = ControlChars.Cr AndAlso i + 1 < Text.Length AndAlso Text(i + 1) = ControlChars.Lf Then i += 1
                If Text(i) = ControlChars.Cr OrElse Text(i) = ControlChars.Lf Then starts.Add(i + 1)
                i += 1
            End While
        End If
        Return starts
    End Function

    Public ReadOnly Property LineCount() As Integer
        Get
            Return LineStarts().Count
        End Get
    End Property

    ''' <summary>The 1-based line that holds offset.</summary>
    Public Function LineOf(ByVal offset As Integer) As Integer
        Dim s As List(Of Integer) = LineStarts()
        Dim i As Integer = s.BinarySearch(offset)
        Return If(i >= 0, i + 1, Not i)
    End Function

    Public Function LineStart(ByVal line As Integer) As Integer
        Dim s As List(Of Integer) = LineStarts()
        Return s(Math.Max(0, Math.Min(line, s.Count) - 1))
    End Function

    ''' <summary>The offset where the line's text ends, before its line break.</summary>
    Public Function LineEnd(ByVal line As Integer) As Integer
        Dim s As List(Of Integer) = LineStarts()
        line = Math.Max(1, Math.Min(line, s.Count))
        If line = s.Count Then Return Text.Length
        Dim e As Integer = s(line) - 1
        If e > s(line - 1) AndAlso Text(e) = ControlChars.Lf AndAlso Text(e - 1) = ControlChars.Cr Then e -= 1
        Return e
    End Function

    Public Function LineText(ByVal line As Integer) As String
        Return Text.Substring(LineStart(line), LineEnd(line) - LineStart(line))
    End Function

    ''' <summary>The offset of a 1-based line and character offset, kept within the line.</summary>
    Public Function OffsetOf(ByVal line As Integer, ByVal charOffset As Integer) As Integer
        Return Math.Min(LineStart(line) + Math.Max(charOffset, 1) - 1, LineEnd(line))
    End Function

    ''' <summary>The display column of offset: a tab reaches the next multiple of 4.</summary>
    Public Function DisplayColumn(ByVal offset As Integer) As Integer
        Dim column As Integer = 1
        For i As Integer = LineStart(LineOf(offset)) To offset - 1
            column = If(Text(i) = ControlChars.Tab, ((column - 1) \ 4 + 1) * 4 + 1, column + 1)
        Next
        Return column
    End Function

    ''' <summary>The offset on line whose display column is column, or the line's end.</summary>
    Public Function OffsetOfColumn(ByVal line As Integer, ByVal column As Integer) As Integer
        Dim i As Integer = LineStart(line)
        Dim e As Integer = LineEnd(line)
        While i < e AndAlso DisplayColumn(i + 1) <= column
            i += 1
        End While
        Return i
    End Function

    ''' <summary>The offset one character right of offset; a line break counts as one.</summary>
    Public Function NextOffset(ByVal offset As Integer) As Integer
        If offset >= Text.Length Then Return Text.Length
        If Text(offset) = ControlChars.Cr AndAlso offset + 1 < Text.Length AndAlso Text(offset + 1) = ControlChars.Lf Then Return offset + 2
        Return offset + 1
    End Function

    Public Function PreviousOffset(ByVal offset As Integer) As Integer
        If offset <= 0 Then Return 0
        If Text(offset - 1) = ControlChars.Lf AndAlso offset > 1 AndAlso Text(offset - 2) = ControlChars.Cr Then Return offset - 2
        Return offset - 1
    End Function

    ''' <summary>Moves count characters from offset, left where count is negative.</summary>
    Public Function Move(ByVal offset As Integer, ByVal count As Integer) As Integer
        For i As Integer = 1 To Math.Abs(count)
            offset = If(count > 0, NextOffset(offset), PreviousOffset(offset))
        Next
        Return offset
    End Function

    Private Function Kind(ByVal offset As Integer) As Integer
        Dim c As Char = Text(offset)
        If c = ControlChars.Cr OrElse c = ControlChars.Lf Then Return 0
        If c = " "c OrElse c = ControlChars.Tab Then Return 1
        If Char.IsLetterOrDigit(c) OrElse c = "_"c Then Return 2
        Return 3
    End Function

    ''' <summary>The start of the next word: past this word or run of punctuation, or past a line
    ''' break, then past spaces.</summary>
    Public Function WordRight(ByVal offset As Integer) As Integer
        If offset >= Text.Length Then Return offset
        Dim k As Integer = Kind(offset)
        If k = 0 Then
            offset = NextOffset(offset)
        ElseIf k <> 1 Then
            While offset < Text.Length AndAlso Kind(offset) = k
                offset += 1
            End While
        End If
        While offset < Text.Length AndAlso Kind(offset) = 1
            offset += 1
        End While
        Return offset
    End Function

    Public Function WordLeft(ByVal offset As Integer) As Integer
        While offset > 0 AndAlso Kind(offset - 1) = 1
            offset -= 1
        End While
        If offset = 0 Then Return 0
        Dim k As Integer = Kind(offset - 1)
        If k = 0 Then Return PreviousOffset(offset)
        While offset > 0 AndAlso Kind(offset - 1) = k
            offset -= 1
        End While
        Return offset
    End Function
End Class
