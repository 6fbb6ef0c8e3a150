/*
 * Edits the column base stiffener choice. Three radio buttons pick none, simple (stored as simple
 * or complex) or trapezoid, and a check box sets the upper-plate flag. Each handler writes its
 * choice straight into ThisData. SetEnabled then shows or hides the "Stiffeners" layout page,
 * re-evaluates the check box and raises StiffenersChanged, after which the Stiffeners, Welds and
 * Anchorage parts of ColumnBaseExtension are refreshed. SetDialog_Common pushes the stored type
 * back onto the buttons and relies on their handlers, while SetLayout_Common enables the buttons
 * from the section shape and joint code.
 */
using REX.Common;
using REX.DSteelConnColumnB;
using static REX.DSteelConnColumnB.Data;
using REX.Common.Steel.Connections;
using System;
using System.ComponentModel;
using System.Windows.Forms;
using ColumnBaseJoint;
using ConnectionEditing;

namespace SteelConnectionColumn.Ui
{
  internal class BaseStiffenersPanel : ConnectionEditorControl
  {
    /// <summary>
    /// Raised by SetEnabled and by the check box handler after the stiffener data has changed; no
    /// arguments are passed, so listeners read the new state from the data.
    /// </summary>
    public delegate void StiffenersChangedHandler();
    public event StiffenersChangedHandler StiffenersChanged;

    private IContainer components = null;
    private GroupBox GroupBox1;
    private CheckBox CheckBox1;
    private RadioButton RadioButton2;
    private RadioButton RadioButton1;
    private RadioButton RadioButton3;

    public BaseStiffenersPanel()
    {
      InitializeComponent();
    }

    public BaseStiffenersPanel(REXExtension Ext) : base(Ext)
    {
      InitializeComponent();
    }

		/// <summary>
		/// Hides the Angles and Bearning layout items and always enables the simple button, then
		/// sets the trapezoid button and the upper-plate box from the current section shape and
		/// code.
		/// </summary>
		protected override void SetLayout_Common()
		{
      ThisExtension.Layout.GetItem("Angles").Visible = false;
      ThisExtension.Layout.GetItem("Bearning").Visible = false;
      RadioButton1.Enabled = true;

      UpdateTrapezoidAvailability();
		}

		/// <summary>
		/// Each button is set to whether the stored type matches it, and simple and complex both
		/// map to RadioButton1. Assigning a new Checked value fires that button's CheckedChanged
		/// handler, which rewrites the type and runs SetEnabled. A button that already matches
		/// fires nothing, so rs records that case and SetEnabled is called directly. Example: a
		/// trapezoid type with RadioButton2 already checked leaves all three buttons unchanged, rs
		/// is true and SetEnabled runs once.
		/// </summary>
		protected override void SetDialog_Common()
		{
			bool rs = false;
			bool l = ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.none;
			if (RadioButton3.Checked == l)
				rs = true;
			else
				RadioButton3.Checked = l;

			l = ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.simple || ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.complex;
			if (RadioButton1.Checked == l)
				rs = true;
			else
				RadioButton1.Checked = l;

			l = ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.trapezoid;
			if (RadioButton2.Checked == l)
				rs = true;
			else
				RadioButton2.Checked = l;

			if (rs)
				SetEnabled();

			// Set after the button handlers may have changed the type; a changed value fires
			// CheckBox1_CheckedChanged, which can switch between simple and complex under CM66 or
			// EURO.
			CheckBox1.Checked = ThisData.BaseStiffTypes.isUpperPlate;
		}

		/// <summary>
		/// The buttons' handlers write the stiffener type and the upper plate into the data as the
		/// user changes them, so nothing is left to read back.
		/// </summary>
		protected override void SetData_Common()
		{
		}

    public void Model_BaseTypes_Common_Frm_init()
    {
    }

    private void SetEnableStiffenersWithPlates()
    {

      if (ThisData.Global.code == JointCodeNumber.UNKNOWN || ((RadioButton2.Checked && (ThisData.Global.code != JointCodeNumber.CM66 && ThisData.Global.code != JointCodeNumber.EURO)) || RadioButton1.Checked))
      {
        if (ThisData.SectionShapeType.sectionShapeType == SectionShapeTypeParams.SectionShapeType.I)
          CheckBox1.Enabled = true;
        else
        {
          CheckBox1.Enabled = false;
          // Clearing Checked fires CheckBox1_CheckedChanged, so a disabled box also resets
          // isUpperPlate in the data.
          CheckBox1.Checked = false;
        }
      }
      else
      {
        CheckBox1.Enabled = false;
        CheckBox1.Checked = false;
      }
    }

