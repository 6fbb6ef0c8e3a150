namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
  using REX.Bridges.Common.Resources.Strings;

  partial class BFamilyTypeControl
  {
    private System.ComponentModel.IContainer _Container;

    private System.Windows.Forms.TableLayoutPanel _TableLayoutPanel;
    private System.Windows.Forms.Label _FamilyNameLabel;
    private System.Windows.Forms.Label _FamilyTypeNameLabel;
    private System.Windows.Forms.ComboBox _FamilyNameComboBoxCore;
    private System.Windows.Forms.ComboBox _FamilyTypeNameComboBoxCore;

    protected override void Dispose(bool disposing)
    {
      if (disposing && (this._Container != null))
      {
        this._Container.Dispose();
      }
      base.Dispose(disposing);
    }

    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BFamilyTypeControl));
      this._TableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
      this._FamilyNameLabel = new System.Windows.Forms.Label();
      this._FamilyTypeNameLabel = new System.Windows.Forms.Label();
      this._FamilyNameComboBoxCore = new System.Windows.Forms.ComboBox();
      this._FamilyTypeNameComboBoxCore = new System.Windows.Forms.ComboBox();
      this._TableLayoutPanel.SuspendLayout();
      this.SuspendLayout();
      // 
      // _TableLayoutPanel
      // 
      resources.ApplyResources(this._TableLayoutPanel, "_TableLayoutPanel");
      this._TableLayoutPanel.Controls.Add(this._FamilyNameLabel, 0, 0);
      this._TableLayoutPanel.Controls.Add(this._FamilyTypeNameLabel, 0, 1);
      this._TableLayoutPanel.Controls.Add(this._FamilyNameComboBoxCore, 1, 0);
      this._TableLayoutPanel.Controls.Add(this._FamilyTypeNameComboBoxCore, 1, 1);
      this._TableLayoutPanel.Name = "_TableLayoutPanel";
      // 
      // _FamilyNameLabel
      // 
      resources.ApplyResources(this._FamilyNameLabel, "_FamilyNameLabel");
      this._FamilyNameLabel.MinimumSize = new System.Drawing.Size(50, 0);
      this._FamilyNameLabel.Name = "_FamilyNameLabel";
      // 
      // _FamilyTypeNameLabel
      // 
      resources.ApplyResources(this._FamilyTypeNameLabel, "_FamilyTypeNameLabel");
      this._FamilyTypeNameLabel.MinimumSize = new System.Drawing.Size(50, 0);
      this._FamilyTypeNameLabel.Name = "_FamilyTypeNameLabel";
      // 
      // _FamilyNameComboBoxCore
      // 
      resources.ApplyResources(this._FamilyNameComboBoxCore, "_FamilyNameComboBoxCore");
      this._FamilyNameComboBoxCore.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this._FamilyNameComboBoxCore.FormattingEnabled = true;
      this._FamilyNameComboBoxCore.Name = "_FamilyNameComboBoxCore";
      this._FamilyNameComboBoxCore.SelectedIndexChanged += new System.EventHandler(this.OnFamilyNameComboBoxSelectedIndexChanged);
      // 
      // _FamilyTypeNameComboBoxCore
      // 
      resources.ApplyResources(this._FamilyTypeNameComboBoxCore, "_FamilyTypeNameComboBoxCore");
      this._FamilyTypeNameComboBoxCore.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this._FamilyTypeNameComboBoxCore.FormattingEnabled = true;
      this._FamilyTypeNameComboBoxCore.Name = "_FamilyTypeNameComboBoxCore";
      this._FamilyTypeNameComboBoxCore.SelectedIndexChanged += new System.EventHandler(this.OnFamilyTypeNameComboBoxSelectedIndexChanged);
      // 
      // this
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;

      this.Controls.Add(this._TableLayoutPanel);
      this.Name = "BFamilyTypeControl";
      this._TableLayoutPanel.ResumeLayout(false);
      this._TableLayoutPanel.PerformLayout();
      this.ResumeLayout(false);
    }

    private void InitializeComponentText()
    {
      this._FamilyNameLabel.Text = BElementControls.BFamilyTypeControl_FamilyNameLabel;
      this._FamilyTypeNameLabel.Text = BElementControls.BFamilyTypeControl_FamilyTypeNameLabel;
    }
  }
}
