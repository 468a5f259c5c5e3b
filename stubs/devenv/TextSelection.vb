' The IDE stand-in's TextSelection: an anchor and an active point in a document's text.
Partial Public Class TextSelection
    Implements EnvDTE.TextSelection

    Public ReadOnly Document As TextDocument
    Public ReadOnly Anchor As EditPoint
    Public ReadOnly Active As EditPoint

    Public Sub New(ByVal document As TextDocument)
        Me.Document = document
        Anchor = New EditPoint(document, 0)
        Active = New EditPoint(document, 0)
    End Sub

    Private ReadOnly Property Buffer() As TextBuffer
        Get
            Return Document.Buffer
        End Get
    End Property

    Public ReadOnly Property Top() As Integer
        Get
            Return Math.Min(Anchor.Offset, Active.Offset)
        End Get
    End Property

    Public ReadOnly Property Bottom() As Integer
        Get
            Return Math.Max(Anchor.Offset, Active.Offset)
        End Get
    End Property

    ''' <summary>Moves the active point to offset; without extend the anchor follows it.</summary>
    Public Sub MoveTo(ByVal offset As Integer, ByVal extend As Boolean)
        Active.Offset = offset
        If Not extend Then Anchor.Offset = offset
    End Sub

    ''' <summary>Selects from one offset to another, the active point at the second.</summary>
    Public Sub SelectRange(ByVal anchorOffset As Integer, ByVal activeOffset As Integer)
        Anchor.Offset = anchorOffset
        Active.Offset = activeOffset
    End Sub

    ''' <summary>Replaces the selected text and returns where the new text starts.</summary>
    Private Function ReplaceSelection(ByVal text As String) As Integer
        Dim s As Integer = Top
        Buffer.Replace(s, Bottom - s, text)
        Return s
    End Function

    Public Sub ChangeCase(ByVal How As EnvDTE.vsCaseOptions) Implements EnvDTE.TextSelection.ChangeCase
        Active.ChangeCase(Anchor, How)
    End Sub

    Public Sub CharLeft(Optional ByVal Extend As Boolean = False, Optional ByVal [Count] As Integer = 1) Implements EnvDTE.TextSelection.CharLeft
        If Not Extend AndAlso Not IsEmpty Then
            MoveTo(Top, False)
            [Count] -= 1
        End If
        MoveTo(Buffer.Move(Active.Offset, -[Count]), Extend)
    End Sub

    Public Sub CharRight(Optional ByVal Extend As Boolean = False, Optional ByVal [Count] As Integer = 1) Implements EnvDTE.TextSelection.CharRight
        If Not Extend AndAlso Not IsEmpty Then
            MoveTo(Bottom, False)
            [Count] -= 1
        End If
        MoveTo(Buffer.Move(Active.Offset, [Count]), Extend)
    End Sub

    Public Sub Collapse() Implements EnvDTE.TextSelection.Collapse
        Anchor.Offset = Active.Offset
    End Sub

    Public Sub OutlineSection() Implements EnvDTE.TextSelection.OutlineSection
        Document.Outline(Top, Bottom)
        Collapse()
    End Sub

    Public Sub [Delete](Optional ByVal [Count] As Integer = 1) Implements EnvDTE.TextSelection.[Delete]
        If IsEmpty Then Active.Offset = Buffer.Move(Active.Offset, [Count])
        ReplaceSelection("")
    End Sub

    Public Sub DeleteLeft(Optional ByVal [Count] As Integer = 1) Implements EnvDTE.TextSelection.DeleteLeft
        If IsEmpty Then Active.Offset = Buffer.Move(Active.Offset, -[Count])
        ReplaceSelection("")
    End Sub

    Public Sub DeleteWhitespace(Optional ByVal Direction As EnvDTE.vsWhitespaceOptions = EnvDTE.vsWhitespaceOptions.vsWhitespaceOptionsHorizontal) Implements EnvDTE.TextSelection.DeleteWhitespace
        Active.DeleteWhitespace(Direction)
        Collapse()
    End Sub

    Public Sub EndOfLine(Optional ByVal Extend As Boolean = False) Implements EnvDTE.TextSelection.EndOfLine
        MoveTo(Buffer.LineEnd(Active.Line), Extend)
    End Sub

    Public Sub StartOfLine(Optional ByVal Where As EnvDTE.vsStartOfLineOptions = EnvDTE.vsStartOfLineOptions.vsStartOfLineOptionsFirstColumn, Optional ByVal Extend As Boolean = False) Implements EnvDTE.TextSelection.StartOfLine
        Dim s As Integer = Buffer.LineStart(Active.Line)
        If Where = EnvDTE.vsStartOfLineOptions.vsStartOfLineOptionsFirstText Then
            Dim text As String = Buffer.LineText(Active.Line)
            s += text.Length - text.TrimStart(" "c, ControlChars.Tab).Length
        End If
        MoveTo(s, Extend)
    End Sub

    Public Sub EndOfDocument(Optional ByVal Extend As Boolean = False) Implements EnvDTE.TextSelection.EndOfDocument
        MoveTo(Buffer.Text.Length, Extend)
    End Sub

    Public Sub StartOfDocument(Optional ByVal Extend As Boolean = False) Implements EnvDTE.TextSelection.StartOfDocument
        MoveTo(0, Extend)
    End Sub

    Public Sub GotoLine(ByVal Line As Integer, Optional ByVal [Select] As Boolean = False) Implements EnvDTE.TextSelection.GotoLine
        If Line < 1 OrElse Line > Buffer.LineCount Then Throw New ArgumentException("The parameter is incorrect.")
        MoveTo(Buffer.LineStart(Line), False)
        If [Select] Then SelectLine()
    End Sub

    ''' <summary>Inserts text as vsInsertFlags say: in place of the selection, or at its start or
    ''' end; then collapsed to the new text's end or start, or selecting it.</summary>
    Public Sub Insert(ByVal [Text] As String, Optional ByVal vsInsertFlagsCollapseToEndValue As Integer = 1) Implements EnvDTE.TextSelection.Insert
        Dim flags As Integer = vsInsertFlagsCollapseToEndValue
        Dim s As Integer, e As Integer
        If (flags And EnvDTE.vsInsertFlags.vsInsertFlagsInsertAtStart) <> 0 Then
            s = Top : e = Bottom + [Text].Length
            Buffer.Replace(s, 0, [Text])
        ElseIf (flags And EnvDTE.vsInsertFlags.vsInsertFlagsInsertAtEnd) <> 0 Then
            s = Top : e = Bottom + [Text].Length
            Buffer.Replace(Bottom, 0, [Text])
        Else
            s = ReplaceSelection([Text]) : e = s + [Text].Length
        End If
        If (flags And EnvDTE.vsInsertFlags.vsInsertFlagsContainNewText) <> 0 Then
            SelectRange(s, e)
        ElseIf (flags And EnvDTE.vsInsertFlags.vsInsertFlagsCollapseToStart) <> 0 Then
            SelectRange(s, s)
        Else
            SelectRange(e, e)
        End If
    End Sub

    Public Sub LineDown(Optional ByVal Extend As Boolean = False, Optional ByVal [Count] As Integer = 1) Implements EnvDTE.TextSelection.LineDown
        Dim column As Integer = Active.DisplayColumn
        MoveTo(Buffer.OffsetOfColumn(Math.Min(Buffer.LineCount, Active.Line + [Count]), column), Extend)
    End Sub

    Public Sub LineUp(Optional ByVal Extend As Boolean = False, Optional ByVal [Count] As Integer = 1) Implements EnvDTE.TextSelection.LineUp
        Dim column As Integer = Active.DisplayColumn
        MoveTo(Buffer.OffsetOfColumn(Math.Max(1, Active.Line - [Count]), column), Extend)
    End Sub

    Public Sub MoveToPoint(ByVal Point As EnvDTE.TextPoint, Optional ByVal Extend As Boolean = False) Implements EnvDTE.TextSelection.MoveToPoint
        MoveTo(CType(Point, EditPoint).Offset, Extend)
    End Sub

    Public Sub MoveToLineAndOffset(ByVal Line As Integer, ByVal Offset As Integer, Optional ByVal Extend As Boolean = False) Implements EnvDTE.TextSelection.MoveToLineAndOffset
        If Line < 1 OrElse Line > Buffer.LineCount OrElse Offset < 1 Then Throw New ArgumentException("The parameter is incorrect.")
        MoveTo(Buffer.OffsetOf(Line, Offset), Extend)
    End Sub

    Public Sub MoveToAbsoluteOffset(ByVal Offset As Integer, Optional ByVal Extend As Boolean = False) Implements EnvDTE.TextSelection.MoveToAbsoluteOffset
        MoveTo(Buffer.Move(0, Offset - 1), Extend)
    End Sub

    Public Sub MoveToDisplayColumn(ByVal Line As Integer, ByVal Column As Integer, Optional ByVal Extend As Boolean = False) Implements EnvDTE.TextSelection.MoveToDisplayColumn
        MoveTo(Buffer.OffsetOfColumn(Line, Column), Extend)
    End Sub

    Public Sub NewLine(Optional ByVal [Count] As Integer = 1) Implements EnvDTE.TextSelection.NewLine
        Insert(String.Concat(Enumerable.Repeat(Buffer.NewLine(), [Count])))
    End Sub

    Public Sub SelectAll() Implements EnvDTE.TextSelection.SelectAll
        SelectRange(0, Buffer.Text.Length)
    End Sub

    ''' <summary>Selects the active point's line with its line break.</summary>
    Public Sub SelectLine() Implements EnvDTE.TextSelection.SelectLine
        Dim line As Integer = Active.Line
        SelectRange(Buffer.LineStart(line), If(line < Buffer.LineCount, Buffer.LineStart(line + 1), Buffer.Text.Length))
    End Sub

    Public Sub SwapAnchor() Implements EnvDTE.TextSelection.SwapAnchor
        SelectRange(Active.Offset, Anchor.Offset)
    End Sub

    Public Sub WordLeft(Optional ByVal Extend As Boolean = False, Optional ByVal [Count] As Integer = 1) Implements EnvDTE.TextSelection.WordLeft
        For i As Integer = 1 To [Count]
            MoveTo(Buffer.WordLeft(Active.Offset), Extend)
        Next
    End Sub

    Public Sub WordRight(Optional ByVal Extend As Boolean = False, Optional ByVal [Count] As Integer = 1) Implements EnvDTE.TextSelection.WordRight
        For i As Integer = 1 To [Count]
            MoveTo(Buffer.WordRight(Active.Offset), Extend)
        Next
    End Sub

    Public Sub Cancel() Implements EnvDTE.TextSelection.Cancel
        Collapse()
    End Sub

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.TextSelection.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    Public ReadOnly Property [Parent]() As EnvDTE.TextDocument Implements EnvDTE.TextSelection.[Parent]
        Get
            Return Document
        End Get
    End Property

    Public ReadOnly Property AnchorPoint() As EnvDTE.VirtualPoint Implements EnvDTE.TextSelection.AnchorPoint
        Get
            Return New EditPoint(Document, Anchor.Offset)
        End Get
    End Property

    Public ReadOnly Property ActivePoint() As EnvDTE.VirtualPoint Implements EnvDTE.TextSelection.ActivePoint
        Get
            Return New EditPoint(Document, Active.Offset)
        End Get
    End Property

    Public ReadOnly Property BottomLine() As Integer Implements EnvDTE.TextSelection.BottomLine
        Get
            Return Buffer.LineOf(Bottom)
        End Get
    End Property

    Public ReadOnly Property BottomPoint() As EnvDTE.VirtualPoint Implements EnvDTE.TextSelection.BottomPoint
        Get
            Return New EditPoint(Document, Bottom)
        End Get
    End Property

    Public ReadOnly Property CurrentColumn() As Integer Implements EnvDTE.TextSelection.CurrentColumn
        Get
            Return Active.DisplayColumn
        End Get
    End Property

    Public ReadOnly Property CurrentLine() As Integer Implements EnvDTE.TextSelection.CurrentLine
        Get
            Return Active.Line
        End Get
    End Property

    Public ReadOnly Property IsEmpty() As Boolean Implements EnvDTE.TextSelection.IsEmpty
        Get
            Return Anchor.Offset = Active.Offset
        End Get
    End Property

    Public ReadOnly Property IsActiveEndGreater() As Boolean Implements EnvDTE.TextSelection.IsActiveEndGreater
        Get
            Return Active.Offset > Anchor.Offset
        End Get
    End Property

    ''' <summary>Setting the text replaces the selection and collapses after the new text.</summary>
    Public Property [Text]() As String Implements EnvDTE.TextSelection.[Text]
        Get
            Return Buffer.Text.Substring(Top, Bottom - Top)
        End Get
        Set(ByVal value As String)
            Insert(value, EnvDTE.vsInsertFlags.vsInsertFlagsCollapseToEnd)
        End Set
    End Property

    Public ReadOnly Property TopLine() As Integer Implements EnvDTE.TextSelection.TopLine
        Get
            Return Buffer.LineOf(Top)
        End Get
    End Property

    Public ReadOnly Property TopPoint() As EnvDTE.VirtualPoint Implements EnvDTE.TextSelection.TopPoint
        Get
            Return New EditPoint(Document, Top)
        End Get
    End Property

    ''' <summary>
    ''' Mode is only stored, since nothing in this stub reads it, so box mode still selects a plain
    ''' run of text, unlike EnvDTE, where it selects a column block.
    ''' </summary>
    Public Property Mode() As EnvDTE.vsSelectionMode Implements EnvDTE.TextSelection.Mode

    ''' <summary>
    ''' Every bookmark member here throws, unlike EnvDTE, where they set, clear and move between
    ''' bookmarks in the document.
    ''' </summary>
    Public Sub ClearBookmark() Implements EnvDTE.TextSelection.ClearBookmark
        Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' Indent and Unindent throw in this stub, unlike EnvDTE, where they shift the selected lines
    ''' by Count indent levels.
    ''' </summary>
    Public Sub Indent(Optional ByVal [Count] As Integer = 1) Implements EnvDTE.TextSelection.Indent
        Throw New NotImplementedException()
    End Sub

    Public Sub Unindent(Optional ByVal [Count] As Integer = 1) Implements EnvDTE.TextSelection.Unindent
        Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' InsertFromFile throws here, unlike EnvDTE, where it inserts the named file's contents at the
    ''' selection.
    ''' </summary>
    Public Sub InsertFromFile(ByVal File As String) Implements EnvDTE.TextSelection.InsertFromFile
        Throw New NotImplementedException()
    End Sub

    Public Sub SetBookmark() Implements EnvDTE.TextSelection.SetBookmark
        Throw New NotImplementedException()
    End Sub

    Public Function NextBookmark() As Boolean Implements EnvDTE.TextSelection.NextBookmark
        Throw New NotImplementedException()
    End Function

    Public Function PreviousBookmark() As Boolean Implements EnvDTE.TextSelection.PreviousBookmark
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' PadToColumn, Tabify and Untabify throw in this stub, unlike EnvDTE, where they fill with
    ''' whitespace up to a column or convert between spaces and tabs.
    ''' </summary>
    Public Sub PadToColumn(ByVal Column As Integer) Implements EnvDTE.TextSelection.PadToColumn
        Throw New NotImplementedException()
    End Sub

    Public Sub Tabify() Implements EnvDTE.TextSelection.Tabify
        Throw New NotImplementedException()
    End Sub

    Public Sub Untabify() Implements EnvDTE.TextSelection.Untabify
        Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' Backspace throws here, unlike EnvDTE, where it deletes characters left of the active point;
    ''' DeleteLeft does that work in this stub.
    ''' </summary>
    Public Sub Backspace(Optional ByVal [Count] As Integer = 1) Implements EnvDTE.TextSelection.Backspace
        Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' DestructiveInsert throws, unlike EnvDTE, where it overwrites the text after the active
    ''' point.
    ''' </summary>
    Public Sub DestructiveInsert(ByVal [Text] As String) Implements EnvDTE.TextSelection.DestructiveInsert
        Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' This line-and-column MoveTo throws in this stub, unlike EnvDTE, where it moves the active
    ''' point there; the two-argument MoveTo and MoveToDisplayColumn do that work here.
    ''' </summary>
    Public Sub MoveTo(ByVal Line As Integer, ByVal Column As Integer, Optional ByVal Extend As Boolean = False) Implements EnvDTE.TextSelection.MoveTo
        Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' PageUp and PageDown throw here, unlike EnvDTE, where they move the active point by a page.
    ''' </summary>
    Public Sub PageUp(Optional ByVal Extend As Boolean = False, Optional ByVal [Count] As Integer = 1) Implements EnvDTE.TextSelection.PageUp
        Throw New NotImplementedException()
    End Sub

    Public Sub PageDown(Optional ByVal Extend As Boolean = False, Optional ByVal [Count] As Integer = 1) Implements EnvDTE.TextSelection.PageDown
        Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' These three properties throw, unlike EnvDTE, where they give the anchor's column, the pane
    ''' that shows the document and the selection's ranges.
    ''' </summary>
    Public ReadOnly Property AnchorColumn() As Integer Implements EnvDTE.TextSelection.AnchorColumn
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property TextPane() As EnvDTE.TextPane Implements EnvDTE.TextSelection.TextPane
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property TextRanges() As EnvDTE.TextRanges Implements EnvDTE.TextSelection.TextRanges
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class
