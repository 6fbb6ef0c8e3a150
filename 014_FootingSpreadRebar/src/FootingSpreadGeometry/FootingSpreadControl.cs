/*
 * Shows a read-only sheet of spread-footing and column geometry taken from the host extension's
 * data. LoadFromModel reads the data once into a field, registers 18 edit boxes with a
 * ParameterBinder by slot number and fills them with derived dimensions. It then disables every
 * edit box and calls UpdateDrawing, which greys boxes and labels and picks a picture according to
 * the footing and column types. SaveCheckedState writes only the checkbox back to the host data.
 * The helper methods walk the nested control tree recursively and match controls by the "editBox"
 * name suffix, not by binder slot.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Autodesk.REX.Common;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.CREXEditbox;
using Autodesk.REX.Controls.Common;

using REX.Common;
using REX.DReinfFootingSpread;
using REX.DReinfFootingSpread.Resources.Strings;
using REX.DReinfFootingSpread.Resources.Images;

using REX.Common.Geometry;

using FootingReinforcement;

using RexExtensions;
namespace FootingSpreadGeometry
{
	// implements input sheet of extension
	internal class FootingSpreadControl : REXExtensionControl
	{
		#region ## Variables ##

		// input data
		private FootingReinforcementData inputData = null;
		// transfer UI
		private ParameterBinder transferUI = null;

		#endregion ## Variables ##

		/// <summary>
		/// The base class receives the extension, and InitializeComponent builds the controls; no
		/// data is shown until LoadFromModel runs.
		/// </summary>
		public FootingSpreadControl(REXExtension Ext)
			: base(Ext)
		{
			InitializeComponent();
		}

		// check changes
		// subscribed to event
		public void ConnectToHost()
		{
			// A direct cast, so it throws InvalidCastException if ThisExtension is not an
			// ExtensionHost.
			ControlBinder.Attach((ExtensionHost)ThisExtension, this);
		}

		// load data into controls
		// subscribed to event
		public void LoadFromModel()
		{
			// get data input from parent
			ExtensionHost ext = (ExtensionHost)ThisExtension;
			// Kept in a field because UpdateDrawing reads it later, so UpdateDrawing must not run
			// before this assignment.
			inputData = ext.GetData();

			// The as cast yields null when Catalog is not a CatalogEntry, and then slots 0-2, 15
			// and 16 are not filled from the catalog.
			FootingReinforcementData.CatalogEntry catalogEntry = (inputData.Catalog as FootingReinforcementData.CatalogEntry);

			// initialize transfer UI
			transferUI = new ParameterBinder(
				ext, 18, ext.ThisApplication.Context2.Product.Type);

			// Slot numbers differ from box names in places: slot 2 is editBox16, slot 16 is
			// editBox17 and slot 17 is editBox18, while slots 3-15 match their box names.
			transferUI.RegisterControl(0, editBox1);
			transferUI.RegisterControl(1, editBox2);
			transferUI.RegisterControl(2, editBox16);
			transferUI.RegisterControl(3, editBox3);
			transferUI.RegisterControl(4, editBox4);

			transferUI.RegisterControl(5, editBox5);
			transferUI.RegisterControl(6, editBox6);
			transferUI.RegisterControl(7, editBox7);
			transferUI.RegisterControl(8, editBox8);

			transferUI.RegisterControl(9, editBox9);
			transferUI.RegisterControl(10, editBox10);
			transferUI.RegisterControl(11, editBox11);
			transferUI.RegisterControl(12, editBox12);
			transferUI.RegisterControl(13, editBox13);
			transferUI.RegisterControl(14, editBox14);
			transferUI.RegisterControl(15, editBox15); // Number Elemnets
			transferUI.RegisterControl(16, editBox17);
			transferUI.RegisterControl(17, editBox18); // angle alpha

			if (catalogEntry != null)
			{
				transferUI.SetText(0, catalogEntry.LayoutName);
				transferUI.SetText(1, catalogEntry.BarName);
				transferUI.SetText(2, catalogEntry.BarLabel);
				// On the Ribbon product type, slot 15 is overwritten further down with the number
				// of elements.
				transferUI.SetValue(15, catalogEntry.Index);
				transferUI.SetValue(16, catalogEntry.Diameter);
			}

			/// transer to UI
			transferUI.SetValue(3, inputData.Geometry.L_Bottom);
			transferUI.SetValue(4, inputData.Geometry.B_Bottom);

			// Radius is doubled into a diameter; for example, Rad 0.25 gives 0.5.
			double dDiam = inputData.Geometry.Rad * 2f;
			double dAngle = inputData.Geometry.Ang;
			double dColSizeB = 0;
			double dColSizeLc = 0;

			// A non-zero diameter means a circular column, shown as size D in both directions with
			// the angle forced to 0.
			if (dDiam != 0)
			{
				dAngle = 0;
				dColSizeB = dDiam;
				dColSizeLc = dDiam;
			}

			// This fallback and the next one take the rectangular column sizes only when no
			// diameter filled them.
			if (dColSizeB == 0)
			{
				dColSizeB = inputData.Geometry.B_Column;
			}

			if (dColSizeLc == 0)
			{
				dColSizeLc = inputData.Geometry.L_Column;
			}

			// Clear distance along L; for example, L_Bottom 3.0, Xt 1.0 and Lc 0.5 give 1.5.
			double xs = inputData.Geometry.L_Bottom - inputData.Geometry.Xt - dColSizeLc;

			transferUI.SetValue(5, xs);
			transferUI.SetValue(6, dColSizeLc);

			// Also subtracts Xc: with Xc 0.4 the example above gives 1.1; with no column, slot 7
			// shows Xt directly.
			double a = inputData.Geometry.L_Bottom - inputData.Geometry.Xt - dColSizeLc - inputData.Geometry.Xc;

			if (inputData.Geometry.typeColumn == TypeColumn.NULL)
			{
				a = inputData.Geometry.Xt;
			}

			transferUI.SetValue(7, a);

			// Same derivation along B, using Yt and the column size B.
			double y = inputData.Geometry.B_Bottom - inputData.Geometry.Yt - dColSizeB;

			transferUI.SetValue(8, y);
			transferUI.SetValue(9, dColSizeB);

			// Along B, Yc is subtracted as well, and Yt replaces the value when there is no
			// column.
			double yn = inputData.Geometry.B_Bottom - inputData.Geometry.Yt - dColSizeB - inputData.Geometry.Yc;

			if (inputData.Geometry.typeColumn == TypeColumn.NULL)
			{
				yn = inputData.Geometry.Yt;
			}

			transferUI.SetValue(10, yn);
			transferUI.SetValue(11, inputData.Geometry.L_Top);
			transferUI.SetValue(12, inputData.Geometry.B_Top);

			// Above the 0.001 threshold, slot 13 gets Hadd and slot 14 the rest of H; for example,
			// H 1.0 and Hadd 0.3 give 0.3 and 0.7. Otherwise slot 13 gets the full H.
			if (inputData.Geometry.Hadd > 0.001)
			{
				transferUI.SetValue(13, inputData.Geometry.Hadd);
				transferUI.SetValue(14, inputData.Geometry.H - inputData.Geometry.Hadd);
			}
			else
			{
				transferUI.SetValue(13, inputData.Geometry.H);
				transferUI.SetValue(14, inputData.Geometry.Hadd);
			}

			transferUI.SetValue(17, dAngle); // angle alpha

			chkSaveDataOnly.Checked = inputData.IsCustom; // save data only checkbox

			// In the Ribbon product type, the column-position rows are hidden when there is no
			// column, and the description rows and the checkbox are hidden.
			if (ext.Context.Product.Type == REXInterfaceType.Ribbon)
			{
				transferUI.SetText(15, inputData.Geometry.NumberOfElements.ToString()); // Number Elemnets

				// True whenever any column type is set, so a circular column also keeps these rows
				// visible.
				bool bEn = inputData.Geometry.typeColumn != TypeColumn.NULL;

				// make column hideen
				rilXc.Visible = bEn;
				editBox5.Visible = bEn;

				rilYc.Visible = bEn;
				editBox8.Visible = bEn;

				rilA2.Visible = bEn;
				editBox6.Visible = bEn;

				rilB2.Visible = bEn;
				editBox9.Visible = bEn;

				// description
				chkSaveDataOnly.Visible = false;
				label1.Text = Texts.GeomDescElemNameText();
				label2.Visible = false;

				editBox2.Visible = false;
				label11.Visible = false;

				editBox16.Visible = false;
				label21.Visible = false;

				label10.Visible = false;
				editBox17.Visible = false;
			}

			// disable text box constant
			DisableEditBoxes(this.Controls);
			// disable parameters labeles
			UpdateDrawing();
		}

		// save data in input
		// subscribed to event
		public void SaveCheckedState()
		{
			// Fetches the data from the host again instead of using the inputData field, so this
			// does not depend on LoadFromModel having run.
			ExtensionHost ext = (ExtensionHost)ThisExtension;
			FootingReinforcementData dataInp = ext.GetData();

			//// save

			dataInp.IsCustom = chkSaveDataOnly.Checked; // save data only checkbox
		}

		// make disable 	   parameters labels
		// of footing and column
		private void UpdateDrawing()
		{
			// The numbers passed below are editBox name suffixes, not binder slots. Every box from
			// 1 to 18 is first reset to the standard style, so a type combination not listed below
			// leaves all boxes standard and the picture unchanged.
			DataGeometry dataGeom = inputData.Geometry;

			// enable all by default
			SetEnabledStyle(true, this.Controls,
				1, 2, 3, 4, 5, 6, 7, 8, 9,
				10, 11, 12, 13, 14, 15, 16, 17, 18);

			// With no column, the column position and size boxes (5, 6, 8, 9) are greyed, together
			// with 7, 10, 11, 12 and 14.
			if (dataGeom.typeFooting == TypeFooting.RECTANGLE &&
				dataGeom.typeColumn == TypeColumn.NULL)
			{
				SetEnabledStyle(false, this.Controls,
					5, 6, 7, 8, 9, 10, 11, 12, 14);

				// change drawing
				pictureBox1.BackgroundImage = Images.RectangleFooting();
			}
			else
				if (dataGeom.typeFooting == TypeFooting.RECTANGLE &&
				dataGeom.typeColumn == TypeColumn.CIRCLE)
				{
					// rilA2 is tagged to editBox6, so the column size along L is relabelled as the
					// diameter, and editBox9 is greyed because its value equals D.
					SetEnabledStyle(false, this.Controls,
						7, 9, 10, 11, 12, 14);

					// change lablel ac and
					// add diam drawing
					rilA2.Text = "D =";

					// change drawing
					pictureBox1.BackgroundImage = Images.RectangleFootingCircleColumn();
				}
				else
					if (dataGeom.typeFooting == TypeFooting.RECTANGLE &&
					dataGeom.typeColumn == TypeColumn.RECTANGLE)
					{
						// For a rectangular column all four column boxes stay in standard style.
						SetEnabledStyle(false, this.Controls,
							7, 10, 11, 12, 14);

						// change drawing
						pictureBox1.BackgroundImage = Images.RectangleFootingRectangleColumn();
					}
					else
						if (dataGeom.typeFooting == TypeFooting.RECTANGLE &&
						dataGeom.typeColumn == TypeColumn.OTHER)
						{
							SetEnabledStyle(false, this.Controls,
							7, 10, 11, 12, 14);

							// change drawing
							pictureBox1.BackgroundImage = Images.RectangleFootingOtherColumn();
						}
						else
							if (dataGeom.typeFooting == TypeFooting.T_SECTION &&
							dataGeom.typeColumn == TypeColumn.NULL)
							{
								// A T-section without a column greys only the column position and
								// size boxes.
								SetEnabledStyle(false, this.Controls,
									5, 6, 8, 9);

								// change drawing
								pictureBox1.BackgroundImage = Images.TSectionFooting();
							}
							else
								if (dataGeom.typeFooting == TypeFooting.TRAPEZOID &&
								dataGeom.typeColumn == TypeColumn.NULL)
								{
									SetEnabledStyle(false, this.Controls,
										5, 6, 8, 9);

									// change drawing
									pictureBox1.BackgroundImage = Images.TrapezoidFooting();
								}
								else
									if (dataGeom.typeFooting == TypeFooting.T_SECTION &&
									dataGeom.typeColumn == TypeColumn.CIRCLE)
									{
										// change lablel ac and
										// add diam drawing
										rilA2.Text = "D =";

										// change drawing
										pictureBox1.BackgroundImage = Images.TSectionFootingCircleColumn();
									}
									else
										if (dataGeom.typeFooting == TypeFooting.T_SECTION &&
										dataGeom.typeColumn == TypeColumn.RECTANGLE)
										{
											// change drawing
											pictureBox1.BackgroundImage = Images.TSectionFootingRectangleColumn();
										}
										else
											if (dataGeom.typeFooting == TypeFooting.T_SECTION &&
											dataGeom.typeColumn == TypeColumn.OTHER)
											{
												// change drawing
												pictureBox1.BackgroundImage = Images.TSectionFootingOtherColumn();
											}
											else
												if (dataGeom.typeFooting == TypeFooting.TRAPEZOID &&
												dataGeom.typeColumn == TypeColumn.CIRCLE)
												{
													// Only editBox9 is greyed, because for a circle it
													// repeats the diameter shown in editBox6.
													SetEnabledStyle(false, this.Controls, 9);

													// change lablel ac and
													// add diam drawing
													rilA2.Text = "D =";

													// change drawing
													pictureBox1.BackgroundImage = Images.TrapezoidFootingCircleColumn();
												}
												else
													if (dataGeom.typeFooting == TypeFooting.TRAPEZOID &&
													dataGeom.typeColumn == TypeColumn.RECTANGLE)
													{
														// change drawing
														pictureBox1.BackgroundImage = Images.TrapezoidFootingRectangleColumn();
													}
													else
														if (dataGeom.typeFooting == TypeFooting.TRAPEZOID &&
														dataGeom.typeColumn == TypeColumn.OTHER)
														{
															// change drawing
															pictureBox1.BackgroundImage = Images.TrapezoidFootingOtherColumn();
														}
		}

		// set disable all editboxs
		private void DisableEditBoxes(Control.ControlCollection cntrls)
		{
			// Recurses into containers such as the group boxes, so nested edit boxes are disabled
			// too; their look then depends on the OnDisableAction set by SetEnabledStyle.
			EditBox eb;

			foreach (Control cntrl in cntrls)
			{
				// disable EditBox
				eb = cntrl as EditBox;
				if (eb != null)
				{
					eb.Enabled = false;
				}

				if (cntrl.Controls.Count > 0)
				{
					DisableEditBoxes(cntrl.Controls);
				}
			}
		}

		// disable some labels and editboxes
		private void SetEnabledStyle(bool bEnable, Control.ControlCollection cntrls, params int[] numbers)
		{
			// This does not change Enabled; it sets OnDisableAction, which chooses how an already
			// disabled box looks. For example, num 7 builds "editBox7", which matches the box of
			// that name and the label whose Tag is "editBox7" (rilXf).
			EditBox eb;

			foreach (Control cntrl in cntrls)
			{
				// disable EditBox
				eb = cntrl as EditBox;
				if (eb != null)
				{
					foreach (int num in numbers)
					{
						string strName = REXGeomUtilityBase.ConnectTwoString("editBox", num.ToString());

						if (strName == eb.Name)
						{
							eb.OnDisableAction =
								bEnable == true ? EditBox.EOnDisable.ODA_USE_STANDARD_STYLE :
									EditBox.EOnDisable.ODA_USE_DISABLED_STYLE;
						}
					}
				}

				// Labels are matched through their Tag string, which InitializeComponent sets to
				// the name of the box they describe.
				Label label = cntrl as Label;

				// dusable label
				if (label != null)
				{
					foreach (int num in numbers)
					{
						string strName = REXGeomUtilityBase.ConnectTwoString("editBox", num.ToString());

						if (label.Tag != null && strName == label.Tag.ToString())
						{
							label.ForeColor = bEnable == true ? SystemColors.ControlText : SystemColors.ControlDark;
						}
					}
				}

				if (label != null)
				{
					foreach (int num in numbers)
					{
						string strName = REXGeomUtilityBase.ConnectTwoString("editBox", num.ToString());

						if (label.Tag != null && strName == label.Tag.ToString())
						{
							label.ForeColor = bEnable == true ? SystemColors.ControlText : SystemColors.ControlDark;
						}
					}
				}

				// Recursion carries the same number list into nested containers.
				if (cntrl.Controls.Count > 0)
				{
					SetEnabledStyle(bEnable, cntrl.Controls, numbers);
				}
			}
		}

		#region ## Errors handling ##

		// return value true if no error
		public bool HasNoEnabledEditBox()
		{
			// True when the search finds no enabled REXEditBox outside the error-correction state.
			return FindFirstEnabledEditBox(null) == null;
		}

		// return first editbox with error
		protected REXEditBox FindFirstEnabledEditBox(Control.ControlCollection col)
		{
			// A null collection means the search starts at this control's own children.
			if (col == null)
				col = this.Controls;

			foreach (Control cntrl in col)
			{
				if (cntrl == null)
					continue;

				// check value
				REXEditBox eb = (cntrl as REXEditBox);
				if ((eb != null) &&
					(eb.Enabled == true))
				{
					// Boxes in the error-correction state are passed over, so the result is the
					// first other enabled box, searched depth-first in Controls order.
					if (eb.ControlState == EControlState.ECS_ERRORCORRECTION)
						continue;

					return eb;
				}

				// deep find
				if (cntrl.Controls.Count > 0)
				{
					// A hit found inside a container ends the search at once.
					eb = FindFirstEnabledEditBox(cntrl.Controls);
					if (eb != null)
					{
						return eb;
					}
				}
			}

			return null;
		}

		#endregion ## Errors handling ##

		#region Component Designer generated code

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Only the designer container is disposed here; the base class handles the rest.
			if( disposing && components != null )
			{
				components.Dispose();
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FootingSpreadControl));
			this.pictureBox1 = new Autodesk.REX.Controls.REXPictureBox();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.rilBf = new REX.Common.Engine.Controls.REXIndexLabel();
			this.rilYf = new REX.Common.Engine.Controls.REXIndexLabel();
			this.rilXf = new REX.Common.Engine.Controls.REXIndexLabel();
			this.rilAf = new REX.Common.Engine.Controls.REXIndexLabel();
			this.rilB2 = new REX.Common.Engine.Controls.REXIndexLabel();
			this.rilA2 = new REX.Common.Engine.Controls.REXIndexLabel();
			this.rilB = new REX.Common.Engine.Controls.REXIndexLabel();
			this.rilYc = new REX.Common.Engine.Controls.REXIndexLabel();
			this.rilXc = new REX.Common.Engine.Controls.REXIndexLabel();
			this.rilA = new REX.Common.Engine.Controls.REXIndexLabel();
			this.editBox12 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.editBox11 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.editBox10 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.editBox9 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.editBox8 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.editBox7 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.editBox6 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.editBox5 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.editBox4 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.editBox3 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.editBox18 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.editBox16 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.editBox17 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.editBox15 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.label52 = new System.Windows.Forms.Label();
			this.label50 = new System.Windows.Forms.Label();
			this.label7 = new System.Windows.Forms.Label();
			this.label21 = new System.Windows.Forms.Label();
			this.label11 = new System.Windows.Forms.Label();
			this.label10 = new System.Windows.Forms.Label();
			this.groupBox3 = new System.Windows.Forms.GroupBox();
			this.editBox2 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.editBox1 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.label2 = new System.Windows.Forms.Label();
			this.label1 = new System.Windows.Forms.Label();
			this.groupBox4 = new System.Windows.Forms.GroupBox();
			this.rilHf = new REX.Common.Engine.Controls.REXIndexLabel();
			this.rilH = new REX.Common.Engine.Controls.REXIndexLabel();
			this.editBox14 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.editBox13 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.chkContentGenerator = new System.Windows.Forms.CheckBox();
			this.chkSaveDataOnly = new System.Windows.Forms.CheckBox();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
			this.groupBox1.SuspendLayout();
			this.groupBox2.SuspendLayout();
			this.groupBox3.SuspendLayout();
			this.groupBox4.SuspendLayout();
			this.SuspendLayout();
			// 
			// pictureBox1
			// 
			this.pictureBox1.BackColor = System.Drawing.Color.White;
			resources.ApplyResources(this.pictureBox1, "pictureBox1");
			this.pictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.pictureBox1.InitialImage = null;
			this.pictureBox1.Name = "pictureBox1";
			this.pictureBox1.TabStop = false;
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.rilBf);
			this.groupBox1.Controls.Add(this.rilYf);
			this.groupBox1.Controls.Add(this.rilXf);
			this.groupBox1.Controls.Add(this.rilAf);
			this.groupBox1.Controls.Add(this.rilB2);
			this.groupBox1.Controls.Add(this.rilA2);
			this.groupBox1.Controls.Add(this.rilB);
			this.groupBox1.Controls.Add(this.rilYc);
			this.groupBox1.Controls.Add(this.rilXc);
			this.groupBox1.Controls.Add(this.rilA);
			this.groupBox1.Controls.Add(this.editBox12);
			this.groupBox1.Controls.Add(this.editBox11);
			this.groupBox1.Controls.Add(this.editBox10);
			this.groupBox1.Controls.Add(this.editBox9);
			this.groupBox1.Controls.Add(this.editBox8);
			this.groupBox1.Controls.Add(this.editBox7);
			this.groupBox1.Controls.Add(this.editBox6);
			this.groupBox1.Controls.Add(this.editBox5);
			this.groupBox1.Controls.Add(this.editBox4);
			this.groupBox1.Controls.Add(this.editBox3);
			resources.ApplyResources(this.groupBox1, "groupBox1");
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.TabStop = false;
			// 
			// rilBf
			// 
			this.rilBf.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.rilBf, "rilBf");
			this.rilBf.IndexCoeff = 0.9D;
			this.rilBf.LeftAlign = false;
			this.rilBf.Name = "rilBf";
			this.rilBf.Tag = "editBox12";
			// 
			// rilYf
			// 
			this.rilYf.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.rilYf, "rilYf");
			this.rilYf.IndexCoeff = 0.9D;
			this.rilYf.LeftAlign = false;
			this.rilYf.Name = "rilYf";
			this.rilYf.Tag = "editBox10";
			// 
			// rilXf
			// 
			this.rilXf.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.rilXf, "rilXf");
			this.rilXf.IndexCoeff = 0.9D;
			this.rilXf.LeftAlign = false;
			this.rilXf.Name = "rilXf";
			this.rilXf.Tag = "editBox7";
			// 
			// rilAf
			// 
			this.rilAf.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.rilAf, "rilAf");
			this.rilAf.IndexCoeff = 0.9D;
			this.rilAf.LeftAlign = false;
			this.rilAf.Name = "rilAf";
			this.rilAf.Tag = "editBox11";
			// 
			// rilB2
			// 
			this.rilB2.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.rilB2, "rilB2");
			this.rilB2.IndexCoeff = 0.9D;
			this.rilB2.LeftAlign = false;
			this.rilB2.Name = "rilB2";
			this.rilB2.Tag = "editBox9";
			// 
			// rilA2
			// 
			this.rilA2.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.rilA2, "rilA2");
			this.rilA2.IndexCoeff = 0.9D;
			this.rilA2.LeftAlign = false;
			this.rilA2.Name = "rilA2";
			this.rilA2.Tag = "editBox6";
			// 
			// rilB
			// 
			this.rilB.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.rilB, "rilB");
			this.rilB.IndexCoeff = 0.9D;
			this.rilB.LeftAlign = false;
			this.rilB.Name = "rilB";
			this.rilB.Tag = "editBox4";
			// 
			// rilYc
			// 
			this.rilYc.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.rilYc, "rilYc");
			this.rilYc.IndexCoeff = 0.9D;
			this.rilYc.LeftAlign = false;
			this.rilYc.Name = "rilYc";
			this.rilYc.Tag = "editBox8";
			// 
			// rilXc
			// 
			this.rilXc.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.rilXc, "rilXc");
			this.rilXc.IndexCoeff = 0.9D;
			this.rilXc.LeftAlign = false;
			this.rilXc.Name = "rilXc";
			this.rilXc.Tag = "editBox5";
			// 
			// rilA
			// 
			this.rilA.BackColor = System.Drawing.Color.Transparent;
			this.rilA.IndexCoeff = 0.9D;
			this.rilA.LeftAlign = false;
			resources.ApplyResources(this.rilA, "rilA");
			this.rilA.Name = "rilA";
			this.rilA.Tag = "editBox3";
			// 
			// editBox12
			// 
			this.editBox12.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.editBox12.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.editBox12.CorrectValue = "";
			this.editBox12.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ECT_REAL;
			this.editBox12.Epsilon = 0D;
			this.editBox12.InvalidCharacters = "";
			resources.ApplyResources(this.editBox12, "editBox12");
			this.editBox12.Name = "editBox12";
			this.editBox12.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.ODA_USE_STANDARD_STYLE;
			this.editBox12.RangeMax = 0D;
			this.editBox12.RangeMin = 0D;
			this.editBox12.RememberCorrect = false;
			this.editBox12.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.ERM_DECIMAL_PLACES;
			this.editBox12.RoundingIncrement = 0.01D;
			this.editBox12.Separator = ".";
			this.editBox12.Tag = "UC_SectionDim";
			// 
			// editBox11
			// 
			this.editBox11.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.editBox11.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.editBox11.CorrectValue = "";
			this.editBox11.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ECT_REAL;
			this.editBox11.Epsilon = 0D;
			this.editBox11.InvalidCharacters = "";
			resources.ApplyResources(this.editBox11, "editBox11");
			this.editBox11.Name = "editBox11";
			this.editBox11.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.ODA_USE_STANDARD_STYLE;
			this.editBox11.RangeMax = 0D;
			this.editBox11.RangeMin = 0D;
			this.editBox11.RememberCorrect = false;
			this.editBox11.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.ERM_DECIMAL_PLACES;
			this.editBox11.RoundingIncrement = 0.01D;
			this.editBox11.Separator = ".";
			this.editBox11.Tag = "UC_SectionDim";
			// 
			// editBox10
			// 
			this.editBox10.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.editBox10.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.editBox10.CorrectValue = "";
			this.editBox10.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ECT_REAL;
			this.editBox10.Epsilon = 0D;
			this.editBox10.InvalidCharacters = "";
			resources.ApplyResources(this.editBox10, "editBox10");
			this.editBox10.Name = "editBox10";
			this.editBox10.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.ODA_USE_STANDARD_STYLE;
			this.editBox10.RangeMax = 0D;
			this.editBox10.RangeMin = 0D;
			this.editBox10.RememberCorrect = false;
			this.editBox10.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.ERM_DECIMAL_PLACES;
			this.editBox10.RoundingIncrement = 0.01D;
			this.editBox10.Separator = ".";
			this.editBox10.Tag = "UC_SectionDim";
			// 
			// editBox9
			// 
			this.editBox9.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.editBox9.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.editBox9.CorrectValue = "";
			this.editBox9.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ECT_REAL;
			this.editBox9.Epsilon = 0D;
			this.editBox9.InvalidCharacters = "";
			resources.ApplyResources(this.editBox9, "editBox9");
			this.editBox9.Name = "editBox9";
			this.editBox9.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.ODA_USE_STANDARD_STYLE;
			this.editBox9.RangeMax = 0D;
			this.editBox9.RangeMin = 0D;
			this.editBox9.RememberCorrect = false;
			this.editBox9.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.ERM_DECIMAL_PLACES;
			this.editBox9.RoundingIncrement = 0.01D;
			this.editBox9.Separator = ".";
			this.editBox9.Tag = "UC_SectionDim";
			// 
			// editBox8
			// 
			this.editBox8.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.editBox8.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.editBox8.CorrectValue = "";
			this.editBox8.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ECT_REAL;
			this.editBox8.Epsilon = 0D;
			this.editBox8.InvalidCharacters = "";
			resources.ApplyResources(this.editBox8, "editBox8");
			this.editBox8.Name = "editBox8";
			this.editBox8.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.ODA_USE_STANDARD_STYLE;
			this.editBox8.RangeMax = 0D;
			this.editBox8.RangeMin = 0D;
			this.editBox8.RememberCorrect = false;
			this.editBox8.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.ERM_DECIMAL_PLACES;
			this.editBox8.RoundingIncrement = 0.01D;
			this.editBox8.Separator = ".";
			this.editBox8.Tag = "UC_SectionDim";
			// 
			// editBox7
			// 
			this.editBox7.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.editBox7.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.editBox7.CorrectValue = "";
			this.editBox7.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ECT_REAL;
			this.editBox7.Epsilon = 0D;
			this.editBox7.InvalidCharacters = "";
			resources.ApplyResources(this.editBox7, "editBox7");
			this.editBox7.Name = "editBox7";
			this.editBox7.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.ODA_USE_STANDARD_STYLE;
			this.editBox7.RangeMax = 0D;
			this.editBox7.RangeMin = 0D;
			this.editBox7.RememberCorrect = false;
			this.editBox7.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.ERM_DECIMAL_PLACES;
			this.editBox7.RoundingIncrement = 0.01D;
			this.editBox7.Separator = ".";
			this.editBox7.Tag = "UC_SectionDim";
			// 
			// editBox6
			// 
			this.editBox6.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.editBox6.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.editBox6.CorrectValue = "";
			this.editBox6.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ECT_REAL;
			this.editBox6.Epsilon = 0D;
			this.editBox6.InvalidCharacters = "";
			resources.ApplyResources(this.editBox6, "editBox6");
			this.editBox6.Name = "editBox6";
			this.editBox6.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.ODA_USE_STANDARD_STYLE;
			this.editBox6.RangeMax = 0D;
			this.editBox6.RangeMin = 0D;
			this.editBox6.RememberCorrect = false;
			this.editBox6.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.ERM_DECIMAL_PLACES;
			this.editBox6.RoundingIncrement = 0.01D;
			this.editBox6.Separator = ".";
			this.editBox6.Tag = "UC_SectionDim";
			// 
			// editBox5
			// 
			this.editBox5.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.editBox5.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.editBox5.CorrectValue = "";
			this.editBox5.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ECT_REAL;
			this.editBox5.Epsilon = 0D;
			this.editBox5.InvalidCharacters = "";
			resources.ApplyResources(this.editBox5, "editBox5");
			this.editBox5.Name = "editBox5";
			this.editBox5.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.ODA_USE_STANDARD_STYLE;
			this.editBox5.RangeMax = 0D;
			this.editBox5.RangeMin = 0D;
			this.editBox5.RememberCorrect = false;
			this.editBox5.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.ERM_DECIMAL_PLACES;
			this.editBox5.RoundingIncrement = 0.01D;
			this.editBox5.Separator = ".";
			this.editBox5.Tag = "UC_SectionDim";
			// 
			// editBox4
			// 
			this.editBox4.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.editBox4.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.editBox4.CorrectValue = "";
			this.editBox4.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ECT_REAL;
			this.editBox4.Epsilon = 0D;
			this.editBox4.InvalidCharacters = "";
			resources.ApplyResources(this.editBox4, "editBox4");
			this.editBox4.Name = "editBox4";
			this.editBox4.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.ODA_USE_STANDARD_STYLE;
			this.editBox4.RangeMax = 0D;
			this.editBox4.RangeMin = 0D;
			this.editBox4.RememberCorrect = false;
			this.editBox4.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.ERM_DECIMAL_PLACES;
			this.editBox4.RoundingIncrement = 0.01D;
			this.editBox4.Separator = ".";
			this.editBox4.Tag = "UC_SectionDim";
			// 
			// editBox3
			// 
			this.editBox3.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.editBox3.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.editBox3.CorrectValue = "";
			this.editBox3.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ECT_REAL;
			this.editBox3.Epsilon = 0D;
			this.editBox3.InvalidCharacters = "";
			resources.ApplyResources(this.editBox3, "editBox3");
			this.editBox3.Name = "editBox3";
			this.editBox3.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.ODA_USE_STANDARD_STYLE;
			this.editBox3.RangeMax = 0D;
			this.editBox3.RangeMin = 0D;
			this.editBox3.RememberCorrect = false;
			this.editBox3.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.ERM_DECIMAL_PLACES;
			this.editBox3.RoundingIncrement = 0.01D;
			this.editBox3.Separator = ".";
			this.editBox3.Tag = "UC_SectionDim";
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.editBox18);
			this.groupBox2.Controls.Add(this.editBox16);
			this.groupBox2.Controls.Add(this.editBox17);
			this.groupBox2.Controls.Add(this.editBox15);
			this.groupBox2.Controls.Add(this.label52);
			this.groupBox2.Controls.Add(this.label50);
			this.groupBox2.Controls.Add(this.label7);
			this.groupBox2.Controls.Add(this.label21);
			this.groupBox2.Controls.Add(this.label11);
			this.groupBox2.Controls.Add(this.label10);
			resources.ApplyResources(this.groupBox2, "groupBox2");
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.TabStop = false;
			// 
			// editBox18
			// 
			this.editBox18.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.editBox18.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.editBox18.CorrectValue = "";
			this.editBox18.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ECT_REAL;
			this.editBox18.Epsilon = 0D;
			this.editBox18.InvalidCharacters = "";
			resources.ApplyResources(this.editBox18, "editBox18");
			this.editBox18.Name = "editBox18";
			this.editBox18.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.ODA_USE_STANDARD_STYLE;
			this.editBox18.RangeMax = 0D;
			this.editBox18.RangeMin = 0D;
			this.editBox18.RememberCorrect = false;
			this.editBox18.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.ERM_DECIMAL_PLACES;
			this.editBox18.RoundingIncrement = 0.01D;
			this.editBox18.Separator = ".";
			this.editBox18.Tag = "UC_Angle";
			// 
			// editBox16
			// 
			this.editBox16.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.editBox16.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.editBox16.CorrectValue = "";
			this.editBox16.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ECT_INTEGER;
			this.editBox16.Epsilon = 0D;
			this.editBox16.InvalidCharacters = "";
			resources.ApplyResources(this.editBox16, "editBox16");
			this.editBox16.Name = "editBox16";
			this.editBox16.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.ODA_USE_STANDARD_STYLE;
			this.editBox16.RangeMax = 0D;
			this.editBox16.RangeMin = 0D;
			this.editBox16.RememberCorrect = false;
			this.editBox16.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.ERM_DECIMAL_PLACES;
			this.editBox16.RoundingIncrement = 1E-08D;
			this.editBox16.Separator = ".";
			// 
			// editBox17
			// 
			this.editBox17.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.editBox17.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.editBox17.CorrectValue = "";
			this.editBox17.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ECT_REAL;
			this.editBox17.Epsilon = 0D;
			this.editBox17.InvalidCharacters = "";
			resources.ApplyResources(this.editBox17, "editBox17");
			this.editBox17.Name = "editBox17";
			this.editBox17.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.ODA_USE_STANDARD_STYLE;
			this.editBox17.RangeMax = 0D;
			this.editBox17.RangeMin = 0D;
			this.editBox17.RememberCorrect = false;
			this.editBox17.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.ERM_DECIMAL_PLACES;
			this.editBox17.RoundingIncrement = 0.01D;
			this.editBox17.Separator = ".";
			this.editBox17.Tag = "UC_StructureDim";
			// 
			// editBox15
			// 
			this.editBox15.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.editBox15.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.editBox15.CorrectValue = "";
			this.editBox15.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ECT_REAL;
			this.editBox15.Epsilon = 0D;
			this.editBox15.InvalidCharacters = "";
			resources.ApplyResources(this.editBox15, "editBox15");
			this.editBox15.Name = "editBox15";
			this.editBox15.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.ODA_USE_STANDARD_STYLE;
			this.editBox15.RangeMax = 0D;
			this.editBox15.RangeMin = 0D;
			this.editBox15.RememberCorrect = false;
			this.editBox15.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.ERM_DECIMAL_PLACES;
			this.editBox15.RoundingIncrement = 0.01D;
			this.editBox15.Separator = ".";
			this.editBox15.Tag = "UC_Number";
			// 
			// label52
			// 
			resources.ApplyResources(this.label52, "label52");
			this.label52.Name = "label52";
			// 
			// label50
			// 
			resources.ApplyResources(this.label50, "label50");
			this.label50.Name = "label50";
			// 
			// label7
			// 
			resources.ApplyResources(this.label7, "label7");
			this.label7.Name = "label7";
			// 
			// label21
			// 
			resources.ApplyResources(this.label21, "label21");
			this.label21.Name = "label21";
			// 
			// label11
			// 
			resources.ApplyResources(this.label11, "label11");
			this.label11.Name = "label11";
			// 
			// label10
			// 
			resources.ApplyResources(this.label10, "label10");
			this.label10.Name = "label10";
			// 
			// groupBox3
			// 
			this.groupBox3.Controls.Add(this.editBox2);
			this.groupBox3.Controls.Add(this.editBox1);
			this.groupBox3.Controls.Add(this.label2);
			this.groupBox3.Controls.Add(this.label1);
			resources.ApplyResources(this.groupBox3, "groupBox3");
			this.groupBox3.Name = "groupBox3";
			this.groupBox3.TabStop = false;
			// 
			// editBox2
			// 
			this.editBox2.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.editBox2.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.editBox2.CorrectValue = "";
			this.editBox2.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ECT_INTEGER;
			this.editBox2.Epsilon = 0D;
			this.editBox2.InvalidCharacters = "";
			resources.ApplyResources(this.editBox2, "editBox2");
			this.editBox2.Name = "editBox2";
			this.editBox2.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.ODA_USE_STANDARD_STYLE;
			this.editBox2.RangeMax = 0D;
			this.editBox2.RangeMin = 0D;
			this.editBox2.RememberCorrect = false;
			this.editBox2.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.ERM_DECIMAL_PLACES;
			this.editBox2.RoundingIncrement = 1E-08D;
			this.editBox2.Separator = ".";
			// 
			// editBox1
			// 
			this.editBox1.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.editBox1.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.editBox1.CorrectValue = "";
			this.editBox1.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ECT_INTEGER;
			this.editBox1.Epsilon = 0D;
			this.editBox1.InvalidCharacters = "";
			resources.ApplyResources(this.editBox1, "editBox1");
			this.editBox1.Name = "editBox1";
			this.editBox1.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.ODA_USE_STANDARD_STYLE;
			this.editBox1.RangeMax = 0D;
			this.editBox1.RangeMin = 0D;
			this.editBox1.RememberCorrect = false;
			this.editBox1.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.ERM_DECIMAL_PLACES;
			this.editBox1.RoundingIncrement = 1E-08D;
			this.editBox1.Separator = ".";
			// 
			// label2
			// 
			resources.ApplyResources(this.label2, "label2");
			this.label2.Name = "label2";
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			this.label1.UseWaitCursor = true;
			// 
			// groupBox4
			// 
			this.groupBox4.Controls.Add(this.rilHf);
			this.groupBox4.Controls.Add(this.rilH);
			this.groupBox4.Controls.Add(this.editBox14);
			this.groupBox4.Controls.Add(this.editBox13);
			resources.ApplyResources(this.groupBox4, "groupBox4");
			this.groupBox4.Name = "groupBox4";
			this.groupBox4.TabStop = false;
			// 
			// rilHf
			// 
			this.rilHf.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.rilHf, "rilHf");
			this.rilHf.IndexCoeff = 0.9D;
			this.rilHf.LeftAlign = false;
			this.rilHf.Name = "rilHf";
			this.rilHf.Tag = "editBox14";
			// 
			// rilH
			// 
			this.rilH.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.rilH, "rilH");
			this.rilH.IndexCoeff = 0.9D;
			this.rilH.LeftAlign = false;
			this.rilH.Name = "rilH";
			this.rilH.Tag = "editBox13";
			// 
			// editBox14
			// 
			this.editBox14.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.editBox14.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.editBox14.CorrectValue = "";
			this.editBox14.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ECT_REAL;
			this.editBox14.Epsilon = 0D;
			this.editBox14.InvalidCharacters = "";
			resources.ApplyResources(this.editBox14, "editBox14");
			this.editBox14.Name = "editBox14";
			this.editBox14.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.ODA_USE_STANDARD_STYLE;
			this.editBox14.RangeMax = 0D;
			this.editBox14.RangeMin = 0D;
			this.editBox14.RememberCorrect = false;
			this.editBox14.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.ERM_DECIMAL_PLACES;
			this.editBox14.RoundingIncrement = 0.01D;
			this.editBox14.Separator = ".";
			this.editBox14.Tag = "UC_SectionDim";
			// 
			// editBox13
			// 
			this.editBox13.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.editBox13.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.editBox13.CorrectValue = "";
			this.editBox13.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ECT_REAL;
			this.editBox13.Epsilon = 0D;
			this.editBox13.InvalidCharacters = "";
			resources.ApplyResources(this.editBox13, "editBox13");
			this.editBox13.Name = "editBox13";
			this.editBox13.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.ODA_USE_STANDARD_STYLE;
			this.editBox13.RangeMax = 0D;
			this.editBox13.RangeMin = 0D;
			this.editBox13.RememberCorrect = false;
			this.editBox13.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.ERM_DECIMAL_PLACES;
			this.editBox13.RoundingIncrement = 0.01D;
			this.editBox13.Separator = ".";
			this.editBox13.Tag = "UC_SectionDim";
			// 
			// chkContentGenerator
			// 
			resources.ApplyResources(this.chkContentGenerator, "chkContentGenerator");
			this.chkContentGenerator.Name = "chkContentGenerator";
			this.chkContentGenerator.UseVisualStyleBackColor = true;
			// 
			// chkSaveDataOnly
			// 
			resources.ApplyResources(this.chkSaveDataOnly, "chkSaveDataOnly");
			this.chkSaveDataOnly.Name = "chkSaveDataOnly";
			this.chkSaveDataOnly.UseVisualStyleBackColor = true;
			// 
			// UserControlGeom
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.chkSaveDataOnly);
			this.Controls.Add(this.groupBox4);
			this.Controls.Add(this.groupBox3);
			this.Controls.Add(this.groupBox2);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.pictureBox1);
			this.Controls.Add(this.chkContentGenerator);
			this.Name = "UserControlGeom";
			((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.groupBox2.ResumeLayout(false);
			this.groupBox2.PerformLayout();
			this.groupBox3.ResumeLayout(false);
			this.groupBox3.PerformLayout();
			this.groupBox4.ResumeLayout(false);
			this.groupBox4.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		private Autodesk.REX.Controls.REXPictureBox pictureBox1;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.GroupBox groupBox2;
		private System.Windows.Forms.Label label11;
		private System.Windows.Forms.Label label10;
		private System.Windows.Forms.Label label21;
		private System.Windows.Forms.GroupBox groupBox3;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.GroupBox groupBox4;
		private System.Windows.Forms.Label label50;
		private System.Windows.Forms.Label label52;
		/// <summary>
		/// The numeric suffixes in these names are what SetEnabledStyle and the label Tags key on,
		/// so renaming a box breaks its greying.
		/// </summary>
		private EditBox editBox7;
		private EditBox editBox6;
		private EditBox editBox5;
		private EditBox editBox4;
		private EditBox editBox3;
		private EditBox editBox2;
		private EditBox editBox1;
		private EditBox editBox10;
		private EditBox editBox9;
		private EditBox editBox8;
		private EditBox editBox11;
		private EditBox editBox12;
		private EditBox editBox15;
		private EditBox editBox14;
		private EditBox editBox13;
		private EditBox editBox18;
		private EditBox editBox17;
		private EditBox editBox16;
		private REX.Common.Engine.Controls.REXIndexLabel rilA;
		private REX.Common.Engine.Controls.REXIndexLabel rilXc;
		private REX.Common.Engine.Controls.REXIndexLabel rilB;
		private REX.Common.Engine.Controls.REXIndexLabel rilYc;
		private REX.Common.Engine.Controls.REXIndexLabel rilA2;
		private REX.Common.Engine.Controls.REXIndexLabel rilB2;
		private REX.Common.Engine.Controls.REXIndexLabel rilYf;
		private REX.Common.Engine.Controls.REXIndexLabel rilXf;
		private REX.Common.Engine.Controls.REXIndexLabel rilAf;
		private REX.Common.Engine.Controls.REXIndexLabel rilBf;
		private REX.Common.Engine.Controls.REXIndexLabel rilHf;
		private REX.Common.Engine.Controls.REXIndexLabel rilH;
		private CheckBox chkContentGenerator;
		private CheckBox chkSaveDataOnly;
		#endregion // Component Designer generated code
	}
}
