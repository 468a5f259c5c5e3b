' The IDE stand-in's named commands, run through DTE.ExecuteCommand.
Public Module Commands
    Private ReadOnly Property Selection() As TextSelection
        Get
            If Ide.ActiveDocument Is Nothing Then Throw New InvalidOperationException("No document is open.")
            Return Ide.ActiveDocument.TextDocument.TextSelection
        End Get
    End Property

    Public Sub Execute(ByVal name As String, ByVal args As String)
        If name.StartsWith("Macros.", StringComparison.OrdinalIgnoreCase) Then
            Macros.Run(name, args)
            Return
        End If
        ' Only the commands listed below run here, and any other name throws ArgumentException,
        ' while Visual Studio runs every registered command.
        Dim extend As Boolean = name.EndsWith("Extend", StringComparison.OrdinalIgnoreCase)
        Select Case If(extend, name.Substring(0, name.Length - 6), name).ToLowerInvariant()
            Case "edit.goto" : Selection.GotoLine(CInt(args))
            Case "edit.linedown" : Selection.LineDown(extend)
            Case "edit.lineup" : Selection.LineUp(extend)
            Case "edit.charright" : Selection.CharRight(extend)
            Case "edit.charleft" : Selection.CharLeft(extend)
            Case "edit.wordright" : Selection.WordRight(extend)
            Case "edit.wordleft" : Selection.WordLeft(extend)
            Case "edit.lineend" : Selection.EndOfLine(extend)
            Case "edit.linestart" : Selection.StartOfLine(EnvDTE.vsStartOfLineOptions.vsStartOfLineOptionsFirstText, extend)
            Case "edit.selectall" : Selection.SelectAll()
            Case "edit.copy" : Selection.Copy()
            Case "edit.makeuppercase" : Selection.ChangeCase(EnvDTE.vsCaseOptions.vsCaseOptionsUppercase)
            Case "edit.makelowercase" : Selection.ChangeCase(EnvDTE.vsCaseOptions.vsCaseOptionsLowercase)
            Case "edit.formatselection" : Selection.SmartFormat()
            Case "edit.find" : Ide.Find.ShowFind(args)
            Case "build.batchbuild" : Ide.Dte.SolutionObject.BatchBuild()
            Case "build.solutionconfigurations" : Ide.Dte.SolutionObject.ChooseConfiguration(args)
            Case "view.output" : Ide.Dte.Windows.Item(EnvDTE.Constants.vsWindowKindOutput).Activate()
            Case "view.commandwindow" : Ide.Dte.Windows.Item(EnvDTE.Constants.vsWindowKindCommandWindow).Activate()
            Case Else : Throw New ArgumentException("Command """ & name & """ is not valid.")
        End Select
    End Sub
End Module
