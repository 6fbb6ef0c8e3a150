/*
 * Edits one diagonal bar of a tube truss joint: its angle alpha, its gap g and its height (shown
 * as h, stored as Height). Initialize must run first, because SetLayout, SetDialog and the event
 * handlers read the extension, m_Data, m_dfm, m_Index and diagonalParams that it stores. SetDialog
 * loads alpha and h, then SetGap derives the gap from alpha and m_Data.ReferenceValue and shows
 * it. Leaving the g box runs the same relation in reverse: it solves for ReferenceValue and pushes
 * it to the geometry control. The bInCalculateGaps flag makes g_LostFocus return at once while
 * SetGap is writing the g box.
 */
#region

using System;
using REX.Common;
using REX.Common.Robot.Components;
using Autodesk.REX.Controls.Common;
using SteelConnExtension;

#endregion

namespace REX.DSteelConnTubeTruss.Resources.Dialogs
{
    using Common.Engine.Controls;

    public partial class UsrCtrlDiagonalBar : UsrCtrlBar
    {

        #region --- private members --------------------------------------------------------------------------------

        /// <summary>
        /// The object passed in stays shared: SetData and alpha_LostFocus write alpha and Height
        /// into it, and SetGap and g_LostFocus write its Gap.
        /// </summary>
        private Data.DiagonalParams diagonalParams;
        // Flag used in SetGap() to stop event loop
        private bool bInCalculateGaps;
        #endregion

        // --- constructor / destructor ------------------------------------------------------------------------
        #region constructor / destructor

        public UsrCtrlDiagonalBar()
        {
            InitializeComponent();
        }
        #endregion

        // --- public --------------------------------------------------------------
        #region --- public --------------------------------------------------------------

        // --- public --------------------------------------------------------------
        public void Initialize(short subIndex, REXExtension Ext, Data.DiagonalParams diagonal, SetDialogDelegate dlgDelegate)
        {
            // The casts assume Ext is a TubeTrussExtension; any other type throws
            // InvalidCastException.
            ThisExtension = Ext;
            m_Data = ((TubeTrussExtension)Ext).GetTubeData();
            m_dfm = (((TubeTrussExtension)ThisExtension).DFM);
            m_Index = subIndex;
            m_Bar = diagonal.bar;
            diagonalParams = diagonal;
            m_DlgDelegate = dlgDelegate;
        }

        /// <summary>
        /// Set design layout
        /// </summary>
        public override void SetLayout()
        {
            base.SetLayout();

            REXUnits.EnumUnits lenUnits = REXUnits.EnumUnits.Dimensions_ConnectionDim;
            // Alpha is registered as an angle, and g and h as connection dimensions, so
            // GetDataBase and SetDataBase convert between display and stored units.
            m_dfm.AddUnitObject(alphaEditBox, REXUnits.EnumUnits.Dimensions_Angle, 1);
            m_dfm.AddUnitObject(gEditBox, lenUnits, 1);
            m_dfm.AddUnitObject(bEditBox, lenUnits, 1);

            // Labels carry the subindex, so index 2 gives "g{2} =".
            alphaIndexLabel.Text = ("@a{" + m_Index.ToString() + "} =");
            gIndexLabel.Text = ("g{" + m_Index.ToString() + "} =");
            bIndexLabel.Text = ("h{" + m_Index.ToString() + "} =");

            // The profile button only exists outside OnlyModel products; there a new section
            // changes the diagonal depth, so gaps are recomputed.
            if (!(Autodesk.REX.Common.REXInterfaceType.OnlyModel == this.ThisExtension.ThisApplication.Context2.Product.Type))
                m_CtrlRobotElem.usrCtrlProfile.sectionButton.Click += new EventHandler(CtrlProfile_SectionButtonClick);
        }

        /// <summary>
        /// Fill all dialog window fields according to the parameters in the dialog Data.
        /// In addition, backup the original values in order to have the possibility to cancel the dialog.
        /// </summary>
        public override void SetDialog(RobotOM.RJointConnectionInfo jointInfo, RobotOM.RJointProfile profile)
        {
            base.SetDialog(jointInfo, profile);
            // The g box is not loaded here; SetGap at the end fills it.
            m_dfm.SetDataBase(alphaEditBox, diagonalParams.alpha);
            m_dfm.SetDataBase(bEditBox, diagonalParams.Height);

            if (m_Data.global.isFromStructure)
                alphaEditBox.Enabled = false;

            // In a K joint only the diagonal with index 0 edits g, which there holds the sum of
            // both gaps, so the second diagonal blanks its box.
            if (m_Data.global.tubeType == Data.TubeType.tube_K && m_Index == 1)
            {
                gIndexLabel.Enabled = false;
                gEditBox.Enabled = false;
                gEditBox.OnDisableAction = EOnDisable.Blank;
            }
            // Y and X joints have no editable gap.
            if (m_Data.global.tubeType == Data.TubeType.tube_Y
                || m_Data.global.tubeType == Data.TubeType.tube_X)
            {
                gIndexLabel.Enabled = false;
                gEditBox.Enabled = false;
                gEditBox.OnDisableAction = EOnDisable.Blank;
            }

            SetGap();
        }