    private void SetEnabled()
    {
      // The stored type, not the buttons, decides whether the Stiffeners page is shown; only none
      // hides it.
      switch (ThisData.BaseStiffTypes.stiffType)
      {
        case BaseStiffTypesParams.StiffTypes.none:
          ThisExtension.Layout.GetItem("Stiffeners").Visible = false;
          break;
        case BaseStiffTypesParams.StiffTypes.simple:
          ThisExtension.Layout.GetItem("Stiffeners").Visible = true;
          break;
        case BaseStiffTypesParams.StiffTypes.trapezoid:
          ThisExtension.Layout.GetItem("Stiffeners").Visible = true;
          break;
        case BaseStiffTypesParams.StiffTypes.complex:
          ThisExtension.Layout.GetItem("Stiffeners").Visible = true;
          break;
      }
      // If the current page was just hidden, or no page is current, the layout falls back to
      // Column before Setup applies the visibility changes.
      REXLayoutItem sp = ThisExtension.Layout.Current;
      if(sp == null || !sp.Visible)
        ThisExtension.Layout.SelectLayout("Column");
      ThisExtension.Layout.Setup();

      SetEnableStiffenersWithPlates();

      // Called on every type change, including the ones triggered from SetDialog_Common.
      StiffenersChanged();
    }

    private void RadioButton3_Click(object sender, EventArgs e)
    {
      RadioButton rb = (RadioButton)sender;
      // The handler is wired to CheckedChanged, which also fires when a sibling unchecks this
      // button; only the newly checked button acts.
      if (rb.Checked == false)
        return;
      ThisData.BaseStiffTypes.stiffType = BaseStiffTypesParams.StiffTypes.none;

      SetEnabled();

			((ColumnBaseExtension)ThisExtension).Welds.RefreshStiffenerState();
			((ColumnBaseExtension)ThisExtension).Anchorage.RefreshAll();
    }

    private void RadioButton1_Click(object sender, EventArgs e)
    {
      RadioButton rb = (RadioButton)sender;
      if (rb.Checked == false)
        return;
      // CM66 and EURO keep two types behind this one button and choose between them by the
      // upper-plate flag; other codes always store simple.
      if ((ThisData.Global.code == JointCodeNumber.CM66 || ThisData.Global.code == JointCodeNumber.EURO))
      {
        if (ThisData.BaseStiffTypes.isUpperPlate)
          ThisData.BaseStiffTypes.stiffType = BaseStiffTypesParams.StiffTypes.complex;
        else
          ThisData.BaseStiffTypes.stiffType = BaseStiffTypesParams.StiffTypes.simple;
      }
      else
        ThisData.BaseStiffTypes.stiffType = BaseStiffTypesParams.StiffTypes.simple;

      // SetEnabled runs first so the Stiffeners page visibility is settled before that page
      // reloads its dialog from the new type.
      SetEnabled();
			((ColumnBaseExtension)ThisExtension).Stiffeners.SetDialog();

			((ColumnBaseExtension)ThisExtension).Welds.RefreshStiffenerState();
			((ColumnBaseExtension)ThisExtension).Anchorage.RefreshAll();
    }

    private void RadioButton2_CheckedChanged(object sender, EventArgs e)
    {
      RadioButton rb = (RadioButton)sender;
      if (rb.Checked == false)
        return;
      ThisData.BaseStiffTypes.stiffType = BaseStiffTypesParams.StiffTypes.trapezoid;

      SetEnabled();
			((ColumnBaseExtension)ThisExtension).Stiffeners.SetDialog();

			((ColumnBaseExtension)ThisExtension).Welds.RefreshStiffenerState();
			((ColumnBaseExtension)ThisExtension).Anchorage.RefreshAll();
    }

