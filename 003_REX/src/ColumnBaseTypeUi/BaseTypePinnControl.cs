/*
 * Provides the editor panel where the user picks how a pinned column base is completed (welds or
 * angles), what kind of stiffeners it has, and whether a bearing plate exists. The SetDialog
 * methods push the connection data into the radio buttons and check box. The CheckedChanged
 * handlers write the user's choices back into ThisData and then call FitLayouts. FitLayouts and
 * RefreshControlVisibility go through the base Query with a query name, and the overrides here
 * turn that name into a code-independent or Robot variant. Those variants show or hide the
 * "Angles", "Stiffeners" and "Bearning" layout items and enable or disable the groups.
 */
namespace ColumnBaseTypeUi
{
	using System;
	using System.ComponentModel;
	using System.Drawing;
	using ColumnBaseJoint;
	using ConnectionEditing;
	using REX.Common;
	using REX.DSteelConnColumnB;
	using static REX.DSteelConnColumnB.Data;

	using System.Windows.Forms;

	internal class BaseTypePinnControl : ConnectionEditorControl
	{
		/// <summary>
		/// Signature of LayoutChanged: it takes no arguments and is raised at the end of both
		/// FitLayouts variants.
		/// </summary>
		public delegate void LayoutChangedHandler();

		/// <summary>
		/// Unlike the extension overload, this constructor only builds the designer controls and
		/// skips InitializeControl.
		/// </summary>
		public BaseTypePinnControl()
		{
			InitializeComponent();
		}

		/// <summary>
		/// InitializeComponent runs first so the group boxes exist before InitializeControl's setup
		/// places more controls inside them.
		/// </summary>
		public BaseTypePinnControl(REXExtension Ext)
			: base(Ext)
		{
			InitializeComponent();
			this.InitializeControl();
		}


		// Construción del Layout de la pestaña de base y pinn

		#region Componepnts

		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Holds the welds and angles radio buttons that set pinnCompl.
		/// InitializeControl_CodeIndependent later adds the bearing check box to it.
		/// </summary>
		private System.Windows.Forms.GroupBox anglesGroupBox;
		private System.Windows.Forms.RadioButton anglesRadioButton;
		private System.Windows.Forms.RadioButton weldsRadioButton;
		/// <summary>
		/// The three stiffener-type buttons share this container, so WinForms keeps them mutually
		/// exclusive. The nested plate-side box forms its own exclusive pair.
		/// </summary>
		private System.Windows.Forms.GroupBox stiffenersTypeGroupBox;
		private System.Windows.Forms.RadioButton stiffenersWithPlateRadioButton;
		private System.Windows.Forms.RadioButton simpleStiffenersRadioButton;
		private System.Windows.Forms.RadioButton noneRadioButton;
		/// <summary>
		/// The two plate-side buttons get no CheckedChanged handler, so this control never writes
		/// their choice into the data.
		/// </summary>
		private System.Windows.Forms.GroupBox plateSideGroupBox;
		private System.Windows.Forms.RadioButton plateOutsideRadioButton;
		private System.Windows.Forms.RadioButton plateInsideRadioButton;
		/// <summary>
		/// Not created in InitializeComponent; InitializeControl_CodeIndependent builds it,
		/// positions it and hooks its handler.
		/// </summary>
		private System.Windows.Forms.CheckBox bearingCheckBox;

		/// <summary>
		/// Text, size and position come from resources keyed by each control's resource name.
		/// Layout is suspended while children are added and resumed at the end to avoid repeated
		/// relayout.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager Resources = new System.ComponentModel.ComponentResourceManager(typeof(BaseTypePinnControl));
			this.anglesGroupBox = new System.Windows.Forms.GroupBox();
			this.anglesRadioButton = new System.Windows.Forms.RadioButton();
			this.weldsRadioButton = new System.Windows.Forms.RadioButton();
			this.stiffenersTypeGroupBox = new System.Windows.Forms.GroupBox();
			this.plateSideGroupBox = new System.Windows.Forms.GroupBox();
			this.plateOutsideRadioButton = new System.Windows.Forms.RadioButton();
			this.plateInsideRadioButton = new System.Windows.Forms.RadioButton();
			this.stiffenersWithPlateRadioButton = new System.Windows.Forms.RadioButton();
			this.simpleStiffenersRadioButton = new System.Windows.Forms.RadioButton();
			this.noneRadioButton = new System.Windows.Forms.RadioButton();

