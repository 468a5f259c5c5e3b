Imports System.Windows.Forms

' The IDE stand-in's state: its main form, the DTE and what it holds, and what it prints at exit.
Public Module Ide
    Public Const RegistryRoot As String = "Software\Microsoft\VisualStudio\9.0"
    Public MainForm As Form
    Public MainWindow As Window
    Public Dte As DTE
    Public MacrosIde As DTE
    Public DocumentList As List(Of Document)
    Public WindowList As List(Of Window)
    Public ActiveDocument As Document
    ''' <summary>The open documents in the order they were last active, the active one last.</summary>
    Public ActivationOrder As List(Of Document)
    Public OutputWindow As OutputWindow
    Public CommandWindow As CommandWindow
    Public StatusBar As StatusBar
    Public Globals As Globals
    Public UndoContext As UndoContext
    Public Find As Find2
    Public WindowConfigurations As WindowConfigurations
    Public Outlined As List(Of String)
    Public Tasks As List(Of String)
    Public Printed As System.Text.StringBuilder
    Public Settings As List(Of String)
    ''' <summary>The references added to projects in the run, each "project: path".</summary>
    Public ReferencesAdded As List(Of String)
    ''' <summary>Answers for the dialogs a macro opens, in order; with none queued, devenv reads
    ''' each answer from standard input.</summary>
    Public Answers As New Queue(Of String)
    Private activeWin As Window
    Private dialogTimer As Timer

    ''' <summary>Makes the IDE afresh (the macro projects an earlier one started are shut down): main
    ''' form, DTE, tool windows and options.</summary>
    Public Sub Start()
        If MainForm IsNot Nothing Then
            Shutdown()
            MainForm.Dispose()
        End If
        MainForm = New Form() With {.Text = "Microsoft Visual Studio"}
        MainForm.CreateControl()
        MainWindow = New Window("Microsoft Visual Studio", "{00000000-0000-0000-0000-000000000000}", Nothing)
        DocumentList = New List(Of Document)
        ActivationOrder = New List(Of Document)
        OutputWindow = New OutputWindow()
        CommandWindow = New CommandWindow()
        StatusBar = New StatusBar()
        Globals = New Globals()
        UndoContext = New UndoContext()
        Outlined = New List(Of String)
        Tasks = New List(Of String)
        Printed = New System.Text.StringBuilder()
        Settings = New List(Of String)
        ReferencesAdded = New List(Of String)
        WindowList = New List(Of Window) From {
            New Window("Output", EnvDTE.Constants.vsWindowKindOutput, Function() OutputWindow),
            New Window("Command Window", EnvDTE.Constants.vsWindowKindCommandWindow, Function() CommandWindow),
            New Window("Solution Explorer", EnvDTE.Constants.vsWindowKindSolutionExplorer, Function() UIHierarchy.ForSolution()),
            New Window("Macro Explorer", EnvDTE.Constants.vsWindowKindMacroExplorer, Function() UIHierarchy.ForMacros()),
            New Window("Task List", EnvDTE.Constants.vsWindowKindTaskList, Nothing),
            New Window("Properties", EnvDTE.Constants.vsWindowKindProperties, Nothing)}
        activeWin = Nothing
        ActiveDocument = Nothing
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey(RegistryRoot).Close()
        Dte = New DTE(New Solution())
        MacrosIde = New DTE(Solution.MacroProjects())
        Find = New Find2()
        WindowConfigurations = New WindowConfigurations()
        dialogTimer = New Timer() With {.Interval = 100}
        AddHandler dialogTimer.Tick, AddressOf AnswerDialogs
        dialogTimer.Start()
    End Sub

    Public Property ActiveWindow() As Window
        Get
            Return activeWin
        End Get
        Set(ByVal value As Window)
            activeWin = value
            If value IsNot Nothing AndAlso value.DocumentWindow IsNot Nothing Then
                ActiveDocument = value.DocumentWindow
                ActivationOrder.Remove(ActiveDocument)
                ActivationOrder.Add(ActiveDocument)
            End If
        End Set
    End Property

    ''' <summary>A collection's item by 1-based index or, given a string, the first that matches it.</summary>
    Public Function ItemOf(Of T As Class)(ByVal list As IList(Of T), ByVal index As Object, ByVal matches As Func(Of T, String, Boolean)) As T
        If Not TypeOf index Is String Then Return list(CInt(index) - 1)
        Dim found As T = list.FirstOrDefault(Function(x) matches(x, CStr(index)))
        If found Is Nothing Then Throw New ArgumentException("The parameter is incorrect.")
        Return found
    End Function

    ''' <summary>Opens a file as a text document, the active one, caret at line 1, column 1.</summary>
    Public Function OpenFile(ByVal path As String) As Document
        Dim full As String = System.IO.Path.GetFullPath(path)
        Dim doc As Document = DocumentList.FirstOrDefault(Function(d) d.FullName = full)
        If doc Is Nothing Then
            doc = New Document(full, If(System.IO.File.Exists(full), System.IO.File.ReadAllText(full), ""))
            AddDocument(doc)
        End If
        doc.Activate()
        Return doc
    End Function

    Public Sub AddDocument(ByVal doc As Document)
        DocumentList.Add(doc)
        WindowList.Add(doc.Window)
        doc.Activate()
    End Sub

    ''' <summary>Loads a project file into the solution, the project selected in Solution Explorer.</summary>
    Public Sub LoadProject(ByVal path As String)
        Dte.SolutionObject.AddProject(System.IO.Path.GetFullPath(path))
    End Sub

    ''' <summary>Records an option or window setting changed in the run.</summary>
    Public Sub Setting(ByVal name As String, ByVal value As Object)
        Settings.Add(name & " = " & Convert.ToString(value, Globalization.CultureInfo.InvariantCulture))
    End Sub

    ''' <summary>Sets an option or window setting, recording it when it changes.</summary>
    Public Sub Change(Of T)(ByRef field As T, ByVal value As T, ByVal name As String)
        If Not Object.Equals(field, value) Then Setting(name, value)
        field = value
    End Sub

    Public Sub Shutdown()
        dialogTimer.Stop()
        Macros.ShutdownAll()
    End Sub

    ''' <summary>The IDE's message for a failed command: a macro's exception is its macro error.</summary>
    Public Function Describe(ByVal ex As Exception) As String
        If Not TypeOf ex Is Reflection.TargetInvocationException Then Return ex.Message
        While TypeOf ex Is Reflection.TargetInvocationException AndAlso ex.InnerException IsNot Nothing
            ex = ex.InnerException
        End While
        Return "Macro error: " & ex.Message
    End Function

    ''' <summary>What the IDE would be showing, each part under a header line.</summary>
    Public Function Report() As String
        Dim out As New System.Text.StringBuilder()
        For Each doc As Document In DocumentList.Where(Function(d) d.TextDocument.Buffer.Edited)
            Section(out, "Document " & doc.FullName, doc.TextDocument.Buffer.Text)
        Next
        For Each pane As OutputWindowPane In OutputWindow.Panes.List
            ' The Output window shows a lone CR as a line break.
            Section(out, "Output pane " & pane.Name, System.Text.RegularExpressions.Regex.Replace(pane.Text.ToString(), "\r(?!\n)", vbLf))
        Next
        If CommandWindow.Text.Length > 0 Then Section(out, "Command Window", CommandWindow.Text.ToString())
        If Tasks.Count > 0 Then Section(out, "Task List", String.Join(Environment.NewLine, Tasks))
        If Printed.Length > 0 Then Section(out, "Printed", Printed.ToString())
        If Outlined.Count > 0 Then Section(out, "Outlined", String.Join(Environment.NewLine, Outlined))
        For Each doc As Document In DocumentList.Where(Function(d) d.TextDocument.TopLine > 0)
            Section(out, "Top line " & doc.Name, doc.TextDocument.TopLine.ToString())
        Next
        If StatusBar.Text <> "" Then Section(out, "Status bar", StatusBar.Text)
        If Settings.Count > 0 Then Section(out, "Settings changed", String.Join(Environment.NewLine, Settings))
        If ReferencesAdded.Count > 0 Then Section(out, "References added", String.Join(Environment.NewLine, ReferencesAdded))
        Return out.ToString()
    End Function

    Private Sub Section(ByVal out As System.Text.StringBuilder, ByVal header As String, ByVal text As String)
        out.AppendLine("=== " & header & " ===")
        out.Append(text)
        If Not text.EndsWith(vbLf) AndAlso Not text.EndsWith(vbCr) Then out.AppendLine()
    End Sub

    ''' <summary>Shows each dialog a macro opens on standard output and answers it: an answer that
    ''' names a button presses it; any other text goes into the dialog's first text field (a file
    ''' dialog's relative name made full from the current folder) and presses its accept button; no
    ''' answer at all cancels the dialog. A dialog that stays open after the press takes the next answer.</summary>
    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each dialog As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If dialog Is MainForm OrElse Not dialog.Visible OrElse dialog.Tag Is "answered" Then Continue For
            dialog.Tag = "answered"
            Dim controls As List(Of Control) = AllControls(dialog)
            ' Mono's message box draws its text itself, kept in a private field, rather than in a Label.
            Dim message As Reflection.FieldInfo = dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Console.WriteLine("[dialog] " & dialog.Text & ": " & String.Join(" | ", controls.Where(Function(c) TypeOf c Is Label AndAlso c.Text <> "").Select(Function(c) c.Text)) & If(message Is Nothing, "", message.GetValue(dialog)))
            Dim answer As String = If(Answers.Count > 0, Answers.Dequeue(), Console.In.ReadLine())
            Console.WriteLine("[answer] " & answer)
            Dim buttons As List(Of Button) = controls.OfType(Of Button)().ToList()
            Dim named As Button = buttons.FirstOrDefault(Function(b) String.Equals(b.Text.Replace("&", ""), answer, StringComparison.OrdinalIgnoreCase))
            If answer Is Nothing Then
                dialog.DialogResult = DialogResult.Cancel
            ElseIf named IsNot Nothing Then
                Press(dialog, named)
            Else
                ' An editable field first: a file dialog's file type list comes before its file name box.
                Dim fields As List(Of Control) = controls.Where(Function(c) TypeOf c Is TextBox OrElse TypeOf c Is ComboBox).ToList()
                Dim field As Control = If(fields.FirstOrDefault(Function(c) Not TypeOf c Is ComboBox OrElse CType(c, ComboBox).DropDownStyle <> ComboBoxStyle.DropDownList), fields.FirstOrDefault())
                ' Mono's file dialog would look for a relative name in the folder it last showed.
                If controls.Any(Function(c) c.GetType().Name = "MWFFileView") Then answer = System.IO.Path.GetFullPath(answer)
                If field IsNot Nothing Then field.Text = answer
                Dim accept As IButtonControl = If(dialog.AcceptButton, buttons.FirstOrDefault(Function(b) {"OK", "Open", "Save"}.Contains(b.Text.Replace("&", ""))))
                If accept IsNot Nothing Then Press(dialog, accept) Else dialog.DialogResult = DialogResult.OK
            End If
        Next
    End Sub

    ''' <summary>Presses the button after this tick returns, so a dialog the press opens is answered
    ''' too; a dialog still open once the press is done is answered again.</summary>
    Private Sub Press(ByVal dialog As Form, ByVal button As IButtonControl)
        dialog.BeginInvoke(New MethodInvoker(Sub()
                                                 button.PerformClick()
                                                 If dialog.DialogResult = DialogResult.None Then dialog.Tag = Nothing
                                             End Sub))
    End Sub

    Private Function AllControls(ByVal parent As Control) As List(Of Control)
        Dim list As New List(Of Control)
        For Each c As Control In parent.Controls
            list.Add(c)
            list.AddRange(AllControls(c))
        Next
        Return list
    End Function
End Module
