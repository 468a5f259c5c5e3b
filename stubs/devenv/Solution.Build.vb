Partial Public Class Solution
    ''' <summary>Build.BatchBuild: each project in Debug and Release, output in the "Build" pane.</summary>
    Public Sub BatchBuild()
        Throw New NotImplementedException()
    End Sub
End Class
