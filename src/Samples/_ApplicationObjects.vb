' Holds the macros' DTE2 object, kept separately for each context by ContextStatic.
Imports System
Imports EnvDTE
Imports EnvDTE80


Namespace Samples
Public Module _ApplicationObjects

    <System.ContextStatic()> _
    Public DTE As EnvDTE80.DTE2


End Module
End Namespace