			this.anglesGroupBox.SuspendLayout();
			this.stiffenersTypeGroupBox.SuspendLayout();
			this.plateSideGroupBox.SuspendLayout();
			this.SuspendLayout();

			// anglesGroupBox Base and top ties
			this.anglesGroupBox.Controls.Add(this.anglesRadioButton);
			this.anglesGroupBox.Controls.Add(this.weldsRadioButton);
			Resources.ApplyResources(this.anglesGroupBox, "AnglesGroupBox");
			this.anglesGroupBox.Name = "AnglesGroupBox";
			this.anglesGroupBox.TabStop = false;
						
			// anglesRadioButton Angles
			Resources.ApplyResources(this.anglesRadioButton, "AnglesRadioButton");
			this.anglesRadioButton.Name = "AnglesRadioButton";
			this.anglesRadioButton.TabStop = true;
			this.anglesRadioButton.UseVisualStyleBackColor = true;
			this.anglesRadioButton.CheckedChanged += new System.EventHandler(this.AnglesRadioButton_CheckedChanged);
						
			// weldsRadioButton Welds
			Resources.ApplyResources(this.weldsRadioButton, "WeldsRadioButton");
			this.weldsRadioButton.Name = "WeldsRadioButton";
			this.weldsRadioButton.TabStop = true;
			this.weldsRadioButton.UseVisualStyleBackColor = true;
			this.weldsRadioButton.CheckedChanged += new System.EventHandler(this.WeldsRadioButton_CheckedChanged);

			// stiffenersTypeGroupBox Stiffers
			this.stiffenersTypeGroupBox.Controls.Add(this.plateSideGroupBox);
			this.stiffenersTypeGroupBox.Controls.Add(this.stiffenersWithPlateRadioButton);
			this.stiffenersTypeGroupBox.Controls.Add(this.simpleStiffenersRadioButton);
			this.stiffenersTypeGroupBox.Controls.Add(this.noneRadioButton);
			Resources.ApplyResources(this.stiffenersTypeGroupBox, "StiffenersTypeGroupBox");
			this.stiffenersTypeGroupBox.Name = "StiffenersTypeGroupBox";
			this.stiffenersTypeGroupBox.TabStop = false;

			// plateSideGroupBox  Stiffers with plate
			this.plateSideGroupBox.Controls.Add(this.plateOutsideRadioButton);
			this.plateSideGroupBox.Controls.Add(this.plateInsideRadioButton);
			Resources.ApplyResources(this.plateSideGroupBox, "groupBox4");
			this.plateSideGroupBox.Name = "groupBox4";
			this.plateSideGroupBox.TabStop = false;

			// plateOutsideRadioButton   Stiffers with plate on the outside
			Resources.ApplyResources(this.plateOutsideRadioButton, "radioButton9");
			this.plateOutsideRadioButton.Name = "radioButton9";
			this.plateOutsideRadioButton.TabStop = true;
			this.plateOutsideRadioButton.UseVisualStyleBackColor = true;

			// plateInsideRadioButton Stiffers with plate inside
			Resources.ApplyResources(this.plateInsideRadioButton, "radioButton10");
			this.plateInsideRadioButton.Name = "radioButton10";
			this.plateInsideRadioButton.TabStop = true;
			this.plateInsideRadioButton.UseVisualStyleBackColor = true;

