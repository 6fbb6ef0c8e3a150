' Revit external command that hands control to a REX application and turns its outcome into a
' Revit Result. It packs the command data, element set and incoming message into a REXContext,
' loads the engine, then creates and shows the application. The message goes in through
' Product.Data and is read back after Show, so text set inside the application reaches Revit.
Option Compare Text
Imports Autodesk.REX.Common
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

Namespace REX.DRevit2Robot

    <TransactionAttribute(TransactionMode.Automatic), RegenerationAttribute(RegenerationOption.Manual)> _
    Public Class DirectRevitAccess
        Implements IExternalCommand

        Private RexApplication As Application

        Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
            Try
                RexApplication = New Application


                Dim Ctxt As New REXContext
                Ctxt.Control.Mode = REXMode.REX_CONTROLLED
                Ctxt.Control.ControlMode = REXControlMode.REX_CLOSE_ON_HIDE
                Ctxt.Control.Parent = Nothing
                Ctxt.Product.Type = REXInterfaceType.REX_INTERFACE_REVIT
                Ctxt.Product.Objects.Add("ExternalCommandData", commandData)
                Ctxt.Product.Objects.Add("Elements", elements)

                Ctxt.Product.Data.Add("Message", message)


                Dim Env As New REXEnvironment("2011")
                If Env.LoadEngine(Ctxt) Then
                    If RexApplication.Create(Ctxt) Then
                        RexApplication.Show()
                        ' Show has returned by now, so this picks up any message the application
                        ' wrote during its run.
                        Ctxt.Product.Data.TryGetValue("Message", message)
                        ' HALT maps to Cancelled and IMMEDIATE_EXIT to Failed; any other extension
                        ' result counts as Succeeded.
                        If (Ctxt.Extension.Result = REXResultType.REX_RESULT_HALT) Then
                            Return Result.Cancelled
                        ElseIf (Ctxt.Extension.Result = REXResultType.REX_RESULT_IMMEDIATE_EXIT) Then
                            Return Result.Failed
                        Else
                            Return Result.Succeeded
                        End If
                    Else
                        ' Create refused the context, so the application is never shown.
                        Return Result.Failed
                    End If
                Else
                    message = Err.Description
                    Return Result.Failed
                End If

            Catch ex As Exception
                'Error en la creación del producto
                message = Err.Description
                Return Result.Failed
            End Try

        End Function
    End Class

End Namespace
