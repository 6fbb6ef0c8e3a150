Namespace REX.DRevit2Robot
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class clChangesSynchronizerDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(clChangesSynchronizerDialog))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBoxSetAction = New System.Windows.Forms.GroupBox()
        Me.ButtonDontAcceptChange = New System.Windows.Forms.Button()
        Me.ButtonAnalyticalChange = New System.Windows.Forms.Button()
        Me.ButtonPhysicalChange = New System.Windows.Forms.Button()
        Me.ButtonRSASelection = New System.Windows.Forms.Button()
        Me.ButtonFilter = New System.Windows.Forms.Button()
        Me.ButtonFilterRemove = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ButtonFilterToCell = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.LinkLabelAbout = New System.Windows.Forms.LinkLabel()
        Me.LinkLabelHelp = New System.Windows.Forms.LinkLabel()
        Me.ColumnRSTType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnRSTFamily = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnCMPType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnCMPAction = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ColumnRSAID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnRSTID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnCMPRangeValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnRSAStorey = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.GroupBoxSetAction.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'OK_Button
        '
        resources.ApplyResources(Me.OK_Button, "OK_Button")
        Me.OK_Button.Name = "OK_Button"
        '
        'Cancel_Button
        '
        resources.ApplyResources(Me.Cancel_Button, "Cancel_Button")
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Name = "Cancel_Button"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnRSTType, Me.ColumnRSTFamily, Me.ColumnCMPType, Me.ColumnCMPAction, Me.ColumnRSAID, Me.ColumnRSTID, Me.ColumnCMPRangeValue, Me.ColumnRSAStorey})
        resources.ApplyResources(Me.DataGridView1, "DataGridView1")
        Me.DataGridView1.Name = "DataGridView1"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBoxSetAction
        '
        Me.GroupBoxSetAction.Controls.Add(Me.ButtonDontAcceptChange)
        Me.GroupBoxSetAction.Controls.Add(Me.ButtonAnalyticalChange)
        Me.GroupBoxSetAction.Controls.Add(Me.ButtonPhysicalChange)
        resources.ApplyResources(Me.GroupBoxSetAction, "GroupBoxSetAction")
        Me.GroupBoxSetAction.Name = "GroupBoxSetAction"
        Me.GroupBoxSetAction.TabStop = False
        '
        'ButtonDontAcceptChange
        '
        resources.ApplyResources(Me.ButtonDontAcceptChange, "ButtonDontAcceptChange")
        Me.ButtonDontAcceptChange.Name = "ButtonDontAcceptChange"
        Me.ButtonDontAcceptChange.UseVisualStyleBackColor = True
        '
        'ButtonAnalyticalChange
        '
        resources.ApplyResources(Me.ButtonAnalyticalChange, "ButtonAnalyticalChange")
        Me.ButtonAnalyticalChange.Name = "ButtonAnalyticalChange"
        Me.ButtonAnalyticalChange.UseVisualStyleBackColor = True
        '
        'ButtonPhysicalChange
        '
        resources.ApplyResources(Me.ButtonPhysicalChange, "ButtonPhysicalChange")
        Me.ButtonPhysicalChange.Name = "ButtonPhysicalChange"
        Me.ButtonPhysicalChange.UseVisualStyleBackColor = True
        '
        'ButtonRSASelection
        '
        resources.ApplyResources(Me.ButtonRSASelection, "ButtonRSASelection")
        Me.ButtonRSASelection.Name = "ButtonRSASelection"
        Me.ButtonRSASelection.UseVisualStyleBackColor = True
        '
        'ButtonFilter
        '
        resources.ApplyResources(Me.ButtonFilter, "ButtonFilter")
        Me.ButtonFilter.Name = "ButtonFilter"
        Me.ButtonFilter.UseVisualStyleBackColor = True
        '
        'ButtonFilterRemove
        '
        resources.ApplyResources(Me.ButtonFilterRemove, "ButtonFilterRemove")
        Me.ButtonFilterRemove.Name = "ButtonFilterRemove"
        Me.ButtonFilterRemove.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ButtonFilterToCell)
        Me.GroupBox1.Controls.Add(Me.ButtonFilter)
        Me.GroupBox1.Controls.Add(Me.ButtonFilterRemove)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'ButtonFilterToCell
        '
        resources.ApplyResources(Me.ButtonFilterToCell, "ButtonFilterToCell")
        Me.ButtonFilterToCell.Name = "ButtonFilterToCell"
        Me.ButtonFilterToCell.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ButtonRSASelection)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'LinkLabelAbout
        '
        resources.ApplyResources(Me.LinkLabelAbout, "LinkLabelAbout")
        Me.LinkLabelAbout.Name = "LinkLabelAbout"
        Me.LinkLabelAbout.TabStop = True
        '
        'LinkLabelHelp
        '
        resources.ApplyResources(Me.LinkLabelHelp, "LinkLabelHelp")
        Me.LinkLabelHelp.Name = "LinkLabelHelp"
        Me.LinkLabelHelp.TabStop = True
        '
        'ColumnRSTType
        '
        resources.ApplyResources(Me.ColumnRSTType, "ColumnRSTType")
        Me.ColumnRSTType.Name = "ColumnRSTType"
        Me.ColumnRSTType.ReadOnly = True
        '
        'ColumnRSTFamily
        '
        resources.ApplyResources(Me.ColumnRSTFamily, "ColumnRSTFamily")
        Me.ColumnRSTFamily.Name = "ColumnRSTFamily"
        Me.ColumnRSTFamily.ReadOnly = True
        '
        'ColumnCMPType
        '
        resources.ApplyResources(Me.ColumnCMPType, "ColumnCMPType")
        Me.ColumnCMPType.Name = "ColumnCMPType"
        Me.ColumnCMPType.ReadOnly = True
        '
        'ColumnCMPAction
        '
        resources.ApplyResources(Me.ColumnCMPAction, "ColumnCMPAction")
        Me.ColumnCMPAction.Name = "ColumnCMPAction"
        Me.ColumnCMPAction.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnCMPAction.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'ColumnRSAID
        '
        resources.ApplyResources(Me.ColumnRSAID, "ColumnRSAID")
        Me.ColumnRSAID.Name = "ColumnRSAID"
        Me.ColumnRSAID.ReadOnly = True
        '
        'ColumnRSTID
        '
        resources.ApplyResources(Me.ColumnRSTID, "ColumnRSTID")
        Me.ColumnRSTID.Name = "ColumnRSTID"
        Me.ColumnRSTID.ReadOnly = True
        '
        'ColumnCMPRangeValue
        '
        resources.ApplyResources(Me.ColumnCMPRangeValue, "ColumnCMPRangeValue")
        Me.ColumnCMPRangeValue.Name = "ColumnCMPRangeValue"
        Me.ColumnCMPRangeValue.ReadOnly = True
        '
        'ColumnRSAStorey
        '
        resources.ApplyResources(Me.ColumnRSAStorey, "ColumnRSAStorey")
        Me.ColumnRSAStorey.Name = "ColumnRSAStorey"
        Me.ColumnRSAStorey.ReadOnly = True
        '
        'clChangesSynchronizerDialog
        '
        Me.AcceptButton = Me.OK_Button
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.Controls.Add(Me.LinkLabelAbout)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.LinkLabelHelp)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBoxSetAction)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "clChangesSynchronizerDialog"
        Me.ShowInTaskbar = False
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.GroupBoxSetAction.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBoxSetAction As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonRSASelection As System.Windows.Forms.Button
    Friend WithEvents ButtonFilter As System.Windows.Forms.Button
    Friend WithEvents ButtonFilterRemove As System.Windows.Forms.Button
    Friend WithEvents ButtonAnalyticalChange As System.Windows.Forms.Button
    Friend WithEvents ButtonPhysicalChange As System.Windows.Forms.Button
    Friend WithEvents ButtonDontAcceptChange As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonFilterToCell As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents LinkLabelAbout As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelHelp As System.Windows.Forms.LinkLabel
    Friend WithEvents ColumnRSTType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnRSTFamily As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnCMPType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnCMPAction As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ColumnRSAID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnRSTID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnCMPRangeValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnRSAStorey As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
End Namespace
