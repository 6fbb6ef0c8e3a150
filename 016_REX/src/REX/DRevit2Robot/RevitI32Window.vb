' Exposes the private m_WindowHandle field through IWin32Window.Handle, the form WinForms accepts
' as a dialog owner.
Imports Autodesk.Revit.UI
Imports System.Windows.Forms


Namespace REX.DRevit2Robot
Public Class RevitI32Window
    Implements System.Windows.Forms.IWin32Window
    Private m_WindowHandle As IntPtr
    Public ReadOnly Property Handle() As System.IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return m_WindowHandle
        End Get
    End Property
End Class
End Namespace
