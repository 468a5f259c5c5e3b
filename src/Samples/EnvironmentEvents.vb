Namespace Samples
''' <summary>
''' Event sources assigned by _Startup.Startup and cleared by ShutdownHelper.
''' </summary>
Public Module EnvironmentEvents
    ''' <summary>
    ''' Assigning any of these WithEvents fields unhooks the module's Handles methods from the
    ''' previous source and hooks them to the new one, and assigning Nothing only unhooks them.
    ''' SolutionItemsEvents and MiscFilesEvents share one type, so a handler picks its source by the
    ''' field its Handles clause names.
    ''' </summary>
    <ContextStatic()> Public WithEvents DTEEvents As EnvDTE.DTEEvents

    <ContextStatic()> Public WithEvents DocumentEvents As EnvDTE.DocumentEvents

    <ContextStatic()> Public WithEvents WindowEvents As EnvDTE.WindowEvents

    <ContextStatic()> Public WithEvents TaskListEvents As EnvDTE.TaskListEvents

    <ContextStatic()> Public WithEvents FindEvents As EnvDTE.FindEvents

    <ContextStatic()> Public WithEvents OutputWindowEvents As EnvDTE.OutputWindowEvents

    <ContextStatic()> Public WithEvents SelectionEvents As EnvDTE.SelectionEvents

    <ContextStatic()> Public WithEvents SolutionItemsEvents As EnvDTE.ProjectItemsEvents

    <ContextStatic()> Public WithEvents MiscFilesEvents As EnvDTE.ProjectItemsEvents

    <ContextStatic()> Public WithEvents DebuggerEvents As EnvDTE.DebuggerEvents
End Module
End Namespace
