/*
 * Dialog that shows one element's family choice, family image and extra parameters side by side,
 * with a Close button. Setting Element passes it to the three child controls and hooks its
 * FamilyNameChanged event; a family change hands the element to the type and image controls again
 * and repaints the form. When shown, the form takes its owner's icon and builds its title from the
 * owner's text and the element's name.
 */
namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
  using System;

  using System.Windows.Forms;

  using REX.Bridges.Common.Extension;

  using REX.Bridges.Common.Bridge;

  public class BMoreParametersForm : BExtensionForm
  {
    public BMoreParametersForm() :
      base()
    {
      this.InitializeComponent();
      this.InitializeComponentText();
    }

    public BMoreParametersForm(BExtension extension) :
      base(extension)
    {
      this.InitializeComponent();
      this.InitializeComponentText();
    }

    #region MISC
    private void InitializeComponentText()
    {
      this._CloseButton.Text = REX.Bridges.Common.Resources.Strings.BElementControls.CloseButton;
    }

    protected virtual void OnCloseButtonClick(object sender, EventArgs e)
    {
      this.Close();
    }
    #endregion

    #region PROPERTIES.PUBLIC
    private BElement _Element;

    protected virtual void OnBridgeElementChanged(BElement previousValue)
    {
      if (previousValue != null)
      {
        // The earlier element is unhooked so its family changes no longer reach this form.
        previousValue.FamilyNameChanged -= OnFamilyNameChanged;
      }

      if (this._Element != null)
      {
        this.FamilyTypeControlCore.Element = this._Element;
        this.FamilyImageControlCore.Element = this._Element;
        this.MoreParametersControlCore.Element = this._Element;

        this.Element.FamilyNameChanged += OnFamilyNameChanged;
      }
      else
      {
        this.FamilyTypeControlCore.Element = null;
        this.FamilyImageControlCore.Element = null;
        this.MoreParametersControlCore.Element = null;
      }
    }

    protected virtual void OnFamilyNameChanged(object sender, EventArgs e)
    {
      // BFamilyTypeControl ignores assigning the element it already holds, so this does not rebind
      // its lists. The parameters control is left out because its own MoreParametersChanged hook
      // refreshes it.
      this.FamilyTypeControlCore.Element = this._Element;
      this.FamilyImageControlCore.Element = this._Element;

      this.Invalidate(true);
    }
    #endregion

    #region OVERRIDES
    protected override void OnShown(EventArgs e)
    {
      base.OnShown(e);

      this.Icon = ((this.Owner != null) ? this.Owner.Icon : null);

      this.Text = ((this.Owner != null) ? this.Owner.Text + " - " : null);
      // With owner text "Bridge" and element name "Deck 1" the title is "Bridge - Deck 1"; with no
      // owner it is just "Deck 1"; with no element it is cleared.
      this.Text = ((this.Element != null) ? this.Text + this.Element.Name : null);
    }
    #endregion

    #region PROPERTIES.PUBLIC

    public virtual BElement Element
    {
      get
      {
        return this._Element;
      }
      set
      {
        // A null value always passes, so assigning null again still runs OnBridgeElementChanged
        // and clears the three child controls.
        if ((this._Element != value) || (value == null))
        {
          // The old value is kept so OnBridgeElementChanged can remove its handler.
          BElement previousValue = this.Element;

          this._Element = value;

          this.OnBridgeElementChanged(previousValue);
        }
      }
    }
    #endregion

    #region PROPERTIES.PROTECTED
    protected virtual BMoreParametersControl MoreParametersControlCore
    {
      get
      {
        return this._MoreParametersControlCore;
      }
    }

    protected virtual BFamilyTypeControl FamilyTypeControlCore
    {
      get
      {
        return this._FamilyTypeControlCore;
      }
    }

    protected virtual BElementFamilyImageControl FamilyImageControlCore
    {
      get
      {
        return this._FamilyImageControlCore;
      }
    }
    #endregion

    #region GENERATED
    /// <summary>
    /// Puts the family type control and parameters list in the left pane of a split panel, the
    /// family image in the right pane and the Close button in a bar docked at the bottom; each
    /// child starts with a null Element.
    /// </summary>
    private void InitializeComponent()
    {
      this._Panel = new REX.Bridges.Common.Resources.Dialogs.Common.BPanel();
      this._SingleTabPanel = new REX.Bridges.Common.Resources.Dialogs.Common.BSingleTabPanel();
      this._SplitPanel = new REX.Bridges.Common.Resources.Dialogs.Common.BSplitPanel();
      this._LeftTableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
      this._FamilyTypeControlCore = new REX.Bridges.Common.Resources.Dialogs.Bridge.BFamilyTypeControl();
      this._MoreParametersControlCore = new REX.Bridges.Common.Resources.Dialogs.Bridge.BMoreParametersControl();
      this._RightTableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
      this._FamilyImageControlCore = new REX.Bridges.Common.Resources.Dialogs.Bridge.BElementFamilyImageControl();
      this._FlowLayoutPanel = new REX.Bridges.Common.Resources.Dialogs.Common.BFlowLayoutPanel();
      this._CloseButton = new REX.Bridges.Common.Resources.Dialogs.Common.BButton();
      this._Panel.SuspendLayout();
      this._SingleTabPanel.SuspendLayout();
      this._SplitPanel.Panel1.SuspendLayout();
      this._SplitPanel.Panel2.SuspendLayout();
      this._SplitPanel.SuspendLayout();
      this._LeftTableLayoutPanel.SuspendLayout();
      this._RightTableLayoutPanel.SuspendLayout();
      this._FlowLayoutPanel.SuspendLayout();
      this.SuspendLayout();
      // 
      // _Panel
      // 
      this._Panel.Controls.Add(this._SingleTabPanel);
      this._Panel.Dock = System.Windows.Forms.DockStyle.Fill;
      this._Panel.Extension = null;
      this._Panel.Location = new System.Drawing.Point(0, 0);
      this._Panel.Name = "_Panel";
      this._Panel.Padding = new System.Windows.Forms.Padding(3);
      this._Panel.Size = new System.Drawing.Size(594, 366);
      this._Panel.TabIndex = 0;
      // 
      // _SingleTabPanel
      // 
      this._SingleTabPanel.Controls.Add(this._SplitPanel);
      this._SingleTabPanel.Dock = System.Windows.Forms.DockStyle.Fill;
      this._SingleTabPanel.Extension = null;
      this._SingleTabPanel.Location = new System.Drawing.Point(3, 3);
      this._SingleTabPanel.Name = "_SingleTabPanel";
      this._SingleTabPanel.Size = new System.Drawing.Size(588, 360);
      this._SingleTabPanel.TabIndex = 0;
      this._SingleTabPanel.UseShadow = false;
      // 
      // _SplitPanel
      // 
      this._SplitPanel.Extension = null;
      this._SplitPanel.Location = new System.Drawing.Point(9, 9);
      this._SplitPanel.Name = "_SplitPanel";
      // 
      // _SplitPanel.Panel1
      // 
      this._SplitPanel.Panel1.Controls.Add(this._LeftTableLayoutPanel);
      // 
      // _SplitPanel.Panel2
      // 
      this._SplitPanel.Panel2.Controls.Add(this._RightTableLayoutPanel);
      this._SplitPanel.Size = new System.Drawing.Size(568, 340);
      this._SplitPanel.SplitterDistance = 188;
      this._SplitPanel.TabIndex = 1;
      // 
      // _LeftTableLayoutPanel
      // 
      this._LeftTableLayoutPanel.ColumnCount = 1;
      this._LeftTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
      this._LeftTableLayoutPanel.Controls.Add(this._FamilyTypeControlCore, 0, 2);
      this._LeftTableLayoutPanel.Controls.Add(this._MoreParametersControlCore, 0, 3);
      this._LeftTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
      this._LeftTableLayoutPanel.Location = new System.Drawing.Point(0, 0);
      this._LeftTableLayoutPanel.Name = "_LeftTableLayoutPanel";
      this._LeftTableLayoutPanel.RowCount = 5;
      this._LeftTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
      this._LeftTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
      this._LeftTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
      this._LeftTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
      this._LeftTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
      this._LeftTableLayoutPanel.Size = new System.Drawing.Size(188, 340);
      this._LeftTableLayoutPanel.TabIndex = 0;
      // 
      // _FamilyTypeControlCore
      // 
      this._FamilyTypeControlCore.Anchor = ((System.Windows.Forms.AnchorStyles) ((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                  | System.Windows.Forms.AnchorStyles.Left)
                  | System.Windows.Forms.AnchorStyles.Right)));
      this._FamilyTypeControlCore.Element = null;
      this._FamilyTypeControlCore.Extension = null;
      this._FamilyTypeControlCore.Location = new System.Drawing.Point(3, 3);
      this._FamilyTypeControlCore.Name = "_FamilyTypeControlCore";
      this._FamilyTypeControlCore.Size = new System.Drawing.Size(182, 54);
      this._FamilyTypeControlCore.TabIndex = 2;
      this._FamilyTypeControlCore.ThisExtension = null;
      // 
      // _MoreParametersControlCore
      // 
      this._MoreParametersControlCore.Anchor = ((System.Windows.Forms.AnchorStyles) ((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                  | System.Windows.Forms.AnchorStyles.Left)
                  | System.Windows.Forms.AnchorStyles.Right)));
      this._MoreParametersControlCore.Element = null;
      this._MoreParametersControlCore.Extension = null;
      this._MoreParametersControlCore.Location = new System.Drawing.Point(3, 63);
      this._MoreParametersControlCore.Name = "_MoreParametersControlCore";
      this._MoreParametersControlCore.Size = new System.Drawing.Size(182, 0);
      this._MoreParametersControlCore.TabIndex = 3;
      // 
      // _RightTableLayoutPanel
      // 
      this._RightTableLayoutPanel.ColumnCount = 1;
      this._RightTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
      this._RightTableLayoutPanel.Controls.Add(this._FamilyImageControlCore, 0, 0);
      this._RightTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
      this._RightTableLayoutPanel.Location = new System.Drawing.Point(0, 0);
      this._RightTableLayoutPanel.Name = "_RightTableLayoutPanel";
      this._RightTableLayoutPanel.RowCount = 1;
      this._RightTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
      this._RightTableLayoutPanel.Size = new System.Drawing.Size(376, 340);
      this._RightTableLayoutPanel.TabIndex = 0;
      // 
      // _FamilyImageControlCore
      // 
      this._FamilyImageControlCore.BackColor = System.Drawing.Color.White;
      this._FamilyImageControlCore.BorderColor = System.Drawing.Color.Black;
      this._FamilyImageControlCore.Dock = System.Windows.Forms.DockStyle.Fill;
      this._FamilyImageControlCore.Element = null;
      this._FamilyImageControlCore.Extension = null;
      this._FamilyImageControlCore.Image = null;
      this._FamilyImageControlCore.Location = new System.Drawing.Point(3, 3);
      this._FamilyImageControlCore.Name = "_FamilyImageControlCore";
      this._FamilyImageControlCore.Size = new System.Drawing.Size(370, 334);
      this._FamilyImageControlCore.TabIndex = 0;
      // 
      // _FlowLayoutPanel
      // 
      this._FlowLayoutPanel.Controls.Add(this._CloseButton);
      this._FlowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Bottom;
      this._FlowLayoutPanel.Extension = null;
      this._FlowLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft;
      this._FlowLayoutPanel.Location = new System.Drawing.Point(0, 360);
      this._FlowLayoutPanel.Name = "_FlowLayoutPanel";
      this._FlowLayoutPanel.Padding = new System.Windows.Forms.Padding(6, 6, 6, 9);
      this._FlowLayoutPanel.Size = new System.Drawing.Size(594, 35);
      this._FlowLayoutPanel.TabIndex = 0;
      // 
      // _CloseButton
      // 
      this._CloseButton.Location = new System.Drawing.Point(516, 3);
      this._CloseButton.Name = "_CloseButton";
      this._CloseButton.Size = new System.Drawing.Size(75, 23);
      this._CloseButton.TabIndex = 0;
      this._CloseButton.UseVisualStyleBackColor = true;
      this._CloseButton.Click += new System.EventHandler(this.OnCloseButtonClick);
      // 
      // BMoreParametersForm
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.ClientSize = new System.Drawing.Size(594, 395);
      this.Controls.Add(this._Panel);
      this.Controls.Add(this._FlowLayoutPanel);
      this.Name = "BMoreParametersForm";
      this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
      this.Text = "BMoreParametersForm";
      this._Panel.ResumeLayout(false);
      this._SingleTabPanel.ResumeLayout(false);
      this._SplitPanel.Panel1.ResumeLayout(false);
      this._SplitPanel.Panel2.ResumeLayout(false);
      this._SplitPanel.ResumeLayout(false);
      this._LeftTableLayoutPanel.ResumeLayout(false);
      this._RightTableLayoutPanel.ResumeLayout(false);
      this._FlowLayoutPanel.ResumeLayout(false);
      this.ResumeLayout(false);
    }

    private REX.Bridges.Common.Resources.Dialogs.Common.BPanel _Panel;
    private REX.Bridges.Common.Resources.Dialogs.Common.BSingleTabPanel _SingleTabPanel;
    private REX.Bridges.Common.Resources.Dialogs.Common.BSplitPanel _SplitPanel;
    private System.Windows.Forms.TableLayoutPanel _LeftTableLayoutPanel;
    private System.Windows.Forms.TableLayoutPanel _RightTableLayoutPanel;
    private BFamilyTypeControl _FamilyTypeControlCore;
    private BElementFamilyImageControl _FamilyImageControlCore;
    private BMoreParametersControl _MoreParametersControlCore;

    private REX.Bridges.Common.Resources.Dialogs.Common.BFlowLayoutPanel _FlowLayoutPanel;
    private REX.Bridges.Common.Resources.Dialogs.Common.BButton _CloseButton;
    #endregion
  }
}
