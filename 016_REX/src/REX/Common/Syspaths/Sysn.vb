Option Compare Text

' The engine's entry to the system-path library (REX.Common.Syspaths.Sysn):
' it makes the library's entry object, whose interface SyspathsBootstrap sets up.
Namespace Global.REX.Common.Syspaths

    Public Class Sysn

        Private m_Interface As syspathsLib.ISysn

        ''' <summary>
        ''' The library's entry object, made on first use; Nothing when the library cannot be made.
        ''' </summary>
        Public ReadOnly Property [Interface]() As syspathsLib.ISysn
            Get
                If m_Interface Is Nothing Then
                    Try
                        m_Interface = New syspathsLib.SysnClass()
                    Catch ex As System.Exception
                        m_Interface = Nothing
                    End Try
                End If
                Return m_Interface
            End Get
        End Property

    End Class

End Namespace
