Imports EnvDTE
Imports EnvDTE80

Namespace Samples
Public Module VSEditor
    Private Const passedString As String = "Passed"

    '''************************************************************************
    ' Procedure: CommentRegion
    ' Summary:   In languages that support line-oriented comments (as opposed
    '            to block comments), comment out the currently-selected region.
    '**************************************************************************
    Public Sub CommentRegion()
        ' The first insert goes at the selection's top point; after that, StartOfLine puts each
        ' prefix at column 1 of the following line.
        Dim ts As TextSelection
        Dim ep As EditPoint
        Dim bp As TextPoint
        Dim startTag As String
        Dim l1 As Integer

        ts = DTE.ActiveDocument.Selection
        ep = ts.TopPoint.CreateEditPoint()
        bp = ts.BottomPoint

        startTag = LineOrientedCommentStart(Nothing)

        ' Groups every insert into one undo step. Close sits in Finally so the undo context is
        ' closed even if an insert throws.
        DTE.UndoContext.Open("Comment Region")
        Try
            ' The loop tests the line it has just prefixed, so it runs at least once and the
            ' bottom line is included.
            Do
                l1 = ep.Line
                ep.Insert(startTag)
                ep.LineDown()
                ep.StartOfLine()
            Loop While l1 <> bp.Line
        Finally
            DTE.UndoContext.Close()
        End Try
    End Sub

    '''************************************************************************
    ' Procedure: NewCommentLine
    ' Summary:   Insert a new line and start a comment there.
    '**************************************************************************
    Public Sub NewCommentLine()
        Dim ts As TextSelection

        ts = DTE.ActiveWindow.Selection

        ts.NewLine()
        ' Collapsing to the end leaves the caret after the prefix, so the space and any typing
        ' follow it.
        ts.Insert(LineOrientedCommentStart(Nothing), vsInsertFlags.vsInsertFlagsCollapseToEnd)
        ts.Insert(" ", vsInsertFlags.vsInsertFlagsCollapseToEnd)
    End Sub

    '''************************************************************************
    ' Procedure: SaveBackup
    ' Summary:   Save the current buffer to a different file name.
    '            The new file is then closed and the original file
    '            becomes the new active document.  This is a convenient
    '            way to save the current state of a file to a backup file name.
    '**************************************************************************
    Public Sub SaveBackup()
        Dim backupFileName As String
        Dim textDoc As TextDocument
        Dim startPt As EditPoint
        Dim endPt As EditPoint
        Dim allText As String
        ' Everything below reads ActiveDocument, so there is nothing to back up without one.
        If DTE.ActiveDocument Is Nothing Then
            Return
        End If
        ' For example, Form1.vb is backed up as Form1.vb.bak next to it.
        backupFileName = DTE.ActiveDocument.FullName & ".bak"

        textDoc = DTE.ActiveDocument.Object("")
        startPt = textDoc.StartPoint.CreateEditPoint
        endPt = textDoc.EndPoint.CreateEditPoint
        ' The text must be read before NewFile, because after that call DTE.ActiveDocument is the
        ' new file.
        allText = startPt.GetText(endPt)

        DTE.ItemOperations.NewFile("General\Text File")

        DTE.ActiveDocument.Object("TextDocument").Selection.Insert(allText)

        ' Saving under a name writes only the new buffer. The original document is neither saved
        ' nor changed.
        DTE.ActiveDocument.Save(backupFileName)

        ' The copy is already on disk, so it is closed without saving again.
        DTE.ActiveDocument.Close(vsSaveChanges.vsSaveChangesNo)

    End Sub

    '''************************************************************************
    ' Procedure: OneFunctionView
    ' Summary:   Collapse the enclosing scope that excludes the current
    '            function.
    '**************************************************************************
    Public Sub OneFunctionView()
        Dim selection As TextSelection
        Dim currentPoint As EditPoint
        Dim tempPoint As EditPoint

        selection = DTE.ActiveWindow.Selection
        ' currentPoint keeps the caret for the final restore, while tempPoint is moved around.
        currentPoint = selection.ActivePoint.CreateEditPoint()
        tempPoint = selection.ActivePoint.CreateEditPoint()

        ' LineUp moves one line above the body start, so the function header stays outside the
        ' collapsed region.
        tempPoint.MoveToPoint(tempPoint.CodeElement(vsCMElement.vsCMElementFunction).GetStartPoint(vsCMPart.vsCMPartBody))
        tempPoint.LineUp()
        selection.MoveToPoint(tempPoint)
        selection.StartOfDocument(True)
        selection.OutlineSection()

        ' The function lookup needs a point inside the function, and tempPoint now sits above it.
        tempPoint.MoveToPoint(currentPoint)
        tempPoint.MoveToPoint(tempPoint.CodeElement(vsCMElement.vsCMElementFunction).GetEndPoint(vsCMPart.vsCMPartBody))

        ' LineDown moves one line below the body end, so the line holding the end stays outside
        ' the collapsed region.
        tempPoint.LineDown()
        selection.MoveToPoint(tempPoint)
        selection.EndOfDocument(True)
        selection.OutlineSection()

        selection.MoveToPoint(currentPoint)
    End Sub

    '''************************************************************************
    ' Procedure: BeginningOfFunction
    ' Summary:   Move to the beginning of the current function.
    '**************************************************************************
    Public Sub BeginningOfFunction()
        Dim selection As TextSelection
        Dim element As CodeElement

        selection = DTE.ActiveWindow.Selection
        ' Any exception from the lookup or the move is swallowed, and the command then does
        ' nothing.
        Try
            element = selection.ActivePoint.CodeElement(vsCMElement.vsCMElementFunction)
            If element Is Nothing = False Then
                ' The header part puts the caret on the declaration rather than inside the body.
                selection.MoveToPoint(element.GetStartPoint(vsCMPart.vsCMPartHeader))
            End If
        Catch
        End Try
    End Sub

    '''************************************************************************
    ' Procedure: LineToTop
    ' Summary:   Scroll the window to place the current line at the top of the
    '            window.
    '**************************************************************************
    Public Sub LineToTop()
        Dim ts As TextSelection
        ts = DTE.ActiveWindow.Selection
        ts.ActivePoint.TryToShow(vsPaneShowHow.vsPaneShowTop)
    End Sub

    '''************************************************************************
    ' Procedure: EmacsStyleIndentLine
    ' Summary:   Indent lines as Emacs does.  If already at the correct
    '            indentation, tab.
    '**************************************************************************
    Public Sub EmacsStyleIndentLine()
        Dim ts As TextSelection
        Dim ep As EditPoint

        ts = DTE.ActiveWindow.Selection
        ' The caret is saved before SelectLine moves the active point. False collapses the
        ' selection back onto it.
        ep = ts.ActivePoint.CreateEditPoint()

        ts.SelectLine()

        ts.SmartFormat()
        ts.MoveToPoint(ep, False)
    End Sub

    '''************************************************************************
    ' Procedure: TopOfBlock
    ' Summary:   Go up to the beginning of the current block.
    '**************************************************************************
    Public Sub TopOfBlock()
        Dim newLevel As Long
        Dim ep As EditPoint
        Dim currentLevel As Long
        Dim ts As TextSelection
        Dim tp As TextDocument

        tp = DTE.ActiveDocument.Object("TextDocument")
        ep = tp.CreateEditPoint()
        ts = tp.Selection

        ep.LineDown(ts.ActivePoint.Line - 1)

        ' IndentLevel moves ep itself, up past blank lines onto the first non-blank character.
        currentLevel = IndentLevel(ep)

        If currentLevel = -1 Then
            Beep()
        Else
            newLevel = currentLevel
            ' Walks up through lines at the same or a deeper indent, and stops on the first line
            ' with a smaller indent column.
            While newLevel >= currentLevel
                newLevel = IndentLevel(ep)
                If newLevel = -1 Then
                    Beep()
                    Exit Sub
                End If
                If newLevel >= currentLevel Then
                    If ep.Line = 1 Then
                        Return
                    End If
                    ep.LineUp()
                End If
            End While

            ' ep sits on the first non-blank character, so the caret lands on the block opener's
            ' text, not at column 1.
            ts.MoveToLineAndOffset(ep.Line, ep.LineCharOffset)
        End If
    End Sub

    '''************************************************************************
    ' Procedure: IndentLevel
    ' Summary:   Return the indent level of a line.  If the line is
    '            empty, look backward to find the next non-empty line
    '            and indent to its level.  If no text can be found (new
    '            file), return -1.
    '**************************************************************************
    Public Function IndentLevel(ByVal editPoint As EditPoint)
        ' The result is the 1-based display column of the first non-blank character. Tabs count at
        ' their display width, so four leading spaces give 5.
        Dim currentLine As Long
        Do While True
            ' Start at the beginning of the line
            currentLine = editPoint.Line
            editPoint.StartOfLine()
            ' Skip over leading spaces
            SkipSpaceRight(editPoint)
            ' If the line is no longer the same, then the line's blank.
            If editPoint.Line <> currentLine Then
                ' SkipSpaceRight stepped onto the next line, so going up two lines reaches the
                ' line above the one just examined.
                editPoint.LineUp(2)
            Else
                ' An offset one past the line length means only spaces or tabs were on the line.
                ' The line counts as blank and the line above is tried.
                If editPoint.LineCharOffset = editPoint.LineLength + 1 Then
                    editPoint.LineUp()
                Else
                    ' This line is not blank; return the current column number
                    Return editPoint.DisplayColumn
                End If
            End If
            ' If we've reached the beginning of the file, there's
            ' no indent level, so return -1.
            If editPoint.Line <> currentLine - 1 Then
                Return -1
            End If
        Loop
    End Function

    '''************************************************************************
    ' Procedure: SkipSpaceRight
    ' Summary:   Skip spaces and tabs to the right.
    '**************************************************************************
    Public Sub SkipSpaceRight(ByVal editPoint As EditPoint)
        Dim previousCharOffset As Long
        Dim currentLine As Long

        currentLine = editPoint.Line

        ' Stops at the first character that is neither a space nor a tab, or when the point leaves
        ' the starting line.
        While editPoint.Line = currentLine And _
              (editPoint.GetText(1) = " " Or editPoint.GetText(1) = vbTab)
            previousCharOffset = editPoint.LineCharOffset
            editPoint.CharRight(1)
            ' If we ran into the end of the file, stop.
            If editPoint.LineCharOffset = previousCharOffset Then
                ' If CharRight cannot move, neither the text nor the line changes, and without
                ' this the loop would never end.
                Return
            End If
        End While
    End Sub

    '''************************************************************************
    ' Procedure: OutlineCode
    ' Summary:   Outline collapse code at the namespace, class and function
    '            levels, while leaving comments/includes/usings at the top of
    '            the file exposed.
    '**************************************************************************
    Public Sub OutlineCode()
        Dim codeElts As CodeElements
        Dim codeElt As CodeElement
        Dim codeModel As FileCodeModel

        codeModel = DTE.ActiveDocument.ProjectItem.FileCodeModel
        codeElts = codeModel.CodeElements

        Dim i As Integer
        ' Code element collections are 1-based. The index is passed on so CollapseElt can find the
        ' next sibling.
        For i = 1 To codeElts.Count
            codeElt = codeElts.Item(i)
            CollapseElt(codeElt, codeElts, i)
        Next
    End Sub

    Public Sub CollapseElt(ByVal elt As CodeElement, ByVal elts As CodeElements, ByVal loc As Integer)
        Dim current As EditPoint
        Dim [end] As EditPoint

        ' The whole range including attributes is used, so attributes above a declaration fold
        ' with it.
        current = elt.GetStartPoint(vsCMPart.vsCMPartWholeWithAttributes).CreateEditPoint()
        [end] = elt.GetEndPoint(vsCMPart.vsCMPartWholeWithAttributes).CreateEditPoint()

        ' Starting from the end of the first line keeps the declaration line visible. It also
        ' makes LessThan true only for elements spanning several lines.
        current.EndOfLine()

        If (elt.IsCodeType And elt.Kind <> vsCMElement.vsCMElementDelegate) Then
            Dim members As CodeElements = CType(elt.Members, CodeElements)
            ' Drill into code types (for example, class, struct, interface,
            ' enum) and continue collapsing.
            Dim k As Integer
            ' Members are collapsed before their parent, so the parent's section wraps regions
            ' that are already folded.
            For k = 1 To members.Count
                CollapseElt(members.Item(k), members, k)
            Next
        ElseIf elt.Kind = vsCMElement.vsCMElementNamespace Then
            Dim members As CodeElements = CType(elt.Members, CodeElements)
            Dim m As Integer
            For m = 1 To members.Count
                CollapseElt(members.Item(m), members, m)
            Next
        End If

        ' Only collapse if the current code element spans more than one line.
        If current.LessThan([end]) Then
            ' loc is ByVal, so this does not disturb the caller's loop counter.
            loc = loc + 1
            If loc <= elts.Count Then
                [end].MoveToPoint(elts.Item(loc).GetStartPoint(vsCMPart.vsCMPartHeader))
                [end].LineUp(1)
                [end].EndOfLine()
            End If

            ' Collapse this code element.
            current.OutlineSection([end])
        End If
    End Sub

    '''************************************************************************
    ' Procedure: CenterScreen
    ' Summary:   Center the current screen about the cursor position.
    '**************************************************************************
    Public Sub CenterScreen()
        Dim tp As TextPoint

        tp = DTE.ActiveDocument.Selection.ActivePoint
        tp.TryToShow(vsPaneShowHow.vsPaneShowCentered)
    End Sub

    '''************************************************************************
    ' Procedure: PrintNumberedLines
    ' Summary:   Print the currently-open file, with line numbers.
    '**************************************************************************
    Public Sub PrintNumberedLines()
        Dim LineNumber As Integer
        Dim EndLine As Integer
        Dim CurLine As String
        Dim sourceSel As TextSelection
        Dim sel As TextSelection

        sourceSel = DTE.ActiveDocument.Selection
        ' Copying through the clipboard replaces whatever it held.
        sourceSel.SelectAll()
        sourceSel.Copy()

        ' Numbers go into a scratch text file, so the original document is never edited.
        sel = DTE.ItemOperations.NewFile("General\Text File").Selection
        sel.Paste()
        sel.StartOfDocument()
        sel.SelectAll()

        ' After SelectAll, the bottom line is the line count.
        EndLine = sel.BottomLine
        sel.StartOfDocument()

        For LineNumber = 1 To EndLine
            sel = DTE.ActiveDocument.Selection
            ' StartOfLine without extend collapses the selection that LineDown(True) extended.
            ' Assigning Text then inserts "12. " at true column 1 instead of replacing text.
            sel.StartOfLine(vsStartOfLineOptions.vsStartOfLineOptionsFirstColumn)
            CurLine = LineNumber & ". "
            sel.Text = CurLine
            sel.LineDown(True, 1)
        Next

        DTE.ActiveDocument.PrintOut()
        ' The scratch file is discarded without saving.
        DTE.ActiveDocument.Close(vsSaveChanges.vsSaveChangesNo)
    End Sub

    '''************************************************************************
    ' Procedure: DoForWholeFile
    ' Summary:   Execute a command for the whole active file.  Save current
    '            selection to restore when done.
    '**************************************************************************
    Public Sub DoForWholeFile()
        Dim CmdString As String
        Dim startEditPoint As EditPoint
        Dim endEditPoint As EditPoint
        Dim txtSel As TextSelection
        Dim textPane As TextPane
        Dim startTopPoint As EditPoint

        ' Prompt for the command to execute
        CmdString = InputBox("Enter a command: ")

        ' An empty answer, which includes cancelling the box, does nothing.
        If CmdString <> "" Then
            txtSel = DTE.ActiveDocument.Selection
            ' Both anchor and active points are kept so the selection's direction can be restored.
            ' The top visible point is kept to restore the scroll position.
            endEditPoint = txtSel.AnchorPoint.CreateEditPoint()
            startEditPoint = txtSel.ActivePoint.CreateEditPoint()
            textPane = DTE.ActiveDocument.ActiveWindow.Object.activepane
            startTopPoint = textPane.StartPoint.CreateEditPoint()

            ' Select the whole file and execute the command.
            txtSel.StartOfDocument(False)
            txtSel.EndOfDocument(True)
            DTE.ExecuteCommand(CmdString)

            ' Restore the original selection and window view
            txtSel.MoveToPoint(endEditPoint, False)
            ' Collapsing at the anchor first and then extending to the active point rebuilds the
            ' original selection in the same direction.
            txtSel.MoveToPoint(startEditPoint, True)
            textPane.TryToShow(startTopPoint, vsPaneShowHow.vsPaneShowTop)
        End If
    End Sub

    '''************************************************************************
    ' Procedure: LineEmUp
    ' Summary:   Line up the text in a column.
    '**************************************************************************
    Public Sub LineEmUp()
        Dim aligned As Boolean
        Dim linePoint0 As EditPoint
        Dim i As Long

        ' i is the word column: pass 1 aligns the first non-blank text, and later passes move i
        ' words right from the line start.
        i = 1
        aligned = False
        Dim lineLength As Long
        Dim selection As TextSelection
        selection = DTE.ActiveDocument.Selection
        linePoint0 = selection.TopPoint.CreateEditPoint()
        lineLength = selection.BottomPoint.Line - selection.TopPoint.Line

        Do While Not aligned
            Dim alreadyAligned
            alreadyAligned = False
            ' The arrays are allocated again on each pass, so no values carry over from the
            ' previous word column.
            Dim cStartCharOffset(CInt(lineLength)) As Long
            Dim cStartDisplayColumn(CInt(lineLength)) As Long
            Dim cEndCharOffset(CInt(lineLength)) As Long
            Dim cEndDisplayColumn(CInt(lineLength)) As Long
            Dim lineIndex As Long
            lineIndex = 0
            Dim longestLine As Long
            longestLine = -1
            linePoint0.MoveToLineAndOffset(selection.TopPoint.Line, 1)

            For lineIndex = 0 To lineLength - 1
                Dim currentLine As Long
                Dim counter As Long
                currentLine = linePoint0.Line
                linePoint0.StartOfLine()
                If i > 1 Then
                    For counter = 1 To i
                        MoveWordRight(linePoint0)
                    Next
                Else
                    SkipSpaceRight(linePoint0)
                End If
                ' Moving words ran off the end of the line, so this line has no such word. The -1
                ' entries are skipped below.
                If linePoint0.Line > currentLine Then
                    cStartCharOffset(lineIndex) = -1
                    cStartDisplayColumn(lineIndex) = -1
                    cEndCharOffset(lineIndex) = -1
                    cEndDisplayColumn(lineIndex) = -1
                Else
                    cStartCharOffset(lineIndex) = linePoint0.LineCharOffset
                    cStartDisplayColumn(lineIndex) = linePoint0.DisplayColumn
                    If i > 1 Then
                        ' Backs up while the two characters to the left are whitespace, leaving
                        ' one space after the previous word. The end column is therefore the
                        ' leftmost place this word could start.
                        Do While IsWhitespace(linePoint0.GetText(-2)) 'ie; two chars to left...
                            linePoint0.CharLeft()
                        Loop
                    End If
                    cEndCharOffset(lineIndex) = linePoint0.LineCharOffset
                    cEndDisplayColumn(lineIndex) = linePoint0.DisplayColumn
                    If longestLine <> -1 Then
                        If (cEndDisplayColumn(longestLine) < cEndDisplayColumn(lineIndex)) Then
                            longestLine = lineIndex
                        End If
                    Else
                        ' longestLine indexes the line whose word has to start farthest right, and
                        ' every line is padded to that column.
                        longestLine = lineIndex
                    End If
                End If
                ' The next row reads the next line, wherever moving words left the point.
                linePoint0.MoveToLineAndOffset(CInt(selection.TopPoint.Line + lineIndex + 1), 1)
            Next lineIndex

            aligned = False
            For lineIndex = 0 To lineLength - 1
                If (cStartDisplayColumn(lineIndex) <> -1) Then
                    alreadyAligned = True
                    If cStartDisplayColumn(lineIndex) <> cEndDisplayColumn(longestLine) Then
                        ' A pass that changes any line ends the loop. Only a column that already
                        ' lines up moves on to the next word.
                        aligned = True
                        ' Lines are found from the top line plus the index. The offsets were
                        ' recorded before any edit and are unaffected by padding other lines.
                        linePoint0.MoveToLineAndOffset(CInt(lineIndex + selection.TopPoint.Line), CInt(cStartCharOffset(lineIndex)))
                        linePoint0.DeleteWhitespace()
                        linePoint0.PadToColumn(CInt(cEndDisplayColumn(longestLine)))
                    End If
                End If
            Next lineIndex
            ' No line had an i-th word, so there is nothing left to align.
            If Not alreadyAligned Then aligned = True
            i = i + 1
        Loop
        FixLineEnds()

    End Sub

    '''************************************************************************
    ' Procedure: FixLineEnds
    ' Summary:   Remove trailing whitespace from the selected lines, and the
    '            whitespace before a semicolon that ends a line.
    '**************************************************************************
    Public Sub FixLineEnds()

        Dim selection As TextSelection = CType(DTE.ActiveDocument.Selection, TextSelection)
        Dim ep As EditPoint = selection.TopPoint.CreateEditPoint

        ' BottomPoint is read on every pass, and the bottom line itself is not trimmed.
        Do While (ep.Line < selection.BottomPoint.Line)
            ep.EndOfLine()
            ep.DeleteWhitespace()
            ' Removes space before a final semicolon, so "x = 1 ;" becomes "x = 1;".
            If ep.GetText(-1) = ";" Then
                ep.CharLeft()
                ep.DeleteWhitespace()
            End If
            ep.LineDown()
        Loop

    End Sub

    '''************************************************************************
    ' Procedure: SetFillColumn
    ' Summary:   Set the global variable used to set the fill column. This
    '            would ideally be done in a user interface of some kind, but for
    '            this sample it is done through a macro.
    '**************************************************************************
    Public Sub SetFillColumn(Optional ByVal fillColumn As [String] = "")
        If fillColumn.Length > 0 Then
            ' Text that is not a number makes CInt throw, and nothing is stored. The value is read
            ' by FillCommentParagraph.
            DTE.Globals.VariableValue("FillColumn") = CInt(fillColumn)
        Else
            Dim fillColumnFromUser As [String] = InputBox("Enter the fill column:")
            If fillColumnFromUser = "" Then
                ' An empty or cancelled entry falls back to 80.
                fillColumnFromUser = "80"
            End If
            DTE.Globals.VariableValue("FillColumn") = CInt(fillColumnFromUser)
        End If

    End Sub

    '''************************************************************************
    ' Procedure: FillCommentParagraph
    ' Summary:   Starting at the current line and working backwards to any other
    '            contiguous comment lines, format the comments to the fill column.
    '**************************************************************************
    Public Sub FillCommentParagraph()
        Dim savedlevel As Integer = 0 'to keep track of the comment depth...

        Dim col As Integer = 0 'needed to store value from DTE global.

        Dim pointComm As String 'the prefix of the commented line. Done this way so code works in java, cpp and etc.

        DTE.UndoContext.Open("Fill Comment Paragraph")
        Try
            ' The user is asked only the first time. The stored value is reused afterwards.
            If Not DTE.Globals.VariableExists("FillColumn") Then
                SetFillColumn()
            End If

            col = CInt(DTE.Globals.VariableValue("FillColumn"))

            Dim doc As TextDocument = CType(DTE.ActiveDocument.Object("TextDocument"), TextDocument)
            Dim selection As TextSelection = CType(DTE.ActiveDocument.Selection, TextSelection)
            Dim ep As EditPoint = selection.ActivePoint.CreateEditPoint()

            ' The prefix comes from the caret's line and is used to recognise every line of the
            ' paragraph.
            pointComm = GetCommentLinePrefix(ep)

            'Move to top of comment paragraph
            Do While (ep.Line > 1)
                ' Walks up until a line is not part of the comment, then steps back down onto the
                ' paragraph's first line.
                ep.LineUp()
                If Not IsOnNonEmptyCommentLine(ep, pointComm) Then
                    ep.LineDown()
                    Exit Do
                End If
            Loop

            Do While (IsOnNonEmptyCommentLine(ep, pointComm)) 'keep going in this do-loop until we are past the comment paragraph.
                Dim in_between As Integer 'the difference in col between where we are and the fill column setting
                Dim indexOfLastCharAdded As Integer

                ep.EndOfLine()
                ' With trailing whitespace gone, the end column measures the text. A line is split
                ' when that column exceeds col, so col 80 allows at most 79 columns of text.
                ep.DeleteWhitespace()

                'first lets see if we can kick this line up out of the way first.
                If (ep.DisplayColumn > col) Then 'ie, if there are no words that could be moved up to the next line w/o going out of bounds... (ie the width limit)
                    'this section will break the line and reindent the next line if the current line goes over the limit and there are no words that could be bumped up.
                    While (ep.DisplayColumn > col)
                        ' Backs up whole words until the break point is within the fill column.
                        MoveWordLeft(ep)
                    End While
                    If (ep.LineCharOffset > pointComm.Length + 1) Then
                        ep.Insert(vbCrLf + pointComm)
                    Else
                        ' A single first word is already too long, so the break goes after it. If
                        ' nothing follows that word, the line stays long and the next line is handled.
                        ep.MoveToLineAndOffset(ep.Line, pointComm.Length + 1)
                        MoveWordRight(ep)
                        If (ep.LineCharOffset <> ep.LineLength + 1) Then
                            ep.Insert(vbCrLf + pointComm)
                        Else
                            If ep.Line = doc.EndPoint.Line Then Exit Do
                            ep.LineDown()
                        End If
                    End If
                Else
                    'perhaps another line can fit on this line and below.
                    in_between = col - ep.DisplayColumn
                    ' in_between is the free room. For example, col 80 with the line ending at
                    ' column 61 leaves 19. The last line of the document has no next line.
                    If ep.Line = doc.EndPoint.Line Then Exit Do
                    ep.LineDown()

                    If (IsOnNonEmptyCommentLine(ep, pointComm)) Then 'if we can try to put something on the current line, aka it has something there/is not empty
                        'Basic control flow:  Move words from next line to current line until either the col max is reached or the end of the 2nd line.
                        ep.StartOfLine()
                        ' Skips the next line's prefix, assuming it is as long as the current one.
                        ep.CharRight(pointComm.Length)
                        'lets find out where to stop moving words up....
                        Dim indexOfStartLine, startDisplay As Integer
                        indexOfStartLine = ep.LineCharOffset
                        startDisplay = ep.DisplayColumn

                        indexOfLastCharAdded = ep.LineCharOffset
                        Dim startLine As Integer = ep.Line
                        ' Keeps moving while the next word would still start within the free room.
                        ' indexOfLastCharAdded ends at the last word start that fits. The end of the
                        ' document ends the line as the next line's start does.
                        Do While ((ep.DisplayColumn - startDisplay <= in_between) And (startLine = ep.Line) And Not ep.AtEndOfDocument)
                            indexOfLastCharAdded = ep.LineCharOffset
                            MoveWordRight(ep)
                        Loop

                        'now we know where to take the last word from and where exactly to make a new line...

                        If (startLine < ep.Line Or (ep.AtEndOfDocument And ep.DisplayColumn - startDisplay <= in_between)) Then
                            ' The whole next line fits. Its text after the prefix is appended, and
                            ' the line is deleted together with its line break, which is the + 1.
                            ' ep stays on the merged line so it is checked again.
                            ep.LineUp(ep.Line - startLine)
                            ep.StartOfLine()
                            ep.CharRight(indexOfStartLine - 1)
                            Dim textToFix As [String] = ep.GetText(ep.LineLength() - (indexOfStartLine - 1))
                            ep.StartOfLine()
                            ep.Delete(ep.LineLength() + 1)
                            ep.LineUp()
                            ep.EndOfLine()
                            ep.Insert(" " + textToFix)
                        Else
                            If (indexOfLastCharAdded > indexOfStartLine) Then
                                ' Negative counts read and delete the text to the left, back to
                                ' the end of the prefix. Trim drops the spaces between the moved
                                ' words.
                                ep.CharLeft(ep.LineCharOffset() - indexOfLastCharAdded)
                                Dim textToFix As [String] = ep.GetText(indexOfStartLine - indexOfLastCharAdded).Trim()
                                ep.Delete(indexOfStartLine - indexOfLastCharAdded)
                                ep.LineUp()
                                ep.EndOfLine()
                                ep.Insert(" " + textToFix)
                                ep.LineDown()
                            Else
                                ' Not even the first word fits, so that line, where ep already
                                ' stands, is handled next.
                                ep.StartOfLine()
                            End If
                        End If
                    End If
                End If

            Loop

        Finally
            ' In Finally so the undo context closes even when an edit throws.
            DTE.UndoContext.Close()
        End Try
    End Sub

    '''************************************************************************
    ' Procedure: IsOnNonEmptyCommentLine
    ' Summary:   Check if current line is a comment line - and not empty
    '**************************************************************************
    Public Function IsOnNonEmptyCommentLine(ByVal editPoint As EditPoint, ByVal linePrefix As [String]) As Boolean
        ' This moves the caller's edit point to the start of the line.
        editPoint.StartOfLine()
        Dim str As [String] = editPoint.GetText(editPoint.LineLength()).Trim()
        Dim str2 As [String] = linePrefix.Trim()
        ' Block comment lines are matched by their shape, not by the exact prefix. VB evaluates
        ' And before Or here.
        If Left(str2, 2) = "/*" Or Left(str2, 1) = "*" Then
            If str.Length() > 2 And (Left(str, 2) = "/*" Or Left(str, 2) = "*/") Or (str.Length() > 1 And Left(str, 1) = "*") Then
                Return True
            Else
                Return False
            End If
        End If

        ' The line must start with the trimmed prefix and hold more than it. With prefix "// ", "
        ' // text" qualifies, while "//" alone and "x = 1 // c" do not. A prefix that trims to
        ' nothing matches every non-blank line, since IndexOf of an empty string is 0.
        If str.Equals(str2) Or str.IndexOf(str2) <> 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    '''************************************************************************
    ' Procedure: GetCommentLinePrefix
    ' Summary:   Get the comment prefix for the current line.
    '
    '            Things like whitespace or *'s or //'s.
    '
    '            Return the comment prefix.
    '**************************************************************************
    Public Function GetCommentLinePrefix(ByVal editPoint As EditPoint) As String
        editPoint.StartOfLine()
        Dim str As [String] = editPoint.GetText(editPoint.LineLength())
        Dim strTrimmed As [String] = str.TrimStart()
        ' The leading whitespace is copied as is, so tabs or spaces are reproduced exactly.
        Dim str2 As String = Left(str, Len(str) - Len(strTrimmed))
        Dim ch As Char

        If Left(strTrimmed, 2) = "/*" Then
            str2 = str2 + " * "
        Else
            ch = CChar((Left(strTrimmed, 1)))
            ' Takes leading punctuation and whitespace, so "    // text" gives "    // " and "'
            ' text" gives "' ".
            Do While (Char.IsPunctuation(ch) Or Char.IsWhiteSpace(ch))
                str2 = str2 + ch
                strTrimmed = Right(strTrimmed, strTrimmed.Length() - 1)
                ch = CChar((Left(strTrimmed, 1)))
            Loop
        End If

        Return str2
    End Function

    '''************************************************************************
    ' Procedure: MoveWordRight
    ' Summary:   Standard word move... lands at beginning of next word.
    '
    '            Includes moving to new line if necessary.
    '**************************************************************************
    Public Sub MoveWordRight(ByRef editPoint As EditPoint)
        Dim lineLength As Long = editPoint.LineLength
        Dim lineNum As Integer
        ' At or past the line end, the point goes to the start of the next line. This is the only
        ' way a call changes lines, which the line checks in the callers rely on.
        If (editPoint.LineCharOffset > lineLength) Then
            lineNum = editPoint.Line
            editPoint.LineDown()
            If editPoint.Line > lineNum Then
                editPoint.StartOfLine()
            End If
        Else
            ' Skips the rest of the current word, then the whitespace after it, but never past the
            ' line end.
            While (editPoint.LineCharOffset <= lineLength) And Not IsWhitespace(editPoint.GetText(1))
                editPoint.CharRight()
            End While
            While (editPoint.LineCharOffset <= lineLength) And IsWhitespace(editPoint.GetText(1))
                editPoint.CharRight()
            End While
        End If
    End Sub

    '''************************************************************************
    ' Procedure: MoveWordLeft
    ' Summary:   Standard word move.. move to beginning of previous word.
    '            Includes moving up a line if necessary.
    '**************************************************************************
    Public Sub MoveWordLeft(ByRef editPoint As EditPoint)
        Dim lineLength As Long = editPoint.LineLength
        Dim lineNum As Integer
        ' At column 1 the point goes to the end of the previous line. Otherwise it skips
        ' whitespace, then the word, to reach that word's start.
        If (editPoint.LineCharOffset = 1) Then
            lineNum = editPoint.Line
            editPoint.LineUp()
            If editPoint.Line < lineNum Then
                editPoint.EndOfLine()
            End If
        Else
            While (editPoint.LineCharOffset > 1 And IsWhitespace(editPoint.GetText(-1)))
                editPoint.CharLeft()
            End While

            While (editPoint.LineCharOffset > 1) And (Not IsWhitespace(editPoint.GetText(-1)))
                editPoint.CharLeft()
            End While
        End If
    End Sub

    '''************************************************************************
    ' Procedure: IsWhitespace
    ' Summary:   Determine if whatever string is passed in is whitespace
    '            or an empty string...
    '**************************************************************************
    Public Function IsWhitespace(ByVal str As [String]) As Boolean
        ' An empty string counts as whitespace. Trim also removes line-break characters, so text
        ' spanning a line end counts as whitespace too.
        If (Not str.Trim().Length() = 0) Then
            Return False
        Else
            Return True
        End If
    End Function

    '''************************************************************************
    ' Procedure: ListMatchingLines
    ' Summary:   Use the Find-in-File function to locate all matching lines and
    '            display them in the Matching Lines Output pane.  Make sure to
    '            check the "Results Only" option.  Then display each line in the
    '            Output pane directly.
    '**************************************************************************
    Public Sub ListMatchingLines()
        Dim res As vsFindResult
        Dim lastLine As Integer = 0
        Dim doc As TextDocument = CType(DTE.ActiveDocument.Object("TextDocument"), TextDocument)
        Dim sel As TextSelection = doc.Selection
        Dim win As Window = DTE.ActiveDocument.Windows.Item(1)
        Dim inst As TextPoint

        Utilities.PrepareDefaultFind("List Matching Lines")
        Dim winPane As OutputWindowPane = Utilities.GetOutputWindowPane("Matching Lines", True)

        sel.StartOfDocument()
        ' inst is taken after StartOfDocument, so the caret ends at the top of the document.
        inst = sel.ActivePoint.CreateEditPoint()

        win.Activate()
        winPane.Clear()

        ' Makes Execute return only after the search has finished, so res describes a completed
        ' search.
        CType(DTE.Find, Find2).WaitForFindToComplete = True

        res = DTE.Find.Execute()
        While res = vsFindResult.vsFindResultFound
            ' A match that is not below the last reported line means the search has wrapped to the
            ' top, so each line is listed once.
            If sel.AnchorPoint.Line > lastLine Then
                sel.SelectLine()
                winPane.OutputString("line " + sel.AnchorPoint.Line.ToString() + ": " + sel.Text)
                lastLine = sel.AnchorPoint.Line
                ' SelectLine leaves the active point at the start of the next line. Collapsing
                ' there makes the next search begin after the reported line.
                sel.StartOfLine()
                res = DTE.Find.Execute()
            Else
                Exit While
            End If
        End While

        sel.MoveToPoint(inst)
    End Sub

    '''************************************************************************
    ' Procedure: ListNonMatchingLines
    ' Summary:   Use the Find-in-File function to locate non-matching lines
    '            and display them in the Output window.  Using the vsFind.NoMatch
    '            option is cumbersome, because searching for only non-matching
    '            lines will list large blocks of EOL and whitespace.  This
    '            macro will output only the non-blank non-matching lines, making
    '            the task more manageable.
    '**************************************************************************
    Public Sub ListNonMatchingLines()
        Dim bDone As Boolean = False
        Dim l2 As Integer

        Dim win As Window = DTE.ActiveWindow
        Dim sel As TextSelection = CType(win.Selection, TextSelection)
        Dim inst As TextPoint = sel.ActivePoint.CreateEditPoint

        l2 = sel.Parent.EndPoint.Line

        'prepare the Find command
        sel.StartOfDocument()
        Utilities.PrepareDefaultFind("List Non-matching Lines")
        ' Restricting the target to the selection makes each Execute test only the selected line.
        DTE.Find.Target = vsFindTarget.vsFindTargetCurrentDocumentSelection

        Dim winPane As OutputWindowPane = Utilities.GetOutputWindowPane("Non-matching Lines", True)

        win.Activate()
        winPane.Clear()

        l2 = sel.Parent.EndPoint.Line

        ' The loop ends only when the caret is on the last line and the status bar text contains
        ' passedString.
        Do While (l2 <> sel.ActivePoint.Line Or bDone = False)
            sel.SelectLine()
            If DTE.Find.Execute() = vsFindResult.vsFindResultNotFound AndAlso sel.Text.Trim() <> "" Then
                ' The selected text includes its line break, so each entry ends a line in the
                ' pane.
                winPane.OutputString(sel.Text)
            End If
            bDone = InStr(DTE.StatusBar.Text, passedString) <> 0
            sel.CharLeft(False)
            sel.LineDown(False)
        Loop

        sel.MoveToPoint(inst)
    End Sub

    '''************************************************************************
    ' Procedure: CountOccurrences
    ' Summary:   Use the Find-in-File macro vsFind "Count" feature to tally the
    '            total number of matching lines and display the first X number
    '            of matches in the Matching Lines output pane, where X is the
    '            number specified in the "Display <X> Matches per Document" text
    '            box in the Tools | Options | Projects and Solutions | Find in
    '            Files options page.
    '**************************************************************************
    Public Sub CountOccurrences()
        Dim res As vsFindResult
        Dim ep As TextPoint = Nothing
        Dim nMatches As Integer = 0
        Dim sel As TextSelection = CType(DTE.ActiveWindow.Selection, TextSelection)
        Dim inst As TextPoint = sel.ActivePoint.CreateEditPoint()

        sel.StartOfDocument(False)

        If Utilities.PrepareDefaultFind("Count Occurrences") = "" Then
            ' An empty result ends the command before anything is searched or counted.
            Exit Sub
        End If

        CType(DTE.Find, Find2).WaitForFindToComplete = True

        res = DTE.Find.Execute()
        While res = vsFindResult.vsFindResultFound
            ' Search wraps, so the first match's position is kept. Coming back to it means every
            ' occurrence has been counted; for example, three matches end on the fourth Execute
            ' with nMatches = 3.
            If ep Is Nothing Then
                Dim selection As TextSelection = CType(DTE.ActiveWindow.Selection, TextSelection)
                ep = selection.ActivePoint.CreateEditPoint()
            Else
                Dim selection As TextSelection = CType(DTE.ActiveWindow.Selection, TextSelection)
                If ep.EqualTo(selection.ActivePoint) Then
                    Exit While
                End If
            End If
            nMatches = nMatches + 1
            res = DTE.Find.Execute()
        End While

        sel.MoveToPoint(inst)
        MsgBox("There were " & nMatches & " occurrences.")
    End Sub

    '''************************************************************************
    ' Procedure: InsertTime
    ' Summary:   Insert the current time at the current cursor location.
    '**************************************************************************
    Public Sub InsertTime()
        Dim ts As TextSelection

        ts = DTE.ActiveDocument.Selection
        ' Assigning Text replaces any selected text. The format follows the current culture.
        ts.Text = DateTime.Now.ToLongTimeString()
    End Sub

    '''************************************************************************
    ' Procedure: InsertDate
    ' Summary:   Insert the current date at the current cursor location.
    '**************************************************************************
    Public Sub InsertDate()
        Dim ts As TextSelection

        ts = DTE.ActiveDocument.Selection
        ts.Text = DateTime.Now.ToLongDateString()
    End Sub

    '''************************************************************************
    ' Procedure: InsertTimeDate
    ' Summary:   Insert the current time/date at the cursor position.
    '**************************************************************************
    Public Sub InsertTimeDate()
        Dim ts As TextSelection

        ts = DTE.ActiveDocument.Selection
        ts.Text = DateTime.Now.ToLongDateString() & " " & DateTime.Now.ToLongTimeString()
    End Sub

    '''************************************************************************
    ' Procedure: IsPrintableFile
    ' Summary:   Return true if the project item has a printable extension.
    '**************************************************************************
    Function IsPrintableFile(ByVal projItem As ProjectItem) As Boolean
        Dim printableFileExtensions As New System.Collections.Specialized.StringCollection()
        Dim projItemPath As [String]
        Dim projItemExtension As [String]

        ' Make sure to add an extension here if there's another type of file
        ' you'd like to print using this macro.
        printableFileExtensions.AddRange(New [String]() {".cpp", ".c", ".h", _
          ".idl", ".def", ".rgs", ".rc", _
          ".cs", ".vb", ".xml", ".txt", ".jsl"})

        ' FileNames is 1-based. ToLower is needed because StringCollection.Contains is
        ' case-sensitive, and a file without an extension never matches.
        projItemPath = projItem.FileNames(1)
        projItemExtension = System.IO.Path.GetExtension(projItemPath).ToLower()
        Return printableFileExtensions.Contains(projItemExtension)
    End Function

    '''************************************************************************
    ' Procedure: PrintItemsInSelectedProject
    ' Summary:   Display the projects within the solution to choose from via
    '            the Solution Explorer.  This is the entry-point.
    '**************************************************************************
    Public Sub PrintItemsInSelectedProject()

        ' ActiveSolutionProjects is zero-based, so exactly one selected project is required.
        If DTE.ActiveSolutionProjects.Length <> 1 Then
            MsgBox("Select one project within the Solution Explorer, " & _
              "then re-run this macro.")
            Return
        End If

        PrintItemsInSelectedProject(DTE.ActiveSolutionProjects(0).ProjectItems)
    End Sub

    '''************************************************************************
    ' Procedure: PrintItemsInSelectedProject
    ' Summary:   Recursively iterate through the project to print all those
    '            files with printable extensions.
    '**************************************************************************
    Private Sub PrintItemsInSelectedProject(ByVal projItems As ProjectItems)
        Dim projItem As ProjectItem
        Dim projItemDoc As Document

        For Each projItem In projItems
            If IsPrintableFile(projItem) Then
                ' The same view identifier is used for the check and the open. Documents already
                ' open are printed and left open; only documents opened here are closed.
                If projItem.IsOpen(Constants.vsViewKindTextView) Then
                    projItem.Document.PrintOut()
                Else
                    projItemDoc = projItem.Open(Constants.vsViewKindTextView).Document
                    projItemDoc.PrintOut()
                    projItemDoc.Close(vsSaveChanges.vsSaveChangesNo)
                End If
            End If
            ' Recurses into every item's children, printable or not, so files inside folders are
            ' reached.
            PrintItemsInSelectedProject(projItem.ProjectItems)
        Next
    End Sub

End Module
End Namespace
