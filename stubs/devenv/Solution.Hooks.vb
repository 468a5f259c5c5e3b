Partial Public Class Solution
    ''' <summary>The solution of the macro projects that the macros IDE shows.</summary>
    Public Shared Function MacroProjects() As Solution
        Return New Solution()
    End Function

    ''' <summary>Loads a .vbproj or .csproj file as a project of this solution, the one selected.</summary>
    Public Sub AddProject(ByVal fileName As String)
        Throw New NotImplementedException()
    End Sub

    ''' <summary>The projects selected in Solution Explorer.</summary>
    Public Function ActiveProjects() As Object()
        Throw New NotImplementedException()
    End Function
End Class
