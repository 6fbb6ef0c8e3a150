' Option Compare Text makes text comparisons in this file case-insensitive. The dialog copies the
' export settings held on RevitRobotExchange.ExchangeBridge.SendOptions and CommonOptions into its
' controls when it loads. It copies them back only when OK is pressed. Callers read the public
' Cancelled flag after the form hides to learn whether the user confirmed.
Option Compare Text
Namespace REX.DRevit2Robot
Public Class SendOptions

    ''' <summary>
    ''' Only cmdOK_Click sets this to False; Load and Cancel both set it to True.
    ''' </summary>
    Public Cancelled As Boolean = True

    Private Sub SendOptions_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Call SharedUtilities.SharedConstants.SetHelpContextID(Me)

        ' Must run before Send2Form, which reads the item count of this list and sets its
        ' SelectedIndex.
        Call RobotLoadExport.RobotLoadExporter.PopulateLoadCaseList(ComboBoxCases)

        ' Triples the drop-down height so more load cases show without scrolling.
        ComboBoxCases.DropDownHeight = ComboBoxCases.DropDownHeight * 3

        Call Send2Form()
        ' Reset after Send2Form so that, once loaded, the dialog reads as cancelled until OK is
        ' pressed.
        Cancelled = True
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' Form2Send runs before hiding, so the settings are already written back when the caller
        ' sees Cancelled turn False.
        Call Form2Send()
        Me.Hide()
        Cancelled = False
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
        Cancelled = True
    End Sub

    ''' <summary>
    ''' FromParams is called on both option objects before any value is read. Each radio button is
    ''' set by its own If/Else, so a stored value matching none of a group's enum members leaves
    ''' every button in that group unchecked.
    ''' </summary>
    Private Sub Send2Form()
        Call RevitRobotExchange.ExchangeBridge.SendOptions.FromParams()
        Call RevitRobotExchange.ExchangeBridge.CommonOptions.FromParams()

        CheckBoxCorrection.Checked = RevitRobotExchange.ExchangeBridge.SendOptions.Correction

        If RevitRobotExchange.ExchangeBridge.SendOptions.Selection = clSendOptions.SelectionEnum.CurrentSelection Then
            RadioButtonSelCurrent.Checked = True
        Else
            RadioButtonSelCurrent.Checked = False
        End If

        If RevitRobotExchange.ExchangeBridge.SendOptions.Selection = clSendOptions.SelectionEnum.EntireProject Then
            RadioButtonSelEntire.Checked = True
        Else
            RadioButtonSelEntire.Checked = False
        End If

        If RevitRobotExchange.ExchangeBridge.SendOptions.Materials = clSendOptions.MaterialsEnum.MaterialsCreate Then
            RadioButtonMaterialsCreate.Checked = True
        Else
            RadioButtonMaterialsCreate.Checked = False
        End If

        If RevitRobotExchange.ExchangeBridge.SendOptions.Materials = clSendOptions.MaterialsEnum.MaterialsDefault Then
            RadioButtonMaterialsDefault.Checked = True
        Else
            RadioButtonMaterialsDefault.Checked = False
        End If

        If RevitRobotExchange.ExchangeBridge.SendOptions.Materials = clSendOptions.MaterialsEnum.MaterialsMatch Then
            RadioButtonMaterialsMatch.Checked = True
        Else
            RadioButtonMaterialsMatch.Checked = False
        End If

        If RevitRobotExchange.ExchangeBridge.SendOptions.Releases = clSendOptions.ReleasesEnum.ReleasesUseRevit Then
            RadioButtonReleasesUse.Checked = True
        Else
            RadioButtonReleasesUse.Checked = False
        End If

        If RevitRobotExchange.ExchangeBridge.SendOptions.Releases = clSendOptions.ReleasesEnum.ReleasesDontUse Then
            RadioButtonReleasesDontUse.Checked = True
        Else
            RadioButtonReleasesDontUse.Checked = False
        End If

        CheckBoxReleasesConvert.Checked = RevitRobotExchange.ExchangeBridge.SendOptions.ReleasesConvert

        CheckBoxOffsets.Checked = RevitRobotExchange.ExchangeBridge.SendOptions.Offsets
        Me.CheckBoxViews.Checked = RevitRobotExchange.ExchangeBridge.SendOptions.Views

        CheckBoxReinforcement.Checked = RevitRobotExchange.ExchangeBridge.CommonOptions.Reinforcement

        CheckBoxConnections.Checked = RevitRobotExchange.ExchangeBridge.CommonOptions.Connections

        ' With no load cases to choose from, the stored dead load case is cleared to 0 and its
        ' option is disabled. Form2Send then skips the dead case block because the button is
        ' disabled, so the 0 stays.
        If ComboBoxCases.Items.Count <= 0 Then
            RevitRobotExchange.ExchangeBridge.SendOptions.DeadLoadCase = 0
            RadioButtonDeadCase.Enabled = False
        End If

        ' DeadLoadCase is a 1-based case number, with 0 meaning none. For example, a stored 3 with
        ' five cases selects index 2, while a stored 7 with five cases falls back to index 0.
        ' Setting SelectedIndex also raises ComboBoxCases_SelectedIndexChanged, which checks the
        ' dead case button the same way.
        If RevitRobotExchange.ExchangeBridge.SendOptions.DeadLoadCase > 0 Then
            If RevitRobotExchange.ExchangeBridge.SendOptions.DeadLoadCase <= ComboBoxCases.Items.Count Then
                ComboBoxCases.SelectedIndex = RevitRobotExchange.ExchangeBridge.SendOptions.DeadLoadCase - 1
            Else
                ComboBoxCases.SelectedIndex = 0
            End If
            RadioButtonDeadCase.Checked = True
            RadioButtonNoDeadCase.Checked = False
        Else
            RadioButtonNoDeadCase.Checked = True
            RadioButtonDeadCase.Checked = False
        End If

        If RevitRobotExchange.ExchangeBridge.SendOptions.CurtainWalls = clSendOptions.CurtainWallsEnum.Detailed Then
            RadioButtonCurtainWallDetailed.Checked = True
        Else
            RadioButtonCurtainWallDetailed.Checked = False
        End If

        If RevitRobotExchange.ExchangeBridge.SendOptions.CurtainWalls = clSendOptions.CurtainWallsEnum.Simplified Then
            RadioButtonCurtainWallSimplified.Checked = True
        Else
            RadioButtonCurtainWallSimplified.Checked = False
        End If

        If RevitRobotExchange.ExchangeBridge.SendOptions.CurtainWalls = clSendOptions.CurtainWallsEnum.Mixed Then
            RadioButtonCurtainWallMixed.Checked = True
        Else
            RadioButtonCurtainWallMixed.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' For most groups a disabled control is skipped, so a setting the form did not offer keeps its
    ''' previous value. Offsets, views, reinforcement, connections and curtain walls are written
    ''' without an Enabled check.
    ''' </summary>
    Private Sub Form2Send()
        If CheckBoxCorrection.Enabled Then
            RevitRobotExchange.ExchangeBridge.SendOptions.Correction = CheckBoxCorrection.Checked
        End If

        ' Only the current-selection button is tested; any other state is written as
        ' EntireProject.
        If RadioButtonSelCurrent.Enabled Then
            If RadioButtonSelCurrent.Checked Then
                RevitRobotExchange.ExchangeBridge.SendOptions.Selection = clSendOptions.SelectionEnum.CurrentSelection
            Else
                RevitRobotExchange.ExchangeBridge.SendOptions.Selection = clSendOptions.SelectionEnum.EntireProject
            End If
        End If

        ' Falls through to MaterialsMatch when neither Create nor Default is checked, including
        ' when no button in the group is checked.
        If RadioButtonMaterialsCreate.Enabled Then
            If RadioButtonMaterialsCreate.Checked Then
                RevitRobotExchange.ExchangeBridge.SendOptions.Materials = clSendOptions.MaterialsEnum.MaterialsCreate
            ElseIf RadioButtonMaterialsDefault.Checked Then
                RevitRobotExchange.ExchangeBridge.SendOptions.Materials = clSendOptions.MaterialsEnum.MaterialsDefault
            Else
                RevitRobotExchange.ExchangeBridge.SendOptions.Materials = clSendOptions.MaterialsEnum.MaterialsMatch
            End If
        End If

        ' As with selection, anything other than the "use" button being checked is written as
        ' ReleasesDontUse.
        If RadioButtonReleasesUse.Enabled Then
            If RadioButtonReleasesUse.Checked Then
                RevitRobotExchange.ExchangeBridge.SendOptions.Releases = clSendOptions.ReleasesEnum.ReleasesUseRevit
            Else
                RevitRobotExchange.ExchangeBridge.SendOptions.Releases = clSendOptions.ReleasesEnum.ReleasesDontUse
            End If
        End If

        If CheckBoxReleasesConvert.Enabled Then
            RevitRobotExchange.ExchangeBridge.SendOptions.ReleasesConvert = CheckBoxReleasesConvert.Checked
        End If

        RevitRobotExchange.ExchangeBridge.SendOptions.Offsets = CheckBoxOffsets.Checked
        RevitRobotExchange.ExchangeBridge.SendOptions.Views = CheckBoxViews.Checked

        RevitRobotExchange.ExchangeBridge.CommonOptions.Reinforcement = CheckBoxReinforcement.Checked

        RevitRobotExchange.ExchangeBridge.CommonOptions.Connections = CheckBoxConnections.Checked

        If RadioButtonDeadCase.Enabled Then
            If RadioButtonDeadCase.Checked Then
                ' Turns the 0-based combo index back into the 1-based case number, so index 2
                ' stores 3. With nothing selected, SelectedIndex is -1 and 0 is stored, the same
                ' as no dead load case.
                RevitRobotExchange.ExchangeBridge.SendOptions.DeadLoadCase = ComboBoxCases.SelectedIndex + 1
            Else
                RevitRobotExchange.ExchangeBridge.SendOptions.DeadLoadCase = 0
            End If
        End If

        ' Mixed is tested before Detailed. Simplified is stored whenever neither of those is
        ' checked.
        If RadioButtonCurtainWallMixed.Checked Then
            RevitRobotExchange.ExchangeBridge.SendOptions.CurtainWalls = clSendOptions.CurtainWallsEnum.Mixed
        ElseIf RadioButtonCurtainWallDetailed.Checked Then
            RevitRobotExchange.ExchangeBridge.SendOptions.CurtainWalls = clSendOptions.CurtainWallsEnum.Detailed
        Else
            RevitRobotExchange.ExchangeBridge.SendOptions.CurtainWalls = clSendOptions.CurtainWallsEnum.Simplified
        End If

        ' ToParams is called only after every field above has been assigned.
        Call RevitRobotExchange.ExchangeBridge.SendOptions.ToParams()
        Call RevitRobotExchange.ExchangeBridge.CommonOptions.ToParams()

    End Sub

    Private Sub LinkLabelHelp_LinkClicked(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelHelp.LinkClicked
        Call SharedUtilities.SharedConstants.ShowHelpPage(1)
    End Sub

    Private Sub LinkLabelAbout_LinkClicked(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelAbout.LinkClicked

        Call SharedUtilities.SharedConstants.ShowAboutPage(1)

    End Sub

    ''' <summary>
    ''' Choosing a load case switches the dead load option on. This handler also fires when
    ''' Send2Form sets SelectedIndex in code.
    ''' </summary>
    Private Sub ComboBoxCases_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboBoxCases.SelectedIndexChanged
        RadioButtonDeadCase.Checked = True
        RadioButtonNoDeadCase.Checked = False
    End Sub
End Class
End Namespace
