Namespace Samples
    Public Module Accessibility

        Private Const fontSizeIncrement As Integer = 2

        Private Const minimumSupportedEditorSize As Integer = 3

        ' By default, this code sample will set the Dev7 text editor
        ' to correspond to the "Standard" sized fonts on the display.
        Public Sub UpdateTextEditorFontSizeToMatchDisplayProperties()
            Dim menuFont As System.Drawing.Font = System.Windows.Forms.SystemInformation.MenuFont
            ' GetHeight is in pixels and CInt rounds to the nearest integer. For example, a menu
            ' font 15.96 px high gives 12.96, which is set as size 13.
            Dim newFontSize As Integer = CInt(menuFont.GetHeight - minimumSupportedEditorSize)

            Dim fontProperties As EnvDTE.Properties
            Dim [property] As EnvDTE.Property

            fontProperties = DTE.Properties("FontsAndColors", "TextEditor")
            [property] = fontProperties.Item("FontSize")
            [property].Value = newFontSize
        End Sub

        Public Sub IncreaseTextEditorFontSize()
            Dim fontProperties As EnvDTE.Properties
            Dim [property] As EnvDTE.Property

            fontProperties = DTE.Properties("FontsAndColors", "TextEditor")
            ' There is no upper limit: each call adds 2 to the current size.
            [property] = fontProperties.Item("FontSize")

            ' Bump up font size.
            [property].Value = [property].Value + fontSizeIncrement
        End Sub

        Public Sub DecreaseTextEditorFontSize()
            Dim fontProperties As EnvDTE.Properties
            Dim [property] As EnvDTE.Property

            fontProperties = DTE.Properties("FontsAndColors", "TextEditor")
            [property] = fontProperties.Item("FontSize")

            ' The size is lowered only while the result stays at or above the minimum, so 4 and 3
            ' stay unchanged.
            If [property].Value - fontSizeIncrement >= minimumSupportedEditorSize Then
                ' bump down font size

                [property].Value = [property].Value - fontSizeIncrement
            End If
        End Sub

        'Toggles the display of the editor in GrayScale both site non matter which site you use
        '(Source is the Text Editor or Output Window)
        Public Sub ToggleTextEditorGrayScale()
            'fully qualified path
            Dim accessKey As Microsoft.Win32.RegistryKey
            Dim subAccessKey As Microsoft.Win32.RegistryKey

            ' The key is opened writable under the environment's own root in the current user's
            ' hive.
            accessKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(DTE.RegistryRoot, True)

            subAccessKey = accessKey.OpenSubKey("Accessibility", True)
            ' On first use the key is created with the flag at 0, so the first toggle switches to
            ' grayscale.
            If subAccessKey Is Nothing Then
                accessKey.CreateSubKey("Accessibility").Close()
                subAccessKey = accessKey.OpenSubKey("Accessibility", True)
                subAccessKey.SetValue("TextEditorInGrayScale", CInt(0))
            End If

            ' If grayScale is true turn to baseline, set grayscale back to false, otherwise set grayscale to true
            Dim grayScale As Boolean
            ' A stored 1 means grayscale is on and the saved colours should be restored.
            grayScale = CBool(subAccessKey.GetValue("TextEditorInGrayScale"))

            Dim fontFactory As EnvDTE.FontsAndColorsItems
            Dim props As EnvDTE.Properties


            props = DTE.Properties("FontsAndColors", "TextEditor")
            fontFactory = CType(props.Item("FontsAndColorsItems").Object, EnvDTE.FontsAndColorsItems)

            If grayScale = True Then
                Dim colorItem As EnvDTE.ColorableItems
                For Each colorItem In fontFactory

                    ' Colours saved by the previous toggle are read back per item, using the item
                    ' name plus _BG or _FG.
                    colorItem.Background = UInt32.Parse(CType(subAccessKey.GetValue(colorItem.Name & "_BG"), String))
                    colorItem.Foreground = UInt32.Parse(CType(subAccessKey.GetValue(colorItem.Name & "_FG"), String))
                Next

                subAccessKey.SetValue("TextEditorInGrayScale", CInt(0))
            Else
                For Each colorItem As EnvDTE.ColorableItems In fontFactory
                    ' The current colours are saved as decimal strings before they are
                    ' overwritten, so the next toggle can restore them.
                    subAccessKey.SetValue(colorItem.Name & "_BG", colorItem.Background.ToString)
                    subAccessKey.SetValue(colorItem.Name & "_FG", colorItem.Foreground.ToString)

                    colorItem.Background = whiteColor
                    colorItem.Foreground = blackColor
                Next

                ' The flag is written only after every item has changed, so it matches the colours
                ' now shown.
                subAccessKey.SetValue("TextEditorInGrayScale", CInt(1))
            End If
            subAccessKey.Close()
            accessKey.Close()
        End Sub

        'Turns off auto-hide and docking for all Tool Windows in the environment
        Public Sub MaximizeToolWindowsInEnvironment()
            Dim win As EnvDTE.Window
            Dim autoHides As Boolean
            For Each win In DTE.Windows
                ' Windows without a document are tool windows. Document windows are left alone.
                If win.Document Is Nothing Then
                    Try
                        'Get around the case where an extensibility site 
                        'doesn't support the autohide function
                        autoHides = win.AutoHides
                        ' Some windows throw on AutoHides. The Catch skips them, and Linkable is
                        ' still tried separately.
                        If autoHides Then win.AutoHides = False
                    Catch e As Exception

                    End Try
                    Try
                        win.Linkable = False
                    Catch

                    End Try
                End If
            Next
        End Sub

        Private whiteColor As UInteger = Convert.ToUInt32(&HFFFFFF)
        Private blackColor As UInteger = Convert.ToUInt32(&H0)

    End Module
End Namespace
