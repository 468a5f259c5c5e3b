Imports Microsoft.Win32

' The IDE stand-in's options pages (DTE.Properties(category, page)) and the text editor's colorable
' items. Each value is kept in the current user's registry under DTE.RegistryRoot\Options\<category>\
' <page>, so it persists from run to run; each change is recorded with Ide.Setting.
Partial Public Class Properties
    Implements EnvDTE.Properties

    Friend ReadOnly Key As String, Title As String
    Private ReadOnly list As New List(Of [Property])

    Private Sub New(ByVal category As String, ByVal page As String, ByVal ParamArray defaults As Object())
        Key = RegistryRoot & "\Options\" & category & "\" & page
        Title = category & " " & page
        For i As Integer = 0 To defaults.Length - 1 Step 2
            list.Add(New [Property](Me, CStr(defaults(i)), defaults(i + 1)))
        Next
    End Sub

    ''' <summary>A stored value, or the default when none is stored yet.</summary>
    Friend Shared Function Read(ByVal key As String, ByVal name As String, ByVal [default] As Object) As Object
        Using k As RegistryKey = Registry.CurrentUser.OpenSubKey(key)
            Dim stored As Object = If(k Is Nothing, Nothing, k.GetValue(name))
            Return If(stored Is Nothing, [default], Convert.ChangeType(stored, [default].GetType(), Globalization.CultureInfo.InvariantCulture))
        End Using
    End Function

    ''' <summary>Stores a value converted to the default's type, recorded when it changes.</summary>
    Friend Shared Sub Write(ByVal key As String, ByVal name As String, ByVal [default] As Object, ByVal value As Object, ByVal setting As String)
        value = Convert.ChangeType(value, [default].GetType(), Globalization.CultureInfo.InvariantCulture)
        If Equals(value, Read(key, name, [default])) Then Return
        Using k As RegistryKey = Registry.CurrentUser.CreateSubKey(key)
            k.SetValue(name, Convert.ToString(value, Globalization.CultureInfo.InvariantCulture))
        End Using
        Ide.Setting(setting, value)
    End Sub

    ''' <summary>A property by name or by 1-based index.</summary>
    Public Function [Item](ByVal index As Object) As EnvDTE.Property Implements EnvDTE.Properties.[Item]
        Dim found As [Property] = If(TypeOf index Is String, list.FirstOrDefault(Function(p) String.Equals(p.Name, CStr(index), StringComparison.OrdinalIgnoreCase)), list.ElementAtOrDefault(CInt(index) - 1))
        If found Is Nothing Then Throw New ArgumentException("The parameter is incorrect.")
        Return found
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.Properties.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Return list.GetEnumerator()
    End Function

    Public ReadOnly Property Application() As Object Implements EnvDTE.Properties.Application
        Get
            ' Throws here, while the real Application gives the top-level DTE object; the DTE
            ' property below does return it.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Parent]() As Object Implements EnvDTE.Properties.[Parent]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Count]() As Integer Implements EnvDTE.Properties.[Count]
        Get
            Return list.Count
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.Properties.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

End Class

Public Class [Property]
    Implements EnvDTE.Property

    Private ReadOnly page As Properties, propName As String, [default] As Object

    Friend Sub New(ByVal page As Properties, ByVal name As String, ByVal [default] As Object)
        Me.page = page
        propName = name
        Me.default = [default]
    End Sub

    Public Sub let_Value(ByVal lppvReturn As Object) Implements EnvDTE.Property.let_Value
        Value = lppvReturn
    End Sub

    ''' <summary>The stored value; FontsAndColorsItems gives the page's colorable items.</summary>
    Public Property Value() As Object Implements EnvDTE.Property.Value
        Get
            If [default] Is Nothing Then Return New FontsAndColorsItems(page.Key)
            Return Properties.Read(page.Key, propName, [default])
        End Get
        Set(ByVal value As Object)
            If [default] Is Nothing Then Throw New InvalidOperationException("The property is read-only.")
            Properties.Write(page.Key, propName, [default], value, page.Title & " " & propName)
        End Set
    End Property

    Public Property IndexedValue(ByVal Index1 As Object, Optional ByVal Index2 As Object = Nothing, Optional ByVal Index3 As Object = Nothing, Optional ByVal Index4 As Object = Nothing) As Object Implements EnvDTE.Property.IndexedValue
        Get
            ' Throws on every call, unlike the real IndexedValue; with NumIndices fixed at 0 here,
            ' no option in this stub is indexed.
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Object)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property NumIndices() As Short Implements EnvDTE.Property.NumIndices
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property Application() As Object Implements EnvDTE.Property.Application
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Parent]() As EnvDTE.Properties Implements EnvDTE.Property.[Parent]
        Get
            Return page
        End Get
    End Property

    Public ReadOnly Property [Name]() As String Implements EnvDTE.Property.[Name]
        Get
            Return propName
        End Get
    End Property

    Public ReadOnly Property Collection() As EnvDTE.Properties Implements EnvDTE.Property.Collection
        Get
            Return page
        End Get
    End Property

    Public Property [Object]() As Object Implements EnvDTE.Property.[Object]
        Get
            Return Value
        End Get
        Set(ByVal value As Object)
            Me.Value = value
        End Set
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.Property.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

