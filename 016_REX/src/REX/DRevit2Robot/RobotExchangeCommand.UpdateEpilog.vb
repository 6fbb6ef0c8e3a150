Option Compare Text

Imports RevitRobotExchange
Imports ProgressState
Imports RevitSections
Imports Localization

Namespace REX.DRevit2Robot

  ''' <summary>
  ''' The end of an update from the analysis program, shared by the live and the file update: the
  ''' progress window closes, the result and message come from the bridge, and the user hears of a
  ''' finished update.
  ''' </summary>
  Friend Module UpdateEpilog

    ''' <summary>
    ''' failed: the update threw (message holds the general error already). Returns the command's
    ''' result.
    ''' </summary>
    Function Finish(ByVal failed As Boolean, ByRef message As String, ByVal result As Autodesk.Revit.UI.Result) As Autodesk.Revit.UI.Result
      ProgressContext.Close()
      If failed Then
        message = LocalizedStrings.GP()
      Else
        message = ExchangeBridge.GetProjectName()
        result = ExchangeBridge.GetExecutionResult()
        If result = Autodesk.Revit.UI.Result.Succeeded AndAlso ExchangeBridge.Journal.UserInteraction() Then
          SectionLoader.ShowErrorDialog(LocalizedStrings.UpdateFinished())
        End If
      End If
      SectionLoader.ResetModalDialogs()
      Return result
    End Function

  End Module

  Partial Public Class UpdateFromRobot

    Private Function Epilog(ByVal failed As Boolean, ByRef message As String, ByVal result As Autodesk.Revit.UI.Result) As Autodesk.Revit.UI.Result
      Return UpdateEpilog.Finish(failed, message, result)
    End Function

  End Class

  Partial Public Class UpdateFromRobotFile

    Private Function Epilog(ByVal failed As Boolean, ByRef message As String, ByVal result As Autodesk.Revit.UI.Result) As Autodesk.Revit.UI.Result
      Return UpdateEpilog.Finish(failed, message, result)
    End Function

  End Class

End Namespace
