/*
 * Edits the bracket settings of a tube truss joint: one plate editor each for the vertical and
 * horizontal bracket, an existence check box for each, and an offset edit box, all read from and
 * written to the extension's shared Data object. The host calls SetLayout, then SetDialog to load
 * values, then SetData to save them. Toggling a check box writes the flag into Data at once,
 * enables or disables the matching plate editor and the welds group, and redraws the preview.
 * SetProperPicture builds that preview by stacking bitmap layers chosen from the chord profile,
 * the joint type, member shape codes and the bracket flags.
 */
namespace REX.DSteelConnTubeTruss.Resources.Dialogs {
	using REX.DSteelConnTubeTruss;
	using REX.DSteelConnTubeTruss.Properties;
	using REX.Common;
	using System;
	using System.ComponentModel;
	using System.Drawing;
	using System.Windows.Forms;

	public class UsrCtrlBrackets : REXExtensionControl {
		#region fields
		/// <summary>
		/// Shared model owned by the extension; the plate editors are bound to its bracketH and
		/// bracketV sub-objects, so edits land in the same object.
		/// </summary>
		private Data data;
		/// <summary>
		/// Both flags start true, and the property setters act only on a change. So loading a true
		/// flag leaves the controls untouched, while loading false runs the full update.
		/// </summary>
		private bool bracketHorizontalExist = true;
		private bool bracketVerticalExist = true;
		private Data.TubeType jointType;
		private Data.ChordProfType chordType;
		private REXDFM dfm;
		/// <summary>
		/// Raised during SetDialog so the VisibleChanged handler skips redrawing while values are
		/// still being loaded.
		/// </summary>
		private bool settingDialog = false;
		#endregion

		#region construction
		public UsrCtrlBrackets() : base() {
			this.InitializeComponent();
		}
		
		/// <summary>
		/// Data is fetched before InitializeComponent and the plates are bound after it, because
		/// the plate controls only exist once InitializeComponent has created them.
		/// </summary>
		public UsrCtrlBrackets(REXExtension Ext) : base(Ext) {
			this.data = (Ext as SteelConnExtension.TubeTrussExtension).GetTubeData();
			this.InitializeComponent();
			this.dfm = (ThisExtension as SteelConnExtension.TubeTrussExtension).DFM;
			this.HorizontalUsrCtrlPlate.Initialize(UsrCtrlPlate.Types.HPlate, Ext, this.data.brackets.bracketH);
			this.VerticalUsrCtrlPlate.Initialize(UsrCtrlPlate.Types.VPlate, Ext, this.data.brackets.bracketV);
			this.jointType = this.data.@global.tubeType;
		}
		#endregion

		#region methods, properties
		/// <summary>
		/// Registers the offset box with the extension's unit manager as a connection dimension and
		/// gives it a small positive minimum (1E-12) rather than zero.
		/// </summary>
		public void SetLayout() {
			this.VerticalUsrCtrlPlate.SetLayout();
			this.HorizontalUsrCtrlPlate.SetLayout();
			this.dfm.AddUnitObject(this.abEditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim, 1);
			this.dfm.SetBaseMinValue(this.abEditBox, true, 1E-12);
		}

		/// <summary>
		/// The plates load first, then the offset, then the existence flags. Setting Checked raises
		/// CheckedChanged only when the value differs, so the property is also assigned directly to
		/// keep the field in step with Data. A horizontal change through the check box also
		/// refreshes eccentricity and gaps on the other controls.
		/// </summary>
		public void SetDialog() {
			this.settingDialog = true;
			this.VerticalUsrCtrlPlate.SetDialog(); 
			this.HorizontalUsrCtrlPlate.SetDialog();
			this.dfm.SetDataBase(this.abEditBox, this.data.brackets.BracketOffset);
			this.VerticalBracketCheckBox.Checked = this.data.brackets.bracketV.exist;
			this.BracketVerticalExist = this.data.brackets.bracketV.exist;
			this.HorizontalBracketCheckBox.Checked = this.data.brackets.bracketH.exist;
			this.BracketHorizontalExist = this.data.brackets.bracketH.exist;
			this.settingDialog = false;
		}
		
