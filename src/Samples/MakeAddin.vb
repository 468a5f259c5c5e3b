' Turns a macro project from the Macros IDE into Visual Studio add-in code inside the first active
' solution project. MakeAddinFromMacroProj finds the Exec, QueryStatus and OnConnection members of
' Connect in Connect.vb, asks for confirmation and a macro project name, and copies each macro
' item's text into a new module. For each function that IsMacroCallableFunction accepts, it
' appends command branches to three string buffers, and afterwards each buffer replaces the
' existing method wholesale. Each buffer opens an If block before the item loop and closes it
' after, so the appends must stay between those two points. CopyReferences then copies the macro
' project's file references into the add-in.
Option Strict Off
Option Explicit On

Imports EnvDTE
Imports EnvDTE80
Imports VSLangProj

Namespace Samples
Public Module MakeAddin

    Sub MakeAddinFromMacroProj()

        Dim objConnectModule As CodeElement
        Dim objProjectItem As ProjectItem
        Dim strExecCode As String
        Dim objExecEP As EditPoint
        Dim strMacroProjName As String
        Dim objProjectToBeMimiced As EnvDTE.Project
        Dim objExecFunction As CodeElement
        Dim addinProject As EnvDTE.Project
        Dim objOnConnectionFunction As CodeElement
        Dim strOnConnectionCode As String
        Dim objQueryStatusFunction As CodeElement
        Dim strQueryStatusCode As String
        Dim strConvertCompleteMsg As String

        ' Every lookup in this block throws when a name is absent, and the bare Catch turns any
        ' such failure into one message and exits before anything has been changed.
        Try
            'Get the first selected project to make into an addin. This project contains the 
            'new addin. It is assumed that the user first create the Add-in project using 
            'the Add-in wizard
            addinProject = DTE.ActiveSolutionProjects(0)

            'Checking if the other pieces of the project are available. 
            'This checking can be ommitted if you make some assumptions about the 
            'structure of the project
            Dim objCodeElements As CodeElements

            ' Names are matched literally: an item called Connect.vb, a code element Connect
            ' inside it, and then three members of that type.
            objProjectItem = addinProject.ProjectItems.Item("Connect.vb")
            objConnectModule = objProjectItem.FileCodeModel.CodeElements.Item("Connect")
            objCodeElements = CType(objConnectModule, CodeType).Members
            objExecFunction = objCodeElements.Item("Exec")
            objQueryStatusFunction = objCodeElements.Item("QueryStatus")
            objOnConnectionFunction = objCodeElements.Item("OnConnection")

        Catch
            MsgBox("Could not find the proper items in the project." & vbLf & "To use this macro run the Add-in wizard, select VB as the programming language and select to create a Tools Menu item.", _
                        MsgBoxStyle.Exclamation, "CreateAddinFromMacros")
            Exit Sub
        End Try

        Dim intResult As Integer
        ' The style flags are summed into one value; only a No answer stops here, and any other
        ' answer proceeds.
        intResult = MsgBox("Warning: Running this macro will replace the Exec, QueryStatus, " & _
                           "and OnConnection of your Add-in." & vbLf & vbLf & "Do you wish to " & _
                           "continue?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + _
                           MsgBoxStyle.Question, "Create Addin From Macros")
        If intResult = MsgBoxResult.No Then
            Exit Sub
        End If

        'Get name of the Macro Project to create an Add-in out of
        strMacroProjName = InputBox("Enter the name of the Macro Project to create an " & _
                                    "Add-in out of")

        ' An empty name, which is also what InputBox returns on Cancel, selects the first project
        ' of the Macros IDE solution (collection index 1).
        If Len(strMacroProjName) = 0 Then
            objProjectToBeMimiced = DTE.MacrosIDE.Solution.Projects().Item(1)
        Else
            'Get a reference to the Macro project
            Dim objMacroProject As EnvDTE.Project
            ' The loop does not stop at a match, so if two projects share the name the last one
            ' wins; the comparison is case-sensitive.
            For Each objMacroProject In DTE.MacrosIDE.Solution.Projects
                If objMacroProject.Name = strMacroProjName Then
                    objProjectToBeMimiced = objMacroProject
                End If
            Next
        End If

        ' This is reached as Nothing only when a name was typed and no project matched it.
        If objProjectToBeMimiced Is Nothing Then
            MsgBox("Could not find the specified macro project", _
                            MsgBoxStyle.Exclamation, _
                            "Make Add-in From Macro Project")
            Exit Sub
        End If

        'Code for the Exec method
        strExecCode = "Public Sub Exec(ByVal commandName As String, " & _
                                "ByVal executeOption As vsCommandExecOption, " & _
                                  "ByRef varIn As Object, ByRef varOut As Object, " & _
                                  "ByRef handled As Boolean) " & _
                                  "Implements IDTCommandTarget.Exec" & vbLf

        ' The generated Exec starts with handled = False and an open If on the DoDefault option;
        ' every command branch is nested inside it until the closing text is appended after the
        ' loop.
        strExecCode = strExecCode + "   handled = False" & vbLf
        strExecCode = strExecCode + "   If (executeOption = vsCommandExecOption." & _
                                    "vsCommandExecOptionDoDefault) Then" & vbLf

        'Code for the QueryStatus method
        strQueryStatusCode = "Public Sub QueryStatus(ByVal commandName As String, " & _
                                "ByVal neededText As vsCommandStatusTextWanted, " & _
                                "ByRef status As vsCommandStatus, " & _
                                "ByRef commandText As Object) Implements " & _
                                "IDTCommandTarget.QueryStatus" & vbLf
        ' The generated QueryStatus defaults to Unsupported and opens an If on neededText being
        ' None; each command branch later overrides status for its own name.
        strQueryStatusCode = strQueryStatusCode + "status = vsCommandStatus." & _
                                "vsCommandStatusUnsupported" & vbLf
        strQueryStatusCode = strQueryStatusCode + "If neededText = EnvDTE.vsCommandStatusTextWanted.vsCommandStatusTextWantedNone Then" & vbLf

        'Code for the OnConnection method
        strOnConnectionCode = "Public Sub OnConnection(ByVal application As Object, ByVal connectMode As ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements IDTExtensibility2.OnConnection" _
                 & vbLf
        ' These two lines fill the add-in fields that the generated Exec later assigns to each
        ' copied module's DTE field.
        strOnConnectionCode = strOnConnectionCode & "_applicationObject = CType(Application, EnvDTE80.DTE2)" & vbLf
        strOnConnectionCode = strOnConnectionCode & "_addInInstance = CType(addInInst, EnvDTE.AddIn)" & vbLf
        ' Commands and the menu are created only inside this UISetup branch, which stays open
        ' until the Else added after the loop.
        strOnConnectionCode = strOnConnectionCode & "If connectMode = ext_ConnectMode.ext_cm_UISetup Then" & vbLf
        strOnConnectionCode = strOnConnectionCode & "Dim objAddIn As AddIn = CType(addInInst, AddIn)" & vbLf
        strOnConnectionCode = strOnConnectionCode & "Dim CommandObj As Command" & vbLf
        strOnConnectionCode = strOnConnectionCode & "Dim objCommandBar As CommandBar" & vbLf & vbLf

        strOnConnectionCode = strOnConnectionCode & "'If your command no longer appears on the appropriate command bar, or if you would like to re-create the command," & vbLf
        strOnConnectionCode = strOnConnectionCode & _
                              "' close all instances of Visual Studio .NET, " & _
                              "open a command prompt (MS-DOS window), and run the command 'devenv /setup'." & _
                              vbLf
        ' The macro project's name becomes the name of a new menu bar under Tools, e.g. project
        ' MyMacros produces AddCommandBar("MyMacros", ...). Every command registered below is
        ' added to this bar.
        strOnConnectionCode = strOnConnectionCode & "objCommandBar = " & _
                                "CType(_applicationObject.Commands.AddCommandBar(""" & _
                                objProjectToBeMimiced.Name & """, " & _
                                "vsCommandBarType.vsCommandBarTypeMenu, " & _
                                "_applicationObject.CommandBars.Item(""Tools"")), " & _
                                "Microsoft.VisualStudio.CommandBars.CommandBar)" & vbLf & vbLf

        'Iterate through each item in the project
        Dim macroProjItems As ProjectItem

        For Each macroProjItems In objProjectToBeMimiced.ProjectItems
            'Get the code behind it...
            ' Each macro item is opened in a code window so its full text can be read.
            Dim objWin As Window = macroProjItems.Open(Constants.vsViewKindCode)

            Dim objDocument As Document = objWin.Document

            Dim objTextDocument As TextDocument = CType(objDocument.Object("TextDocument"), TextDocument)

            ' The whole text of the macro item, from its start point to its end point, is read as
            ' one string.
            Dim strModuleCode As String = objTextDocument.StartPoint.CreateEditPoint().GetText(objTextDocument.EndPoint)

            ' A new module is named after the macro item (Module1 becomes Module1.vb). Its
            ' template text is selected and deleted so that it ends up holding only the copied
            ' code.
            Dim item As ProjectItem = DTE.ItemOperations.AddNewItem("Visual Basic Items\Module", macroProjItems.Name & ".vb")

            Dim module1Document As TextDocument = CType(item.Document.Object("TextDocument"), TextDocument)
            module1Document.Selection.SelectAll()
            Dim objSelection As TextSelection = module1Document.Selection
            objSelection.Delete()
            ' Option Strict Off is written first for every item except the one named
            ' EnvironmentEvents. Because the insert collapses to its end, the macro text lands
            ' after it.
            If macroProjItems.Name <> "EnvironmentEvents" Then
                objSelection.Insert("Option Strict Off" & vbLf, vsInsertFlags.vsInsertFlagsCollapseToEnd)
            End If
            objSelection.Insert(strModuleCode, vsInsertFlags.vsInsertFlagsCollapseToEnd)

            Dim objNewCodeModel As FileCodeModel = item.FileCodeModel
            ' This lookup requires the copied file to declare a type named exactly like the item;
            ' otherwise Item throws, and no handler surrounds this loop.
            Dim objProjCodeElem As CodeElement = objNewCodeModel.CodeElements.Item(macroProjItems.Name)
            Dim objCMElem As CodeElement
            'Store a DTE field in the new module...
            objSelection = module1Document.Selection
            ' The caret goes to the start of that declaration and then to the end of its line, so
            ' the DTE field is inserted as the first line of the type's body.
            objSelection.MoveToPoint(objProjCodeElem.GetStartPoint(EnvDTE.vsCMPart.vsCMPartWhole))
            objSelection.EndOfLine()

            'If the type named like the item is a class...
            If objProjCodeElem.Kind = vsCMElement.vsCMElementClass Then
                objSelection.Insert(vbLf & vbTab & "public shared DTE as EnvDTE80.DTE2", vsInsertFlags.vsInsertFlagsCollapseToEnd)
            Else
                objSelection.Insert(vbLf & vbTab & "public Dim DTE as EnvDTE80.DTE2", vsInsertFlags.vsInsertFlagsCollapseToEnd)
            End If

            'Now go through each item in the new module, looking for functions that can
            'be called as commands
            For Each objCMElem In CType(objProjCodeElem, CodeType).Members
                ' Only functions are considered; the DTE field just inserted is a variable and is
                ' skipped.
                If objCMElem.Kind = vsCMElement.vsCMElementFunction Then
                    Dim codeFunc As CodeFunction = CType(objCMElem, CodeFunction)

                    If IsMacroCallableFunction(codeFunc) = True Then
                        Dim strAddInCallName As String
                        ' The command name is the add-in project name, then Connect, then the
                        ' function name, e.g. MyAddin.Connect.Run. The generated Exec and
                        ' QueryStatus compare commandName against exactly this string.
                        strAddInCallName = addinProject.Name & ".Connect." & codeFunc.Name

                        'Add Exec code
                        strExecCode = strExecCode & "If commandName = """ & strAddInCallName & """ Then" & vbLf
                        strExecCode = strExecCode + "handled = True" & vbLf
                        ' Each Exec branch hands the application object to the module's DTE field
                        ' before calling the function with no arguments. It then exits, so at most
                        ' one branch runs per call.
                        strExecCode = strExecCode & macroProjItems.Name & ".DTE = _applicationObject" & vbLf
                        strExecCode = strExecCode & macroProjItems.Name & "." & codeFunc.Name & "()" & vbLf
                        strExecCode = strExecCode + "Exit Sub" & vbLf & "End If" & vbLf

                        'Add Status code
                        strQueryStatusCode = strQueryStatusCode & "If commandName = """ & strAddInCallName & """Then" & vbLf
                        ' Both flags are summed and cast back to vsCommandStatus, marking the
                        ' command supported and enabled.
                        strQueryStatusCode = strQueryStatusCode & "status = CType(vsCommandStatus.vsCommandStatusEnabled + vsCommandStatus.vsCommandStatusSupported, vsCommandStatus)" & vbLf & "End If" & vbLf

                        'Add OnConnection code
                        strOnConnectionCode = strOnConnectionCode & "CommandObj = _applicationObject.Commands.AddNamedCommand(objAddIn, """ & codeFunc.Name & """, """ & codeFunc.Name & """, ""TODO: Enter your command description"", True, 59, Nothing, 1 + 2)  '1+2 == vsCommandStatusSupported+vsCommandStatusEnabled" & vbLf
                        strOnConnectionCode = strOnConnectionCode & "CommandObj.AddControl(objCommandBar)" & vbLf

                    End If
                End If
            Next
        Next

        'Cleanup code
        strExecCode = strExecCode + "End If" + vbLf + "End Sub" + vbLf

        ' Each method is replaced in the same way: an edit point at the start of the whole member
        ' deletes through its end, and the new text is inserted there. The same EditPoint variable
        ' is reused for all three.
        objExecFunction = CType(objConnectModule, CodeType).Members.Item("Exec")
        objExecEP = objExecFunction.GetStartPoint(EnvDTE.vsCMPart.vsCMPartWhole).CreateEditPoint()
        objExecEP.Delete(objExecFunction.GetEndPoint(EnvDTE.vsCMPart.vsCMPartWhole))
        objExecEP.Insert(strExecCode)

        strQueryStatusCode = strQueryStatusCode & vbLf & "End If" & vbLf & "End Sub"

        objQueryStatusFunction = CType(objConnectModule, CodeType).Members.Item("QueryStatus")
        objExecEP = objQueryStatusFunction.GetStartPoint(EnvDTE.vsCMPart.vsCMPartWhole).CreateEditPoint()
        objExecEP.Delete(objQueryStatusFunction.GetEndPoint(EnvDTE.vsCMPart.vsCMPartWhole))
        objExecEP.Insert(strQueryStatusCode)


        'Add Check for Event Handlers
        strOnConnectionCode = strOnConnectionCode & "Else" & vbLf
        strOnConnectionCode = strOnConnectionCode & "'If you are not using events, you may wish to remove some of these to increase performance." & vbLf
        strOnConnectionCode = strOnConnectionCode & "EnvironmentEvents.DTEEvents = CType(_applicationObject.Events.DTEEvents, EnvDTE.DTEEvents)" & vbLf
        strOnConnectionCode = strOnConnectionCode & "EnvironmentEvents.DocumentEvents = CType(_applicationObject.Events.DocumentEvents(Nothing), EnvDTE.DocumentEvents)" & vbLf
        strOnConnectionCode = strOnConnectionCode & "EnvironmentEvents.WindowEvents = CType(_applicationObject.Events.WindowEvents(Nothing), EnvDTE.WindowEvents)" & vbLf
        strOnConnectionCode = strOnConnectionCode & "EnvironmentEvents.TaskListEvents = CType(_applicationObject.Events.TaskListEvents(""""), EnvDTE.TaskListEvents)" & vbLf
        strOnConnectionCode = strOnConnectionCode & "EnvironmentEvents.FindEvents = CType(_applicationObject.Events.FindEvents, EnvDTE.FindEvents)" & vbLf
        strOnConnectionCode = strOnConnectionCode & "EnvironmentEvents.OutputWindowEvents = CType(_applicationObject.Events.OutputWindowEvents(""""), EnvDTE.OutputWindowEvents)" & vbLf
        strOnConnectionCode = strOnConnectionCode & "EnvironmentEvents.SelectionEvents = CType(_applicationObject.Events.SelectionEvents, EnvDTE.SelectionEvents)" & vbLf
        strOnConnectionCode = strOnConnectionCode & "EnvironmentEvents.SolutionItemsEvents = CType(_applicationObject.Events.SolutionItemsEvents, EnvDTE.ProjectItemsEvents)" & vbLf
        strOnConnectionCode = strOnConnectionCode & "EnvironmentEvents.MiscFilesEvents = CType(_applicationObject.Events.MiscFilesEvents, EnvDTE.ProjectItemsEvents)" & vbLf
        strOnConnectionCode = strOnConnectionCode & "EnvironmentEvents.DebuggerEvents = CType(_applicationObject.Events.DebuggerEvents, EnvDTE.DebuggerEvents)" & vbLf

        'Cleanup code
        strOnConnectionCode = strOnConnectionCode + "End If" & vbLf
        strOnConnectionCode = strOnConnectionCode + "End Sub"


        objOnConnectionFunction = CType(objConnectModule, CodeType).Members.Item("OnConnection")
        objExecEP = objOnConnectionFunction.GetStartPoint(EnvDTE.vsCMPart.vsCMPartWhole).CreateEditPoint()

        objExecEP.Delete(objOnConnectionFunction.GetEndPoint(EnvDTE.vsCMPart.vsCMPartWhole))
        objExecEP.Insert(strOnConnectionCode)

        'This section generates a MsgBox if the reference is attempted to be copied but couldn't be
        Call CopyReferences(addinProject, objProjectToBeMimiced)

        'Adds a reference to System.Windows.Forms into the project
        addinProject.Object.References.Add("System.Windows.Forms.dll")

        Dim selection As TextSelection

        'Get rid of the nasty endregion issue and smart format everything
        Try
            ' Connect.vb is selected and smart-formatted as a whole. Any exception here is
            ' swallowed because the rewrite has already been done.
            selection = CType(objProjectItem.Document.Selection, TextSelection)

            selection.SelectAll()
            selection.SmartFormat()
            selection.Collapse()

        Catch e As Exception
        End Try

        ' The final message lists the manual steps the generated code still needs.
        strConvertCompleteMsg = "Add-in generation complete" & vbLf & vbLf
        strConvertCompleteMsg = strConvertCompleteMsg & "To make sure your Add-in compiles, you need to perform two actions:" & vbLf
        strConvertCompleteMsg = strConvertCompleteMsg & _
                                "1) If you had any modules with an 'Option Explicit', a duplicate will appear in the generated module. You need to remove the duplicate." & vbLf
        strConvertCompleteMsg = strConvertCompleteMsg & "2) Any calls to automation methods/properties not prepended with 'DTE.' will need to have these manually added (for example, change 'ActiveDocument()' to 'DTE.ActiveDocument()')."

        MsgBox(strConvertCompleteMsg, MsgBoxStyle.Information, "Make Add-in From Macro Project")

    End Sub

    ''' <summary>
    ''' Copies each file-based reference of the source project into the destination. It skips
    ''' references with an empty Path and the three named automation assemblies. A failed Add shows
    ''' a message and the loop carries on with the next reference.
    ''' </summary>
    Sub CopyReferences(ByVal objProjectDest As EnvDTE.Project, ByVal objProjectSrc As EnvDTE.Project)

        ' Both projects' References collections are reached late-bound through Object, as
        ' VSLangProj objects.
        Dim objRefDest As References = objProjectDest.Object.References

        For Each objRefSrc As Reference In objProjectSrc.Object.References
            ' A reference with an empty Path is skipped; only references with a file path are
            ' copied.
            If objRefSrc.Path <> "" Then  'don't need to copy over builtin assemble references
                If objRefSrc.Name <> "EnvDTE" And _
                    objRefSrc.Name <> "EnvDTE80" And _
                    objRefSrc.Name <> "Microsoft.VisualStudio.CommandBars" Then
                    Try
                        objRefDest.Add(objRefSrc.Path)
                    Catch
                        MsgBox("Could not add a reference to " & objRefSrc.Path & vbLf _
                            & "Try adding a reference manually.")
                    End Try
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns a Boolean boxed as Object, which the caller compares to True. Only Private access is
    ''' rejected, so Friend or Protected functions pass that check. For example, Sub Go(Optional
    ''' ByVal s As String = "") is accepted, while Optional ByVal n As Integer = 0 is rejected.
    ''' </summary>
    Function IsMacroCallableFunction(ByVal codeFunc As CodeFunction) As Object

        'Check that the function is not private
        If codeFunc.Access = vsCMAccess.vsCMAccessPrivate Then
            Return False
        End If

        'A function without parameters can always be called
        If codeFunc.Parameters.Count = 0 Then
            Return True
        End If

        'Macros can only be called if all parameters are optional
        Dim parm As CodeParameter
        For Each parm In codeFunc.Parameters
            Dim strParmDef As String
            ' The parameter's own source text is read from its start to its end point. The
            ' StartsWith test on it is case-sensitive and needs a trailing space after Optional.
            strParmDef = parm.GetStartPoint(vsCMPart.vsCMPartWhole).CreateEditPoint().GetText(parm.GetEndPoint(vsCMPart.vsCMPartWhole))
            If strParmDef.StartsWith("Optional ") = False Then
                Return False
            End If

            'Only string parameters are accepted
            If parm.Type.TypeKind <> vsCMTypeRef.vsCMTypeRefString Then Return False

        Next parm

        ' Reached only when every parameter is both Optional and of String type.
        Return True
    End Function

End Module
End Namespace
