' Dialog in which the user picks one of two actions, send or update, held in isSend, and whether
' to go through a file, held in isToFile. A click on the button that is not selected switches the
' choice and swaps both button images. A click on the already selected button within 250 ms of the
' previous click counts as a double-click: it sets DialogResult to OK and hides the form. OK and
' Cancel only hide the form, and the public fields keep the choice afterwards.
Namespace REX.DRevit2Robot
''' <summary>
''' This class represent the options for project
''' </summary>
''' <remarks></remarks>
Public Class RevitToRobotCmds
    Inherits OptionsBase
    ''' <summary>
    ''' Time of the last click on either action button, used for double-click detection. It starts
    ''' at the default Date, so the first click can never count.
    ''' </summary>
    Dim isButtonsDoubleClick As Date
    Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub


    Public isSend As Boolean = True
    ''' <summary>
    ''' if True export geometry to 
    ''' </summary>
    ''' <remarks></remarks>
    Public isToFile As Boolean = False
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub

    Private Sub cmdSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSend.Click
        If (isSend = False) Then
            isSend = True
            updateButtonImages()
        Else
            ' Example: a second click on Send 180 ms after the first gives 180 < 250, so the
            ' dialog closes with OK. At 300 ms nothing happens except that the timestamp is reset.
            If Date.Now.Subtract(isButtonsDoubleClick).TotalMilliseconds < 250 Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Hide()
            End If
        End If
        ' Stamped after every click, including one that only switched the choice, so a quick
        ' second click on the newly selected button also closes the dialog.
        isButtonsDoubleClick = Date.Now
    End Sub

    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click
        If (isSend) Then
            isSend = False
            updateButtonImages()
        Else
            If Date.Now.Subtract(isButtonsDoubleClick).TotalMilliseconds < 250 Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Hide()
            End If
        End If
        isButtonsDoubleClick = Date.Now
    End Sub

    Private Sub defineEnabled()
    End Sub
    ''' <summary>
    ''' The selected button gets the icon numbered 1 and black text, and the other button gets the
    ''' icon numbered 2 and gray text.
    ''' </summary>
    Private Sub updateButtonImages()
        If isSend Then
            cmdSend.Image = Global.Localization.LocalizedStrings.SendIcon1()
            cmdSend.ForeColor = Color.Black
            cmdUpdate.Image = Global.Localization.LocalizedStrings.UpdateIcon2()
            cmdUpdate.ForeColor = Color.Gray
        Else
            cmdSend.Image = Global.Localization.LocalizedStrings.SendIcon2()
            cmdSend.ForeColor = Color.Gray
            cmdUpdate.Image = Global.Localization.LocalizedStrings.UpdateIcon1()
            cmdUpdate.ForeColor = Color.Black
        End If
    End Sub

    Private Sub RevitToRobotCmds_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Global.SharedUtilities.SharedConstants.MySetStartLocation(Me)
        defineEnabled()
        ' Images are set on load so that they match the initial isSend value of True.
        updateButtonImages()
    End Sub
 
    Private Sub CheckBoxUseFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxUseFile.CheckedChanged
        ' Copies the checkbox state into the public field; the images shown do not depend on it.
        isToFile = CheckBoxUseFile.Checked
        updateButtonImages()
    End Sub

    Private Sub LinkLabelHelp_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelHelp.LinkClicked
        Global.SharedUtilities.SharedConstants.ShowHelp(0)
    End Sub

    Private Sub LinkLabelAbout_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelAbout.LinkClicked
        Global.SharedUtilities.SharedConstants.ShowAbout(0)
    End Sub

End Class
End Namespace
