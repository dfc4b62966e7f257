Option Explicit On
'==Update the onclick and/or toolclick update to add this argument
'      frm.Show (New clsModelessDialog(hWnd))

''' <summary>
''' Wraps a raw window handle as an IWin32Window so that Form.Show can take ArcMap's main window as
''' its owner.
''' </summary>
Public Class clsModelessDialog
    Implements System.Windows.Forms.IWin32Window

    Private hwnd As System.IntPtr

    Public ReadOnly Property Handle() As System.IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return hwnd
        End Get
    End Property

    Public Sub New(ByVal handle As System.IntPtr)
        hwnd = handle
    End Sub
    ''' <summary>
    ''' Overload for a 32-bit handle value, which is widened to IntPtr.
    ''' </summary>
    Public Sub New(ByVal handle As Integer)
        hwnd = handle
    End Sub

End Class
