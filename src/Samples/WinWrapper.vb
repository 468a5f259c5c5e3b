' Exposes the IDE main window handle as an IWin32Window so that Windows Forms dialogs can use it
' as their owner.
Namespace Samples
Public Class WinWrapper
    Implements System.Windows.Forms.IWin32Window

    Public ReadOnly Property Handle() As System.IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return (DTE.MainWindow.HWnd)
        End Get
    End Property
End Class
End Namespace
