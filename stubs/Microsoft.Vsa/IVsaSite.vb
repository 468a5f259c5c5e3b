' Stand-in for Microsoft.Vsa, which no package serves: the site interface through which the IDE
' hands a macro project its global objects and event sources, with the two members the macro
' projects' _Startup classes call.
Namespace Microsoft.Vsa
    Public Interface IVsaSite
        Function GetGlobalInstance(ByVal name As String) As Object
        Function GetEventSourceInstance(ByVal itemName As String, ByVal eventSourceName As String) As Object
    End Interface
End Namespace
