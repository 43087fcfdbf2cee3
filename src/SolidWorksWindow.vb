''' <summary>
''' Wraps the application's frame window handle, so that the frame can own a dialog shown with
''' Form.Show.
''' </summary>
Public Class SolidWorksWindow
    Implements System.Windows.Forms.IWin32Window

    Private hWnd As IntPtr

    Public Sub New(ByVal handle As Integer)
        hWnd = New IntPtr(handle)
    End Sub

    Public ReadOnly Property Handle() As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return hWnd
        End Get
    End Property

End Class
