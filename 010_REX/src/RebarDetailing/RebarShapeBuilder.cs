/*
 * Turns reinforcement descriptions (StirrupShape, RebarBar, GeometryState, PointPattern) into
 * RebarShape2 objects. Most Build methods follow one path. First, a RebarShapeCalculator built
 * from m_ShapeCode yields a shape name, a dimension pattern and a number array whose first two
 * entries later act as flip flags. Next, an Add*Dimensions helper writes attributes named A, B, C
 * and so on. Hooks, bend radius, diameter and shape code are then set. Last, a Place* helper fills
 * point group 0 with local points, sets the three axes and appends the anchor. Global coordinates
 * become local through m_Transform when the second constructor supplied one, otherwise by
 * subtracting m_Start and reordering axes. The Append and AddSegment methods then copy a
 * one-position shape into many positions.
 */
using System;
using System.Collections.Generic;
using REX.Common.Geometry;
using REX.Common.Robot.Reinforcement;
using App.Labels;
using App.Steps;
using Geometry;
using GeometryModel;
using Primitives;
using RebarBars;
using RebarGeometry;
using RebarShapeLoad;
using RebarShapeRules;
using RobotGeometry;
using Stirrups;
using VectorMath;

namespace RebarDetailing
{
    /// <summary>
    /// Creates robot rebar shapes from REX reinforcement shapes.
    /// </summary>
    internal class RebarShapeBuilder
    {
        // Section dimensions
        private double m_SectionB;
        /// <summary>
        /// Only the first constructor fills the two section sizes, scaled by UnitScale. An instance
        /// made with the transform constructor keeps both at zero.
        /// </summary>
        private double m_SectionH;

        // Global start point of the reinforcement shape
        private RobotPoint m_Start;

        // The code of the reinforcement shape standard
        private eRobotRnfShapeCode m_ShapeCode;

        // Vector utility
        private AngleMath m_AngleMath;

        /// <summary>
        /// Both helper objects are created in each constructor and shared by the geometry methods
        /// below. m_AngleMath serves Subtract, Normalize, Magnitude and CrossProduct. m_VectorOps
        /// serves GetPoint and CopyPoint on flat coordinate arrays.
        /// </summary>
        private VectorOps m_VectorOps;

        // Local coordinate transformation matrix
        private TransformDbl m_Transform;

        // Unit conversion factor
        public const double UnitScale = 1.0;

        /// <summary>
        /// Builds an instance with no transform. m_Transform stays null, so ToLocal and
        /// ToLocalPoints use their start-point remap, where local x is global z minus start z,
        /// local y is global x minus start x, and local z is global y minus start y.
        /// </summary>
        public RebarShapeBuilder(eRobotRnfShapeCode _Code, double[] _Start, double _SectionB, double _SectionH)
        {
            // With UnitScale at 1.0 the stored sizes equal the arguments; a width of 0.4 is stored
            // as 0.4.
            m_SectionB = UnitScale * _SectionB;
            m_SectionH = UnitScale * _SectionH;
            // _Start must hold at least three values. Only indices 0, 1 and 2 are read, as X, Y
            // and Z.
            m_Start = new RobotPoint(_Start[0], _Start[1], _Start[2]);
            m_ShapeCode = _Code;
            m_AngleMath = new AngleMath();
            // m_Transform is not assigned here. Methods that call TransformSinglePt2Local or
            // TransformVector2Local directly with m_Transform therefore receive null from this
            // instance.
            m_VectorOps = new VectorOps();
        }

        /// <summary>
        /// Builds an instance driven by a transform. Points and vectors are moved into the local
        /// frame with it, and its origin doubles as the start point for the remaps that still
        /// subtract m_Start.
        /// </summary>
        public RebarShapeBuilder(eRobotRnfShapeCode _Code, TransformDbl _Trans)
        {
            m_ShapeCode = _Code;
            m_AngleMath = new AngleMath();
            m_VectorOps = new VectorOps();
            m_Transform = _Trans;
            // The origin must have at least three entries. The section sizes stay zero for this
            // instance because nothing here sets them.
            m_Start = new RobotPoint(_Trans.Origin[0], _Trans.Origin[1], _Trans.Origin[2]);
        }

        #region Rebar creation methods

        /// <summary>
        /// Produces a stirrup used in beams and columns
        /// </summary>
        /// <param name="_GenRnf">The stirrup definition</param>
        /// <param name="_SectionA">The section width</param>
        /// <param name="_SectionB">The section height</param>
        /// <returns></returns>
        public RebarShape2 BuildStirrupShape(StirrupShape _GenRnf, double _SectionA, double _SectionB)
        {
            // Starts from the general conversion, so the point group, axes, hooks and the single
            // anchor come from CreateBarShape. The shape code and the A and B dimensions are then
            // overridden.
            RebarShape2 _RebarShape = CreateBarShape(_GenRnf);
            _RebarShape.SetShapeCode("RoundStirrup");
            // A becomes the section width less OriginX, the value CreateBarShape passed to
            // SetDiameter. For example, 0.40 minus 0.012 gives 0.388. The unnamed attributes
            // CreateBarShape already added were read before this override and keep the earlier
            // dimension values.
            _RebarShape.Dimensions.A = _SectionA - _GenRnf.GetGeometryState().OriginX;
            _RebarShape.Dimensions.B = _SectionB;
            //the point of origin of the stirrup
            RobotPoint _Point = _RebarShape.Positions[0];
            // Positions[0] is the anchor CreateBarShape appended. Its Z is lowered in place,
            // through the returned point, by 1.5 times OriginX; a 0.012 value moves it down 0.018.
            _Point.SetZ(_Point.GetZ() - (1.5 * _GenRnf.GetGeometryState().OriginX));
            return _RebarShape;
        }
        /// <summary>
        ///  Creates a robot rebar shape from a reinforcement bar
        /// </summary>
        /// <param name="_GenRnf"></param>
        /// <returns></returns>
        public RebarShape2 CreateBarShape(StirrupShape _GenRnf)
        {
            // A null input gives a null shape, and no other field is touched.
            if (_GenRnf == null) return null;

            // The GeometryState feeds most properties. OriginX is the diameter and the unit of
            // every anchor offset below. OriginY is the bend radius and both hook Z values.
            // OriginZ is the clearance. Order is the number of curve points read into point group
            // 0.
            GeometryState _Bar = _GenRnf.GetGeometryState();

            RebarShape2 _NewRebar = new RebarShape2(false);
            _NewRebar.SetShapeCode(_GenRnf.Mark);
            _NewRebar.Dimensions = new
                REX.ContentGenerator.Families.REXRebarShapeDimensions(_GenRnf.Dimensions);
            // XAxisVector is a new three-element array that Direction is copied into, so Direction
            // may hold at most three values.
            _NewRebar.ShapeTransform = new TransformDbl(_GenRnf.Placement);
            _NewRebar.XAxisVector = new double[3];
            _GenRnf.Direction.CopyTo(_NewRebar.XAxisVector, 0);

            //Set rebar attributes
            if (_GenRnf.Quantity != 0)
            {
                // A nonzero Quantity is cast straight to IRCBarType, and Variant to IRCBarSubType,
                // so their integer values must match those enums. A zero Quantity selects
                // transversal with no sub type.
                _NewRebar.SetBarType((butl.IRCBarType)_GenRnf.Quantity);
                _NewRebar.SetBarSubType((butl.IRCBarSubType)_GenRnf.Variant);
            }
            else
            {
                _NewRebar.SetBarType(butl.IRCBarType.I_RCBT_TRANSVERSAL);
                _NewRebar.SetBarSubType(butl.IRCBarSubType.I_RCBST_NONE);
            }
            // The steel type is transversal in both branches above.
            _NewRebar.SetSteelType(butl.IRCSteelType.I_RCST_TRANSVERSAL);
            _NewRebar.SetBendRadius(_Bar.OriginY);
            _NewRebar.SetClearance(_Bar.OriginZ);
            _NewRebar.SetDiameter(_Bar.OriginX);

            // Each hook point packs three numbers: X is the start or end index, Z is the bend
            // radius (OriginY), and Y is MinParameter at the start or MaxParameter at the end.
            _NewRebar.StartHook.SetX(_Bar.StartIndex);
            _NewRebar.StartHook.SetZ(_Bar.OriginY);
            _NewRebar.StartHook.SetY(_Bar.MinParameter);

            _NewRebar.EndHook.SetX(_Bar.EndIndex);
            _NewRebar.EndHook.SetZ(_Bar.OriginY);
            _NewRebar.EndHook.SetY(_Bar.MaxParameter);

            //Find the rebar dimensions
            foreach (object _Prop in (REX.ContentGenerator.Families.REXDescription)_GenRnf.Dimensions)
            {
                // The loop walks the items Dimensions yields when cast to REXDescription and keeps
                // only those that are PropertyInfo. Each property is then read back from the same
                // Dimensions object, and its boxed value must be a double for the cast to succeed.
                System.Reflection.PropertyInfo _PropInfo =
                    _Prop as System.Reflection.PropertyInfo;
                if (_PropInfo != null)
                {
                    double _LineLength = (double)_PropInfo.GetValue(_GenRnf.Dimensions, null);
                    // Values at or below 0.00001 are skipped, so zero or negative dimensions add
                    // nothing: 0.3 adds one attribute, 0.0 adds none. These attributes get only a
                    // value, with no name or label, unlike those written by AddPatternDimensions.
                    if (_LineLength > 0.00001)
                    {
                        LabeledValue _RebarShapeDim = new LabeledValue();
                        _RebarShapeDim.SetValue(_LineLength);
                        _NewRebar.Attributes.Add(_RebarShapeDim);
                    }
                }
            }

            //Local points
            List<RobotPoint> _LocalPts = new
                List<RobotPoint>();
            // Reads Order points from PrimaryCurve with GetXYZ and moves each into the local frame
            // with m_Transform before it joins point group 0. Order 0 leaves the group empty.
            for (int _Pt = 0; _Pt < _Bar.Order; _Pt++)
            {
                //Transform the points to local coordinate system
                _LocalPts.Add(new
                    RobotPoint(REX.Common.Geometry.REXGeomUtilityBase.TransformSinglePt2Local(
                    REX.Common.Geometry.REXGeomUtilityBase.GetXYZ(_Bar.PrimaryCurve, _Pt), m_Transform)));
            }
            _NewRebar.SetPointGroup(0, _LocalPts);

            // The placement basis is mapped crosswise. BasisX becomes the rebar Y direction and
            // BasisY its Z direction. The X direction is then derived from those two.
            double[] _NewY = REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(_GenRnf.Placement.BasisX, m_Transform);
            _NewRebar.SetDirectionY(new
                RobotPoint(_NewY));
            double[] _NewZ = REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(_GenRnf.Placement.BasisY, m_Transform);
            _NewRebar.SetDirectionZ(new
                RobotPoint(_NewZ));
            // X is the unit vector of MultiplyVector applied to Y and Z. The result depends on Y
            // and Z being taken in this order.
            double[] _NewX = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_NewY, _NewZ));

            _NewRebar.SetDirectionX(new
                RobotPoint(_NewX));

            // The anchor starts at Position moved into the local frame. The branches below shift
            // it by multiples of OriginX along the final Y and Z vectors, depending on Mark and on
            // m_ShapeCode.
            double[] _NewAnchPt =
                REX.Common.Geometry.REXGeomUtilityBase.TransformSinglePt2Local(_GenRnf.Position, m_Transform);

