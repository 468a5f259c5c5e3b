' Editor macros that work through the DTE automation object: they save and apply named window
' layouts, switch line numbers and word wrap for a fixed list of editor languages, list project
' items, unsaved documents or sample macros, set up Find, insert doc-comment skeletons, and turn a
' COM type library into a project reference. The listing macros write to the Command window when
' it is active and otherwise to a named Output pane from GetOutputWindowPane, which each caller
' clears itself. InsertDocComments gets its comment prefix from LineOrientedCommentStart.
' AddClassicComRef uses WinWrapper so the IDE main window owns its file dialog.
Imports System
Imports EnvDTE
Imports EnvDTE80
Imports System.IO
Imports Microsoft.Win32

Namespace Samples
Public Module Utilities
    Public Sub SaveView()
        Dim name As String = InputBox("Enter the name you want to save as:", "Save window layout")
        ' InputBox returns an empty string both for no input and for Cancel, so both cases stop
        ' here and no layout is saved under an empty name.
        If name = "" Then
            MsgBox("Empty string, enter a valid name.")
            Return
        End If
        DTE.WindowConfigurations.Add(name)
    End Sub

    Public Sub LoadView()
        Dim name As String = InputBox("Which window layout would you like to load?", "Load Window Layout")
        If name = "" Then
            MsgBox("Empty string, enter a window layout name")
            Return
        End If

        ' The name is not checked against the saved layouts, so any error Item raises for an
        ' unknown name goes to the caller.
        DTE.WindowConfigurations.Item(name).Apply(True)
    End Sub

    Public Sub TurnOnLineNumbers()
        ' Each language's TextEditor page is set on its own, so a language missing from these
        ' seven lines keeps its current setting.
        DTE.Properties("TextEditor", "Basic").Item("ShowLineNumbers").Value = True
        DTE.Properties("TextEditor", "PlainText").Item("ShowLineNumbers").Value = True
        DTE.Properties("TextEditor", "CSharp").Item("ShowLineNumbers").Value = True
        DTE.Properties("TextEditor", "HTML").Item("ShowLineNumbers").Value = True
        DTE.Properties("TextEditor", "C/C++").Item("ShowLineNumbers").Value = True
        DTE.Properties("TextEditor", "Visual JSharp").Item("ShowLineNumbers").Value = True
        DTE.Properties("TextEditor", "XML").Item("ShowLineNumbers").Value = True
    End Sub

    ''' <summary>
    ''' Uses the same seven languages as TurnOnLineNumbers, so a language added to one list should
    ''' also go in the other.
    ''' </summary>
    Public Sub TurnOffLineNumbers()
        DTE.Properties("TextEditor", "Basic").Item("ShowLineNumbers").Value = False
        DTE.Properties("TextEditor", "PlainText").Item("ShowLineNumbers").Value = False
        DTE.Properties("TextEditor", "CSharp").Item("ShowLineNumbers").Value = False
        DTE.Properties("TextEditor", "HTML").Item("ShowLineNumbers").Value = False
        DTE.Properties("TextEditor", "C/C++").Item("ShowLineNumbers").Value = False
        DTE.Properties("TextEditor", "Visual JSharp").Item("ShowLineNumbers").Value = False
        DTE.Properties("TextEditor", "XML").Item("ShowLineNumbers").Value = False
    End Sub

    Public Sub TurnOnWordWrap()
        DTE.Properties("TextEditor", "Basic").Item("WordWrap").Value = True
        DTE.Properties("TextEditor", "PlainText").Item("WordWrap").Value = True
        DTE.Properties("TextEditor", "CSharp").Item("WordWrap").Value = True
        DTE.Properties("TextEditor", "HTML").Item("WordWrap").Value = True
        DTE.Properties("TextEditor", "C/C++").Item("WordWrap").Value = True
        DTE.Properties("TextEditor", "Visual JSharp").Item("WordWrap").Value = True
        DTE.Properties("TextEditor", "XML").Item("WordWrap").Value = True
    End Sub

    ''' <summary>
    ''' Uses the same language list as TurnOnWordWrap.
    ''' </summary>
    Public Sub TurnOffWordWrap()
        DTE.Properties("TextEditor", "Basic").Item("WordWrap").Value = False
        DTE.Properties("TextEditor", "PlainText").Item("WordWrap").Value = False
        DTE.Properties("TextEditor", "CSharp").Item("WordWrap").Value = False
        DTE.Properties("TextEditor", "HTML").Item("WordWrap").Value = False
        DTE.Properties("TextEditor", "C/C++").Item("WordWrap").Value = False
        DTE.Properties("TextEditor", "Visual JSharp").Item("WordWrap").Value = False
        DTE.Properties("TextEditor", "XML").Item("WordWrap").Value = False
    End Sub

    Public Sub ListProj()
        ' Used only to test, below, whether the macro was run from the Command window.
        Dim win As Window = DTE.Windows.Item(Constants.vsWindowKindCommandWindow)

        Dim projects() As Object = DTE.ActiveSolutionProjects
        ' With no project selected there is nothing to list; when several are selected, only the
        ' first is walked.
        If projects.Length = 0 Then
            Return
        End If

        Dim Proj As Project = DTE.ActiveSolutionProjects(0)
        Dim OutputWin As Object

        ' Run from the Command window, the output goes back there; otherwise it goes to an Output
        ' pane cleared of earlier runs.
        If DTE.ActiveWindow Is win Then
            OutputWin = win.Object
        Else
            OutputWin = GetOutputWindowPane("List Project")
            OutputWin.Clear()
        End If
        ' Level 0 means top-level items are printed with no indentation.
        ListProjAux(Proj.ProjectItems, 0, OutputWin)
    End Sub

    ''' <summary>
    ''' Walks the item tree depth first, printing each item before its children, with one more level
    ''' of indentation per nesting step.
    ''' </summary>
    Public Sub ListProjAux(ByVal projectItems As EnvDTE.ProjectItems, ByVal level As Integer, ByVal outputWinPane As Object)
        Dim projectItem As EnvDTE.ProjectItem

        For Each projectItem In projectItems

            ' Skips any item whose owning collection is a different object from the one being
            ' walked.
            If projectItem.Collection Is projectItems Then
                OutputItem(projectItem, level, outputWinPane)

                Dim projectSubItems As EnvDTE.ProjectItems = projectItem.ProjectItems
                ' A Nothing ProjectItems is treated as a leaf and ends the recursion; an empty
                ' collection still recurses but loops zero times.
                Dim isProject As Boolean = (projectSubItems Is Nothing)

                If Not isProject Then
                    ListProjAux(projectSubItems, level + 1, outputWinPane)
                End If
            End If
        Next
    End Sub

    Public Sub OutputItem(ByVal projectItem As EnvDTE.ProjectItem, ByVal level As Integer, ByVal outputWinPane As Object)
        Dim iSearch As Integer

        ' Four spaces per level: level 2 gives eight spaces, and level 0 gives none because 0 To
        ' -1 runs zero times.
        For iSearch = 0 To level - 1
            outputWinPane.OutputString("    ")
        Next

        ' Index 1 is the item's first file name.
        outputWinPane.OutputString(projectItem.FileNames(1))

        outputWinPane.OutputString(vbCrLf)
    End Sub

    Public Sub AddClassicComRef()
        Try
            Dim theWin As New WinWrapper

            Dim filedlg As System.Windows.Forms.FileDialog = New System.Windows.Forms.OpenFileDialog()
            Dim sysdir, Exename, exepath, relativePath As String
            sysdir = Environment.SystemDirectory
            ' Keeps the text up to and including the first backslash, so "C:\Windows\system32"
            ' becomes "C:\".
            sysdir = Microsoft.VisualBasic.Left(sysdir, InStr(sysdir, "\", CompareMethod.Text))
            filedlg.InitialDirectory = sysdir
            filedlg.Filter = "Type Libraries (*.tlb)|*.tlb|DLLs (*.dll)|*.dll|All files (*.*)|*.*"
            filedlg.FilterIndex = 1
            filedlg.Title = "Open COM type library"
            If filedlg.ShowDialog(theWin) = System.Windows.Forms.DialogResult.OK Then
                ' Removes the current directory and one separator from the front of the chosen
                ' path, which expects the file to be under that directory: with current directory
                ' "C:\libs", "C:\libs\foo.tlb" becomes "foo.tlb".
                relativePath = Microsoft.VisualBasic.Right(filedlg.FileName, Len(filedlg.FileName) - Len(Environment.CurrentDirectory) - 1)
                ' Takes the text before the first dot and adds ".dll", so "foo.tlb" becomes
                ' "foo.dll".
                Exename = Microsoft.VisualBasic.Left(relativePath, InStr(relativePath, ".", CompareMethod.Text) - 1)
                Exename += ".dll"
                ' The interop assembly is written to the PublicAssemblies folder next to
                ' devenv.exe.
                exepath = Microsoft.VisualBasic.Left(DTE.FullName, InStr(DTE.FullName, "devenv.exe", CompareMethod.Text) - 1)
                exepath += "PublicAssemblies\"
                Dim dotnetsdkkey As RegistryKey
                dotnetsdkkey = Registry.LocalMachine.OpenSubKey("software\microsoft\.NetFramework")
                Dim dotnetsdkloc As String = "bin"
                If Not dotnetsdkkey Is Nothing Then
                    ' A missing value falls back to "", so the result is just "bin".
                    dotnetsdkloc = dotnetsdkkey.GetValue("SDKInstallRootv2.0", "") & "bin"
                    dotnetsdkkey.Close()
                End If
                ' A missing key or an empty registry value leaves only "bin": no SDK path was found.
                If dotnetsdkloc = "bin" Then
                    MsgBox("Unable to get tlbimp.exe location from registry")
                    Return
                End If
                ' Changing to the SDK bin folder lets cmd find tlbimp.exe by its bare name.
                ChDir(dotnetsdkloc)
                ' Wait set to True blocks until tlbimp exits, so the file check below sees the
                ' finished output; the paths are quoted in case they contain spaces.
                Shell("cmd /c tlbimp.exe """ & filedlg.FileName & """ /out:""" & exepath & Exename & """", AppWinStyle.NormalFocus, True)
                Dim project As String
                project = InputBox("Please enter the project to add the reference to (entering nothing or canceling will default to the first project in the solution)", "AddComReference")
                Dim theProject As VSLangProj.VSProject
                Dim currProj As EnvDTE.Project

                If Len(project) = 0 Then
                    ' Projects.Item is 1-based, so index 1 is the first project of the Macros IDE
                    ' solution.
                    theProject = DTE.MacrosIDE.Solution.Projects.Item(1).Object
                Else
                    ' Names must match exactly; if several projects share the name, the last one
                    ' wins, and if none matches, theProject stays Nothing and the check below
                    ' reports it.
                    For Each currProj In DTE.MacrosIDE.Solution.Projects
                        If currProj.Name = project Then
                            theProject = currProj.Object
                        End If
                    Next
                End If
                If theProject Is Nothing Then
                    MsgBox("Was unable to grab Macros solution project")
                    Return
                End If
                filedlg.FileName = exepath & Exename
                ' The tlbimp exit code is not read; the only test of success is whether the output
                ' file exists.
                If Not File.Exists(filedlg.FileName) Then
                    MsgBox("Was unable to create COM+ wrapper")
                    Return
                End If
                If theProject.References.Add(exepath & Exename) Is Nothing Then
                    MsgBox("Was unable to add the reference")
                    Return
                End If
            End If
        Catch oExc As Exception
            ' Any exception in the whole flow, from the dialog, registry, Shell or reference call,
            ' ends in this message box.
            MsgBox(oExc.Message)
            Return
        End Try
    End Sub

    Public Sub FindCase()
        DTE.ExecuteCommand("Edit.Find", "")
        ' MatchCase is set after the Find dialog opens, so the dialog comes up with case-sensitive
        ' matching.
        DTE.Find.MatchCase = True
    End Sub

    Public Sub FindLastTarget()
        ' Saved before Edit.Find runs and written back afterwards, so the previous target replaces
        ' whatever opening the dialog puts in FindWhat.
        Dim findWhat As String = DTE.Find.FindWhat
        DTE.ExecuteCommand("Edit.Find", "")
        DTE.Find.FindWhat = findWhat
    End Sub

    Public Sub FindLine()
        Dim textSelection As TextSelection = DTE.ActiveDocument.Selection
        ' Extends the selection one character left, and the selected text then becomes the search
        ' text.
        textSelection.CharLeft(True, 1)

        DTE.ExecuteCommand("Edit.Find", "")
        DTE.Find.FindWhat = textSelection.Text
    End Sub

    Public Sub ListModifiedDocuments()
        Dim commandWindow As Window = DTE.Windows.Item(Constants.vsWindowKindCommandWindow)

        Dim panel
        If DTE.ActiveWindow Is commandWindow Then
            panel = commandWindow.Object
        Else
            panel = GetOutputWindowPane("Modified Documents")
            panel.clear()
        End If

        Dim doc As Document
        For Each doc In DTE.Documents
            If (Not doc.Saved) Then
                panel.OutputString(doc.Name & "   " & doc.FullName & vbCrLf)
            End If
        Next
    End Sub

    Public Sub InsertDocComments()
        ' Demonstrates the use of edit points to insert doc comments
        ' for the class methods and the method parameters.
        Dim objProjectItem As EnvDTE.ProjectItem = DTE.ActiveDocument.ProjectItem
        Dim fileCM As FileCodeModel = objProjectItem.FileCodeModel
        ' Only the first top-level element is used, and only one namespace level is unwrapped,
        ' down to its first member.
        Dim el As CodeElement = fileCM.CodeElements.Item(1)
        If TypeOf el Is CodeNamespace Then
            el = CObj(el).members.item(1)
        End If
        Dim ct As CodeType
        If TypeOf el Is CodeType Then
            ct = CType(el, CodeType)
        Else
            Throw New Exception("Didn't find a type definition as first thing in file or find a namespace as the first thing with a type inside the namespace.")
        End If
        ' One edit point is created here and then moved to each method in turn.
        Dim editPoint As EditPoint = ct.GetStartPoint(vsCMPart.vsCMPartHeader).CreateEditPoint
        Dim commentStart As String = Utilities.LineOrientedCommentStart()
        ' Lengthens the line-comment prefix into a doc-comment prefix: "//" becomes "/// " and "'"
        ' becomes "''' ".
        If commentStart.Length = 2 Then
            commentStart = commentStart & commentStart.Chars(1) & " "
        ElseIf commentStart.Length = 1 Then
            commentStart = commentStart & commentStart.Chars(0) & commentStart.Chars(0) & " "
        End If

        Try
            ' Opening and closing the undo context in Finally makes all insertions one undo step
            ' and closes the context even if an insertion fails.
            DTE.UndoContext.Open("Insert Doc Comments")
            For Each el In ct.Members
                ' Only function members get comments; properties, fields and other members are
                ' skipped.
                If el.Kind = vsCMElement.vsCMElementFunction Then
                    Dim fn As CodeFunction = CType(el, CodeFunction)
                    editPoint.MoveToPoint(fn.GetStartPoint(vsCMPart.vsCMPartHeader))
                    editPoint.StartOfLine()
                    Dim p As CodeElements
                    p = fn.Parameters
                    ' A line break at the start of the header line pushes the method down, and
                    ' LineUp then puts the edit point on the new blank line above it.
                    editPoint.Insert(vbCrLf)
                    editPoint.LineUp()
                    editPoint.Insert(vbTab & commentStart & "<summary>")
                    editPoint.Insert(vbCrLf)
                    editPoint.Insert(vbTab & commentStart & "Summary of " & el.Name & ".")
                    editPoint.Insert(vbCrLf)
                    editPoint.Insert(vbTab & commentStart & "</summary>")
                    editPoint.Insert(vbCrLf)
                    editPoint.Insert(vbTab & commentStart)
                    Dim ce As CodeElement
                    Dim p2 As CodeParameter
                    ' Each parameter adds a param tag and then starts a new prefixed line.
                    For Each ce In p
                        p2 = CType(ce, CodeParameter)
                        editPoint.Insert("<param name=" & p2.Name & "></param>")
                        editPoint.Insert(vbCrLf)
                        editPoint.Insert(vbTab & commentStart)
                    Next
                End If
            Next
        Finally
            DTE.UndoContext.Close()
        End Try
    End Sub

    Public Sub ListMacroSamples()
        Dim win As UIHierarchy = DTE.Windows.Item(Constants.vsWindowKindMacroExplorer).Object

        ' Reads the Macro Explorer tree at the path Macros\Samples.
        Dim hier As UIHierarchyItem = win.GetItem("Macros\Samples")

        Dim outputWinPane As OutputWindowPane = GetOutputWindowPane("List Macros")
        outputWinPane.Clear()

        Dim item As UIHierarchyItem
        Dim subitem As UIHierarchyItem
        ' Lists two levels only, with children indented three spaces; deeper items are not shown.
        For Each item In hier.UIHierarchyItems
            outputWinPane.OutputString(item.Name & vbCrLf)

            For Each subitem In item.UIHierarchyItems
                outputWinPane.OutputString("   " & subitem.Name & vbCrLf)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Defaults to the active document; the extension test is case-sensitive, so "a.cs" gives "//",
    ''' "a.vb" gives "'", and "a.CS" throws.
    ''' </summary>
    Public Function LineOrientedCommentStart(Optional ByVal document As EnvDTE.Document = Nothing) As String
        If (document Is Nothing) Then
            document = DTE.ActiveDocument
        End If
        Dim name As String = document.Name
        If name.EndsWith(".cs") Or name.EndsWith(".cpp") Or name.EndsWith(".h") Or name.EndsWith(".idl") Or name.EndsWith(".jsl") Then
            Return "//"
        ElseIf name.EndsWith(".vb") Then
            Return "'"
        Else
            Throw New Exception("Unrecognized file type. You can add this file type by modifying the function Utilities.LineOrientedCommentStart to include the extension of this file.")
        End If
    End Function

    Public Function GetOutputWindowPane(ByVal Name As String, Optional ByVal show As Boolean = True) As EnvDTE.OutputWindowPane
        ' Find the output window.
        Dim win As Window = DTE.Windows.Item(Constants.vsWindowKindOutput)
        ' When show is False, the window's visibility is left as it is.
        If show Then win.Visible = True
        Dim ow As OutputWindow = win.Object

        ' Find the appropriate pane within the Output window, if it's not there, create it.
        Dim owpane As OutputWindowPane
        Try
            ' An Item failure is taken to mean the pane is absent, so it is created; later calls
            ' with the same name reuse it.
            owpane = ow.OutputWindowPanes.Item(Name)
        Catch e As Exception

            owpane = ow.OutputWindowPanes.Add(Name)
        End Try

        ' Brings the pane to the front of the Output window before it is returned.
        owpane.Activate()
        Return owpane
    End Function

    Public Function PrepareDefaultFind(ByVal prompt As String) As String
        ' Resets Find to a forward, case-insensitive, literal search of the current document
        ' before asking for the text.
        With DTE.Find
            .MatchWholeWord = False
            .Action = vsFindAction.vsFindActionFind
            .Target = vsFindTarget.vsFindTargetCurrentDocument
            .MatchCase = False
            .Backwards = False
            .MatchInHiddenText = True
            .PatternSyntax = vsFindPatternSyntax.vsFindPatternSyntaxLiteral
        End With

        Dim output As String = InputBox(prompt)
        ' Empty input or Cancel leaves the previous FindWhat in place, but the empty string is
        ' still returned so the caller can tell.
        If output <> "" Then
            DTE.Find.FindWhat = output
        End If
        Return output
    End Function

End Module
End Namespace