		/// <summary>
		/// Only the plates and the offset are copied back here; the existence flags need no copy
		/// because the property setters already wrote them into Data.
		/// </summary>
		public void SetData() {
			this.VerticalUsrCtrlPlate.SetData();
			this.HorizontalUsrCtrlPlate.SetData();
			this.data.brackets.BracketOffset = this.dfm.GetDataBase(this.abEditBox);
		}

		///<summary>
		/// Sets correct picture due to chord profile type and existence of brackets.
		/// </summary>
		public void SetProperPicture() {
			Image vert   = null;
			Image head   = null;
			Image ld     = null;
			Image rd     = null;
			
			// The header layer depends on the chord profile, with a separate variant for X joints;
			// ChordType must be set beforehand, since its setter does not redraw.
			switch (this.chordType) {
				case Data.ChordProfType.chord_Prof_O :
					if (this.data.@global.tubeType == Data.TubeType.tube_X) {
						head = Resources.DiagonalTypeXChordProfOBitmap();
					} else {
						head = Resources.DiagonalChordProfOBitmap();
					}
					break;
				case Data.ChordProfType.chord_Prof_R :
					if (this.data.@global.tubeType == Data.TubeType.tube_X) {
						head = Resources.DiagonalTypeXChordProfRBitmap();
					} else {
						head = Resources.DiagonalChordProfRBitmap();
					}
					break;
				case Data.ChordProfType.chord_Prof_I :
					if (this.data.@global.tubeType == Data.TubeType.tube_X) {
						head = Resources.DiagonalTypeXChordProfIBitmap();
					} else {
						head = Resources.DiagonalChordProfIBitmap();
					}
					break;
			}
			
			// Each call renders into a new bitmap sized to the picture box's current size and then
			// replaces the displayed image.
			if (data != null) {
				Bitmap im = new Bitmap(pictureBox.Width, pictureBox.Height);
				Graphics graf = Graphics.FromImage(im);
				// A member counts as matching here when its section shape code is 36 or 93. For X
				// joints the left diagonal is taken from diagLeftLower, while every joint type
				// reads the right diagonal from diagRight.
				bool board_exist = data.post.section.shapeType == 36 || data.post.section.shapeType == 93;
				bool ld_gap_exist = false;
				
				if (data.@global.tubeType == Data.TubeType.tube_X) {
					ld_gap_exist = data.diagLeftLower.bar.section.shapeType == 36 || data.diagLeftLower.bar.section.shapeType == 93;
				} else {
					ld_gap_exist = data.diagLeft.bar.section.shapeType == 36 || data.diagLeft.bar.section.shapeType == 93;
				}
				
				bool rd_gap_exist = data.diagRight.bar.section.shapeType == 36 || data.diagRight.bar.section.shapeType == 93;
				
				// Picks the post (vert) and diagonal (ld, rd) layers per joint type; each has a
				// plain and a Move variant, and the Move variant is used while the horizontal
				// bracket exists. Example: a K joint with bracketH present, left diagonal shape 36
				// and right diagonal another code gives ld = GeomDiagLeftProfOMove and rd =
				// GeomDiagRightProfRMove. vert stays null, so no post layer is drawn.
				switch (this.data.@global.tubeType) {
					case Data.TubeType.tube_K :
						if (ld_gap_exist) {
							if (this.data.brackets.bracketH.exist) ld = Resources.GeomDiagLeftProfOMoveBitmap();
							else                                   ld = Resources.GeomDiagLeftProfOBitmap();
						} else {
							if (this.data.brackets.bracketH.exist) ld = Resources.GeomDiagLeftProfRMoveBitmap();
							else                                   ld = Resources.GeomDiagLeftProfRBitmap();
						}
						if (rd_gap_exist) {
							if (this.data.brackets.bracketH.exist) rd = Resources.GeomDiagRightProfOMoveBitmap();
							else                                   rd = Resources.GeomDiagRightProfOBitmap();
						} else {
							if (this.data.brackets.bracketH.exist) rd = Resources.GeomDiagRightProfRMoveBitmap();
							else                                   rd = Resources.GeomDiagRightProfRBitmap();
						}
						break;
					case Data.TubeType.tube_KT :
						if (board_exist) {
							if (this.data.brackets.bracketH.exist) vert = Resources.DiagonalPostProfOMoveBitmap();
							else                                   vert = Resources.DiagonalPostProfOBitmap();
						} else {
							if (this.data.brackets.bracketH.exist) vert = Resources.DiagonalPostProfRMoveBitmap();
							else                                   vert = Resources.DiagonalPostProfRBitmap();
						}
						if (ld_gap_exist) {
							if (this.data.brackets.bracketH.exist) ld = Resources.GeomDiagLeftProfOMoveBitmap();
							else                                   ld = Resources.GeomDiagLeftProfOBitmap();
						} else {
							if (this.data.brackets.bracketH.exist) ld = Resources.GeomDiagLeftProfRMoveBitmap();
							else                                   ld = Resources.GeomDiagLeftProfRBitmap();
						}
						if (rd_gap_exist) {
							if (this.data.brackets.bracketH.exist) rd = Resources.GeomDiagRightProfOMoveBitmap();
							else                                   rd = Resources.GeomDiagRightProfOBitmap();
						} else {
							if (this.data.brackets.bracketH.exist) rd = Resources.GeomDiagRightProfRMoveBitmap();
							else                                   rd = Resources.GeomDiagRightProfRBitmap();
						}						
						break;
					case Data.TubeType.tube_N :
						if (board_exist) {
							if (this.data.brackets.bracketH.exist) vert = Resources.DiagonalPostProfOMoveBitmap();
							else                                   vert = Resources.DiagonalPostProfOBitmap();
						} else {
							if (this.data.brackets.bracketH.exist) vert = Resources.DiagonalPostProfRMoveBitmap();
							else                                   vert = Resources.DiagonalPostProfRBitmap();
						}
						if (rd_gap_exist) {
							if (this.data.brackets.bracketH.exist) rd = Resources.GeomDiagRightProfOMoveBitmap();
							else                                   rd = Resources.GeomDiagRightProfOBitmap();
						} else {
							if (this.data.brackets.bracketH.exist) rd = Resources.GeomDiagRightProfRMoveBitmap();
							else                                   rd = Resources.GeomDiagRightProfRBitmap();
						}						
						break;
					case Data.TubeType.tube_X :
						if (ld_gap_exist) {
							if (this.data.brackets.bracketH.exist) ld = Resources.BracketsDiagLeftLowerProfOMoveBitmap();
							else                                   ld = Resources.GeomDiagLeftLowerProfOBitmap();
						} else {
							if (this.data.brackets.bracketH.exist) ld = Resources.BracketsDiagLeftLowerProfRMoveBitmap();
							else                                   ld = Resources.GeomDiagLeftLowerProfRBitmap();
						}
						if (rd_gap_exist) {
							if (this.data.brackets.bracketH.exist) rd = Resources.BracketsDiagRightUpperProfOMoveBitmap();
							else                                   rd = Resources.GeomDiagRightUpperProfOBitmap();
						} else {
							if (this.data.brackets.bracketH.exist) rd = Resources.BracketsDiagRightUpperProfRMoveBitmap();
							else                                   rd = Resources.GeomDiagRightUpperProfRBitmap();
						}
						break;
					case Data.TubeType.tube_Y :
						if (rd_gap_exist) {
							if (this.data.brackets.bracketH.exist) rd = Resources.GeomDiagRightProfOMoveBitmap();
							else                                   rd = Resources.GeomDiagRightProfOBitmap();
						} else {
							if (this.data.brackets.bracketH.exist) rd = Resources.GeomDiagRightProfRMoveBitmap();
							else                                   rd = Resources.GeomDiagRightProfRBitmap();
						}						
						break;
					case Data.TubeType.tube_T :
						if (board_exist) {
							if (this.data.brackets.bracketH.exist) vert = Resources.DiagonalPostProfOMoveBitmap();
							else                                   vert = Resources.DiagonalPostProfOBitmap();
						} else {
							if (this.data.brackets.bracketH.exist) vert = Resources.DiagonalPostProfRMoveBitmap();
							else                                   vert = Resources.DiagonalPostProfRBitmap();
						}
						break;
				}

				// Layers paint in order, each over the last: header, bracket overlays, chord axis,
				// post with its axis, left then right diagonals with their axes, and the post once
				// more on top. A bracket overlay uses the I-profile bitmap only for chord_Prof_I;
				// O and R chords both use the R bitmap. X joints draw no horizontal bracket
				// overlay and no diagonal axes.
				graf.DrawImage(head, 0, 0);
				if (data.@global.tubeType == Data.TubeType.tube_X) {
					if (data.brackets.bracketV.exist) {
						if (this.chordType == Data.ChordProfType.chord_Prof_I) graf.DrawImage(Resources.BracketsBracketVTypeXChordProfIBitmap(), 0, 0); else graf.DrawImage(Resources.BracketsBracketVTypeXChordProfRBitmap(), 0, 0);
					}
					graf.DrawImage(Resources.AxisTypeXChordBitmap(), 0, 0);
				} else {
					if (data.brackets.bracketV.exist) {
						if (this.chordType == Data.ChordProfType.chord_Prof_I) graf.DrawImage(Resources.BracketsBracketVChordProfIBitmap(), 0, 0); else graf.DrawImage(Resources.BracketsBracketVChordProfRBitmap(), 0, 0);
					}
					if (data.brackets.bracketH.exist) {
						if (this.chordType == Data.ChordProfType.chord_Prof_I) graf.DrawImage(Resources.BracketsBracketHChordProfIBitmap(), 0, 0); else graf.DrawImage(Resources.BracketsBracketHChordProfRBitmap(), 0, 0);
					}
					graf.DrawImage(Resources.AxisChordBitmap(), 0, 0);
				}

				if (vert != null) {
					graf.DrawImage(vert, 0, 0);
					graf.DrawImage(Resources.AxisPostBitmap(), 0, 0);
				}
				if (ld != null) {
					graf.DrawImage(ld, 0, 0);
					if (data.@global.tubeType != Data.TubeType.tube_X) graf.DrawImage(Resources.AxisDiagLeftBitmap(), 0, 0);
				}
				if (rd != null) {
					graf.DrawImage(rd, 0, 0);
					if (data.@global.tubeType != Data.TubeType.tube_X) graf.DrawImage(Resources.AxisDiagRightBitmap(), 0, 0);
				}
				if (vert != null) graf.DrawImage(vert, 0, 0);

				this.pictureBox.Image = im;
			}
		}
		
