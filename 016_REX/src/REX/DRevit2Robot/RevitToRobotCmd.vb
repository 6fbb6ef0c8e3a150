' Revit external command that asks the user how to exchange data and runs one of four executors:
' SendToRobotFile, SendToRobot, UpdateFromRobotFile or UpdateFromRobot. It first prepares the
' shared ExchangeBridge with the journal, command data, error log and logger. Next it shows a raw
' choice dialog and, when that dialog asks for it, a second selection dialog. Each dialog is shown
' with the Revit window as owner; if that throws, the dialog is shown again with no owner, and
' each failure is logged. The executor's Execute result is returned, or Failed when nothing is
' accepted or both show attempts fail.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB

Namespace REX.DRevit2Robot
Public Class RevitToRobotCmd
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal Elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim rawCmdsDlg As RawRevitToRobotCmds

        ' The result starts as Failed, so Cancel, a double show failure or any other path that
        ' skips an executor reports failure. message is passed ByRef to the executor so its text
        ' reaches Revit.
        Dim revitToRobofarmCmdRetval As Autodesk.Revit.UI.Result = Autodesk.Revit.UI.Result.Failed

        ' Initialize all existing REX Assemblies and register their resources
        Dim rexAss As New REX.Common.Engine.Support.REXAssemblies
        rexAss.Initialize()

        RevitRobotExchange.ExchangeBridge.Journal.SetCommandData(commandData)

        ' The catch blocks below log through ExchangeBridge.Logger, so both loggers are assigned
        ' before the first ShowDialog.
        RevitRobotExchange.ExchangeBridge.ErrorLog = New RevitRobotLogging.ErrorLogger()
        RevitRobotExchange.ExchangeBridge.Logger = New REX.Common.REXLogger

        rawCmdsDlg = New RawRevitToRobotCmds()

        RevitRobotExchange.ExchangeBridge.SetCommandData(commandData)

        Dim dlgResult As System.Windows.Forms.DialogResult
        Dim errorInShowDialog As Boolean

        If Not rawCmdsDlg Is Nothing Then

            RevitSections.SectionLoader.UpdateRevitWindow()

            Try
                ' The dialog is modal and owned by the Revit window. If this throws, the handles
                ' of that window and of the process main window are logged in hex together with
                ' the process name.
                dlgResult = rawCmdsDlg.ShowDialog(RevitSections.SectionLoader.RevitWindow)
                errorInShowDialog = False
            Catch ex As Exception
                errorInShowDialog = True
                Dim message1 As String = "ShowDialog exception!"
                message1 &= String.Format("CtxWindowHandle: {0:X}; ", RevitSections.SectionLoader.RevitWindow.Handle)
                message1 &= String.Format("CPWindowHandle: {0:X}; ", System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle)
                message1 &= String.Format("CPName: {0};", System.Diagnostics.Process.GetCurrentProcess.ProcessName)


                RevitRobotExchange.ExchangeBridge.Logger.Log(REX.Common.REXLogger.Level.lvCRITICAL, _
                message1, ex)

            End Try

            ' Fallback: show the same dialog with no owner. If this also throws, errorInShowDialog
            ' stays True and only disposal and the final window update follow.
            If errorInShowDialog = True Then
                Try
                    dlgResult = rawCmdsDlg.ShowDialog()
                    errorInShowDialog = False
                Catch ex As Exception
                    errorInShowDialog = True
                    Dim message2 As String = "ShowDialog exception!"
                    message2 &= String.Format("CtxWindowHandle: {0:X};", RevitSections.SectionLoader.RevitWindow.Handle)
                    message2 &= String.Format("CPWindowHandle: {0:X};", System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle)
                    message2 &= String.Format("CPName: {0};", System.Diagnostics.Process.GetCurrentProcess.ProcessName)


                    RevitRobotExchange.ExchangeBridge.Logger.Log(REX.Common.REXLogger.Level.lvCRITICAL, _
                    message2, ex)

                End Try

            End If


            If Not errorInShowDialog Then

                ' showNiceDlg decides whether the choice comes from a second RevitToRobotCmds
                ' dialog or directly from the raw dialog's own controls. On this branch the raw
                ' dialog's DialogResult is not consulted.
                If (rawCmdsDlg.showNiceDlg) Then

                    Dim stSelectionDlg As RevitToRobotCmds = New RevitToRobotCmds()

                    If (Not (stSelectionDlg) Is Nothing) Then
                        RevitSections.SectionLoader.UpdateRevitWindow()


                        Dim dr As System.Windows.Forms.DialogResult

                        ' Reset so the second dialog's owner-then-no-owner attempts start clean;
                        ' this follows the same two-attempt pattern as the raw dialog.
                        errorInShowDialog = False
                        Try

                            dr = stSelectionDlg.ShowDialog(RevitSections.SectionLoader.RevitWindow)
                            errorInShowDialog = False
                        Catch ex As Exception
                            errorInShowDialog = True
                            Dim message3 As String = "ShowDialog exception!"
                            message3 &= String.Format("CtxWindowHandle: {0:X}; ", RevitSections.SectionLoader.RevitWindow.Handle)
                            message3 &= String.Format("CPWindowHandle: {0:X}; ", System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle)
                            message3 &= String.Format("CPName: {0};", System.Diagnostics.Process.GetCurrentProcess.ProcessName)
                            RevitRobotExchange.ExchangeBridge.Logger.Log(REX.Common.REXLogger.Level.lvCRITICAL, _
                            message3, ex)

                        End Try

                        If errorInShowDialog = True Then
                            Try
                                dr = stSelectionDlg.ShowDialog()
                                errorInShowDialog = False
                            Catch ex As Exception
                                errorInShowDialog = True
                                Dim message4 As String = "ShowDialog exception!"
                                message4 &= String.Format("CtxWindowHandle: {0:X};", RevitSections.SectionLoader.RevitWindow.Handle)
                                message4 &= String.Format("CPWindowHandle: {0:X};", System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle)
                                message4 &= String.Format("CPName: {0};", System.Diagnostics.Process.GetCurrentProcess.ProcessName)
                                RevitRobotExchange.ExchangeBridge.Logger.Log(REX.Common.REXLogger.Level.lvCRITICAL, _
                                message4, ex)
                            End Try

                        End If

                        If errorInShowDialog = False Then
                            ' Only OK runs an executor; any other result leaves the Failed
                            ' default.
                            If (dr = System.Windows.Forms.DialogResult.OK) Then
                                RevitSections.SectionLoader.UpdateRevitWindow()

                                ' isSend chooses send versus update, and isToFile chooses the file
                                ' variant. True/True gives SendToRobotFile, True/False
                                ' SendToRobot, False/True UpdateFromRobotFile and False/False
                                ' UpdateFromRobot.
                                If (stSelectionDlg.isSend = True) Then
                                    If stSelectionDlg.isToFile Then

                                        Dim srf As New SendToRobotFile
                                        revitToRobofarmCmdRetval = srf.Execute(commandData, message, Elements)

                                    Else

                                        Dim th_Send As New SendToRobot()

                                        revitToRobofarmCmdRetval = th_Send.Execute(commandData, message, Elements)


                                    End If
                                Else

                                    If stSelectionDlg.isToFile Then

                                        Dim urf As New UpdateFromRobotFile
                                        revitToRobofarmCmdRetval = urf.Execute(commandData, message, Elements)
                                    Else

                                        Dim prev_Send As New UpdateFromRobot()

                                        revitToRobofarmCmdRetval = prev_Send.Execute(commandData, message, Elements)


                                    End If

                                End If

                            End If
                        End If

                        ' Disposed whatever the outcome, including when both show attempts failed.
                        stSelectionDlg.Dispose()
                    End If

                Else

                    ' Raw-dialog path: RadioButtonSend.Checked plays the role of isSend, with the
                    ' same four-way mapping to executors.
                    If (dlgResult = System.Windows.Forms.DialogResult.OK) Then
                        RevitSections.SectionLoader.UpdateRevitWindow()
                        If rawCmdsDlg.RadioButtonSend.Checked Then
                            If rawCmdsDlg.isToFile Then
                                Dim send_Rob_file As New SendToRobotFile
                                revitToRobofarmCmdRetval = send_Rob_file.Execute(commandData, message, Elements)

                            Else

                                Dim prev_Send As New SendToRobot()
                                revitToRobofarmCmdRetval = prev_Send.Execute(commandData, message, Elements)

                            End If

                        Else
                            If rawCmdsDlg.isToFile Then

                                Dim urf As New UpdateFromRobotFile

                                revitToRobofarmCmdRetval = urf.Execute(commandData, message, Elements)

                            Else

                                Dim previ_Send As New UpdateFromRobot()

                                revitToRobofarmCmdRetval = previ_Send.Execute(commandData, message, Elements)

                            End If


                        End If
                    End If

                End If
            End If

            ' Disposed once the dialogs are done and after any executor has returned.
            rawCmdsDlg.Dispose()

            RevitSections.SectionLoader.UpdateRevitWindow()
        End If


        Return revitToRobofarmCmdRetval

    End Function

End Class
End Namespace
