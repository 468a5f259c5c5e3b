' The IDE stand-in's tool window hierarchies: Macro Explorer's.
Imports System.Reflection

Partial Public Class UIHierarchy
    ''' <summary>Solution Explorer's hierarchy.</summary>
    Public Shared Function ForSolution() As UIHierarchy
        Throw New NotImplementedException()
    End Function

    ''' <summary>Macro Explorer's hierarchy: Macros\Project\Module\Macro, for each macro project its
    ''' built assembly's modules (Visual Basic modules, sealed C# classes) and their macros (public
    ''' Subs without required parameters), each level by name.</summary>
    Public Shared Function ForMacros() As UIHierarchy
        Dim explorer As New UIHierarchy()
        Dim macros As UIHierarchyItems = explorer.top.Add("Macros").UIHierarchyItems
        For Each proj As Project In Ide.MacrosIde.SolutionObject.List
            Dim modules As UIHierarchyItems = CType(macros, UIHierarchyItems).Add(proj.Name).UIHierarchyItems
            Dim built As Assembly = proj.BuiltAssembly()
            If built Is Nothing Then Continue For
            For Each t As Type In built.GetExportedTypes().Where(Function(x) x.Namespace = proj.Name AndAlso Not x.IsNested AndAlso (x.IsSealed OrElse x.IsDefined(GetType(CompilerServices.StandardModuleAttribute), False))).OrderBy(Function(x) x.Name, StringComparer.OrdinalIgnoreCase)
                Dim subs As UIHierarchyItems = CType(modules, UIHierarchyItems).Add(t.Name).UIHierarchyItems
                For Each name As String In t.GetMethods(BindingFlags.Public Or BindingFlags.Static Or BindingFlags.DeclaredOnly).Where(Function(m) m.ReturnType Is GetType(Void) AndAlso Not m.IsSpecialName AndAlso m.GetParameters().All(Function(p) p.IsOptional)).Select(Function(m) m.Name).Distinct().OrderBy(Function(n) n, StringComparer.OrdinalIgnoreCase)
                    CType(subs, UIHierarchyItems).Add(name)
                Next
            Next
        Next
        Return explorer
    End Function
End Class
