Imports EnvDTE
Imports EnvDTE80
Imports VSLangProj

Namespace Samples
'********************************************************************************************************************************
'********************************************************************************************************************************
'**  NOTES:
'**      Several of these macros were taken from the DevStudio 6 add-in or have been modeled after the macros available in
'**          this SDK. For more information on these macros, see the Developer Studio 6.0 Macros chm file
'**
'********************************************************************************************************************************
'********************************************************************************************************************************
Public Module DevStudio6Editor

    Dim ParamArr() As String
    Dim previousSelection As String
    Dim completionWords As String

    Dim completionWordsIndex As Integer

    ' This macro prints all open documents.
    Sub PrintAllOpenDocuments()
        Dim doc As Document
        Dim i As Integer

        For Each doc In _ApplicationObjects.DTE.Documents
            'Print the current document
            doc.PrintOut()
        Next

    End Sub

    Public Sub MultiplePastes()
        'Pastes multiple times, inserting a line break after each paste.
        'Different kinds of breaks can be inserted by changing the
        'string paste adds


        Dim numOfPastes As Integer
        Dim PasteCounter As Integer
        Dim numOfPasteString As String

        numOfPasteString = InputBox("Enter the number of times to paste")
        ' An empty or non-numeric entry, which includes pressing Cancel, makes CInt raise an
        ' exception before anything is pasted. Zero or a negative number pastes nothing.
        numOfPastes = CInt(numOfPasteString)

        For PasteCounter = 1 To numOfPastes
            'Paste the selection
            _ApplicationObjects.DTE.ActiveDocument.Selection.paste()

            'Update the view
            _ApplicationObjects.DTE.ActiveDocument.Selection.LineUp()
            _ApplicationObjects.DTE.ActiveDocument.Selection.LineDown()

            'Insert an end-of-line character ( could also do carriage-return
            ' or page-break
            _ApplicationObjects.DTE.ActiveDocument.Selection.text = vbLf
        Next


    End Sub

    Public Sub CommentOut()
        ' Adds comments to the selected region of a Text window.
        ' This macro 
        '   1) works in most files it recognized
        '   2) if it cannot recognize the type of file, it shows an error message

        Dim StartLine As Integer
        Dim EndLine As Integer
        Dim ValidType As Integer

        Dim CommentString As String
        Dim Temp As Integer
        Dim lineCounter As Object
        Dim DTEwin As Window
        DTEwin = _ApplicationObjects.DTE.ActiveWindow
        ' Tool windows have no text selection, so only document windows are accepted.
        If DTEwin.Type <> vsWindowType.vsWindowTypeDocument Then
            MsgBox("This macro can only be run when a text editor window is active.")
            Exit Sub
        End If

        ' A document that has never been saved may have no extension, so it falls to type 0 and
        ' gets the message at the end.
        ValidType = FileType(_ApplicationObjects.DTE.ActiveDocument)
        ' Set the comment mark type depending on the file type.
        ' For example, the C language type is 1, so the appropriate
        ' comment mark strings for the case may be "//" for inline comments
        ' or"/* ... */" for larger blocks or partial line stuff.
        If (ValidType > 0 And ValidType < 5) Then
            _ApplicationObjects.DTE.ActiveDocument.Selection.text = "/*" & _ApplicationObjects.DTE.ActiveDocument.Selection.text & "*/"
        ElseIf ValidType = 5 Then
            ' HTML
            _ApplicationObjects.DTE.ActiveDocument.Selection.text = "<!-- " & _ApplicationObjects.DTE.ActiveDocument.Selection.text & " -->"
        ElseIf (ValidType = 6) Or (ValidType = 7) Then
            'VB6 macro (Visual Basic for Applications (VBA))
            If ValidType = 6 Then
                CommentString = " ' "
            Else
                'Module definition file
                CommentString = " ; "
            End If

            ' Currently, CommentString comments out any incomplete lines, so
            ' for purposes of this simple reference macro, there is no 
            ' differentiation between "..left comment" or "..full-line comment."
            ' Normally, "..left comment" would go to the first non-whitespace character.

            'Reverse them if the order is inverted
            StartLine = _ApplicationObjects.DTE.ActiveDocument.Selection.TopLine
            EndLine = _ApplicationObjects.DTE.ActiveDocument.Selection.BottomLine
            ' TopLine and BottomLine are swapped if they come reversed, so the loop runs upward.
            If (EndLine < StartLine) Then
                Temp = StartLine
                StartLine = EndLine
                EndLine = Temp
            End If

            'Single line
            If EndLine = StartLine Then
                ' On a single line, the mark goes before the selected text, not at the start of
                ' the line.
                _ApplicationObjects.DTE.ActiveDocument.Selection.text = CommentString & _ApplicationObjects.DTE.ActiveDocument.Selection.text
            Else
                'Multiple line
                For lineCounter = StartLine To EndLine Step 1
                    ' Each line in the range is selected whole before the mark is prepended, so
                    ' the whole line is commented regardless of where the selection started and
                    ' ended.
                    _ApplicationObjects.DTE.ActiveDocument.Selection.GotoLine(lineCounter)
                    _ApplicationObjects.DTE.ActiveDocument.Selection.SelectLine()
                    _ApplicationObjects.DTE.ActiveDocument.Selection.text = CommentString & _ApplicationObjects.DTE.ActiveDocument.Selection.text
                Next
            End If
        Else	'Not one of the recognized types
            MsgBox("Unable to comment out the highlighted text" & vbLf & "because the file type was unrecognized." & vbLf & "If the file has not yet been saved, " & vbLf & "please save it and try again.")
        End If

    End Sub

    Function FileType(ByVal doc As Document) As Integer
        ' Returns a filetype for a given document
        ' Filetypes are:
        '   Unknown 0
        '   C++ 1
        '   Java 2
        '   IDL 3
        '   RC 4
        '   HTML 5
        ' Other filetypes may be added at will and in any order

        Dim Temp As String
        Dim x As Integer
        Dim Typ As Integer

        Temp = doc.Name
        Typ = 0

        ' Grab the extension from the file name.  Note that
        ' titles can have multiple dots in them ("file.h.cpp",
        ' for example.
        x = InStr(Temp, ".")
        ' Temp ends as everything from the first dot on, lower-cased: "Main.CPP" gives ".cpp" and
        ' "file.h.cpp" gives ".h.cpp". The loop runs at most once, because after the Mid the dot
        ' sits at position 1. A name with no dot is kept whole and keeps its case.
        If x > 0 Then
            Do While x <> 1
                Temp = Mid(Temp, x, Len(Temp) - x + 1)
                x = InStr(Temp, ".")
            Loop
            Temp = LCase(Temp)
        End If

        ' The extension test runs before the language tests, so .rc and .rc2 files get 4 even when
        ' the editor reports their language as C/C++.
        If Temp = ".rc" Or Temp = ".rc2" Then
            Typ = 4
        ElseIf doc.Language = "C/C++" Then
            Typ = 1
        ElseIf doc.Language = "Java" Then
            Typ = 2
        ElseIf doc.Language = "ODL/IDL" Then
            Typ = 3
        ElseIf doc.Language = "HTML - IE 3.0" Then
            Typ = 5
        ElseIf Temp = ".xml" Then
            Typ = 5
        ElseIf doc.Language = "HTML 2.0 (RFC 1866)" Then
            Typ = 5
        ElseIf doc.Language = "VBS Macro" Then
            Typ = 6 'Usually .vb, but if bound to a doc it'll be vbs
        ElseIf Temp = ".def" Then
            Typ = 7   'Module definition file
        Else
            Typ = 0
        End If
        FileType = Typ
    End Function

    Public Sub ToggleCommentStyle()
        ' Toggles between different types of comments in
        ' C type files
        Dim Comment As String
        Dim NewComment As String

        Dim SelText As EnvDTE.TextSelection


        NewComment = ""
        SelText = _ApplicationObjects.DTE.ActiveDocument.Selection
        Comment = SelText.Text

        ' Check if we have a comment.
        Dim filetyp
        filetyp = FileType(_ApplicationObjects.DTE.ActiveDocument)
        If filetyp > 0 And filetyp < 5 Then

            ' By default, if the beginning of the selection
            ' contains a comment mark, /*, //, or ', remove and
            ' indenting white space.
            Trim(Comment)

            ' If this is a C type file...
            If InStr(Comment, "//") <> 0 Then
                ' Toggle //.. to /*..*/ style comments.
                ' Remove all // in a string.  If you just remove
                ' the first one it looks bad.
                Do While InStr(Comment, "//") <> 0
                    NewComment = NewComment & Left(Comment, InStr(Comment, "//") - 1)
                    Comment = Right(Comment, Len(Comment) - InStr(Comment, "//") - 1)
                Loop
                Comment = "/*" & NewComment & Comment & "*/"

            ElseIf InStr(Comment, "/*") <> 0 Then
                ' Toggle /*...*/ to //.. style comments.
                ' Remove /*, */ 
                Comment = Right(Comment, Len(Comment) - InStr(Comment, "/*") - 1)
                ' Replace internal line feeds with // and line feeds
                Do While InStr(Comment, vbLf) <> 0
                    ' Every line keeps its line feed, and the next line is given a leading "//".
                    NewComment = NewComment & Left(Comment, InStr(Comment, vbLf)) & "//"
                    Comment = Right(Comment, Len(Comment) - InStr(Comment, vbLf))
                Loop
                ' Add linefeed and // to remainder of comment.
                Comment = "//" & NewComment & Trim(Comment)
                ' Remove trailing */, where the selection holds one.
                If InStr(Comment, "*/") <> 0 Then Comment = Left(Comment, InStr(Comment, "*/") - 1)
            End If

            ' Delete the current selection.
            SelText = _ApplicationObjects.DTE.ActiveDocument.Selection
            SelText.Delete(1)

            ' Put comment back at end of line.
            SelText.Text = Comment

        Else ' Display an error message.
            MsgBox("This macro does not work on this type of file.")
        End If

    End Sub

    Function StripTabs(ByVal MyStr As String)
        'Strips leading text up to the tabs in a string.
        'Returns stripped string.

        ' Loop while a tab follows other text.
        Do While InStr(MyStr, vbTab) > 1
            ' Drops everything up to and including each tab that follows other text, so "int\tfoo"
            ' gives "foo" and "a\tb\tc" gives "c". A tab in the first position stops the loop, and
            ' Trim removes only spaces.
            MyStr = Right(MyStr, Len(MyStr) - InStr(MyStr, vbTab))
        Loop
        ' Return white space trimmed string.
        StripTabs = Trim(MyStr)
    End Function

    Public Sub CloseExceptActive()
        ' Closes all open documents except the active document.
        Dim doc As Document
        Dim i As Integer
        Dim docCount As Integer
        Dim saveChanges As Object

        i = 1
        docCount = _ApplicationObjects.DTE.Documents.Count
        ' i advances only past the active document. Closing a document shifts the later ones down,
        ' so the same index is read again, and the count is re-read after every close.
        Do While True
            doc = _ApplicationObjects.DTE.Documents.Item(i)
            If _ApplicationObjects.DTE.ActiveDocument.FullName <> doc.FullName Then
                doc.Close(saveChanges)
            Else
                i = i + 1
            End If
            docCount = _ApplicationObjects.DTE.Documents.Count
            If i > docCount Then Exit Sub
        Loop

    End Sub


    'Forms a new revision entry.
    Public Sub AddRevisionMarks()
        Dim tmpStr As String
        Dim finder As String
        Dim tmpCommentStart As String
        Dim tmpCommentEnd As String
        Dim tmpCommentExtra As String

        Dim stopper
        Dim counter As Integer
        Dim doneflag As Boolean
        Dim insertLineOnly

        ' This placeholder is written as the author and is not filled in by the code.
        finder = "..."
        stopper = 10
        counter = 1
        tmpCommentStart = ""
        tmpCommentEnd = ""
        tmpCommentExtra = ""
        ' Exit if not text window.
        ' This macro works differently according to the language in which
        ' the code is written.  So, first check which language the
        ' document is written in.
        If _ApplicationObjects.DTE.ActiveDocument.Type = "Text" Then
            Dim filetyp
            'The word 'text' is language independent here.  The UI in the IDE for Studio
            ' products calls Basic, C++, C#	'HTML', but from the OM, it is all 'text'
            filetyp = FileType(_ApplicationObjects.DTE.ActiveDocument)

            ' Make sure we start looking the at the top of the document for a comment mark.
            _ApplicationObjects.DTE.ActiveDocument.Selection.StartOfDocument()
            _ApplicationObjects.DTE.ActiveDocument.Selection.SelectLine()

            Dim myselection As TextSelection
            myselection = _ApplicationObjects.DTE.ActiveDocument.Selection
            tmpStr = myselection.Text
            ' Trim any leading white space from the current line.
            tmpStr = LTrim(tmpStr)

            ' Set up to automatically comment out revision marks,
            ' depending on file type.
            If filetyp > 0 And filetyp < 5 Then
                ' This is a C/C++ file.  Look for comment marks at the 
                ' beginning of the line.
                insertLineOnly = True
                tmpCommentStart = "/*"
                tmpCommentEnd = "*/"
                tmpCommentExtra = " "
                Do	'This loop takes into account comments that were commented out
                    ' using // comments.
                    myselection.Text = tmpStr
                    ' Each scanned line is written back without its leading spaces before it is
                    ' tested.
                    If InStr(tmpStr, "//") = 1 Then

                        myselection.SelectLine()
                        tmpStr = LTrim(myselection.Text)
                        insertLineOnly = False
                    Else
                        Exit Do
                    End If
                Loop
                ' If the beginning of the selection contains a line
                ' which has been commented out with // marks, go up
                ' one line so that the selection does not overlap
                ' a comment line.
                If insertLineOnly = False Then
                    _ApplicationObjects.DTE.ActiveDocument.Selection.LineUp()
                End If
                If insertLineOnly = True Then
                    ' Search for /* that terminates a // comment line.
                    ' If you find one, go up a line.  Otherwise, go down one.
                    _ApplicationObjects.DTE.ActiveDocument.Selection.StartOfDocument()
                    _ApplicationObjects.DTE.ActiveDocument.Selection.SelectLine()
                    tmpStr = _ApplicationObjects.DTE.ActiveDocument.Selection.Text
                    _ApplicationObjects.DTE.ActiveDocument.Selection.LineDown()
                    _ApplicationObjects.DTE.ActiveDocument.Selection.LineUp()
                    tmpStr = LTrim(tmpStr)

                    If InStr(tmpStr, "/*") = 1 Then
                        ' Search for */ before stopper lines down.
                        Do While (InStr(tmpStr, "*/") = 0) And (stopper > counter)
                            ' Get the next line.
                            _ApplicationObjects.DTE.ActiveDocument.Selection.SelectLine()
                            tmpStr = myselection.Text
                            ' Strip whitespace.
                            tmpStr = LTrim(tmpStr)
                            _ApplicationObjects.DTE.ActiveDocument.Selection.LineDown()
                            _ApplicationObjects.DTE.ActiveDocument.Selection.LineUp()
                            ' Increment the counter.
                            counter = counter + 1
                        Loop
                        If stopper <= counter Then
                            MsgBox("Could not find a closing comment mark")
                        End If
                    End If
                End If
            ElseIf filetyp = 5 Then
                ' This is a HTML file.  Look for leading tabs, followed by <!--.
                ' This is to eliminate interference from other scripting languages
                ' in the page.
                tmpCommentStart = "<!--"
                tmpCommentEnd = "-->"
                tmpCommentExtra = "    "
                If InStr(tmpStr, "<!--") = 1 Then
                    ' Look for the first end of comment just to make sure.
                    If InStr(tmpStr, "-->") <> 0 Then
                        ' Go down one line to prepare for insert.
                        _ApplicationObjects.DTE.ActiveDocument.Selection.LineDown()
                    Else
                        Do
                            ' Get the next line.
                            _ApplicationObjects.DTE.ActiveDocument.Selection.SelectLine()
                            ' Each scanned line is rewritten with its last two characters, taken
                            ' to be a CR LF pair, replaced by a single line feed. The scan
                            ' continues until a line contains "-->".
                            tmpStr = _ApplicationObjects.DTE.ActiveDocument.Selection.Text
                            ' Strip /n.
                            tmpStr = Left(tmpStr, Len(tmpStr) - 2)
                            myselection = _ApplicationObjects.DTE.ActiveDocument.Selection
                            myselection.Text = tmpStr & vbLf

                        Loop Until InStr(tmpStr, "-->") <> 0
                    End If
                End If
            ElseIf filetyp = 6 Then
                ' This is a VBS comment.  Look for leading (') marks.
                tmpCommentStart = "'"
                ' Both the end mark and the line prefix are apostrophes, so every line of the
                ' block stays a VBScript comment.
                tmpCommentEnd = "'"
                tmpCommentExtra = "'"
                Do
                    myselection = _ApplicationObjects.DTE.ActiveDocument.Selection
                    myselection.Text = tmpStr
                    If InStr(tmpStr, "'") = 1 Or InStr(LCase(tmpStr), "rem") = 1 Then
                        _ApplicationObjects.DTE.ActiveDocument.Selection.SelectLine()
                        tmpStr = LTrim(_ApplicationObjects.DTE.ActiveDocument.Selection.Text)
                        insertLineOnly = False
                    Else
                        Exit Do
                    End If
                Loop
                ' If the beginning of the selection contains a line
                ' which has been commented out with ' marks, go up
                ' one line so that the selection does not overlap
                ' a comment line.
                If insertLineOnly = False Then
                    _ApplicationObjects.DTE.ActiveDocument.Selection.LineUp()
                End If

            ElseIf filetyp = 7 Then
                ' This is a module definition file -- .def
                tmpCommentStart = ";"
                ' Semicolon comments run to the end of the line, so no closing mark is needed.
                tmpCommentEnd = ""
                tmpCommentExtra = ";"
                Do
                    myselection = _ApplicationObjects.DTE.ActiveDocument.Selection
                    myselection.Text = tmpStr
                    If InStr(tmpStr, ";") = 1 Then
                        _ApplicationObjects.DTE.ActiveDocument.Selection.SelectLine()
                        tmpStr = LTrim(_ApplicationObjects.DTE.ActiveDocument.Selection.Text)
                        insertLineOnly = False
                    Else
                        Exit Do
                    End If
                Loop
                ' If the beginning of the selection contains a line
                ' which has been commented out with ; marks, go up
                ' one line so that the selection does not overlap
                ' a comment line.
                If insertLineOnly = False Then
                    _ApplicationObjects.DTE.ActiveDocument.Selection.LineUp()
                End If
            End If

            ' All files are probably not of types 1-7 at this point, so
            ' identify them.

            If filetyp = 0 Then
                MsgBox("Unable to add revision marks. Unrecognized file type")
            Else
                If counter < stopper Then
                    _ApplicationObjects.DTE.ActiveDocument.Selection.StartOfLine()
                    myselection = _ApplicationObjects.DTE.ActiveDocument.Selection
                    myselection.Text = vbLf & tmpCommentStart & "***********************************" & vbLf
                    myselection.Text = myselection.Text & tmpCommentExtra & " REVISION LOG ENTRY" & vbLf
                    myselection.Text = myselection.Text & tmpCommentExtra & " Revision By: " & finder & vbLf
                    ' Now is converted with the current culture's date and time format.
                    myselection.Text = myselection.Text & tmpCommentExtra & " Revised on " & Now & vbLf & _
                        tmpCommentExtra & " Comments: ..." & vbLf & _
                        tmpCommentExtra & "***********************************" & tmpCommentEnd & vbLf
                End If
            End If

        End If

    End Sub

    Public Sub AddFunctionDescription()
        ' Checks the selected text to see if it's a function prototype.
        ' If it is, a description block with the function name, the
        ' return type and one line for each argument is inserted
        ' above it. Parameter array is global.

        Dim RetType As String
        Dim FctName As String
        Dim tmpStr As String
        Dim result As String
        Dim ParenLoc
        Dim CParenLoc
        Dim Test
        Dim DeclLoc As Long
        Dim SemiloLoc As Boolean
        Dim DeclParam As String
        Dim ParamPos As Integer
        Dim IndexPar As Integer
        Dim NumPar As Integer
        Dim RetParam


        ' If no document active then exit.
        If _ApplicationObjects.DTE.ActiveDocument Is Nothing Then
            Exit Sub
        End If

        ' If document is not a C/C++ or CSharp file then exit.
        If _ApplicationObjects.DTE.ActiveDocument.Language <> "C/C++" And _ApplicationObjects.DTE.ActiveDocument.Language <> "CSharp" Then
            MsgBox("You need to have an active C/C++ document open" & vbLf & "with the function prototype selected.")
            Exit Sub
        End If

        Dim mySel As TextSelection
        mySel = _ApplicationObjects.DTE.ActiveDocument.Selection
        ' Strip white space.
        Dim tmpStr2 As String
        tmpStr2 = Trim(mySel.Text)
        FctName = ""

        ' Get the first line of the selected text.  If no text
        ' is available, just exit.
        If mySel.Text = "" Then Exit Sub
        FctName = StripTabs(Trim(mySel.Text))

        ' If this is a C++ prototype, extract the function and argument names.
        If FctName = "" Then
            Exit Sub
        Else
            ' C# declarations lose their first word, so "public int Foo(int a)" is handled as "int
            ' Foo(int a)".
            If _ApplicationObjects.DTE.ActiveDocument.Language = "CSharp" Then
                FctName = Right(FctName, Len(FctName) - InStr(FctName, " "))
            End If
            Test = InStr(FctName, " ")
            ParenLoc = InStr(FctName, "(")
            ' When the first space comes before the "(", the text before "(" becomes the return
            ' type and is then cut to its first word plus the trailing space. For "int Foo(int a,
            ' char b)", RetType ends as "int " and FctName as "Foo(int a, char b)".
            If Test < ParenLoc Then
                RetType = Left(FctName, ParenLoc - 1)
                FctName = Right(FctName, Len(FctName) - Test)
            End If
            ' If the return type holds two words (i.e. unsigned long & co) cut
            ' the string
            RetType = Left(RetType, InStr(RetType, " "))

            ' Get the function name and its parameters.
            ParenLoc = InStr(FctName, "(") - 1
            CParenLoc = InStr(FctName, ")")
            ' ParenLoc was reduced by one, so a "(" in the first column and a missing "(" or ")"
            ' all fall through to the syntax error message.
            If (ParenLoc > 0) And (CParenLoc > 0) Then
                ' With the example above, tmpStr becomes "Foo" and FctName becomes "(int a, char
                ' b)".
                tmpStr = Left(FctName, ParenLoc)
                FctName = Right(FctName, Len(FctName) - Len(tmpStr))
                tmpStr = Trim(tmpStr)
                If InStr(tmpStr, " ") <> 0 Then
                    RetType = RetType & Left(tmpStr, InStr(tmpStr, " "))
                    tmpStr = Right(tmpStr, Len(tmpStr) - InStr(tmpStr, " "))
                End If
                ' Get arguments and store names in a string array.
                ParamPos = 0
                NumPar = 0
                DeclParam = FctName
                ' ParamPos ends as the number of commas, which is 1 for the example above.
                Do Until InStr(DeclParam, ",") = 0
                    ParamPos = ParamPos + 1
                    DeclParam = Right(DeclParam, Len(DeclParam) - InStr(DeclParam, ","))
                Loop
                If ParamPos > 0 Then
                    ParamPos = ParamPos + 1
                    NumPar = ParamPos
                    ReDim ParamArr(ParamPos)

                    ' ReDim gives indexes 0 to ParamPos. Pieces are stored from index NumPar - 1
                    ' downward, so the highest used index holds the first parameter, still
                    ' prefixed with "(".
                    Do Until InStr(FctName, ",") = 0
                        ParamArr(ParamPos - 1) = Left(FctName, InStr(FctName, ",") - 1)
                        If InStr(ParamArr(ParamPos - 1), " (") <> 0 Then
                            ' Keeps the text from the "(" of " (" on. The nested length terms
                            ' reduce to Len minus the position of " (", so "x (int a" becomes
                            ' "(int a".
                            ParamArr(ParamPos - 1) = Right(ParamArr(ParamPos - 1), Len(ParamArr(ParamPos - 1)) - (Len(ParamArr(ParamPos - 1)) - (Len(ParamArr(ParamPos - 1)) - InStr(ParamArr(ParamPos - 1), " ("))))
                            Trim(ParamArr(ParamPos))
                        End If
                        FctName = Right(FctName, Len(FctName) - InStr(FctName, ","))
                        ParamPos = ParamPos - 1
                    Loop
                    ' The text after the last comma lands in index 0. Its ")" and anything after
                    ' it are cut below.
                    ParamArr(ParamPos - 1) = FctName
                    If InStr(ParamArr(ParamPos - 1), ")") <> 0 Then
                        ParamArr(ParamPos - 1) = Left(ParamArr(ParamPos - 1), InStr(ParamArr(ParamPos - 1), ")") - 1)
                        Trim(ParamArr(ParamPos - 1))
                    End If
                Else
                    ReDim ParamArr(1)
                    ' With a single parameter the "(" is dropped here, so the first-parameter trim
                    ' further down must not apply to it.
                    FctName = Right(FctName, Len(FctName) - 1)
                    Trim(FctName)
                    ParamArr(0) = StripTabs(FctName)
                    ' For "Foo()" the remainder starts with ")", so NumPar stays 0 and no Argument
                    ' lines are written.
                    If InStr(ParamArr(0), ")") <> 1 Then
                        ParamArr(0) = Left(ParamArr(0), InStr(ParamArr(0), ")") - 1)
                        Trim(ParamArr(0))
                        NumPar = 1
                    End If
                End If

                ' Collapses the selection and moves to the start of the line, so the block goes in
                ' ahead of that line instead of replacing the selected prototype.
                _ApplicationObjects.DTE.ActiveDocument.Selection.LineUp()
                _ApplicationObjects.DTE.ActiveDocument.Selection.LineDown()
                _ApplicationObjects.DTE.ActiveDocument.Selection.StartOfLine()
                ' Build and offer the function description.
                mySel = _ApplicationObjects.DTE.ActiveDocument.Selection
                result = vbLf & "// Function name   : " & tmpStr & vbLf
                result = result & "// Description     : " & vbLf & "// Return type     : "
                result = result & RetType & vbLf

                RetParam = NumPar
                ' Counting NumPar down lists the first parameter first, because it sits at the
                ' highest index.
                Do Until NumPar = 0
                    If (InStr(ParamArr(NumPar - 1), vbLf) <> 0) Then
                        ' For a parameter that spans lines, only the text after its line feed is
                        ' kept. The nested terms reduce to Len minus the line feed position.
                        ParamArr(NumPar - 1) = Right(ParamArr(NumPar - 1), Len(ParamArr(NumPar - 1)) - (Len(ParamArr(NumPar - 1)) - (Len(ParamArr(NumPar - 1)) - InStr(ParamArr(NumPar - 1), vbLf))))
                        Trim(ParamArr(NumPar - 1))
                    End If
                    ParamArr(NumPar - 1) = StripTabs(ParamArr(NumPar - 1))
                    ' Only the first parameter of a list of two or more still carries the leading
                    ' "(".
                    If (NumPar = RetParam) And (RetParam <> 1) Then
                        ParamArr(NumPar - 1) = Right(ParamArr(NumPar - 1), Len(ParamArr(NumPar - 1)) - 1)
                    End If
                    result = result & "// Argument        : " & ParamArr(NumPar - 1) & vbLf
                    NumPar = NumPar - 1
                Loop
                result = result & vbLf
                mySel = _ApplicationObjects.DTE.ActiveDocument.Selection
                mySel.Text = result
            Else
                'This function has improperly formed code
                MsgBox("It is possible that the function you are trying to work with has a syntax error.")
            End If
        End If

    End Sub


    ' Utility function for PoundDefOut() that checks for a valid Id
    Public Function ValidId(ByVal Id As String)
        Dim i
        Dim tmp1, tmp2, tmp3

        ' Examples: "_FOO_H" is valid, while "9abc" and "" are not.
        ValidId = True

        ' Empty strings are not valid ids
        If Id = "" Then ValidId = False

        ' Only letters, digits and underscores are allowed
        For tmp1 = 1 To Len(Id)
            ' Accepts only ASCII letters, digits and underscore, so any other character, including
            ' accented letters and spaces, makes the id invalid.
            If ((Mid(Id, tmp1, 1) < "a" Or Mid(Id, tmp1, 1) > "z") And (Mid(Id, tmp1, 1) < "A" Or Mid(Id, tmp1, 1) > "Z") And (Mid(Id, tmp1, 1) < "0" Or Mid(Id, tmp1, 1) > "9") And (Mid(Id, tmp1, 1) <> "_")) Then
                If (Mid(Id, tmp1, 1) <> "_") Then
                    ValidId = False
                End If
            End If
        Next

        ' first char can't be a number
        If (Mid(Id, 1, 1) >= "0") And (Mid(Id, 1, 1) <= "9") Then ValidId = False
    End Function

    ' Utility function for ifdefOut() and ifndefOut()
    Public Sub PoundDefOut(ByVal ifndef)
        Dim txt As String
        Dim cons As String
        Dim tmp1, tmp2, tmp3
        Dim valid As Boolean
        Dim sel As TextSelection

        Dim defStr As String

        ' Get the define string
        If ifndef = True Then defStr = "#ifndef " Else defStr = "#ifdef "


        ' Only type 1 passes, which excludes .rc files even though they take C comments.
        If FileType(_ApplicationObjects.DTE.ActiveDocument) <> 1 Then
            MsgBox("This macro only works on" & vbLf & ".c, .cpp, .cxx, .h, .hpp, or .hxx files")
        Else
            ' Get the constant that'll control the preprocessor decision
            txt = InputBox("What should the control variable be?" & vbLf & vbLf & "Example: #ifdef ControlVariable", defStr & " out a section of code")

            ' Check for a valid constant
            valid = True
            ' A rejected identifier only skips the wrapping further down; the tab insertion that
            ' follows still runs.
            If ValidId(txt) = False Then
                valid = False
                MsgBox("""" & txt & """ is not a valid C identifier." & vbLf & "please re-run the macro with a valid C identifier")
            End If

            ' Place a tab at the beginning of each line
            sel = _ApplicationObjects.DTE.ActiveDocument.Selection
            ' The new text is built in cons and set once: setting sel.Text collapses the selection.
            cons = sel.Text
            ' A tab is inserted after each line feed. The first line gets its tab from the
            ' wrapping step below.
            For tmp1 = Len(cons) - 1 To 1 Step -1
                If Mid(cons, tmp1, 1) = vbLf Then _
                cons = Left(cons, tmp1) & vbTab & Right(cons, Len(cons) - tmp1)
            Next

            ' Wrap the code with the preprocessor codes
            If txt <> "" And valid = True Then
                ' For the control variable DEBUG and the selection "a" LF "b", this produces LF
                ' "#ifdef DEBUG" LF, tab "a" LF, tab "b" LF, "#endif //DEBUG".
                cons = vbLf & defStr & txt & vbLf & vbTab & cons & vbLf & "#endif //" & txt
                ' Ensures that the "#endif" line ends with a line feed.
                If Right(cons, 1) <> vbLf Then cons = cons & vbLf
            End If
            sel.Text = cons
        End If
    End Sub

    Public Sub ifdefOut()
        ' Brackets the currently selected text with an
        ' "#ifdef comment" string at the beginning and a corresponding
        ' "#endif" string at the end.

        PoundDefOut(False)
    End Sub

    Public Sub ifndefOut()
        ' Brackets the currently selected text with an
        ' "#ifndef comment" string at the beginning and a corresponding
        ' "#endif" string at the end

        PoundDefOut(True)
    End Sub

    Public Sub OneTimeInclude()
        Dim constant As String
        Dim text As String
        Dim temp As String
        Dim result As String
        Dim doc As Document
        Dim docName As String

        Dim i As Integer

        ' get the name of the current active document
        docName = _ApplicationObjects.DTE.ActiveDocument.Name

        ' See whether the file has an extension
        If InStr(docName, ".") = 0 Then
            If MsgBox("The file you are working with does not have a file extension." & vbLf & "Are you sure this is a C/C++ header file?", vbYesNo) = vbNo Then
                Exit Sub
            End If
            ' The substitute name makes the checks below treat the file as a .h header.
            docName = "nofilenamegiven.h"
        End If

        ' Grab the extension from the file name.
        temp = UCase(docName)

        ' If the file has multiple dots, assume the last one is the extension
        i = InStr(docName, ".")
        ' As in FileType, docName keeps everything from the first dot on, so "a.b.h" gives ".b.h"
        ' and is rejected as not a header.
        If i > 0 Then
            Do While i <> 1
                docName = Mid(docName, i, Len(docName) - i + 1)
                i = InStr(docName, ".")
            Loop
        End If
        docName = LCase(docName)

        ' i is the first dot in the upper-cased full name. The guard name is built from the part
        ' before it.
        i = InStr(temp, ".")

        If docName = ".h" Or docName = ".hpp" Then	 ' Go to the start of the document
            _ApplicationObjects.DTE.ActiveDocument.Selection.StartOfDocument(False)

            ' Get the #ifndef FILENAME_H string.
            ' Get the file name.
            result = "__" & Left(temp, i - 1) & "_" & UCase(Right(docName, Len(docName) - 1)) & "__"
            ' For "Foo.h", temp is "FOO.H" and i is 4, so the suggested guard is "__FOO_H__".
            ' Cancel returns "", which ValidId rejects.
            constant = InputBox("What should the control variable be?" & vbLf & vbLf & _
              "Example: #ifdef " & result, _
              "One time header include protection", result)

            ' Put the constant at the start of the file and #endif at the
            ' end.
            Dim tmpSel As TextSelection
            tmpSel = _ApplicationObjects.DTE.ActiveDocument.Selection

            ' Check for a valid constant
            If ValidId(constant) = True Then
                tmpSel.Text = "#ifndef " & constant & vbLf & "#define " & constant & vbLf
                ' The guard opening is written at the top of the document first, then "#endif" is
                ' added at the end.
                _ApplicationObjects.DTE.ActiveDocument.Selection.EndOfDocument(False)
                tmpSel.Text = vbLf & "#endif //" & constant
            Else
                MsgBox(constant & " is not a valid c identifier." & vbLf & "please re-run the macro with a valid C identifier")
            End If
        Else
            MsgBox("This macro can only be run on .h or .hpp files")
        End If
    End Sub

    Public Sub AddToCompletionWords(ByVal word As String)
        ' completionWords is a space-separated list that begins and ends with a space, such as "
        ' foo bar ". The duplicate test compares case-insensitively, so "Foo" is not added after
        ' "foo".
        If InStr(1, completionWords, " " & word & " ", vbTextCompare) <> 0 Then Exit Sub
        If word <> " " Then completionWords = completionWords & word & " "
    End Sub

    ' Returns the next word of the completion list,
    ' starting over at the beginning after the last one
    Private Function ExtractNextCompletionWord()
        Dim ret As String
        Dim i As Integer
        ExtractNextCompletionWord = ""
        ' A list holding only its leading space returns "".
        If Len(completionWords) <= 1 Then
            Exit Function
        End If

        ' Reiterate through the list if we reach the end
        If completionWordsIndex > Len(completionWords) Then
            ' Position 2 skips the leading space. For " foo bar " the calls return "foo" and then
            ' "bar", the index passes 9, and the next call returns "foo" again.
            completionWordsIndex = 2
        End If

        ' Grab the next word
        i = InStr(completionWordsIndex, completionWords, " ", vbBinaryCompare)
        ' completionWordsIndex now points at the first character of the next word.
        If i = 0 Then Exit Function

        ' Put the next word in the return string
        ret = Mid(completionWords, completionWordsIndex, i - completionWordsIndex)

        ' Move the pointer to the next space
        completionWordsIndex = i + 1

        ExtractNextCompletionWord = ret
    End Function

    Public Sub FillCompletionWords(ByVal word As String)
        Dim sel As EnvDTE.TextSelection
        Dim i As Integer
        Dim x As Integer
        Dim k As Integer
        Dim regularExp As String
        Dim firstMatch As Boolean

        ' Initialize
        previousSelection = word
        ' The list and the index are reset on every fill, so suggestions come only from the
        ' current search.
        completionWords = " "
        completionWordsIndex = 2

        ' Find the next word
        sel = _ApplicationObjects.DTE.ActiveDocument.Selection

        ' Match the word only where it is not preceded by a letter or number,
        ' so partial words do not appear in the list.
        ' The rest of the word is part of the match, so a hit that is the word itself is skipped.
        regularExp = "[^a-zA-Z0-9]" & word & "[a-zA-Z0-9_]+"

        ' ex. This loop will stop after returning to the line you started on
        firstMatch = True
        sel.StartOfDocument()
        ' The pattern includes the character before the word, so a word at the very start of the
        ' document is not found. Characters in word act as pattern syntax. FindText wraps around
        ' the document, so the first hit's position is recorded and the loop stops when that hit
        ' comes up again.
        Do While sel.FindText(regularExp, vsFindOptions.vsFindOptionsRegularExpression)
            If firstMatch = True Then
                i = sel.TopLine
                x = sel.CurrentColumn
                firstMatch = False
            ElseIf i = sel.TopLine And x = sel.CurrentColumn Then
                Exit Do
            End If

            ' Add the found word, without the character before it, to the completion words
            ' Cancel collapses the selection, so the next FindText starts after this hit.
            AddToCompletionWords(Mid(sel.Text, 2))

            ' Readjust the search window so we don't match the same thing
            sel.Cancel()
        Loop
    End Sub


    Public Function SuggestNextCompletionWord()
        Dim sel As TextSelection
        ' Always returns True.
        SuggestNextCompletionWord = True
        sel = _ApplicationObjects.DTE.ActiveDocument.Selection
        Dim nextWord As String

        nextWord = ExtractNextCompletionWord()
        If nextWord <> "" Then
            sel.Text = nextWord
            previousSelection = nextWord
        End If

        ' The inserted word is selected again, so the next suggestion replaces it.
        sel.WordLeft(True)
    End Function

    Public Sub AutoCompleteFromFile()
        Dim doc As EnvDTE.Document
        Dim sel As TextSelection

        ' Init
        Dim x As Integer
        Dim y As Integer
        doc = _ApplicationObjects.DTE.ActiveDocument
        If doc Is Nothing Then
            Exit Sub
        ElseIf doc.Type <> "Text" Then
            Exit Sub
        End If

        ' Grab the current selection
        sel = doc.Selection
        ' A suggestion still selected is replaced by the next word of the list
        If sel.Text <> "" And sel.Text = previousSelection Then
            SuggestNextCompletionWord()
            Exit Sub
        End If
        ' The caret position is saved because filling the list moves the selection through the
        ' whole document.
        sel.Cancel()
        x = sel.CurrentLine
        y = sel.CurrentColumn

        ' Find out what the user has typed
        sel.WordLeft(True)
        ' A selection ending in a space means the caret follows whitespace, so there is nothing to
        ' complete. CharRight puts the caret back.
        If Right(sel.Text, 1) = " " Then
            sel.CharRight(False)
            Exit Sub
        End If

        ' Create a list of possible words
        FillCompletionWords(sel.Text)

        ' Go back to the place where the user had left off
        sel.MoveToLineAndOffset(x, y)

        ' Grab the current word
        sel.WordLeft(True)

        ' Suggest the next word
        SuggestNextCompletionWord()
    End Sub

End Module
End Namespace