        /// <summary>
        /// set the diagonal params
        /// </summary>
        /// <param name="diagonal"></param>
        /// <param name="jointInfo"></param>
        /// <param name="profile"></param>
        public void SetDiagonalParams(Data.DiagonalParams diagonal, RobotOM.RJointConnectionInfo jointInfo, RobotOM.RJointProfile profile)
        {
            // Switches the control to another diagonal and reloads every field from it.
            diagonalParams = diagonal;
            if (!(Autodesk.REX.Common.REXInterfaceType.OnlyModel == this.ThisExtension.ThisApplication.Context2.Product.Type))
                m_CtrlRobotElem.usrCtrlProfile.Section = diagonal.bar.section;
            m_Bar = diagonal.bar;
            SetDialog(jointInfo, profile);
        }

        /// <summary>
        /// Read all the parameters from dialog window and store them in the dialog Data
        /// </summary>
        public override void SetData()
        {
            // now do the bar's work
            base.SetData();

            // The gap is not read here; g_LostFocus already stored it when the box lost focus.
            diagonalParams.alpha = m_dfm.GetDataBase(alphaEditBox);
            diagonalParams.Height = m_dfm.GetDataBase(bEditBox);
        }

        /// <summary>
        /// Enable/Disable parameters in the dialog.
        /// </summary>
        public override void SetEnabled(bool Value)
        {
            base.SetEnabled(Value);

            alphaIndexLabel.Enabled = Value;
            gIndexLabel.Enabled = Value;
            bIndexLabel.Enabled = Value;

            alphaEditBox.Enabled = Value;
            gEditBox.Enabled = Value;
            bEditBox.Enabled = Value;

            // Enabled boxes show their original data if later disabled; disabled ones are blanked.
            if (Value)
            {
                alphaEditBox.OnDisableAction = EOnDisable.SetOriginalData;
                gEditBox.OnDisableAction = EOnDisable.SetOriginalData;
                bEditBox.OnDisableAction = EOnDisable.SetOriginalData;
            }
            else
            {
                alphaEditBox.OnDisableAction = EOnDisable.Blank;
                gEditBox.OnDisableAction = EOnDisable.Blank;
                bEditBox.OnDisableAction = EOnDisable.Blank;
            }

            // Applied after the general switch, so X and Y joints keep g disabled even when Value
            // is true.
            if(m_Data.global.tubeType == Data.TubeType.tube_X
                || m_Data.global.tubeType == Data.TubeType.tube_Y)
            {
                gIndexLabel.Enabled = false;
                gEditBox.Enabled = false;
                gEditBox.OnDisableAction = EOnDisable.Blank;
            }
        }

        /// <summary>
        /// Calculate the smalest gap between diagonals
        /// 
        ///  - calc. gap for 1 diagonal:      alpha (gui input), hmin (from flanges or bracket)
        ///  - calc. gap for 2 diagonals:     alphaR, hRmin, alphaL, hLmin
        ///  - connection is movable! (if it has bracket), it can tend to go to small value of alpha
        /// </summary>
        public void SetGap()
        {
            Data.TubeType tubeType = m_Data.global.tubeType;
            double alpha = diagonalParams.alpha;
            // Half the diagonal depth measured along the chord, h/(2·sin alpha); alpha is in
            // radians, and an alpha of zero makes it infinite.
            double section_radius = diagonalParams.bar.section.Dimens.h / (Math.Sin(alpha) * 2.0);
            double bracketHThick = m_Data.brackets.bracketH.exist ? m_Data.brackets.bracketH.thick : 0.0;
            // The post's half depth offsets the gap except in K joints, which have no post.
            double rr1 = tubeType == Data.TubeType.tube_K ? 0.0 : m_Data.post.section.Dimens.h / 2.0;
            // Height of the diagonal's reference point above the chord axis: half flange depth
            // plus ReferenceValue plus the horizontal bracket thickness when present.
            double hmin = m_Data.flange.section.Dimens.h / 2.0 + m_Data.ReferenceValue + bracketHThick;

            switch (tubeType)
            {
                case Data.TubeType.tube_KT:
                case Data.TubeType.tube_N:
                case Data.TubeType.tube_K:
                    // Example for an N joint: alpha = π/4, diagonal h 100, flange h 200,
                    // ReferenceValue 50, no bracket, post h 100 gives hmin 150, rr1 50, radius
                    // 70.71, Gap = 150/1 − 50 − 70.71 = 29.29.
                    diagonalParams.Gap = hmin / Math.Tan(alpha) - rr1 - section_radius;
                    ((TubeTrussExtension)ThisExtension).GetRobotConnector();
                    // Raised around the box update so g_LostFocus does not treat the programmatic
                    // change as user input.
                    bInCalculateGaps = true;
                    if (m_Data.global.tubeType == Data.TubeType.tube_K)
                    {
                        // The K box shows the sum of the left and right gaps taken from m_Data,
                        // not only this diagonal's gap.
                        m_dfm.SetDataBase(gEditBox, m_Data.diagLeft.Gap + m_Data.diagRight.Gap);
                    }
                    else
                        m_dfm.SetDataBase(gEditBox, diagonalParams.Gap);
                    bInCalculateGaps = false;
                    break;
                // Other joint types leave the gap and the g box unchanged.
                default:
                    break;
            }
        }
        #endregion