End Class

''' <summary>The text editor's colorable items, in the editor's order; Item is the default member.</summary>
<Reflection.DefaultMember("Item")>
Public Class FontsAndColorsItems
    Implements EnvDTE.FontsAndColorsItems

    ' Name, foreground and background (OLE colours, &H00BBGGRR) as a new user has them.
    Private Shared ReadOnly defaults As Object(,) = {{"Plain Text", &H0UI, &HFFFFFFUI}, {"Selected Text", &HFFFFFFUI, &HFF9933UI},
        {"Line Numbers", &HAF912BUI, &HFFFFFFUI}, {"Comment", &H8000UI, &HFFFFFFUI}, {"Keyword", &HFF0000UI, &HFFFFFFUI},
        {"String", &H1515A3UI, &HFFFFFFUI}, {"Number", &H0UI, &HFFFFFFUI}, {"Identifier", &H0UI, &HFFFFFFUI},
        {"Preprocessor Keyword", &HFF0000UI, &HFFFFFFUI}, {"User Types", &HAF912BUI, &HFFFFFFUI}, {"XML Doc Comment", &H808080UI, &HFFFFFFUI}}
    Private ReadOnly list As New List(Of ColorableItems)

    Friend Sub New(ByVal key As String)
        For i As Integer = 0 To defaults.GetLength(0) - 1
            ' Only the eleven colorable items of the table exist, each with those fixed defaults,
            ' so Count is always 11, while the real Text Editor page lists many more items.
            list.Add(New ColorableItems(key, CStr(defaults(i, 0)), CUInt(defaults(i, 1)), CUInt(defaults(i, 2))))
        Next
    End Sub

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.FontsAndColorsItems.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Return list.GetEnumerator()
    End Function

    ''' <summary>An item by name or by 1-based index.</summary>
    Public Function [Item](ByVal index As Object) As EnvDTE.ColorableItems Implements EnvDTE.FontsAndColorsItems.[Item]
        Dim found As ColorableItems = If(TypeOf index Is String, list.FirstOrDefault(Function(c) c.Name = CStr(index)), list.ElementAtOrDefault(CInt(index) - 1))
        ' An unknown name gives Nothing, which the style macros skip; an index out of range throws.
        If found Is Nothing AndAlso Not TypeOf index Is String Then Throw New ArgumentException("The parameter is incorrect.")
        Return found
    End Function

    Public ReadOnly Property [Count]() As Integer Implements EnvDTE.FontsAndColorsItems.[Count]
        Get
            Return list.Count
        End Get
    End Property

End Class

Public Class ColorableItems
    Implements EnvDTE.ColorableItems

    Private ReadOnly key As String, itemName As String, fore As UInteger, back As UInteger

    Friend Sub New(ByVal pageKey As String, ByVal name As String, ByVal fore As UInteger, ByVal back As UInteger)
        key = pageKey & "\Items"
        itemName = name
        Me.fore = fore
        Me.back = back
    End Sub

    Private Sub Store(ByVal part As String, ByVal [default] As Object, ByVal value As Object)
        Properties.Write(key, itemName & " " & part, [default], value, "FontsAndColors TextEditor " & itemName & " " & part)
    End Sub

    Public ReadOnly Property [Name]() As String Implements EnvDTE.ColorableItems.[Name]
        Get
            Return itemName
        End Get
    End Property

    Public Property Foreground() As UInteger Implements EnvDTE.ColorableItems.Foreground
        Get
            Return CUInt(Properties.Read(key, itemName & " Foreground", fore))
        End Get
        Set(ByVal value As UInteger)
            Store("Foreground", fore, value)
        End Set
    End Property

    Public Property Background() As UInteger Implements EnvDTE.ColorableItems.Background
        Get
            Return CUInt(Properties.Read(key, itemName & " Background", back))
        End Get
        Set(ByVal value As UInteger)
            Store("Background", back, value)
        End Set
    End Property

    Public Property Bold() As Boolean Implements EnvDTE.ColorableItems.Bold
        Get
            Return CBool(Properties.Read(key, itemName & " Bold", False))
        End Get
        Set(ByVal value As Boolean)
            Store("Bold", False, value)
        End Set
    End Property

End Class
