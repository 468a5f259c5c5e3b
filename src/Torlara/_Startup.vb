Namespace Torlara
''' <summary>
''' Host for the macro code: it takes the site, sets DTE on Startup and clears it on Shutdown.
''' </summary>
Public Class _Startup
    Public m_pSite As Microsoft.Vsa.IVsaSite

    Public Sub SetSite(ByVal o As Microsoft.Vsa.IVsaSite)
        m_pSite = o
    End Sub

    Public Sub Startup()
        _ApplicationObjects.DTE = CType(m_pSite.GetGlobalInstance("DTE"), EnvDTE._DTE)
    End Sub

    Public Sub Shutdown()
        m_pSite = Nothing
        _ApplicationObjects.DTE = Nothing
    End Sub
End Class
End Namespace
