/*
 * Edits the weld sizes and column-bracket weld types for the seats and brackets of a steel beam
 * connection, and draws a preview picture that matches them. The internal constructor stores the
 * connection data, weld parameters, image names, preview picture box, resource manager and side
 * flag that every other member reads. SetLayout registers the eight edit boxes with the unit
 * manager. SetDialog then fills the boxes and radio buttons from weldParams, and SetData copies
 * the eight sizes back. When the control's visibility changes, the seat and bracket groups are
 * enabled or shown to match the connection data, and the preview is redrawn. The radio button
 * handlers write the weld type and redraw at once.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;

using REX.Common;
using REX.Common.Engine.Controls;
using REX.Common.Robot.Tools;
using REX.DSteelConnBeamData;
namespace REX.DSteelConnComponents
{
    /// <summary>
    /// Edit control for the welds of seats and brackets.
    /// </summary> 
    public class UsrCtrlSeatsBracketsWelds : REXExtensionControl, RassExtensionDialInterface
    {
        #region private data

        private System.Windows.Forms.GroupBox SeatUpGroupBox;
        private System.Windows.Forms.GroupBox SeatDownGroupBox;
        private System.Windows.Forms.Label WeldSeatUpBeamLabel;
        private System.Windows.Forms.Label WeldMainSeatUpLabel;
        private System.Windows.Forms.Label WeldSeatDownBeamLabel;
        private System.Windows.Forms.Label WeldMainSeatDownLabel;
        private REX.Common.Engine.Controls.REXIndexLabel asubIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel agsuIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel asdbIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel agsdIndexLabel;
        private Autodesk.REX.Controls.REXEditBox asubEditBox;
        private Autodesk.REX.Controls.REXEditBox agsuEditBox;
        private Autodesk.REX.Controls.REXEditBox asdbEditBox;
        private Autodesk.REX.Controls.REXEditBox agsdEditBox;
        private System.Windows.Forms.GroupBox BracketUpGroupBox;
        private REX.DSteelConnBeamData.Data connData;
        private REX.Common.REXDFM dfm;
        private System.Windows.Forms.GroupBox BracketDownGroupBox;
        private System.Windows.Forms.Label WeldBracketDownBeamLabel;
        private System.Windows.Forms.Label WeldBracketUpBeamLabel;
        private Autodesk.REX.Controls.REXEditBox abubEditBox;
        private REX.Common.Engine.Controls.REXIndexLabel abubIndexLabel;
        private Autodesk.REX.Controls.REXEditBox ablbEditBox;
        private REX.Common.Engine.Controls.REXIndexLabel ablbIndexLabel;
        private System.Windows.Forms.Label ColumnLabel;
        private REX.Common.Engine.Controls.REXIndexLabel acbuIndexLabel;
        private Autodesk.REX.Controls.REXEditBox acbuEditBox;
        private System.Windows.Forms.RadioButton FilletWeldUpRadioButton;
        private System.Windows.Forms.RadioButton ButtWeldUpRadioButton;
        private System.Windows.Forms.Label label1;
        private REX.Common.Engine.Controls.REXIndexLabel acblIndexLabel;
        private Autodesk.REX.Controls.REXEditBox acblEditBox;
        private System.Windows.Forms.RadioButton FilletWeldDownRadioButton;
        private System.Windows.Forms.RadioButton ButtWeldDownRadioButton;
        /// <summary>
        /// Resource names of the preview bitmaps; UpdatePicture uses index 0 for seats and indices
        /// 1 to 8 for brackets.
        /// </summary>
        private string[] imageNames;

        /// <summary>
        /// Holds the eight weld sizes and the upper and lower column-bracket weld types that this
        /// control reads and writes.
        /// </summary>
        private REX.DSteelConnBeamData.Data.SBWeldsParams weldParams;
        private System.Windows.Forms.PictureBox picture;
        private System.Resources.ResourceManager resManager;
        /// <summary>
        /// True only while SetDialog fills the controls, so the visibility handler does not act on
        /// half-loaded values.
        /// </summary>
        private bool settingDialog;
        private IContainer components;
        /// <summary>
        /// Chooses between SeatLeft and SeatRight when the seat groups are enabled.
        /// </summary>
        private bool leftSide;
        #endregion private data

        /// <summary>
        /// Builds the child controls only; connData, dfm, weldParams and the other fields stay
        /// unset, so the other members depend on the internal constructor.
        /// </summary>
        public UsrCtrlSeatsBracketsWelds() : base()
        {
            //
            // The InitializeComponent() call is required for Windows Forms designer support.
            //
            InitializeComponent();
        }

        internal UsrCtrlSeatsBracketsWelds(REX.Common.REXExtension Ext, PictureBox pictureBox, string[] img, ref REX.DSteelConnBeamData.Data data, ref REX.DSteelConnBeamData.Data.SBWeldsParams sbWeldParam, bool isLeft, System.Resources.ResourceManager ResourceManager)
            : base(Ext)
        {
            //
            // The InitializeComponent() call is required for Windows Forms designer support.
            //
            InitializeComponent();

            leftSide = isLeft;
            connData = data;
            imageNames = img;
            // The unit manager from the owning extension; every edit box is read and written
            // through it in base units.
            dfm = ThisExtension.DFM;
            weldParams = sbWeldParam;
            picture = pictureBox;
            resManager = ResourceManager;

        }



        #region public methods

        /// <summary>
        /// Applies the extension layout, then registers each edit box as a connection dimension
        /// with a lower bound. SetDialog and SetData convert values for these same boxes, so this
        /// is expected to run before them.
        /// </summary>
        public void SetLayout()
        {
            LayoutHelpers.LayoutHelper.ApplyLayout(ThisExtension, this);

            //
            // REXUnits.AddUnitObject(nxUnitObject,iUnitsType)
            // must be called for any controls upon which base SI units will be used and measurement standqrd changes will be made.
            // REXUnits.SetBaseMinValue(nxUnitObject, bMinimum, iBaseMinimumValue)
            // must be called for any controls for which minumum control measurements are required.
            dfm.AddUnitObject(asubEditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim, 1);
            dfm.AddUnitObject(agsuEditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim, 1);
            dfm.AddUnitObject(asdbEditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim, 1);
            dfm.AddUnitObject(agsdEditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim, 1);
            dfm.AddUnitObject(abubEditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim, 1);
            dfm.AddUnitObject(ablbEditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim, 1);
            dfm.AddUnitObject(acbuEditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim, 1);
            dfm.AddUnitObject(acblEditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim, 1);

            // Base-unit lower bound just above zero, so a weld size of zero falls below the
            // allowed minimum.
            double iMinDimToBeOffset = 0.000000000001;

            dfm.SetBaseMinValue(asubEditBox, true, iMinDimToBeOffset);
            dfm.SetBaseMinValue(agsuEditBox, true, iMinDimToBeOffset);
            dfm.SetBaseMinValue(asdbEditBox, true, iMinDimToBeOffset);
            dfm.SetBaseMinValue(agsdEditBox, true, iMinDimToBeOffset);
            dfm.SetBaseMinValue(abubEditBox, true, iMinDimToBeOffset);
            dfm.SetBaseMinValue(ablbEditBox, true, iMinDimToBeOffset);
            dfm.SetBaseMinValue(acbuEditBox, true, iMinDimToBeOffset);
            dfm.SetBaseMinValue(acblEditBox, true, iMinDimToBeOffset);

            // For beam-to-girder connections only, the seat-to-main index labels get the a{csu}
            // and a{csd} captions in place of their resource text.
            if (connData.Global.connectionType == REX.DSteelConnBeamData.Data.GlobalParams.ConnectionType.b2g)
            {
                agsuIndexLabel.Text = "a{csu} =";
                agsdIndexLabel.Text = "a{csd} =";
            }
        }

        /// <summary>
        /// Pushes weldParams into the controls, with settingDialog raised for the whole load.
        /// </summary>
        public void SetDialog()
        {
            settingDialog = true;
            dfm.SetDataBase(asubEditBox, weldParams.upperSeatBeam);
            dfm.SetDataBase(agsuEditBox, weldParams.mainUpperSeat);
            dfm.SetDataBase(asdbEditBox, weldParams.lowerSeatBeam);
            dfm.SetDataBase(agsdEditBox, weldParams.mainLowerSeat);
            dfm.SetDataBase(acbuEditBox, weldParams.mainUpperBracket);
            dfm.SetDataBase(acblEditBox, weldParams.mainLowerBracket);
            dfm.SetDataBase(abubEditBox, weldParams.upperBracketBeam);
            dfm.SetDataBase(ablbEditBox, weldParams.lowerBracketBeam);
            // Exactly one radio button in each pair is checked for butt or fillet; any other weld
            // type leaves both unchecked.
            ButtWeldUpRadioButton.Checked = weldParams.columnBracketUpperType == Data.WeldType.butt ? true : false;
            FilletWeldUpRadioButton.Checked = weldParams.columnBracketUpperType == Data.WeldType.fillet ? true : false;

            ButtWeldDownRadioButton.Checked = weldParams.columnBracketLowerType == Data.WeldType.butt ? true : false;
            FilletWeldDownRadioButton.Checked = weldParams.columnBracketLowerType == Data.WeldType.fillet ? true : false;

            settingDialog = false;
        }
        /// <summary>
        /// Copies only the eight sizes back; the weld types are already stored by the radio button
        /// handlers as the user changes them.
        /// </summary>
        public void SetData()
        {
            weldParams.upperSeatBeam = dfm.GetDataBase(asubEditBox);
            weldParams.mainUpperSeat = dfm.GetDataBase(agsuEditBox);
            weldParams.lowerSeatBeam = dfm.GetDataBase(asdbEditBox);
            weldParams.mainLowerSeat = dfm.GetDataBase(agsdEditBox);
            weldParams.mainUpperBracket = dfm.GetDataBase(acbuEditBox); 
            weldParams.mainLowerBracket = dfm.GetDataBase(acblEditBox);
            weldParams.upperBracketBeam = dfm.GetDataBase(abubEditBox);
            weldParams.lowerBracketBeam = dfm.GetDataBase(ablbEditBox);
        }

        /// <summary>
        /// Switches all four groups at once; the next visibility change recomputes Enabled for the
        /// two seat groups from the connection data.
        /// </summary>
        public void EnableControls(bool enable)
        {
            SeatUpGroupBox.Enabled = enable;
            SeatDownGroupBox.Enabled = enable;
            BracketUpGroupBox.Enabled = enable;
            BracketDownGroupBox.Enabled = enable;
        }
        #endregion public methods

        #region event handlers
        #region protected
        /// <summary>
        /// Runs when the control is shown and when it is hidden; it updates the controls each time
        /// but redraws the preview only when shown.
        /// </summary>
        private void UsrCtrlSeatsBracketsWelds_VisibleChanged(object sender, EventArgs e)
        {
            // Returns early while SetDialog is running, or when no image names were supplied, as
            // happens after the parameterless constructor.
            if (settingDialog || imageNames == null) return;
            REX.DSteelConnBeamData.Data.SeatsParams st = leftSide ? connData.SeatLeft : connData.SeatRight;

            // The upper seat group is usable only when seats are selected, the upper seat exists,
            // and at least one of its joints is welded. For example, joint2beam welded with
            // joint2main not welded enables the group and the asub box, but disables the agsu box.
            SeatUpGroupBox.Enabled = (connData.Selection.seat) && st.upper.exist && ((st.upper.joint2beam == Data.FixType.welded) || (st.upper.joint2main == Data.FixType.welded));
            if (SeatUpGroupBox.Enabled)
            {
                bool welded = (st.upper.joint2beam == Data.FixType.welded);
                WeldSeatUpBeamLabel.Enabled = welded;
                asubIndexLabel.Enabled = welded;
                asubEditBox.Enabled = welded;
                // A box whose joint is welded keeps the Accept disable action; an unwelded one
                // gets Clear.
                asubEditBox.OnDisableAction = welded ? EOnDisable.Accept : EOnDisable.Clear;

                welded = (st.upper.joint2main == Data.FixType.welded);
                WeldMainSeatUpLabel.Enabled = welded;
                agsuIndexLabel.Enabled = welded;
                agsuEditBox.Enabled = welded;
                agsuEditBox.OnDisableAction = welded ? EOnDisable.Accept : EOnDisable.Clear;
            }
            else
            {
                // With the whole group disabled, both boxes get Clear whatever their joints are.
                asubEditBox.OnDisableAction = EOnDisable.Clear;
                agsuEditBox.OnDisableAction = EOnDisable.Clear;
            }
            // Same rule as the upper seat, applied to the lower seat and its asdb and agsd boxes.
            SeatDownGroupBox.Enabled = (connData.Selection.seat) && st.lower.exist && ((st.lower.joint2beam == Data.FixType.welded) || (st.lower.joint2main == Data.FixType.welded));
            if (SeatDownGroupBox.Enabled)
            {
                bool welded = (st.lower.joint2beam == Data.FixType.welded);
                WeldSeatDownBeamLabel.Enabled = welded;
                asdbIndexLabel.Enabled = welded;
                asdbEditBox.Enabled = welded;
                asdbEditBox.OnDisableAction = welded ? EOnDisable.Accept : EOnDisable.Clear;

                welded = (st.lower.joint2main == Data.FixType.welded);
                WeldMainSeatDownLabel.Enabled = welded;
                agsdIndexLabel.Enabled = welded;
                agsdEditBox.Enabled = welded;
                agsdEditBox.OnDisableAction = welded ? EOnDisable.Accept : EOnDisable.Clear;

            }
            else
            {
                asdbEditBox.OnDisableAction = EOnDisable.Clear;
                agsdEditBox.OnDisableAction = EOnDisable.Clear;
            }

            // Bracket groups are hidden rather than disabled unless the connection is
            // beam-to-column and stiffeners are selected.
            bool isBeamToColumn = connData.Global.connectionType == Data.GlobalParams.ConnectionType.b2c;
            BracketUpGroupBox.Visible = isBeamToColumn && connData.Selection.stiff;
            BracketDownGroupBox.Visible = isBeamToColumn && connData.Selection.stiff;

            if (connData == null) return;
            // Skips the redraw when the control is being hidden.
            if (this.Visible)
            {
                UpdatePicture();

            }
        }
        /// <summary>
        /// Each radio handler stores its own weld type for its bracket (upper or lower) and redraws
        /// the preview straight away.
        /// </summary>
        private void ButtWeldUpRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            weldParams.columnBracketUpperType = REX.DSteelConnBeamData.Data.WeldType.butt;
            UpdatePicture();
        }
        private void FilletWeldUpRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            weldParams.columnBracketUpperType = REX.DSteelConnBeamData.Data.WeldType.fillet;
            UpdatePicture();
        }
        private void ButtWeldDownRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            weldParams.columnBracketLowerType = REX.DSteelConnBeamData.Data.WeldType.butt;
            UpdatePicture();
        }
        private void FilletWeldDownRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            weldParams.columnBracketLowerType = REX.DSteelConnBeamData.Data.WeldType.fillet;
            UpdatePicture();
        }
        /// <summary>
        /// Builds a new bitmap the size of the picture box. When seats are selected it draws one
        /// seat image. Otherwise it draws the upper bracket image at the top and the lower bracket
        /// image directly under it, offset by the upper image's height.
        /// </summary>
        private void UpdatePicture()
        {
            Bitmap img1 = null; Bitmap img2 = null;
            Bitmap img4 = new Bitmap(picture.Width, picture.Height);
            Graphics g = Graphics.FromImage(img4);

            // The seat preview uses only imageNames[0]; img2 stays null, so nothing is drawn below
            // it.
            if (connData.Selection.seat)
            {
                img1 = (Bitmap)resManager.GetObject(imageNames[0]);
            }
            else
            {
                // The upper image is chosen by weld type and by whether
                // BracketRight.upper.joint2beam is friction. Butt with friction gives index 1,
                // butt otherwise 3, fillet with friction 2, and fillet otherwise 4. BracketRight
                // is read for both sides.
                if (weldParams.columnBracketUpperType == REX.DSteelConnBeamData.Data.WeldType.butt)
                {
                    if (connData.BracketRight.upper.joint2beam == Data.FixType.friction) img1 = (Bitmap)resManager.GetObject(imageNames[1]);
                    else img1 = (Bitmap)resManager.GetObject(imageNames[3]);
                }
                else
                {
                    if (connData.BracketRight.upper.joint2beam == Data.FixType.friction) img1 = (Bitmap)resManager.GetObject(imageNames[2]);
                    else img1 = (Bitmap)resManager.GetObject(imageNames[4]);
                }
                // The lower image follows the same pattern with indices 5 to 8. For example, a
                // fillet weld with a joint that is not friction gives index 8.
                if (weldParams.columnBracketLowerType == REX.DSteelConnBeamData.Data.WeldType.butt)
                {
                    if (connData.BracketRight.lower.joint2beam == Data.FixType.friction) img2 = (Bitmap)resManager.GetObject(imageNames[5]);
                    else img2 = (Bitmap)resManager.GetObject(imageNames[7]);
                }
                else
                {
                    if (connData.BracketRight.lower.joint2beam == Data.FixType.friction) img2 = (Bitmap)resManager.GetObject(imageNames[6]);
                    else img2 = (Bitmap)resManager.GetObject(imageNames[8]);
                }
            }
            // Images are drawn at their own size from the top-left corner, so any part beyond the
            // picture box size is clipped.
            if (img1 != null) g.DrawImage(img1, 0, 0);
            if (img2 != null) g.DrawImage(img2, 0, img1.Height);
            // Replaces the shown image with the newly composed bitmap on every call.
            picture.Image = img4;
        }
        #endregion protected
        #endregion event handlers
        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(REX.DSteelConnComponents.UsrCtrlSeatsBracketsWelds));
            this.SeatUpGroupBox = new System.Windows.Forms.GroupBox();
            this.WeldSeatUpBeamLabel = new System.Windows.Forms.Label();
            this.WeldMainSeatUpLabel = new System.Windows.Forms.Label();
            this.asubIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.agsuIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.asubEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.agsuEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.SeatDownGroupBox = new System.Windows.Forms.GroupBox();
            this.WeldSeatDownBeamLabel = new System.Windows.Forms.Label();
            this.WeldMainSeatDownLabel = new System.Windows.Forms.Label();
            this.asdbIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.agsdIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.asdbEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.agsdEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.BracketUpGroupBox = new System.Windows.Forms.GroupBox();
            this.ColumnLabel = new System.Windows.Forms.Label();
            this.acbuIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.acbuEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.FilletWeldUpRadioButton = new System.Windows.Forms.RadioButton();
            this.ButtWeldUpRadioButton = new System.Windows.Forms.RadioButton();
            this.WeldBracketUpBeamLabel = new System.Windows.Forms.Label();
            this.abubEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.abubIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.BracketDownGroupBox = new System.Windows.Forms.GroupBox();
            this.label1 = new System.Windows.Forms.Label();
            this.acblIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.acblEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.FilletWeldDownRadioButton = new System.Windows.Forms.RadioButton();
            this.ButtWeldDownRadioButton = new System.Windows.Forms.RadioButton();
            this.WeldBracketDownBeamLabel = new System.Windows.Forms.Label();
            this.ablbEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.ablbIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.SeatUpGroupBox.SuspendLayout();
            this.SeatDownGroupBox.SuspendLayout();
            this.BracketUpGroupBox.SuspendLayout();
            this.BracketDownGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // SeatUpGroupBox
            // 
            this.SeatUpGroupBox.Controls.Add(this.WeldSeatUpBeamLabel);
            this.SeatUpGroupBox.Controls.Add(this.WeldMainSeatUpLabel);
            this.SeatUpGroupBox.Controls.Add(this.asubIndexLabel);
            this.SeatUpGroupBox.Controls.Add(this.agsuIndexLabel);
            this.SeatUpGroupBox.Controls.Add(this.asubEditBox);
            this.SeatUpGroupBox.Controls.Add(this.agsuEditBox);
            resources.ApplyResources(this.SeatUpGroupBox, "SeatUpGroupBox");
            this.SeatUpGroupBox.Name = "SeatUpGroupBox";
            this.SeatUpGroupBox.TabStop = false;
            // 
            // WeldSeatUpBeamLabel
            // 
            resources.ApplyResources(this.WeldSeatUpBeamLabel, "WeldSeatUpBeamLabel");
            this.WeldSeatUpBeamLabel.Name = "WeldSeatUpBeamLabel";
            // 
            // WeldMainSeatUpLabel
            // 
            resources.ApplyResources(this.WeldMainSeatUpLabel, "WeldMainSeatUpLabel");
            this.WeldMainSeatUpLabel.Name = "WeldMainSeatUpLabel";
            // 
            // asubIndexLabel
            // 
            this.asubIndexLabel.IndexCoeff = 0.9D;
            this.asubIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.asubIndexLabel, "asubIndexLabel");
            this.asubIndexLabel.Name = "asubIndexLabel";
            // 
            // agsuIndexLabel
            // 
            this.agsuIndexLabel.IndexCoeff = 0.9D;
            this.agsuIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.agsuIndexLabel, "agsuIndexLabel");
            this.agsuIndexLabel.Name = "agsuIndexLabel";
            // 
            // asubEditBox
            // 
            this.asubEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.asubEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.asubEditBox.Complex = false;
            this.asubEditBox.ComplexSeparator = ",";
            this.asubEditBox.ComplexSpaceSeparator = false;
            this.asubEditBox.ComplexUnitOnEnd = false;
            this.asubEditBox.CorrectValue = "";
            this.asubEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.nxNumeric;
            this.asubEditBox.Epsilon = 0.0D;
            this.asubEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.asubEditBox, "asubEditBox");
            this.asubEditBox.MaxTokens = 0;
            this.asubEditBox.MinTokens = 0;
            this.asubEditBox.Name = "asubEditBox";
            this.asubEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Accept;
            this.asubEditBox.OriginalTextOnEnter = true;
            this.asubEditBox.RangeMax = 0D;
            this.asubEditBox.RangeMin = 0D;
            this.asubEditBox.RememberCorrect = true;
            this.asubEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Undocked;
            this.asubEditBox.RoundingIncrement = 1E-08D;
            this.asubEditBox.Separator = ".";
            // 
            // agsuEditBox
            // 
            this.agsuEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.agsuEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.agsuEditBox.Complex = false;
            this.agsuEditBox.ComplexSeparator = ",";
            this.agsuEditBox.ComplexSpaceSeparator = false;
            this.agsuEditBox.ComplexUnitOnEnd = false;
            this.agsuEditBox.CorrectValue = "";
            this.agsuEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.nxNumeric;
            this.agsuEditBox.Epsilon = 0.0D;
            this.agsuEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.agsuEditBox, "agsuEditBox");
            this.agsuEditBox.MaxTokens = 0;
            this.agsuEditBox.MinTokens = 0;
            this.agsuEditBox.Name = "agsuEditBox";
            this.agsuEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Accept;
            this.agsuEditBox.OriginalTextOnEnter = true;
            this.agsuEditBox.RangeMax = 0D;
            this.agsuEditBox.RangeMin = 0D;
            this.agsuEditBox.RememberCorrect = true;
            this.agsuEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Undocked;
            this.agsuEditBox.RoundingIncrement = 1E-08D;
            this.agsuEditBox.Separator = ".";
            // 
            // SeatDownGroupBox
            // 
            this.SeatDownGroupBox.Controls.Add(this.WeldSeatDownBeamLabel);
            this.SeatDownGroupBox.Controls.Add(this.WeldMainSeatDownLabel);
            this.SeatDownGroupBox.Controls.Add(this.asdbIndexLabel);
            this.SeatDownGroupBox.Controls.Add(this.agsdIndexLabel);
            this.SeatDownGroupBox.Controls.Add(this.asdbEditBox);
            this.SeatDownGroupBox.Controls.Add(this.agsdEditBox);
            resources.ApplyResources(this.SeatDownGroupBox, "SeatDownGroupBox");
            this.SeatDownGroupBox.Name = "SeatDownGroupBox";
            this.SeatDownGroupBox.TabStop = false;
            // 
            // WeldSeatDownBeamLabel
            // 
            resources.ApplyResources(this.WeldSeatDownBeamLabel, "WeldSeatDownBeamLabel");
            this.WeldSeatDownBeamLabel.Name = "WeldSeatDownBeamLabel";
            // 
            // WeldMainSeatDownLabel
            // 
            resources.ApplyResources(this.WeldMainSeatDownLabel, "WeldMainSeatDownLabel");
            this.WeldMainSeatDownLabel.Name = "WeldMainSeatDownLabel";
            // 
            // asdbIndexLabel
            // 
            this.asdbIndexLabel.IndexCoeff = 0.9D;
            this.asdbIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.asdbIndexLabel, "asdbIndexLabel");
            this.asdbIndexLabel.Name = "asdbIndexLabel";
            // 
            // agsdIndexLabel
            // 
            this.agsdIndexLabel.IndexCoeff = 0.9D;
            this.agsdIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.agsdIndexLabel, "agsdIndexLabel");
            this.agsdIndexLabel.Name = "agsdIndexLabel";
            // 
            // asdbEditBox
            // 
            this.asdbEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.asdbEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.asdbEditBox.Complex = false;
            this.asdbEditBox.ComplexSeparator = ",";
            this.asdbEditBox.ComplexSpaceSeparator = false;
            this.asdbEditBox.ComplexUnitOnEnd = false;
            this.asdbEditBox.CorrectValue = "";
            this.asdbEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.nxNumeric;
            this.asdbEditBox.Epsilon = 0.0D;
            this.asdbEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.asdbEditBox, "asdbEditBox");
            this.asdbEditBox.MaxTokens = 0;
            this.asdbEditBox.MinTokens = 0;
            this.asdbEditBox.Name = "asdbEditBox";
            this.asdbEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Accept;
            this.asdbEditBox.OriginalTextOnEnter = true;
            this.asdbEditBox.RangeMax = 0D;
            this.asdbEditBox.RangeMin = 0D;
            this.asdbEditBox.RememberCorrect = true;
            this.asdbEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Undocked;
            this.asdbEditBox.RoundingIncrement = 1E-08D;
            this.asdbEditBox.Separator = ".";
            // 
            // agsdEditBox
            // 
            this.agsdEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.agsdEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.agsdEditBox.Complex = false;
            this.agsdEditBox.ComplexSeparator = ",";
            this.agsdEditBox.ComplexSpaceSeparator = false;
            this.agsdEditBox.ComplexUnitOnEnd = false;
            this.agsdEditBox.CorrectValue = "";
            this.agsdEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.nxNumeric;
            this.agsdEditBox.Epsilon = 0.0D;
            this.agsdEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.agsdEditBox, "agsdEditBox");
            this.agsdEditBox.MaxTokens = 0;
            this.agsdEditBox.MinTokens = 0;
            this.agsdEditBox.Name = "agsdEditBox";
            this.agsdEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Accept;
            this.agsdEditBox.OriginalTextOnEnter = true;
            this.agsdEditBox.RangeMax = 0D;
            this.agsdEditBox.RangeMin = 0D;
            this.agsdEditBox.RememberCorrect = true;
            this.agsdEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Undocked;
            this.agsdEditBox.RoundingIncrement = 1E-08D;
            this.agsdEditBox.Separator = ".";
            // 
            // BracketUpGroupBox
            // 
            this.BracketUpGroupBox.Controls.Add(this.ColumnLabel);
            this.BracketUpGroupBox.Controls.Add(this.acbuIndexLabel);
            this.BracketUpGroupBox.Controls.Add(this.acbuEditBox);
            this.BracketUpGroupBox.Controls.Add(this.FilletWeldUpRadioButton);
            this.BracketUpGroupBox.Controls.Add(this.ButtWeldUpRadioButton);
            this.BracketUpGroupBox.Controls.Add(this.WeldBracketUpBeamLabel);
            this.BracketUpGroupBox.Controls.Add(this.abubEditBox);
            this.BracketUpGroupBox.Controls.Add(this.abubIndexLabel);
            resources.ApplyResources(this.BracketUpGroupBox, "BracketUpGroupBox");
            this.BracketUpGroupBox.Name = "BracketUpGroupBox";
            this.BracketUpGroupBox.TabStop = false;
            // 
            // ColumnLabel
            // 
            resources.ApplyResources(this.ColumnLabel, "ColumnLabel");
            this.ColumnLabel.Name = "ColumnLabel";
            // 
            // acbuIndexLabel
            // 
            this.acbuIndexLabel.IndexCoeff = 0.9D;
            this.acbuIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.acbuIndexLabel, "acbuIndexLabel");
            this.acbuIndexLabel.Name = "acbuIndexLabel";
            // 
            // acbuEditBox
            // 
            this.acbuEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.acbuEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.acbuEditBox.Complex = false;
            this.acbuEditBox.ComplexSeparator = ",";
            this.acbuEditBox.ComplexSpaceSeparator = false;
            this.acbuEditBox.ComplexUnitOnEnd = false;
            this.acbuEditBox.CorrectValue = "";
            this.acbuEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.nxNumeric;
            this.acbuEditBox.Epsilon = 0.0D;
            this.acbuEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.acbuEditBox, "acbuEditBox");
            this.acbuEditBox.MaxTokens = 0;
            this.acbuEditBox.MinTokens = 0;
            this.acbuEditBox.Name = "acbuEditBox";
            this.acbuEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Accept;
            this.acbuEditBox.OriginalTextOnEnter = true;
            this.acbuEditBox.RangeMax = 0D;
            this.acbuEditBox.RangeMin = 0D;
            this.acbuEditBox.RememberCorrect = true;
            this.acbuEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Undocked;
            this.acbuEditBox.RoundingIncrement = 1E-08D;
            this.acbuEditBox.Separator = ".";
            // 
            // FilletWeldUpRadioButton
            // 
            resources.ApplyResources(this.FilletWeldUpRadioButton, "FilletWeldUpRadioButton");
            this.FilletWeldUpRadioButton.Name = "FilletWeldUpRadioButton";
            this.FilletWeldUpRadioButton.TabStop = true;
            this.FilletWeldUpRadioButton.UseVisualStyleBackColor = true;
            this.FilletWeldUpRadioButton.CheckedChanged += new System.EventHandler(this.FilletWeldUpRadioButton_CheckedChanged);
            // 
            // ButtWeldUpRadioButton
            // 
            resources.ApplyResources(this.ButtWeldUpRadioButton, "ButtWeldUpRadioButton");
            this.ButtWeldUpRadioButton.Name = "ButtWeldUpRadioButton";
            this.ButtWeldUpRadioButton.TabStop = true;
            this.ButtWeldUpRadioButton.UseVisualStyleBackColor = true;
            this.ButtWeldUpRadioButton.CheckedChanged += new System.EventHandler(this.ButtWeldUpRadioButton_CheckedChanged);
            // 
            // WeldBracketUpBeamLabel
            // 
            resources.ApplyResources(this.WeldBracketUpBeamLabel, "WeldBracketUpBeamLabel");
            this.WeldBracketUpBeamLabel.Name = "WeldBracketUpBeamLabel";
            // 
            // abubEditBox
            // 
            this.abubEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.abubEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.abubEditBox.Complex = false;
            this.abubEditBox.ComplexSeparator = ",";
            this.abubEditBox.ComplexSpaceSeparator = false;
            this.abubEditBox.ComplexUnitOnEnd = false;
            this.abubEditBox.CorrectValue = "";
            this.abubEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.nxNumeric;
            this.abubEditBox.Epsilon = 0.0D;
            this.abubEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.abubEditBox, "abubEditBox");
            this.abubEditBox.MaxTokens = 0;
            this.abubEditBox.MinTokens = 0;
            this.abubEditBox.Name = "abubEditBox";
            this.abubEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Accept;
            this.abubEditBox.OriginalTextOnEnter = true;
            this.abubEditBox.RangeMax = 0D;
            this.abubEditBox.RangeMin = 0D;
            this.abubEditBox.RememberCorrect = true;
            this.abubEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Undocked;
            this.abubEditBox.RoundingIncrement = 1E-08D;
            this.abubEditBox.Separator = ".";
            // 
            // abubIndexLabel
            // 
            this.abubIndexLabel.IndexCoeff = 0.9D;
            this.abubIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.abubIndexLabel, "abubIndexLabel");
            this.abubIndexLabel.Name = "abubIndexLabel";
            // 
            // BracketDownGroupBox
            // 
            this.BracketDownGroupBox.Controls.Add(this.label1);
            this.BracketDownGroupBox.Controls.Add(this.acblIndexLabel);
            this.BracketDownGroupBox.Controls.Add(this.acblEditBox);
            this.BracketDownGroupBox.Controls.Add(this.FilletWeldDownRadioButton);
            this.BracketDownGroupBox.Controls.Add(this.ButtWeldDownRadioButton);
            this.BracketDownGroupBox.Controls.Add(this.WeldBracketDownBeamLabel);
            this.BracketDownGroupBox.Controls.Add(this.ablbEditBox);
            this.BracketDownGroupBox.Controls.Add(this.ablbIndexLabel);
            resources.ApplyResources(this.BracketDownGroupBox, "BracketDownGroupBox");
            this.BracketDownGroupBox.Name = "BracketDownGroupBox";
            this.BracketDownGroupBox.TabStop = false;
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // acblIndexLabel
            // 
            this.acblIndexLabel.IndexCoeff = 0.9D;
            this.acblIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.acblIndexLabel, "acblIndexLabel");
            this.acblIndexLabel.Name = "acblIndexLabel";
            // 
            // acblEditBox
            // 
            this.acblEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.acblEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.acblEditBox.Complex = false;
            this.acblEditBox.ComplexSeparator = ",";
            this.acblEditBox.ComplexSpaceSeparator = false;
            this.acblEditBox.ComplexUnitOnEnd = false;
            this.acblEditBox.CorrectValue = "";
            this.acblEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.nxNumeric;
            this.acblEditBox.Epsilon = 0.0D;
            this.acblEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.acblEditBox, "acblEditBox");
            this.acblEditBox.MaxTokens = 0;
            this.acblEditBox.MinTokens = 0;
            this.acblEditBox.Name = "acblEditBox";
            this.acblEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Accept;
            this.acblEditBox.OriginalTextOnEnter = true;
            this.acblEditBox.RangeMax = 0D;
            this.acblEditBox.RangeMin = 0D;
            this.acblEditBox.RememberCorrect = true;
            this.acblEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Undocked;
            this.acblEditBox.RoundingIncrement = 1E-08D;
            this.acblEditBox.Separator = ".";
            // 
            // FilletWeldDownRadioButton
            // 
            resources.ApplyResources(this.FilletWeldDownRadioButton, "FilletWeldDownRadioButton");
            this.FilletWeldDownRadioButton.Name = "FilletWeldDownRadioButton";
            this.FilletWeldDownRadioButton.TabStop = true;
            this.FilletWeldDownRadioButton.UseVisualStyleBackColor = true;
            this.FilletWeldDownRadioButton.CheckedChanged += new System.EventHandler(this.FilletWeldDownRadioButton_CheckedChanged);
            // 
            // ButtWeldDownRadioButton
            // 
            resources.ApplyResources(this.ButtWeldDownRadioButton, "ButtWeldDownRadioButton");
            this.ButtWeldDownRadioButton.Name = "ButtWeldDownRadioButton";
            this.ButtWeldDownRadioButton.TabStop = true;
            this.ButtWeldDownRadioButton.UseVisualStyleBackColor = true;
            this.ButtWeldDownRadioButton.CheckedChanged += new System.EventHandler(this.ButtWeldDownRadioButton_CheckedChanged);
            // 
            // WeldBracketDownBeamLabel
            // 
            resources.ApplyResources(this.WeldBracketDownBeamLabel, "WeldBracketDownBeamLabel");
            this.WeldBracketDownBeamLabel.Name = "WeldBracketDownBeamLabel";
            // 
            // ablbEditBox
            // 
            this.ablbEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.ablbEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.ablbEditBox.Complex = false;
            this.ablbEditBox.ComplexSeparator = ",";
            this.ablbEditBox.ComplexSpaceSeparator = false;
            this.ablbEditBox.ComplexUnitOnEnd = false;
            this.ablbEditBox.CorrectValue = "";
            this.ablbEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.nxNumeric;
            this.ablbEditBox.Epsilon = 0.0D;
            this.ablbEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.ablbEditBox, "ablbEditBox");
            this.ablbEditBox.MaxTokens = 0;
            this.ablbEditBox.MinTokens = 0;
            this.ablbEditBox.Name = "ablbEditBox";
            this.ablbEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Accept;
            this.ablbEditBox.OriginalTextOnEnter = true;
            this.ablbEditBox.RangeMax = 0D;
            this.ablbEditBox.RangeMin = 0D;
            this.ablbEditBox.RememberCorrect = true;
            this.ablbEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Undocked;
            this.ablbEditBox.RoundingIncrement = 1E-08D;
            this.ablbEditBox.Separator = ".";
            // 
            // ablbIndexLabel
            // 
            this.ablbIndexLabel.IndexCoeff = 0.9D;
            this.ablbIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.ablbIndexLabel, "ablbIndexLabel");
            this.ablbIndexLabel.Name = "ablbIndexLabel";
            // 
            // UsrCtrlSeatsBracketsWelds
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.BracketDownGroupBox);
            this.Controls.Add(this.BracketUpGroupBox);
            this.Controls.Add(this.SeatDownGroupBox);
            this.Controls.Add(this.SeatUpGroupBox);
            this.Name = "UsrCtrlSeatsBracketsWelds";
            this.VisibleChanged += new System.EventHandler(this.UsrCtrlSeatsBracketsWelds_VisibleChanged);
            this.SeatUpGroupBox.ResumeLayout(false);
            this.SeatUpGroupBox.PerformLayout();
            this.SeatDownGroupBox.ResumeLayout(false);
            this.SeatDownGroupBox.PerformLayout();
            this.BracketUpGroupBox.ResumeLayout(false);
            this.BracketUpGroupBox.PerformLayout();
            this.BracketDownGroupBox.ResumeLayout(false);
            this.BracketDownGroupBox.PerformLayout();
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Disposes the designer component container when one exists and disposing is true, then
        /// lets the base class release the child controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion Component Designer generated code

    }
}
