Option Compare Text
Namespace REX.DRevit2Robot
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RawRevitToRobotCmds
  Inherits Global.REX.DRevit2Robot.OptionsBase

#Region "Windows Form Designer generated code "

  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso Not (components Is Nothing) Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  Private components As System.ComponentModel.IContainer

  Friend WithEvents cmdCancel As System.Windows.Forms.Button
  Friend WithEvents cmdOK As System.Windows.Forms.Button
  Friend WithEvents CheckBoxUseFile As System.Windows.Forms.CheckBox
  Friend WithEvents LinkLabelHelp As LinkLabel
  Friend WithEvents LinkLabelAbout As LinkLabel
  Friend WithEvents GroupBox1 As GroupBox
  Friend WithEvents RadioButtonUpdate As RadioButton
  Friend WithEvents RadioButtonSend As RadioButton
    Friend WithEvents cmdUnPAP As System.Windows.Forms.Button
    Friend WithEvents GroupBoxFile As System.Windows.Forms.GroupBox

  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RawRevitToRobotCmds))
    Me.CheckBoxUseFile = New System.Windows.Forms.CheckBox()
    Me.GroupBoxFile = New System.Windows.Forms.GroupBox()
    Me.cmdCancel = New System.Windows.Forms.Button()
    Me.cmdOK = New System.Windows.Forms.Button()
    Me.LinkLabelHelp = New System.Windows.Forms.LinkLabel()
    Me.LinkLabelAbout = New System.Windows.Forms.LinkLabel()
    Me.GroupBox1 = New System.Windows.Forms.GroupBox()
    Me.RadioButtonUpdate = New System.Windows.Forms.RadioButton()
    Me.RadioButtonSend = New System.Windows.Forms.RadioButton()
    Me.cmdUnPAP = New System.Windows.Forms.Button()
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
    'LinkLabelAbout
    '
    resources.ApplyResources(Me.LinkLabelAbout, "LinkLabelAbout")
    Me.LinkLabelAbout.Name = "LinkLabelAbout"
    Me.LinkLabelAbout.TabStop = True
    '
    'GroupBox1
    '
    resources.ApplyResources(Me.GroupBox1, "GroupBox1")
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.TabStop = False
    '
    'RadioButtonUpdate
    '
    resources.ApplyResources(Me.RadioButtonUpdate, "RadioButtonUpdate")
    Me.RadioButtonUpdate.Name = "RadioButtonUpdate"
    '
    'RadioButtonSend
    '
    resources.ApplyResources(Me.RadioButtonSend, "RadioButtonSend")
    Me.RadioButtonSend.Name = "RadioButtonSend"
    '
    'cmdUnPAP
    '
    resources.ApplyResources(Me.cmdUnPAP, "cmdUnPAP")
    Me.cmdUnPAP.Name = "cmdUnPAP"
    Me.cmdUnPAP.TabStop = False
    Me.cmdUnPAP.UseVisualStyleBackColor = True
    '
    'RawRevitToRobotCmds
    '
    Me.AcceptButton = Me.cmdOK
    resources.ApplyResources(Me, "$this")
    Me.CancelButton = Me.cmdCancel
    Me.Controls.Add(Me.cmdUnPAP)
    Me.Controls.Add(Me.RadioButtonUpdate)
    Me.Controls.Add(Me.RadioButtonSend)
    Me.Controls.Add(Me.GroupBox1)
    Me.Controls.Add(Me.LinkLabelAbout)
    Me.Controls.Add(Me.LinkLabelHelp)
    Me.Controls.Add(Me.cmdCancel)
    Me.Controls.Add(Me.cmdOK)
    Me.Controls.Add(Me.GroupBoxFile)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Name = "RawRevitToRobotCmds"
    Me.GroupBoxFile.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
#End Region
End Class
End Namespace