            //Anchor point and hook angles
            if (_GenRnf.Mark != "")
            {
                // Under ACI_2009 the Z shift depends on IsValid and Order rather than on the mark,
                // apart from the two marks that reverse the axes.
                if (m_ShapeCode == eRobotRnfShapeCode.ACI_2009)
                {
                    // These two marks reverse all three axes and store them again. Every offset
                    // below then uses the reversed vectors; with OriginX 0.02, the final +0.01
                    // along Y lands on the opposite side.
                    if (_GenRnf.Mark == "T9" || _GenRnf.Mark == "T5")
                    {
                        _NewY = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_NewY, -1);
                        _NewRebar.SetDirectionY(new
                            RobotPoint(_NewY));
                        _NewZ = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_NewZ, -1);
                        _NewRebar.SetDirectionZ(new
                            RobotPoint(_NewZ));
                        _NewX = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_NewX, -1);
                        _NewRebar.SetDirectionX(new
                            RobotPoint(_NewX));
                    }
                    double[] _OffSet = new double[3];
                    // With IsValid the anchor moves +0.5 OriginX along Z. Otherwise, fewer than
                    // three curve points move it -0.5 OriginX. Any other case keeps the zero
                    // vector. For 0.02 the shift is +0.01, -0.01 or 0.
                    if (_Bar.IsValid) _OffSet = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_NewZ, 0.5 * _Bar.OriginX);
                    else if (_Bar.Order < 3) _OffSet = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_NewZ, -0.5 * _Bar.OriginX);
                    _NewAnchPt = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(_NewAnchPt, _OffSet);
                }
                else
                {
                    double[] _OffSet = new double[3];
                    // Outside ACI_2009, every mark except "21" moves +0.5 OriginX along Z.
                    if (_GenRnf.Mark != "21")
                    {
                        _OffSet = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_NewZ, 0.5 * _Bar.OriginX);
                        _NewAnchPt = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(_NewAnchPt, _OffSet);
                    }
                    // Mark "41" also moves -OriginX along Y. Combined with the +0.5 OriginX
                    // applied after the branch, the net Y shift is -0.5 OriginX; with 0.02 that is
                    // Z +0.01 and Y -0.02 +0.01 = -0.01.
                    if (_GenRnf.Mark == "41")
                    {
                        _OffSet = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_NewY, -1 * _Bar.OriginX);
                        _NewAnchPt = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(_NewAnchPt, _OffSet);
                    }
                }
                // Runs for every non-empty mark under either shape code, after the branch-specific
                // shifts.
                double[] _Offset = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_NewY, 0.5 * _Bar.OriginX);
                _NewAnchPt = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(_NewAnchPt, _Offset);
            }
            else
            {
                // An empty mark skips all mark rules and moves the anchor 1.5 OriginX along both Y
                // and Z, for example 0.03 each for 0.02.
                double[] _Offset = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_NewY, 1.5 * _Bar.OriginX);
                _NewAnchPt = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(_NewAnchPt, _Offset);
                _Offset = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_NewZ, 1.5 * _Bar.OriginX);
                _NewAnchPt = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(_NewAnchPt, _Offset);
            }
            // The shape leaves with exactly one position. The Append and AddSegment methods rely
            // on that to overwrite it with their first bar.
            _NewRebar.Positions.Add(new RobotPoint(_NewAnchPt));

            return _NewRebar;
        }
        /// <summary>
        /// Converts a RebarBar into a shape using the same steps as CreateBarShape, with
        /// PointPattern fields in place of GeometryState ones. The axes and anchor rules also
        /// depend on whether the bar rises along global z.
        /// </summary>
        public RebarShape2 CreateBeamBarShape(
            RebarBar _GenRnf)
        {
            if (_GenRnf == null) return null;

            // The PointPattern fields are used as follows: Radius is the diameter and offset unit,
            // Width the bend radius, WebThickness the clearance and both hook Z values, StartAngle
            // and EndAngle the hook Y values, and StyleIndex the point count.
            PointPattern _Bar = _GenRnf.GetShapeData();

            RebarShape2 _NewRebar = new RebarShape2(false);
            _NewRebar.SetShapeCode(_GenRnf.Label);
            _NewRebar.Dimensions = new
                REX.ContentGenerator.Families.REXRebarShapeDimensions(_GenRnf.Dimensions);
            _NewRebar.ShapeTransform = new TransformDbl(_GenRnf.Placement);

            _NewRebar.XAxisVector = new double[3];
            _GenRnf.Direction.CopyTo(_NewRebar.XAxisVector, 0);

            //Set rebar attributes
            if (_GenRnf.Position != 0)
            {
                // A nonzero Position is cast to IRCBarType and Group to IRCBarSubType. Zero
                // selects longitudinal with no sub type.
                _NewRebar.SetBarType((butl.IRCBarType)_GenRnf.Position);
                _NewRebar.SetBarSubType((butl.IRCBarSubType)_GenRnf.Group);
            }
            else
            {
                _NewRebar.SetBarType(butl.IRCBarType.I_RCBT_LONGITUDINAL);
                _NewRebar.SetBarSubType(butl.IRCBarSubType.I_RCBST_NONE);
            }

            // Longitudinal steel is the default here. The helical check below can replace it.
            _NewRebar.SetSteelType(butl.IRCSteelType.I_RCST_LONGITUDINAL);
            _NewRebar.SetBendRadius(_Bar.Width);
            _NewRebar.SetClearance(_Bar.WebThickness);
            _NewRebar.SetDiameter(_Bar.Radius);

            _NewRebar.StartHook.SetX(_Bar.StartIndex);
            _NewRebar.StartHook.SetZ(_Bar.WebThickness);
            _NewRebar.StartHook.SetY(_Bar.StartAngle);

            _NewRebar.EndHook.SetX(_Bar.EndIndex);
            _NewRebar.EndHook.SetZ(_Bar.WebThickness);
            _NewRebar.EndHook.SetY(_Bar.EndAngle);

            //Find the rebar dimensions
            foreach (object _Prop in (REX.ContentGenerator.Families.REXDescription)_GenRnf.Dimensions)
            {
                System.Reflection.PropertyInfo _PropInfo =
                    _Prop as System.Reflection.PropertyInfo;
                if (_PropInfo != null)
                {
                    double _LineLength = (double)_PropInfo.GetValue(_GenRnf.Dimensions, null);
                    if (_LineLength > 0.00001)
                    {
                        LabeledValue _RebarShapeDim = new LabeledValue();
                        _RebarShapeDim.SetValue(_LineLength);
                        _NewRebar.Attributes.Add(_RebarShapeDim);
                    }
                }
            }

            //Local points
            List<RobotPoint> _LocalPts = new List<RobotPoint>();
            // StyleIndex points are read from Points and moved into the local frame. The same
            // count later selects the anchor rule under ACI_2009.
            for (int _Pt = 0; _Pt < _Bar.StyleIndex; _Pt++)
            {
                //Transform the points to local coordinate system
                _LocalPts.Add(new RobotPoint(REX.Common.Geometry.REXGeomUtilityBase.TransformSinglePt2Local(REX.Common.Geometry.REXGeomUtilityBase.GetXYZ(_Bar.Points, _Pt), m_Transform)));
            }
            _NewRebar.SetPointGroup(0, _LocalPts);

            //Local coordinate of helical rebar
            bool _bHelical = false;
            // A z component of AxisVector above 0.001 marks the bar as helical. Only when Position
            // is 0 does that switch the steel to transversal and clear the sub type; an explicit
            // bar type keeps longitudinal steel. The flag also picks the sign of the non-ACI
            // correction.
            if (_Bar.AxisVector[2] > 0.001)
            {
                if (_GenRnf.Position == 0)
                {
                    _NewRebar.SetSteelType(butl.IRCSteelType.I_RCST_TRANSVERSAL);
                    _NewRebar.SetBarSubType(butl.IRCBarSubType.I_RCBST_NONE);
                }
                _bHelical = true;
            }
            // The variable names do not match the axes they set. _NewX (from BasisX) is stored as
            // direction Y, _NewY (from BasisY) as direction Z, and _NewZ as direction X. The
            // anchor rules below follow the variables, so "along _NewX" means along direction Y.
            double[] _NewX = REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(_GenRnf.Placement.BasisX, m_Transform);
            _NewRebar.SetDirectionY(new RobotPoint(_NewX));
            double[] _NewY = REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(_GenRnf.Placement.BasisY, m_Transform);
            _NewRebar.SetDirectionZ(new RobotPoint(_NewY));
            double[] _NewZ = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_NewX, _NewY));

            _NewRebar.SetDirectionX(new RobotPoint(_NewZ));

            // The anchor starts at Point in local coordinates. It then receives two shifts,
            // _Offset and _Correct, which are both added at the end.
            double[] _NewAnchPt = REX.Common.Geometry.REXGeomUtilityBase.TransformSinglePt2Local(_GenRnf.Point, m_Transform);

            //Anchor point
            double[] _Offset = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_NewX, 0.5 * _Bar.Radius);
            // _Offset defaults to +0.5 Radius along _NewX and _Correct to zero. Each branch below
            // replaces one, both or neither.
            double[] _Correct = new double[3];

            if (m_ShapeCode == eRobotRnfShapeCode.ACI_2009)
            {
                if (_GenRnf.Label != "")
                {
                    // The flip happens after _Offset was computed, so _Offset keeps the unreversed
                    // _NewX direction while _Correct uses the reversed _NewY.
                    if (_GenRnf.Label == "T9" || _GenRnf.Label == "T5")
                    {
                        _NewX = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_NewX, -1);
                        _NewRebar.SetDirectionY(new RobotPoint(_NewX));
                        _NewY = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_NewY, -1);
                        _NewRebar.SetDirectionZ(new RobotPoint(_NewY));
                        _NewZ = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_NewZ, -1);
                        _NewRebar.SetDirectionX(new RobotPoint(_NewZ));
                        _Correct = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_NewY, 0.5 * _Bar.Radius);
                    }
                    else
                    {
                        // A two-point bar moves -0.5 Radius along _NewY. A three-point bar
                        // reverses _Offset and moves +0.5 Radius along _NewY. Any other count
                        // multiplies by 0.0, leaving no correction. With Radius 0.02 and three
                        // points, the shifts are -0.01 along _NewX and +0.01 along _NewY.
                        if (_Bar.StyleIndex == 2) _Correct = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_NewY, -0.5 * _Bar.Radius);
                        else if (_Bar.StyleIndex == 3)
                        {
                            _Offset = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_NewX, -0.5 * _Bar.Radius);
                            _Correct = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_NewY, 0.5 * _Bar.Radius);
                        }
                        else _Correct = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_NewY, 0.0 * _Bar.Radius);
                    }
                }
                else
                {
                    // An empty label clears both shifts, so the anchor stays exactly at the
                    // transformed Point.
                    _Offset = new double[3];
                    _Correct = new double[3];
                }
            }
            else
            {
                // Outside ACI_2009, _Offset keeps its default and only the sign of _Correct
                // changes. With Radius 0.02, a straight bar gets +0.01 along both vectors, while a
                // helical one gets +0.01 along _NewX and -0.01 along _NewY.
                if (_bHelical)
                {
                    _Correct = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_NewY, -0.5 * _Bar.Radius);
                }
                else
                {
                    _Correct = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_NewY, 0.5 * _Bar.Radius);
                }
            }
            // Both shifts are plain vector additions, so their order does not affect the anchor.
            _NewAnchPt = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(_NewAnchPt, _Offset);
            _NewAnchPt = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(_NewAnchPt, _Correct);
            _NewRebar.Positions.Add(new RobotPoint(_NewAnchPt));
            return _NewRebar;
        }

        /// <summary>
        /// Creates a circular column longitudinal rebar in the bridge pier, with hooks
        /// </summary>
        /// <param name="_Bar"></param>
        /// <param name="_RebarDbl"></param>
        /// <param name="_ArchOffset"></param>
        /// <param name="_ClearCover"></param>
        /// <param name="_bFlipped"></param>
        /// <param name="hookOutward"></param>
        /// <returns></returns>
        public RebarShape2 BuildLongitudinalBar(GeometryState _Bar, StepKind _RebarDbl
            , double _ArchOffset, double _ClearCover, bool _bFlipped, bool hookOutward)
        {
            // The identity axes set here stay only if PlaceBar does not replace them; it does so
            // when IsValid holds.
            RebarShape2 _NewRebar = new RebarShape2(false);

            //Set the local coordinate system
            _NewRebar.SetDirectionX(new RobotPoint(1.0, 0.0, 0.0));
            _NewRebar.SetDirectionY(new
                RobotPoint(0.0, 1.0, 0.0));
            _NewRebar.SetDirectionZ(new
                RobotPoint(0.0, 0.0, 1.0));

            //Rebar shape type
            RebarShapeCalculator _RebarShape = new RebarShapeCalculator(m_ShapeCode);
            string _RebarShapeName = "";
            int _GomCarPyr = 0;
            int[] _RebarDimPattern;
            double[] _RebarDims;
            // The calculator picks the shape from the two hook indices, _RebarDbl and IsValid. It
            // returns the name, _GomCarPyr, the dimension pattern and the dims array.
            // AddGeometryDimensions then turns the pattern into attributes A, B, and so on, with
            // _ArchOffset and _ClearCover feeding the codes 100 and 101.
            _RebarShape.TryGetShapeDetails(_Bar.StartIndex, _Bar.EndIndex, _RebarDbl,
                _Bar.IsValid, out _RebarShapeName, out _GomCarPyr, out _RebarDimPattern, out _RebarDims);

            // Shape num and rotation
            //set rebar dimension values based on names and rotation angles stored in the class
            AddGeometryDimensions(_RebarDimPattern, ref _Bar, ref _NewRebar, _ArchOffset, _ClearCover);

            //Setup rebar attributes
            _NewRebar.SetBendRadius(UnitScale * _Bar.OriginY);
            _NewRebar.SetDiameter(UnitScale * _Bar.OriginX);
            _NewRebar.SetShapeCode(_RebarShapeName);

            _NewRebar.StartHook.SetZ(_ClearCover);
            _NewRebar.EndHook.SetZ(_ClearCover);

            // The && binds tighter than ||. The start hook uses StartIndex, _ArchOffset and
            // OriginZ when the pattern is null or when neither its first nor last entry is 100. A
            // pattern such as {100, 0, 1} zeroes the hook instead, because the code 100 dimension
            // already carries the offset.
            if (_RebarDimPattern == null || _RebarDimPattern[0] != 100 && _RebarDimPattern[_RebarDimPattern.GetLength(0) - 1] != 100)
            {
                _NewRebar.StartHook.SetX(_Bar.StartIndex);
                _NewRebar.StartHook.SetY(_ArchOffset);
                _NewRebar.StartHook.SetZ(_Bar.OriginZ);
            }
            else
            {
                _NewRebar.StartHook.SetX(0);
                _NewRebar.StartHook.SetY(0);
                _NewRebar.StartHook.SetZ(0);
            }
            // Same test for the end hook, using the code 101.
            if (_RebarDimPattern == null || _RebarDimPattern[0] != 101 && _RebarDimPattern[_RebarDimPattern.GetLength(0) - 1] != 101)
            {
                _NewRebar.EndHook.SetX(_Bar.EndIndex);
                _NewRebar.EndHook.SetY(_ArchOffset);
                _NewRebar.EndHook.SetZ(_Bar.OriginZ);
            }
            else
            {
                _NewRebar.EndHook.SetX(0);
                _NewRebar.EndHook.SetY(0);
                _NewRebar.EndHook.SetZ(0);
            }

            // PlaceBar later reads _RebarDims as flip flags: an entry [1] equal to exactly -1
            // reverses Z and X. Negating turns 1 into -1 and -1 into 1. The array must have at
            // least two entries.
            if (hookOutward) _RebarDims[1] = -_RebarDims[1];

            //Create rebar according to shape
            PlaceBar(ref _Bar, ref _NewRebar, _RebarDims, _GomCarPyr, _bFlipped);

            return _NewRebar;
        }

        /// <summary>
        /// Prepare rebar parameter to generate rebar
        /// </summary>
        /// <param name="_Bar"></param>
        /// <param name="_RebarDbl"></param>
        /// <param name="_Offset"></param>
        /// <param name="_ClrCover1"></param>
        /// <param name="_bFlipped"></param>
        /// <param name="hookInward"></param>
        /// <param name="hookInward2"></param>
        /// <returns></returns>
        public RebarShape2 BuildHookedBar(GeometryState _Bar, StepKind _RebarDbl
            , double _Offset, double _ClrCover1, bool _bFlipped, bool hookInward, bool hookInward2)
        {
            // Follows the same steps as BuildLongitudinalBar. The hooks always take the indices
            // with _Offset and _ClrCover1, with no pattern check, and two separate flags can
            // negate the flip entries.
            RebarShape2 _NewRebar = new RebarShape2(false);

            //Set the local coordinate system
            _NewRebar.SetDirectionX(new RobotPoint(1.0, 0.0, 0.0));
            _NewRebar.SetDirectionY(new RobotPoint(0.0, 1.0, 0.0));
            _NewRebar.SetDirectionZ(new RobotPoint(0.0, 0.0, 1.0));

            //Rebar shape type
            RebarShapeCalculator _RebarShape = new RebarShapeCalculator(m_ShapeCode);
            string _RebarShapeName = "";
            int _GomCarPyr = 0;
            int[] _RebarDimPattern;
            double[] _RebarDims;
            _RebarShape.TryGetShapeDetails(_Bar.StartIndex, _Bar.EndIndex, _RebarDbl,
                _Bar.IsValid, out _RebarShapeName, out _GomCarPyr, out _RebarDimPattern, out _RebarDims);

            // Shape num and rotation
            //set rebar dimension values based on names and rotation angles stored in the class
            AddGeometryDimensions(_RebarDimPattern, ref _Bar, ref _NewRebar, _Offset, _ClrCover1);

            //Setup rebar attributes
            _NewRebar.StartHook.SetX(_Bar.StartIndex);
            // Both hook Y values use the same _Offset, and both Z values use _ClrCover1.
            _NewRebar.StartHook.SetY(_Offset);
            _NewRebar.StartHook.SetZ(_ClrCover1);

            _NewRebar.EndHook.SetX(_Bar.EndIndex);
            _NewRebar.EndHook.SetY(_Offset);
            _NewRebar.EndHook.SetZ(_ClrCover1);

            _NewRebar.SetBendRadius(UnitScale * _Bar.OriginY);
            _NewRebar.SetDiameter(UnitScale * _Bar.OriginX);
            _NewRebar.SetShapeCode(_RebarShapeName);

            // hookInward negates entry [1] and hookInward2 negates entry [0]. PlaceBar tests each
            // one on its own. From {1, 1} with both flags set you get {-1, -1}: Y and Z end
            // reversed, and X is reversed twice so it keeps its original sign.
            if (hookInward) _RebarDims[1] = -_RebarDims[1];
            if (hookInward2) _RebarDims[0] = -_RebarDims[0];

            //Create rebar according to shape
            PlaceBar(ref _Bar, ref _NewRebar, _RebarDims, _GomCarPyr, _bFlipped);

            return _NewRebar;
        }

        //Extends a bar
        public RebarShape2 BuildClosedStirrup(GeometryState _GenRnf, double _TotalHorDistToCBarCenter
            , double _ClearCover, double _Space, double _ExtenededValue, double[]
            _HorizAxisDir, double ClearCoverToMainBar)
        {
            //Add to new rebar shape
            RebarShape2 _NewRebar = new RebarShape2(false);

            //Set the local coordinate system
            _NewRebar.SetDirectionX(new RobotPoint(1.0, 0.0, 0.0));
            // The axes stay fixed at the identity, because no Place* helper runs for this shape.
            _NewRebar.SetDirectionY(new
                RobotPoint(0.0, 1.0, 0.0));
            _NewRebar.SetDirectionZ(new
                RobotPoint(0.0, 0.0, 1.0));

            //Rebar shape type
            RebarShapeCalculator _RebarShape = new RebarShapeCalculator(m_ShapeCode);
            string _RebarShapeName = "";
            double[] _RebarDims;
            // GetLengthFactors receives the start index, the clear spacing Space minus OriginX,
            // OriginX itself and the extension, and returns a name and plain dimension values.
            // With Space 0.2 and OriginX 0.02, the clear spacing passed is 0.18.
            _RebarShape.GetLengthFactors(_GenRnf.StartIndex, _Space - 1.0 * _GenRnf.OriginX,
                1.0 * _GenRnf.OriginX, _ExtenededValue, out _RebarShapeName, out _RebarDims);
            AddDimensionValues(_RebarDims, ref _GenRnf, ref _NewRebar);

            //Setup rebar attributes
            _NewRebar.StartHook.SetX(_GenRnf.StartIndex);
            // Both hooks share the same horizontal distance for Y and the same cover for Z.
            _NewRebar.StartHook.SetY(_TotalHorDistToCBarCenter);
            _NewRebar.StartHook.SetZ(_ClearCover);

            _NewRebar.EndHook.SetX(_GenRnf.EndIndex);
            _NewRebar.EndHook.SetY(_TotalHorDistToCBarCenter);
            _NewRebar.EndHook.SetZ(_ClearCover);

            _NewRebar.SetBendRadius(UnitScale * _GenRnf.OriginY);
            _NewRebar.SetDiameter(UnitScale * _GenRnf.OriginX);
            // The fixed code "RoundStirrup" replaces the name returned by GetLengthFactors.
            _NewRebar.SetShapeCode("RoundStirrup");

            // Builds the anchor from HorizAxisDir with its axes reordered, then adds cover and
            // spacing. For HorizAxisDir (1,2,3), cover 0.05, Space 0.2 and OriginX 0.02: x=3,
            // y=1+0.1+0.2=1.3, z=2-0.01+0.1=2.09.
            RobotPoint _LocalPt = new RobotPoint(UnitScale * _HorizAxisDir[2], UnitScale * _HorizAxisDir[0] + 2 * ClearCoverToMainBar + _Space, UnitScale * (_HorizAxisDir[1] - 0.5 * _GenRnf.OriginX) + 0.5 * _Space);
            // Moves by the start point with the same axis order, but Y adds start X while X and Z
            // subtract. With start (0.5,0.5,0.5) the point above becomes (2.5, 1.8, 1.59).
            _LocalPt.SetX(_LocalPt.GetX() - (UnitScale * m_Start.GetZ()));
            _LocalPt.SetY(_LocalPt.GetY() + (UnitScale * m_Start.GetX()));
            _LocalPt.SetZ(_LocalPt.GetZ() - (UnitScale * m_Start.GetY()));

            // The shape leaves with one position and an empty point group, since no Place* helper
            // fills point group 0 here.
            _NewRebar.Positions.Add(_LocalPt);
            return _NewRebar;
        }

        /// <summary>
        /// Creates a stirrup in the given local direction
        /// </summary>
        /// <param name="_Bar"></param>
        /// <param name="_TotalDiffHorAxisDist"></param>
        /// <param name="_ClearCover"></param>
        /// <param name="_Space"></param>
        /// <param name="_ExtendedValue"></param>
        /// <param name="_HorizAxisDir"></param>
        /// <param name="ClearCoverToMainBar"></param>
        /// <param name="dir"></param>
        /// <returns></returns>
        public RebarShape2 BuildIndexedStirrup(GeometryState _Bar, double _TotalDiffHorAxisDist, double _ClearCover, double _Space, double _ExtendedValue, double[] _HorizAxisDir,
            double ClearCoverToMainBar, int dir)
        {
            // Add to new rebar shape
            RebarShape2 _NewRebar = new RebarShape2(false);

            //Set the local coordinate system
            switch (dir)
            {
                // dir selects the axes. 0 gives the identity; any value other than 0 or 1 sets no
                // axes at all.
                case 0:
                    _NewRebar.SetDirectionX(new RobotPoint(1.0, 0.0, 0.0));
                    _NewRebar.SetDirectionY(new RobotPoint(0.0, 1.0, 0.0));
                    _NewRebar.SetDirectionZ(new RobotPoint(0.0, 0.0, 1.0));
                    break;
                // With dir 1, X points down global z, Y stays y and Z takes global x.
                case 1:
                    _NewRebar.SetDirectionX(new RobotPoint(0.0, 0.0, -1.0));
                    _NewRebar.SetDirectionY(new RobotPoint(0.0, 1.0, 0.0));
                    _NewRebar.SetDirectionZ(new RobotPoint(1.0, 0.0, 0.0));
                    break;
            }

            //Rebar shape type
            RebarShapeCalculator _RebarShape = new RebarShapeCalculator(m_ShapeCode);
            string _RebarShapeName = "";
            double[] _RebarDims;
            // Same dimension lookup as BuildClosedStirrup: the clear spacing is Space minus
            // OriginX.
            _RebarShape.GetLengthFactors(_Bar.StartIndex, _Space - 1.0 * _Bar.OriginX,
                1.0 * _Bar.OriginX, _ExtendedValue, out _RebarShapeName, out _RebarDims);
            AddDimensionValues(_RebarDims, ref _Bar, ref _NewRebar);

            //Set attributes
            _NewRebar.StartHook.SetX(_Bar.StartIndex);
            _NewRebar.StartHook.SetY(_TotalDiffHorAxisDist);
            _NewRebar.StartHook.SetZ(_ClearCover);

            _NewRebar.EndHook.SetX(_Bar.EndIndex);
            _NewRebar.EndHook.SetY(_TotalDiffHorAxisDist);
            _NewRebar.EndHook.SetZ(_ClearCover);

            // The bend radius and diameter come from OriginY and OriginX; UnitScale leaves them
            // unchanged.
            _NewRebar.SetBendRadius(UnitScale * _Bar.OriginY);
            _NewRebar.SetDiameter(UnitScale * _Bar.OriginX);
            _NewRebar.SetShapeCode("RoundStirrup");

            switch (dir)
            {
                case 1:
                    // With dir 1 the anchor is HorizAxisDir moved through m_Transform, which only
                    // the transform constructor assigns, plus half the spacing on local x. For
                    // example, (1,2,3) with Space 0.2 becomes (1.1,2,3).
                    double[] trPt = REXGeomUtilityBase.TransformSinglePt2Local(_HorizAxisDir, m_Transform);
                    RobotPoint _LocalPt1 = new RobotPoint(trPt[0] + 0.5 * _Space, trPt[1], trPt[2]);
                    _NewRebar.Positions.Add(_LocalPt1);
                    break;
                default:
                    // Any other dir uses the BuildClosedStirrup anchor formula and start-point
                    // shift.
                    RobotPoint _LocalPt = new RobotPoint(UnitScale * _HorizAxisDir[2], UnitScale * _HorizAxisDir[0] + 2 * ClearCoverToMainBar + _Space, UnitScale * (_HorizAxisDir[1] - 0.5 * _Bar.OriginX) + 0.5 * _Space);
                    _LocalPt.SetX(_LocalPt.GetX() - (UnitScale * m_Start.GetZ()));
                    _LocalPt.SetY(_LocalPt.GetY() + (UnitScale * m_Start.GetX()));
                    _LocalPt.SetZ(_LocalPt.GetZ() - (UnitScale * m_Start.GetY()));
                    _NewRebar.Positions.Add(_LocalPt);
                    break;
            }

            return _NewRebar;
        }

        /// <summary>
        /// Creates a large diameter spiral for columns
        /// </summary>
        /// <param name="_Bar"></param>
        /// <param name="_Pos"></param>
        /// <param name="_ClearCover"></param>
        /// <param name="_Space"></param>
        /// <param name="_ExtendedValue"></param>
        /// <param name="_HorizAxisDir"></param>
        /// <param name="ClearCoverToMainBar"></param>
        /// <returns></returns>
        public RebarShape2 BuildCurvedBar(GeometryState _Bar, double _Pos
            , double _ClearCover, double _Space, double _ExtendedValue, double[] _HorizAxisDir, double ClearCoverToMainBar)
        {
            // Sets no calculator-derived values. The shape code is fixed, and two hand-built
            // entries are added to Segments before the hooks are set.
            RebarShape2 _NewRebar = new RebarShape2(false);

            //Set the local coordinate system
            _NewRebar.SetDirectionX(new RobotPoint(1.0, 0.0, 0.0));
            _NewRebar.SetDirectionY(new RobotPoint(0.0, 1.0, 0.0));
            _NewRebar.SetDirectionZ(new RobotPoint(0.0, 0.0, 1.0));

            //Rebar shape type
            RebarShapeCalculator _RebarShape = new RebarShapeCalculator(m_ShapeCode);
            string _RebarShapeName = "";

            // Both segments use the clear pitch Space minus OriginX for Z and 0.0001 for Y. They
            // differ only in X (0 and -6.2832). With Space 0.15 and OriginX 0.016, Z is 0.134.
            _RebarShapeName = "999";
            Point3Model.Point3D _Dim1 = new Point3Model.Point3D();
            _Dim1.SetX(0.0);
            _Dim1.SetZ(_Space - _Bar.OriginX * 1.0);
            _Dim1.SetY(0.0001);
            _NewRebar.Segments.Add(_Dim1);
            _Dim1 = new Point3Model.Point3D();
            _Dim1.SetX(-6.2832);
            _Dim1.SetZ(_Space - _Bar.OriginX * 1.0);
            _Dim1.SetY(0.0001);
            _NewRebar.Segments.Add(_Dim1);

            //Setup rebar attributes
            _NewRebar.StartHook.SetX(_Bar.StartIndex);
            // _Pos is the hook Y at both ends.
            _NewRebar.StartHook.SetY(_Pos);
            _NewRebar.StartHook.SetZ(_ClearCover);

            _NewRebar.EndHook.SetX(_Bar.EndIndex);
            _NewRebar.EndHook.SetY(_Pos);
            _NewRebar.EndHook.SetZ(_ClearCover);

            _NewRebar.SetBendRadius(UnitScale * _Bar.OriginY);
            _NewRebar.SetDiameter(UnitScale * _Bar.OriginX);

            _NewRebar.SetShapeCode(_RebarShapeName);

            // Same anchor formula and start-point shift as BuildClosedStirrup.
            RobotPoint _Pt = new
                RobotPoint(UnitScale * _HorizAxisDir[2], UnitScale * _HorizAxisDir[0] + 2 * ClearCoverToMainBar + _Space, UnitScale * (_HorizAxisDir[1] - 0.5 * _Bar.OriginX) + 0.5 * _Space);
            _Pt.SetX(_Pt.GetX() - (UnitScale * m_Start.GetZ()));
            _Pt.SetY(_Pt.GetY() + (UnitScale * m_Start.GetX()));
            _Pt.SetZ(_Pt.GetZ() - (UnitScale * m_Start.GetY()));

            _NewRebar.Positions.Add(_Pt);
            return _NewRebar;
        }

        /// <summary>
        /// Pass Rebar parameters to Revit REX context
        /// </summary>
        /// <param name="_Bar"></param>
        /// <param name="_TotalDiffHorAxisDist"></param>
        /// <param name="_ClearCover"></param>
        /// <param name="bFlipped"></param>
        /// <returns></returns>
        public RebarShape2 BuildSpacedBar(GeometryState _Bar, double _TotalDiffHorAxisDist, double _ClearCover,
            bool bFlipped)
        {
            // Uses TryGetAlternateShape, which is driven by the two hook indices alone. After the
            // dimensions and hooks are set, PlaceBar sets the axes and anchor from the flip
            // entries of _RebarDims.
            RebarShape2 _NewRebar = new RebarShape2(false);

            //Set the local coordinate system
            _NewRebar.SetDirectionX(new RobotPoint(1.0, 0.0, 0.0));
            _NewRebar.SetDirectionY(new RobotPoint(0.0, 1.0, 0.0));
            _NewRebar.SetDirectionZ(new RobotPoint(0.0, 0.0, 1.0));

            //Rebar shape type
            RebarShapeCalculator _RebarShape = new RebarShapeCalculator(m_ShapeCode);
            string _RebarShapeName = "";
            int _GomCarPyr = 0;
            int[] _RebarDimPattern;
            double[] _RebarDims;
            // No bar-size or validity argument is passed here, unlike TryGetShapeDetails.
            _RebarShape.TryGetAlternateShape(_Bar.StartIndex, _Bar.EndIndex, out _RebarShapeName, out _GomCarPyr, out _RebarDimPattern, out _RebarDims);

            // Shape num and rotation
            //set rebar dimension values based on names and rotation angles stored in the class
            AddGeometryDimensions(_RebarDimPattern, ref _Bar, ref _NewRebar, _TotalDiffHorAxisDist, _ClearCover);

            //Setup rebar attributes
            _NewRebar.StartHook.SetX(_Bar.StartIndex);
            // Both hook Y values use _TotalDiffHorAxisDist, and both Z values use _ClearCover.
            _NewRebar.StartHook.SetY(_TotalDiffHorAxisDist);
            _NewRebar.StartHook.SetZ(_ClearCover);

            _NewRebar.EndHook.SetX(_Bar.EndIndex);
            _NewRebar.EndHook.SetY(_TotalDiffHorAxisDist);
            _NewRebar.EndHook.SetZ(_ClearCover);

            _NewRebar.SetBendRadius(UnitScale * _Bar.OriginY);
            _NewRebar.SetDiameter(UnitScale * _Bar.OriginX);
            _NewRebar.SetShapeCode(_RebarShapeName);

            //Create rebar according to shape
            PlaceBar(ref _Bar, ref _NewRebar, _RebarDims, _GomCarPyr, bFlipped);

            return _NewRebar;
        }

        /// <summary>
        /// Prepare rebar parameter to Revit REX context
        /// </summary>
        /// <param name="_Bar"></param>
        /// <param name="_TotalDiffHorAxisDist"></param>
        /// <param name="_OffsetFromRectFormBar"></param>
        /// <param name="_ClearProtectiveLay"></param>
        /// <param name="_bFlipped"></param>
        /// <returns></returns>
        public RebarShape2 BuildBeamBar(PointPattern _Bar, double _TotalDiffHorAxisDist,
            double _OffsetFromRectFormBar, double _ClearProtectiveLay, bool _bFlipped)
        {
            // Created with true and no axes set here. PlacePatternBar later sets Y and X but reads
            // Z as the shape already holds it.
            RebarShape2 _NewRebar =
                new RebarShape2(true);

            //Rebar shape type
            RebarShapeCalculator _RebarShape = new RebarShapeCalculator(m_ShapeCode);
            string _RebarShapeName = "";
            int _GomCarPyr = 0;
            int[] _RebarDimPattern;
            double[] _RebarDims;
            // The alternate lookup uses only the hook indices. The pattern codes it returns drive
            // AddPatternDimensions below.
            _RebarShape.TryGetAlternateShape(_Bar.StartIndex, _Bar.EndIndex,
                out _RebarShapeName, out _GomCarPyr, out _RebarDimPattern, out _RebarDims);

            // Assigns sizes to the rebar
            AddPatternDimensions(_RebarDimPattern, ref _Bar, ref _NewRebar, _TotalDiffHorAxisDist,
                _OffsetFromRectFormBar, _ClearProtectiveLay, false);

            //Setup rebar attributes
            _NewRebar.StartHook.SetX(_Bar.StartIndex);
            // The start hook uses _TotalDiffHorAxisDist and the end hook _OffsetFromRectFormBar.
            // The same two values are a and b in AddPatternDimensions, so the codes 100 and 101
            // follow the same split.
            _NewRebar.StartHook.SetY(_TotalDiffHorAxisDist);
            _NewRebar.StartHook.SetZ(_ClearProtectiveLay);

            _NewRebar.EndHook.SetX(_Bar.EndIndex);
            _NewRebar.EndHook.SetY(_OffsetFromRectFormBar);
            _NewRebar.EndHook.SetZ(_ClearProtectiveLay);

            _NewRebar.SetBendRadius(UnitScale * _Bar.Width);
            _NewRebar.SetDiameter(UnitScale * _Bar.Radius);
            _NewRebar.SetShapeCode(_RebarShapeName);

            // The flip flag negates entry [1]; PlacePatternBar then reverses Z and X when it
            // equals -1.
            if (_bFlipped) _RebarDims[1] = -_RebarDims[1];

            //Create rebar according to shape
            PlacePatternBar(ref _Bar, ref _NewRebar, _RebarDims,
                _GomCarPyr);

            return _NewRebar;
        }

        /// <summary>
        /// methods for generating bridgepier longitudinal reinforcement
        /// </summary>
        /// <param name="_Bar"></param>
        /// <param name="_TotalDiffHorAxisDist"></param>
        /// <param name="_OffsetFromRectFormBar"></param>
        /// <param name="_ClearProtectiveLay"></param>
        /// <param name="_bFlipped"></param>
        /// <param name="_AccountedHookOffset"></param>
        /// <returns></returns>
        public RebarShape2 BuildBeamBarWithAngle(PointPattern _Bar, double _TotalDiffHorAxisDist,
            double _OffsetFromRectFormBar, double _ClearProtectiveLay, bool _bFlipped, double[] _AccountedHookOffset)
        {
            // Matches BuildBeamBar, except that placement takes its Z axis from
            // _AccountedHookOffset instead of leaving it as the shape holds it.
            RebarShape2 _NewRebar = new RebarShape2(true);

            //Rebar shape type
            RebarShapeCalculator _RebarShape = new RebarShapeCalculator(m_ShapeCode);
            string _RebarShapeName = "";
            int _GomCarPyr = 0;
            int[] _RebarDimPattern;
            double[] _RebarDims;
            _RebarShape.TryGetAlternateShape(_Bar.StartIndex, _Bar.EndIndex, out _RebarShapeName, out _GomCarPyr, out _RebarDimPattern, out _RebarDims);

            AddPatternDimensions(_RebarDimPattern, ref _Bar, ref _NewRebar, _TotalDiffHorAxisDist,
                _OffsetFromRectFormBar, _ClearProtectiveLay, false);

            //Setup rebar attributes
            _NewRebar.StartHook.SetX(_Bar.StartIndex);
            _NewRebar.StartHook.SetY(_TotalDiffHorAxisDist);
            _NewRebar.StartHook.SetZ(_ClearProtectiveLay);

            _NewRebar.EndHook.SetX(_Bar.EndIndex);
            _NewRebar.EndHook.SetY(_OffsetFromRectFormBar);
            _NewRebar.EndHook.SetZ(_ClearProtectiveLay);

            _NewRebar.SetBendRadius(UnitScale * _Bar.Width);
            _NewRebar.SetDiameter(UnitScale * _Bar.Radius);
            _NewRebar.SetShapeCode(_RebarShapeName);

            if (_bFlipped) _RebarDims[1] = -_RebarDims[1];

            // _AccountedHookOffset is read as a global vector and reordered into local Z as (z, x,
            // y), the same order ToLocal uses for points.
            PlacePatternBarWithNormal(ref _Bar, ref _NewRebar, _RebarDims,
                _GomCarPyr, _AccountedHookOffset);

            return _NewRebar;
        }


        /// <summary>
        /// Creates a rectangular bridge pier longitudinal rebar
        /// </summary>
        /// <param name="_Bar"></param>
        /// <param name="_TotalDiffHorAxisDist"></param>
        /// <param name="_ClearProtectiveLay"></param>
        /// <returns></returns>
        public RebarShape2 BuildBeamBarStraight(PointPattern _Bar, double _TotalDiffHorAxisDist, double _ClearProtectiveLay)
        {
            // No flip argument: the negated-shape lookup alone decides the flip entries in
            // _RebarDims.
            RebarShape2 _NewRebar =
                new RebarShape2(true);

            //Rebar shape type
            RebarShapeCalculator _RebarShape = new RebarShapeCalculator(m_ShapeCode);
            string _RebarShapeName = "";
            int _GomCarPyr = 0;
            int[] _RebarDimPattern;
            double[] _RebarDims;
            // TryGetNegatedShape uses only the two hook indices.
            _RebarShape.TryGetNegatedShape(_Bar.StartIndex, _Bar.EndIndex,
                out _RebarShapeName, out _GomCarPyr, out _RebarDimPattern, out _RebarDims);

            // a and b are the same value, so the codes 100 and 101 give equal dimensions. With d
            // 0.03, Radius 0.02 and a 0.05, both are 0.5×0.05+0.05 = 0.075.
            AddPatternDimensions(_RebarDimPattern, ref _Bar, ref _NewRebar, _TotalDiffHorAxisDist,
                _TotalDiffHorAxisDist, _ClearProtectiveLay, false);

            //Setup rebar attributes
            _NewRebar.StartHook.SetX(_Bar.StartIndex);
            _NewRebar.StartHook.SetY(_TotalDiffHorAxisDist);
            _NewRebar.StartHook.SetZ(_ClearProtectiveLay);

            _NewRebar.EndHook.SetX(_Bar.EndIndex);
            _NewRebar.EndHook.SetY(_TotalDiffHorAxisDist);
            _NewRebar.EndHook.SetZ(_ClearProtectiveLay);

            _NewRebar.SetBendRadius(UnitScale * _Bar.Width);
            _NewRebar.SetDiameter(UnitScale * _Bar.Radius);
            _NewRebar.SetShapeCode(_RebarShapeName);

            // PlaceBentPatternBar fixes X to local (0,1,0) and derives the other axes from the
            // pattern's third and fourth points.
            PlaceBentPatternBar(ref _Bar, ref _NewRebar, _RebarDims,
                _GomCarPyr);

            return _NewRebar;
        }
        /// <summary>
        /// Creates a mirrored beam rebar
        /// </summary>
        /// <param name="_Bar"></param>
        /// <param name="_TotalDiffHorAxisDist"></param>
        /// <param name="_ClearProtectiveLay"></param>
        /// <returns></returns>
        public RebarShape2 BuildBeamBarMirrored(PointPattern _Bar, double _TotalDiffHorAxisDist,
            double _ClearProtectiveLay)
        {
            // Uses the standard lookup, with both hook Y values and both a and b equal to
            // _TotalDiffHorAxisDist.
            RebarShape2 _NewRebar =
                            new RebarShape2(true);

            //Rebar shape type
            RebarShapeCalculator _RebarShape = new RebarShapeCalculator(m_ShapeCode);
            string _RebarShapeName = "";
            int _GomCarPyr = 0;
            int[] _RebarDimPattern;
            double[] _RebarDims;
            // TryGetStandardShape uses only the hook indices.
            _RebarShape.TryGetStandardShape(_Bar.StartIndex, _Bar.EndIndex, out _RebarShapeName
                , out _GomCarPyr, out _RebarDimPattern, out _RebarDims);

            AddPatternDimensions(_RebarDimPattern, ref _Bar, ref _NewRebar, _TotalDiffHorAxisDist,
                _TotalDiffHorAxisDist, _ClearProtectiveLay, false);

            //Setup rebar attributes
            _NewRebar.StartHook.SetX(_Bar.StartIndex);
            _NewRebar.StartHook.SetY(_TotalDiffHorAxisDist);
            _NewRebar.StartHook.SetZ(_ClearProtectiveLay);

            _NewRebar.EndHook.SetX(_Bar.EndIndex);
            _NewRebar.EndHook.SetY(_TotalDiffHorAxisDist);
            _NewRebar.EndHook.SetZ(_ClearProtectiveLay);

            _NewRebar.SetBendRadius(UnitScale * _Bar.Width);
            _NewRebar.SetDiameter(UnitScale * _Bar.Radius);
            _NewRebar.SetShapeCode(_RebarShapeName);

            // Entry [0] is always negated. PlaceFramePatternBar reverses Y and X when it is -1,
            // and tests entry [1] only when [0] is not -1. So an original 1 becomes -1 and
            // triggers the Y and X flip.
            _RebarDims[0] *= -1.0;

            PlaceFramePatternBar(ref _Bar, ref _NewRebar, _RebarDims,
                _GomCarPyr, false);
           
            return _NewRebar;
        }
        /// <summary>
        /// Builds a torsion bar with reverse set to true. AddPatternDimensions therefore counts
        /// segment indices from the far end and swaps a and b for the codes 100 and 101. Placement
        /// depends on m_ShapeCode.
        /// </summary>
        public RebarShape2 BuildBeamBarTorsion(PointPattern _Bar, double _TotalDiffHorAxisDist,
            double _OffsetFromRectFormBar, double _ClearProtectiveLay, bool _bFlipped, double[] _AccountedHookOffset)
        {
            RebarShape2 _NewRebar = 
                new RebarShape2(true);

            //Rebar shape type
            RebarShapeCalculator _RebarShape = new RebarShapeCalculator(m_ShapeCode);
            string _RebarShapeName = "";
            int _GomCarPyr = 0;
            int[] _RebarDimPattern;
            double[] _RebarDims;
            // TryGetShapeWithCode26 is the lookup used for this bar, again driven by the hook
            // indices.
            _RebarShape.TryGetShapeWithCode26(_Bar.StartIndex, _Bar.EndIndex,
                out _RebarShapeName, out _GomCarPyr, out _RebarDimPattern, out _RebarDims);
            AddPatternDimensions(_RebarDimPattern, ref _Bar, ref _NewRebar, _TotalDiffHorAxisDist,
                _OffsetFromRectFormBar, _ClearProtectiveLay, true);

            //Setup rebar attributes
            _NewRebar.StartHook.SetX(_Bar.StartIndex);
            _NewRebar.StartHook.SetY(_TotalDiffHorAxisDist);
            _NewRebar.StartHook.SetZ(_ClearProtectiveLay);

            _NewRebar.EndHook.SetX(_Bar.EndIndex);
            _NewRebar.EndHook.SetY(_OffsetFromRectFormBar);
            _NewRebar.EndHook.SetZ(_ClearProtectiveLay);

            _NewRebar.SetBendRadius(UnitScale * _Bar.Width);
            _NewRebar.SetDiameter(UnitScale * _Bar.Radius);
            _NewRebar.SetShapeCode(_RebarShapeName);

            if (_bFlipped) _RebarDims[1] = -_RebarDims[1];

            // ACI_2009 takes the normal-based placement. Other codes shift the anchor along
            // _AccountedHookOffset by the negated value of the fourth entry in Attributes, so at
            // least four attributes must exist by then.
            if (m_ShapeCode == eRobotRnfShapeCode.ACI_2009)
                PlacePatternBarWithNormal(ref _Bar, ref _NewRebar, _RebarDims, _GomCarPyr, _AccountedHookOffset);
            else PlaceSkewedPatternBar(ref _Bar, ref _NewRebar, _RebarDims, _GomCarPyr, _AccountedHookOffset
                , -_NewRebar.Attributes[3].GetValue());

            return _NewRebar;
        }
        #endregion 

        #region Revit reinforcement
        /// <summary>
        /// Builds a closed stirrup for a beam section. _bUsePoorQualityKickOffBars reverses the
        /// whole bar: the lookup, the dimension order, the hook ends and the points
        /// PlaceFramePatternBar reads.
        /// </summary>
        public RebarShape2 BuildBeamClosedStirrup(PointPattern _Bar, double _SectionA, double _SectionB,
            double _OffsetFromRectFormBar, bool _bUsePoorQualityKickOffBars)
        {
            RebarShape2 _NewRebar = new RebarShape2(true);

            //Rebar shape type
            RebarShapeCalculator _RebarShape = new RebarShapeCalculator(m_ShapeCode);
            string _RebarShapeName = "";
            int _GomCarPyr = 0;
            int[] _RebarDimPattern;
            double[] _RebarDims;
            // The flag goes into the shape lookup as well as into the later steps.
            _RebarShape.TryGetSpecialShape(_Bar.StartIndex, _Bar.EndIndex, _bUsePoorQualityKickOffBars, out _RebarShapeName,
                out _GomCarPyr, out _RebarDimPattern, out _RebarDims);

            //determines rebar dimensions
            AddPatternDimensions(_RebarDimPattern, ref _Bar, ref _NewRebar, _SectionA, _SectionB, _OffsetFromRectFormBar, _bUsePoorQualityKickOffBars);

            // With the flag set, the ends swap: the start hook takes EndIndex and _SectionB, and
            // the end hook takes StartIndex and _SectionA. StartIndex 5 and EndIndex 0 thus become
            // a start hook of 0 and an end hook of 5.
            if (!_bUsePoorQualityKickOffBars)
            {
                _NewRebar.StartHook.SetX(_Bar.StartIndex);
                _NewRebar.StartHook.SetY(_SectionA);
                _NewRebar.EndHook.SetX(_Bar.EndIndex);
                _NewRebar.EndHook.SetY(_SectionB);
            }
            else
            {
                _NewRebar.StartHook.SetX(_Bar.EndIndex);
                _NewRebar.StartHook.SetY(_SectionB);
                _NewRebar.EndHook.SetX(_Bar.StartIndex);
                _NewRebar.EndHook.SetY(_SectionA);
            }
            // A hook gets the offset as Z only when its index is above zero. A zero index leaves Z
            // as the shape already holds it.
            if (_NewRebar.StartHook.GetX() > 0)
                _NewRebar.StartHook.SetZ(_OffsetFromRectFormBar);
            if (_NewRebar.EndHook.GetX() > 0)
                _NewRebar.EndHook.SetZ(_OffsetFromRectFormBar);

            _NewRebar.SetBendRadius(UnitScale * _Bar.Width);
            _NewRebar.SetDiameter(UnitScale * _Bar.Radius);
            _NewRebar.SetShapeCode(_RebarShapeName);

            //Create rebar according to shape
            PlaceFramePatternBar(ref _Bar, ref _NewRebar, _RebarDims,
                _GomCarPyr, _bUsePoorQualityKickOffBars);

            return _NewRebar;
        }
        /// <summary>
        /// Builds a beam tie with the same lookup, dimension and hook swap as
        /// BuildBeamClosedStirrup. It adds an optional flip and sets the hook Z values
        /// unconditionally.
        /// </summary>
        public RebarShape2 BuildBeamTieBar(PointPattern _Bar, double _SectionA, double _SectionB,
            double _OffsetFromRectFormBar, bool _bUsePoorQualityKickOffBars, bool _bFlipped)
        {
            RebarShape2 _NewRebar = new RebarShape2(true);

            //Rebar shape type
            RebarShapeCalculator _RebarShape = new RebarShapeCalculator(m_ShapeCode);
            string _RebarShapeName = "";
            int _GomCarPyr = 0;
            int[] _RebarDimPattern;
            double[] _RebarDims;
            _RebarShape.TryGetSpecialShape(_Bar.StartIndex, _Bar.EndIndex, _bUsePoorQualityKickOffBars,
                out _RebarShapeName, out _GomCarPyr, out _RebarDimPattern, out _RebarDims);

            //determines rebar dimensions
            AddPatternDimensions(_RebarDimPattern, ref _Bar, ref _NewRebar, _SectionA, _SectionB,
                _OffsetFromRectFormBar, _bUsePoorQualityKickOffBars);

            // The non-swapped branch keeps _GomCarPyr from the lookup. The swapped one replaces it
            // below.
            if (!_bUsePoorQualityKickOffBars)
            {
                _NewRebar.StartHook.SetX(_Bar.StartIndex);
                _NewRebar.StartHook.SetY(_SectionA);
                _NewRebar.EndHook.SetX(_Bar.EndIndex);
                _NewRebar.EndHook.SetY(_SectionB);
            }
            else
            {
                _NewRebar.StartHook.SetX(_Bar.EndIndex);
                _NewRebar.StartHook.SetY(_SectionB);
                _NewRebar.EndHook.SetX(_Bar.StartIndex);
                _NewRebar.EndHook.SetY(_SectionA);
                // In the swapped case, the value handed to PlaceFramePatternBar as _ReferencePyr
                // is 2 instead of the lookup's value.
                _GomCarPyr =2;
            }

            //Common attibutes
            _NewRebar.StartHook.SetZ(_OffsetFromRectFormBar);
            // Unlike BuildBeamClosedStirrup, both hooks get the offset as Z whatever their index.
            _NewRebar.EndHook.SetZ(_OffsetFromRectFormBar);

            _NewRebar.SetBendRadius(UnitScale * _Bar.Width);
            _NewRebar.SetDiameter(UnitScale * _Bar.Radius);
            _NewRebar.SetShapeCode(_RebarShapeName);

            // The flip negates entry [1]. PlaceFramePatternBar acts on it only if entry [0] is not
            // -1.
            if (_bFlipped) _RebarDims[1] = -_RebarDims[1];

            //Create rebar according to shape
            PlaceFramePatternBar(ref _Bar, ref _NewRebar, _RebarDims,
                _GomCarPyr, _bUsePoorQualityKickOffBars);

            return _NewRebar;
        }

        #endregion

        /// <summary>
        /// Arrays all edge bars in the section with a pitch
        /// </summary>
        /// <param name="_NewRebar"></param>
        /// <param name="_Array"></param>
        /// <returns></returns>
        public bool AppendBarGroupsSpatial(RebarShape2 _NewRebar, ProfilePoint[][][] _Array)
        {
            //Rebar start position in global coordinate system
            double dX = 0;
            // dY and dZ are read from the single anchor when the first bar is placed, and are
            // reused unchanged for every later bar.
            double dY = 0;
            double dZ = 0;

            // count is the index of the next point group. Each added position at index count
            // receives a copy of point group 0, so positions and point groups stay paired.
            int count = 0;

            //Go over all edge bars
            for (int dir = 0; dir < _Array.GetLength(0); dir++)
            {
                // The loops walk direction, then face, then step. A null face array is skipped.
                for (int face = 0; face < _Array[dir].GetLength(0); face++)
                {
                    if (_Array[dir][face] != null)
                    {
                        for (int step = 0; step < _Array[dir][face].GetLength(0); step++)
                        {
                            // Each ProfilePoint supplies X as the start, Kind as the number of
                            // bars and Z as the pitch. X 0.1, Kind 3 and Z 0.2 place bars at 0.1,
                            // 0.3 and 0.5.
                            dX = 1.0 * _Array[dir][face][step].X;
                            for (int arrayStep = 0; arrayStep < _Array[dir][face][step].Kind; arrayStep++)
                            {
                                // Only the first bar, while the shape still holds its single
                                // anchor, overwrites that anchor with the new X and keeps its Y
                                // and Z. A shape starting with more than one position leaves dY
                                // and dZ at zero.
                                if (_NewRebar.AsReadOnlyPositions().Count == 1 && arrayStep == 0)
                                {
                                    dY = _NewRebar.Positions[0].GetY();
                                    dZ = _NewRebar.Positions[0].GetZ();
                                    _NewRebar.Positions[0] = new RobotPoint(dX, dY, dZ);
                                    count++;
                                }
                                else
                                {
                                    // Every other bar appends a position and copies point group 0
                                    // into the slot at count, so all bars share the first bar's
                                    // shape.
                                    _NewRebar.Positions.Add(new RobotPoint(dX, dY, dZ));
                                    _NewRebar.SetPointGroup(count, _NewRebar.GetPointGroup(0));
                                    count++;
                                }
                                dX += 1.0 * _Array[dir][face][step].Z;
                            }
                        }
                    }
                }
            }
            // Returns true in every case; an empty array simply adds nothing.
            return true;
        }

        /// <summary>
        /// Arrays bars that form the inside of the rebar cage with a pitch
        /// </summary>
        /// <param name="_NewRebar"></param>
        /// <param name="_Array"></param>
        /// <param name="bFlipped"></param>
        /// <returns></returns>
        public bool AppendBarGroupsByRow(RebarShape2 _NewRebar
            , ProfilePoint[][] _Array, bool bFlipped)
        {
            // Uses the same position and point-group pairing as AppendBarGroupsSpatial, over a
            // two-level array.
            int count = 0;

            //Rebar start position in local coordinate system
            double dX = 0;
            double dY = 0;
            double dZ = 0;

            //Correctly display corner rebar
            for (int edgeDist = 0; edgeDist < _Array.GetLength(0); edgeDist++)
            {
                // Null rows are skipped, so they add no bars and do not advance count.
                if (_Array[edgeDist] != null)
                {
                    for (int offset = 0; offset < _Array[edgeDist].GetLength(0); offset++)
                    {
                        //ARRAY IN Y
                        if (bFlipped)
                            dX = -1.0 * m_Start.GetZ() + 1.0 * _Array[edgeDist][offset].X;
                        else
                            dX = 1.0 * _Array[edgeDist][offset].X;
                        // Each row starts at its X, or at X minus start Z when flipped. With start
                        // Z 1.0 and X 0.2, the flipped start is -0.8. The row then adds Kind bars
                        // spaced by the row's Z.
                        for (int i = 0; i < _Array[edgeDist][offset].Kind; i++)
                        {
                            // The first bar of the first row overwrites the single anchor and
                            // captures its Y and Z for every later bar.
                            if (_NewRebar.AsReadOnlyPositions().Count == 1 && i == 0)
                            {
                                dY = _NewRebar.Positions[0].GetY();
                                dZ = _NewRebar.Positions[0].GetZ();
                                _NewRebar.Positions[0] = new RobotPoint(dX, dY, dZ);
                                count++;
                            }
                            else
                            {
                                _NewRebar.Positions.Add(new RobotPoint(dX, dY, dZ));
                                _NewRebar.SetPointGroup(count, _NewRebar.GetPointGroup(0));
                                count++;
                            }
                            dX += 1.0 * _Array[edgeDist][offset].Z;
                        }
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Arrays bars that form the inside of the rebar cage with a pitch (Overloaded method for detailed rebar builder)
        /// </summary>
        /// <param name="_NewRebar"></param>
        /// <param name="_Array"></param>
        /// <param name="bFlipped"></param>
        /// <returns></returns>
        public bool AppendBarGroupsByList(RebarShape2 _NewRebar
            , ProfilePoint[] _Array, bool bFlipped)
        {
            // Same as AppendBarGroupsByRow with a single row list.
            int count = 0;

            //Rebar start position in local coordinate system
            double dX = 0;
            double dY = 0;
            double dZ = 0;

            //Correctly display corner rebar
            if (_Array != null)
            {
                // A null list adds nothing, and the method still returns true.
                for (int offset = 0; offset < _Array.GetLength(0); offset++)
                {
                    //ARRAY IN Y
                    if (bFlipped)
                        dX = -1.0 * m_Start.GetZ() + 1.0 * _Array[offset].X;
                    else
                        dX = 1.0 * _Array[offset].X;
                    // Kind bars per entry, each shifted by the entry's Z from the previous one.
                    for (int i = 0; i < _Array[offset].Kind; i++)
                    {
                        if (_NewRebar.AsReadOnlyPositions().Count == 1 && i == 0)
                        {
                            dY = _NewRebar.Positions[0].GetY();
                            dZ = _NewRebar.Positions[0].GetZ();
                            _NewRebar.Positions[0] = new RobotPoint(dX, dY, dZ);
                            count++;
                        }
                        else
                        {
                            _NewRebar.Positions.Add(new RobotPoint(dX, dY, dZ));
                            _NewRebar.SetPointGroup(count, _NewRebar.GetPointGroup(0));
                            count++;
                        }
                        dX += 1.0 * _Array[offset].Z;
                    }
                }
            }
            // Always true.
            return true;
        }

        /// <summary>
        /// Arrays bars that form the outside of the rebar cage with a pitch
        /// </summary>
        /// <param name="_Bar"></param>
        /// <param name="_NewRebar"></param>
        /// <param name="_Array"></param>
        /// <param name="_Path"></param>
        /// <returns></returns>
        public bool AddSegmentPointsAlongDirection(PointPattern _Bar, RebarShape2 _NewRebar
            , ProfilePoint[] _Array, double[] _Path)
        {
            // Places rows of bars starting from the pattern's first global point. X shifts each
            // row along one global axis, and Z spaces the bars within the row along _Path. Each
            // point is moved into the local frame with m_Transform.
            int count = 0;

            if (_Array != null)
            {
                // Positions must hold at least one entry for this read. The value is replaced
                // before it is used in each row.
                double[] _TrPt = _NewRebar.AsReadOnlyPositions()[0].ToArray();
                for (int offset = 0; offset < _Array.GetLength(0); offset++)
                {
                    //Set global point based on the data
                    double[] _Pt = REX.Common.Geometry.REXGeomUtilityBase.GetXYZ(_Bar.Points, 0);

                    // The axis is found by exact comparison of the unit path with ±1. Path (0,2,0)
                    // becomes (0,1,0), so X is added to global y. Any diagonal path, such as
                    // (1,1,0), adds X to global z. X is added without the path's sign.
                    double[] _Dir = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(_Path);
                    if (Math.Abs(_Dir[0]) == 1)
                        _Pt[0] += _Array[offset].X;
                    else if (Math.Abs(_Dir[1]) == 1)
                        _Pt[1] += _Array[offset].X;
                    else
                        _Pt[2] += _Array[offset].X;

                    // The in-row step is the unit path scaled by Z and stays in global coordinates
                    // until each point is transformed.
                    double[] _Push = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(_Path);
                    _Push = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_Push, _Array[offset].Z);
                    // Every row restarts from the pattern's first point. Rows differ only by their
                    // X shift.
                    _TrPt = _Pt;
                    for (int i = 0; i < _Array[offset].Kind; i++)
                    {
                        // Each bar is converted to local separately, so the transform applies to
                        // the absolute point, not to the step.
                        double[] _LocalPt = REX.Common.Geometry.REXGeomUtilityBase.TransformSinglePt2Local(_TrPt, m_Transform);
                        if (_NewRebar.AsReadOnlyPositions().Count == 1 && i == 0)
                        {
                            _NewRebar.Positions[0] = new RobotPoint(_LocalPt[0],
                                _LocalPt[1],
                                _LocalPt[2]);
                            count++;
                        }
                        else
                        {
                            _NewRebar.Positions.Add(new RobotPoint(_LocalPt[0],
                                _LocalPt[1],
                                _LocalPt[2]));
                            _NewRebar.SetPointGroup(count, _NewRebar.GetPointGroup(0));
                            count++;
                        }

                        _TrPt = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(_TrPt, _Push);
                    }
                }
                return true;
            }
            // A null array adds nothing and returns false, unlike the Append methods.
            return false;
        }
        /// <summary>
        /// Chains rows along the pattern's NormalVector in local coordinates. Only the first row
        /// starts at the pattern's first point; X is not read. With rows (Kind 2, Z 0.1) and (Kind
        /// 2, Z 0.2), bars land at 0, 0.1, 0.2 and 0.4 along the normal.
        /// </summary>
        public bool AddSegmentPointsAlongX(PointPattern _Bar, RebarShape2 _NewRebar
            , ProfilePoint[] _Array)
        {
            int count = 0;

            if (_Array != null)
            {
                double[] _TrPt = _NewRebar.AsReadOnlyPositions()[0].ToArray();
                double[] _Pt = REX.Common.Geometry.REXGeomUtilityBase.GetXYZ(_Bar.Points, 0);

                // The normal is normalised and then moved into the local frame, so each step is a
                // local vector scaled by Z.
                double[] _Dir = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(_Bar.NormalVector);
                _Dir = REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(_Dir, m_Transform);

                for (int offset = 0; offset < _Array.GetLength(0); offset++)
                {
                    double[] _Push = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_Dir, _Array[offset].Z);
                    // Later rows continue from the point after the previous row's last bar. Each
                    // row changes only the pitch.
                    if (offset == 0)
                    {
                        //Set global position of the first bar in array
                        _TrPt = REX.Common.Geometry.REXGeomUtilityBase.TransformSinglePt2Local(_Pt, m_Transform);
                    }
                    for (int i = 0; i < _Array[offset].Kind; i++)
                    {
                        if (_NewRebar.AsReadOnlyPositions().Count == 1 && i == 0)
                        {
                            _NewRebar.Positions[0] = new RobotPoint(_TrPt[0],
                                _TrPt[1],
                                _TrPt[2]);
                            count++;
                        }
                        else
                        {
                            _NewRebar.Positions.Add(new RobotPoint(_TrPt[0],
                                _TrPt[1],
                                _TrPt[2]));
                            _NewRebar.SetPointGroup(count, _NewRebar.GetPointGroup(0));
                            count++;
                        }
                        // After the last bar, _TrPt has already moved one more pitch, and that is
                        // where the next row starts.
                        _TrPt = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(_TrPt, _Push);
                    }
                }
                return true;
            }
            return false;
        }
        /// <summary>
        /// Follows the same row scheme as AddSegmentPointsAlongDirection, but reads the first point
        /// of PrimaryCurve, applies X with the path's sign, and transforms the step vector rather
        /// than each stepped point.
        /// </summary>
        public bool AddSegmentPointsAlongDirectionOffset(GeometryState _GenRnf, RebarShape2 _NewRebar
            , ProfilePoint[] _Array, double[] _Path)
        {
            int count = 0;

            if (_Array != null)
            {
                double[] _TrPt = _NewRebar.AsReadOnlyPositions()[0].ToArray();
                for (int offset = 0; offset < _Array.GetLength(0); offset++)
                {
                    //Set global point based on the data
                    double[] _Pt = REX.Common.Geometry.REXGeomUtilityBase.GetXYZ(_GenRnf.PrimaryCurve, 0);

                    double[] _Dir = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(_Path);
                    // The sign counts here: path (0,-1,0) with X 0.3 lowers global y by 0.3,
                    // whereas the unsigned variant would raise it.
                    if (Math.Abs(_Dir[0]) == 1)
                        _Pt[0] += _Dir[0] * _Array[offset].X;
                    else if (Math.Abs(_Dir[1]) == 1)
                        _Pt[1] += _Dir[1] * _Array[offset].X;
                    else
                        _Pt[2] += _Dir[2] * _Array[offset].X;

                    double[] _Push = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(_Path);
                    // The unit path is moved into the local frame before scaling by Z. The
                    // stepping then happens entirely in local coordinates.
                    _Push = REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(_Push, m_Transform);
                    _Push = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_Push, _Array[offset].Z);

                    // Each row restarts from its shifted first point, converted to local once.
                    _TrPt = REX.Common.Geometry.REXGeomUtilityBase.TransformSinglePt2Local(_Pt, m_Transform);
                    for (int i = 0; i < _Array[offset].Kind; i++)
                    {
                        if (_NewRebar.AsReadOnlyPositions().Count == 1 && i == 0)
                        {
                            _NewRebar.Positions[0] = new RobotPoint(_TrPt[0],
                                _TrPt[1],
                                _TrPt[2]);
                            count++;
                        }
                        else
                        {
                            _NewRebar.Positions.Add(new RobotPoint(_TrPt[0],
                                _TrPt[1],
                                _TrPt[2]));
                            _NewRebar.SetPointGroup(count, _NewRebar.GetPointGroup(0));
                            count++;
                        }

                        _TrPt = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(_TrPt, _Push);
                    }
                }
                return true;
            }
            return false;
        }
        /// <summary>
        /// Same chaining as AddSegmentPointsAlongX. Rows continue from each other starting at the
        /// first PrimaryCurve point, stepping along the local direction of ControlPolygon.
        /// </summary>
        public bool AddSegmentPointsAlongS(GeometryState _GenRnf, RebarShape2 _NewRebar
            , ProfilePoint[] _Array)
        {
            int count = 0;

            if (_Array != null)
            {
                double[] _TrPt = _NewRebar.AsReadOnlyPositions()[0].ToArray();
                double[] _Pt = REX.Common.Geometry.REXGeomUtilityBase.GetXYZ(_GenRnf.PrimaryCurve, 0);

                // ControlPolygon is normalised and moved into the local frame once, before the
                // rows.
                double[] _Dir = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(_GenRnf.ControlPolygon);
                _Dir = REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(_Dir, m_Transform);

                for (int offset = 0; offset < _Array.GetLength(0); offset++)
                {
                    double[] _Push = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_Dir, _Array[offset].Z);
                    // Only the first row resets the start. Later rows start one pitch after the
                    // previous row's last bar.
                    if (offset == 0)
                    {
                        //Set global position of the first bar in array
                        _TrPt = REX.Common.Geometry.REXGeomUtilityBase.TransformSinglePt2Local(_Pt, m_Transform);
                    }
                    for (int i = 0; i < _Array[offset].Kind; i++)
                    {
                        if (_NewRebar.AsReadOnlyPositions().Count == 1 && i == 0)
                        {
                            _NewRebar.Positions[0] = new RobotPoint(_TrPt[0],
                                _TrPt[1],
                                _TrPt[2]);
                            count++;
                        }
                        else
                        {
                            _NewRebar.Positions.Add(new RobotPoint(_TrPt[0],
                                _TrPt[1],
                                _TrPt[2]));
                            _NewRebar.SetPointGroup(count, _NewRebar.GetPointGroup(0));
                            count++;
                        }
                        _TrPt = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(_TrPt, _Push);
                    }
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// Starts from the existing anchor, which is already local, rather than from a pattern
        /// point. It shifts by the first row's X along _Path and then chains all rows. With anchor
        /// (0,0,0), a path along local x, X 0.1, Kind 2 and Z 0.2, bars land at 0.1 and 0.3.
        /// </summary>
        public bool AddBendSegmentPoints(RebarShape2 _NewRebar
            , ProfilePoint[] _Array, double[] _Path)
        {
            int count = 0;

            if (_Array != null)
            {
                double[] _TrPt = _NewRebar.AsReadOnlyPositions()[0].ToArray();

                for (int offset = 0; offset < _Array.GetLength(0); offset++)
                {
                    //For the first group set the offset
                    if (offset == 0)
                    {
                        // The path is scaled by X before it is moved into the local frame and
                        // added to the anchor.
                        double[] _Dir = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(_Path);
                        _Dir = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_Dir, _Array[offset].X);
                        _Dir = REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(_Dir, m_Transform);

                        // Re-read while the anchor is still unchanged, because no position has
                        // been written yet for the first row.
                        _TrPt = _NewRebar.AsReadOnlyPositions()[0].ToArray();
                        _TrPt = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(_TrPt, _Dir);
                    }

                    // Each row's pitch is scaled first and transformed after; later rows continue
                    // from where the previous one stopped.
                    double[] _Push = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(_Path);
                    _Push = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_Push, _Array[offset].Z);
                    _Push = REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(_Push, m_Transform);

                    for (int i = 0; i < _Array[offset].Kind; i++)
                    {
                        if (_NewRebar.AsReadOnlyPositions().Count == 1 && i == 0)
                        {
                            _NewRebar.Positions[0] = new RobotPoint(_TrPt[0],
                                _TrPt[1],
                                _TrPt[2]);
                            count++;
                        }
                        else
                        {
                            _NewRebar.Positions.Add(new RobotPoint(_TrPt[0],
                                _TrPt[1],
                                _TrPt[2]));
                            _NewRebar.SetPointGroup(count, _NewRebar.GetPointGroup(0));
                            count++;
                        }

                        _TrPt = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(_TrPt, _Push);
                    }
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// Determines the bar dimensions from array
        /// </summary>
        /// <param name="_DimLine"></param>
        /// <param name="_BarCoor"></param>
        /// <param name="_EdgeDist"></param>
        /// <param name="_EdgeRot"></param>
        /// <param name="_SortedArgs"></param>
        /// <param name="_EdgeLine"></param>
        public bool ComputeSpanDistances(int _DimLine, double[] _BarCoor, double[] _EdgeDist, double[] _EdgeRot, int _SortedArgs, int _EdgeLine, out double dA, out double dB
            , out List<double> _ArrayDist, out List<double> _EdgeRotation)
        {
            // The lists and both lengths start empty or zero, so a false return still leaves
            // defined outputs.
            _ArrayDist = new List<double>();
            _EdgeRotation = new List<double>();
            dA = 0;
            dB = 0;

            if (_DimLine > 0)
            {
                // Gaps between consecutive edge distances: _EdgeDist {0, 0.2, 0.5} with _DimLine 2
                // gives {0.2, 0.3}. _EdgeDist therefore needs _DimLine+1 entries.
                for (int i = 0; i < _DimLine; i++)
                    _ArrayDist.Add(1.0 * (_EdgeDist[i + 1] - _EdgeDist[i]));
                // Copies _DimLine+1 rotations unchanged.
                for (int i = 0; i < _DimLine + 1; i++)
                    _EdgeRotation.Add(1.0 * _EdgeRot[i]);

                // The segment index is the smaller of the two arguments. _BarCoor must hold points
                // up to index _Line+2.
                int _Line = System.Math.Min(_SortedArgs, _EdgeLine);
                double[] _PtA;
                _PtA = m_AngleMath.Subtract(m_VectorOps.GetPoint(_BarCoor, _Line),
                    m_VectorOps.GetPoint(_BarCoor, _Line + 1));
                // dB is the length between points _Line and _Line+1, and dA the length of the next
                // segment.
                dB = m_AngleMath.Magnitude(_PtA);
                _PtA = m_AngleMath.Subtract(m_VectorOps.GetPoint(_BarCoor, _Line + 1),
                    m_VectorOps.GetPoint(_BarCoor, _Line + 2));
                dA = m_AngleMath.Magnitude(_PtA);
                return true;
            }
            // _DimLine of zero or below returns false with empty lists and zero lengths.
            return false;
        }

        /// <summary>
        /// Determines rebar dimensions and angles
        /// </summary>
        /// <param name="_Angle"></param>
        /// <param name="_RotAngle"></param>
        /// <param name="_NameAngle"></param>
        /// <param name="dLength"></param>
        /// <param name="_DimValue"></param>
        /// <param name="_DimAngle"></param>
        /// <param name="_DimLength"></param>
        /// <param name="flag"></param>
        /// <returns></returns>
        public bool ComputeSectionPropertiesA(double _Angle, double _RotAngle, double _NameAngle, double dLength, double _DimValue,
          double _DimAngle, double[] _DimLength, bool flag, double dMainBarD
          , double _OffsetFromBarCent, out double _dA, out double _dB, out double _dC, out double _dD, out double _dE, out double _dF, out double _dG, out double _dH)
        {
            // C copies _NameAngle, A copies _Angle, B is A plus dLength and H is the offset; for
            // example, A 0.1 and dLength 0.4 give B 0.5.
            _dC = _NameAngle;
            _dA = _Angle;
            _dB = _dA + dLength;
            _dH = 1.0 * _OffsetFromBarCent;

            // With flag set, D is twice the main bar diameter and G is D minus 2H. For 0.02 and H
            // 0.005, D is 0.04 and G is 0.03; E and F are 0.
            if (flag)
            {
                _dD = 2 * dMainBarD;
                _dG = _dD - 2.0 * _dH;
                _dF = 0;
                _dE = 0;
            }
            else
            {
                double[] _TempArray1 = new double[3];
                double[] _TempArray2 = new double[3];
                double[] _TempArray3 = new double[3];
                // Without flag, E is the distance between the points CopyPoint reads at indices 1
                // and 2 of _DimLength, and F the distance between indices 2 and 3; D and G are 0.
                m_VectorOps.CopyPoint(_TempArray2, 1, _DimLength, 1);
                m_VectorOps.CopyPoint(_TempArray3, 1, _DimLength, 2);
                _TempArray1 = m_AngleMath.Subtract(_TempArray2, _TempArray3);
                _dE = m_AngleMath.Magnitude(_TempArray1);
                m_VectorOps.CopyPoint(_TempArray2, 1, _DimLength, 3);
                _TempArray1 = m_AngleMath.Subtract(_TempArray3, _TempArray2);
                _dF = m_AngleMath.Magnitude(_TempArray1);
                _dD = 0;
                _dG = 0;
            }
            return true;
        }
        public bool ComputeSectionPropertiesB(double _Angle, double _RotAngle, double _NameAngle, double dLength, double _DimValue,
          double _DimAngle, double[] _DimLength, bool flag, double dMainBarD
          , double _OffsetFromBarCent, out double _dA, out double _dB, out double _dC, out double _dD, out double _dE, out double _dF, out double _dG, out double _dH)
        {
            // Computes the same outputs as ComputeSectionPropertiesA with the same formulas, the
            // extra 1.0 factors included.
            _dC = 1.0 * _NameAngle;
            _dA = 1.0 * _Angle;
            _dB = _dA + 1.0 * dLength;
            _dH = 1.0 * _OffsetFromBarCent;

            if (flag)
            {
                _dD = 2.0 * dMainBarD;
                _dG = _dD - 2.0 * _dH;
                _dF = 0;
                _dE = 0;
            }
            else
            {
                double[] _TempArray1 = new double[3];
                double[] _TempArray2 = new double[3];
                double[] _TempArray3 = new double[3];
                m_VectorOps.CopyPoint(_TempArray2, 1, _DimLength, 1);
                m_VectorOps.CopyPoint(_TempArray3, 1, _DimLength, 2);
                _TempArray1 = m_AngleMath.Subtract(_TempArray2, _TempArray3);
                _dE = 1.0 * m_AngleMath.Magnitude(_TempArray1);
                m_VectorOps.CopyPoint(_TempArray2, 1, _DimLength, 3);
                _TempArray1 = m_AngleMath.Subtract(_TempArray3, _TempArray2);
                _dF = 1.0 * m_AngleMath.Magnitude(_TempArray1);
                _dD = 0;
                _dG = 0;
            }
            return true;
        }

        /// <summary>
        /// Writes the dimensions of the line in the parameters of the rebar
        /// </summary>
        /// <param name="_GomCarPyr"></param>
        /// <param name="_Bar"></param>
        /// <param name="_ActiveRebar"></param>
        /// <param name="_a"></param>
        /// <param name="_b"></param>
        /// <param name="_d"></param>
        /// <param name="reverse"></param>
        /// <returns></returns>
        private bool AddPatternDimensions(int[] _GomCarPyr, ref PointPattern _Bar
            , ref RebarShape2 _ActiveRebar, double _a, double _b, double _d, bool reverse)
        {
            // Writes one attribute per pattern code, named A, B, C and so on by incrementing a
            // char and labelled "m". A null or empty pattern adds nothing and returns false.
            if (_GomCarPyr != null && _GomCarPyr.GetLength(0) > 0)
            {
                // Names follow the order of the pattern, so the first code always yields A even
                // when it is an offset code.
                char _flag = 'A';
                for (int i = 0; i < _GomCarPyr.GetLength(0); i++)
                {
                    LabeledValue _BarDim = new LabeledValue();
                    _BarDim.SetLabel("m");
                    _BarDim.SetName("" + _flag);

                    //Check if the length calculated using the template
                    //or by using the edge parameter
                    if (_GomCarPyr[i] < 100)
                    {
                        // A code below 100 is a segment index. With reverse set, it is mirrored as
                        // StyleIndex minus the code minus 2; StyleIndex 5 and code 0 read segment
                        // 3.
                        if (!reverse)
                            _BarDim.SetValue(1.0 * GetPatternSegmentLength(_Bar, _GomCarPyr[i]));
                        else _BarDim.SetValue(1.0 * GetPatternSegmentLength(_Bar, _Bar.StyleIndex - _GomCarPyr[i] - 2));
                    }
                    else if (_GomCarPyr[i] == 100)
                    {
                        // Code 100 is an offset: half of d plus Radius, plus a (or plus b when
                        // reversed). With d 0.03, Radius 0.02 and a 0.5, the value is 0.525.
                        if (!reverse)
                            _BarDim.SetValue(0.5 * (_d + _Bar.Radius) + _a);
                        else
                            _BarDim.SetValue(0.5 * (_d + _Bar.Radius) + _b);
                    }
                    else if (_GomCarPyr[i] == 101)
                    {
                        // Code 101 mirrors code 100 with a and b swapped.
                        if (!reverse)
                            _BarDim.SetValue(0.5 * (_d + _Bar.Radius) + _b);
                        else
                            _BarDim.SetValue(0.5 * (_d + _Bar.Radius) + _a);
                    }
                    else if (_GomCarPyr[i] == 110)
                    {
                        // Code 110 uses the horizontal distance between pattern points 1 and 4.
                        _BarDim.SetValue(GetPlanDistance(_Bar));
                    }

                    // Codes of 100 and above other than 100, 101 and 110 still add a named
                    // attribute, but without any SetValue call.
                    _ActiveRebar.Attributes.Add(_BarDim);
                    _flag++;
                }
                return true;
            }
            return false;
        }
        /// <summary>
        /// Same naming scheme as AddPatternDimensions for GeometryState bars. Codes 100 and 101
        /// give the same value here, and no reverse option exists.
        /// </summary>
        private bool AddGeometryDimensions(int[] _Dim, ref GeometryState _Bar
            , ref RebarShape2 _ActiveRebar, double _a, double _b)
        {
            if (_Dim != null && _Dim.GetLength(0) > 0)
            {
                char _flag = 'A';
                for (int i = 0; i < _Dim.GetLength(0); i++)
                {
                    LabeledValue _BarDim = new LabeledValue();
                    _BarDim.SetLabel("m");
                    _BarDim.SetName("" + _flag);

                    //Dim<100 length is calculated from parameters for dimension
                    //Dim>=100 length is offset
                    if (_Dim[i] < 100)
                    {
                        // Segment lengths from GetBarSegmentLength already include OriginX.
                        _BarDim.SetValue(1.0 * GetBarSegmentLength(ref _Bar, _Dim[i]));
                    }
                    else if (_Dim[i] == 100 || _Dim[i] == 101)
                    {
                        // Half of b plus OriginX, plus a. With the arguments the callers pass,
                        // that is half of cover plus diameter, plus the offset: cover 0.04,
                        // OriginX 0.02 and offset 0.1 give 0.13.
                        _BarDim.SetValue(0.5 * (_b + _Bar.OriginX) + _a);
                    }
                    _ActiveRebar.Attributes.Add(_BarDim);

                    _flag++;
                }
                return true;
            }
            return false;
        }
        /// <summary>
        /// Writes the values as given, named A, B and so on with label "m". An empty array adds
        /// nothing and returns false.
        /// </summary>
        private bool AddDimensionValues(double[] _Dim, ref GeometryState _Bar, ref RebarShape2 _ActiveRebar)
        {
            if (_Dim.GetLength(0) > 0)
            {
                char _flag = 'A';
                for (int i = 0; i < _Dim.GetLength(0); i++)
                {
                    LabeledValue _BarDim = new LabeledValue();
                    _BarDim.SetLabel("m");
                    _BarDim.SetName("" + _flag);
                    // No conversion or lookup: the calculator's numbers become the attribute
                    // values directly.
                    _BarDim.SetValue(_Dim[i]);

                    _ActiveRebar.Attributes.Add(_BarDim);

                    _flag++;
                }
                return true;
            }
            return false;
        }
        /// <summary>
        /// The length of the segment between the points CopyPoint reads at _Dimension+1 and
        /// _Dimension+2. Unlike GetBarSegmentLength, no diameter is added.
        /// </summary>
        private double GetPatternSegmentLength(PointPattern _Bar, int _Dimension)
        {
            double[] _TempArray1 = new double[3];
            double[] _TempArray2 = new double[3];
            m_VectorOps.CopyPoint(_TempArray1, 1, _Bar.Points, _Dimension + 1);
            m_VectorOps.CopyPoint(_TempArray2, 1, _Bar.Points, _Dimension + 2);
            double[] _TempArray3 = m_AngleMath.Subtract(_TempArray1, _TempArray2);
            double _DimLength = m_AngleMath.Magnitude(_TempArray3);
            return _DimLength;
        }
        /// <summary>
        /// The length of one curve segment plus OriginX.
        /// </summary>
        private double GetBarSegmentLength(ref GeometryState _Bar, int _Dimension)
        {
            double[] _TempArray1 = new double[3];
            double[] _TempArray2 = new double[3];
            // A six-value curve (two points) always measures indices 1 and 2, whatever _Dimension
            // asks for.
            if (_Bar.PrimaryCurve.GetLength(0) == 6)
            {
                m_VectorOps.CopyPoint(_TempArray1, 1, _Bar.PrimaryCurve, 1);
                m_VectorOps.CopyPoint(_TempArray2, 1, _Bar.PrimaryCurve, 2);
            }
            else
            {
                m_VectorOps.CopyPoint(_TempArray1, 1, _Bar.PrimaryCurve, _Dimension + 1);
                m_VectorOps.CopyPoint(_TempArray2, 1, _Bar.PrimaryCurve, _Dimension + 2);
            }
            double[] _TempArray3 = m_AngleMath.Subtract(_TempArray1, _TempArray2);
            // A segment of 1.2 with OriginX 0.02 gives 1.22.
            double _DimLength = m_AngleMath.Magnitude(_TempArray3) + _Bar.OriginX;
            return _DimLength;
        }
        /// <summary>
        /// Distance between pattern points 1 and 4 after their z values are zeroed, i.e. in plan.
        /// (0,0,3) and (3,4,7) give 5.
        /// </summary>
        private double GetPlanDistance(PointPattern _Bar)
        {
            double[] _TempArray1 = m_VectorOps.GetPoint(_Bar.Points, 1);
            _TempArray1[2] = 0;
            double[] _TempArray2 = m_VectorOps.GetPoint(_Bar.Points, 4);
            _TempArray2[2] = 0;
            double[] _TempArray3 = m_AngleMath.Subtract(_TempArray1, _TempArray2);
            double _DimLength = m_AngleMath.Magnitude(_TempArray3);
            return _DimLength;
        }
        /// <summary>
        /// Creates rebar according to shape and rebar orientation
        /// </summary>
        /// <param name="_Bar"></param>
        /// <param name="_ActiveRebar"></param>
        /// <param name="_dRotAnlges"></param>
        /// <param name="_ReferencePyr"></param>
        /// <returns></returns>
        private bool PlaceBar(ref GeometryState _Bar, ref RebarShape2 _ActiveRebar, double[] _dRotAnlges
            , int _ReferencePyr, bool _Flag)
        {
            // Replaces point group 0 with all of PrimaryCurve in local coordinates. The anchor
            // then starts at the first of those points.
            _ActiveRebar.SetPointGroup(0, ToLocalPoints(_Bar.PrimaryCurve));
            // The anchor is a RobotPoint built from the first local point. The offsets below are
            // applied to it, not to the point group.
            RobotPoint _ActiveAnchorPoint = new RobotPoint(_ActiveRebar.GetPointGroup(0)[0]);

            // Only valid bars derive their axes from the curve, which then needs at least five
            // points. Invalid bars keep the axes their caller set.
            if (_Bar.IsValid)
            {
                // Y is the normalised direction from point 2 to point 3.
                double[] _CrossProduct = m_AngleMath.Subtract(_ActiveRebar.GetPointGroup(0)[3].ToArray(),
                    _ActiveRebar.GetPointGroup(0)[2].ToArray());
                _CrossProduct = m_AngleMath.Normalize(_CrossProduct);
                _ActiveRebar.SetDirectionY(new RobotPoint(_CrossProduct[0], _CrossProduct[1], _CrossProduct[2]));

                // Z is the normalised direction from point 4 to point 3.
                _CrossProduct = m_AngleMath.Subtract(_ActiveRebar.GetPointGroup(0)[3].ToArray(),
                    _ActiveRebar.GetPointGroup(0)[4].ToArray());
                _CrossProduct = m_AngleMath.Normalize(_CrossProduct);
                _ActiveRebar.SetDirectionZ(new RobotPoint(_CrossProduct[0], _CrossProduct[1], _CrossProduct[2]));

                // X is MultiplyVector applied to Y and Z, without a separate normalisation here.
                double[] _DotProduct = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_ActiveRebar.GetDirectionY().ToArray(), _ActiveRebar.GetDirectionZ().ToArray());
                _ActiveRebar.SetDirectionX(new RobotPoint(_DotProduct[0], _DotProduct[1], _DotProduct[2]));
            }

            //Rebar local coordinate system adjustement
            if (_dRotAnlges[0] == -1)
            {
                // The flips negate components in place on the points the getters return, with no
                // setter call. Entry [0] equal to exactly -1 reverses Y and X, and entry [1]
                // reverses Z and X. The two tests are independent. Negating two axes together
                // keeps their handedness, which reversing one alone would not.
                RobotPoint _ActiveVec = _ActiveRebar.GetDirectionY();
                _ActiveVec.SetX(_ActiveVec.GetX() * -1.0);
                _ActiveVec.SetY(_ActiveVec.GetY() * -1.0);
                _ActiveVec.SetZ(_ActiveVec.GetZ() * -1.0);
                _ActiveVec = _ActiveRebar.GetDirectionX();
                _ActiveVec.SetX(_ActiveVec.GetX() * -1.0);
                _ActiveVec.SetY(_ActiveVec.GetY() * -1.0);
                _ActiveVec.SetZ(_ActiveVec.GetZ() * -1.0);
            }
            if (_dRotAnlges[1] == -1)
            {
                RobotPoint _ActiveVec = _ActiveRebar.GetDirectionZ();
                _ActiveVec.SetX(_ActiveVec.GetX() * -1.0);
                _ActiveVec.SetY(_ActiveVec.GetY() * -1.0);
                _ActiveVec.SetZ(_ActiveVec.GetZ() * -1.0);
                _ActiveVec = _ActiveRebar.GetDirectionX();
                _ActiveVec.SetX(_ActiveVec.GetX() * -1.0);
                _ActiveVec.SetY(_ActiveVec.GetY() * -1.0);
                _ActiveVec.SetZ(_ActiveVec.GetZ() * -1.0);
            }
            // The point count picks the anchor offset rule below.
            int _NumPoints = _ActiveRebar.GetPointGroup(0).Count;
            // The offset applies only when GetShapeCode2 is non-empty, so callers set the shape
            // code before placement.
            if (_ActiveRebar.GetShapeCode2() != "")
            {
                double[] _Vecx = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(_ActiveRebar.GetDirectionX().ToArray());
                double[] _Vecy = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(_ActiveRebar.GetDirectionY().ToArray());
                double[] _Vecz = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(_ActiveRebar.GetDirectionZ().ToArray());

                //offset in case of stirrup and tie
                if (_NumPoints == 3 || _NumPoints == 4 || _NumPoints == 5)
                {
                    // With three to five points, the anchor moves half of OriginX along each of X,
                    // Y and Z; for 0.02, that is 0.01 along each.
                    _Vecx[0] *= 0.5 * _Bar.OriginX;
                    _Vecx[1] *= 0.5 * _Bar.OriginX;
                    _Vecx[2] *= 0.5 * _Bar.OriginX;
                    _Vecy[0] *= 0.5 * _Bar.OriginX;
                    _Vecy[1] *= 0.5 * _Bar.OriginX;
                    _Vecy[2] *= 0.5 * _Bar.OriginX;
                    _Vecz[0] *= 0.5 * _Bar.OriginX;
                    _Vecz[1] *= 0.5 * _Bar.OriginX;
                    _Vecz[2] *= 0.5 * _Bar.OriginX;
                }
                else
                {
                    // Any other count moves the anchor -0.5 OriginX along Y, +0.5 OriginX along Z
                    // and not along X.
                    _Vecx[0] *= 0.0;
                    _Vecx[1] *= 0.0;
                    _Vecx[2] *= 0.0;
                    _Vecy[0] *= -0.5 * _Bar.OriginX;
                    _Vecy[1] *= -0.5 * _Bar.OriginX;
                    _Vecy[2] *= -0.5 * _Bar.OriginX;
                    _Vecz[0] *= 0.5 * _Bar.OriginX;
                    _Vecz[1] *= 0.5 * _Bar.OriginX;
                    _Vecz[2] *= 0.5 * _Bar.OriginX;
                }
                _ActiveAnchorPoint.SetX(_ActiveAnchorPoint.GetX() + (_Vecx[0] + _Vecy[0] + _Vecz[0]));
                _ActiveAnchorPoint.SetY(_ActiveAnchorPoint.GetY() + (_Vecx[1] + _Vecy[1] + _Vecz[1]));
                _ActiveAnchorPoint.SetZ(_ActiveAnchorPoint.GetZ() + (_Vecx[2] + _Vecy[2] + _Vecz[2]));
            }
            // Appends the anchor as a new position. The caller is expected to pass a shape with no
            // positions yet.
            _ActiveRebar.Positions.Add(_ActiveAnchorPoint);
            return true;
        }
        /// <summary>
        /// Creates rebar according to shape and rebar orientation
        /// </summary>
        /// <param name="_Bar"></param>
        /// <param name="_ActiveRebar"></param>
        /// <param name="_dRotAnlges"></param>
        /// <param name="_ReferencePyr"></param>
        /// <returns></returns>
        private bool PlacePatternBar(ref PointPattern _Bar, ref RebarShape2 _ActiveRebar, double[] _dRotAnlges
            , int _ReferencePyr)
        {
            // Fills point group 0 from the pattern points. Y then comes from the first two of
            // them.
            _ActiveRebar.SetPointGroup(0, ToLocalPoints(_Bar.Points));

            // Y is the normalised direction from point 1 to point 0.
            double[] _CrossProduct = m_AngleMath.Subtract(_ActiveRebar.GetPointGroup(0)[0].ToArray(),
                _ActiveRebar.GetPointGroup(0)[1].ToArray());
            _CrossProduct = m_AngleMath.Normalize(_CrossProduct);
            _ActiveRebar.SetDirectionY(new RobotPoint(_CrossProduct[0], _CrossProduct[1],
                _CrossProduct[2]));

            // X combines the new Y with the Z already on the shape, which neither this method nor
            // its caller sets.
            double[] _DotProduct = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_ActiveRebar.GetDirectionY().ToArray(),
                _ActiveRebar.GetDirectionZ().ToArray());
            _ActiveRebar.SetDirectionX(new RobotPoint(_DotProduct[0], _DotProduct[1],
                _DotProduct[2]));
            RobotPoint _ActiveAnchorPoint = new RobotPoint(_ActiveRebar.GetPointGroup(0)[0]);

            //Rotate vectors
            if (_dRotAnlges[0] == -1)
            {
                // Same in-place flips as PlaceBar, with the two tests independent.
                RobotPoint _ActiveLocVec = _ActiveRebar.GetDirectionY();
                _ActiveLocVec.SetX(_ActiveLocVec.GetX() * -1.0);
                _ActiveLocVec.SetY(_ActiveLocVec.GetY() * -1.0);
                _ActiveLocVec.SetZ(_ActiveLocVec.GetZ() * -1.0);
                _ActiveLocVec = _ActiveRebar.GetDirectionX();
                _ActiveLocVec.SetX(_ActiveLocVec.GetX() * -1.0);
                _ActiveLocVec.SetY(_ActiveLocVec.GetY() * -1.0);
                _ActiveLocVec.SetZ(_ActiveLocVec.GetZ() * -1.0);
            }
            if (_dRotAnlges[1] == -1)
            {
                RobotPoint _ActiveLocVec = _ActiveRebar.GetDirectionZ();
                _ActiveLocVec.SetX(_ActiveLocVec.GetX() * -1.0);
                _ActiveLocVec.SetY(_ActiveLocVec.GetY() * -1.0);
                _ActiveLocVec.SetZ(_ActiveLocVec.GetZ() * -1.0);
                _ActiveLocVec = _ActiveRebar.GetDirectionX();
                _ActiveLocVec.SetX(_ActiveLocVec.GetX() * -1.0);
                _ActiveLocVec.SetY(_ActiveLocVec.GetY() * -1.0);
                _ActiveLocVec.SetZ(_ActiveLocVec.GetZ() * -1.0);
            }

            //Rebar hook corrections
            if (_ActiveRebar.GetShapeCode2() != "")
            {
                // A non-empty shape code moves the anchor half the Radius value along the final
                // unit Z; for Radius 0.02, that is 0.01.
                double[] _Vecz = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(_ActiveRebar.GetDirectionZ().ToArray());
                _Vecz[0] *= 0.5 * _Bar.Radius;
                _Vecz[1] *= 0.5 * _Bar.Radius;
                _Vecz[2] *= 0.5 * _Bar.Radius;
                _ActiveAnchorPoint.SetX(_ActiveAnchorPoint.GetX() + _Vecz[0]);
                _ActiveAnchorPoint.SetY(_ActiveAnchorPoint.GetY() + _Vecz[1]);
                _ActiveAnchorPoint.SetZ(_ActiveAnchorPoint.GetZ() + _Vecz[2]);
            }
            _ActiveRebar.Positions.Add(_ActiveAnchorPoint);

            return true;
        }

        /// <summary>
        /// Creates rebar according to shape and rebar orientation
        /// </summary>
        /// <param name="_Bar"></param>
        /// <param name="_ActiveRebar"></param>
        /// <param name="_dRotAnlges"></param>
        /// <param name="_ReferencePyr"></param>
        /// <param name="_AccountedHookOffset"></param>
        /// <returns></returns>
        private bool PlacePatternBarWithNormal(ref PointPattern _Bar, ref RebarShape2 _ActiveRebar, double[] _dRotAnlges
            , int _ReferencePyr, double[] _AccountedHookOffset)
        {
            // Same as PlacePatternBar, except that Z is taken from the given vector before X is
            // derived.
            _ActiveRebar.SetPointGroup(0, ToLocalPoints(_Bar.Points));

            double[] _CrossProduct = m_AngleMath.Subtract(_ActiveRebar.GetPointGroup(0)[0].ToArray(),
                _ActiveRebar.GetPointGroup(0)[1].ToArray());
            _CrossProduct = m_AngleMath.Normalize(_CrossProduct);
            _ActiveRebar.SetDirectionY(new RobotPoint(_CrossProduct[0], _CrossProduct[1],
                _CrossProduct[2]));

            // and normal
            _ActiveRebar.SetDirectionZ(new RobotPoint(_AccountedHookOffset[2],
                _AccountedHookOffset[0], _AccountedHookOffset[1]));

            // X is MultiplyVector applied to Y and the supplied Z. Since Z is not normalised here,
            // its length carries into X.
            double[] _DotProduct = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_ActiveRebar.GetDirectionY().ToArray(),
                _ActiveRebar.GetDirectionZ().ToArray());
            _ActiveRebar.SetDirectionX(new RobotPoint(_DotProduct[0], _DotProduct[1],
                _DotProduct[2]));

            RobotPoint _ActiveAnchorPoint = new RobotPoint(_ActiveRebar.GetPointGroup(0)[0]);

            // Rotate vectors
            if (_dRotAnlges[0] == -1)
            {
                RobotPoint _ActiveLocVec = _ActiveRebar.GetDirectionY();
                _ActiveLocVec.SetX(_ActiveLocVec.GetX() * -1.0);
                _ActiveLocVec.SetY(_ActiveLocVec.GetY() * -1.0);
                _ActiveLocVec.SetZ(_ActiveLocVec.GetZ() * -1.0);
                _ActiveLocVec = _ActiveRebar.GetDirectionX();
                _ActiveLocVec.SetX(_ActiveLocVec.GetX() * -1.0);
                _ActiveLocVec.SetY(_ActiveLocVec.GetY() * -1.0);
                _ActiveLocVec.SetZ(_ActiveLocVec.GetZ() * -1.0);
            }
            if (_dRotAnlges[1] == -1)
            {
                RobotPoint _ActiveLocVec = _ActiveRebar.GetDirectionZ();
                _ActiveLocVec.SetX(_ActiveLocVec.GetX() * -1.0);
                _ActiveLocVec.SetY(_ActiveLocVec.GetY() * -1.0);
                _ActiveLocVec.SetZ(_ActiveLocVec.GetZ() * -1.0);
                _ActiveLocVec = _ActiveRebar.GetDirectionX();
                _ActiveLocVec.SetX(_ActiveLocVec.GetX() * -1.0);
                _ActiveLocVec.SetY(_ActiveLocVec.GetY() * -1.0);
                _ActiveLocVec.SetZ(_ActiveLocVec.GetZ() * -1.0);
            }

            //Rebar hook corrections
            if (_ActiveRebar.GetShapeCode2() != "")
            {
                // The hook offset runs the other way from PlacePatternBar: -0.5 Radius along unit
                // Z.
                double[] _Vecz = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(_ActiveRebar.GetDirectionZ().ToArray());
                _Vecz[0] *= -0.5 * _Bar.Radius;
                _Vecz[1] *= -0.5 * _Bar.Radius;
                _Vecz[2] *= -0.5 * _Bar.Radius;
                _ActiveAnchorPoint.SetX(_ActiveAnchorPoint.GetX() + _Vecz[0]);
                _ActiveAnchorPoint.SetY(_ActiveAnchorPoint.GetY() + _Vecz[1]);
                _ActiveAnchorPoint.SetZ(_ActiveAnchorPoint.GetZ() + _Vecz[2]);
            }
            _ActiveRebar.Positions.Add(_ActiveAnchorPoint);
            return true;
        }
        /// <summary>
        /// Shifts every pattern point by a skew vector before placing the bar. The skew vector is
        /// built from the normalised _AccountedHookOffset scaled by _Skew, with its axes reordered
        /// to match the start-point remap.
        /// </summary>
        private bool PlaceSkewedPatternBar(ref PointPattern _Bar, ref RebarShape2 _ActiveRebar, double[] _dRotAnlges
            , int _ReferencePyr, double[] _AccountedHookOffset, double _Skew)
        {
            //anchor pt
            double[] _Skewvec = m_AngleMath.Normalize(_AccountedHookOffset);
            //set anchor to be at skew distance along tie vec
            double[] _Newanchor = new double[3];
            // Local x also gets the z difference between the fourth pattern point (index 11) and
            // the first (index 2). With skew direction (0,0,1), _Skew 0.2, a fourth-point z of 3.0
            // and a first-point z of 1.0, local x shifts by 0.2 + 2.0 = 2.2.
            _Newanchor[0] = _Skewvec[2] * _Skew + (_Bar.Points[11] - _Bar.Points[2]);
            _Newanchor[1] = _Skewvec[0] * _Skew;
            _Newanchor[2] = _Skewvec[1] * _Skew;
            // ToLocalPointsWithOffset always uses the start-point remap, whether or not
            // m_Transform is set.
            _ActiveRebar.SetPointGroup(0, ToLocalPointsWithOffset(_Bar.Points, _Newanchor));

            double[] _CrossProduct = m_AngleMath.Subtract(_ActiveRebar.GetPointGroup(0)[0].ToArray(),
                _ActiveRebar.GetPointGroup(0)[1].ToArray());
            _CrossProduct = m_AngleMath.Normalize(_CrossProduct);
            _ActiveRebar.SetDirectionY(new RobotPoint(_CrossProduct[0], _CrossProduct[1],
                _CrossProduct[2]));

            // and normal
            _ActiveRebar.SetDirectionZ(new RobotPoint(_AccountedHookOffset[2],
                _AccountedHookOffset[0], _AccountedHookOffset[1]));

            double[] _DotProduct = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_ActiveRebar.GetDirectionY().ToArray(),
                _ActiveRebar.GetDirectionZ().ToArray());
            _ActiveRebar.SetDirectionX(new RobotPoint(_DotProduct[0], _DotProduct[1],
                _DotProduct[2]));

            RobotPoint _ActiveAnchorPoint = new RobotPoint(_ActiveRebar.GetPointGroup(0)[0]);

            // Rotate vectors
            if (_dRotAnlges[0] == -1)
            {
                RobotPoint _ActiveLocVec = _ActiveRebar.GetDirectionY();
                _ActiveLocVec.SetX(_ActiveLocVec.GetX() * -1.0);
                _ActiveLocVec.SetY(_ActiveLocVec.GetY() * -1.0);
                _ActiveLocVec.SetZ(_ActiveLocVec.GetZ() * -1.0);
                _ActiveLocVec = _ActiveRebar.GetDirectionX();
                _ActiveLocVec.SetX(_ActiveLocVec.GetX() * -1.0);
                _ActiveLocVec.SetY(_ActiveLocVec.GetY() * -1.0);
                _ActiveLocVec.SetZ(_ActiveLocVec.GetZ() * -1.0);
            }
            if (_dRotAnlges[1] == -1)
            {
                RobotPoint _ActiveLocVec = _ActiveRebar.GetDirectionZ();
                _ActiveLocVec.SetX(_ActiveLocVec.GetX() * -1.0);
                _ActiveLocVec.SetY(_ActiveLocVec.GetY() * -1.0);
                _ActiveLocVec.SetZ(_ActiveLocVec.GetZ() * -1.0);
                _ActiveLocVec = _ActiveRebar.GetDirectionX();
                _ActiveLocVec.SetX(_ActiveLocVec.GetX() * -1.0);
                _ActiveLocVec.SetY(_ActiveLocVec.GetY() * -1.0);
                _ActiveLocVec.SetZ(_ActiveLocVec.GetZ() * -1.0);
            }

            //Rebar hook corrections
            if (_ActiveRebar.GetShapeCode2() != "")
            {
                // A non-empty shape code moves the anchor 1.5 Radius along unit Z; for 0.02, that
                // is 0.03.
                double[] _Vecz = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(_ActiveRebar.GetDirectionZ().ToArray());
                _Vecz[0] *= 1.5 * _Bar.Radius;
                _Vecz[1] *= 1.5 * _Bar.Radius;
                _Vecz[2] *= 1.5 * _Bar.Radius;
                _ActiveAnchorPoint.SetX(_ActiveAnchorPoint.GetX() + _Vecz[0]);
                _ActiveAnchorPoint.SetY(_ActiveAnchorPoint.GetY() + _Vecz[1]);
                _ActiveAnchorPoint.SetZ(_ActiveAnchorPoint.GetZ() + _Vecz[2]);
            }
            _ActiveRebar.Positions.Add(_ActiveAnchorPoint);
            return true;
        }
        /// <summary>
        /// Creates a rebar according to shape and rebar orientation
        /// </summary>
        /// <param name="_Bar"></param>
        /// <param name="_ActiveRebar"></param>
        /// <param name="_dRotAnlges"></param>
        /// <param name="_ReferencePyr"></param>
        /// <returns></returns>
        private bool PlaceBentPatternBar(ref PointPattern _Bar
            , ref RebarShape2 _ActiveRebar, double[] _dRotAnlges, int _ReferencePyr)
        {
            // Axes come from pattern points 2 and 3, read in global coordinates. X is fixed rather
            // than derived.
            _ActiveRebar.SetPointGroup(0, ToLocalPoints(_Bar.Points));

            RobotPoint _ActiveAnchorPoint = new RobotPoint(_ActiveRebar.GetPointGroup(0)[0]);

            double[] _VecPt1 = new double[3];
            double[] _VecPt2 = new double[3];
            // CopyPoint reads the two pattern points used for the Y direction.
            m_VectorOps.CopyPoint(_VecPt1, 1, _Bar.Points, 2);
            m_VectorOps.CopyPoint(_VecPt2, 1, _Bar.Points, 3);

            double[] _CrossProduct = m_AngleMath.Subtract(_VecPt1, _VecPt2);
            _CrossProduct = m_AngleMath.Normalize(_CrossProduct);
            // The global direction from point 3 to point 2 is reordered as (z, -x, y) into local
            // Y. The x component changes sign, unlike in ToLocal.
            _ActiveRebar.SetDirectionY(new RobotPoint(_CrossProduct[2], -_CrossProduct[0], _CrossProduct[1]));
            _ActiveRebar.SetDirectionX(new RobotPoint(0.0, 1.0, 0.0));

            // Z is the unit vector of MultiplyVector applied to Y and the fixed X (0,1,0).
            double[] _DotProduct = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_ActiveRebar.GetDirectionY().ToArray(),
                _ActiveRebar.GetDirectionX().ToArray()));
            _ActiveRebar.SetDirectionZ(new RobotPoint(_DotProduct[0], _DotProduct[1], _DotProduct[2]));

            //Rotate Vector
            if (_dRotAnlges[0] == -1)
            {
                // Unlike PlaceBar, the flips are exclusive: entry [1] is checked only when entry
                // [0] is not -1.
                _ActiveRebar.GetDirectionY().SetX(-_ActiveRebar.GetDirectionY().GetX());
                _ActiveRebar.GetDirectionY().SetY(-_ActiveRebar.GetDirectionY().GetY());
                _ActiveRebar.GetDirectionY().SetZ(-_ActiveRebar.GetDirectionY().GetZ());
                _ActiveRebar.GetDirectionX().SetX(-_ActiveRebar.GetDirectionX().GetX());
                _ActiveRebar.GetDirectionX().SetY(-_ActiveRebar.GetDirectionX().GetY());
                _ActiveRebar.GetDirectionX().SetZ(-_ActiveRebar.GetDirectionX().GetZ());
            }
            else if (_dRotAnlges[1] == -1)
            {
                _ActiveRebar.GetDirectionZ().SetX(-_ActiveRebar.GetDirectionZ().GetX());
                _ActiveRebar.GetDirectionZ().SetY(-_ActiveRebar.GetDirectionZ().GetY());
                _ActiveRebar.GetDirectionZ().SetZ(-_ActiveRebar.GetDirectionZ().GetZ());
                _ActiveRebar.GetDirectionX().SetX(-_ActiveRebar.GetDirectionX().GetX());
                _ActiveRebar.GetDirectionX().SetY(-_ActiveRebar.GetDirectionX().GetY());
                _ActiveRebar.GetDirectionX().SetZ(-_ActiveRebar.GetDirectionX().GetZ());
            }

            //Rebar hook corrections
            if (_ActiveRebar.GetShapeCode2() != "")
            {
                // A non-empty shape code moves the anchor +0.5 Radius along unit Z.
                double[] _Vecz = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(_ActiveRebar.GetDirectionZ().ToArray());
                _Vecz[0] *= 0.5 * _Bar.Radius;
                _Vecz[1] *= 0.5 * _Bar.Radius;
                _Vecz[2] *= 0.5 * _Bar.Radius;
                _ActiveAnchorPoint.SetX(_ActiveAnchorPoint.GetX() + _Vecz[0]);
                _ActiveAnchorPoint.SetY(_ActiveAnchorPoint.GetY() + _Vecz[1]);
                _ActiveAnchorPoint.SetZ(_ActiveAnchorPoint.GetZ() + _Vecz[2]);
            }
            _ActiveRebar.Positions.Add(_ActiveAnchorPoint);

            return true;
        }

        /// <summary>
        /// Creates a rebar according to shape and rebar orientation
        /// </summary>
        /// <param name="_Bar"></param>
        /// <param name="_ActiveRebar"></param>
        /// <param name="_CrossProduct"></param>
        /// <param name="_ReferencePyr"></param>
        /// <param name="_bUsePoorSupportRebars"></param>
        /// <returns></returns>
        private bool PlaceFramePatternBar(ref PointPattern _Bar, ref RebarShape2 _ActiveRebar, double[] _CrossProduct
            , int _ReferencePyr, bool _bUsePoorSupportRebars)
        {
            // The axes follow the bend at pattern point 2. The two neighbour points swap when the
            // flag is set, so a reversed stirrup gets mirrored axes.
            _ActiveRebar.SetPointGroup(0, ToLocalPoints(_Bar.Points));

            RobotPoint _ActiveAnchorPoint = new RobotPoint(_ActiveRebar.GetPointGroup(0)[0]);

            //Calculate direction of traversing on beginning and end of rebar
            double[] _VecPt1 = new double[3];
            double[] _VecPt2 = new double[3];
            double[] _VecPt3 = new double[3];
            // Without the flag the neighbours are points 1 and 3; with it, 3 and 1.
            m_VectorOps.CopyPoint(_VecPt1, 1, _Bar.Points, (_bUsePoorSupportRebars) ? 3 : 1);
            m_VectorOps.CopyPoint(_VecPt2, 1, _Bar.Points, 2);
            m_VectorOps.CopyPoint(_VecPt3, 1, _Bar.Points, (_bUsePoorSupportRebars) ? 1 : 3);

            // ToLocal uses m_Transform when set and the start-point remap otherwise, so the axes
            // match point group 0.
            _VecPt1 = ToLocal(_VecPt1);
            _VecPt2 = ToLocal(_VecPt2);
            _VecPt3 = ToLocal(_VecPt3);

            double[] _HingeVec = new double[3];
            double[] _Hinge = new double[3];
            double[] _RotationVec;

            // In case of non ortohonogality of frames
            if (_ActiveRebar.GetShapeCode2() == "")
            {
                // With an empty shape code, Y points from the middle point back to the first
                // neighbour, and X is the CrossProduct of the second leg with Y. Z is the unit of
                // MultiplyVector applied to Y and X.
                _HingeVec = m_AngleMath.Subtract(_VecPt1, _VecPt2);
                _HingeVec = m_AngleMath.Normalize(_HingeVec);
                _Hinge = m_AngleMath.Subtract(_VecPt3, _VecPt2);
                _Hinge = m_AngleMath.Normalize(_Hinge);
                _RotationVec = m_AngleMath.CrossProduct(_Hinge, _HingeVec);
                _ActiveRebar.SetDirectionY(new RobotPoint(_HingeVec[0], _HingeVec[1],
                _HingeVec[2]));
                _ActiveRebar.SetDirectionX(new RobotPoint(_RotationVec[0], _RotationVec[1],
                _RotationVec[2]));
                double[] _DotProduct = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_ActiveRebar.GetDirectionY().ToArray(),
                   _ActiveRebar.GetDirectionX().ToArray()));
                _ActiveRebar.SetDirectionZ(new RobotPoint(_DotProduct[0], _DotProduct[1],
                _DotProduct[2]));
            }
            else
            {
                // With a shape code, both legs point into the middle point and X is the negated
                // CrossProduct. For an L bend this gives the opposite handedness to the other
                // branch.
                _HingeVec = m_AngleMath.Subtract(_VecPt2, _VecPt3);
                _HingeVec = m_AngleMath.Normalize(_HingeVec);
                _Hinge = m_AngleMath.Subtract(_VecPt2, _VecPt1);
                _Hinge = m_AngleMath.Normalize(_Hinge);
                _RotationVec = m_AngleMath.CrossProduct(_Hinge, _HingeVec);
                _ActiveRebar.SetDirectionY(new RobotPoint(_HingeVec[0], _HingeVec[1],
                _HingeVec[2]));
                _ActiveRebar.SetDirectionX(new RobotPoint(-_RotationVec[0], -_RotationVec[1],
                -_RotationVec[2]));
                double[] _DotProduct = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(_ActiveRebar.GetDirectionY().ToArray(),
                   _ActiveRebar.GetDirectionX().ToArray()));
                _ActiveRebar.SetDirectionZ(new RobotPoint(_DotProduct[0], _DotProduct[1],
                _DotProduct[2]));
            }
            //Rotate rebar vectors
            if (_CrossProduct[0] == -1)
            {
                // The flips are exclusive, as in PlaceBentPatternBar. Callers negate entry [0] or
                // [1] of the dims array to select them.
                _ActiveRebar.GetDirectionY().SetX(-_ActiveRebar.GetDirectionY().GetX());
                _ActiveRebar.GetDirectionY().SetY(-_ActiveRebar.GetDirectionY().GetY());
                _ActiveRebar.GetDirectionY().SetZ(-_ActiveRebar.GetDirectionY().GetZ());
                _ActiveRebar.GetDirectionX().SetX(-_ActiveRebar.GetDirectionX().GetX());
                _ActiveRebar.GetDirectionX().SetY(-_ActiveRebar.GetDirectionX().GetY());
                _ActiveRebar.GetDirectionX().SetZ(-_ActiveRebar.GetDirectionX().GetZ());
            }
            else if (_CrossProduct[1] == -1)
            {
                _ActiveRebar.GetDirectionZ().SetX(-_ActiveRebar.GetDirectionZ().GetX());
                _ActiveRebar.GetDirectionZ().SetY(-_ActiveRebar.GetDirectionZ().GetY());
                _ActiveRebar.GetDirectionZ().SetZ(-_ActiveRebar.GetDirectionZ().GetZ());
                _ActiveRebar.GetDirectionX().SetX(-_ActiveRebar.GetDirectionX().GetX());
                _ActiveRebar.GetDirectionX().SetY(-_ActiveRebar.GetDirectionX().GetY());
                _ActiveRebar.GetDirectionX().SetZ(-_ActiveRebar.GetDirectionX().GetZ());
            }

            //Rebar hook corrections
            if (_ActiveRebar.GetShapeCode2() != "")
            {
                // A non-empty shape code moves the anchor +0.5 Radius along unit Z.
                double[] _Vecz = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(_ActiveRebar.GetDirectionZ().ToArray());
                _Vecz[0] *= 0.5 * _Bar.Radius;
                _Vecz[1] *= 0.5 * _Bar.Radius;
                _Vecz[2] *= 0.5 * _Bar.Radius;
                _ActiveAnchorPoint.SetX(_ActiveAnchorPoint.GetX() + _Vecz[0]);
                _ActiveAnchorPoint.SetY(_ActiveAnchorPoint.GetY() + _Vecz[1]);
                _ActiveAnchorPoint.SetZ(_ActiveAnchorPoint.GetZ() + _Vecz[2]);
            }
            _ActiveRebar.Positions.Add(_ActiveAnchorPoint);
            return true;
        }
        /// <summary>
        /// Converts one global point to local.
        /// </summary>
        private double[] ToLocal(double[] _Pt)
        {
            double[] _TempPt = new double[3];
            // With a transform, the conversion is delegated to TransformSinglePt2Local. The remap
            // below applies only when the first constructor was used.
            if (m_Transform != null)
            {
                _TempPt = REX.Common.Geometry.REXGeomUtilityBase.TransformSinglePt2Local(_Pt, m_Transform);
            }
            else
            {
                // Subtracts the start point and rotates axes: global (5,2,9) with start (1,1,1)
                // becomes local (8,4,1).
                _TempPt[0] = 1.0 * (_Pt[2] - (m_Start.GetZ()));
                _TempPt[1] = 1.0 * (_Pt[0] - (m_Start.GetX()));
                _TempPt[2] = 1.0 * (_Pt[1] - (m_Start.GetY()));
            }
            return _TempPt;
        }
        /// <summary>
        /// Reads a flat array of x, y, z triples into local RobotPoints.
        /// </summary>
        private List<RobotPoint> ToLocalPoints(double[] _Array)
        {
            List<RobotPoint> _Pt = new List<RobotPoint>();
            // Integer division drops any trailing partial triple: seven values give two points,
            // and fewer than three give an empty list.
            int _Dim = _Array.GetLength(0) / 3;

            if (_Dim > 0)
            {
                for (int i = 0; i < _Dim; i++)
                {
                    RobotPoint _PtCurr = null;
                    // The null check is made for each point, using the same two paths as ToLocal.
                    if(m_Transform == null)
                    {
                        _PtCurr = new RobotPoint(_Array[i * 3 + 2] - m_Start.GetZ(), _Array[i * 3 + 0] - m_Start.GetX(), _Array[i * 3 + 1] - m_Start.GetY());
                    }
                    else
                    {
                        double[] _Pt1 = new double[3]
                        {
                        _Array[i * 3 + 0],
                        _Array[i * 3 + 1],
                        _Array[i * 3 + 2]
                        };

                        _Pt1 = REXGeomUtilityBase.TransformSinglePt2Local(_Pt1, m_Transform);
                        _PtCurr = new RobotPoint(_Pt1[0], _Pt1[1], _Pt1[2]);
                    }

                    _Pt.Add(_PtCurr);
                }
            }
            return _Pt;
        }
        /// <summary>
        /// Uses the start-point remap from ToLocal for every triple, ignoring m_Transform. It then
        /// adds an offset already given in local axis order.
        /// </summary>
        private List<RobotPoint> ToLocalPointsWithOffset(double[] _Array, double[] _TempValue)
        {
            List<RobotPoint> _Pt = new List<RobotPoint>();
            int _Dim = _Array.GetLength(0) / 3;
            if (_Dim > 0)
            {
                for (int i = 0; i < _Dim; i++)
                {
                    // Global (5,2,9) with start (1,1,1) and offset (0.2,0,0) becomes (8.2,4,1).
                    RobotPoint _PtCurr =
                        new RobotPoint(_Array[i * 3 + 2] - m_Start.GetZ() + _TempValue[0],
                        _Array[i * 3 + 0] - m_Start.GetX() + _TempValue[1], _Array[i * 3 + 1] - m_Start.GetY() + _TempValue[2]);
                    _Pt.Add(_PtCurr);
                }
            }
            return _Pt;
        }
    }
}
