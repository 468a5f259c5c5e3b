' Holds the environment's DTE object, which _Startup.Startup sets and ShutdownHelper releases.
Option Strict Off
Option Explicit On

Namespace RunMacros
Public Module _ApplicationObjects
#Region "Global environment DTE object"
    <System.ContextStatic()> Public DTE As EnvDTE._DTE
#End Region
End Module
End Namespace