		/// <summary>
		/// Assigning a new value writes it through to Data, enables the vertical plate editor to
		/// match, re-evaluates the welds controls and redraws; assigning the current value does
		/// nothing.
		/// </summary>
		public bool BracketVerticalExist {
			get {
				return this.bracketVerticalExist;
			}
			set {
				if (this.bracketVerticalExist != value) {
					this.bracketVerticalExist = value;
					this.data.brackets.bracketV.exist = this.bracketVerticalExist;
					this.VerticalUsrCtrlPlate.SetEnabled(this.bracketVerticalExist);
					this.UpdateWeldsEnabled();
					this.SetProperPicture();
				}
			}
		}

		/// <summary>
		/// Same sequence as BracketVerticalExist, but for the horizontal bracket and its plate
		/// editor.
		/// </summary>
		public bool BracketHorizontalExist {
			get {
				return this.bracketHorizontalExist;
			}
			set {
				if (this.bracketHorizontalExist != value) {
					this.bracketHorizontalExist = value;
					this.data.brackets.bracketH.exist = this.bracketHorizontalExist;
					this.HorizontalUsrCtrlPlate.SetEnabled(this.bracketHorizontalExist);
					this.UpdateWeldsEnabled();
					this.SetProperPicture();
				}
			}
		}

		/// <summary>
		/// Only stores the value; the preview is not redrawn until SetProperPicture runs again.
		/// </summary>
		public Data.ChordProfType ChordType {
			get {
				return this.chordType;
			}
			set {
				if (this.chordType != value) {
					this.chordType = value;
				}
			}
		}

