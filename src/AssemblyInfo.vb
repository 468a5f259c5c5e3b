Imports System
Imports System.Reflection
Imports System.Runtime.InteropServices

' Information about this assembly is defined by the following set 
' of attributes. Change these attribute values to modify the 
' information associated with an assembly.

' Review the values of the assembly attributes

<Assembly: AssemblyTitle("")> 
<Assembly: AssemblyDescription("")> 
<Assembly: AssemblyCompany("")> 
<Assembly: AssemblyProduct("VBAssembly")> 
<Assembly: AssemblyCopyright("Copyright ©  2001")> 
<Assembly: AssemblyTrademark("")> 

<Assembly: CLSCompliant(True)> 

'The following GUID is for the ID of the typelib if this project is exposed to COM
<Assembly: Guid("0BAC4F35-10BE-4AAF-B16A-8F8B86426BFB")> 
