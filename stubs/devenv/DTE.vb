' The IDE stand-in's automation root, DTE2. The macros IDE is a second DTE over the macro projects.
Public Class DTE
    Implements EnvDTE80.DTE2

    Public ReadOnly SolutionObject As Solution

    Public Sub New(ByVal solution As Solution)
        SolutionObject = solution
    End Sub

    Public Sub ExecuteCommand(ByVal CommandName As String, Optional ByVal CommandArgs As String = "") Implements EnvDTE80.DTE2.ExecuteCommand, EnvDTE.DTE.ExecuteCommand
        Devenv.Commands.Execute(CommandName, CommandArgs)
    End Sub

    Public ReadOnly Property [Name]() As String Implements EnvDTE80.DTE2.[Name], EnvDTE.DTE.[Name]
        Get
            Return "Microsoft Visual Studio"
        End Get
    End Property

    Public ReadOnly Property Version() As String Implements EnvDTE80.DTE2.Version, EnvDTE.DTE.Version
        Get
            ' Always 9.0 here, whatever host runs the code, where Visual Studio reports its own
            ' version number.
            Return "9.0"
        End Get
    End Property

    Public ReadOnly Property Windows() As EnvDTE.Windows Implements EnvDTE80.DTE2.Windows, EnvDTE.DTE.Windows
        Get
            Return New Windows(Ide.WindowList)
        End Get
    End Property

    Public ReadOnly Property MainWindow() As EnvDTE.Window Implements EnvDTE80.DTE2.MainWindow, EnvDTE.DTE.MainWindow
        Get
            Return Ide.MainWindow
        End Get
    End Property

    Public ReadOnly Property ActiveWindow() As EnvDTE.Window Implements EnvDTE80.DTE2.ActiveWindow, EnvDTE.DTE.ActiveWindow
        Get
            Return Ide.ActiveWindow
        End Get
    End Property

    Public ReadOnly Property Solution() As EnvDTE.Solution Implements EnvDTE80.DTE2.Solution, EnvDTE.DTE.Solution
        Get
            Return SolutionObject
        End Get
    End Property

    Public ReadOnly Property Properties(ByVal Category As String, ByVal Page As String) As EnvDTE.Properties Implements EnvDTE80.DTE2.Properties, EnvDTE.DTE.Properties
        Get
            Return Devenv.Properties.Of(Category, Page)
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE80.DTE2.DTE, EnvDTE.DTE.DTE
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property Application() As EnvDTE.DTE Implements EnvDTE80.DTE2.Application, EnvDTE.DTE.Application
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property WindowConfigurations() As EnvDTE.WindowConfigurations Implements EnvDTE80.DTE2.WindowConfigurations, EnvDTE.DTE.WindowConfigurations
        Get
            Return Ide.WindowConfigurations
        End Get
    End Property

    Public ReadOnly Property Documents() As EnvDTE.Documents Implements EnvDTE80.DTE2.Documents, EnvDTE.DTE.Documents
        Get
            Return New Documents()
        End Get
    End Property

    Public ReadOnly Property ActiveDocument() As EnvDTE.Document Implements EnvDTE80.DTE2.ActiveDocument, EnvDTE.DTE.ActiveDocument
        Get
            Return Ide.ActiveDocument
        End Get
    End Property

    Public ReadOnly Property Globals() As EnvDTE.Globals Implements EnvDTE80.DTE2.Globals, EnvDTE.DTE.Globals
        Get
            Return Ide.Globals
        End Get
    End Property

    Public ReadOnly Property StatusBar() As EnvDTE.StatusBar Implements EnvDTE80.DTE2.StatusBar, EnvDTE.DTE.StatusBar
        Get
            Return Ide.StatusBar
        End Get
    End Property

    ''' <summary>The path of devenv.exe; PublicAssemblies lies beside it.</summary>
    Public ReadOnly Property FullName() As String Implements EnvDTE80.DTE2.FullName, EnvDTE.DTE.FullName
        Get
            ' Gives the location of the assembly that holds this DTE class rather than devenv.exe,
            ' whose full path Visual Studio returns.
            Return GetType(DTE).Assembly.Location
        End Get
    End Property

    Public ReadOnly Property Find() As EnvDTE.Find Implements EnvDTE80.DTE2.Find, EnvDTE.DTE.Find
        Get
            Return Ide.Find
        End Get
    End Property

    Public ReadOnly Property Mode() As EnvDTE.vsIDEMode Implements EnvDTE80.DTE2.Mode, EnvDTE.DTE.Mode
        Get
            ' Always design mode here, even while code runs, where Visual Studio reports debug
            ' mode while debugging.
            Return EnvDTE.vsIDEMode.vsIDEModeDesign
        End Get
    End Property

    Public ReadOnly Property ItemOperations() As EnvDTE.ItemOperations Implements EnvDTE80.DTE2.ItemOperations, EnvDTE.DTE.ItemOperations
        Get
            Return New ItemOperations()
        End Get
    End Property

    Public ReadOnly Property UndoContext() As EnvDTE.UndoContext Implements EnvDTE80.DTE2.UndoContext, EnvDTE.DTE.UndoContext
        Get
            Return Ide.UndoContext
        End Get
    End Property

    Public ReadOnly Property ActiveSolutionProjects() As Object Implements EnvDTE80.DTE2.ActiveSolutionProjects, EnvDTE.DTE.ActiveSolutionProjects
        Get
            Return SolutionObject.ActiveProjects()
        End Get
    End Property

    Public ReadOnly Property MacrosIDE() As EnvDTE.DTE Implements EnvDTE80.DTE2.MacrosIDE, EnvDTE.DTE.MacrosIDE
        Get
            Return Ide.MacrosIde
        End Get
    End Property

    Public ReadOnly Property RegistryRoot() As String Implements EnvDTE80.DTE2.RegistryRoot, EnvDTE.DTE.RegistryRoot
        Get
            Return Ide.RegistryRoot
        End Get
    End Property

    Public Sub Quit() Implements EnvDTE80.DTE2.Quit, EnvDTE.DTE.Quit
        ' Quit and every member after it in this class throw NotImplementedException here, where
        ' Visual Studio's DTE2 carries them out.
        Throw New NotImplementedException()
    End Sub

    Public Function GetObject(ByVal [Name] As String) As Object Implements EnvDTE80.DTE2.GetObject, EnvDTE.DTE.GetObject
        Throw New NotImplementedException()
    End Function

    Public Function OpenFile(ByVal ViewKind As String, ByVal FileName As String) As EnvDTE.Window Implements EnvDTE80.DTE2.OpenFile, EnvDTE.DTE.OpenFile
        Throw New NotImplementedException()
    End Function

    Public Function LaunchWizard(ByVal VSZFile As String, ByRef ContextParams As Object()) As EnvDTE.wizardResult Implements EnvDTE80.DTE2.LaunchWizard, EnvDTE.DTE.LaunchWizard
        Throw New NotImplementedException()
    End Function

    Public Function SatelliteDllPath(ByVal Path As String, ByVal [Name] As String) As String Implements EnvDTE80.DTE2.SatelliteDllPath, EnvDTE.DTE.SatelliteDllPath
        Throw New NotImplementedException()
    End Function

    Public Function GetThemeColor(ByVal Element As EnvDTE80.vsThemeColors) As UInteger Implements EnvDTE80.DTE2.GetThemeColor
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property FileName() As String Implements EnvDTE80.DTE2.FileName, EnvDTE.DTE.FileName
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property CommandBars() As Object Implements EnvDTE80.DTE2.CommandBars, EnvDTE.DTE.CommandBars
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Events() As EnvDTE.Events Implements EnvDTE80.DTE2.Events, EnvDTE.DTE.Events
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property AddIns() As EnvDTE.AddIns Implements EnvDTE80.DTE2.AddIns, EnvDTE.DTE.AddIns
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property DisplayMode() As EnvDTE.vsDisplay Implements EnvDTE80.DTE2.DisplayMode, EnvDTE.DTE.DisplayMode
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As EnvDTE.vsDisplay)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Commands() As EnvDTE.Commands Implements EnvDTE80.DTE2.Commands, EnvDTE.DTE.Commands
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property SelectedItems() As EnvDTE.SelectedItems Implements EnvDTE80.DTE2.SelectedItems, EnvDTE.DTE.SelectedItems
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property CommandLineArguments() As String Implements EnvDTE80.DTE2.CommandLineArguments, EnvDTE.DTE.CommandLineArguments
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IsOpenFile(ByVal ViewKind As String, ByVal FileName As String) As Boolean Implements EnvDTE80.DTE2.IsOpenFile, EnvDTE.DTE.IsOpenFile
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property LocaleID() As Integer Implements EnvDTE80.DTE2.LocaleID, EnvDTE.DTE.LocaleID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property UserControl() As Boolean Implements EnvDTE80.DTE2.UserControl, EnvDTE.DTE.UserControl
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property ObjectExtenders() As EnvDTE.ObjectExtenders Implements EnvDTE80.DTE2.ObjectExtenders, EnvDTE.DTE.ObjectExtenders
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Macros() As EnvDTE.Macros Implements EnvDTE80.DTE2.Macros, EnvDTE.DTE.Macros
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ContextAttributes() As EnvDTE.ContextAttributes Implements EnvDTE80.DTE2.ContextAttributes, EnvDTE.DTE.ContextAttributes
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property SourceControl() As EnvDTE.SourceControl Implements EnvDTE80.DTE2.SourceControl, EnvDTE.DTE.SourceControl
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property SuppressUI() As Boolean Implements EnvDTE80.DTE2.SuppressUI, EnvDTE.DTE.SuppressUI
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Debugger() As EnvDTE.Debugger Implements EnvDTE80.DTE2.Debugger, EnvDTE.DTE.Debugger
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Edition() As String Implements EnvDTE80.DTE2.Edition, EnvDTE.DTE.Edition
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ToolWindows() As EnvDTE80.ToolWindows Implements EnvDTE80.DTE2.ToolWindows
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class