		/// <summary>
		/// Stores the joint type; no case in the switch performs any action.
		/// </summary>
		public Data.TubeType JointType {
			get {
				return this.jointType;
			}
			set {
				if (this.jointType != value) {
					this.jointType = value;
					switch (this.jointType) {
						case Data.TubeType.tube_T :
							break;
						case Data.TubeType.tube_Y :
							break;
						case Data.TubeType.tube_X :
							break;
						case Data.TubeType.tube_N :
							break;
						case Data.TubeType.tube_K :
							break;
						case Data.TubeType.tube_KT :
							break;
					}
				}
			}
		}
		#endregion

		#region private methods
		/// <summary>
		/// The welds group, thickness label and index label are enabled when at least one bracket
		/// exists. With neither bracket, the group holding the offset box is disabled and the box's
		/// disable behaviour switches from Grey to ReadOnly.
		/// </summary>
		private void UpdateWeldsEnabled() {
			bool bracketH_ABEnabled = this.data.brackets.bracketH.exist || this.data.brackets.bracketV.exist;
			this.BracketsWeldsGroupBox.Enabled   = bracketH_ABEnabled;
			this.ThickLabel.Enabled              = bracketH_ABEnabled;
			this.abIndexLabel.Enabled            = bracketH_ABEnabled;
			if (bracketH_ABEnabled) this.abEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Grey;
			else                    this.abEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ReadOnly;		
		}
		#endregion
		
