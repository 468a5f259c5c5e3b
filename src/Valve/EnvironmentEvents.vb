' Holds the IDE event sources as module-level WithEvents fields, so methods anywhere in the
' project can attach to them with Handles clauses. _Startup.Startup fills each field from the
' site, and ShutdownHelper releases each one and sets it to Nothing.
Namespace Valve
Public Module EnvironmentEvents
    ''' <summary>
    ''' ContextStatic gives each context its own copy of the field. A field that Startup got no
    ''' source for stays Nothing, so its handlers never fire.
    ''' </summary>
    <ContextStatic()> Public WithEvents DTEEvents As EnvDTE.DTEEvents

    <ContextStatic()> Public WithEvents DocumentEvents As EnvDTE.DocumentEvents

    <ContextStatic()> Public WithEvents WindowEvents As EnvDTE.WindowEvents

    <ContextStatic()> Public WithEvents TaskListEvents As EnvDTE.TaskListEvents

    <ContextStatic()> Public WithEvents FindEvents As EnvDTE.FindEvents

    <ContextStatic()> Public WithEvents OutputWindowEvents As EnvDTE.OutputWindowEvents

    <ContextStatic()> Public WithEvents SelectionEvents As EnvDTE.SelectionEvents

    <ContextStatic()> Public WithEvents BuildEvents As EnvDTE.BuildEvents

    <ContextStatic()> Public WithEvents SolutionEvents As EnvDTE.SolutionEvents

    ''' <summary>
    ''' Both ProjectItemsEvents fields have the same type and are told apart only by the name
    ''' Startup passes to GetEventSourceInstance.
    ''' </summary>
    <ContextStatic()> Public WithEvents SolutionItemsEvents As EnvDTE.ProjectItemsEvents

    <ContextStatic()> Public WithEvents MiscFilesEvents As EnvDTE.ProjectItemsEvents

    <ContextStatic()> Public WithEvents DebuggerEvents As EnvDTE.DebuggerEvents
End Module
End Namespace
