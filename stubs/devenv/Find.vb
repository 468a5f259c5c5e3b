Imports System.Text.RegularExpressions

' The IDE stand-in's Find (Find2): the Find and Replace window's options, and the search that
' Find.Execute, Edit.Find and TextSelection.FindText run in the active document.
Partial Public Class Find2
    Implements EnvDTE80.Find2

    Private what As String = ""
    Private caseOn, wordOn, upOn, shown As Boolean
    Private lastSel As TextSelection, lastScope, lastHit As Integer()
    Private syntax As EnvDTE.vsFindPatternSyntax = EnvDTE.vsFindPatternSyntax.vsFindPatternSyntaxLiteral
    Private scope As EnvDTE.vsFindTarget = EnvDTE.vsFindTarget.vsFindTargetCurrentDocument

    ''' <summary>Finds FindWhat with the window's options in the active document, or in its selection:
    ''' a match found there is selected, and a search from that match keeps the first selection.</summary>
    Public Function Execute() As EnvDTE.vsFindResult Implements EnvDTE80.Find2.Execute, EnvDTE.Find.Execute
        ' Action is never read, and any Target other than vsFindTargetCurrentDocumentSelection
        ' searches the whole active document, so this stub only finds. Visual Studio also
        ' replaces, marks or finds all, and searches open documents or files, as those options
        ' say.
        If Ide.ActiveDocument Is Nothing OrElse what = "" Then Return EnvDTE.vsFindResult.vsFindResultNotFound
        Dim flags As Integer = If(caseOn, EnvDTE.vsFindOptions.vsFindOptionsMatchCase, 0) Or If(wordOn, EnvDTE.vsFindOptions.vsFindOptionsMatchWholeWord, 0) Or
            If(upOn, EnvDTE.vsFindOptions.vsFindOptionsBackwards, 0) Or If(syntax = EnvDTE.vsFindPatternSyntax.vsFindPatternSyntaxRegExpr, EnvDTE.vsFindOptions.vsFindOptionsRegularExpression, 0)
        Dim sel As TextSelection = Ide.ActiveDocument.TextDocument.TextSelection
        Dim range As Integer() = {0, sel.Document.Buffer.Text.Length}
        If scope = EnvDTE.vsFindTarget.vsFindTargetCurrentDocumentSelection Then
            range = If(sel Is lastSel AndAlso lastHit IsNot Nothing AndAlso lastHit(0) = sel.Top AndAlso lastHit(1) = sel.Bottom, lastScope, {sel.Top, sel.Bottom})
        End If
        Dim found As Boolean = Search(sel, what, flags, range(0), range(1))
        lastSel = sel : lastScope = range : lastHit = If(found, {sel.Top, sel.Bottom}, Nothing)
        Return If(found, EnvDTE.vsFindResult.vsFindResultFound, EnvDTE.vsFindResult.vsFindResultNotFound)
    End Function

    ''' <summary>Searches sel's document between offsets s0 and s1 from the active point forward (or
    ''' backward with vsFindOptionsBackwards) and selects the match, its active end past the match
    ''' (before it, backward). At the end it goes on from the start, saying so on the status bar.</summary>
    Public Shared Function Search(ByVal sel As TextSelection, ByVal pattern As String, ByVal flags As Integer, ByVal s0 As Integer, ByVal s1 As Integer) As Boolean
        Dim text As String = sel.Document.Buffer.Text
        s1 = Math.Min(s1, text.Length) : s0 = Math.Min(s0, s1)
        Dim p As Integer = Math.Max(s0, Math.Min(s1, sel.Active.Offset))
        Dim back As Boolean = (flags And EnvDTE.vsFindOptions.vsFindOptionsBackwards) <> 0
        Dim re As Regex = MakeRegex(pattern, flags)
        Dim fits As Func(Of Match, Boolean) = Function(m) m.Length > 0 AndAlso m.Index >= s0 AndAlso m.Index + m.Length <= s1
        Dim before As IEnumerable(Of Match) = re.Matches(text, s0).Cast(Of Match)().TakeWhile(Function(m) m.Index < p)
        Dim after As IEnumerable(Of Match) = re.Matches(text, p).Cast(Of Match)().TakeWhile(Function(m) m.Index < s1)
        Dim hit As Match = If(back, before.LastOrDefault(Function(m) fits(m) AndAlso m.Index + m.Length <= p), after.FirstOrDefault(fits))
        Dim wrapped As Boolean = hit Is Nothing
        If wrapped Then hit = If(back, after.LastOrDefault(fits), before.FirstOrDefault(fits))
        Ide.StatusBar.Text = If(Not wrapped, "", If(back, "Passed the beginning of the document", "Passed the end of the document"))
        If hit Is Nothing Then Return False
        If back Then sel.SelectRange(hit.Index + hit.Length, hit.Index) Else sel.SelectRange(hit.Index, hit.Index + hit.Length)
        Return True
    End Function

    Private Shared Function MakeRegex(ByVal pattern As String, ByVal flags As Integer) As Regex
        Dim p As String = If((flags And EnvDTE.vsFindOptions.vsFindOptionsRegularExpression) <> 0, FromIdeSyntax(pattern), Regex.Escape(pattern))
        If (flags And EnvDTE.vsFindOptions.vsFindOptionsMatchWholeWord) <> 0 Then p = "(?<!\w)(?:" & p & ")(?!\w)"
        Return New Regex(p, If((flags And EnvDTE.vsFindOptions.vsFindOptionsMatchCase) <> 0, RegexOptions.None, RegexOptions.IgnoreCase) Or RegexOptions.Multiline)
    End Function

    ''' <summary>
    ''' Only these tokens are translated. Other parts of the IDE's expression syntax, such as :q, :h
    ''' or the ^n repeat count, pass to .NET unchanged, where they do not mean what the IDE gives
    ''' them.
    ''' </summary>
    Private Shared ReadOnly IdeTokens As New Dictionary(Of String, String) From {
        {"{", "("}, {"}", ")"}, {"~(", "(?!"}, {"<", "\b(?=\w)"}, {">", "(?<=\w)\b"}, {"@", "*?"}, {"#", "+?"},
        {"$", "(?=\r?$)"}, {"\n", "\r?\n"}, {":Wh", "\s"}, {":b", "[ \t]"}, {":a", "[a-zA-Z0-9]"},
        {":z", "\d+"}, {":w", "[a-zA-Z]+"}, {":i", "[a-zA-Z_$][a-zA-Z0-9_$]*"}, {"[^", "[^\r\n"}}

    ''' <summary>The IDE's regular expression in .NET's syntax: {} tag a group, ~() prevents a match,
    ''' &lt; and &gt; match a word's start and end, @ and # are the lazy * and +, :Wh :b :a :z :w :i
    ''' name classes, \n is a line break, $ and a negated set stop at one.</summary>
    Private Shared Function FromIdeSyntax(ByVal pattern As String) As String
        Dim out As New System.Text.StringBuilder()
        Dim i As Integer = 0, inSet As Boolean = False
        While i < pattern.Length
            Dim token As String = If(inSet, Nothing, IdeTokens.Keys.FirstOrDefault(Function(k) String.CompareOrdinal(pattern, i, k, 0, k.Length) = 0))
            If token IsNot Nothing Then
                out.Append(IdeTokens(token))
                inSet = token = "[^"
                i += token.Length
                Continue While
            End If
            Dim n As Integer = If(pattern(i) = "\"c AndAlso i + 1 < pattern.Length, 2, 1)
            If pattern(i) = "["c Then inSet = True Else If pattern(i) = "]"c Then inSet = False
            out.Append(pattern, i, n)
            i += n
        End While
        Return out.ToString()
    End Function

    ''' <summary>Edit.Find: with no arguments opens the Find and Replace window, Find what taken from a
    ''' one-line selection or else the word at the caret; "text [/case] [/word] [/regex] [/up] [/sel]"
    ''' sets Find what and those options, and finds the text.</summary>
    Public Sub ShowFind(ByVal args As String)
        Dim sel As TextSelection = If(Ide.ActiveDocument Is Nothing, Nothing, Ide.ActiveDocument.TextDocument.TextSelection)
        If Not String.IsNullOrWhiteSpace(args) Then
            ' Each of /case, /word, /up, /regex and /sel is taken out once. Any other switch that
            ' Visual Studio's Edit.Find accepts, such as /doc or /markall, stays in the text that
            ' is searched for.
            Dim words As List(Of String) = args.Split(" "c).ToList()
            Dim has As Func(Of String, Boolean) = Function(w) words.Remove(w)
            MatchCase = has("/case") : MatchWholeWord = has("/word") : Backwards = has("/up")
            PatternSyntax = If(has("/regex"), EnvDTE.vsFindPatternSyntax.vsFindPatternSyntaxRegExpr, EnvDTE.vsFindPatternSyntax.vsFindPatternSyntaxLiteral)
            Target = If(has("/sel"), EnvDTE.vsFindTarget.vsFindTargetCurrentDocumentSelection, EnvDTE.vsFindTarget.vsFindTargetCurrentDocument)
            FindWhat = String.Join(" ", words).Trim(""""c)
            Execute()
            Return
        End If
        Ide.Change(shown, True, "Window Find and Replace Visible")
        If sel Is Nothing Then Return
        Dim b As TextBuffer = sel.Document.Buffer
        Dim s As Integer = sel.Top, e As Integer = sel.Bottom
        If s = e Then
            While s > 0 AndAlso (Char.IsLetterOrDigit(b.Text(s - 1)) OrElse b.Text(s - 1) = "_"c) : s -= 1 : End While
            While e < b.Text.Length AndAlso (Char.IsLetterOrDigit(b.Text(e)) OrElse b.Text(e) = "_"c) : e += 1 : End While
        End If
        If e > s AndAlso b.LineOf(s) = b.LineOf(e) Then FindWhat = b.Text.Substring(s, e - s)
    End Sub

    Public Property FindWhat() As String Implements EnvDTE80.Find2.FindWhat, EnvDTE.Find.FindWhat
        Get
            Return what
        End Get
        Set(ByVal value As String)
            Ide.Change(what, value, "Find FindWhat")
        End Set
    End Property

    Public Property MatchCase() As Boolean Implements EnvDTE80.Find2.MatchCase, EnvDTE.Find.MatchCase
        Get
            Return caseOn
        End Get
        Set(ByVal value As Boolean)
            Ide.Change(caseOn, value, "Find MatchCase")
        End Set
    End Property

    Public Property MatchWholeWord() As Boolean Implements EnvDTE80.Find2.MatchWholeWord, EnvDTE.Find.MatchWholeWord
        Get
            Return wordOn
        End Get
        Set(ByVal value As Boolean)
            Ide.Change(wordOn, value, "Find MatchWholeWord")
        End Set
    End Property

    Public Property Backwards() As Boolean Implements EnvDTE80.Find2.Backwards, EnvDTE.Find.Backwards
        Get
            Return upOn
        End Get
        Set(ByVal value As Boolean)
            Ide.Change(upOn, value, "Find Backwards")
        End Set
    End Property

    Public Property PatternSyntax() As EnvDTE.vsFindPatternSyntax Implements EnvDTE80.Find2.PatternSyntax, EnvDTE.Find.PatternSyntax
        Get
            Return syntax
        End Get
        Set(ByVal value As EnvDTE.vsFindPatternSyntax)
            Ide.Change(syntax, value, "Find PatternSyntax")
        End Set
    End Property

    Public Property Target() As EnvDTE.vsFindTarget Implements EnvDTE80.Find2.Target, EnvDTE.Find.Target
        Get
            Return scope
        End Get
        Set(ByVal value As EnvDTE.vsFindTarget)
            Ide.Change(scope, value, "Find Target")
        End Set
    End Property

    Public Property Action() As EnvDTE.vsFindAction = EnvDTE.vsFindAction.vsFindActionFind Implements EnvDTE80.Find2.Action, EnvDTE.Find.Action

    ''' <summary>
    ''' The value is stored but never read by Search, which matches anywhere in the buffer's text.
    ''' Visual Studio uses it to decide whether hidden text is searched.
    ''' </summary>
    Public Property MatchInHiddenText() As Boolean Implements EnvDTE80.Find2.MatchInHiddenText, EnvDTE.Find.MatchInHiddenText

    ''' <summary>The stand-in's Execute always returns once the search is done.</summary>
    Public Property WaitForFindToComplete() As Boolean Implements EnvDTE80.Find2.WaitForFindToComplete

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE80.Find2.DTE, EnvDTE.Find.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    Public ReadOnly Property [Parent]() As EnvDTE.DTE Implements EnvDTE80.Find2.[Parent], EnvDTE.Find.[Parent]
        Get
            Return Ide.Dte
        End Get
    End Property

    ''' <summary>
    ''' FindReplace throws NotImplementedException here. In Visual Studio it runs a find or replace
    ''' with the options passed in, not the stored ones.
    ''' </summary>
    Public Function FindReplace(ByVal Action As EnvDTE.vsFindAction, ByVal FindWhat As String, Optional ByVal vsFindOptionsValue As Integer = 0, Optional ByVal ReplaceWith As String = "", Optional ByVal Target As EnvDTE.vsFindTarget = EnvDTE.vsFindTarget.vsFindTargetCurrentDocument, Optional ByVal SearchPath As String = "", Optional ByVal FilesOfType As String = "", Optional ByVal ResultsLocation As EnvDTE.vsFindResultsLocation = EnvDTE.vsFindResultsLocation.vsFindResults1) As EnvDTE.vsFindResult Implements EnvDTE80.Find2.FindReplace, EnvDTE.Find.FindReplace
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' This property and those after it, through ResultsLocation, throw NotImplementedException on
    ''' both get and set, whereas Visual Studio keeps them as Find options.
    ''' </summary>
    Public Property SearchSubfolders() As Boolean Implements EnvDTE80.Find2.SearchSubfolders, EnvDTE.Find.SearchSubfolders
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property KeepModifiedDocumentsOpen() As Boolean Implements EnvDTE80.Find2.KeepModifiedDocumentsOpen, EnvDTE.Find.KeepModifiedDocumentsOpen
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property ReplaceWith() As String Implements EnvDTE80.Find2.ReplaceWith, EnvDTE.Find.ReplaceWith
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property SearchPath() As String Implements EnvDTE80.Find2.SearchPath, EnvDTE.Find.SearchPath
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property FilesOfType() As String Implements EnvDTE80.Find2.FilesOfType, EnvDTE.Find.FilesOfType
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property ResultsLocation() As EnvDTE.vsFindResultsLocation Implements EnvDTE80.Find2.ResultsLocation, EnvDTE.Find.ResultsLocation
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As EnvDTE.vsFindResultsLocation)
            Throw New NotImplementedException()
        End Set
    End Property

End Class
