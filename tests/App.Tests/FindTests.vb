' Samples' find, clipboard, print and document macros, run through the IDE stand-in.
Public Class FindTests
    Private Const Fruit As String = "apple pie" & vbCrLf & "banana split" & vbCrLf & vbCrLf & "cherry tart" & vbCrLf & "Apple cake" & vbCrLf
    ''' <summary>
    ''' Used where output ends with the platform newline rather than CR LF, as in printed text.
    ''' </summary>
    Private ReadOnly nl As String = Environment.NewLine

    ''' <summary>A fresh IDE with the fruit file open, then each command run on it.</summary>
    Private Function OpenFruit(ByVal ParamArray commands As String()) As Devenv.Document
        StartIde()
        Dim doc As Devenv.Document = Open("a.txt", Fruit)
        For Each command As String In commands
            Run(command)
        Next
        Return doc
    End Function

    <Fact>
    Public Sub ListMatchingLinesListsEachMatchingLineOnce()
        OpenFruit()
        Run("Macros.Samples.VSEditor.ListMatchingLines", "apple")
        Assert.Equal("line 1: apple pie" & vbCrLf & "line 5: Apple cake" & vbCrLf, Pane("Matching Lines"))
    End Sub

    <Fact>
    Public Sub ListNonMatchingLinesListsTheOtherNonBlankLines()
        OpenFruit()
        Run("Macros.Samples.VSEditor.ListNonMatchingLines", "apple")
        Assert.Equal("banana split" & vbCrLf & "cherry tart" & vbCrLf, Pane("Non-matching Lines"))
    End Sub

    <Fact>
    Public Sub CountOccurrencesShowsTheCount()
        OpenFruit()
        ' Worked count: 1 in "apple pie", 3 in "banana split", 1 in "cherry tart" and 2 in "Apple
        ' cake" make 7, so the capital A counts too.
        Assert.Contains("There were 7 occurrences.", Shown("Macros.Samples.VSEditor.CountOccurrences", "a", "OK"))
    End Sub

    <Fact>
    Public Sub DoForWholeFileRunsTheCommandOnAllAndRestoresTheSelection()
        Dim doc As Devenv.Document = OpenFruit("Edit.GoTo 2", "Edit.WordRightExtend")
        ' An empty command answer leaves the text as it was.
        Run("Macros.Samples.VSEditor.DoForWholeFile", "")
        Assert.Equal(Fruit, Text(doc))
        Run("Macros.Samples.VSEditor.DoForWholeFile", "Edit.MakeUppercase")
        Assert.Equal(Fruit.ToUpper(), Text(doc))
        ' The selection covers the same span as before, now upper-cased.
        Assert.Equal("BANANA ", doc.TextDocument.TextSelection.Text)
    End Sub

    <Fact>
    Public Sub SaveBackupWritesTheBufferBesideTheUntouchedFileWhichIsActiveAgain()
        Dim doc As Devenv.Document = OpenFruit()
        Open("b.txt", "b")
        ' b.txt was opened last and is active, so a.txt is activated again for the macro to work
        ' on.
        doc.Activate()
        Run("Edit.SelectAll")
        Run("Edit.MakeUppercase")
        Run("Macros.Samples.VSEditor.SaveBackup")
        ' The backup holds the unsaved, upper-cased buffer, while the file on disk keeps its
        ' original text.
        Assert.Equal(Fruit.ToUpper(), File.ReadAllText(Path.Combine(Folder, "a.txt.bak")))
        Assert.Equal(Fruit, File.ReadAllText(Path.Combine(Folder, "a.txt")))
        ' Both documents stay open afterwards, and a.txt is active again.
        Assert.Equal(2, Devenv.Ide.DocumentList.Count)
        Assert.Same(doc, Devenv.Ide.ActiveDocument)
    End Sub

    <Fact>
    Public Sub PrintNumberedLinesPrintsANumberedCopy()
        StartIde()
        Dim doc As Devenv.Document = Open("a.txt", "x" & vbCrLf & "y")
        Run("Macros.Samples.VSEditor.PrintNumberedLines")
        ' The header names TextFile1.txt rather than a.txt, and afterwards only a.txt is open, so
        ' the numbered copy is printed from a document that does not stay open. The lines get "1.
        ' " and "2. " and keep their CR LF.
        Assert.Equal("--- TextFile1.txt ---" & nl & "1. x" & vbCrLf & "2. y" & nl, Devenv.Ide.Printed.ToString())
        Assert.Equal("x" & vbCrLf & "y", Text(doc))
        Assert.Same(doc, Assert.Single(Devenv.Ide.DocumentList))
    End Sub

    <Fact>
    Public Sub FindCaseOpensFindForTheWordWithMatchCase()
        OpenFruit("Edit.GoTo 2")
        Run("Macros.Samples.Utilities.FindCase")
        Assert.Equal("banana", Devenv.Ide.Find.FindWhat)
        Assert.True(Devenv.Ide.Find.MatchCase)
    End Sub

    <Fact>
    Public Sub FindLastTargetKeepsTheLastSearch()
        OpenFruit("Edit.Find cherry", "Edit.GoTo 2")
        Run("Macros.Samples.Utilities.FindLastTarget")
        ' The search from "Edit.Find cherry" is kept even though the caret has since moved to
        ' "banana".
        Assert.Equal("cherry", Devenv.Ide.Find.FindWhat)
    End Sub

    <Fact>
    Public Sub FindLineFindsTheSelectionLessItsLastCharacter()
        OpenFruit("Edit.GoTo 2", "Edit.WordRightExtend")
        Run("Macros.Samples.Utilities.FindLine")
        ' The selection "banana " loses its last character, the trailing space.
        Assert.Equal("banana", Devenv.Ide.Find.FindWhat)
    End Sub

    <Fact>
    Public Sub ListModifiedDocumentsGoesToThePaneOrTheActiveCommandWindow()
        OpenFruit()
        Open("b.txt", "b")
        Run("Edit.SelectAll")
        Run("Edit.MakeUppercase")
        Run("Macros.Samples.Utilities.ListModifiedDocuments")
        ' Only b.txt was modified; its entry is the name, three spaces and the full path.
        Dim line As String = "b.txt   " & Path.Combine(Folder, "b.txt") & vbCrLf
        Assert.Equal(line, Pane("Modified Documents"))
        ' With the command window active, the same list goes there instead of to the pane.
        Run("View.CommandWindow")
        Run("Macros.Samples.Utilities.ListModifiedDocuments")
        Assert.Equal(line, Devenv.Ide.CommandWindow.Text.ToString())
    End Sub

    <Fact>
    Public Sub AutoCompleteFromFileSuggestsEachOtherWordInTurn()
        StartIde()
        Dim rest As String = vbCrLf & "    int counterValue = 0;" & vbCrLf & "    int countdown = 1;" & vbCrLf & "}"
        Dim doc As Devenv.Document = Open("a.cpp", "{" & vbCrLf & "    cou" & rest)
        Run("Edit.GoTo 2")
        Run("Edit.LineEnd")
        ' Each run replaces the current word with the next candidate, in file order:
        ' "counterValue", then "countdown", then back to "counterValue".
        For Each word As String In {"counterValue", "countdown", "counterValue"}
            Run("Macros.Samples.DevStudio6Editor.AutoCompleteFromFile")
            Assert.Equal("{" & vbCrLf & "    " & word & rest, Text(doc))
        Next
    End Sub

    <Fact>
    Public Sub PrintAllOpenDocumentsPrintsEach()
        StartIde()
        Open("a.txt", "alpha")
        Open("b.txt", "beta" & vbCrLf)
        Run("Macros.Samples.DevStudio6Editor.PrintAllOpenDocuments")
        ' Each document is printed under a header with its name, in the order opened; "alpha",
        ' which has no final break, gets a platform newline, while "beta" keeps its CR LF.
        Assert.Equal("--- a.txt ---" & nl & "alpha" & nl & "--- b.txt ---" & nl & "beta" & vbCrLf, Devenv.Ide.Printed.ToString())
    End Sub

    <Fact>
    Public Sub CloseExceptActiveLeavesTheActiveDocumentAndAsksToSaveTheOthers()
        StartIde()
        ' Setting the selection text puts "new " in front of the text, so a.txt and c.txt become
        ' modified.
        Open("a.txt", "a").TextDocument.TextSelection.Text = "new "
        Dim b As Devenv.Document = Open("b.txt", "b")
        Open("c.txt", "c").TextDocument.TextSelection.Text = "new "
        b.Activate()
        ' "Yes" and "No" answer the save prompts for a.txt and c.txt in that order, so a.txt is
        ' saved and c.txt's change is dropped.
        Run("Macros.Samples.DevStudio6Editor.CloseExceptActive", "Yes", "No")
        Assert.Same(b, Assert.Single(Devenv.Ide.DocumentList))
        Assert.Equal("new a", File.ReadAllText(Path.Combine(Folder, "a.txt")))
        Assert.Equal("c", File.ReadAllText(Path.Combine(Folder, "c.txt")))
    End Sub
End Class
