''' <summary>
''' Presents a raw window handle as an IWin32Window, so InitHUB can turn a numeric owner into a
''' window that owns the HUB; the handle is stored and returned unchanged.
''' </summary>
Public Class WindowWrapper
    Implements System.Windows.Forms.IWin32Window

    Private _hWnd As IntPtr

    Public Sub New(ByVal handle As IntPtr)
        _hWnd = handle
    End Sub

    Public ReadOnly Property Handle() As System.IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return _hWnd
        End Get
    End Property


End Class