        // --- Events --------------------------------------------------------------
        #region --- Events ---

        /// <summary>
        /// alpha angle is changed
        /// </summary>
        private void alpha_LostFocus(object sender, EventArgs e)
        {
            // The new angle is stored before the diagonals control recomputes the gaps, which read
            // diagonalParams.alpha.
            diagonalParams.alpha = m_dfm.GetDataBase(alphaEditBox);
            ((TubeTrussExtension)ThisExtension).GetDiagonalsControl().SetGaps();
        }


        /// <summary>
        /// called when user clicks ellipsis button to change profile for diagonal
        /// </summary>
        private void CtrlProfile_SectionButtonClick(object sender, EventArgs e)
        {
            ((TubeTrussExtension)ThisExtension).GetDiagonalsControl().SetGaps();
        }

        /// <summary>
        /// event : g gap is changed
        /// gets the data from dialog, sets the eccentricity and shows it
        /// calculate bar end position using h and g
        /// </summary>
        private void g_LostFocus(object sender, EventArgs e)
        {
            // Ignores the change while SetGap is writing the box.
            if (bInCalculateGaps) return;

            Data.TubeType tubeType = m_Data.global.tubeType;
            double g = m_dfm.GetDataBase(gEditBox);

            // The K case solves both diagonals together from the total gap, using the angles and
            // depths held in m_Data rather than diagonalParams.
            if (tubeType == Data.TubeType.tube_K)
            {
                double g_sum = m_dfm.GetDataBase(gEditBox);
                double flangeH = m_Data.flange.section.Dimens.h;
                double diag1h = m_Data.diagLeft.bar.section.Dimens.h;
                double diag2h = m_Data.diagRight.bar.section.Dimens.h;
                double bracketH = m_Data.brackets.bracketH.exist ? m_Data.brackets.bracketH.thick : 0.0;

                double alpha1 = m_Data.diagLeft.alpha;
                double sin_A1 = Math.Sin(alpha1);
                // These variables hold the tangent, so 1.0/cot_A1 below is the cotangent.
                double cot_A1 = Math.Tan(alpha1);

                double alpha2 = m_Data.diagRight.alpha;
                double sin_A2 = Math.Sin(alpha2);
                double cot_A2 = Math.Tan(alpha2);

                // Inverts g1 + g2 = H·(cot A1 + cot A2) − h1/(2 sin A1) − h2/(2 sin A2), where H =
                // 0.5·flangeH + e0 + bracketH. Example: both alphas π/4, depths 100, flange 200,
                // no bracket, g_sum 58.58 gives (58.58 + 70.71 + 70.71)/2 − 100 = 0.
                double e0 = (g_sum + 0.5 * diag1h / sin_A1 + 0.5 * diag2h / sin_A2) / (1.0 / cot_A1 + 1.0 / cot_A2) - 0.5 * flangeH - bracketH;
                m_Data.ReferenceValue = e0;

                // Splits the total back into per-diagonal gaps; with e0 = 0 above each is 100 −
                // 70.71 = 29.29, and they add up to g_sum.
                double g1 = ((0.5 * flangeH + e0 + bracketH) / cot_A1 - 0.5 * diag1h / sin_A1);
                double g2 = ((0.5 * flangeH + e0 + bracketH) / cot_A2 - 0.5 * diag2h / sin_A2);

                m_Data.diagLeft.Gap = g1;
                m_Data.diagRight.Gap = g2;
            }
            else
            {
                // Single-diagonal inverse of SetGap's formula, run for every joint type except K.
                diagonalParams.Gap = g;
                double flangeH = m_Data.flange.section.Dimens.h;
                double diagH = diagonalParams.bar.section.Dimens.h;
                double postH = m_Data.post.section.Dimens.h;
                double alpha = diagonalParams.alpha;
                double sin = Math.Sin(alpha);
                double cot = Math.Tan(alpha);
                double bracketH = m_Data.brackets.bracketH.exist ? m_Data.brackets.bracketH.thick : 0.0;

                double gg = g;
                // Example: g 29.29, diagonal h 100, alpha π/4, post h 100, flange 200: (29.29 +
                // 70.71 + 50)·1 − 100 = 50, the ReferenceValue that produced that gap in SetGap.
                double e0 = (gg + 0.5 * diagH / sin + 0.5 * postH) * cot - 0.5 * flangeH - bracketH;
                m_Data.ReferenceValue = e0;
            }
            ((TubeTrussExtension)ThisExtension).GetGeometryControl().SetEccentrity();

            // In KT joints the new ReferenceValue also changes the other diagonals' gaps, so all
            // of them are recomputed.
            if (tubeType == Data.TubeType.tube_KT)
            {
                ((TubeTrussExtension)ThisExtension).GetDiagonalsControl().SetGaps();
            }
        }
        #endregion
    }
}