		#region events

		/// <summary>
		/// The sender is cast to CheckBox without a check; this handler is wired only to
		/// VerticalBracketCheckBox.
		/// </summary>
		private void VerticalBracketCheckBoxCheckedChanged(object sender, EventArgs e) {
			CheckBox cb = sender as CheckBox;
			this.BracketVerticalExist = cb.Checked;
		}

		/// <summary>
		/// Beyond the vertical handler's work, this also asks the extension's geometry and
		/// diagonals controls to recompute eccentricity and gaps after the horizontal flag changes.
		/// </summary>
		private void HorizontalBracketCheckBoxCheckedChanged(object sender, EventArgs e) {
			CheckBox cb = sender as CheckBox;
			this.BracketHorizontalExist = cb.Checked;
			(ThisExtension as SteelConnExtension.TubeTrussExtension).GetGeometryControl().SetEccentrity();
			(ThisExtension as SteelConnExtension.TubeTrussExtension).GetDiagonalsControl().SetGaps();
		}

		/// <summary>
		/// Redraws each time the control is shown or hidden, so the preview reflects flags or chord
		/// type changed elsewhere while this page was hidden.
		/// </summary>
		private void UsrCtrlBracketsVisibleChanged(object sender, EventArgs e) {
			if (this.settingDialog) {
				return;
			}
			this.SetProperPicture();
		}
		#endregion

