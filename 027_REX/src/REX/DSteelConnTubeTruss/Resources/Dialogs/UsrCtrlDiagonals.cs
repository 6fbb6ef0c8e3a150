/*
 * Hosts the editors for a truss joint's two diagonal bars and draws a layered preview picture of
 * the joint. The constructor binds two UsrCtrlDiagonalBar children to diagonal objects in the
 * extension's shared Data and hands each one a callback, so an edit in either bar redraws the
 * picture. JointType enables or disables the two group boxes and sets their captions. SetDialog,
 * SetDiagonalsParams, SetData and SetGaps forward work to both bars. SetProperPicture builds the
 * preview by drawing resource bitmaps on top of one another, chosen by chord profile, joint type,
 * bar shapes and bracket flags.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using REX.Common;
using REX.Common.Robot.Components;
using Autodesk.REX.Controls;
using RobotOM;
using SteelConnExtension;

namespace REX.DSteelConnTubeTruss.Resources.Dialogs
{
    public class UsrCtrlDiagonals : REXExtensionControl
    {


        //----------------------------------------------------------
        //              Variables
        //----------------------------------------------------------

        #region Variables

        private const int RoundShapeType = 36;
        /// <summary>
        /// Second shapeType value that SetProperPicture treats as round, next to RoundShapeType; a
        /// section matching either value selects the "ProfO" bitmaps, and any other value selects
        /// the "ProfR" ones.
        /// </summary>
        private const int RoundShapeTypeAlt = 93;

        /// <summary>
        /// Shared extension data, fetched once in the constructor; SetProperPicture reads the post,
        /// diagonal sections, bracket flags and global joint type from it on every redraw.
        /// </summary>
        private Data Data;
        private REXDFM dfm;
        /// <summary>
        /// Joint type cached by this control, set from Data.global in the constructor and replaced
        /// by the JointType setter; SetDialog and SetProperPicture read Data.global.tubeType
        /// directly, so they follow the shared data rather than this field.
        /// </summary>
        private Data.TubeType tubeType;
        /// <summary>
        /// Chord profile used to pick the base picture; it keeps the enum's default value until
        /// ChordType is assigned.
        /// </summary>
        private Data.ChordProfType chordType;
        /// <summary>
        /// True only while SetDialog is pushing values into the bars, so
        /// UsrCtrlDiagonals_VisibleChanged skips redrawing during that time.
        /// </summary>
        private bool flag;

        #endregion

        //----------------------------------------------------------
        //              Constructor and destructor
        //----------------------------------------------------------

        #region Constructor and destructor
        public UsrCtrlDiagonals(REXExtension Ext) : base(Ext)
        {
            // Ext must be a TubeTrussExtension; any other REXExtension makes this cast throw
            // InvalidCastException.
            Data = ((TubeTrussExtension)Ext).GetTubeData();
            dfm = ((TubeTrussExtension)Ext).DFM;
            // The joint type is read before the children exist because it decides which left
            // diagonal object the left bar is bound to below.
            tubeType = Data.global.tubeType;
            // Must run before the Initialize calls, because the two bar controls are created
            // inside InitializeComponent.
            InitializeComponent();
            // For an X joint the left bar edits the lower diagonal (diagLeftLower); for every
            // other joint type it edits diagLeft, which matches the left-diagonal selection in
            // SetDialog and SetProperPicture.
            if (tubeType == Data.TubeType.tube_X)
            {
                // SetParamsDiagLeft is passed as the change callback, so edits in this bar trigger
                // SetProperPicture.
                LeftUsrCtrlDiagonalBar.Initialize(1, Ext, Data.diagLeftLower, SetParamsDiagLeft);
            }
            else
            {
                LeftUsrCtrlDiagonalBar.Initialize(1, Ext, Data.diagLeft, SetParamsDiagLeft);
            }
            // The right bar is bound to diagRight for every joint type, with SetParamsDiagRight as
            // its change callback.
            RightUsrCtrlDiagonalBar.Initialize(2, Ext, Data.diagRight, SetParamsDiagRight);
        }

        //----------------------------------------------------------------------
        protected override void Dispose(bool disposing)
        {
            // Designer components are released only on an explicit Dispose (disposing true), and
            // base.Dispose runs afterwards in either case.
            if (disposing && (components != null))
                components.Dispose();
            base.Dispose(disposing);
        }
        #endregion

        //----------------------------------------------------------
        //                  Designer's stuff
        //----------------------------------------------------------

        #region Designer's stuff
        void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(UsrCtrlDiagonals));
            this.pictureBox = new Autodesk.REX.Controls.REXPictureBox();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.MaterialLabel = new System.Windows.Forms.Label();
            this.HeightLabel = new System.Windows.Forms.Label();
            this.WidthFlangeLabel = new System.Windows.Forms.Label();
            this.ThickFlangeLabel = new System.Windows.Forms.Label();
            this.ThickWebLabel = new System.Windows.Forms.Label();
            this.RadiusLabel = new System.Windows.Forms.Label();
            this.SpacingLabel = new System.Windows.Forms.Label();
            this.CutLabel = new System.Windows.Forms.Label();
            this.LeftDiagGroupBox = new System.Windows.Forms.GroupBox();
            this.LeftUsrCtrlDiagonalBar = new REX.DSteelConnTubeTruss.Resources.Dialogs.UsrCtrlDiagonalBar();
            this.RightDiagGroupBox = new System.Windows.Forms.GroupBox();
            this.RightUsrCtrlDiagonalBar = new REX.DSteelConnTubeTruss.Resources.Dialogs.UsrCtrlDiagonalBar();
            this.AngleLabel = new System.Windows.Forms.Label();
            this.LengthLabel = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
            this.LeftDiagGroupBox.SuspendLayout();
            this.RightDiagGroupBox.SuspendLayout();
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
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // MaterialLabel
            // 
            resources.ApplyResources(this.MaterialLabel, "MaterialLabel");
            this.MaterialLabel.Name = "MaterialLabel";
            // 
            // HeightLabel
            // 
            resources.ApplyResources(this.HeightLabel, "HeightLabel");
            this.HeightLabel.Name = "HeightLabel";
            // 
            // WidthFlangeLabel
            // 
            resources.ApplyResources(this.WidthFlangeLabel, "WidthFlangeLabel");
            this.WidthFlangeLabel.Name = "WidthFlangeLabel";
            // 
            // ThickFlangeLabel
            // 
            resources.ApplyResources(this.ThickFlangeLabel, "ThickFlangeLabel");
            this.ThickFlangeLabel.Name = "ThickFlangeLabel";
            // 
            // ThickWebLabel
            // 
            resources.ApplyResources(this.ThickWebLabel, "ThickWebLabel");
            this.ThickWebLabel.Name = "ThickWebLabel";
            // 
            // RadiusLabel
            // 
            resources.ApplyResources(this.RadiusLabel, "RadiusLabel");
            this.RadiusLabel.Name = "RadiusLabel";
            // 
            // SpacingLabel
            // 
            resources.ApplyResources(this.SpacingLabel, "SpacingLabel");
            this.SpacingLabel.Name = "SpacingLabel";
            // 
            // CutLabel
            // 
            resources.ApplyResources(this.CutLabel, "CutLabel");
            this.CutLabel.Name = "CutLabel";
            // 
            // LeftDiagGroupBox
            // 
            this.LeftDiagGroupBox.Controls.Add(this.LeftUsrCtrlDiagonalBar);
            resources.ApplyResources(this.LeftDiagGroupBox, "LeftDiagGroupBox");
            this.LeftDiagGroupBox.Name = "LeftDiagGroupBox";
            this.LeftDiagGroupBox.TabStop = false;
            // 
            // LeftUsrCtrlDiagonalBar
            // 
            this.LeftUsrCtrlDiagonalBar.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.LeftUsrCtrlDiagonalBar, "LeftUsrCtrlDiagonalBar");
            this.LeftUsrCtrlDiagonalBar.Name = "LeftUsrCtrlDiagonalBar";
            this.LeftUsrCtrlDiagonalBar.ThisExtension = null;
            // 
            // RightDiagGroupBox
            // 
            this.RightDiagGroupBox.Controls.Add(this.RightUsrCtrlDiagonalBar);
            resources.ApplyResources(this.RightDiagGroupBox, "RightDiagGroupBox");
            this.RightDiagGroupBox.Name = "RightDiagGroupBox";
            this.RightDiagGroupBox.TabStop = false;
            // 
            // RightUsrCtrlDiagonalBar
            // 
            this.RightUsrCtrlDiagonalBar.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.RightUsrCtrlDiagonalBar, "RightUsrCtrlDiagonalBar");
            this.RightUsrCtrlDiagonalBar.Name = "RightUsrCtrlDiagonalBar";
            this.RightUsrCtrlDiagonalBar.ThisExtension = null;
            // 
            // AngleLabel
            // 
            resources.ApplyResources(this.AngleLabel, "AngleLabel");
            this.AngleLabel.Name = "AngleLabel";
            // 
            // LengthLabel
            // 
            resources.ApplyResources(this.LengthLabel, "LengthLabel");
            this.LengthLabel.Name = "LengthLabel";
            // 
            // UsrCtrlDiagonals
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.LengthLabel);
            this.Controls.Add(this.AngleLabel);
            this.Controls.Add(this.RightDiagGroupBox);
            this.Controls.Add(this.LeftDiagGroupBox);
            this.Controls.Add(this.CutLabel);
            this.Controls.Add(this.SpacingLabel);
            this.Controls.Add(this.RadiusLabel);
            this.Controls.Add(this.ThickWebLabel);
            this.Controls.Add(this.ThickFlangeLabel);
            this.Controls.Add(this.WidthFlangeLabel);
            this.Controls.Add(this.HeightLabel);
            this.Controls.Add(this.MaterialLabel);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.pictureBox);
            this.Name = "UsrCtrlDiagonals";
            this.VisibleChanged += new System.EventHandler(UsrCtrlDiagonals_VisibleChanged);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
            this.LeftDiagGroupBox.ResumeLayout(false);
            this.RightDiagGroupBox.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        //----------------------------------------------------------
        //                      Public API
        //----------------------------------------------------------

        #region Public API
        public Data.TubeType JointType
        {
            // Returns the cached value only; it does not re-read Data.global.tubeType.
            get { return tubeType; }
            // Besides storing the type, the setter enables or disables each side and relabels the
            // group boxes; it does not redraw the picture.
            set
            {
                // Both sides start enabled, so a type that neither switch names keeps the right
                // side enabled.
                bool enableLeftGB = true;
                bool enabledRightGB = true;
                tubeType = value;
                // The left side is enabled only for K, KT and X joints; N, Y, T and any other
                // value disable it.
                switch (tubeType)
                {
                    case Data.TubeType.tube_K:
                    case Data.TubeType.tube_KT:
                    case Data.TubeType.tube_X:
                        enableLeftGB = true;
                        break;
                    default:
                        enableLeftGB = false;
                        break;
                }

                // The right side is disabled only for T. For example, tube_N leaves the left side
                // disabled and the right side enabled, and tube_T disables both sides.
                switch (tubeType)
                {
                    case Data.TubeType.tube_N:
                    case Data.TubeType.tube_K:
                    case Data.TubeType.tube_KT:
                    case Data.TubeType.tube_Y:
                    case Data.TubeType.tube_X:
                        enabledRightGB = true;
                        break;
                    case Data.TubeType.tube_T:
                        enabledRightGB = false;
                        break;
                }

                // The group box and the bar inside it are each switched, because the bar exposes
                // its own SetEnabled in addition to the box's Enabled property.
                LeftDiagGroupBox.Enabled = enableLeftGB;
                LeftUsrCtrlDiagonalBar.SetEnabled(enableLeftGB);
                RightDiagGroupBox.Enabled = enabledRightGB;
                RightUsrCtrlDiagonalBar.SetEnabled(enabledRightGB);


                // group box captions: lower/upper diagonal for X, left/right diagonal otherwise
                if (tubeType == Data.TubeType.tube_X)
                {
                    this.LeftDiagGroupBox.Text = Resources.Strings.Texts.GetRobotDiagonalLower();
                    this.RightDiagGroupBox.Text = Resources.Strings.Texts.GetRobotDiagonalUpper();
                }
                else
                {
                    this.LeftDiagGroupBox.Text = Resources.Strings.Texts.GetRobotDiagonalLeft();
                    this.RightDiagGroupBox.Text = Resources.Strings.Texts.GetRobotDiagonalRight();
                }

            }
        }
        //-----------------------------------------------------
        public Data.ChordProfType ChordType
        {
            // Returns the value last assigned, or the enum default if ChordType was never set.
            get { return chordType; }
            set
            {
                // The setter only stores the value; callers must call SetProperPicture afterwards
                // to see the new chord image.
                if (chordType != value)
                {
                    chordType = value;
                }
            }
        }

        //-----------------------------------------------------
        public void SetLayout()
        {
            // Layout is delegated entirely to the two bar controls.
            LeftUsrCtrlDiagonalBar.SetLayout();
            RightUsrCtrlDiagonalBar.SetLayout();
        }

        /// <summary>
        /// Loads joint information and profiles into both bars; the left bar gets diagLeftLower for
        /// an X joint in Data.global and diagLeft otherwise, and the right bar always gets
        /// diagRight.
        /// </summary>
        public void SetDialog(RJointConnectionInfo jointInfo,
                                RJointProfile diagLeftLower,
                                RJointProfile diagLeft,
                                RJointProfile diagRight)
        {
            // Raised before the bars are filled so visibility changes caused by filling them do
            // not trigger a redraw from half-loaded values.
            flag = true;
            if (Data.global.tubeType == Data.TubeType.tube_X)
            {
                LeftUsrCtrlDiagonalBar.SetDialog(jointInfo, diagLeftLower);
            }
            else
            {
                LeftUsrCtrlDiagonalBar.SetDialog(jointInfo, diagLeft);
            }
            RightUsrCtrlDiagonalBar.SetDialog(jointInfo, diagRight);

            // Cleared only after both bars return normally; if either child SetDialog throws, flag
            // stays true and later visibility changes no longer redraw.
            flag = false;
        }
        //--------------------------------------------------------

        /// <summary>
        /// Sets data in diag usr ctrl stuff
        /// </summary>
        public void SetDiagonalsParams(Data.DiagonalParams diagLeft, 
                                        Data.DiagonalParams diagRight, 
                                        RJointProfile diagProfLeft, 
                                        RJointProfile diagProfRight)
        {

            // Joint info is fetched again from the robot connector for each bar. Unlike SetDialog,
            // there is no X-joint switch here, so the caller decides which left parameters and
            // profile to pass.
            LeftUsrCtrlDiagonalBar.SetDiagonalParams(diagLeft, 
                                                        ((TubeTrussExtension)ThisExtension).GetRobotConnector().GetJointInfo(), 
                                                        diagProfLeft);
            RightUsrCtrlDiagonalBar.SetDiagonalParams(diagRight, 
                                                        ((TubeTrussExtension)ThisExtension).GetRobotConnector().GetJointInfo(), 
                                                        diagProfRight);
        }

        //------------------------------------------------------------
        /// <summary>
        /// Updates diag left and right data 
        /// based on fields entered by a user
        /// </summary>
        public void SetData()
        {
            // Copies the values typed into each bar back into that bar's bound data, left bar
            // first.
            LeftUsrCtrlDiagonalBar.SetData();
            RightUsrCtrlDiagonalBar.SetData();
        }

        //------------------------------------------------------------
        /// <summary>
        /// Shows / hide info control section in bars. related to empty diag left
        /// </summary>
        public void ShowInfoControlSection(bool isDiagLeft, bool isDiagRight)
        {
            // Each bar gets its own flag, so one side's info section can be shown while the other
            // is hidden.
            LeftUsrCtrlDiagonalBar.ShowInfoControlSection(isDiagLeft);
            RightUsrCtrlDiagonalBar.ShowInfoControlSection(isDiagRight);
        }

        //------------------------------------------------------------
        /// <summary>
        /// Executes when diag left params changed. Updates PictureBox
        /// </summary>
        public void SetParamsDiagLeft()
        {
            // Any left-bar change redraws the whole composite picture, not just the left diagonal
            // layer.
            SetProperPicture();
        }

        //------------------------------------------------------------
        /// <summary>
        /// Executed when diag right params changed. Updates PictureBox
        /// </summary>
        public void SetParamsDiagRight()
        {
            // Same full redraw as SetParamsDiagLeft; the two callbacks are kept separate so each
            // bar has its own delegate.
            SetProperPicture();
        }

        //------------------------------------------------------------
        /// <summary>
        /// Updates Picture based on type of joint and bracket existence
        /// </summary>
        public void SetProperPicture()
        {
            // Builds the preview from separate layers: chord base, brackets, chord axis, post,
            // left and right diagonals with their axes, then dimension and angle marks. Each layer
            // is drawn at the origin over the previous ones. Member layers left null are skipped.
            Image post = null;

            Image chordProf = null;
            Image diagLeftPic = null;
            Image diagRightPic = null;

            // The base image depends on chord profile O, R or I, with a separate X-joint variant
            // of each; any other chordType leaves chordProf null.
            switch (chordType)
            {
                case Data.ChordProfType.chord_Prof_O:
                    if (Data.global.tubeType == Data.TubeType.tube_X)
                    {
                        chordProf = Properties.Resources.DiagonalTypeXChordProfOBitmap();
                    }
                    else
                    {
                        chordProf = Properties.Resources.DiagonalChordProfOBitmap();
                    }
                    break;
                case Data.ChordProfType.chord_Prof_R:
                    if (Data.global.tubeType == Data.TubeType.tube_X)
                    {
                        chordProf = Properties.Resources.DiagonalTypeXChordProfRBitmap();
                    }
                    else
                    {
                        chordProf = Properties.Resources.DiagonalChordProfRBitmap();
                    }
                    break;
                case Data.ChordProfType.chord_Prof_I:
                    if (Data.global.tubeType == Data.TubeType.tube_X)
                    {
                        chordProf = Properties.Resources.DiagonalTypeXChordProfIBitmap();
                    }
                    else
                    {
                        chordProf = Properties.Resources.DiagonalChordProfIBitmap();
                    }
                    break;
            }
            if (Data != null)
            {
                // A fresh bitmap the size of the picture box is created on every call, and the
                // result replaces the previous image at the end.
                Bitmap result = new Bitmap(pictureBox.Width, pictureBox.Height);
                Graphics graph = Graphics.FromImage(result);
                // Round detection compares the section's shapeType with the two constants; the
                // post is tested even for joint types whose switch case below does not draw a
                // post.
                bool isPostRound = Data.post.section.shapeType == RoundShapeType
                    || Data.post.section.shapeType == RoundShapeTypeAlt;
                bool isLeftRound = false;
                // The left diagonal shape comes from diagLeftLower for X joints and from diagLeft
                // otherwise, matching the object bound to the left bar.
                if (Data.global.tubeType == Data.TubeType.tube_X)
                {
                    isLeftRound = Data.diagLeftLower.bar.section.shapeType == RoundShapeType
                    || Data.diagLeftLower.bar.section.shapeType == RoundShapeTypeAlt;
                }
                else
                {
                    isLeftRound = Data.diagLeft.bar.section.shapeType == RoundShapeType
                    || Data.diagLeft.bar.section.shapeType == RoundShapeTypeAlt;
                }
                bool isRightRound = Data.diagRight.bar.section.shapeType == RoundShapeType
                    || Data.diagRight.bar.section.shapeType == RoundShapeTypeAlt;

                // Chooses member layers per joint type, using the "Move" variant whenever a
                // horizontal bracket exists. For example, a K joint with a round left section, a
                // non-round right section and bracketH present gets DiagLeftProfOMove and
                // DiagRightProfRMove, and no post.
                switch (Data.global.tubeType)
                {
                    case Data.TubeType.tube_K:
                        if (isLeftRound)
                        {
                            if (Data.brackets.bracketH.exist)

                                diagLeftPic = Properties.Resources.DiagonalDiagLeftProfOMoveBitmap();
                            else
                                diagLeftPic = Properties.Resources.DiagonalDiagLeftProfOBitmap();
                        }
                        else
                        {
                            if (Data.brackets.bracketH.exist)

                                diagLeftPic = Properties.Resources.DiagonalDiagLeftProfRMoveBitmap();
                            else
                                diagLeftPic = Properties.Resources.DiagonalDiagLeftProfRBitmap();
                        }
                        if (isRightRound)
                        {
                            if (Data.brackets.bracketH.exist)

                                diagRightPic = Properties.Resources.DiagonalDiagRightProfOMoveBitmap();
                            else
                                diagRightPic = Properties.Resources.DiagonalDiagRightProfOBitmap();
                        }
                        else
                        {
                            if (Data.brackets.bracketH.exist)

                                diagRightPic = Properties.Resources.DiagonalDiagRightProfRMoveBitmap();
                            else
                                diagRightPic = Properties.Resources.DiagonalDiagRightProfRBitmap();
                        }
                        break;
                    // KT draws all three members: post, left diagonal and right diagonal.
                    case Data.TubeType.tube_KT:

                        if (isPostRound)
                        {
                            if (Data.brackets.bracketH.exist)

                                post = Properties.Resources.DiagonalPostProfOMoveBitmap();
                            else
                                post = Properties.Resources.DiagonalPostProfOBitmap();
                        }
                        else
                        {
                            if (Data.brackets.bracketH.exist)

                                post = Properties.Resources.DiagonalPostProfRMoveBitmap();
                            else
                                post = Properties.Resources.DiagonalPostProfRBitmap();
                        }
                        if (isLeftRound)
                        {
                            if (Data.brackets.bracketH.exist)

                                diagLeftPic = Properties.Resources.DiagonalDiagLeftProfOMoveBitmap();
                            else
                                diagLeftPic = Properties.Resources.DiagonalDiagLeftProfOBitmap();
                        }
                        else
                        {
                            if (Data.brackets.bracketH.exist)

                                diagLeftPic = Properties.Resources.DiagonalDiagLeftProfRMoveBitmap();
                            else
                                diagLeftPic = Properties.Resources.DiagonalDiagLeftProfRBitmap();
                        }
                        if (isRightRound)
                        {
                            if (Data.brackets.bracketH.exist)

                                diagRightPic = Properties.Resources.DiagonalDiagRightProfOMoveBitmap();
                            else
                                diagRightPic = Properties.Resources.DiagonalDiagRightProfOBitmap();
                        }
                        else
                        {
                            if (Data.brackets.bracketH.exist)

                                diagRightPic = Properties.Resources.DiagonalDiagRightProfRMoveBitmap();
                            else
                                diagRightPic = Properties.Resources.DiagonalDiagRightProfRBitmap();
                        }
                        break;
                    // N draws the post and the right diagonal only; diagLeftPic stays null, so no
                    // left layer or left axis is drawn.
                    case Data.TubeType.tube_N:

                        if (isPostRound)
                        {
                            if (Data.brackets.bracketH.exist)

                                post = Properties.Resources.DiagonalPostProfOMoveBitmap();
                            else
                                post = Properties.Resources.DiagonalPostProfOBitmap();
                        }
                        else
                        {
                            if (Data.brackets.bracketH.exist)

                                post = Properties.Resources.DiagonalPostProfRMoveBitmap();
                            else
                                post = Properties.Resources.DiagonalPostProfRBitmap();
                        }
                        if (isRightRound)
                        {
                            if (Data.brackets.bracketH.exist)

                                diagRightPic = Properties.Resources.DiagonalDiagRightProfOMoveBitmap();
                            else
                                diagRightPic = Properties.Resources.DiagonalDiagRightProfOBitmap();
                        }
                        else
                        {
                            if (Data.brackets.bracketH.exist)

                                diagRightPic = Properties.Resources.DiagonalDiagRightProfRMoveBitmap();
                            else
                                diagRightPic = Properties.Resources.DiagonalDiagRightProfRBitmap();
                        }

                        break;
                    // X uses the lower-left and upper-right bitmaps instead of the plain left and
                    // right ones.
                    case Data.TubeType.tube_X:
                        if (isLeftRound)
                        {
                            if (Data.brackets.bracketH.exist)

                                diagLeftPic = Properties.Resources.DiagonalDiagLeftLowerProfOMoveBitmap();
                            else
                                diagLeftPic = Properties.Resources.DiagonalDiagLeftLowerProfOBitmap();
                        }
                        else
                        {
                            if (Data.brackets.bracketH.exist)

                                diagLeftPic = Properties.Resources.DiagonalDiagLeftLowerProfRMoveBitmap();
                            else
                                diagLeftPic = Properties.Resources.DiagonalDiagLeftLowerProfRBitmap();
                        }
                        if (isRightRound)
                        {
                            if (Data.brackets.bracketH.exist)

                                diagRightPic = Properties.Resources.DiagonalDiagRightUpperProfOMoveBitmap();
                            else
                                diagRightPic = Properties.Resources.DiagonalDiagRightUpperProfOBitmap();
                        }
                        else
                        {
                            if (Data.brackets.bracketH.exist)

                                diagRightPic = Properties.Resources.DiagonalDiagRightUpperProfRMoveBitmap();
                            else
                                diagRightPic = Properties.Resources.DiagonalDiagRightUpperProfRBitmap();
                        }
                        break;
                    // Y draws only the right diagonal.
                    case Data.TubeType.tube_Y:
                        if (isRightRound)
                        {
                            if (Data.brackets.bracketH.exist)

                                diagRightPic = Properties.Resources.DiagonalDiagRightProfOMoveBitmap();
                            else
                                diagRightPic = Properties.Resources.DiagonalDiagRightProfOBitmap();
                        }
                        else
                        {
                            if (Data.brackets.bracketH.exist)

                                diagRightPic = Properties.Resources.DiagonalDiagRightProfRMoveBitmap();
                            else
                                diagRightPic = Properties.Resources.DiagonalDiagRightProfRBitmap();
                        }
                        break;
                    // T draws only the post.
                    case Data.TubeType.tube_T:
                        if (isPostRound)
                        {
                            if (Data.brackets.bracketH.exist)

                                post = Properties.Resources.DiagonalPostProfOMoveBitmap();
                            else
                                post = Properties.Resources.DiagonalPostProfOBitmap();
                        }
                        else
                        {
                            if (Data.brackets.bracketH.exist)

                                post = Properties.Resources.DiagonalPostProfRBitmap();
                            else
                                post = Properties.Resources.DiagonalPostProfRBitmap();
                        }
                        break;
                }

                // The chord is drawn first so that brackets, axes and members are painted over it.
                graph.DrawImage(chordProf, 0, 0);
                // X joints get only a vertical-bracket overlay and their own chord axis; the
                // horizontal bracket is not drawn here for X.
                if (Data.global.tubeType == Data.TubeType.tube_X)
                {
                    if (Data.brackets.bracketV.exist)
                    {
                        if (chordType == Data.ChordProfType.chord_Prof_R)
                        {
                            graph.DrawImage(Properties.Resources.GeomBracketVTypeXChordProfRBitmap(), 0, 0);
                        }
                        else
                        {
                            graph.DrawImage(Properties.Resources.GeomBracketVTypeXChordProfIBitmap(), 0, 0);
                        }
                    }

                    graph.DrawImage(Properties.Resources.AxisTypeXChordBitmap(), 0, 0);
                }
                else
                {
                    // For non-X joints, the horizontal bracket is drawn before the vertical one,
                    // and both come before the chord axis.
                    if (Data.brackets.bracketH.exist)
                    {
                        if (chordType == Data.ChordProfType.chord_Prof_R)
                        {
                            graph.DrawImage(Properties.Resources.GeomBracketHChordProfRBitmap(), 0, 0);
                        }
                        else
                        {
                            graph.DrawImage(Properties.Resources.GeomBracketHChordProfIBitmap(), 0, 0);
                        }
                    }

                    if (Data.brackets.bracketV.exist)
                    {
                        if (chordType == Data.ChordProfType.chord_Prof_R)
                        {
                            graph.DrawImage(Properties.Resources.GeomBracketVChordProfRBitmap(), 0, 0);
                        }
                        else
                        {
                            graph.DrawImage(Properties.Resources.GeomBracketVChordProfIBitmap(), 0, 0);
                        }
                    }

                    graph.DrawImage(Properties.Resources.AxisChordBitmap(), 0, 0);
                }

                // The post and its axis are drawn only when the joint-type switch chose a post
                // image, which happens for KT, N and T.
                if (post != null)
                {
                    graph.DrawImage(post, 0, 0);
                    graph.DrawImage(Properties.Resources.AxisPostBitmap(), 0, 0);
                }

                if (diagLeftPic != null)
                {
                    graph.DrawImage(diagLeftPic, 0, 0);
                    // Diagonal axis lines are added for every joint type except X.
                    if (Data.global.tubeType != Data.TubeType.tube_X)
                    {
                        graph.DrawImage(Properties.Resources.AxisDiagLeftBitmap(), 0, 0);
                    }
                }

                if (diagRightPic != null)
                {
                    graph.DrawImage(diagRightPic, 0, 0);
                    if (Data.global.tubeType != Data.TubeType.tube_X)
                    {
                        graph.DrawImage(Properties.Resources.AxisDiagRightBitmap(), 0, 0);
                    }
                }

                // Dimension and angle overlays exist only for K, KT and N; X, Y and T joints show
                // none.
                switch (Data.global.tubeType)
                {
                    case Data.TubeType.tube_K:
                        graph.DrawImage(Properties.Resources.DiagonalDimensionTypeKBitmap(), 0, 0);
                        graph.DrawImage(Properties.Resources.DiagonalDiagLeftAlphaBitmap(), 0, 0);
                        graph.DrawImage(Properties.Resources.DiagonalDiagRightAlphaBitmap(), 0, 0);

                        break;
                    case Data.TubeType.tube_KT:
                        graph.DrawImage(Properties.Resources.DiagonalDimensionDiagLeftBitmap(), 0, 0);
                        graph.DrawImage(Properties.Resources.DiagonalDimensionDiagRightBitmap(), 0, 0);
                        graph.DrawImage(Properties.Resources.DiagonalDiagLeftAlphaBitmap(), 0, 0);
                        graph.DrawImage(Properties.Resources.DiagonalDiagRightAlphaBitmap(), 0, 0);
                        break;
                    case Data.TubeType.tube_N:
                        graph.DrawImage(Properties.Resources.DiagonalDimensionDiagRightBitmap(), 0, 0);
                        graph.DrawImage(Properties.Resources.DiagonalDiagRightAlphaBitmap(), 0, 0);
                        break;
                }
                // The composite replaces whatever the picture box showed before.
                pictureBox.Image = result;
            }
        }

        //------------------------------------------------------------
        /// <summary>
        /// Updates gaps on diagonals
        /// </summary>
        public void SetGaps()
        {
            // Gap recalculation is delegated to each bar, left then right.
            LeftUsrCtrlDiagonalBar.SetGap();
            RightUsrCtrlDiagonalBar.SetGap();
        }
        #endregion

        //----------------------------------------------------------
        //                  Private API
        //----------------------------------------------------------

        #region Private API

        void UsrCtrlDiagonals_VisibleChanged(object sender, EventArgs e)
        {
            // Skips the redraw while SetDialog is loading the bars.
            if (flag)
            {
                return;
            }
            // Redraws on every visibility change, whether the control is being shown or hidden.
            SetProperPicture();
        }

        #endregion

        System.ComponentModel.IContainer components;
        REXPictureBox pictureBox;
        Label label1;
        Label label2;
        Label MaterialLabel;
        Label HeightLabel;
        Label WidthFlangeLabel;
        Label ThickFlangeLabel;
        Label ThickWebLabel;
        Label RadiusLabel;
        Label SpacingLabel;
        Label CutLabel;
        GroupBox LeftDiagGroupBox;
        GroupBox RightDiagGroupBox;
        /// <summary>
        /// Public so owning code can reach the left bar directly; the constructor binds it to
        /// diagLeft or diagLeftLower depending on the joint type.
        /// </summary>
        public UsrCtrlDiagonalBar LeftUsrCtrlDiagonalBar;
        /// <summary>
        /// Public like the left bar; it is bound to diagRight for every joint type.
        /// </summary>
        public UsrCtrlDiagonalBar RightUsrCtrlDiagonalBar;
        Label AngleLabel;
        Label LengthLabel;
    }
}
