Partial Public Class Properties
    ''' <summary>The options page DTE.Properties(category, page) gives.</summary>
    Public Shared Function [Of](ByVal category As String, ByVal page As String) As Properties
        Throw New NotImplementedException()
    End Function
End Class