    private void CheckBox1_CheckedChanged(object sender, EventArgs e)
    {

      CheckBox checkBoxChangedPlatesPos = (CheckBox)sender;

      if (checkBoxChangedPlatesPos.Checked == true)
        ThisData.BaseStiffTypes.isUpperPlate = true;
      else
        ThisData.BaseStiffTypes.isUpperPlate = false;

      // Under _515 and _514 the flag turns simple stiffeners into complex ones and back; for the
      // other types and codes the type stays as chosen and only the flag changes.
      if ((ThisData.Global.code == JointCodeNumber.CM66 || ThisData.Global.code == JointCodeNumber.EURO) && RadioButton1.Checked)
      {
        if (ThisData.BaseStiffTypes.isUpperPlate)
          ThisData.BaseStiffTypes.stiffType = BaseStiffTypesParams.StiffTypes.complex;
        else
          ThisData.BaseStiffTypes.stiffType = BaseStiffTypesParams.StiffTypes.simple;
      }

      // Listeners are notified before the dependent views refresh; SetEnabled is not run here, so
      // the Stiffeners page visibility stays as it was.
      StiffenersChanged();
			((ColumnBaseExtension)ThisExtension).Stiffeners.SetDialog();

			((ColumnBaseExtension)ThisExtension).Welds.RefreshStiffenerState();
			((ColumnBaseExtension)ThisExtension).Anchorage.RefreshAll();
    }
    /// <summary>
    /// Enables the stiffeners with plate only for H and R sections
    /// </summary>
    public void UpdateTrapezoidAvailability()
    {

      if (ThisData.SectionShapeType.sectionShapeType == SectionShapeTypeParams.SectionShapeType.I || ThisData.SectionShapeType.sectionShapeType == SectionShapeTypeParams.SectionShapeType.R)
        RadioButton2.Enabled = true;
      else
        RadioButton2.Enabled = false;

			// The shape also limits the upper-plate box, so the box is re-evaluated together with
			// the button.
			SetEnableStiffenersWithPlates();
		}

    protected override void Dispose(bool disposing)
    {
      if (disposing && components != null)
        components.Dispose();
      base.Dispose(disposing);
    }

    /// <summary>
    /// Every radio handler is bound to CheckedChanged, which is why each one begins by ignoring the
    /// unchecked case.
    /// </summary>
    private void InitializeComponent()
    {
      ComponentResourceManager resources = new ComponentResourceManager(typeof(BaseStiffenersPanel));
      GroupBox1 = new GroupBox();
      CheckBox1 = new CheckBox();
      RadioButton2 = new RadioButton();
      RadioButton1 = new RadioButton();
      RadioButton3 = new RadioButton();
      GroupBox1.SuspendLayout();
      SuspendLayout();
      // 
      // GroupBox1
      // 
      GroupBox1.Controls.Add(CheckBox1);
      GroupBox1.Controls.Add(RadioButton2);
      GroupBox1.Controls.Add(RadioButton1);
      GroupBox1.Controls.Add(RadioButton3);
      resources.ApplyResources(GroupBox1, "StiffenersGroupBox");
      GroupBox1.Name = "StiffenersGroupBox";
      GroupBox1.TabStop = false;
      // 
      // CheckBox1
      // 
      resources.ApplyResources(CheckBox1, "StiffenersWithPlateUpCheckBox");
      CheckBox1.Name = "StiffenersWithPlateUpCheckBox";
      CheckBox1.UseVisualStyleBackColor = true;
      CheckBox1.CheckedChanged += new EventHandler(CheckBox1_CheckedChanged);
      // 
      // RadioButton2
      // 
      resources.ApplyResources(RadioButton2, "StiffenersWithPlateRadioButton");
      RadioButton2.Name = "StiffenersWithPlateRadioButton";
      RadioButton2.TabStop = true;
      RadioButton2.UseVisualStyleBackColor = true;
      RadioButton2.CheckedChanged += new EventHandler(RadioButton2_CheckedChanged);
      // 
      // RadioButton1
      // 
      resources.ApplyResources(RadioButton1, "SimpleStiffenersRadioButton");
      RadioButton1.Name = "SimpleStiffenersRadioButton";
      RadioButton1.TabStop = true;
      RadioButton1.UseVisualStyleBackColor = true;
      RadioButton1.CheckedChanged += new EventHandler(RadioButton1_Click);
      // 
      // RadioButton3
      // 
      resources.ApplyResources(RadioButton3, "NoneRadioButton");
      RadioButton3.Name = "NoneRadioButton";
      RadioButton3.TabStop = true;
      RadioButton3.UseVisualStyleBackColor = true;
      RadioButton3.CheckedChanged += new EventHandler(RadioButton3_Click);
      // 
      // BaseStiffenersPanel
      // 
      resources.ApplyResources(this, "$this");
      AutoScaleMode = AutoScaleMode.Font;
      Controls.Add(GroupBox1);
      Name = "UsrCtrlBaseTypeFix";
      GroupBox1.ResumeLayout(false);
      GroupBox1.PerformLayout();
      ResumeLayout(false);
    }
  }
}
