' Dialog for choosing the update scope and optional data, backed by the UpdateOptions and
' CommonOptions stores on ExchangeBridge. On Load, NastavujDataDoVzhledu pulls both stores from
' their parameters and fills the controls. OK runs VlozDataDoParam to copy the controls back and
' persist both stores, and only then clears Cancelled, so the caller should check Cancelled after
' the dialog hides. ResultsEnabled is read while loading and on every scope change, so it must be
' set before the dialog is shown.
Imports RevitRobotExchange
Imports SharedUtilities

Namespace REX.DRevit2Robot
Public Class UpdateOptions
    ''' <summary>
    ''' Stays True after Cancel or any close other than OK.
    ''' </summary>
    Public Cancelled As Boolean = True
    ''' <summary>
    ''' When False, the reactions and theoretical reinforcement boxes stay disabled.
    ''' </summary>
    Public ResultsEnabled As Boolean = True

    Private Sub UpdateOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SharedConstants.SetHelpContextID(Me)
        NastavujDataDoVzhledu()
        ' Reset on each load, so a dialog reopened after an earlier OK starts out cancelled again.
        Cancelled = True

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Values are stored before Cancelled becomes False, so a caller that sees False can read
        ' the updated stores.
        VlozDataDoParam()
        Me.Hide()
        Cancelled = False
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
        Cancelled = True
    End Sub

    Private Sub LinkLabelHelp_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelHelp.LinkClicked
        SharedConstants.ShowHelp(2)
    End Sub

    Private Sub NastavujDataDoVzhledu()
        ExchangeBridge.UpdateOptions.FromParams()
        ExchangeBridge.CommonOptions.FromParams()
        ' A stored selection whose radio button is disabled falls back to EntireProject. For
        ' example, a saved CurrentRobotSelection with the Robot button disabled shows as Entire
        ' project.
        Dim sel As clUpdateOptions.SelectionEnum = ExchangeBridge.UpdateOptions.Selection
        If Not RadioButtonSelCurrentRevit.Enabled And sel = clUpdateOptions.SelectionEnum.CurrentRevitSelection Then
            sel = clUpdateOptions.SelectionEnum.EntireProject
        ElseIf Not RadioButtonSelCurrentRobot.Enabled And sel = clUpdateOptions.SelectionEnum.CurrentRobotSelection Then
            sel = clUpdateOptions.SelectionEnum.EntireProject
        End If

        ' Checking a button fires its CheckedChanged handler, which recomputes whether the
        ' reactions box is enabled.
        If sel = clUpdateOptions.SelectionEnum.CurrentRevitSelection Then
            RadioButtonSelCurrentRevit.Checked = True
        ElseIf sel = clUpdateOptions.SelectionEnum.CurrentRobotSelection Then
            RadioButtonSelCurrentRobot.Checked = True
        Else
            RadioButtonSelEntire.Checked = True
        End If
        CheckBoxShowModified.Checked = ExchangeBridge.UpdateOptions.ShowModified

        CheckBoxReactions.Checked = ExchangeBridge.UpdateOptions.Reactions
        CheckBoxReinforcement.Checked = ExchangeBridge.CommonOptions.Reinforcement
        CheckBoxTheoreticalReinforcement.Checked = ExchangeBridge.UpdateOptions.TheoreticalReinforcement
        CheckBoxConnections.Checked = ExchangeBridge.CommonOptions.Connections
        ' This explicit call covers the case where the chosen button was already checked, so no
        ' CheckedChanged event fired.
        NastavitCheckBoxReactions()
        CheckBoxTheoreticalReinforcement.Enabled = ResultsEnabled
    End Sub

    Private Sub VlozDataDoParam()
        ' Robot is tested before Revit. If neither button is checked, the scope is EntireProject.
        If RadioButtonSelCurrentRobot.Checked = True Then
            ExchangeBridge.UpdateOptions.Selection = clUpdateOptions.SelectionEnum.CurrentRobotSelection
        ElseIf RadioButtonSelCurrentRevit.Checked = True Then
            ExchangeBridge.UpdateOptions.Selection = clUpdateOptions.SelectionEnum.CurrentRevitSelection
        Else
            ExchangeBridge.UpdateOptions.Selection = clUpdateOptions.SelectionEnum.EntireProject
        End If
        ExchangeBridge.UpdateOptions.ShowModified = CheckBoxShowModified.Checked
        ExchangeBridge.UpdateOptions.Reactions = CheckBoxReactions.Checked
        ExchangeBridge.CommonOptions.Reinforcement = CheckBoxReinforcement.Checked
        ExchangeBridge.UpdateOptions.TheoreticalReinforcement = CheckBoxTheoreticalReinforcement.Checked
        ExchangeBridge.CommonOptions.Connections = CheckBoxConnections.Checked

        ' Both stores are persisted only after every field has been assigned.
        ExchangeBridge.UpdateOptions.ToParams()
        ExchangeBridge.CommonOptions.ToParams()
    End Sub

    Private Sub LinkLabelAbout_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelAbout.LinkClicked
        SharedConstants.ShowAbout(2)
    End Sub

    Private Sub GroupBoxScope_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupBoxScope.Enter

    End Sub

    Private Sub GroupBoxOptional_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupBoxOptional.Enter

    End Sub

    ''' <summary>
    ''' With the Current Revit scope, reactions are always disabled. Otherwise the box follows
    ''' ResultsEnabled. Disabling does not clear Checked, so VlozDataDoParam still stores the old
    ''' value.
    ''' </summary>
    Private Sub NastavitCheckBoxReactions()
        If RadioButtonSelCurrentRevit.Checked Then
            CheckBoxReactions.Enabled = False
        Else
            CheckBoxReactions.Enabled = ResultsEnabled
        End If

    End Sub

    ''' <summary>
    ''' Selecting any one button unchecks another, so all three buttons rerun the same check.
    ''' </summary>
    Private Sub RadioButtonSelCurrentRevit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonSelCurrentRevit.CheckedChanged
        NastavitCheckBoxReactions()

    End Sub

    Private Sub RadioButtonSelCurrentRobot_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonSelCurrentRobot.CheckedChanged
        NastavitCheckBoxReactions()
    End Sub

    Private Sub RadioButtonSelEntire_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonSelEntire.CheckedChanged
        NastavitCheckBoxReactions()
    End Sub

End Class
End Namespace
