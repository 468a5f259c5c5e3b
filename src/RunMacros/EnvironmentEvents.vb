' Holds the environment's automation event sources as module-wide WithEvents fields.
' _Startup.Startup fills them from the site, and ShutdownHelper releases and clears them.
Option Strict Off
Option Explicit On

Imports EnvDTE
Imports System
Namespace RunMacros
Public Module EnvironmentEvents

#Region "Automation events"
    ''' <summary>
    ''' ContextStatic gives each context its own value. Assigning an object to a WithEvents field
    ''' attaches any Handles-clause handlers for it, and setting it to Nothing detaches them.
    ''' </summary>
    <System.ContextStaticAttribute()> Public WithEvents DTEEvents As EnvDTE.DTEEvents
    <System.ContextStaticAttribute()> Public WithEvents DocumentEvents As EnvDTE.DocumentEvents
    <System.ContextStaticAttribute()> Public WithEvents WindowEvents As EnvDTE.WindowEvents
    <System.ContextStaticAttribute()> Public WithEvents TaskListEvents As EnvDTE.TaskListEvents
    <System.ContextStaticAttribute()> Public WithEvents FindEvents As EnvDTE.FindEvents
    <System.ContextStaticAttribute()> Public WithEvents OutputWindowEvents As EnvDTE.OutputWindowEvents
    <System.ContextStaticAttribute()> Public WithEvents SelectionEvents As EnvDTE.SelectionEvents
    <System.ContextStaticAttribute()> Public WithEvents BuildEvents As EnvDTE.BuildEvents
    <System.ContextStaticAttribute()> Public WithEvents SolutionEvents As EnvDTE.SolutionEvents
    ''' <summary>
    ''' SolutionItemsEvents and MiscFilesEvents share the ProjectItemsEvents type and differ only in
    ''' the name Startup requests them by.
    ''' </summary>
    <System.ContextStaticAttribute()> Public WithEvents SolutionItemsEvents As EnvDTE.ProjectItemsEvents
    <System.ContextStaticAttribute()> Public WithEvents MiscFilesEvents As EnvDTE.ProjectItemsEvents
    <System.ContextStaticAttribute()> Public WithEvents DebuggerEvents As EnvDTE.DebuggerEvents
#End Region

End Module
End Namespace
