' Holds the per-context IDE automation object that the macros call.
Imports EnvDTE
Imports EnvDTE80

Namespace QuickRouteMacros
Public Module _ApplicationObjects
    <ContextStatic()> Public DTE As DTE2
End Module
End Namespace
