Namespace REX.DRevit2Robot
Partial Public Class RevitI32Window
    ''' <summary>
    ''' The window that the handle stands for (the host's main window).
    ''' </summary>
    Public Sub SetHandle(ByVal windowHandle As IntPtr)
        m_WindowHandle = windowHandle
    End Sub
End Class
End Namespace
