' Dialog whose buttons only hide it, leaving the user's choices in public fields for the caller to
' read once it closes. isToFile mirrors the file checkbox. showNiceDlg turns True when the UnPAP
' button is clicked or the form or either group box is double-clicked. On load the form is centred
' and the send radio button is clicked.
Option Compare Text
Namespace REX.DRevit2Robot
Public Class RawRevitToRobotCmds

  Public isToFile As Boolean = False    'Just convert without Using Robot
  Public showNiceDlg As Boolean = False  'Show other dialog

  ''' <summary>
  ''' OK and Cancel do the same thing: neither changes isToFile or showNiceDlg.
  ''' </summary>
  Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
    Hide()
  End Sub

  Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
    Hide()
  End Sub

  Private Sub RadioButton1_CheckedChanged()
    ' PerformClick checks this radio button and raises its Click event, as a real click would.
    RadioButtonSend.PerformClick()
  End Sub

  Private Sub RawRevitToRobotCmds_Validated()
  End Sub

  Private Sub RawRevitToRobotCmds_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
    cmdUnPAP_Click(sender, e)
  End Sub

  Private Sub RawRevitToRobotCmds_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Global.SharedUtilities.SharedConstants.CenterDialog(Me)
    RadioButton1_CheckedChanged()
    RawRevitToRobotCmds_Validated()
  End Sub

  Private Sub CheckBoxUseFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxUseFile.CheckedChanged
    ' Kept in step on every change, so the caller reads the final checkbox state after the dialog
    ' hides.
    isToFile = CheckBoxUseFile.Checked
    RawRevitToRobotCmds_Validated()
  End Sub

  Private Sub LinkLabelHelp_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelHelp.LinkClicked
    Global.SharedUtilities.SharedConstants.ShowHelp(0)
  End Sub

  Private Sub LinkLabelAbout_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelAbout.LinkClicked
    Global.SharedUtilities.SharedConstants.ShowAbout(0)
  End Sub

  Private Sub cmdUnPAP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUnPAP.Click
    ' Nothing in this class sets it back to False, so once set it stays True for this instance.
    showNiceDlg = True
    Hide()
  End Sub

  Private Sub GroupBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupBox1.DoubleClick
    cmdUnPAP_Click(sender, e)
  End Sub

  Private Sub GroupBoxFile_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupBoxFile.DoubleClick
    cmdUnPAP_Click(sender, e)
  End Sub

End Class

End Namespace
