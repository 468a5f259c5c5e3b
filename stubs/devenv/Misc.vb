' The IDE stand-in's undo context, status bar and global variables.
Public Class UndoContext
    Implements EnvDTE.UndoContext

    Private opened As Boolean

    ''' <summary>
    ''' Name and Strict are ignored in this stub; Visual Studio keeps Name as the undo entry's label
    ''' and Strict for IsStrict.
    ''' </summary>
    Public Sub Open(ByVal [Name] As String, Optional ByVal Strict As Boolean = False) Implements EnvDTE.UndoContext.Open
        If opened Then Throw New InvalidOperationException("An undo context is already open.")
        opened = True
    End Sub

    ''' <summary>
    ''' Only clears the flag here: edits are not gathered into one undo step, as Visual Studio does
    ''' when the context closes.
    ''' </summary>
    Public Sub Close() Implements EnvDTE.UndoContext.Close
        opened = False
    End Sub

    Public ReadOnly Property IsOpen() As Boolean Implements EnvDTE.UndoContext.IsOpen
        Get
            Return opened
        End Get
    End Property

    Public Sub SetAborted() Implements EnvDTE.UndoContext.SetAborted
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.UndoContext.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Parent]() As EnvDTE.DTE Implements EnvDTE.UndoContext.[Parent]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IsStrict() As Boolean Implements EnvDTE.UndoContext.IsStrict
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IsAborted() As Boolean Implements EnvDTE.UndoContext.IsAborted
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class StatusBar
    Implements EnvDTE.StatusBar

    Public Property [Text]() As String = "" Implements EnvDTE.StatusBar.[Text]

    Public Sub Clear() Implements EnvDTE.StatusBar.Clear
        [Text] = ""
    End Sub

    Public Sub Animate(ByVal [On] As Boolean, ByVal AnimationType As Object) Implements EnvDTE.StatusBar.Animate
        Throw New NotImplementedException()
    End Sub

    Public Sub Progress(ByVal InProgress As Boolean, Optional ByVal Label As String = "", Optional ByVal AmountCompleted As Integer = 0, Optional ByVal Total As Integer = 0) Implements EnvDTE.StatusBar.Progress
        Throw New NotImplementedException()
    End Sub

    Public Sub SetXYWidthHeight(ByVal X As Integer, ByVal Y As Integer, ByVal Width As Integer, ByVal Height As Integer) Implements EnvDTE.StatusBar.SetXYWidthHeight
        Throw New NotImplementedException()
    End Sub

    Public Sub SetLineColumnCharacter(ByVal Line As Integer, ByVal Column As Integer, ByVal Character As Integer) Implements EnvDTE.StatusBar.SetLineColumnCharacter
        Throw New NotImplementedException()
    End Sub

    Public Sub Highlight(ByVal Highlight As Boolean) Implements EnvDTE.StatusBar.Highlight
        Throw New NotImplementedException()
    End Sub

    Public Function ShowTextUpdates(ByVal TextUpdates As Boolean) As Boolean Implements EnvDTE.StatusBar.ShowTextUpdates
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.StatusBar.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Parent]() As EnvDTE.DTE Implements EnvDTE.StatusBar.[Parent]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class Globals
    Implements EnvDTE.Globals

    Private ReadOnly values As New Dictionary(Of String, Object)

    Default Public Property VariableValue(ByVal VariableName As String) As Object Implements EnvDTE.Globals.VariableValue
        Get
            Return If(values.ContainsKey(VariableName), values(VariableName), Nothing)
        End Get
        Set(ByVal value As Object)
            values(VariableName) = value
        End Set
    End Property

    Public ReadOnly Property VariableExists(ByVal [Name] As String) As Boolean Implements EnvDTE.Globals.VariableExists
        Get
            Return values.ContainsKey([Name])
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.Globals.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Parent]() As Object Implements EnvDTE.Globals.[Parent]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    ''' <summary>
    ''' Throws in this stub, so no global can be kept past the run; in Visual Studio this flag saves
    ''' the variable for later sessions.
    ''' </summary>
    Public Property VariablePersists(ByVal VariableName As String) As Boolean Implements EnvDTE.Globals.VariablePersists
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property VariableNames() As Object Implements EnvDTE.Globals.VariableNames
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class
