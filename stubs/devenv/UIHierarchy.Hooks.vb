Partial Public Class UIHierarchy
    ''' <summary>Solution Explorer's hierarchy.</summary>
    Public Shared Function ForSolution() As UIHierarchy
        Throw New NotImplementedException()
    End Function

    ''' <summary>Macro Explorer's hierarchy: Macros\Project\Module\Macro.</summary>
    Public Shared Function ForMacros() As UIHierarchy
        Throw New NotImplementedException()
    End Function
End Class
