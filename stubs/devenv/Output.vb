' The IDE stand-in's Output window with its panes, and the Command window.
Public Class OutputWindow
    Implements EnvDTE.OutputWindow

    Public ReadOnly Panes As New OutputWindowPanes(Me)

    Public ReadOnly Property OutputWindowPanes() As EnvDTE.OutputWindowPanes Implements EnvDTE.OutputWindow.OutputWindowPanes
        Get
            Return Panes
        End Get
    End Property

    Public ReadOnly Property ActivePane() As EnvDTE.OutputWindowPane Implements EnvDTE.OutputWindow.ActivePane
        Get
            Return Panes.Active
        End Get
    End Property

    Public ReadOnly Property [Parent]() As EnvDTE.Window Implements EnvDTE.OutputWindow.[Parent]
        Get
            Return Ide.Dte.Windows.Item(EnvDTE.Constants.vsWindowKindOutput)
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.OutputWindow.DTE
        Get
            ' Throws here, unlike the pane's DTE property and the real OutputWindow.DTE, which
            ' give the DTE object.
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class OutputWindowPanes
    Implements EnvDTE.OutputWindowPanes

    Public ReadOnly List As New List(Of OutputWindowPane)
    Public Active As OutputWindowPane
    Private ReadOnly window As OutputWindow

    Public Sub New(ByVal window As OutputWindow)
        Me.window = window
    End Sub

    Public Function Add(ByVal [Name] As String) As EnvDTE.OutputWindowPane Implements EnvDTE.OutputWindowPanes.Add
        Dim pane As New OutputWindowPane([Name], Me)
        List.Add(pane)
        Return pane
    End Function

    ''' <summary>A pane by 1-based index or by name.</summary>
    Public Function [Item](ByVal index As Object) As EnvDTE.OutputWindowPane Implements EnvDTE.OutputWindowPanes.[Item]
        Return Ide.ItemOf(List, index, Function(p, name) p.Name = name)
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.OutputWindowPanes.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Return List.ToList().GetEnumerator()
    End Function

    Public ReadOnly Property [Parent]() As EnvDTE.OutputWindow Implements EnvDTE.OutputWindowPanes.[Parent]
        Get
            Return window
        End Get
    End Property

    Public ReadOnly Property [Count]() As Integer Implements EnvDTE.OutputWindowPanes.[Count]
        Get
            Return List.Count
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.OutputWindowPanes.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class OutputWindowPane
    Implements EnvDTE.OutputWindowPane

    Public ReadOnly Text As New System.Text.StringBuilder()
    Private ReadOnly title As String
    Private ReadOnly panes As OutputWindowPanes

    Public Sub New(ByVal name As String, ByVal panes As OutputWindowPanes)
        title = name
        Me.panes = panes
    End Sub

    Public Sub OutputString(ByVal [Text] As String) Implements EnvDTE.OutputWindowPane.OutputString
        Me.Text.Append([Text])
    End Sub

    Public Sub Activate() Implements EnvDTE.OutputWindowPane.Activate
        panes.Active = Me
    End Sub

    Public Sub Clear() Implements EnvDTE.OutputWindowPane.Clear
        Text.Clear()
    End Sub

    ''' <summary>Writes the text to the pane and, where Force is set, the task to the Task List.</summary>
    Public Sub OutputTaskItemString(ByVal [Text] As String, ByVal Priority As EnvDTE.vsTaskPriority, ByVal SubCategory As String, ByVal Icon As EnvDTE.vsTaskIcon, ByVal FileName As String, ByVal Line As Integer, ByVal Description As String, Optional ByVal Force As Boolean = True) Implements EnvDTE.OutputWindowPane.OutputTaskItemString
        OutputString([Text])
        ' Force is ignored: every call adds its line to Ide.Tasks at once, while the real IDE
        ' holds items written with Force set to False until ForceItemsToTaskList is called.
        Ide.Tasks.Add(String.Format("{0} {1}: {2}{3}", Priority.ToString().Replace("vsTaskPriority", ""), SubCategory, Description, If(FileName = "", "", " (" & FileName & ":" & Line & ")")))
    End Sub

    ''' <summary>
    ''' Empty, since each item already reached the task list when it was written.
    ''' </summary>
    Public Sub ForceItemsToTaskList() Implements EnvDTE.OutputWindowPane.ForceItemsToTaskList
    End Sub

    Public ReadOnly Property [Name]() As String Implements EnvDTE.OutputWindowPane.[Name]
        Get
            Return title
        End Get
    End Property

    Public ReadOnly Property Collection() As EnvDTE.OutputWindowPanes Implements EnvDTE.OutputWindowPane.Collection
        Get
            Return panes
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.OutputWindowPane.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    Public ReadOnly Property Guid() As String Implements EnvDTE.OutputWindowPane.Guid
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property TextDocument() As EnvDTE.TextDocument Implements EnvDTE.OutputWindowPane.TextDocument
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class CommandWindow
    Implements EnvDTE.CommandWindow

    Public ReadOnly Text As New System.Text.StringBuilder()

    Public Sub OutputString(ByVal [Text] As String) Implements EnvDTE.CommandWindow.OutputString
        Me.Text.Append([Text])
    End Sub

    Public Sub Clear() Implements EnvDTE.CommandWindow.Clear
        Text.Clear()
    End Sub

    Public Sub SendInput(ByVal Command As String, ByVal Execute As Boolean) Implements EnvDTE.CommandWindow.SendInput
        ' Throws, while the real SendInput places the command in the Command window and runs it
        ' when Execute is True.
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.CommandWindow.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Parent]() As EnvDTE.Window Implements EnvDTE.CommandWindow.[Parent]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property TextDocument() As EnvDTE.TextDocument Implements EnvDTE.CommandWindow.TextDocument
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class
