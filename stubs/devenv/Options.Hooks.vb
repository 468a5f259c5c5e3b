' The IDE stand-in's options pages: which page DTE.Properties(category, page) gives.
Partial Public Class Properties
    Private Shared ReadOnly languages As String() = {"Basic", "PlainText", "CSharp", "HTML", "C/C++", "Visual JSharp", "XML"}

    ''' <summary>The options page DTE.Properties(category, page) gives. The editor's font is at first
    ''' this machine's monospace font, 10 points.</summary>
    Public Shared Function [Of](ByVal category As String, ByVal page As String) As Properties
        If category = "FontsAndColors" AndAlso page = "TextEditor" Then Return New Properties(category, page, "FontFamily", Drawing.FontFamily.GenericMonospace.Name, "FontSize", 10S, "FontsAndColorsItems", Nothing)
        If category = "TextEditor" AndAlso languages.Contains(page) Then Return New Properties(category, page, "ShowLineNumbers", False, "WordWrap", False)
        Throw New ArgumentException("The parameter is incorrect.")
    End Function
End Class
