Namespace REX.DRevit2Robot
Partial Class RevitToRobotCmds
    Inherits OptionsBase

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RevitToRobotCmds))
        Me.CheckBoxUseFile = New System.Windows.Forms.CheckBox()
        Me.GroupBoxFile = New System.Windows.Forms.GroupBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.LinkLabelHelp = New System.Windows.Forms.LinkLabel()
        Me.cmdUpdate = New System.Windows.Forms.Button()
        Me.cmdSend = New System.Windows.Forms.Button()
        Me.LinkLabelAbout = New System.Windows.Forms.LinkLabel()
        Me.GroupBoxFile.SuspendLayout()
        Me.SuspendLayout()
        '
        'CheckBoxUseFile
        '
        resources.ApplyResources(Me.CheckBoxUseFile, "CheckBoxUseFile")
        Me.CheckBoxUseFile.Name = "CheckBoxUseFile"
        '
        'GroupBoxFile
        '
        Me.GroupBoxFile.Controls.Add(Me.CheckBoxUseFile)
        resources.ApplyResources(Me.GroupBoxFile, "GroupBoxFile")
        Me.GroupBoxFile.Name = "GroupBoxFile"
        Me.GroupBoxFile.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Name = "cmdCancel"
        '
        'cmdOK
        '
        resources.ApplyResources(Me.cmdOK, "cmdOK")
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Name = "cmdOK"
        '
        'LinkLabelHelp
        '
        resources.ApplyResources(Me.LinkLabelHelp, "LinkLabelHelp")
        Me.LinkLabelHelp.Name = "LinkLabelHelp"
        Me.LinkLabelHelp.TabStop = True
        '
        'cmdUpdate
        '
        resources.ApplyResources(Me.cmdUpdate, "cmdUpdate")
        Me.cmdUpdate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUpdate.Image = Global.Localization.LocalizedStrings.UpdateIcon1()
        Me.cmdUpdate.Name = "cmdUpdate"
        Me.cmdUpdate.UseVisualStyleBackColor = True
        '
        'cmdSend
        '
        resources.ApplyResources(Me.cmdSend, "cmdSend")
        Me.cmdSend.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSend.Image = Global.Localization.LocalizedStrings.SendIcon1()
        Me.cmdSend.Name = "cmdSend"
        Me.cmdSend.UseVisualStyleBackColor = True
        '
        'LinkLabelAbout
        '
        resources.ApplyResources(Me.LinkLabelAbout, "LinkLabelAbout")
        Me.LinkLabelAbout.Name = "LinkLabelAbout"
        Me.LinkLabelAbout.TabStop = True
        '
        'RevitToRobotCmds
        '
        Me.AcceptButton = Me.cmdOK
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.LinkLabelAbout)
        Me.Controls.Add(Me.LinkLabelHelp)
        Me.Controls.Add(Me.cmdUpdate)
        Me.Controls.Add(Me.cmdSend)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupBoxFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "RevitToRobotCmds"
        Me.GroupBoxFile.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents CheckBoxUseFile As System.Windows.Forms.CheckBox
    Friend WithEvents cmdSend As System.Windows.Forms.Button
    Friend WithEvents cmdUpdate As System.Windows.Forms.Button
    Friend WithEvents LinkLabelHelp As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelAbout As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBoxFile As System.Windows.Forms.GroupBox
End Class
End Namespace