			// stiffenersWithPlateRadioButton Stiffers with plate
			Resources.ApplyResources(this.stiffenersWithPlateRadioButton, "StiffenersWithPlateRadioButton");
			this.stiffenersWithPlateRadioButton.Name = "StiffenersWithPlateRadioButton";
			this.stiffenersWithPlateRadioButton.TabStop = true;
			this.stiffenersWithPlateRadioButton.UseVisualStyleBackColor = true;
			this.stiffenersWithPlateRadioButton.CheckedChanged += new System.EventHandler(this.StiffenersWithPlateRadioButton_CheckedChanged);

			// simpleStiffenersRadioButton Simple stiffeners
			Resources.ApplyResources(this.simpleStiffenersRadioButton, "SimpleStiffenersRadioButton");
			this.simpleStiffenersRadioButton.Name = "SimpleStiffenersRadioButton";
			this.simpleStiffenersRadioButton.TabStop = true;
			this.simpleStiffenersRadioButton.UseVisualStyleBackColor = true;
			this.simpleStiffenersRadioButton.CheckedChanged += new System.EventHandler(this.SimpleStiffenersRadioButton_CheckedChanged);

			// noneRadioButton Without Stiffeners
			Resources.ApplyResources(this.noneRadioButton, "NoneRadioButton");
			this.noneRadioButton.Name = "NoneRadioButton";
			this.noneRadioButton.TabStop = true;
			this.noneRadioButton.UseVisualStyleBackColor = true;
			this.noneRadioButton.CheckedChanged += new System.EventHandler(this.NoneRadioButton_CheckedChanged);

