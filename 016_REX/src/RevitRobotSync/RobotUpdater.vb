' Keeps module-wide state for syncing a Revit model with Robot: the Robot object references, a
' pending-update flag with its retry count, and the user's chosen update mode. CreateAskForm
' builds the update prompt form and hands it to ShowUpdateDialog. ShowUpdateDialog shows the form
' over the Revit window, runs the update extension on Yes, and then stores the radio-button choice
' through the Select methods. Option Compare Text makes string comparisons in this module
' case-insensitive.
Option Compare Text

Imports System.Windows.Forms
Imports REX.ContentGenerator
Imports REX.Foundation

Namespace RevitRobotSync
Module RobotUpdater


#Region "Helpers"


#End Region 'Helpers

#Region "Global variables"
    Private robotProject As RobotOM.RobotProject = Nothing
    Private robotApplication As RobotOM.RobotApplication = Nothing

#End Region 'Global variables

#Region "Functions called from requester"
    ''' <summary>
    ''' Clears both Robot references; while robotProject is Nothing, MarkUpdatePending returns
    ''' without setting the flag.
    ''' </summary>
    Public Sub ReleaseRobotObjects()
        robotApplication = Nothing
        robotProject = Nothing
    End Sub
#End Region 'Functions called from requester

#Region "Menu commands"

    Private Const DebugMode As Boolean = False


#End Region 'Menu commands

#Region "Copy to Robot"

    ''' <summary>
    ''' Marks an update only when a Robot project reference is held, and restarts the retry count at
    ''' zero so a new pending update begins with no retries counted.
    ''' </summary>
    Public Sub MarkUpdatePending()
        If robotProject Is Nothing Then Return
        updatePending = True
        updateRetryCount = 0
    End Sub

    Public Sub ResetUpdatePending()
        updatePending = False
        updateRetryCount = 0
    End Sub


#End Region 'Copy to Robot

#Region "Update from Robot"

    Public Sub ApplyDebugFlag(ByVal enabled As Boolean)

    End Sub

    Public Sub NotifyUpdateStatus(ByVal message As String, ByVal succeeded As Boolean)

    End Sub

#End Region 'Update from Robot

#Region "Run default action"
    Private updatePending As Boolean = False
    Private updateRetryCount As Integer = 0
    Private Function CreateAskForm() As REX.DRevit2Robot.Ask4Update
        ' If building the form raises an error, control jumps to RepeatForm, which clears AA and
        ' tries once more; by then i is 1, still below 10.
        On Error GoTo RepeatForm

        'Load this form for the first time
        Dim i As Integer = 0
        Dim AA As REX.DRevit2Robot.Ask4Update = Nothing
        If i < 10 Then
            i += 1
            AA = New REX.DRevit2Robot.Ask4Update()      'require DotNet 4.0
            i -= 1
        End If
        Return AA

RepeatForm:
        AA = Nothing
        If i < 10 Then
            i += 1
            AA = New REX.DRevit2Robot.Ask4Update()     'require DotNet 4.0
            i -= 1
        End If
        Return AA

    End Function

    Private Sub ShowUpdateDialog(ByVal AA As REX.DRevit2Robot.Ask4Update)
        ' Starts at Yes so that, when no form is given, the update from Robot runs without
        ' prompting.
        Dim t As DialogResult = System.Windows.Forms.DialogResult.Yes
        If AA IsNot Nothing Then
            t = AA.ShowDialog(RevitSections.SectionLoader.RevitWindow) 'Replace by  dialog
        End If

        'Update from Robotstructure:
        If t = System.Windows.Forms.DialogResult.Yes Then
            RunUpdateFromRobot()
        End If

        'Run autoroutine
        If t = System.Windows.Forms.DialogResult.Cancel OrElse AA Is Nothing Then Exit Sub
        If AA.RadioButton1.Checked Then
            SelectUpdateAll()
        ElseIf AA.RadioButton2.Checked Then
            SelectUpdateSelected()
        Else
            SelectIgnore()
        End If
    End Sub


#End Region 'Run default action

#Region "Update from Robot"

    Private Sub RunUpdateFromRobot()
        Dim ErrMessage As String
        Dim RExtension As REX.DRevit2Robot.UpdateFromRobot = New REX.DRevit2Robot.UpdateFromRobot()     'require DotNet 4.0
        Dim Bar As Boolean
        Try
            Bar = True
            Call RExtension.ExecuteOnDocument(RevitSections.SectionLoader.RevitApplication, RevitSections.SectionLoader.ActiveDocument, ErrMessage, Nothing)      'Update Structure data
            Bar = False
            If Bar AndAlso RevitRobotExchange.ExchangeBridge.Journal.UserInteraction() Then
                MsgBox(Localization.LocalizedStrings.GP())
            End If
        Catch
            ' When ExecuteOnDocument throws, Bar is still True, so the localized message is shown
            ' only if the journal reports user interaction.
            If Bar AndAlso RevitRobotExchange.ExchangeBridge.Journal.UserInteraction() Then
                MsgBox(Localization.LocalizedStrings.GP())
            End If
        End Try
    End Sub

    Public Sub SelectUpdateAll()
        selectedUpdate = UpdateChoice.UpdateAll
    End Sub

    Public Sub SelectUpdateSelected()
        selectedUpdate = UpdateChoice.UpdateSelected
    End Sub

    Public Sub SelectIgnore()
        selectedUpdate = UpdateChoice.Ignore
    End Sub
    ''' <summary>
    ''' Holds an UpdateChoice value; the initial 0 corresponds to UpdateAll.
    ''' </summary>
    Private selectedUpdate As Integer = 0

    Private Enum UpdateChoice
        UpdateAll = 0
        UpdateSelected = 1
        Ignore = 2
    End Enum

    Private updateRunning As Boolean = False

#End Region 'Update from Robot

End Module
End Namespace
