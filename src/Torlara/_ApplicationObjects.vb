' Holds the IDE automation object shared by all style operations.
Imports EnvDTE
Imports EnvDTE80
Imports System.Enum
Imports Microsoft.Vsa

Namespace Torlara
Public Module _ApplicationObjects
    <ContextStatic()> Public DTE As DTE2
End Module
End Namespace
