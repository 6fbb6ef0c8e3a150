' Loads a standard extension by module name, makes sure the Robot engine is loaded through the
' shared exchange bridge's engine loader, and then creates the extension against that loader's
' Robot context. For the "DReinfDesign" module, the extension's API object also supplies the
' reinforcement definition kept in iRnfDesign.
Option Compare Text

Imports REX.Common




Namespace REX.DRevit2Robot
    Public Class REXExtensionCreator

        
        Public Function CreateExtension(ByVal RexModuleName As String) As Autodesk.REX.Common.REXApplicationInstance
            Dim AppInst As Autodesk.REX.Common.REXApplicationInstance = REXAccessibility.LoadStandardExtension(RexModuleName)
            If Not AppInst Is Nothing Then
                RevitRobotExchange.ExchangeBridge.EngineLoader.LoadEngine()
                If RevitRobotExchange.ExchangeBridge.EngineLoader.EngineLoaded Then
                    If AppInst.Extension.Create(RevitRobotExchange.ExchangeBridge.EngineLoader.RobotContext) Then
                        ' Option Compare Text makes this match case-insensitive.
                        If RexModuleName = "DReinfDesign" Then
                            Dim rex0 As Global.REX.API.IExtensionAPI = REXController.QueryAPIObject(AppInst.Extension)
                            Me.iRnfDesign = rex0.Reinforcement.Definition

                        End If
                    End If
                End If
            End If
            ' The instance is returned even when engine loading or creation fails, so a
            ' non-Nothing result does not mean the extension was created, and iRnfDesign then
            ' stays Nothing.
            Return AppInst
        End Function

        Public Sub FreeExtension(ByVal AppInst As Autodesk.REX.Common.REXApplicationInstance)
            If Not AppInst Is Nothing Then
                AppInst.FreeExtension()
            End If
        End Sub

        Public iRnfDesign As Global.REX.API.Interfaces.IReinforcementDesign = Nothing

    End Class
End Namespace