		#region initialization
		protected override void Dispose(bool disposing) {
			if (disposing) {
				if (components != null) {
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
		
		/// <summary>
		/// Designer setup: sizes, positions and texts come from the resource file. The check box
		/// handlers are attached here, so programmatic Checked changes in SetDialog reach the
		/// properties. The plate editors get ThisExtension null here and receive the extension
		/// later through Initialize in the constructor.
		/// </summary>
		private void InitializeComponent() {
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UsrCtrlBrackets));
			this.pictureBox = new Autodesk.REX.Controls.REXPictureBox();
			this.BracketVerticalGroupBox = new System.Windows.Forms.GroupBox();
			this.VerticalUsrCtrlPlate = new REX.DSteelConnTubeTruss.Resources.Dialogs.UsrCtrlPlate();
			this.VerticalBracketCheckBox = new System.Windows.Forms.CheckBox();
			this.BracketHorizontalGroupBox = new System.Windows.Forms.GroupBox();
			this.HorizontalUsrCtrlPlate = new REX.DSteelConnTubeTruss.Resources.Dialogs.UsrCtrlPlate();
			this.HorizontalBracketCheckBox = new System.Windows.Forms.CheckBox();
			this.BracketsWeldsGroupBox = new System.Windows.Forms.GroupBox();
			this.abIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.abEditBox = new Autodesk.REX.Controls.REXEditBox();
			this.ThickLabel = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
			this.BracketVerticalGroupBox.SuspendLayout();
			this.BracketHorizontalGroupBox.SuspendLayout();
			this.BracketsWeldsGroupBox.SuspendLayout();
			this.SuspendLayout();
			// 
			// pictureBox
			// 
			this.pictureBox.BackColor = System.Drawing.Color.White;
			this.pictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			resources.ApplyResources(this.pictureBox, "pictureBox");
			this.pictureBox.Name = "pictureBox";
			this.pictureBox.TabStop = false;
			// 
			// BracketVerticalGroupBox
			// 
			this.BracketVerticalGroupBox.Controls.Add(this.VerticalUsrCtrlPlate);
			this.BracketVerticalGroupBox.Controls.Add(this.VerticalBracketCheckBox);
			resources.ApplyResources(this.BracketVerticalGroupBox, "BracketVerticalGroupBox");
			this.BracketVerticalGroupBox.Name = "BracketVerticalGroupBox";
			this.BracketVerticalGroupBox.TabStop = false;
			// 
			// VerticalUsrCtrlPlate
			// 
			resources.ApplyResources(this.VerticalUsrCtrlPlate, "VerticalUsrCtrlPlate");
			this.VerticalUsrCtrlPlate.Name = "VerticalUsrCtrlPlate";
			this.VerticalUsrCtrlPlate.ThisExtension = null;
			// 
			// VerticalBracketCheckBox
			// 
			resources.ApplyResources(this.VerticalBracketCheckBox, "VerticalBracketCheckBox");
			this.VerticalBracketCheckBox.Name = "VerticalBracketCheckBox";
			this.VerticalBracketCheckBox.UseVisualStyleBackColor = true;
			this.VerticalBracketCheckBox.CheckedChanged += new System.EventHandler(this.VerticalBracketCheckBoxCheckedChanged);
			// 
			// BracketHorizontalGroupBox
			// 
			this.BracketHorizontalGroupBox.Controls.Add(this.HorizontalUsrCtrlPlate);
			this.BracketHorizontalGroupBox.Controls.Add(this.HorizontalBracketCheckBox);
			resources.ApplyResources(this.BracketHorizontalGroupBox, "BracketHorizontalGroupBox");
			this.BracketHorizontalGroupBox.Name = "BracketHorizontalGroupBox";
			this.BracketHorizontalGroupBox.TabStop = false;
			// 
			// HorizontalUsrCtrlPlate
			// 
			resources.ApplyResources(this.HorizontalUsrCtrlPlate, "HorizontalUsrCtrlPlate");
			this.HorizontalUsrCtrlPlate.Name = "HorizontalUsrCtrlPlate";
			this.HorizontalUsrCtrlPlate.ThisExtension = null;
			// 
			// HorizontalBracketCheckBox
			// 
			resources.ApplyResources(this.HorizontalBracketCheckBox, "HorizontalBracketCheckBox");
			this.HorizontalBracketCheckBox.Name = "HorizontalBracketCheckBox";
			this.HorizontalBracketCheckBox.UseVisualStyleBackColor = true;
			this.HorizontalBracketCheckBox.CheckedChanged += new System.EventHandler(this.HorizontalBracketCheckBoxCheckedChanged);
			// 
			// BracketsWeldsGroupBox
			// 
			this.BracketsWeldsGroupBox.Controls.Add(this.abIndexLabel);
			this.BracketsWeldsGroupBox.Controls.Add(this.abEditBox);
			this.BracketsWeldsGroupBox.Controls.Add(this.ThickLabel);
			resources.ApplyResources(this.BracketsWeldsGroupBox, "BracketsWeldsGroupBox");
			this.BracketsWeldsGroupBox.Name = "BracketsWeldsGroupBox";
			this.BracketsWeldsGroupBox.TabStop = false;
			// 
			// abIndexLabel
			// 
			this.abIndexLabel.IndexCoeff = 0.9D;
			this.abIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.abIndexLabel, "abIndexLabel");
			this.abIndexLabel.Name = "abIndexLabel";
			// 
			// abEditBox
			// 
			this.abEditBox.BackColor = System.Drawing.SystemColors.Window;
			this.abEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
			this.abEditBox.Complex = false;
			this.abEditBox.ComplexSeparator = ",";
			this.abEditBox.ComplexSpaceSeparator = false;
			this.abEditBox.ComplexUnitOnEnd = false;
			this.abEditBox.CorrectValue = "";
			this.abEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Dist;
			this.abEditBox.Epsilon = 0;
			this.abEditBox.InvalidCharacters = "";
			resources.ApplyResources(this.abEditBox, "abEditBox");
			this.abEditBox.MaxTokens = 0;
			this.abEditBox.MinTokens = 0;
			this.abEditBox.Name = "abEditBox";
			this.abEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Grey;
			this.abEditBox.OriginalTextOnEnter = true;
			this.abEditBox.RangeMax = 0;
			this.abEditBox.RangeMin = 0;
			this.abEditBox.RememberCorrect = true;
			this.abEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.None;
			this.abEditBox.RoundingIncrement = 1E-08;
			this.abEditBox.Separator = ".";
			// 
			// ThickLabel
			// 
			resources.ApplyResources(this.ThickLabel, "ThickLabel");
			this.ThickLabel.Name = "ThickLabel";
			// 
			// UsrCtrlBrackets
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.BracketsWeldsGroupBox);
			this.Controls.Add(this.BracketHorizontalGroupBox);
			this.Controls.Add(this.BracketVerticalGroupBox);
			this.Controls.Add(this.pictureBox);
			this.Name = "UsrCtrlBrackets";
			this.VisibleChanged += new System.EventHandler(this.UsrCtrlBracketsVisibleChanged);
			((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
			this.BracketVerticalGroupBox.ResumeLayout(false);
			this.BracketVerticalGroupBox.PerformLayout();
			this.BracketHorizontalGroupBox.ResumeLayout(false);
			this.BracketHorizontalGroupBox.PerformLayout();
			this.BracketsWeldsGroupBox.ResumeLayout(false);
			this.BracketsWeldsGroupBox.PerformLayout();
			this.ResumeLayout(false);
		}

		private IContainer components;
		private Autodesk.REX.Controls.REXPictureBox pictureBox;
		private GroupBox BracketVerticalGroupBox;
		private UsrCtrlPlate VerticalUsrCtrlPlate;
		private CheckBox VerticalBracketCheckBox;
		private GroupBox BracketHorizontalGroupBox;
		private UsrCtrlPlate HorizontalUsrCtrlPlate;
		private CheckBox HorizontalBracketCheckBox;
		private GroupBox BracketsWeldsGroupBox;
		private REX.Common.Engine.Controls.REXIndexLabel abIndexLabel;
		private Autodesk.REX.Controls.REXEditBox abEditBox;
		private Label ThickLabel;
		#endregion
	}
}
