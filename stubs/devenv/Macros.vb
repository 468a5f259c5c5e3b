Imports System.Reflection

' The IDE stand-in's macro engine: it starts a macro project through its _Startup class on first
' use, as the IDE does, runs its macros, and shuts the projects down before exit.
Public Module Macros
    Private started As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>The site a macro project's _Startup asks for the DTE and its event sources.</summary>
    Private Class Site
        Implements Microsoft.Vsa.IVsaSite

        Public Function GetGlobalInstance(ByVal name As String) As Object Implements Microsoft.Vsa.IVsaSite.GetGlobalInstance
            Return If(name = "DTE", Ide.Dte, Nothing)
        End Function

        Public Function GetEventSourceInstance(ByVal itemName As String, ByVal eventSourceName As String) As Object Implements Microsoft.Vsa.IVsaSite.GetEventSourceInstance
            Return Nothing
        End Function
    End Class

    ''' <summary>The built macro assemblies: the Visual Basic projects' and StyleMacros'.</summary>
    Public Function Assemblies() As Assembly()
        Return {Assembly.Load("App"), Assembly.Load("StyleMacros")}
    End Function

    Public Function FindType(ByVal fullName As String) As Type
        Return Assemblies().Select(Function(a) a.GetType(fullName, False, True)).FirstOrDefault(Function(t) t IsNot Nothing)
    End Function

    ''' <summary>Creates the project's _Startup and calls, each where it has it, SetSite, SetTitle,
    ''' SetHandle, PushVBHostIntoLibrary and Startup.</summary>
    Private Sub StartProject(ByVal project As String)
        If started.ContainsKey(project) Then Return
        Dim startupType As Type = FindType(project & "._Startup")
        Dim startup As Object = If(startupType Is Nothing, Nothing, Activator.CreateInstance(startupType))
        started(project) = startup
        If startup Is Nothing Then Return
        CallIfPresent(startup, "SetSite", New Site())
        CallIfPresent(startup, "SetTitle", "Microsoft Visual Studio")
        CallIfPresent(startup, "SetHandle", Ide.MainForm.Handle.ToInt32())
        CallIfPresent(startup, "PushVBHostIntoLibrary")
        CallIfPresent(startup, "Startup")
    End Sub

    Private Sub CallIfPresent(ByVal target As Object, ByVal name As String, ByVal ParamArray args As Object())
        Dim method As MethodInfo = target.GetType().GetMethod(name, BindingFlags.Public Or BindingFlags.Instance)
        If method IsNot Nothing Then method.Invoke(target, args)
    End Sub

    ''' <summary>Runs Macros.Project.Module.Macro, passing arg to an optional String parameter.</summary>
    Public Sub Run(ByVal path As String, ByVal arg As String)
        Dim parts As String() = path.Split("."c)
        If parts.Length <> 4 Then Throw New ArgumentException("Command """ & path & """ is not valid.")
        Dim moduleType As Type = FindType(parts(1) & "." & parts(2))
        Dim macro As MethodInfo = If(moduleType Is Nothing, Nothing, moduleType.GetMethods(BindingFlags.Public Or BindingFlags.Static).FirstOrDefault(Function(m) String.Equals(m.Name, parts(3), StringComparison.OrdinalIgnoreCase) AndAlso m.GetParameters().All(Function(p) p.IsOptional)))
        If macro Is Nothing Then Throw New ArgumentException("Command """ & path & """ is not valid.")
        StartProject(parts(1))
        Dim args As Object() = macro.GetParameters().Select(Function(p, i) If(i = 0 AndAlso arg <> "", arg, p.DefaultValue)).ToArray()
        macro.Invoke(Nothing, args)
    End Sub

    Public Sub ShutdownAll()
        For Each startup As Object In started.Values.Where(Function(s) s IsNot Nothing)
            CallIfPresent(startup, "Shutdown")
        Next
        started.Clear()
    End Sub
End Module
