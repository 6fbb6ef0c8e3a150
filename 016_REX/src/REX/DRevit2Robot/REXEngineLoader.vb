Option Compare Text

Imports REX.Common

Namespace REX.DRevit2Robot
    ''' <summary>
    ''' Class wrapping the loading of engine for Robot. To be used by Inventor, Revit, etc
    ''' </summary>
    Public Class REXEngineLoader

        'Init
        Public EngineLoaded As Boolean = False
        Public RevitContext As Autodesk.REX.Common.REXContext = Nothing
        Public RobotContext As Autodesk.REX.Common.REXContext = Nothing
        Public Env As Autodesk.REX.Common.REXEnvironment = Nothing


        ''' <summary>
        ''' Loads once per object. EngineLoaded turns True only when Env.LoadEngine succeeds, so
        ''' after a failure the next call builds new contexts and tries again.
        ''' </summary>
        Public Sub LoadEngine()
            'Load Robot structural analysis
            If Me.EngineLoaded = False Then

                Me.RevitContext = ProgressState.ProgressContext.Context

                Me.RobotContext = New Autodesk.REX.Common.REXContext(Me.RevitContext)
                ' The run context is set before the engine is loaded into it.
                REXController.SetRunContext(Me.RobotContext, "Robot")

                Env = New Autodesk.REX.Common.REXEnvironment
                If (Env.LoadEngine(Me.RobotContext)) Then
                    Me.EngineLoaded = True
                End If
            End If

        End Sub



    End Class
End Namespace
