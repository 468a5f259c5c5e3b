Imports Microsoft.Win32

' The IDE stand-in's named window layouts: Add saves each tool window's Visible, AutoHides, Linkable
' and IsFloating under a name in the current user's registry (DTE.RegistryRoot\WindowConfigurations),
' so a layout outlives the run; Apply sets the tool windows back to it.
Public Class WindowConfigurations
    Implements EnvDTE.WindowConfigurations

    Friend Const Key As String = RegistryRoot & "\WindowConfigurations"

    Private Function Names() As String()
        Using k As RegistryKey = Registry.CurrentUser.OpenSubKey(Key)
            Return If(k Is Nothing, New String() {}, k.GetValueNames())
        End Using
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.WindowConfigurations.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Return Names().Select(Function(n) New WindowConfiguration(n)).GetEnumerator()
    End Function

    ''' <summary>A saved layout by name or by 1-based index.</summary>
    Public Function [Item](ByVal index As Object) As EnvDTE.WindowConfiguration Implements EnvDTE.WindowConfigurations.[Item]
        Dim found As String = If(TypeOf index Is String, Names().FirstOrDefault(Function(n) n = CStr(index)), Names().ElementAtOrDefault(CInt(index) - 1))
        If found Is Nothing Then Throw New ArgumentException("The parameter is incorrect.")
        Return New WindowConfiguration(found)
    End Function

    ''' <summary>Saves the current layout under the name, replacing one saved before under it.</summary>
    Public Function Add(ByVal [Name] As String) As EnvDTE.WindowConfiguration Implements EnvDTE.WindowConfigurations.Add
        Dim config As New WindowConfiguration([Name])
        config.Update()
        Return config
    End Function

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.WindowConfigurations.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    Public ReadOnly Property [Parent]() As EnvDTE.DTE Implements EnvDTE.WindowConfigurations.[Parent]
        Get
            Return Ide.Dte
        End Get
    End Property

    Public ReadOnly Property [Count]() As Integer Implements EnvDTE.WindowConfigurations.[Count]
        Get
            Return Names().Length
        End Get
    End Property

    Public ReadOnly Property ActiveConfigurationName() As String Implements EnvDTE.WindowConfigurations.ActiveConfigurationName
        Get
            ' ActiveConfigurationName throws in this stub, unlike Visual Studio, where it gives
            ' the name of the window layout in use.
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class WindowConfiguration
    Implements EnvDTE.WindowConfiguration

    Private ReadOnly configName As String

    Friend Sub New(ByVal name As String)
        configName = name
    End Sub

    Private Shared Function ToolWindows() As IEnumerable(Of Window)
        Return Ide.WindowList.Where(Function(w) w.DocumentWindow Is Nothing)
    End Function

    ''' <summary>Sets each tool window saved in the layout back as it was saved.</summary>
    Public Sub Apply(Optional ByVal FromCustomViews As Boolean = True) Implements EnvDTE.WindowConfiguration.Apply
        Dim saved As String
        Using k As RegistryKey = Registry.CurrentUser.OpenSubKey(WindowConfigurations.Key)
            saved = CStr(k.GetValue(configName))
        End Using
        For Each line As String In saved.Split(ChrW(10))
            Dim parts As String() = line.Split("="c)
            Dim win As Window = ToolWindows().FirstOrDefault(Function(w) w.Caption = parts(0))
            If win Is Nothing Then Continue For
            win.Visible = parts(1)(0) = "1"c
            win.AutoHides = parts(1)(1) = "1"c
            win.Linkable = parts(1)(2) = "1"c
            win.IsFloating = parts(1)(3) = "1"c
        Next
    End Sub

    Public Sub [Delete]() Implements EnvDTE.WindowConfiguration.[Delete]
        ' Delete throws in this stub, unlike Visual Studio, where it removes the named window
        ' layout.
        Throw New NotImplementedException()
    End Sub

    ''' <summary>Saves the tool windows' current layout under this name, one "caption=VALF" line each.</summary>
    Public Sub Update() Implements EnvDTE.WindowConfiguration.Update
        Dim bit As Func(Of Boolean, String) = Function(b) If(b, "1", "0")
        Using k As RegistryKey = Registry.CurrentUser.CreateSubKey(WindowConfigurations.Key)
            k.SetValue(configName, String.Join(ChrW(10), ToolWindows().Select(Function(w) w.Caption & "=" & bit(w.Visible) & bit(w.AutoHides) & bit(w.Linkable) & bit(w.IsFloating))))
        End Using
    End Sub

    Public ReadOnly Property [Name]() As String Implements EnvDTE.WindowConfiguration.[Name]
        Get
            Return configName
        End Get
    End Property

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.WindowConfiguration.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    Public ReadOnly Property Collection() As EnvDTE.WindowConfigurations Implements EnvDTE.WindowConfiguration.Collection
        Get
            Return Ide.WindowConfigurations
        End Get
    End Property

End Class
