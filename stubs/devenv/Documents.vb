' The IDE stand-in's open documents: the Documents collection, each Document and its TextDocument.
Public Class Documents
    Implements EnvDTE.Documents

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.Documents.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Return Ide.DocumentList.ToList().GetEnumerator()
    End Function

    ''' <summary>A document by 1-based index, by name or by full name.</summary>
    Public Function [Item](ByVal index As Object) As EnvDTE.Document Implements EnvDTE.Documents.[Item]
        Return Ide.ItemOf(Ide.DocumentList, index, Function(d, name) String.Equals(d.Name, name, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(d.FullName, name, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function Open(ByVal PathName As String, Optional ByVal Kind As String = "Auto", Optional ByVal [ReadOnly] As Boolean = False) As EnvDTE.Document Implements EnvDTE.Documents.Open
        ' Kind and ReadOnly are ignored here, while Visual Studio uses Kind to choose the view and
        ' ReadOnly to open the file read-only.
        Return Ide.OpenFile(PathName)
    End Function

    Public Sub CloseAll(Optional ByVal Save As EnvDTE.vsSaveChanges = EnvDTE.vsSaveChanges.vsSaveChangesPrompt) Implements EnvDTE.Documents.CloseAll
        For Each d As Document In Ide.DocumentList.ToList()
            d.Close(Save)
        Next
    End Sub

    Public Sub SaveAll() Implements EnvDTE.Documents.SaveAll
        For Each d As Document In Ide.DocumentList
            If d.Path <> "" Then d.Save()
        Next
    End Sub

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.Documents.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    Public ReadOnly Property [Parent]() As EnvDTE.DTE Implements EnvDTE.Documents.[Parent]
        Get
            Return Ide.Dte
        End Get
    End Property

    Public ReadOnly Property [Count]() As Integer Implements EnvDTE.Documents.[Count]
        Get
            Return Ide.DocumentList.Count
        End Get
    End Property

    Public Function Add(ByVal Kind As String) As EnvDTE.Document Implements EnvDTE.Documents.Add
        Throw New NotImplementedException()
    End Function

End Class

Partial Public Class Document
    Implements EnvDTE.Document

    Public ReadOnly TextDocument As TextDocument
    Public ReadOnly Window As Window
    Private fileName As String

    Public Sub New(ByVal fileName As String, ByVal text As String)
        Me.fileName = fileName
        TextDocument = New TextDocument(Me, text)
        Window = New Window(Me)
    End Sub

    Public Sub Activate() Implements EnvDTE.Document.Activate
        Ide.ActiveWindow = Window
    End Sub

    Public Sub Close(Optional ByVal Save As EnvDTE.vsSaveChanges = EnvDTE.vsSaveChanges.vsSaveChangesPrompt) Implements EnvDTE.Document.Close
        ' Any value but Yes and No asks, as vsSaveChangesPrompt does.
        If Save <> EnvDTE.vsSaveChanges.vsSaveChangesYes AndAlso Save <> EnvDTE.vsSaveChanges.vsSaveChangesNo AndAlso Not Saved Then
            Select Case System.Windows.Forms.MessageBox.Show(Ide.MainForm, "Save changes to " & Name & "?", "Microsoft Visual Studio", System.Windows.Forms.MessageBoxButtons.YesNoCancel)
                Case System.Windows.Forms.DialogResult.Yes : Me.Save()
                Case System.Windows.Forms.DialogResult.Cancel : Return
            End Select
        ElseIf Save = EnvDTE.vsSaveChanges.vsSaveChangesYes Then
            Me.Save()
        End If
        Ide.DocumentList.Remove(Me)
        Ide.WindowList.Remove(Window)
        Ide.ActivationOrder.Remove(Me)
        If Ide.ActiveWindow Is Window Then Ide.ActiveWindow = If(Ide.ActivationOrder.Count > 0, Ide.ActivationOrder.Last().Window, Nothing)
    End Sub

    ''' <summary>Writes the text to FileName, or to the document's own file, which it then is.</summary>
    Public Function Save(Optional ByVal FileName As String = "") As EnvDTE.vsSaveStatus Implements EnvDTE.Document.Save
        If FileName <> "" Then Me.fileName = System.IO.Path.GetFullPath(FileName)
        System.IO.File.WriteAllText(Me.fileName, TextDocument.Buffer.Text)
        TextDocument.Buffer.Changed = False
        Return EnvDTE.vsSaveStatus.vsSaveSucceeded
    End Function

    Public Function [Object](Optional ByVal ModelKind As String = "") As Object Implements EnvDTE.Document.[Object]
        ' ModelKind is ignored and the TextDocument always comes back, which Visual Studio gives
        ' when ModelKind is "TextDocument".
        Return TextDocument
    End Function

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.Document.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    Public ReadOnly Property Kind() As String Implements EnvDTE.Document.Kind
        Get
            ' Every document reports the text kind here, whatever the file, while Visual Studio
            ' gives other kinds for documents open in designers rather than a text editor.
            Return EnvDTE.Constants.vsDocumentKindText
        End Get
    End Property

    Public ReadOnly Property Collection() As EnvDTE.Documents Implements EnvDTE.Document.Collection
        Get
            Return Ide.Dte.Documents
        End Get
    End Property

    Public ReadOnly Property ActiveWindow() As EnvDTE.Window Implements EnvDTE.Document.ActiveWindow
        Get
            Return Window
        End Get
    End Property

    Public ReadOnly Property FullName() As String Implements EnvDTE.Document.FullName
        Get
            Return fileName
        End Get
    End Property

    Public ReadOnly Property [Name]() As String Implements EnvDTE.Document.[Name]
        Get
            Return System.IO.Path.GetFileName(fileName)
        End Get
    End Property

    Public ReadOnly Property Path() As String Implements EnvDTE.Document.Path
        Get
            Dim folder As String = System.IO.Path.GetDirectoryName(fileName)
            Return If(folder = "", "", folder & System.IO.Path.DirectorySeparatorChar)
        End Get
    End Property

    Public Property [ReadOnly]() As Boolean Implements EnvDTE.Document.[ReadOnly]

    Public Property Saved() As Boolean Implements EnvDTE.Document.Saved
        Get
            Return Not TextDocument.Buffer.Changed
        End Get
        Set(ByVal value As Boolean)
            TextDocument.Buffer.Changed = Not value
        End Set
    End Property

    Public ReadOnly Property Windows() As EnvDTE.Windows Implements EnvDTE.Document.Windows
        Get
            Return New Windows(New List(Of Window) From {Window})
        End Get
    End Property

    Public ReadOnly Property Selection() As Object Implements EnvDTE.Document.Selection
        Get
            Return TextDocument.Selection
        End Get
    End Property

    Public Property Language() As String Implements EnvDTE.Document.Language
        Get
            Return TextDocument.Language
        End Get
        Set(ByVal value As String)
            TextDocument.Language = value
        End Set
    End Property

    Public ReadOnly Property [Type]() As String Implements EnvDTE.Document.[Type]
        Get
            Return "Text"
        End Get
    End Property

    Public Function NewWindow() As EnvDTE.Window Implements EnvDTE.Document.NewWindow
        ' Throws NotImplementedException here, as do Undo, Redo and the members after them in this
        ' class, where Visual Studio opens another window on the document.
        Throw New NotImplementedException()
    End Function

    Public Function Redo() As Boolean Implements EnvDTE.Document.Redo
        Throw New NotImplementedException()
    End Function

    Public Function Undo() As Boolean Implements EnvDTE.Document.Undo
        Throw New NotImplementedException()
    End Function

    Public Sub ClearBookmarks() Implements EnvDTE.Document.ClearBookmarks
        Throw New NotImplementedException()
    End Sub

    Public Function MarkText(ByVal Pattern As String, Optional ByVal Flags As Integer = 0) As Boolean Implements EnvDTE.Document.MarkText
        Throw New NotImplementedException()
    End Function

    Public Function ReplaceText(ByVal FindText As String, ByVal ReplaceTextValue As String, Optional ByVal Flags As Integer = 0) As Boolean Implements EnvDTE.Document.ReplaceText
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE.Document.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderNames() As Object Implements EnvDTE.Document.ExtenderNames
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID() As String Implements EnvDTE.Document.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IndentSize() As Integer Implements EnvDTE.Document.IndentSize
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property TabSize() As Integer Implements EnvDTE.Document.TabSize
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class TextDocument
    Implements EnvDTE.TextDocument

    Public ReadOnly Document As Document
    Public ReadOnly Buffer As TextBuffer
    Public ReadOnly TextSelection As TextSelection
    Public LanguageName As String
    ''' <summary>The pane's top line, once TryToShow has moved it.</summary>
    Public TopLine As Integer

    Public Sub New(ByVal document As Document, ByVal text As String)
        Me.Document = document
        Buffer = New TextBuffer(text)
        LanguageName = LanguageOf(document.FullName)
        TextSelection = New TextSelection(Me)
    End Sub

    Public Shared Function LanguageOf(ByVal fileName As String) As String
        Select Case System.IO.Path.GetExtension(fileName).ToLowerInvariant()
            Case ".cs" : Return "CSharp"
            Case ".vb" : Return "Basic"
            Case ".c", ".cpp", ".cxx", ".h", ".hpp", ".hxx" : Return "C/C++"
            Case ".idl", ".odl" : Return "ODL/IDL"
            Case ".htm", ".html" : Return "HTML"
            Case ".xml" : Return "XML"
            Case Else : Return "Plain Text"
        End Select
    End Function

    ''' <summary>Records the text between two offsets as a collapsed section.</summary>
    Public Sub Outline(ByVal a As Integer, ByVal b As Integer)
        Dim s As Integer = Math.Min(a, b), e As Integer = Math.Max(a, b)
        Ide.Outlined.Add(String.Format("{0} ({1},{2})-({3},{4})", Document.Name, Buffer.LineOf(s), s - Buffer.LineStart(Buffer.LineOf(s)) + 1, Buffer.LineOf(e), e - Buffer.LineStart(Buffer.LineOf(e)) + 1))
    End Sub

    Public Function CreateEditPoint(Optional ByVal TextPoint As EnvDTE.TextPoint = Nothing) As EnvDTE.EditPoint Implements EnvDTE.TextDocument.CreateEditPoint
        Return New EditPoint(Me, If(TextPoint Is Nothing, 0, CType(TextPoint, EditPoint).Offset))
    End Function

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.TextDocument.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    Public ReadOnly Property [Parent]() As EnvDTE.Document Implements EnvDTE.TextDocument.[Parent]
        Get
            Return Document
        End Get
    End Property

    Public ReadOnly Property Selection() As EnvDTE.TextSelection Implements EnvDTE.TextDocument.Selection
        Get
            Return TextSelection
        End Get
    End Property

    Public ReadOnly Property StartPoint() As EnvDTE.TextPoint Implements EnvDTE.TextDocument.StartPoint
        Get
            Return New EditPoint(Me, 0)
        End Get
    End Property

    Public ReadOnly Property EndPoint() As EnvDTE.TextPoint Implements EnvDTE.TextDocument.EndPoint
        Get
            Return New EditPoint(Me, Buffer.Text.Length)
        End Get
    End Property

    Public Property Language() As String Implements EnvDTE.TextDocument.Language
        Get
            Return LanguageName
        End Get
        Set(ByVal value As String)
            LanguageName = value
        End Set
    End Property

    Public ReadOnly Property [Type]() As String Implements EnvDTE.TextDocument.[Type]
        Get
            Return "Text"
        End Get
    End Property

    Public ReadOnly Property TabSize() As Integer Implements EnvDTE.TextDocument.TabSize
        Get
            ' Always 4 here, like IndentSize below, while Visual Studio reads both from the
            ' editor's settings for the document's language.
            Return 4
        End Get
    End Property

    Public ReadOnly Property IndentSize() As Integer Implements EnvDTE.TextDocument.IndentSize
        Get
            Return 4
        End Get
    End Property

    Public Sub ClearBookmarks() Implements EnvDTE.TextDocument.ClearBookmarks
        ' ClearBookmarks and the three methods after it throw here, where Visual Studio clears
        ' bookmarks, marks text and replaces text.
        Throw New NotImplementedException()
    End Sub

    Public Function MarkText(ByVal Pattern As String, Optional ByVal vsFindOptionsValue As Integer = 0) As Boolean Implements EnvDTE.TextDocument.MarkText
        Throw New NotImplementedException()
    End Function

    Public Function ReplacePattern(ByVal Pattern As String, ByVal Replace As String, ByVal vsFindOptionsValue As Integer, ByRef Tags As EnvDTE.TextRanges) As Boolean Implements EnvDTE.TextDocument.ReplacePattern
        Throw New NotImplementedException()
    End Function

    Public Function ReplaceText(ByVal FindText As String, ByVal ReplaceTextValue As String, Optional ByVal vsFindOptionsValue As Integer = 0) As Boolean Implements EnvDTE.TextDocument.ReplaceText
        Throw New NotImplementedException()
    End Function

    Public Sub PrintOut() Implements EnvDTE.TextDocument.PrintOut
        ' Throws NotImplementedException here, where Visual Studio prints the document;
        ' Document.PrintOut in this stub does print, to Ide.Printed.
        Throw New NotImplementedException()
    End Sub

End Class
