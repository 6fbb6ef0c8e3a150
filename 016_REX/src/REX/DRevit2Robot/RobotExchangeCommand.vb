' Four Revit commands move a structural model between Revit and Robot through ExchangeBridge: two
' send the model and two update Revit from Robot. Each one captures the selection, opens the
' progress context, resets modal dialogs, sets the title and text, clears the bridge's debug flag
' and then runs the transfer. Exceptions are logged and turned into the returned message. The send
' commands then read the project name and execution result from the bridge, while the update
' commands hand their flag, message and result to Epilog. Option Compare Text makes string
' comparisons in this file case-insensitive.
Option Compare Text

Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports REX.DRevit2Robot.REX
Imports REX.Foundation
Imports REX.Foundation.Extension
Imports REX.DRevit2Robot.Sections
Imports REX.DRevit2Robot.REX.Common
Imports RevitRobotExchange
Imports ProgressState
Imports RevitSections
Imports Localization

Namespace REX.DRevit2Robot

  Public Class SendToRobot

    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As System.String, ByVal Elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result
      ' Revit application
      Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application

      ' The result starts as Failed and is replaced only after a transfer that did not throw, so
      ' any exception leaves the command reporting failure.
      Execute = Autodesk.Revit.UI.Result.Failed
      Dim CreatedUI As Boolean = True
      ' RexApplicationClosed stays True unless SendModelToRobot returns normally, and it decides
      ' below whether the message is the generic text or the project name.
      Dim RexApplicationClosed As Boolean = True
      Try
        ExchangeBridge.CaptureSelection()
        If CreatedUI Then
          ProgressContext.Open()
          SectionLoader.ResetModalDialogs()
          ProgressContext.SetTitle(LocalizedStrings.Send())
          ExchangeBridge.RevitParameters.PAR_Debug = False
          ProgressContext.SetText(LocalizedStrings.SendStructure())
          ' An empty path sends the model straight to Robot, while the file command passes a path
          ' instead.
          ExchangeBridge.SendModelToRobot("")
          RexApplicationClosed = False
        End If
      Catch ex As Exception
        ' The exception is logged at error level, and execution continues into the cleanup below
        ' instead of leaving the function.
        message = LocalizedStrings.GP()
        ExchangeBridge.Logger.Log(REXLogger.Level.lvERROR, message, ex)
      End Try
      If CreatedUI Then
        ' The progress context is closed whether or not the send threw, because this runs after
        ' the Try block.
        ProgressContext.Close()
        If RexApplicationClosed Then
          message = LocalizedStrings.GP()
        Else
          message = ExchangeBridge.GetProjectName()
          Execute = ExchangeBridge.GetExecutionResult()
        End If
        SectionLoader.ResetModalDialogs()
        If Execute = Autodesk.Revit.UI.Result.Succeeded Then
          ' The completion dialog appears only when the journal reports user interaction, so
          ' replayed journals run without it, and RexFinish runs only on success.
          If ExchangeBridge.Journal.UserInteraction() Then SectionLoader.ShowErrorDialog(LocalizedStrings.SendFinished())
          ExchangeBridge.RexFinish()
        End If
      Else
        MsgBox(LocalizedStrings.StructureNotSent(), MsgBoxStyle.Exclamation, LocalizedStrings.Title())
      End If

    End Function
  End Class

  Public Class SendToRobotFile
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As System.String, ByVal Elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result
      ' Revit application
      Dim app As Autodesk.Revit.ApplicationServices.Application

      Execute = Autodesk.Revit.UI.Result.Failed
      app = commandData.Application.Application

      Dim FileName As String
      ' A path configured in ReportLog is used directly; otherwise the user is asked for a save
      ' location, which can fill FileName through the call.
      FileName = ExchangeBridge.ReportLog

      If Trim(FileName) = "" Then ' indien nie in die config gestaan het nie
        SectionLoader.PromptSaveFile(FileName)
      End If

      ' If the path is still blank after the prompt, nothing is sent and the result stays Failed.
      If Not Trim(FileName) = "" Then
        Dim CreatedUI As Boolean = True
        Dim RexApplicationClosed As Boolean = True
        Try
          ExchangeBridge.CaptureSelection()
          If CreatedUI Then
            ProgressContext.Open()
            SectionLoader.ResetModalDialogs()
            ProgressContext.SetTitle(LocalizedStrings.Send())
            ExchangeBridge.RevitParameters.PAR_Debug = False
            ProgressContext.SetTitle(LocalizedStrings.Send())
            ProgressContext.SetText(LocalizedStrings.ExportFile())
            ' Passing a path makes the bridge export to that file instead of sending live.
            ExchangeBridge.SendModelToRobot(FileName)

            RexApplicationClosed = False
          End If
        Catch ex As Exception
          message = LocalizedStrings.GP()
          ExchangeBridge.Logger.Log(REXLogger.Level.lvERROR, message, ex)
        End Try
        If CreatedUI Then
          ProgressContext.Close()
          If RexApplicationClosed Then
            message = LocalizedStrings.GP()
          Else
            message = ExchangeBridge.GetProjectName()
            Execute = ExchangeBridge.GetExecutionResult()
            ' Unlike the live send, this command does not call RexFinish after success.
            If Execute = Autodesk.Revit.UI.Result.Succeeded AndAlso ExchangeBridge.Journal.UserInteraction() Then
              SectionLoader.ShowErrorDialog(LocalizedStrings.SendFinished())
            End If
          End If
        Else
          If ExchangeBridge.Journal.UserInteraction() Then
            MsgBox(LocalizedStrings.FileNotSaved(), MsgBoxStyle.Exclamation, LocalizedStrings.Title())
          End If
        End If
      Else
        If ExchangeBridge.Journal.UserInteraction() Then
          MsgBox(LocalizedStrings.FileNotSaved(), MsgBoxStyle.Exclamation, LocalizedStrings.Title())
        End If
      End If

    End Function
  End Class

  Partial Public Class UpdateFromRobot

    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As System.String, ByVal Elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result
      ' Revit application
      Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application

      ' The active document is passed on, so ExecuteOnDocument can also be called with an explicit
      ' application and document.
      Execute = ExecuteOnDocument(app, commandData.Application.ActiveUIDocument.Document, message, Elements)
    End Function

    Public Function ExecuteOnDocument(ByVal application As Autodesk.Revit.ApplicationServices.Application, ByVal document As Autodesk.Revit.DB.Document, ByRef message As System.String, ByVal Elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result
      ' This Failed default is passed to Epilog along with the flag and message, and Epilog's
      ' return becomes the result.
      ExecuteOnDocument = Autodesk.Revit.UI.Result.Failed
      Dim CreatedUI As Boolean = True
      Try
        ExchangeBridge.CaptureSelection()
        ' SectionsInit runs only in the update commands, before the progress context opens.
        SectionsCommon.SectionsInit()
        ProgressContext.Open()
        SectionLoader.ResetModalDialogs()
        ProgressContext.SetTitle(LocalizedStrings.Update())
        ExchangeBridge.RevitParameters.PAR_Debug = False
        ProgressContext.SetText(LocalizedStrings.Update1())
        ExchangeBridge.TransferAction("")
        ' CreatedUI is cleared only after TransferAction returns, so if any earlier step throws it
        ' is still True when handed to Epilog.
        CreatedUI = False
      Catch ex As Exception
        message = LocalizedStrings.GP()
        ExchangeBridge.Logger.Log(REXLogger.Level.lvERROR, message, ex)
      End Try
      ExecuteOnDocument = Epilog(CreatedUI, message, ExecuteOnDocument)
    End Function

  End Class

  Partial Public Class UpdateFromRobotFile

    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As System.String, ByVal Elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result
      ' Revit application
      Dim app As Autodesk.Revit.ApplicationServices.Application

      Execute = Autodesk.Revit.UI.Result.Failed
      app = commandData.Application.Application

      Dim FileName As String
      ' The path lookup matches the send-to-file command, but the prompt here is for opening an
      ' existing file.
      FileName = ExchangeBridge.ReportLog

      If Trim(FileName) = "" Then ' indien nie in die config gestaan het nie
        SectionLoader.PromptOpenFile(FileName)
      End If

      If Not Trim(FileName) = "" Then
        ' If the file does not exist, the update stops before any progress UI opens, and a warning
        ' appears only when the journal reports user interaction.
        If FileChecks.FilePathHelper.FileExists(FileName) Then
          Dim CreatedUI As Boolean = True
          Try
            ExchangeBridge.CaptureSelection()
            SectionsCommon.SectionsInit()
            ProgressContext.Open()
            SectionLoader.ResetModalDialogs()
            ProgressContext.SetTitle(LocalizedStrings.Update())
            ExchangeBridge.RevitParameters.PAR_Debug = False
            ProgressContext.SetText(LocalizedStrings.UpdateFile())
            ' Passing the path makes TransferAction work from that file, whereas the live update
            ' passes an empty string.
            ExchangeBridge.TransferAction(FileName)
            CreatedUI = False
          Catch ex As Exception
            message = LocalizedStrings.GP()
            ExchangeBridge.Logger.Log(REXLogger.Level.lvERROR, message, ex)
          End Try
          ' Only this branch takes its result from Epilog, and the missing-file and no-file
          ' branches keep Failed.
          Execute = Epilog(CreatedUI, message, Execute)
        Else
          If ExchangeBridge.Journal.UserInteraction() Then
            MsgBox(LocalizedStrings.FileNotExist(), MsgBoxStyle.Exclamation, LocalizedStrings.Title())
          End If
        End If
      Else
        If ExchangeBridge.Journal.UserInteraction() Then
          MsgBox(LocalizedStrings.FileNotSelected(), MsgBoxStyle.Exclamation, LocalizedStrings.Title())
        End If
      End If
      ' Modal dialogs are reset on every exit path of this command, including the ones where no
      ' transfer ran.
      SectionLoader.ResetModalDialogs()
    End Function
  End Class

End Namespace
