' Shared DTE2 field for the macros, one value per context through ContextStatic.
Imports EnvDTE
Imports EnvDTE80

Namespace Valve
Public Module _ApplicationObjects
    <ContextStatic()> Public DTE As DTE2
End Module
End Namespace
