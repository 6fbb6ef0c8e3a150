Namespace RevitRobotLogging

    ''' <summary>
    ''' The error list of the engine that the log writes to, and the names the callers use for a
    ''' message, a new log and showing it.
    ''' </summary>
    Partial Class ErrorLogger

        ''' <summary>
        ''' Takes the engine's error list of the current context once it is there; stays Nothing
        ''' without a context.
        ''' </summary>
        Private Sub EnsureErrors()
            If Me.Errors IsNot Nothing Then Return
            If ProgressState.ProgressContext.Context Is Nothing Then Return
            Me.Errors = TryCast(ProgressState.ProgressContext.Context.Engine.System.Errors, Autodesk.REX.Common.IREXSystemErrors3)
        End Sub

        Public Sub AddMessage(ByVal sText As String, Optional ByVal nRef As Integer = 0)
            Me.WriteMessage(sText, nRef)
        End Sub

        Public Sub LogMsg(ByVal sText As String, Optional ByVal nRef As Integer = 0)
            Me.WriteMessage(sText, nRef)
        End Sub

        ''' <summary>
        ''' Starts a log of its own: the earlier entries and the context go.
        ''' </summary>
        Public Sub BeginLog()
            Me.ClearErrors()
            Me.ClearContext()
        End Sub

        Public Sub ShowLog()
            Me.ShowErrors()
        End Sub

    End Class

End Namespace
