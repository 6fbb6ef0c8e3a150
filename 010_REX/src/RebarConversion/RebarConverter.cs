/*
 * Converts RebarShape2 bars into PointPattern, RebarBar, GeometryState, StirrupShape and
 * ProfilePoint lists, with all geometry expressed in one target frame. The frame is fixed at
 * construction. A supplied TransformDbl maps points and vectors into its local frame; without one,
 * coordinates are cycled from (x,y,z) to (y,z,x) and points are also shifted to the section
 * centre. The four batch methods split each bar by type: the seven surface-like bar types become a
 * shape (plus a StirrupShape in two of them) with bend or spacing segments, and every other type
 * becomes point patterns (plus RebarBar elements in two of them). A failure on one bar is caught
 * and shown in a message box, and the loop moves on to the next bar.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using REX.Common.Geometry;
using REX.Common.Robot.Reinforcement;
using REX.Common.Robot;

using App.Labels;
using App.Steps;
using GeometryModel;
using Primitives;
using RebarBars;
using RebarGeometry;
using RebarShapeLoad;
using Stirrups;

namespace RebarConversion
{
    /// <summary>
    /// Holds the frame choice and steel names for one conversion run. Every public method reads
    /// these fields, so one instance gives consistent output for a whole bar list.
    /// </summary>
    class RebarConverter
    {
        public const double UnitValue = 1.0;

        RobotGeometry.RobotPoint startPoint;
        /// <summary>
        /// Used only by the fallback mapping in TransformPoints, which subtracts half of each
        /// value. The second constructor leaves both at 0, so if it is given a null transform the
        /// fallback mapping shifts nothing.
        /// </summary>
        double sectionWidth, sectionHeight;
        /// <summary>
        /// Read by GetBarPosition. Only the NF code enables its shape-code lookup.
        /// </summary>
        eRobotRnfShapeCode shapeCode;

        Geometry.AngleMath angleMath;
        /// <summary>
        /// Used by BuildBarShape to rewrite points when a curve is flattened.
        /// </summary>
        VectorMath.VectorOps vectorOps;
        /// <summary>
        /// Supplies the label text: TranSteelName for seven-wire strand and LongSteelName for every
        /// other steel type.
        /// </summary>
        REX.Common.Robot.RobotReinfSettings settings;
        /// <summary>
        /// Null selects the cyclic section-frame mapping in TransformPoints and TransformVector.
        /// Non-null selects TransformDbl's local-frame transforms.
        /// </summary>
        TransformDbl transform = null;

        /// <summary>
        /// Section-frame constructor. The transform stays null, so geometry is mapped by axis
        /// cycling and centred on a section of the given width and height.
        /// </summary>
        public RebarConverter(RobotGeometry.RobotPoint _StartPnt, double _SectionB, double _SectionH, eRobotRnfShapeCode _Code, REX.Common.Robot.RobotReinfSettings _Settings)
        {
            startPoint = _StartPnt;
            sectionWidth = _SectionB;
            sectionHeight = _SectionH;
            shapeCode = _Code;
            angleMath = new Geometry.AngleMath();
            vectorOps = new VectorMath.VectorOps();
            settings = _Settings;
        }

        /// <summary>
        /// Transform constructor. Section width and height are not set and stay 0; every point and
        /// vector is mapped into the local frame of _Tran.
        /// </summary>
        public RebarConverter(eRobotRnfShapeCode _Code, REX.Common.Robot.RobotReinfSettings _Settings, TransformDbl _Tran)
        {
            transform = _Tran;
            shapeCode = _Code;
            angleMath = new Geometry.AngleMath();
            vectorOps = new VectorMath.VectorOps();
            settings = _Settings;
        }

        /// <summary>
        /// Builds one bar element per position. Each element gets its own copy of the bar's
        /// placement with its origin set to its position; the bar's transform is left as it is.
        /// </summary>
        public List<RebarBar> ConvertToBarElements(RebarShape2 bar)
        {
            // Yields one pattern per entry of bar.Positions, so the counter i pairs each pattern
            // with the position of the same index.
            List<PointPattern> list = BuildBarData(bar);
            List<RebarBar> rebarShapeList = new List<RebarBar>();
            int i = 0;
            foreach (PointPattern item in list)
            {
                RebarBar rebarShape = new RebarBar(item);
                rebarShape.Label = bar.GetShapeCode2();
                // Point and Placement.Origin take the raw position, not TransformPoints. Unlike
                // the pattern's Points, these stay in the bar's own coordinates, and so does
                // Direction below.
                rebarShape.Point = bar.Positions[i].ToArray();
                rebarShape.Dimensions = bar.Dimensions;
                rebarShape.Placement = new TransformDbl(bar.ShapeTransform);
                rebarShape.Placement.Origin = bar.Positions[i].ToArray();
                rebarShape.Direction = bar.XAxisVector;
                rebarShape.Position = (int)bar.GetBarType();
                rebarShape.Group = (int)bar.GetBarSubType();
                rebarShapeList.Add(rebarShape);
                i++;
            }
            return rebarShapeList;
        }

        /// <summary>
        /// Builds one PointPattern per bar position. Points are mapped with TransformPoints and
        /// vectors with TransformVector. The normal and axis vectors are mapped but not normalized;
        /// BuildBarDataLocal is the variant that normalizes them.
        /// </summary>
        public List<PointPattern> BuildBarData(RebarShape2 bar)
        {
            int num = bar.Positions.Count;
            List<PointPattern> list = new List<PointPattern>(num);
            for (int i = 0; i < bar.Positions.Count; i++)
            {
                PointPattern item = default(PointPattern);
                item.Height = 0.0;
                // Radius receives the bar diameter as returned, and Thickness receives the shape
                // length; the factor 1.0 leaves both values unchanged.
                item.Radius = bar.GetDiameter() * 1.0;
                item.Thickness = bar.GetShapeLength() * 1.0;
                double[] directionX = bar.ReadDirectionX().ToArray();
                item.NormalVector = TransformVector(directionX);
                // Only seven-wire strand takes the transverse steel name; every other steel type
                // is labelled with the longitudinal name.
                if (bar.GetSteelType() == butl.IRCSteelType.Strand7Wires)
                {
                    item.Label = settings.TranSteelName;
                }
                else
                {
                    item.Label = settings.LongSteelName;
                }
                // Hook orientations are mapped into the target frame and then scaled to unit
                // length.
                item.StartDirection = REXGeomUtilityBase.UnitVector(TransformVector(bar.StartHook.GetOrientation().ToArray()));
                item.EndDirection = REXGeomUtilityBase.UnitVector(TransformVector(bar.EndHook.GetOrientation().ToArray()));
                double[] axis = bar.ReadDirectionX().ToArray();
                item.AxisVector = TransformVector(axis);
                // Hook X values are truncated toward zero by the int cast, so a value of 2.9 gives
                // index 2. The Y values are kept as angles.
                item.StartIndex = (int)bar.StartHook.GetX();
                item.StartAngle = bar.StartHook.GetY();
                item.EndIndex = (int)bar.EndHook.GetX();
                item.EndAngle = bar.EndHook.GetY();
                item.Width = bar.GetBendRadius();
                item.Width = item.Width;
                // The size of point group i is stored in both StyleIndex and TypeIndex.
                item.StyleIndex = bar.GetPointGroup(i).Count;
                item.Points = TransformPoints(bar.GetCoordinates(i));
                item.TypeIndex = item.StyleIndex;
                // The clone gives Outline its own array, so a later change to Points does not
                // change Outline.
                item.Outline = (double[])item.Points.Clone();
                list.Add(item);
            }
            return list;
        }

        /// <summary>
        /// Same per-position elements as ConvertToBarElements, but every point and vector goes
        /// through the target-frame mapping. The placement axes and direction are also made unit
        /// length.
        /// </summary>
        public List<RebarBar> ConvertToBarElementsLocal(RebarShape2 bar)
        {
            List<PointPattern> list = BuildBarDataLocal(bar);
            List<RebarBar> rebarShapeList = new List<RebarBar>();
            int i = 0;
            foreach (PointPattern item in list)
            {
                RebarBar rebarShape = new RebarBar(item);
                rebarShape.Label = bar.GetShapeCode2();
                // The position is passed through TransformPoints, so Point agrees with the
                // pattern's mapped Points.
                rebarShape.Point = TransformPoints(bar.Positions[i].ToArray());
                rebarShape.Dimensions = bar.Dimensions;
                // Unlike ConvertToBarElements, which copies the bar's placement, this builds a new
                // placement from unit section-frame axes, so the elements share no placement with
                // the bar.
                rebarShape.Placement = new TransformDbl();
                rebarShape.Placement.Origin = TransformPoints(bar.Positions[i].ToArray());
                rebarShape.Placement.BasisX = REXGeomUtilityBase.UnitVector(TransformVector(bar.ShapeTransform.BasisX));
                rebarShape.Placement.BasisY = REXGeomUtilityBase.UnitVector(TransformVector(bar.ShapeTransform.BasisY));
                rebarShape.Placement.BasisZ = REXGeomUtilityBase.UnitVector(TransformVector(bar.ShapeTransform.BasisZ));
                rebarShape.Direction = REXGeomUtilityBase.UnitVector(TransformVector(bar.XAxisVector));
                rebarShape.Position = (int)bar.GetBarType();
                rebarShape.Group = (int)bar.GetBarSubType();
                rebarShapeList.Add(rebarShape);
                i++;
            }
            return rebarShapeList;
        }

        /// <summary>
        /// Differs from BuildBarData only in that NormalVector and AxisVector are normalized after
        /// mapping.
        /// </summary>
        public List<PointPattern> BuildBarDataLocal(RebarShape2 bar)
        {
            int num = bar.Positions.Count;
            List<PointPattern> list = new List<PointPattern>(num);
            for (int i = 0; i < bar.Positions.Count; i++)
            {
                PointPattern item = default(PointPattern);
                item.Height = 0.0;
                item.Radius = bar.GetDiameter() * 1.0;
                item.Thickness = bar.GetShapeLength() * 1.0;
                double[] directionX = bar.ReadDirectionX().ToArray();
                item.NormalVector = REXGeomUtilityBase.UnitVector(TransformVector(directionX));
                if (bar.GetSteelType() == butl.IRCSteelType.Strand7Wires)
                {
                    item.Label = settings.TranSteelName;
                }
                else
                {
                    item.Label = settings.LongSteelName;
                }
                item.StartDirection = REXGeomUtilityBase.UnitVector(TransformVector(bar.StartHook.GetOrientation().ToArray()));
                item.EndDirection = REXGeomUtilityBase.UnitVector(TransformVector(bar.EndHook.GetOrientation().ToArray()));
                double[] axis = bar.ReadDirectionX().ToArray();
                item.AxisVector = REXGeomUtilityBase.UnitVector(TransformVector(axis));
                item.StartIndex = (int)bar.StartHook.GetX();
                item.StartAngle = bar.StartHook.GetY();
                item.EndIndex = (int)bar.EndHook.GetX();
                item.EndAngle = bar.EndHook.GetY();
                item.Width = bar.GetBendRadius();
                item.Width = item.Width;
                item.StyleIndex = bar.GetPointGroup(i).Count;
                item.Points = TransformPoints(bar.GetCoordinates(i));
                item.TypeIndex = item.StyleIndex;
                item.Outline = (double[])item.Points.Clone();
                list.Add(item);
            }
            return list;
        }

        /// <summary>
        /// Builds a single pattern from position 0 only. The axis vector is normalized, but
        /// NormalVector, which is set last, is only mapped.
        /// </summary>
        public PointPattern BuildFirstBarData(RebarShape2 bar)
        {
            PointPattern result = default(PointPattern);
            result.Height = 0.0;
            result.Radius = bar.GetDiameter() * 1.0;
            result.Thickness = bar.GetShapeLength() * 1.0;
            if (bar.GetSteelType() == butl.IRCSteelType.Strand7Wires)
            {
                result.Label = settings.TranSteelName;
            }
            else
            {
                result.Label = settings.LongSteelName;
            }
            result.StartDirection = REXGeomUtilityBase.UnitVector(TransformVector(bar.StartHook.GetOrientation().ToArray()));
            result.EndDirection = REXGeomUtilityBase.UnitVector(TransformVector(bar.EndHook.GetOrientation().ToArray()));
            double[] directionX = bar.ReadDirectionX().ToArray();
            result.AxisVector = REXGeomUtilityBase.UnitVector(TransformVector(directionX));
            result.StartIndex = (int)bar.StartHook.GetX();
            result.StartAngle = bar.StartHook.GetY();
            result.EndIndex = (int)bar.EndHook.GetX();
            result.EndAngle = bar.EndHook.GetY();
            result.Width = bar.GetBendRadius();
            result.Width = result.Width;
            result.StyleIndex = bar.GetPointGroup(0).Count;
            result.Points = TransformPoints(bar.GetCoordinates(0));
            result.TypeIndex = result.StyleIndex;
            result.Outline = (double[])result.Points.Clone();
            result.NormalVector = TransformVector(bar.ReadDirectionX().ToArray());
            return result;
        }

        /// <summary>
        /// True only for the six shape codes listed; every other code returns false.
        /// </summary>
        public bool IsHookedShape(RebarShape2 bar)
        {
            switch (bar.GetShapeCode())
            {
                case 800:
                case 8001:
                case 8002:
                case 9930:
                case 9931:
                case 9932:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Wraps the shape built by BuildBarShape in a StirrupShape. UpdateGeometry runs before
        /// Position is read, and Position is then taken as the first xyz of the primary curve.
        /// </summary>
        public StirrupShape BuildBarGroup(RebarShape2 bar, bool flatten)
        {
            GeometryState shape = BuildBarShape(bar, flatten);
            StirrupShape result = new StirrupShape(shape);
            result.SetGeometryState(shape);
            result.UpdateGeometry();
            result.Mark = bar.GetShapeCode2();
            result.Position = REXGeomUtilityBase.GetXYZ(result.GetGeometryState().PrimaryCurve, 0);
            result.Dimensions = bar.Dimensions;
            result.Placement = new TransformDbl();
            // The placement origin gets a copy of Position's values rather than the same array.
            result.Position.CopyTo(result.Placement.Origin, 0);
            result.Placement.BasisX = REXGeomUtilityBase.UnitVector(TransformVector(bar.ShapeTransform.BasisX));
            result.Placement.BasisY = REXGeomUtilityBase.UnitVector(TransformVector(bar.ShapeTransform.BasisY));
            result.Placement.BasisZ = REXGeomUtilityBase.UnitVector(TransformVector(bar.ShapeTransform.BasisZ));
            result.Direction = REXGeomUtilityBase.UnitVector(TransformVector(bar.XAxisVector));
            // Quantity and Variant receive the bar type and subtype as integers.
            result.Quantity = (int)bar.GetBarType();
            result.Variant = (int)bar.GetBarSubType();
            return result;
        }

        /// <summary>
        /// Builds the curve state for position 0 of a bar. When flatten is set, source x is zeroed
        /// and the section may be re-oriented. After that, RADIUS and LAPSPLICE attributes are
        /// applied by their slot in the attribute list.
        /// </summary>
        public GeometryState BuildBarShape(RebarShape2 bar, bool flatten)
        {
            GeometryState result = default(GeometryState);
            new RebarShapeRules.RebarShapeCalculator(shapeCode);
            result.Scale = 0.0;
            result.OriginX = bar.GetDiameter() * 1.0;
            if (bar.GetSteelType() == butl.IRCSteelType.Strand7Wires)
            {
                result.Label = settings.TranSteelName;
            }
            else
            {
                result.Label = settings.LongSteelName;
            }
            // The hook tangents and the control polygon are mapped and then normalized. StartPoint
            // below is normalized first and then mapped, so with a scaling transform it need not
            // be unit length.
            result.StartTangents = REXGeomUtilityBase.UnitVector(TransformVector(bar.StartHook.GetOrientation().ToArray()));
            result.EndTangents = REXGeomUtilityBase.UnitVector(TransformVector(bar.EndHook.GetOrientation().ToArray()));
            result.ControlPolygon = REXGeomUtilityBase.UnitVector(TransformVector(bar.ReadDirectionX().ToArray()));
            double[] directionX = REXGeomUtilityBase.UnitVector(bar.ReadDirectionX().ToArray());
            result.StartPoint = TransformVector(directionX);
            result.StartIndex = (int)bar.StartHook.GetX();
            result.MinParameter = bar.StartHook.GetY();
            result.EndIndex = (int)bar.EndHook.GetX();
            result.MaxParameter = bar.EndHook.GetY();
            // OriginY and OriginZ both receive the bend radius, and OriginX receives the diameter.
            result.OriginZ = bar.GetBendRadius();
            result.OriginY = result.OriginZ;
            // A bar counts as valid only when the first and last entries of point group 0 compare
            // equal and the shape code text is non-empty.
            result.IsValid = bar.GetPointGroup(0)[0] == bar.GetPointGroup(0)[bar.GetPointGroup(0).Count - 1] && bar.GetShapeCode2() != "";
            if (result.IsValid)
            {
                // A closed group repeats its first point at the end, so one is dropped. For a
                // 5-entry group whose first entry equals its last and whose code is "21", Degree
                // is 4; an open 5-entry group gives Degree 5.
                result.Degree = bar.GetPointGroup(0).Count - 1;
            }
            else
            {
                result.Degree = bar.GetPointGroup(0).Count;
            }
            result.SecondaryCurve = bar.GetCoordinates(0);
            if (flatten)
            {
                // For each of the length/3 points, the point is written back through vectorOps
                // with its x set to 0 and its y and z kept; the point index passed is i + 1. With
                // a null transform, source x becomes output z, so the flattened curve lies at z =
                // 0 in the section frame.
                int num = result.SecondaryCurve.GetLength(0) / 3;
                for (int i = 0; i < num; i++)
                {
                    vectorOps.SetPoint(result.SecondaryCurve, i + 1, 0.0, vectorOps.GetY(result.SecondaryCurve, i + 1), vectorOps.GetZ(result.SecondaryCurve, i + 1));
                }
            }
            result.SecondaryCurve = TransformPoints(result.SecondaryCurve);
            // PrimaryCurve is a separate copy taken before the attributes are applied, so the
            // RADIUS shift below changes only SecondaryCurve.
            result.PrimaryCurve = new double[result.SecondaryCurve.GetLength(0)];
            result.SecondaryCurve.CopyTo(result.PrimaryCurve, 0);
            result.Order = result.Degree;
            // Only flattened curves with Order above 2 are checked. When OrientSection returns
            // false, StartPoint, both hook indices and both tangents are negated together so that
            // they stay consistent with each other.
            if (flatten && result.Order > 2 && !REXGeomUtilityBase.OrientSection(result.SecondaryCurve))
            {
                result.StartPoint = REXGeomUtilityBase.MultiplyVector(result.StartPoint, -1.0);
                result.StartIndex *= -1;
                result.EndIndex *= -1;
                result.StartTangents = REXGeomUtilityBase.MultiplyVector(result.StartTangents, -1.0);
                result.EndTangents = REXGeomUtilityBase.MultiplyVector(result.EndTangents, -1.0);
            }
            // Attributes are matched by position, not searched by name: RADIUS counts only in slot
            // 0 and LAPSPLICE only in slot 1.
            if (bar.Attributes.Count > 0)
            {
                LabeledValue radiusAttribute = bar.Attributes[0];
                if (radiusAttribute.GetName() == "RADIUS")
                {
                    // The radius value is added to the first coordinate of the secondary curve
                    // only.
                    result.SecondaryCurve[0] += radiusAttribute.GetValue();
                }
            }
            if (bar.Attributes.Count > 1)
            {
                LabeledValue lapSpliceAttribute = bar.Attributes[1];
                if (lapSpliceAttribute.GetName() == "LAPSPLICE")
                {
                    result.Length = lapSpliceAttribute.GetValue();
                }
            }
            return result;
        }

        /// <summary>
        /// Returns Standard for a null bar, for any instance code other than NF, and for any bar
        /// code not listed below.
        /// </summary>
        public StepKind GetBarPosition(RebarShape2 bar)
        {
            StepKind stepKind = StepKind.Standard;
            if (bar != null)
            {
                eRobotRnfShapeCode shapeCode = this.shapeCode;
                if (shapeCode == eRobotRnfShapeCode.NF)
                {
                    // Codes 400, 420, 422 and 429 give Review. Codes 500, 520, 521 and 522 give
                    // Standard, and 624 gives Special.
                    switch (bar.GetShapeCode())
                    {
                        case 400:
                        case 420:
                        case 422:
                        case 429:
                            return StepKind.Review;
                        default:
                            switch (bar.GetShapeCode())
                            {
                                case 500:
                                case 520:
                                case 521:
                                case 522:
                                    return StepKind.Standard;
                                case 624:
                                    return StepKind.Special;
                            }
                            break;
                    }
                }
            }
            return stepKind;
        }

        /// <summary>
        /// Groups bar positions into runs of equal spacing along their X value. Each ProfilePoint
        /// holds the run start in X, the step in Z and the accumulated length in Y. The out
        /// direction is always (0,0,1), and a bar with fewer than two positions yields an empty
        /// list.
        /// </summary>
        public List<ProfilePoint> BuildBendSegments(RebarShape2 bar, out double[] direction)
        {
            List<ProfilePoint> list = new List<ProfilePoint>();
            direction = new double[]
            {
                0.0,
                0.0,
                1.0
            };
            if (bar.AsReadOnlyPositions().Count > 1)
            {
                // Sorting changes the bar's own position order, so the caller's bar is altered.
                // Sorting is needed before the gaps are taken, so the steps come from neighbouring
                // positions.
                bar.SortPositions();
                ProfilePoint item = default(ProfilePoint);
                item.X = bar.AsReadOnlyPositions()[0].GetX() * 1.0;
                item.Z = bar.AsReadOnlyPositions()[1].GetX() * 1.0 - item.X;
                item.Y = item.Z;
                item.Kind = 1;
                // Worked example for X values 0, 0.2, 0.4, 0.7. The first run starts at X 0 with Z
                // 0.2 and Y 0.2. The gap of 0.2 matches, giving Y 0.4 and Kind 2. The gap of 0.3
                // does not, so {0, 0.2, 0.4, 2} is added and a run {0.4, 0.3, 0.3, 1} begins. The
                // final increment sets its Kind to 2.
                for (int i = 2; i < bar.AsReadOnlyPositions().Count; i++)
                {
                    double num = (bar.AsReadOnlyPositions()[i].GetX() - bar.AsReadOnlyPositions()[i - 1].GetX()) * 1.0;
                    // Gaps within 0.001 of the current step count as equal. The comparison is
                    // always against the run's first step, so small differences do not build up
                    // across the run.
                    if (Math.Abs(num - item.Z) < 0.001)
                    {
                        item.Y += item.Z;
                        item.Kind++;
                    }
                    else
                    {
                        list.Add(item);
                        item = default(ProfilePoint);
                        item.X = bar.AsReadOnlyPositions()[i - 1].GetX() * 1.0;
                        item.Z = num;
                        item.Y = item.Z;
                        item.Kind = 1;
                    }
                }
                // Only the last run receives this extra increment before it is stored; runs closed
                // inside the loop keep their count unchanged.
                item.Kind++;
                list.Add(item);
            }
            return list;
        }

        /// <summary>
        /// Like BuildBendSegments, but gaps are measured along the bar's own x axis and run starts
        /// are distances from the first position. It also returns the mapped unit spacing direction
        /// and whether that direction departs from the bar's x axis.
        /// </summary>
        public List<ProfilePoint> BuildSpacingSegments(RebarShape2 bar, out double[] direction, out bool reversed)
        {
            List<ProfilePoint> list = new List<ProfilePoint>();
            direction = bar.ReadDirectionX().ToArray();
            reversed = false;
            if (bar.AsReadOnlyPositions().Count > 1)
            {
                double[] firstPosition = bar.AsReadOnlyPositions()[0].ToArray();
                // The spacing direction is the unit vector from position 0 to position 1, taken in
                // the bar's own coordinates before mapping.
                direction = REXGeomUtilityBase.SubXYZ(bar.AsReadOnlyPositions()[1].ToArray(), firstPosition);
                direction = REXGeomUtilityBase.UnitVector(direction);
                double[] directionX = bar.ReadDirectionX().ToArray();
                directionX = REXGeomUtilityBase.UnitVector(directionX);
                bool isSurfaceBar = false;
                // The seven types checked here match the types that the batch methods send to the
                // shape branch. Bars of these types never set reversed.
                if (bar.GetBarType() == butl.IRCBarType.AnchorFixing || bar.GetBarType() == butl.IRCBarType.Mesh || bar.GetBarType() == butl.IRCBarType.BaseRebar || bar.GetBarType() == butl.IRCBarType.Wall || bar.GetBarType() == butl.IRCBarType.BoundaryRebar || bar.GetBarType() == butl.IRCBarType.Slab || bar.GetBarType() == butl.IRCBarType.SurfaceRebar)
                {
                    isSurfaceBar = true;
                }
                // Any component differing by more than 0.001 sets reversed, so a spacing direction
                // at an angle to the x axis counts as well as an opposite one.
                if (!isSurfaceBar && (Math.Abs(direction[0] - directionX[0]) > 0.001 || Math.Abs(direction[1] - directionX[1]) > 0.001 || Math.Abs(direction[2] - directionX[2]) > 0.001))
                {
                    reversed = true;
                }
                direction = REXGeomUtilityBase.UnitVector(TransformVector(direction));
                ProfilePoint item = default(ProfilePoint);
                // A local frame with zero origin and the bar's three direction axes. Each point's
                // x in this frame is its distance along the bar's x axis.
                TransformDbl transformDbl = new TransformDbl();
                TransformDbl transformDbl2 = transformDbl;
                transformDbl2.Origin = new double[3];
                transformDbl.BasisX = bar.ReadDirectionX().ToArray();
                transformDbl.BasisY = bar.ReadDirectionY().ToArray();
                transformDbl.BasisZ = bar.ReadDirectionZ().ToArray();
                double[] array = new double[3];
                double[] array2 = new double[3];
                array = REXGeomUtilityBase.TransformSinglePt2Local(bar.AsReadOnlyPositions()[0].ToArray(), transformDbl);
                item.X = array[0];
                // The run start is forced to 0, so X values measure distance from the first
                // position, not absolute coordinates.
                item.X = 0.0;
                double num = item.X;
                array2 = REXGeomUtilityBase.TransformSinglePt2Local(bar.AsReadOnlyPositions()[1].ToArray(), transformDbl);
                // Gaps are taken as absolute values, so they stay positive whatever the order of
                // the positions along the axis.
                item.Z = Math.Abs(array2[0] - array[0]);
                item.Y = item.Z;
                item.Kind = 1;
                num += item.Z;
                for (int i = 2; i < bar.AsReadOnlyPositions().Count; i++)
                {
                    array = REXGeomUtilityBase.TransformSinglePt2Local(bar.AsReadOnlyPositions()[i].ToArray(), transformDbl);
                    array2 = REXGeomUtilityBase.TransformSinglePt2Local(bar.AsReadOnlyPositions()[i - 1].ToArray(), transformDbl);
                    double num2 = Math.Abs(array[0] - array2[0]);
                    // Worked example for local x values 0, 0.15, 0.30, 0.50. The first run is Z
                    // 0.15 and Y 0.15. Next Y becomes 0.30 with Kind 2. Then the gap of 0.20
                    // stores {0, 0.15, 0.30, 2} and starts {0.30, 0.20, 0.20, 1}, which becomes
                    // Kind 2 at the end.
                    if (Math.Abs(num2 - item.Z) < 0.001)
                    {
                        item.Y += Math.Abs(item.Z);
                        item.Kind++;
                    }
                    else
                    {
                        item.Z = Math.Abs(item.Z);
                        list.Add(item);
                        item = default(ProfilePoint);
                        // num holds the summed gaps up to position i-1, which is where the new run
                        // begins.
                        item.X = num;
                        item.Z = num2;
                        item.Y = Math.Abs(item.Z);
                        item.Kind = 1;
                    }
                    num += num2;
                }
                item.Kind++;
                list.Add(item);
            }
            else
            {
                // With zero or one position, a single run of one diameter is returned, and the
                // direction falls back to the bar's mapped unit x axis.
                ProfilePoint item2 = default(ProfilePoint);
                item2.X = 0.0;
                item2.Z = bar.GetDiameter();
                item2.Y = bar.GetDiameter();
                item2.Kind = 1;
                list.Add(item2);
                direction = bar.ReadDirectionX().ToArray();
                direction = REXGeomUtilityBase.UnitVector(TransformVector(direction));
            }
            return list;
        }

        /// <summary>
        /// Builds stirrups and shapes for surface-type bars and RebarBar elements for the rest. The
        /// stirrups, shapes and segments lists grow together, one entry per surface bar, so equal
        /// indices belong to the same bar.
        /// </summary>
        public void ConvertBarList(ref List<RebarShape2> bars, out List<PointPattern> patterns, out List<GeometryState> shapes, out List<List<ProfilePoint>> segments, out List<RebarBar> rebarBars, out List<StirrupShape> stirrups)
        {
            patterns = new List<PointPattern>();
            shapes = new List<GeometryState>();
            segments = new List<List<ProfilePoint>>();
            rebarBars = new List<RebarBar>();
            stirrups = new List<StirrupShape>();
            int num = 0;
            foreach (RebarShape2 item in bars)
            {
                try
                {
                    // The same seven types that BuildSpacingSegments treats as surface bars are
                    // routed to the flattened shape branch.
                    if (item.GetBarType() == butl.IRCBarType.AnchorFixing || item.GetBarType() == butl.IRCBarType.Mesh || item.GetBarType() == butl.IRCBarType.BaseRebar || item.GetBarType() == butl.IRCBarType.Wall || item.GetBarType() == butl.IRCBarType.BoundaryRebar || item.GetBarType() == butl.IRCBarType.Slab || item.GetBarType() == butl.IRCBarType.SurfaceRebar)
                    {
                        StirrupShape item2 = BuildBarGroup(item, true);
                        double[] direction = new double[3];
                        // BuildBendSegments sorts the bar's positions in place, and the direction
                        // it returns is always (0,0,1).
                        List<ProfilePoint> item3 = BuildBendSegments(item, out direction);
                        GeometryState shape = item2.GetGeometryState();
                        // The direction values overwrite the control polygon that BuildBarShape
                        // set. The state is stored back so that the stirrup and the shapes list
                        // carry the same values.
                        direction.CopyTo(shape.ControlPolygon, 0);
                        item2.SetGeometryState(shape);
                        shapes.Add(shape);
                        segments.Add(item3);
                        stirrups.Add(item2);
                    }
                    else
                    {
                        List<RebarBar> list = ConvertToBarElementsLocal(item);
                        rebarBars.AddRange(list);
                        foreach (RebarBar item4 in list)
                        {
                            patterns.Add(item4.GetShapeData());
                        }
                    }
                }
                catch (Exception)
                {
                    // num counts every bar, including failed ones, so the reported index is the
                    // bar's index in the input list.
                    MessageBox.Show("Bar convertion problem: bar index = " + num + " ShapeCode = " + item.GetShapeCode());
                }
                num++;
            }
        }

        /// <summary>
        /// Like ConvertBarList, but with no stirrup or element objects: surface bars give only a
        /// flattened shape and bend segments, and other bars give their local patterns.
        /// </summary>
        public void SplitBarsByShape(ref List<RebarShape2> bars, out List<PointPattern> patterns, out List<GeometryState> shapes, out List<List<ProfilePoint>> segments)
        {
            patterns = new List<PointPattern>();
            shapes = new List<GeometryState>();
            segments = new List<List<ProfilePoint>>();
            int num = 0;
            foreach (RebarShape2 item in bars)
            {
                try
                {
                    if (item.GetBarType() == butl.IRCBarType.AnchorFixing || item.GetBarType() == butl.IRCBarType.Mesh || item.GetBarType() == butl.IRCBarType.BaseRebar || item.GetBarType() == butl.IRCBarType.Wall || item.GetBarType() == butl.IRCBarType.BoundaryRebar || item.GetBarType() == butl.IRCBarType.Slab || item.GetBarType() == butl.IRCBarType.SurfaceRebar)
                    {
                        GeometryState item2 = BuildBarShape(item, true);
                        double[] direction = new double[3];
                        List<ProfilePoint> item3 = BuildBendSegments(item, out direction);
                        shapes.Add(item2);
                        segments.Add(item3);
                    }
                    else
                    {
                        List<PointPattern> list = BuildBarDataLocal(item);
                        patterns.AddRange(list);
                    }
                }
                catch (Exception)
                {
                    MessageBox.Show("Bar convertion problem: bar index = " + num + " ShapeCode = " + item.GetShapeCode());
                }
                num++;
            }
        }

        /// <summary>
        /// Produces one shape or one pattern per bar, each with its spacing segments and direction
        /// in separate parallel lists. Shapes are not flattened, and non-surface bars use
        /// BuildBarData, whose normal and axis vectors are not normalized.
        /// </summary>
        public void ConvertBarsWithPlacement(ref List<RebarShape2> bars, out List<PointPattern> patterns, out List<List<ProfilePoint>> patternSegments, out List<double[]> patternDirections, out List<GeometryState> shapes, out List<List<ProfilePoint>> shapeSegments, out List<double[]> shapeDirections)
        {
            patterns = new List<PointPattern>();
            shapes = new List<GeometryState>();
            patternSegments = new List<List<ProfilePoint>>();
            shapeSegments = new List<List<ProfilePoint>>();
            patternDirections = new List<double[]>();
            shapeDirections = new List<double[]>();
            int num = 0;
            foreach (RebarShape2 item in bars)
            {
                try
                {
                    if (item.GetBarType() == butl.IRCBarType.AnchorFixing || item.GetBarType() == butl.IRCBarType.Mesh || item.GetBarType() == butl.IRCBarType.BaseRebar || item.GetBarType() == butl.IRCBarType.Wall || item.GetBarType() == butl.IRCBarType.BoundaryRebar || item.GetBarType() == butl.IRCBarType.Slab || item.GetBarType() == butl.IRCBarType.SurfaceRebar)
                    {
                        GeometryState item2 = BuildBarShape(item, false);
                        double[] direction = new double[3];
                        bool reversed = false;
                        List<ProfilePoint> item3 = BuildSpacingSegments(item, out direction, out reversed);
                        // The spacing direction is negated for shapes only; pattern directions are
                        // stored as returned.
                        direction[0] *= -1.0;
                        direction[1] *= -1.0;
                        direction[2] *= -1.0;
                        shapes.Add(item2);
                        shapeSegments.Add(item3);
                        shapeDirections.Add(direction);
                    }
                    else
                    {
                        double[] patternDirection = new double[3];
                        List<PointPattern> list = BuildBarData(item);
                        bool patternReversed = false;
                        List<ProfilePoint> item4 = BuildSpacingSegments(item, out patternDirection, out patternReversed);
                        // Only the first position's pattern is kept, because the spacing segments
                        // describe the rest. With zero positions, Count - 1 is -1, so RemoveRange
                        // throws and the bar ends in the catch message.
                        list.RemoveRange(1, list.Count - 1);
                        if (patternReversed)
                        {
                            // PointPattern is a struct, so the edited copy must be put back.
                            // Removing the single item and adding the copy replaces it.
                            PointPattern item5 = list[0];
                            item5.StartDirection = ReverseUnitVector(item5.StartDirection);
                            item5.EndDirection = ReverseUnitVector(item5.EndDirection);
                            list.RemoveAt(0);
                            list.Add(item5);
                        }
                        patterns.AddRange(list);
                        patternSegments.Add(item4);
                        patternDirections.Add(patternDirection);
                    }
                }
                catch (Exception)
                {
                    MessageBox.Show("Bar convertion problem: bar index = " + num + " ShapeCode = " + item.GetShapeCode());
                }
                num++;
            }
        }

        /// <summary>
        /// Combines ConvertBarsWithPlacement's spacing output with element objects. Stirrups keep
        /// their unflattened shape, with the spacing direction copied into the control polygon
        /// without negation. Non-surface bars keep only their first RebarBar.
        /// </summary>
        public void ConvertBarsWithElements(ref List<RebarShape2> bars, out List<PointPattern> patterns, out List<List<ProfilePoint>> patternSegments, out List<double[]> patternDirections, out List<GeometryState> shapes, out List<List<ProfilePoint>> shapeSegments, out List<double[]> shapeDirections, out List<RebarBar> rebarBars, out List<StirrupShape> stirrups)
        {
            patterns = new List<PointPattern>();
            shapes = new List<GeometryState>();
            patternSegments = new List<List<ProfilePoint>>();
            shapeSegments = new List<List<ProfilePoint>>();
            patternDirections = new List<double[]>();
            shapeDirections = new List<double[]>();
            rebarBars = new List<RebarBar>();
            stirrups = new List<StirrupShape>();
            int num = 0;
            foreach (RebarShape2 item in bars)
            {
                try
                {
                    if (item.GetBarType() == butl.IRCBarType.AnchorFixing || item.GetBarType() == butl.IRCBarType.Mesh || item.GetBarType() == butl.IRCBarType.BaseRebar || item.GetBarType() == butl.IRCBarType.Wall || item.GetBarType() == butl.IRCBarType.BoundaryRebar || item.GetBarType() == butl.IRCBarType.Slab || item.GetBarType() == butl.IRCBarType.SurfaceRebar)
                    {
                        StirrupShape stirrup = BuildBarGroup(item, false);
                        double[] direction = new double[3];
                        bool reversed = false;
                        List<ProfilePoint> item2 = BuildSpacingSegments(item, out direction, out reversed);
                        GeometryState shape = stirrup.GetGeometryState();
                        // Here the spacing direction replaces the mapped x axis in the control
                        // polygon, and the same array is stored in shapeDirections.
                        direction.CopyTo(shape.ControlPolygon, 0);
                        stirrup.SetGeometryState(shape);
                        shapes.Add(shape);
                        shapeSegments.Add(item2);
                        shapeDirections.Add(direction);
                        stirrups.Add(stirrup);
                    }
                    else
                    {
                        double[] patternDirection = new double[3];
                        List<RebarBar> list = ConvertToBarElementsLocal(item);
                        bool patternReversed = false;
                        List<ProfilePoint> item3 = BuildSpacingSegments(item, out patternDirection, out patternReversed);
                        // As in ConvertBarsWithPlacement, one element per bar is kept, and zero
                        // positions make RemoveRange throw.
                        list.RemoveRange(1, list.Count - 1);
                        if (patternReversed)
                        {
                            foreach (RebarBar item4 in list)
                            {
                                // GetShapeData returns a struct copy, so the reversed directions
                                // take effect only through SetShapeData.
                                PointPattern pattern = item4.GetShapeData();
                                pattern.StartDirection = ReverseUnitVector(pattern.StartDirection);
                                pattern.EndDirection = ReverseUnitVector(pattern.EndDirection);
                                item4.SetShapeData(pattern);
                            }
                        }
                        foreach (RebarBar item5 in list)
                        {
                            patterns.Add(item5.GetShapeData());
                        }
                        patternSegments.Add(item3);
                        patternDirections.Add(patternDirection);
                        rebarBars.AddRange(list);
                    }
                }
                catch (Exception)
                {
                    MessageBox.Show("Bar convertion problem: bar index = " + num + " ShapeCode = " + item.GetShapeCode());
                }
                num++;
            }
        }

        /// <summary>
        /// Normalizes before negating, so the result is the opposite direction at unit length.
        /// </summary>
        private double[] ReverseUnitVector(double[] vector)
        {
            double[] array = REXGeomUtilityBase.UnitVector(vector);
            array[0] = 0.0 - array[0];
            array[1] = 0.0 - array[1];
            array[2] = 0.0 - array[2];
            return array;
        }

        /// <summary>
        /// Maps a flat xyz array point by point and returns a new array, leaving the input
        /// unchanged.
        /// </summary>
        private double[] TransformPoints(double[] points)
        {
            double[] array = (double[])points.Clone();
            // For lengths that are multiples of 3, (3n + 1) / 3 gives n points; for example, 9
            // values give 3 points.
            int num = (points.GetLength(0) + 1) / 3;
            double[] array2 = new double[3];
            for (int i = 0; i < num; i++)
            {
                if (transform != null)
                {
                    array2[0] = points[i * 3];
                    array2[1] = points[i * 3 + 1];
                    array2[2] = points[i * 3 + 2];
                    array2 = REXGeomUtilityBase.TransformSinglePt2Local(array2, transform);
                    array[i * 3] = array2[0];
                    array[i * 3 + 1] = array2[1];
                    array[i * 3 + 2] = array2[2];
                }
                else
                {
                    // Fallback mapping: new x = y - width/2, new y = z - height/2, new z = x. With
                    // width 0.4 and height 0.6, the point (2, 0.1, 0.5) becomes (-0.1, 0.2, 2).
                    array[i * 3] = 1.0 * (points[i * 3 + 1] - 0.5 * sectionWidth);
                    array[i * 3 + 1] = 1.0 * (points[i * 3 + 2] - 0.5 * sectionHeight);
                    array[i * 3 + 2] = 1.0 * points[i * 3];
                }
            }
            return array;
        }

        /// <summary>
        /// Vectors use the same axis cycle as TransformPoints but are not shifted to the section
        /// centre, so directions are not affected by the section size.
        /// </summary>
        private double[] TransformVector(double[] vector)
        {
            double[] array = new double[3];
            if (transform != null)
            {
                return REXGeomUtilityBase.TransformVector2Local(vector, transform);
            }
            array[0] = vector[1];
            array[1] = vector[2];
            array[2] = vector[0];
            return array;
        }
    }
}
