' Event handlers for a form. Its two link labels call SharedUtilities.SharedConstants to show help
' or the about box, each with argument 0, and the Load handler passes the form itself to
' AddRTRVersion2LinkLabel.
Namespace REX.DRevit2Robot
Public Class Ask4Update

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged

    End Sub

    Private Sub LinkLabelHelp_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelHelp.LinkClicked
        SharedUtilities.SharedConstants.ShowRTRHelp(0)
    End Sub

    Private Sub Ask4Update_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Vlozit RTR verzi.
        SharedUtilities.SharedConstants.AddRTRVersion2LinkLabel(Me)
    End Sub

    Private Sub LinkLabelAbout_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelAbout.LinkClicked
        SharedUtilities.SharedConstants.ShowAbout(0)
    End Sub
End Class
End Namespace
