' Exports and imports the Visual Studio text editor's font and colour settings as an XML file.
' SaveSettings reads the editor's font and every colourable item through the automation object
' into a StyleSchema, which holds a Font and a StyleItemCollection of StyleItem, and writes them
' as Styles/Style/Font plus FontColorItems. LoadSettings parses the first Styles/Style of a chosen
' file and writes the font and each matching item back into the editor. Both paths, and the dialog
' owner, read _ApplicationObjects.DTE, so it must be set before either is called. Every failure
' ends as a message box.
Imports System.Xml
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO
Imports EnvDTE
Imports EnvDTE80

' Provides a way to serialize and deserialize color and font settings.

Namespace Torlara
Public Module StyleManager

    ''' <summary>
    ''' Takes the base FileDialog so the save and open dialogs share one filter; the first pair,
    ''' "*.vss8", is the default choice.
    ''' </summary>
    Private Sub InitFileDialog(ByRef fileDialog As FileDialog)
        fileDialog.Filter = "Visual Studio 2005 style(*.vss8)|*.vss8|All files (*.*)|*.*"
    End Sub

    ''' <summary>
    ''' Reads the editor settings only after the user confirms a path, so cancelling touches neither
    ''' the IDE nor the disk.
    ''' </summary>
    Public Sub SaveSettings()
        Try
            ' Makes the dialog modal to the IDE main window, whose handle WinWrapper reads on
            ' demand.
            Dim owner As New WinWrapper
            Dim dlg As New SaveFileDialog
            InitFileDialog(dlg)
            dlg.Title = "Save Style Settings"
            Dim schema As StyleSchema
            If dlg.ShowDialog(owner) = DialogResult.OK Then
                schema = StyleSchema.DeSerializeFromApplication()
                Dim filename As String = dlg.FileName
                schema.SaveToFile(filename)
                MsgBox("Save Finish")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Sub LoadSettings()
        Try
            Dim owner As New WinWrapper
            Dim dlg As New OpenFileDialog
            InitFileDialog(dlg)
            dlg.Title = "Open Style Settings"

            If dlg.ShowDialog(owner) = DialogResult.OK Then
                Dim filename As String = dlg.FileName
                Dim schema As StyleSchema = StyleSchema.DeSerializeFromFile(filename)
                If schema Is Nothing Then Throw New FormatException(filename & " holds no Styles/Style element.")
                schema.ApplyToApplication()
                MsgBox("Load Finish")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Typed wrapper over CollectionBase; StyleItem does not override Equals, so Remove matches by
    ''' reference.
    ''' </summary>
    Public Class StyleItemCollection
        Inherits CollectionBase

        Public Overridable Sub Add(ByVal obj As StyleItem)
            List.Add(obj)
        End Sub

        Public Overridable Sub Remove(ByVal obj As StyleItem)
            List.Remove(obj)
        End Sub

        Default Public Property Item(ByVal [i] As Integer) As StyleItem
            Get
                Return CType(List([i]), StyleItem)
            End Get
            Set(ByVal Value As StyleItem)
                List([i]) = Value
            End Set
        End Property
    End Class

    Public Class StyleSchema
        Public Sub New(ByVal name As String)
            Me.StyleItems = New StyleItemCollection
            Me.Name = name
        End Sub

        ''' <summary>
        ''' A missing name attribute fails here, outside the Try, so it surfaces as a
        ''' NullReferenceException rather than the wrapped FormatException.
        ''' </summary>
        Public Shared Function DeSerializeFromXml(ByVal node As XmlNode) As StyleSchema
            Dim style As New StyleSchema(node.Attributes("name").Value)
            ' Any failure here ends parsing and is reported with the style's name. A missing or
            ' malformed Font element also skips every item, because the font is read first.
            Try
                Dim f As XmlNode = node.SelectSingleNode("Font")
                ' Size is parsed with the current culture, as SerializeToXml writes it, so a file
                ' with "10,5" reads back only where comma is the decimal separator.
                style.Font = New Font(f.Attributes("family").Value, Single.Parse(f.Attributes("size").Value))
                ' Relative path under this Style; a style without items yields an empty
                ' collection.
                Dim itemNodes As XmlNodeList = node.SelectNodes("FontColorItems/FontColorItem")
                For Each n As XmlNode In itemNodes
                    style.StyleItems.Add(StyleItem.DeSerializeFromXml(n))
                Next
            Catch ex As Exception
                Throw New FormatException("The font and colours of " & style.Name & " cannot be read: " & ex.Message, ex)
            End Try
            Return style
        End Function

        ''' <summary>
        ''' Writes one Style element; the caller must already have opened the Styles root. Font and
        ''' StyleItems must be set. characterSet is always "0" and is never read back.
        ''' </summary>
        Public Sub SerializeToXml(ByVal writer As XmlTextWriter)
            ' Write Font Element
            writer.WriteStartElement("Style")
            writer.WriteAttributeString("name", Name)
            writer.WriteStartElement("Font")
            writer.WriteAttributeString("family", Font.FontFamily.Name)
            writer.WriteAttributeString("characterSet", "0")
            writer.WriteAttributeString("size", Font.Size.ToString())
            writer.WriteEndElement()

            ' Write StyleItems
            writer.WriteStartElement("FontColorItems")
            For Each item As StyleItem In Me.StyleItems
                item.SerializeToXml(writer)
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Only the first Style under Styles is read; any others in the file are ignored.
        ''' </summary>
        Public Shared Function DeSerializeFromFile(ByVal filename As String) As StyleSchema
            If File.Exists(filename) = False Then Return Nothing

            Dim doc As New XmlDocument
            ' With no resolver, Load does not fetch external DTDs or entities the file refers to.
            doc.XmlResolver = Nothing
            doc.Load(filename)
            Dim n As XmlNode = doc.SelectSingleNode("Styles/Style")
            If n Is Nothing Then Return Nothing
            Return DeSerializeFromXml(n)
        End Function

        Public Sub SaveToFile(ByVal filename As String)
            If filename Is "" Then Return

            Dim writer As New XmlTextWriter(filename, System.Text.Encoding.UTF8)
            ' Writes the XML declaration with standalone="yes".
            writer.WriteStartDocument(True)
            writer.WriteStartElement("Styles")
            SerializeToXml(writer) ' Write Style Element
            writer.WriteEndElement() ' Styles
            writer.WriteEndDocument()
            writer.Close()
        End Sub

        ''' <summary>
        ''' Font goes first, then each item is looked up in the IDE by its Name; a lookup returning
        ''' Nothing skips that item, so names from another IDE setup are ignored.
        ''' </summary>
        Public Sub ApplyToApplication()
            Dim p As [Property]

            ' Apply Font (FontFamily/FontSize)
            p = _ApplicationObjects.DTE.Properties("FontsAndColors", "TextEditor").Item("FontFamily")
            p.Value = Font.FontFamily.Name
            p = _ApplicationObjects.DTE.Properties("FontsAndColors", "TextEditor").Item("FontSize")
            p.Value = Font.Size


            ' Apply FontColorItem
            Dim item As ColorableItems
            Dim propStyleItems As [Property] = _ApplicationObjects.DTE.Properties("FontsAndColors", "TextEditor").Item("FontsAndColorsItems")
            ' _styleItems is the field behind StyleItems, so this is the collection read from the
            ' file.
            For Each sItem As StyleItem In _styleItems

                item = propStyleItems.Object(sItem.Name)
                If item Is Nothing = False Then
                    ' ToOle packs colours as 0x00BBGGRR; e.g. pure red (255,0,0) becomes 255 and
                    ' pure blue (0,0,255) becomes 16711680, the form the IDE stores.
                    item.Foreground = Convert.ToUInt32(ColorTranslator.ToOle(sItem.Foreground))
                    item.Background = Convert.ToUInt32(ColorTranslator.ToOle(sItem.Background))
                    item.Bold = sItem.Bold
                End If
            Next
        End Sub

        ''' <summary>
        ''' Snapshot of the current editor settings under the fixed name "default"; the size goes
        ''' through ToString and Single.Parse, so it round-trips within one culture.
        ''' </summary>
        Public Shared Function DeSerializeFromApplication() As StyleSchema
            Dim style As New StyleSchema("default")
            Dim fName As String = _ApplicationObjects.DTE.Properties("FontsAndColors", "TextEditor").Item("FontFamily").Value.ToString()
            Dim fSize As Single = Single.Parse(_ApplicationObjects.DTE.Properties("FontsAndColors", "TextEditor").Item("FontSize").Value.ToString())
            style.Font = New Font(fName, fSize)

            Dim item As ColorableItems
            Dim propStyleItems As [Property] = _ApplicationObjects.DTE.Properties("FontsAndColors", "TextEditor").Item("FontsAndColorsItems")

            For Each item In CType(propStyleItems.Object, FontsAndColorsItems)
                ' Each IDE colour is converted from its OLE value by the StyleItem constructor.
                style.StyleItems.Add(New StyleItem(item.Name, item.Foreground, item.Background, item.Bold))
            Next
            Return style
        End Function

        Private _font As Font
        Private _styleItems As StyleItemCollection
        Private _name As String

        Public Property Font() As Font
            Get
                Return _font
            End Get
            Set(ByVal Value As Font)
                _font = Value
            End Set
        End Property

        Public Property StyleItems() As StyleItemCollection
            Get
                Return _styleItems
            End Get
            Set(ByVal Value As StyleItemCollection)
                _styleItems = Value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal Value As String)
                _name = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One named colourable entry. Colours are kept as Color; XML holds HTML strings and the IDE
    ''' holds OLE values.
    ''' </summary>
    Public Class StyleItem

        ''' <summary>
        ''' Used by DeSerializeFromXml, which fills the properties one by one.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Convert.ToInt32 throws OverflowException for a value above &amp;H7FFFFFFF, so only
        ''' values within Int32 range become colours.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal foreground As UInteger, ByVal background As UInteger, ByVal bold As Boolean)
            Me.Name = name
            Me.Foreground = ColorTranslator.FromOle(Convert.ToInt32(foreground))
            Me.Background = ColorTranslator.FromOle(Convert.ToInt32(background))
            Me.Bold = bold
        End Sub

        Public Shared Function DeSerializeFromXml(ByVal node As XmlNode) As StyleItem
            Dim item As New StyleItem
            ' Read outside the Try, so the error message can name the item.
            item.Name = node.Attributes("name").Value
            ' The first bad attribute stops parsing, and the item is reported by its name.
            Try
                item.Foreground = ColorTranslator.FromHtml(node.Attributes("foreground").Value)
                item.Background = ColorTranslator.FromHtml(node.Attributes("background").Value)
                item.Bold = Boolean.Parse(node.Attributes("bold").Value)
            Catch ex As Exception
                Throw New FormatException("The colours of " & item.Name & " cannot be read: " & ex.Message, ex)
            End Try
            Return item
        End Function

        Public Sub SerializeToXml(ByVal writer As XmlTextWriter)
            writer.WriteStartElement("FontColorItem")
            writer.WriteAttributeString("name", Name)
            writer.WriteAttributeString("foreground", ColorTranslator.ToHtml(Foreground))
            writer.WriteAttributeString("background", ColorTranslator.ToHtml(Background))
            writer.WriteAttributeString("bold", Bold.ToString())
            writer.WriteEndElement()
        End Sub

        Private _foreground As Color
        Private _background As Color
        Private _bold As Boolean
        Private _name As String

        Public Property Background() As Color
            Get
                Return _background
            End Get
            Set(ByVal Value As Color)
                _background = Value
            End Set
        End Property

        Public Property Bold() As Boolean
            Get
                Return _bold
            End Get
            Set(ByVal Value As Boolean)
                _bold = Value
            End Set
        End Property

        Public Property Foreground() As Color
            Get
                Return _foreground
            End Get
            Set(ByVal Value As Color)
                _foreground = Value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal Value As String)
                _name = Value
            End Set
        End Property
    End Class

    ' Wrap Win32 Window Handle
    Public Class WinWrapper
        Implements IWin32Window

        ''' <summary>
        ''' Read on every call, so it follows the current main window of whatever DTE holds at that
        ''' moment.
        ''' </summary>
        Public ReadOnly Property Handle() As IntPtr Implements IWin32Window.Handle
            Get
                Return _ApplicationObjects.DTE.MainWindow.HWnd
            End Get
        End Property
    End Class
End Module
End Namespace