			// UsrCtrlDesignBaseTypes
			Resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.anglesGroupBox);
			this.Controls.Add(this.stiffenersTypeGroupBox);
			this.Name = "UsrCtrlBaseTypePinn";
			this.anglesGroupBox.ResumeLayout(false);
			this.anglesGroupBox.PerformLayout();
			this.stiffenersTypeGroupBox.ResumeLayout(false);
			this.stiffenersTypeGroupBox.PerformLayout();
			this.plateSideGroupBox.ResumeLayout(false);
			this.plateSideGroupBox.PerformLayout();
			this.ResumeLayout(false);
		}

		#endregion

		#region Opciones del check para el box
		/// <summary>
		/// These names are matched in both Query_CodeIndependent and Query_Robot, so a rename must
		/// keep the constants and the switch cases in agreement.
		/// </summary>
		private const string FitLayoutsQuery = "FitLayouts";
		private const string ShowProperControlsQuery = "ShowProperControls";
		#endregion

		#region Evento 
		/// <summary>
		/// Raised after every layout fit so listeners can react to items that were shown or hidden.
		/// </summary>
		public event LayoutChangedHandler LayoutChanged;
		#endregion

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// This method is used to initialize all common controls.
		/// Note that no layout was set to use with this control at this stage.
		/// This method doesn't initialize controls depending on code
		/// </summary>
		protected override void InitializeControl_Common()
		{
		}

       /// <summary>
       /// Method which initializes controls for Robot
		/// Note that no layout was set to use with this control at this stage.
		/// This method doesn't initialize controls depending on code
       /// </summary>
		protected override void InitializeControl_CodeIndependent()
		{
			// The check box goes into anglesGroupBox so the bearing option sits with the
			// completion choice that FitLayouts ties it to.
			this.bearingCheckBox = new System.Windows.Forms.CheckBox();
			//  Initializes the specific control of the local design
			this.anglesGroupBox.Controls.Add(this.bearingCheckBox);			

			this.bearingCheckBox.Name = "BearingCheckBox";			
			this.bearingCheckBox.UseVisualStyleBackColor = true;

			// Setup starts with the bearing marked as existing; SetDialog_CodeIndependent later
			// copies Bearing.Exists into the check box.
			this.ThisData.Bearing.Exists = true;

			// Radio buttons position
			this.weldsRadioButton.Location = new System.Drawing.Point(18, 23);
			// The rows sit 33 pixels apart: welds at y 23, angles at y 56, and the bearing check
			// box below at y 89.
			this.anglesRadioButton.Location = new System.Drawing.Point(18, 56);

			// Bearning check
			this.bearingCheckBox.Location = new System.Drawing.Point(18, 89);
			this.bearingCheckBox.Size = new System.Drawing.Size(87, 17);			
			this.bearingCheckBox.Text = REX.DSteelConnColumnB.Resources.Strings.Texts.LayoutBearning(); 

			this.bearingCheckBox.CheckedChanged += new System.EventHandler(this.BearingCheckBox_CheckedChanged);
		}

		#region Design control   Matherial Detail
		/// <summary>
		/// Method that displays the specific control of this layout in the ressquema
		/// Note that no layout was set to use with this control at this stage
		/// This method is called by the main dialog before calling SetDialog (for refreshing)
		/// </summary>
		protected override void SetLayout_Common()
		{
			// Only enablement is refreshed here; layout visibility is handled by FitLayouts.
			this.RefreshControlVisibility();
		}
		#endregion

		/// <summary>
		/// Insert code in this method to load the local design data into the local controls
		/// This method needn't translate the data in any specific way:
		/// The dialog must contain the current connection data expressed in the current code in current materials and profiles
		/// </summary>
		protected override void SetDialog_CodeIndependent()
		{	
			// Set when any button already agrees with the data. A button whose Checked value
			// changes raises CheckedChanged, and if it becomes checked its handler runs FitLayouts
			// itself.
			bool flag = false;

			// Each step compares the button with the data and assigns only on a mismatch, so
			// matching buttons raise no event.
			if (this.noneRadioButton.Checked == (this.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.none))
			{
				flag = true;
			}
			else
			{
				this.noneRadioButton.Checked = this.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.none;
			}
			
			// Simple stiffeners count as selected only together with a welds completion.
			if (this.simpleStiffenersRadioButton.Checked == (this.ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.welds && this.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.simple))
			{
				flag = true;
			}
			else
			{
				this.simpleStiffenersRadioButton.Checked = this.ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.welds && this.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.simple;
			}

			if (this.stiffenersWithPlateRadioButton.Checked == (this.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.trapezoid))
			{
				flag = true;
			}
			else
			{
				this.stiffenersWithPlateRadioButton.Checked = this.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.trapezoid;
			}			

			// Non-R sections force the welds completion and disable angles. This runs before the
			// welds and angles buttons are synced so they show the forced value.
			if (this.ThisData.SectionShapeType.sectionShapeType != SectionShapeTypeParams.SectionShapeType.R)
			{
				this.ThisData.BaseStiffTypes.pinnCompl = BaseStiffTypesParams.PinnCompls.welds;
				this.anglesRadioButton.Enabled = false;
			}
			else
			{
				this.anglesRadioButton.Enabled = true;
			}

			if (this.weldsRadioButton.Checked == (this.ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.welds))
			{
				flag = true;
			}
			else
			{
				this.weldsRadioButton.Checked = this.ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.welds;
			}

			if (this.anglesRadioButton.Checked == (this.ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.angles))
			{
				flag = true;
			}
			else
			{
				this.anglesRadioButton.Checked = this.ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.angles;
			}

			// Example: stiffType none and pinnCompl welds with every button already matching.
			// Every comparison holds, no event fires, and FitLayouts runs once here.
			if (flag)
			{
				this.FitLayouts();
			}
						
			// Synced last, after any FitLayouts that may have set Bearing.Exists (welds sets it
			// true, angles false), so the box shows that result.
			this.bearingCheckBox.Checked = this.ThisData.Bearing.Exists;
		}

		/// <summary>
		/// Inserte code in this method to fill the dialog (because of change of materials or sections, etc. (just update controls 
		/// </summary>
		protected override void SetDialog_Robot()
		{
			// Same sync scheme as the code-independent variant, but simple also accepts completion
			// none, and trapezoid requires completion none.
			bool flag = false;
			if (noneRadioButton.Checked == (ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.none))
			{
				flag = true;
			}
			else
			{
				noneRadioButton.Checked = ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.none;
			}
			if (simpleStiffenersRadioButton.Checked == ((ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.none || ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.welds) && ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.simple))
			{
				flag = true;
			}
			else
			{
                simpleStiffenersRadioButton.Checked = (ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.none || ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.welds) && ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.simple;
			}
			if (stiffenersWithPlateRadioButton.Checked == (ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.none && ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.trapezoid))
			{
				flag = true;
			}
			else
			{
				stiffenersWithPlateRadioButton.Checked = ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.none && ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.trapezoid;
			}

			// Only for code values 515 or 514 does a non-R section force the welds completion; any
			// other code keeps the stored pinnCompl.
			if (((int)ThisData.Global.code == 515 || (int)ThisData.Global.code == 514)
				&& ThisData.SectionShapeType.sectionShapeType != SectionShapeTypeParams.SectionShapeType.R)
			{
				ThisData.BaseStiffTypes.pinnCompl = BaseStiffTypesParams.PinnCompls.welds;
			}

			if (weldsRadioButton.Checked == (ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.welds))
			{
				flag = true;
			}
			else
			{
				weldsRadioButton.Checked = ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.welds;
			}
			if (anglesRadioButton.Checked == (ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.angles))
			{
				flag = true;
			}
			else
			{
				anglesRadioButton.Checked = ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.angles;
			}
			if (flag)
			{
				this.FitLayouts();
			}
		}

		/// <summary>
		/// Fill data from control values. No need to carry out any conversion over data.
		/// Here all data must be set back to Connection object
		/// </summary>
		protected override void SetData_CodeIndependent()
		{
		  // Only the bearing flag is read back, because the radio buttons' choices were already
		  // written by their handlers.
		  this.ThisData.Bearing.Exists = bearingCheckBox.Checked;			
		}

		/// <summary>
		/// Fill data from control values. No need to carry out any conversion over data.
		/// Here all data must be set back to Connection object
		/// </summary>
		protected override void SetData_Robot()
		{
		}

		/// <summary>
		/// Method to make additional operations when query can not be handled by UsrCtrlBase.Query
		/// </summary>
		/// <param name="query"></param>
		/// <param name="args"></param>
		/// <returns></returns>
		protected override object Query_CodeIndependent(string query, params object[] args)
		{
			// Any other query name falls through and returns null without doing anything.
			switch (query)
			{
				case BaseTypePinnControl.FitLayoutsQuery:
					this.FitLayouts_CodeIndependent();
					break;
				case BaseTypePinnControl.ShowProperControlsQuery:
					this.ShowProperControls_CodeIndependent();
					break;
			}
			return null;
		}

		/// <summary>
		/// Same dispatch as Query_CodeIndependent, but into the Robot variants.
		/// </summary>
		protected override object Query_Robot(string query, params object[] args)
		{
			switch (query)
			{
				case BaseTypePinnControl.FitLayoutsQuery:
					this.FitLayouts_Robot();
					break;
				case BaseTypePinnControl.ShowProperControlsQuery:
					this.ShowProperControls_Robot();
					break;
			}
			return null;
		}

		private void FitLayouts()
		{
			// Goes through the base Query, whose overrides here map the name to
			// FitLayouts_CodeIndependent or FitLayouts_Robot.
			this.Query(BaseTypePinnControl.FitLayoutsQuery);
		}

		private void FitLayouts_CodeIndependent()
		{
			// With no completion, angles are hidden and stiffeners are shown unless stiffType is
			// none. Welds hide angles and turn the bearing on. Angles show only the angles item
			// and turn the bearing off.
			switch (ThisData.BaseStiffTypes.pinnCompl)
			{
				case BaseStiffTypesParams.PinnCompls.none:					
					this.ThisExtension.Layout.GetItem("Angles").Visible = false;
					switch (ThisData.BaseStiffTypes.stiffType)
					{

						case BaseStiffTypesParams.StiffTypes.none:
							this.ThisExtension.Layout.GetItem("Stiffeners").Visible = false;
							break;
						case BaseStiffTypesParams.StiffTypes.simple:														
							this.ThisExtension.Layout.GetItem("Stiffeners").Visible = true;
							break;
						case BaseStiffTypesParams.StiffTypes.trapezoid:							
							this.ThisExtension.Layout.GetItem("Stiffeners").Visible = true;
							break;
					}
					break;

				case BaseStiffTypesParams.PinnCompls.welds:
					if (ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.none)
					{
						this.ThisExtension.Layout.GetItem("Stiffeners").Visible = false;
					}
					else
					{
						this.ThisExtension.Layout.GetItem("Stiffeners").Visible = true;
					}
					this.ThisExtension.Layout.GetItem("Angles").Visible = false;
					// Checking the box raises BearingCheckBox_CheckedChanged when the value
					// changes, which shows the "Bearning" layout item.
					bearingCheckBox.Enabled = true;			
					bearingCheckBox.Checked = true;
					ThisData.Bearing.Exists = true;
					break;
				case BaseStiffTypesParams.PinnCompls.angles:
					this.ThisExtension.Layout.GetItem("Stiffeners").Visible = false;
					this.ThisExtension.Layout.GetItem("Angles").Visible = true;
					// When it is changed to exterior hinge, the bearing is unchecked
					bearingCheckBox.Checked = false;
					bearingCheckBox.Enabled = false;
					ThisData.Bearing.Exists = false;
					break;
			}
			// If no layout is current, or the current item was just hidden, the view falls back to
			// "Column" before Setup rebuilds the layout.
			REXLayoutItem current = this.ThisExtension.Layout.Current;
			if (current == null || !current.Visible)
			{
				this.ThisExtension.Layout.SelectLayout("Column");
			}
			this.ThisExtension.Layout.Setup();
			this.LayoutChanged();
		}

		private void FitLayouts_Robot()
		{
			// The Robot variant shows or hides the "Bearning" item directly instead of going
			// through the check box.
			switch (ThisData.BaseStiffTypes.pinnCompl)
			{
				case BaseStiffTypesParams.PinnCompls.none:
					this.ThisExtension.Layout.GetItem("Angles").Visible = false;
					this.ThisExtension.Layout.GetItem("Bearning").Visible = false;
					switch (this.ThisData.BaseStiffTypes.stiffType)
					{
						case BaseStiffTypesParams.StiffTypes.none:
							this.ThisExtension.Layout.GetItem("Stiffeners").Visible = false;
							break;
						case BaseStiffTypesParams.StiffTypes.simple:
							this.ThisExtension.Layout.GetItem("Stiffeners").Visible = true;
							break;
						case BaseStiffTypesParams.StiffTypes.trapezoid:
							this.ThisExtension.Layout.GetItem("Stiffeners").Visible = true;
							break;
					}
					break;

				case BaseStiffTypesParams.PinnCompls.welds:
					if (ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.none)
					{
						this.ThisExtension.Layout.GetItem("Stiffeners").Visible = false;
					}
					else
					{
						this.ThisExtension.Layout.GetItem("Stiffeners").Visible = true;
					}
					this.ThisExtension.Layout.GetItem("Angles").Visible = false;
					this.ThisExtension.Layout.GetItem("Bearning").Visible = true;
					this.ThisData.Bearing.Exists = true;
					break;
				case BaseStiffTypesParams.PinnCompls.angles:
					this.ThisExtension.Layout.GetItem("Stiffeners").Visible = false;
					this.ThisExtension.Layout.GetItem("Angles").Visible = true;
					this.ThisExtension.Layout.GetItem("Bearning").Visible = false;
					this.ThisData.Bearing.Exists = false;
					break;
			}
			REXLayoutItem current = this.ThisExtension.Layout.Current;
			// Here only a non-null, hidden current item triggers the "Column" fallback; a null
			// current item is left as it is.
			if (current != null && !current.Visible)
			{
				this.ThisExtension.Layout.SelectLayout("Column");
			}
			this.ThisExtension.Layout.Setup();
			this.LayoutChanged();
		}

		#region Radiobuttons to select type of base
		private void NoneRadioButton_CheckedChanged(object sender, System.EventArgs e)
		{
			// An exclusive group raises CheckedChanged on both the button being cleared and the
			// one being checked; only the newly checked button acts.
			RadioButton radioButton = (RadioButton)sender;
			if (!radioButton.Checked)
			{
				return;
			}
			this.ThisData.BaseStiffTypes.stiffType = BaseStiffTypesParams.StiffTypes.none;			
			this.FitLayouts();
            // ThisExtension must be a ColumnBaseExtension for this cast to succeed. The Welds and
            // Anchorage panels are refreshed because the stiffener type changes what they show.
            ColumnBaseExtension extension = (ColumnBaseExtension)ThisExtension;
			extension.Welds.RefreshStiffenerState();
		   extension.Anchorage.RefreshAll();
		}

		private void SimpleStiffenersRadioButton_CheckedChanged(object sender, System.EventArgs e)
		{
			RadioButton radioButton = (RadioButton)sender;
			if (!radioButton.Checked)
			{
				return;
			}					
			this.ThisData.BaseStiffTypes.stiffType = BaseStiffTypesParams.StiffTypes.simple;
			this.FitLayouts();
            // Simple and trapezoid stiffeners also reload the Stiffeners panel, which the none
            // case does not do.
            ColumnBaseExtension extension = (ColumnBaseExtension)ThisExtension;
			extension.Stiffeners.SetDialog();
			extension.Welds.RefreshStiffenerState();
           extension.Anchorage.RefreshAll();
		}

		private void StiffenersWithPlateRadioButton_CheckedChanged(object sender, System.EventArgs e)
		{
			RadioButton radioButton = (RadioButton)sender;
			if (!radioButton.Checked)
			{
				return;
			}
			this.ThisData.BaseStiffTypes.stiffType = BaseStiffTypesParams.StiffTypes.trapezoid;
			this.FitLayouts();
            ColumnBaseExtension extension = (ColumnBaseExtension)ThisExtension;
			extension.Stiffeners.SetDialog();
			extension.Welds.RefreshStiffenerState();
            extension.Anchorage.RefreshAll();
		}

		private void WeldsRadioButton_CheckedChanged(object sender, System.EventArgs e)
		{
			RadioButton radioButton = (RadioButton)sender;
			if (!radioButton.Checked)
			{
				return;
			}
			this.ThisData.BaseStiffTypes.pinnCompl = BaseStiffTypesParams.PinnCompls.welds;
			this.FitLayouts();
			// Enablement is refreshed after FitLayouts because the stiffener group is enabled only
			// for the welds completion.
			this.RefreshControlVisibility();
			ColumnBaseExtension extension = (ColumnBaseExtension)ThisExtension;
			extension.Stiffeners.SetDialog();
			extension.Welds.RefreshStiffenerState();
			extension.Anchorage.RefreshAll();
		}

		private void AnglesRadioButton_CheckedChanged(object sender, System.EventArgs e)
		{
			RadioButton radioButton = (RadioButton)sender;
			if (!radioButton.Checked)
			{
				return;
			}
			this.ThisData.BaseStiffTypes.pinnCompl = BaseStiffTypesParams.PinnCompls.angles;
			// If stiffeners are set, checking the none button runs NoneRadioButton_CheckedChanged.
			// That handler sets stiffType to none, fits the layouts and refreshes the Welds and
			// Anchorage panels, so none of this is repeated here.
			if (ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.none)
			{
				this.FitLayouts();
				ColumnBaseExtension extension = (ColumnBaseExtension)ThisExtension;
				extension.Welds.RefreshStiffenerState();
				extension.Anchorage.RefreshAll();
			}
			else
			{
				noneRadioButton.Checked = true;// Force a change to stiffeners by default
			}
			this.RefreshControlVisibility();
		}
		#endregion

		private void BearingCheckBox_CheckedChanged(object sender, System.EventArgs e)
		{
			// Stores the flag and shows or hides the "Bearning" item. It falls back to "Column" if
			// the current item is missing or hidden, then rebuilds the layout.
			ThisData.Bearing.Exists = bearingCheckBox.Checked;
			this.ThisExtension.Layout.GetItem("Bearning").Visible = bearingCheckBox.Checked;
			REXLayoutItem current = ThisExtension.Layout.Current;
			if (current == null || !current.Visible)
			{
				ThisExtension.Layout.SelectLayout("Column");
			}
			ThisExtension.Layout.Setup();
		}		

		/// <summary>
		/// Control and Option of control or layout depending on Box of Check
		/// </summary>
		public void RefreshControlVisibility()
		{
			// Routed through the base Query like FitLayouts, which ends in
			// ShowProperControls_CodeIndependent or ShowProperControls_Robot.
			this.Query(BaseTypePinnControl.ShowProperControlsQuery);
		}

		private void ShowProperControls_CodeIndependent()
		{
			// The stiffener group is enabled only for welds, and within it stiffeners with plate
			// only for R sections. The angles group stays enabled in every case.
			if (this.ThisData.BaseStiffTypes.pinnCompl == REX.DSteelConnColumnB.Data.BaseStiffTypesParams.PinnCompls.welds)
			{
				this.stiffenersTypeGroupBox.Enabled = true;
				if (this.ThisData.SectionShapeType.sectionShapeType == SectionShapeTypeParams.SectionShapeType.R)
				{
					this.stiffenersWithPlateRadioButton.Enabled = true;
				}
				else
				{
					this.stiffenersWithPlateRadioButton.Enabled = false;
				}
			}
			else
			{
				this.stiffenersTypeGroupBox.Enabled = false;
			}			
			this.anglesGroupBox.Enabled = true;
		}

		private void ShowProperControls_Robot()
		{
			// For code values 515 or 514, angles require an R section, the stiffener group follows
			// the welds completion, and stiffeners with plate stay disabled.
			if ((int)this.ThisData.Global.code == 515 || (int)this.ThisData.Global.code == 514)
			{
				if (this.ThisData.SectionShapeType.sectionShapeType != SectionShapeTypeParams.SectionShapeType.R)		
   				{
					this.anglesRadioButton.Enabled = false;
				}
				else
				{
					this.anglesRadioButton.Enabled = true;
				}

				if (this.ThisData.BaseStiffTypes.pinnCompl == REX.DSteelConnColumnB.Data.BaseStiffTypesParams.PinnCompls.welds)
				{
					this.stiffenersTypeGroupBox.Enabled = true;
					this.stiffenersWithPlateRadioButton.Enabled = false;
				}
				else
				{
					this.stiffenersTypeGroupBox.Enabled = false;
				}				
				this.anglesGroupBox.Enabled = true;
				return;
			}
			// For any other code, the stiffener group is enabled and the angles group disabled;
			// stiffeners with plate are enabled only for R sections.
			this.stiffenersTypeGroupBox.Enabled = true;
			this.anglesGroupBox.Enabled = false;
			if (this.ThisData.SectionShapeType.sectionShapeType == SectionShapeTypeParams.SectionShapeType.R ||
				this.ThisData.SectionShapeType.sectionShapeType == SectionShapeTypeParams.SectionShapeType.R)
			{
				this.stiffenersWithPlateRadioButton.Enabled = true;
				return;
			}
			this.stiffenersWithPlateRadioButton.Enabled = false;
		}
	}
}
