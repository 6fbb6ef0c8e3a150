' Writes a dump of the active Revit document's parameters at four labelled points around sending
' and updating, but only when a marker dump file is present. SetTestModel must run first: it reads
' the dump directory from the current user's registry, falling back to the default, and turns
' dumping on only if the dump file exists there. Until then every hook does nothing. Each hook
' passes its step label through a wrapper that reports failures in a message box. Two further
' private helpers regenerate the Robot model and save it to a file named after the project.
Option Compare Text

Imports System

Namespace REX.DRevit2Robot
    Public Class clRegressionTest

        'Atributes	
        Private mbGeneratingDump As Boolean

    #Region " Registry keys and default values "
        Private sRevitKey As Object = "HKEY_CURRENT_USER\Software\Autodesk\REX\2011.0"
        Private sValueKey As Object = "Revit2RobotDump"
        Private sDefaultValue As Object = "G:\res\"
    #End Region

        ''' <summary>
        ''' Field initializers run in order, so the default value is already set here. SetTestModel
        ''' may later replace it with the registry value.
        ''' </summary>
        Private sDumpDirectory As Object = sDefaultValue
        Private sDefaultDumpFile As Object = "RevitXmlDumpDispatcher.txt"

        Public Sub New()
            mbGeneratingDump = False
        End Sub

        ''' <summary>
        ''' Each hook uses its own step label, so one dump file can show the state before and after
        ''' both sending and updating.
        ''' </summary>
        Public Sub BeforeSendAction()
            If mbGeneratingDump Then
                call_dump_revit_parameters("BeforeSend")
            End If
        End Sub

        Public Sub AfterSendAction()
            If mbGeneratingDump Then
                call_dump_revit_parameters("AfterSend")
            End If
        End Sub

        Public Sub BeforeUpdateAction()
            If mbGeneratingDump Then
                call_dump_revit_parameters("BeforeUpdate")
            End If
        End Sub

        Public Sub AfterUpdateAction()
            If mbGeneratingDump Then
                call_dump_revit_parameters("AfterUpdate")
            End If
        End Sub

        Public Sub SetTestModel(ProjectInfoElement As Autodesk.Revit.DB.Element)

            ' Registry.GetValue returns Nothing when the key itself is missing. The check below
            ' keeps the default directory in that case.
            Dim sDump As String = Microsoft.Win32.Registry.GetValue(sRevitKey, sValueKey, sDefaultValue)
            If Not sDump Is Nothing Then
                sDumpDirectory = sDump
            End If
            ' The dumper writes to this same path, so the file's existence is the only switch that
            ' enables dumping.
            mbGeneratingDump = System.IO.File.Exists(System.IO.Path.Combine(sDumpDirectory, sDefaultDumpFile))

        End Sub

        ''' <summary>
        ''' A failing dump is caught and shown to the user, so it never aborts the send or update
        ''' step that called the hook.
        ''' </summary>
        Private Sub call_dump_revit_parameters(sStepId As String)
            Try
                DumpRevitParameters(sStepId)
            Catch ex As Exception
                MessageBox.Show("DumpRevitParameters call error: " & ex.Message)
            End Try
        End Sub

        Private Sub DumpRevitParameters(sStepId As String)
            Dim rtObj As New DRevitTestDump.Dumper
            rtObj.Dump(RevitSections.SectionLoader.ActiveDocument, sStepId, IO.Path.Combine(sDumpDirectory, sDefaultDumpFile))
        End Sub

        Private Sub UpdateRobotApplication()
            If Not RevitRobotExchange.ExchangeBridge.RobotApp Is Nothing Then
                RevitRobotExchange.ExchangeBridge.RobotApp.Project.CalcEngine.GenerateModel()
            End If
        End Sub

        Private Sub DumpRobotStructureToFile()
            Dim sPrjName As String = RevitSections.SectionLoader.ActiveDocument.PathName
            Dim sTitle As String = RevitSections.SectionLoader.ActiveDocument.Title
            Dim sDumpFile As String

            ' Unsaved documents have an empty path name, so the title is used as the model name
            ' instead.
            If Trim(sPrjName) = "" Then
                sPrjName = sTitle
            End If
            sDumpFile = GetRobotModelDumpFileName(sPrjName)
            If Not RevitRobotExchange.ExchangeBridge.RobotApp Is Nothing Then
                ' Any old dump is deleted before saving, so the saved file reflects only the
                ' current model.
                If FileChecks.FilePathHelper.FileExists(sDumpFile) Then
                    FileChecks.FilePathHelper.GetFileSystem().DeleteFile(sDumpFile, False)
                End If
                RevitRobotExchange.ExchangeBridge.RobotApp.Project.SaveToFormat(2, sDumpFile)
            End If
        End Sub

        Private Function GetRobotModelDumpFileName(ByVal sModelName As String) As String
            Dim sRobotMarcoFile As String
            sRobotMarcoFile = FileChecks.FilePathHelper.Filename(sModelName) & ".str"
            Return sRobotMarcoFile
        End Function
        Private Function GetRobotLstFileName(ByVal sModelName As String) As String
            Dim sRobotMarcoFile As String
            sRobotMarcoFile = FileChecks.FilePathHelper.Filename(sModelName) & ".lst"
            Return sRobotMarcoFile
        End Function

    End Class
End Namespace
