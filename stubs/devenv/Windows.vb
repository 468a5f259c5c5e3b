' The IDE stand-in's windows: document windows and the tool windows, with their settings.
Public Class Windows
    Implements EnvDTE.Windows

    Private ReadOnly list As List(Of Window)

    Public Sub New(ByVal list As List(Of Window))
        Me.list = list
    End Sub

    ''' <summary>A window by 1-based index, by its kind's GUID or by caption.</summary>
    Public Function [Item](ByVal index As Object) As EnvDTE.Window Implements EnvDTE.Windows.[Item]
        Return Ide.ItemOf(list, index, Function(w, name) String.Equals(w.ObjectKind, name, StringComparison.OrdinalIgnoreCase) OrElse w.Caption = name)
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.Windows.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Return list.ToList().GetEnumerator()
    End Function

    Public ReadOnly Property [Count]() As Integer Implements EnvDTE.Windows.[Count]
        Get
            Return list.Count
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.Windows.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    Public ReadOnly Property [Parent]() As EnvDTE.DTE Implements EnvDTE.Windows.[Parent]
        Get
            Return Ide.Dte
        End Get
    End Property

    Public Function CreateToolWindow(ByVal AddInInst As EnvDTE.AddIn, ByVal ProgID As String, ByVal Caption As String, ByVal GuidPosition As String, ByRef DocObj As Object) As EnvDTE.Window Implements EnvDTE.Windows.CreateToolWindow
        ' Creating a tool window throws in this stub, unlike Visual Studio, where CreateToolWindow
        ' makes a new tool window hosting the given ActiveX control.
        Throw New NotImplementedException()
    End Function

    Public Function CreateLinkedWindowFrame(ByVal Window1 As EnvDTE.Window, ByVal Window2 As EnvDTE.Window, ByVal Link As EnvDTE.vsLinkedWindowType) As EnvDTE.Window Implements EnvDTE.Windows.CreateLinkedWindowFrame
        ' Linking two windows throws in this stub, unlike Visual Studio, which returns the new
        ' linked window frame.
        Throw New NotImplementedException()
    End Function

End Class

Public Class Window
    Implements EnvDTE.Window

    Public ReadOnly DocumentWindow As Document
    Private ReadOnly kindGuid As String
    Private ReadOnly content As Func(Of Object)
    Private title As String
    Private shown As Boolean = True, hides As Boolean, links As Boolean = True, floating As Boolean

    Public Sub New(ByVal document As Document)
        DocumentWindow = document
        kindGuid = EnvDTE.Constants.vsDocumentKindText
        Dim textWindow As New TextWindow(Me)
        content = Function() textWindow
    End Sub

    Public Sub New(ByVal caption As String, ByVal objectKind As String, ByVal content As Func(Of Object))
        title = caption
        kindGuid = objectKind
        Me.content = content
    End Sub

    Public Sub Activate() Implements EnvDTE.Window.Activate
        Ide.ActiveWindow = Me
    End Sub

    Public Sub Close(Optional ByVal SaveChanges As EnvDTE.vsSaveChanges = EnvDTE.vsSaveChanges.vsSaveChangesNo) Implements EnvDTE.Window.Close
        If DocumentWindow IsNot Nothing Then DocumentWindow.Close(SaveChanges) Else Visible = False
    End Sub

    Public ReadOnly Property Collection() As EnvDTE.Windows Implements EnvDTE.Window.Collection
        Get
            Return Ide.Dte.Windows
        End Get
    End Property

    Public Property Visible() As Boolean Implements EnvDTE.Window.Visible
        Get
            Return shown
        End Get
        Set(ByVal value As Boolean)
            Ide.Change(shown, value, "Window " & Caption & " Visible")
        End Set
    End Property

    Public Property AutoHides() As Boolean Implements EnvDTE.Window.AutoHides
        Get
            Return hides
        End Get
        Set(ByVal value As Boolean)
            If DocumentWindow IsNot Nothing Then Throw New InvalidOperationException("A document window cannot auto-hide.")
            Ide.Change(hides, value, "Window " & Caption & " AutoHides")
        End Set
    End Property

    Public Property Linkable() As Boolean Implements EnvDTE.Window.Linkable
        Get
            Return links
        End Get
        Set(ByVal value As Boolean)
            If DocumentWindow IsNot Nothing Then Throw New InvalidOperationException("A document window cannot be linked.")
            Ide.Change(links, value, "Window " & Caption & " Linkable")
        End Set
    End Property

    Public Property IsFloating() As Boolean Implements EnvDTE.Window.IsFloating
        Get
            Return floating
        End Get
        Set(ByVal value As Boolean)
            Ide.Change(floating, value, "Window " & Caption & " IsFloating")
        End Set
    End Property

    Public Property Caption() As String Implements EnvDTE.Window.Caption
        Get
            Return If(DocumentWindow IsNot Nothing, DocumentWindow.Name, title)
        End Get
        Set(ByVal value As String)
            title = value
        End Set
    End Property

    Public ReadOnly Property HWnd() As System.IntPtr Implements EnvDTE.Window.HWnd
        Get
            Return Ide.MainForm.Handle
        End Get
    End Property

    Public ReadOnly Property Kind() As String Implements EnvDTE.Window.Kind
        Get
            Return If(DocumentWindow IsNot Nothing, "Document", "Tool")
        End Get
    End Property

    Public ReadOnly Property ObjectKind() As String Implements EnvDTE.Window.ObjectKind
        Get
            Return kindGuid
        End Get
    End Property

    Public ReadOnly Property [Object]() As Object Implements EnvDTE.Window.[Object]
        Get
            Return If(content Is Nothing, Nothing, content())
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.Window.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    Public ReadOnly Property Document() As EnvDTE.Document Implements EnvDTE.Window.Document
        Get
            Return DocumentWindow
        End Get
    End Property

    Public ReadOnly Property Selection() As Object Implements EnvDTE.Window.Selection
        Get
            Return If(DocumentWindow IsNot Nothing, DocumentWindow.Selection, Nothing)
        End Get
    End Property

    Public Sub SetFocus() Implements EnvDTE.Window.SetFocus
        ' SetFocus throws in this stub, unlike Visual Studio, where it moves the focus to the
        ' window.
        Throw New NotImplementedException()
    End Sub

    Public Sub SetKind(ByVal eKind As EnvDTE.vsWindowType) Implements EnvDTE.Window.SetKind
        Throw New NotImplementedException()
    End Sub

    Public Sub Detach() Implements EnvDTE.Window.Detach
        Throw New NotImplementedException()
    End Sub

    Public Sub Attach(ByVal lWindowHandle As System.IntPtr) Implements EnvDTE.Window.Attach
        Throw New NotImplementedException()
    End Sub

    Public Sub SetSelectionContainer(ByRef Objects As Object()) Implements EnvDTE.Window.SetSelectionContainer
        Throw New NotImplementedException()
    End Sub

    Public Sub SetTabPicture(ByVal Picture As Object) Implements EnvDTE.Window.SetTabPicture
        Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' Left, Top, Width and Height all throw in this stub, unlike Visual Studio, where they get and
    ''' set the window's position and size.
    ''' </summary>
    Public Property Left() As Integer Implements EnvDTE.Window.Left
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Integer)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Top() As Integer Implements EnvDTE.Window.Top
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Integer)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Width() As Integer Implements EnvDTE.Window.Width
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Integer)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Height() As Integer Implements EnvDTE.Window.Height
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Integer)
            Throw New NotImplementedException()
        End Set
    End Property

    ''' <summary>
    ''' WindowState throws in this stub, unlike Visual Studio, where it gets and sets whether the
    ''' window is normal, minimized or maximized.
    ''' </summary>
    Public Property WindowState() As EnvDTE.vsWindowState Implements EnvDTE.Window.WindowState
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As EnvDTE.vsWindowState)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property [Type]() As EnvDTE.vsWindowType Implements EnvDTE.Window.[Type]
        Get
            Return If(DocumentWindow IsNot Nothing, EnvDTE.vsWindowType.vsWindowTypeDocument, EnvDTE.vsWindowType.vsWindowTypeToolWindow)
        End Get
    End Property

    Public ReadOnly Property LinkedWindows() As EnvDTE.LinkedWindows Implements EnvDTE.Window.LinkedWindows
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property LinkedWindowFrame() As EnvDTE.Window Implements EnvDTE.Window.LinkedWindowFrame
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property DocumentData(Optional ByVal bstrWhichData As String = "") As Object Implements EnvDTE.Window.DocumentData
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    ''' <summary>
    ''' ProjectItem and Project throw in this stub, unlike Visual Studio, where they give the
    ''' project item and project of the window's document.
    ''' </summary>
    Public ReadOnly Property ProjectItem() As EnvDTE.ProjectItem Implements EnvDTE.Window.ProjectItem
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Project() As EnvDTE.Project Implements EnvDTE.Window.Project
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ContextAttributes() As EnvDTE.ContextAttributes Implements EnvDTE.Window.ContextAttributes
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class TextWindow
    Implements EnvDTE.TextWindow

    Private ReadOnly window As Window

    Public Sub New(ByVal window As Window)
        Me.window = window
    End Sub

    Public ReadOnly Property ActivePane() As EnvDTE.TextPane Implements EnvDTE.TextWindow.ActivePane
        Get
            Return New TextPane(window)
        End Get
    End Property

    Public ReadOnly Property Selection() As EnvDTE.TextSelection Implements EnvDTE.TextWindow.Selection
        Get
            Return window.Selection
        End Get
    End Property

    Public ReadOnly Property [Parent]() As EnvDTE.Window Implements EnvDTE.TextWindow.[Parent]
        Get
            Return window
        End Get
    End Property

    ''' <summary>
    ''' DTE throws on this stub's TextWindow, unlike Visual Studio, where it returns the environment
    ''' object.
    ''' </summary>
    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.TextWindow.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    ''' <summary>
    ''' Panes throws in this stub, unlike Visual Studio, where it returns the window's collection of
    ''' text panes.
    ''' </summary>
    Public ReadOnly Property Panes() As EnvDTE.TextPanes Implements EnvDTE.TextWindow.Panes
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class TextPane
    Implements EnvDTE.TextPane

    Private ReadOnly pane As Window

    Public Sub New(ByVal window As Window)
        pane = window
    End Sub

    Public Function TryToShow(ByVal Point As EnvDTE.TextPoint, ByVal How As EnvDTE.vsPaneShowHow, Optional ByVal PointOrCount As Object = Nothing) As Boolean Implements EnvDTE.TextPane.TryToShow
        Return Point.TryToShow(How, PointOrCount)
    End Function

    Public ReadOnly Property StartPoint() As EnvDTE.TextPoint Implements EnvDTE.TextPane.StartPoint
        Get
            Dim doc As TextDocument = pane.DocumentWindow.TextDocument
            Return New EditPoint(doc, doc.Buffer.LineStart(Math.Max(1, doc.TopLine)))
        End Get
    End Property

    ''' <summary>
    ''' Height is fixed at 40 in this stub for any document, unlike Visual Studio, where it is the
    ''' pane's actual height in character units.
    ''' </summary>
    Public ReadOnly Property Height() As Integer Implements EnvDTE.TextPane.Height
        Get
            Return 40
        End Get
    End Property

    Public ReadOnly Property Selection() As EnvDTE.TextSelection Implements EnvDTE.TextPane.Selection
        Get
            Return pane.Selection
        End Get
    End Property

    Public ReadOnly Property Window() As EnvDTE.Window Implements EnvDTE.TextPane.Window
        Get
            Return pane
        End Get
    End Property

    Public Sub Activate() Implements EnvDTE.TextPane.Activate
        Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' IsVisible throws in this stub, unlike Visual Studio, where it tells whether the given point
    ''' is shown in the pane.
    ''' </summary>
    Public Function IsVisible(ByVal Point As EnvDTE.TextPoint, Optional ByVal PointOrCount As Object = Nothing) As Boolean Implements EnvDTE.TextPane.IsVisible
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.TextPane.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Collection() As EnvDTE.TextPanes Implements EnvDTE.TextPane.Collection
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Width() As Integer Implements EnvDTE.TextPane.Width
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class
