' Each macro project's start: devenv starts it through its _Startup on first use, which sets the
' project's DTE, and shuts it down before exit, which clears it.
Public Class StartupTests
    <Fact>
    Public Sub FirstMacroStartsItsProjectAndShutdownClearsDte()
        StartIde()
        Open("a.txt", "")
        Run("Macros.Samples.VSEditor.InsertDate")
        Run("Macros.QuickRouteMacros.UploadDevelopmentVersion.B_Build")
        Assert.Same(Devenv.Ide.Dte, Samples._ApplicationObjects.DTE)
        Assert.Same(Devenv.Ide.Dte, QuickRouteMacros._ApplicationObjects.DTE)
        Assert.Null(Torlara._ApplicationObjects.DTE)
        Devenv.Ide.Shutdown()
        Assert.Null(Samples._ApplicationObjects.DTE)
        Assert.Null(QuickRouteMacros._ApplicationObjects.DTE)
    End Sub
End Class
