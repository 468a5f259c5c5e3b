' The options and window macros (Samples.Accessibility, Samples.Utilities, Torlara.StyleManager), run
' through the IDE stand-in on options kept in the registry, reset first.
Public Class OptionsTests
    ''' <summary>
    ''' Deleting these keys makes every option start from its default; False means a missing key
    ''' raises no error.
    ''' </summary>
    Private Shared Sub StartFresh()
        For Each key As String In {"Options", "Accessibility", "WindowConfigurations"}
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(Devenv.Ide.RegistryRoot & "\" & key, False)
        Next
        StartIde()
    End Sub

    Private Shared Function Opt(ByVal category As String, ByVal page As String, ByVal name As String) As Object
        Return Devenv.Ide.Dte.Properties(category, page).Item(name).Value
    End Function

    Private Shared Function Colors(ByVal name As String) As String
        Dim item As EnvDTE.ColorableItems = CType(Opt("FontsAndColors", "TextEditor", "FontsAndColorsItems"), EnvDTE.FontsAndColorsItems).Item(name)
        ' Both colours are given in hexadecimal, so a result reads like "0 on FFFFFF".
        Return Hex(item.Foreground) & " on " & Hex(item.Background)
    End Function

    <Fact>
    Public Sub FontSizeStepsByTwoAndNeverGoesBelowThree()
        StartFresh()
        Run("Macros.Samples.Accessibility.IncreaseTextEditorFontSize")
        ' From the default of 10, one increase gives 12.
        Assert.Equal(12S, Opt("FontsAndColors", "TextEditor", "FontSize"))
        For i As Integer = 1 To 6
            ' Six decreases from 12 give 10, 8, 6 and 4; going on to 2 would drop below 3, so the
            ' size stays at 4.
            Run("Macros.Samples.Accessibility.DecreaseTextEditorFontSize")
        Next
        Assert.Equal(4S, Opt("FontsAndColors", "TextEditor", "FontSize"))
        Run("Macros.Samples.Accessibility.UpdateTextEditorFontSizeToMatchDisplayProperties")
        ' The expected size is the menu font's height minus 3, converted by CShort.
        Assert.Equal(CShort(System.Windows.Forms.SystemInformation.MenuFont.GetHeight() - 3), Opt("FontsAndColors", "TextEditor", "FontSize"))
    End Sub

    <Fact>
    Public Sub GrayScaleToggleRestoresEachItemInALaterRun()
        StartFresh()
        ' The first toggle sets every item to black on white.
        Run("Macros.Samples.Accessibility.ToggleTextEditorGrayScale")
        Assert.Equal("0 on FFFFFF", Colors("Comment"))
        Assert.Equal("0 on FFFFFF", Colors("Selected Text"))
        ' A fresh IDE sees only the options kept in the registry, so the second toggle can restore
        ' each item's colours only if the first run saved them there.
        StartIde()
        Run("Macros.Samples.Accessibility.ToggleTextEditorGrayScale")
        Assert.Equal("8000 on FFFFFF", Colors("Comment"))
        Assert.Equal("FFFFFF on FF9933", Colors("Selected Text"))
    End Sub

    <Fact>
    Public Sub MaximizeTurnsOffAutoHideAndDockingOfToolWindows()
        StartFresh()
        ' One tool window auto-hides before the macro runs.
        Devenv.Ide.WindowList(0).AutoHides = True
        Run("Macros.Samples.Accessibility.MaximizeToolWindowsInEnvironment")
        ' Every window without a document window ends up neither auto-hiding nor linkable.
        Assert.All(Devenv.Ide.WindowList.Where(Function(w) w.DocumentWindow Is Nothing), Sub(w) Assert.False(w.AutoHides Or w.Linkable))
    End Sub

    <Fact>
    Public Sub LineNumbersAndWordWrapPersistForEveryLanguage()
        StartFresh()
        Run("Macros.Samples.Utilities.TurnOnLineNumbers")
        Run("Macros.Samples.Utilities.TurnOnWordWrap")
        ' Turning word wrap on and then off leaves it off.
        Run("Macros.Samples.Utilities.TurnOffWordWrap")
        ' Restarting shows that both settings were kept in the registry and not just in memory.
        StartIde()
        For Each lang As String In {"Basic", "PlainText", "CSharp", "HTML", "C/C++", "Visual JSharp", "XML"}
            Assert.True(Opt("TextEditor", lang, "ShowLineNumbers"))
            Assert.False(Opt("TextEditor", lang, "WordWrap"))
        Next
        Run("Macros.Samples.Utilities.TurnOffLineNumbers")
        Assert.False(Opt("TextEditor", "XML", "ShowLineNumbers"))
    End Sub

    <Fact>
    Public Sub ViewSavedInOneRunIsLoadedInALaterOne()
        StartFresh()
        Devenv.Ide.WindowList(1).AutoHides = True
        Run("Macros.Samples.Utilities.SaveView", "wide")
        StartIde()
        ' An empty layout name gets this message, and "OK" dismisses it.
        Assert.Contains("Empty string, enter a window layout name", Shown("Macros.Samples.Utilities.LoadView", "", "OK"))
        Run("Macros.Samples.Utilities.LoadView", "wide")
        Assert.True(Devenv.Ide.WindowList(1).AutoHides)
        ' Only window 1 auto-hid when the view was saved, so loading restores that state to window
        ' 1 alone.
        Assert.False(Devenv.Ide.WindowList(0).AutoHides)
    End Sub

    <Fact>
    Public Sub LoadSettingsUndoesAChangeSinceSaveSettings()
        StartFresh()
        Dim file As String = Path.Combine(Folder, "mine.vss8")
        Run("Macros.Torlara.StyleManager.SaveSettings", file, "OK")
        ' An item that the editor does not know, before those it does, is skipped.
        IO.File.WriteAllText(file, IO.File.ReadAllText(file).Replace("<FontColorItem name=""Plain Text""", "<FontColorItem name=""Brace Matching"" foreground=""Red"" background=""White"" bold=""False"" /><FontColorItem name=""Plain Text"""))
        ' These two changes are what LoadSettings must undo.
        Run("Macros.Samples.Accessibility.IncreaseTextEditorFontSize")
        Run("Macros.Samples.Accessibility.ToggleTextEditorGrayScale")
        ' The file dialog refuses a missing file and takes the next answer; a relative name is in
        ' the current folder.
        Dim cwd As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = Folder
        Try
            Run("Macros.Torlara.StyleManager.LoadSettings", "missing.vss8", "OK", "mine.vss8", "OK")
        Finally
            Environment.CurrentDirectory = cwd
        End Try
        ' The size returns to the saved 10, and "Keyword" gets its saved colours, even though an
        ' unknown item came first in the file.
        Assert.Equal(10S, Opt("FontsAndColors", "TextEditor", "FontSize"))
        Assert.Equal("FF0000 on FFFFFF", Colors("Keyword"))
    End Sub
End Class
