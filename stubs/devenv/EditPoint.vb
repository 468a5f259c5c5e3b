' The IDE stand-in's one point class for EditPoint, TextPoint and VirtualPoint: an offset in a
' document's text that moves along with the edits made before it.
Public Class EditPoint
    Implements EnvDTE.EditPoint
    Implements EnvDTE.VirtualPoint

    Public ReadOnly Document As TextDocument
    Public Offset As Integer

    Public Sub New(ByVal document As TextDocument, ByVal offset As Integer)
        Me.Document = document
        Me.Offset = Math.Max(0, Math.Min(offset, document.Buffer.Text.Length))
        document.Buffer.Track(Me)
    End Sub

    Public ReadOnly Property Buffer() As TextBuffer
        Get
            Return Document.Buffer
        End Get
    End Property

    ''' <summary>The offset of a point given as a TextPoint, or of a count of characters from here.</summary>
    Public Function OffsetOf(ByVal pointOrCount As Object) As Integer
        If TypeOf pointOrCount Is EditPoint Then Return CType(pointOrCount, EditPoint).Offset
        Return Buffer.Move(Offset, CInt(pointOrCount))
    End Function

    Public Function EqualTo(ByVal Point As EnvDTE.TextPoint) As Boolean Implements EnvDTE.EditPoint.EqualTo, EnvDTE.TextPoint.EqualTo, EnvDTE.VirtualPoint.EqualTo
        Return Offset = OffsetOf(Point)
    End Function

    Public Function LessThan(ByVal Point As EnvDTE.TextPoint) As Boolean Implements EnvDTE.EditPoint.LessThan, EnvDTE.TextPoint.LessThan, EnvDTE.VirtualPoint.LessThan
        Return Offset < OffsetOf(Point)
    End Function

    Public Function GreaterThan(ByVal Point As EnvDTE.TextPoint) As Boolean Implements EnvDTE.EditPoint.GreaterThan, EnvDTE.TextPoint.GreaterThan, EnvDTE.VirtualPoint.GreaterThan
        Return Offset > OffsetOf(Point)
    End Function

    ''' <summary>Moves the pane's top line to this point's line (top: that line; centred: half a
    ''' 40-line pane above it).</summary>
    Public Function TryToShow(Optional ByVal How As EnvDTE.vsPaneShowHow = EnvDTE.vsPaneShowHow.vsPaneShowCentered, Optional ByVal PointOrCount As Object = Nothing) As Boolean Implements EnvDTE.EditPoint.TryToShow, EnvDTE.TextPoint.TryToShow, EnvDTE.VirtualPoint.TryToShow
        Dim top As Integer = If(How = EnvDTE.vsPaneShowHow.vsPaneShowTop, Line, Math.Max(1, Line - 20))
        Document.TopLine = top
        Return True
    End Function

    Public Function CreateEditPoint() As EnvDTE.EditPoint Implements EnvDTE.EditPoint.CreateEditPoint, EnvDTE.TextPoint.CreateEditPoint, EnvDTE.VirtualPoint.CreateEditPoint
        Return New EditPoint(Document, Offset)
    End Function

    Public Sub CharLeft(Optional ByVal [Count] As Integer = 1) Implements EnvDTE.EditPoint.CharLeft
        Offset = Buffer.Move(Offset, -[Count])
    End Sub

    Public Sub CharRight(Optional ByVal [Count] As Integer = 1) Implements EnvDTE.EditPoint.CharRight
        Offset = Buffer.Move(Offset, [Count])
    End Sub

    Public Sub EndOfLine() Implements EnvDTE.EditPoint.EndOfLine
        Offset = Buffer.LineEnd(Line)
    End Sub

    Public Sub StartOfLine() Implements EnvDTE.EditPoint.StartOfLine
        Offset = Buffer.LineStart(Line)
    End Sub

    Public Sub EndOfDocument() Implements EnvDTE.EditPoint.EndOfDocument
        Offset = Buffer.Text.Length
    End Sub

    Public Sub StartOfDocument() Implements EnvDTE.EditPoint.StartOfDocument
        Offset = 0
    End Sub

    Public Sub WordLeft(Optional ByVal [Count] As Integer = 1) Implements EnvDTE.EditPoint.WordLeft
        For i As Integer = 1 To [Count]
            Offset = Buffer.WordLeft(Offset)
        Next
    End Sub

    Public Sub WordRight(Optional ByVal [Count] As Integer = 1) Implements EnvDTE.EditPoint.WordRight
        For i As Integer = 1 To [Count]
            Offset = Buffer.WordRight(Offset)
        Next
    End Sub

    Public Sub LineUp(Optional ByVal [Count] As Integer = 1) Implements EnvDTE.EditPoint.LineUp
        Offset = Buffer.OffsetOf(Math.Max(1, Line - [Count]), LineCharOffset)
    End Sub

    Public Sub LineDown(Optional ByVal [Count] As Integer = 1) Implements EnvDTE.EditPoint.LineDown
        Offset = Buffer.OffsetOf(Math.Min(Buffer.LineCount, Line + [Count]), LineCharOffset)
    End Sub

    Public Sub MoveToPoint(ByVal Point As EnvDTE.TextPoint) Implements EnvDTE.EditPoint.MoveToPoint
        Offset = OffsetOf(Point)
    End Sub

    Public Sub MoveToLineAndOffset(ByVal Line As Integer, ByVal Offset As Integer) Implements EnvDTE.EditPoint.MoveToLineAndOffset
        If Line < 1 OrElse Line > Buffer.LineCount OrElse Offset < 1 Then Throw New ArgumentException("The parameter is incorrect.")
        Me.Offset = Buffer.OffsetOf(Line, Offset)
    End Sub

    Public Sub MoveToAbsoluteOffset(ByVal Offset As Integer) Implements EnvDTE.EditPoint.MoveToAbsoluteOffset
        Me.Offset = Buffer.Move(0, Offset - 1)
    End Sub

    Public Sub Insert(ByVal [Text] As String) Implements EnvDTE.EditPoint.Insert
        Buffer.Replace(Offset, 0, [Text], Me)
    End Sub

    Public Function GetText(ByVal PointOrCount As Object) As String Implements EnvDTE.EditPoint.GetText
        Dim other As Integer = OffsetOf(PointOrCount)
        Return Buffer.Text.Substring(Math.Min(Offset, other), Math.Abs(other - Offset))
    End Function

    Public Function GetLines(ByVal Start As Integer, ByVal ExclusiveEnd As Integer) As String Implements EnvDTE.EditPoint.GetLines
        Dim s As Integer = Buffer.LineStart(Start)
        Return Buffer.Text.Substring(s, Buffer.LineEnd(ExclusiveEnd - 1) - s)
    End Function

    Public Sub [Delete](ByVal PointOrCount As Object) Implements EnvDTE.EditPoint.[Delete]
        Dim other As Integer = OffsetOf(PointOrCount)
        Buffer.Replace(Math.Min(Offset, other), Math.Abs(other - Offset), "")
    End Sub

    ''' <summary>Records the text from here to the point or count as a collapsed section.</summary>
    Public Sub OutlineSection(ByVal PointOrCount As Object) Implements EnvDTE.EditPoint.OutlineSection
        Document.Outline(Offset, OffsetOf(PointOrCount))
    End Sub

    Public Sub ChangeCase(ByVal PointOrCount As Object, ByVal How As EnvDTE.vsCaseOptions) Implements EnvDTE.EditPoint.ChangeCase
        Dim other As Integer = OffsetOf(PointOrCount)
        Dim s As Integer = Math.Min(Offset, other)
        Dim text As String = Buffer.Text.Substring(s, Math.Abs(other - Offset))
        Select Case How
            Case EnvDTE.vsCaseOptions.vsCaseOptionsUppercase : text = text.ToUpper()
            Case EnvDTE.vsCaseOptions.vsCaseOptionsLowercase : text = text.ToLower()
            Case Else : text = StrConv(text, VbStrConv.ProperCase)
        End Select
        Buffer.Replace(s, text.Length, text)
    End Sub

    Public Sub DeleteWhitespace(Optional ByVal Direction As EnvDTE.vsWhitespaceOptions = EnvDTE.vsWhitespaceOptions.vsWhitespaceOptionsHorizontal) Implements EnvDTE.EditPoint.DeleteWhitespace
        Dim blanks As Char() = If(Direction = EnvDTE.vsWhitespaceOptions.vsWhitespaceOptionsVertical, New Char() {ControlChars.Cr, ControlChars.Lf}, New Char() {" "c, ControlChars.Tab})
        Dim s As Integer = Offset
        Dim e As Integer = Offset
        While s > 0 AndAlso Array.IndexOf(blanks, Buffer.Text(s - 1)) >= 0
            s -= 1
        End While
        While e < Buffer.Text.Length AndAlso Array.IndexOf(blanks, Buffer.Text(e)) >= 0
            e += 1
        End While
        Buffer.Replace(s, e - s, "")
    End Sub

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.EditPoint.DTE, EnvDTE.TextPoint.DTE, EnvDTE.VirtualPoint.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    Public ReadOnly Property [Parent]() As EnvDTE.TextDocument Implements EnvDTE.EditPoint.[Parent], EnvDTE.TextPoint.[Parent], EnvDTE.VirtualPoint.[Parent]
        Get
            Return Document
        End Get
    End Property

    Public ReadOnly Property Line() As Integer Implements EnvDTE.EditPoint.Line, EnvDTE.TextPoint.Line, EnvDTE.VirtualPoint.Line
        Get
            Return Buffer.LineOf(Offset)
        End Get
    End Property

    Public ReadOnly Property LineCharOffset() As Integer Implements EnvDTE.EditPoint.LineCharOffset, EnvDTE.TextPoint.LineCharOffset, EnvDTE.VirtualPoint.LineCharOffset
        Get
            Return Offset - Buffer.LineStart(Line) + 1
        End Get
    End Property

    Public ReadOnly Property AbsoluteCharOffset() As Integer Implements EnvDTE.EditPoint.AbsoluteCharOffset, EnvDTE.TextPoint.AbsoluteCharOffset, EnvDTE.VirtualPoint.AbsoluteCharOffset
        Get
            Return Offset - Buffer.Text.Substring(0, Offset).Split(New String() {vbCrLf}, StringSplitOptions.None).Length + 2
        End Get
    End Property

    Public ReadOnly Property DisplayColumn() As Integer Implements EnvDTE.EditPoint.DisplayColumn, EnvDTE.TextPoint.DisplayColumn, EnvDTE.VirtualPoint.DisplayColumn
        Get
            Return Buffer.DisplayColumn(Offset)
        End Get
    End Property

    Public ReadOnly Property AtEndOfDocument() As Boolean Implements EnvDTE.EditPoint.AtEndOfDocument, EnvDTE.TextPoint.AtEndOfDocument, EnvDTE.VirtualPoint.AtEndOfDocument
        Get
            Return Offset = Buffer.Text.Length
        End Get
    End Property

    Public ReadOnly Property AtStartOfDocument() As Boolean Implements EnvDTE.EditPoint.AtStartOfDocument, EnvDTE.TextPoint.AtStartOfDocument, EnvDTE.VirtualPoint.AtStartOfDocument
        Get
            Return Offset = 0
        End Get
    End Property

    Public ReadOnly Property AtEndOfLine() As Boolean Implements EnvDTE.EditPoint.AtEndOfLine, EnvDTE.TextPoint.AtEndOfLine, EnvDTE.VirtualPoint.AtEndOfLine
        Get
            Return Offset = Buffer.LineEnd(Line)
        End Get
    End Property

    Public ReadOnly Property AtStartOfLine() As Boolean Implements EnvDTE.EditPoint.AtStartOfLine, EnvDTE.TextPoint.AtStartOfLine, EnvDTE.VirtualPoint.AtStartOfLine
        Get
            Return Offset = Buffer.LineStart(Line)
        End Get
    End Property

    Public ReadOnly Property LineLength() As Integer Implements EnvDTE.EditPoint.LineLength, EnvDTE.TextPoint.LineLength, EnvDTE.VirtualPoint.LineLength
        Get
            Return Buffer.LineEnd(Line) - Buffer.LineStart(Line)
        End Get
    End Property

    ''' <summary>
    ''' A point here never lies in virtual space, so VirtualCharOffset and VirtualDisplayColumn just
    ''' repeat LineCharOffset and DisplayColumn; in Visual Studio they can go past the end of the
    ''' line.
    ''' </summary>
    Public ReadOnly Property VirtualCharOffset() As Integer Implements EnvDTE.VirtualPoint.VirtualCharOffset
        Get
            Return LineCharOffset
        End Get
    End Property

    Public ReadOnly Property VirtualDisplayColumn() As Integer Implements EnvDTE.VirtualPoint.VirtualDisplayColumn
        Get
            Return DisplayColumn
        End Get
    End Property

    ''' <summary>
    ''' SetBookmark, ClearBookmark, NextBookmark and PreviousBookmark throw NotImplementedException
    ''' here, where Visual Studio sets, clears and moves between bookmarks.
    ''' </summary>
    Public Sub SetBookmark() Implements EnvDTE.EditPoint.SetBookmark
        Throw New NotImplementedException()
    End Sub

    Public Sub ClearBookmark() Implements EnvDTE.EditPoint.ClearBookmark
        Throw New NotImplementedException()
    End Sub

    Public Function NextBookmark() As Boolean Implements EnvDTE.EditPoint.NextBookmark
        Throw New NotImplementedException()
    End Function

    Public Function PreviousBookmark() As Boolean Implements EnvDTE.EditPoint.PreviousBookmark
        Throw New NotImplementedException()
    End Function

    ''' <summary>Inserts spaces up to the display column; nothing where the point is past it.</summary>
    Public Sub PadToColumn(ByVal Column As Integer) Implements EnvDTE.EditPoint.PadToColumn
        If DisplayColumn < Column Then Insert(New String(" "c, Column - DisplayColumn))
    End Sub

    ''' <summary>
    ''' InsertFromFile, ReadOnly, Indent, Unindent and ReplaceText throw NotImplementedException,
    ''' unlike Visual Studio, which carries each of them out.
    ''' </summary>
    Public Sub InsertFromFile(ByVal File As String) Implements EnvDTE.EditPoint.InsertFromFile
        Throw New NotImplementedException()
    End Sub

    Public Function [ReadOnly](ByVal PointOrCount As Object) As Boolean Implements EnvDTE.EditPoint.[ReadOnly]
        Throw New NotImplementedException()
    End Function

    Public Sub Indent(Optional ByVal Point As EnvDTE.TextPoint = Nothing, Optional ByVal [Count] As Integer = 1) Implements EnvDTE.EditPoint.Indent
        Throw New NotImplementedException()
    End Sub

    Public Sub Unindent(Optional ByVal Point As EnvDTE.TextPoint = Nothing, Optional ByVal [Count] As Integer = 1) Implements EnvDTE.EditPoint.Unindent
        Throw New NotImplementedException()
    End Sub

    Public Sub ReplaceText(ByVal PointOrCount As Object, ByVal [Text] As String, ByVal Flags As Integer) Implements EnvDTE.EditPoint.ReplaceText
        Throw New NotImplementedException()
    End Sub

End Class
