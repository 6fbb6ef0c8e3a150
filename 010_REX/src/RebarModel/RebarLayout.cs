/*
 * Describes one group of identical reinforcing bars (shape code, diameter, bend radius, types,
 * steel grade, local axes and attributes) placed at a list of points, and moves that data to and
 * from butl reinforcing-bar objects. WriteBars creates one bar per stored position in a target
 * collection and copies the bar's computed shape length and weight back into the layout.
 * ReadFromBar does the reverse for a single bar, clearing the lists first. The == operator
 * compares bar properties within tolerances and then the first positions of both layouts.
 * Constructors set default axes and types for longitudinal bars or stirrups, or copy another
 * layout.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using RobotGeometry;

namespace RebarModel
{
    class RebarLayout
    {
        /// <summary>
        /// Used only for the diameter and bend-radius comparisons in ==; positions use a separate
        /// 0.02 margin.
        /// </summary>
        private const double Tolerance = 0.00001;

        protected double Diameter;
        protected ushort ShapeCode;
        protected double BendRadius;
        protected double Clearance;
        protected RobotPoint DirectionX;
        protected RobotPoint DirectionY;
        protected RobotPoint DirectionZ;
        protected butl.IRCBarType BarType;
        protected butl.IRCBarSubType BarSubType;
        protected butl.IRCSteelType SteelType;
        protected ushort Span;
        /// <summary>
        /// Overwritten by WriteBars and ReadFromBar with the length the bar object reports.
        /// </summary>
        protected double ShapeLength;
        protected double Weight; // 自重

        public App.Geometry.Point3D StartHook;
        public App.Geometry.Point3D EndHook;

        /// <summary>
        /// WriteBars adds one bar for each entry, so an empty list adds no bars.
        /// </summary>
        public List<RobotPoint> Positions = new List<RobotPoint>();
        public List<App.Labels.LabeledValue> Attributes = new List<App.Labels.LabeledValue>();
        /// <summary>
        /// Used only when the shape code is 999 or 9999. X holds the segment angle, Y its length
        /// and Z its diameter.
        /// </summary>
        public List<Point3Model.Point3D> Segments = new List<Point3Model.Point3D>();

        public RebarLayout()
        {
            // Default axes for a longitudinal bar: local X along global Y and local Y along
            // negative global X.
            DirectionX = new RobotPoint(0.0, 1.0, 0.0); DirectionY = new RobotPoint(-1.0, 0.0, 0.0); DirectionZ = new RobotPoint(0.0, 0.0, 1.0);
            SteelType = butl.IRCSteelType.sSteelType_B; BarType = butl.IRCBarType.bTypeRebar; BarSubType = butl.IRCBarSubType.sbTypeCommonRebar;
            StartHook = new App.Geometry.Point3D();
            EndHook = new App.Geometry.Point3D();
        }

        public RebarLayout(RebarLayout source)
        {
            // Fresh RobotPoint copies keep later changes to this layout's axes from reaching the
            // source. Positions is not copied, so the new layout starts with no positions.
            DirectionX = new RobotPoint(source.ReadDirectionX()); DirectionY = new RobotPoint(source.ReadDirectionY()); DirectionZ = new RobotPoint(source.ReadDirectionZ());
            SteelType = source.GetSteelType(); BarType = source.GetBarType(); BarSubType = source.GetBarSubType();
            StartHook = new App.Geometry.Point3D(source.StartHook); EndHook = new App.Geometry.Point3D(source.EndHook);
            Diameter = source.GetDiameter(); BendRadius = source.GetBendRadius(); Clearance = source.GetClearance(); ShapeLength = source.GetShapeLength();
            Weight = source.Weight; Span = source.GetSpan(); ShapeCode = source.GetShapeCode();
            Attributes = new List<App.Labels.LabeledValue>(source.AsReadOnlyAttributes());
            Segments = new System.Collections.Generic.List<Point3Model.Point3D>(source.Segments);
        }

        public RebarLayout(bool LongBar)
        {
            // true gives the same longitudinal-bar defaults as the parameterless constructor.
            // false gives a stirrup with steel type A and axes turned toward negative X and Y.
            if (LongBar)
            {
                DirectionX = new RobotPoint(0.0, 1.0, 0.0); DirectionY = new RobotPoint(-1.0, 0.0, 0.0); DirectionZ = new RobotPoint(0.0, 0.0, 1.0);
                SteelType = butl.IRCSteelType.sSteelType_B; BarType = butl.IRCBarType.bTypeRebar; BarSubType = butl.IRCBarSubType.sbTypeCommonRebar;
            }
            else
            {
                DirectionX = new RobotPoint(-1.0, 0.0, 0.0); DirectionY = new RobotPoint(0.0, -1.0, 0.0); DirectionZ = new RobotPoint(0.0, 0.0, 1.0);
                SteelType = butl.IRCSteelType.sSteelType_A; BarType = butl.IRCBarType.bTypeStirrup; BarSubType = butl.IRCBarSubType.sbTypeCommonStirrup;
            }
            StartHook = new App.Geometry.Point3D();
            EndHook = new App.Geometry.Point3D();
        }
        public butl.IRCSteelType GetSteelType() { return SteelType; }
        internal void SetSteelType(butl.IRCSteelType a) { SteelType = a; }
        public double GetDiameter() { return Diameter; }
        internal void SetDiameter(double a) { Diameter = a; }
        public ushort GetShapeCode() { return ShapeCode; }
        internal void SetShapeCode(ushort a) { ShapeCode = a; }
        public double GetBendRadius() { return BendRadius; }
        internal void SetBendRadius(double a) { BendRadius = a; }
        public double GetClearance() { return Clearance; }
        internal void SetClearance(double a) { Clearance = a; }
        public butl.IRCBarType GetBarType() { return BarType; }
        internal void SetBarType(butl.IRCBarType a) { BarType = a; }
        public butl.IRCBarSubType GetBarSubType() { return BarSubType; }
        internal void SetBarSubType(butl.IRCBarSubType a) { BarSubType = a; }
        public ushort GetSpan() { return Span; }

        /// <summary>
        /// Same effect as SetBarType, but callable from outside the assembly.
        /// </summary>
        public void SetType(butl.IRCBarType value) { BarType = value; }

        public void SetSubType(butl.IRCBarSubType value) { BarSubType = value; }

        /// <summary>Sets the number of the span (story) the bar belongs to.</summary>
        public void SetNumber(ushort value) { Span = value; }
        /// <summary>
        /// Same effect as SetNumber, limited to the assembly.
        /// </summary>
        internal void SetSpan(ushort a) { Span = a; }
        public double GetShapeLength() { return ShapeLength; }
        internal void SetShapeLength(double a) { ShapeLength = a; }
        internal RobotPoint GetDirectionX() { return DirectionX; }
        internal void SetDirectionX(RobotPoint a) { DirectionX = a; }
        internal RobotPoint GetDirectionY() { return DirectionY; }
        internal void SetDirectionY(RobotPoint a) { DirectionY = a; }
        internal RobotPoint GetDirectionZ() { return DirectionZ; }
        internal void SetDirectionZ(RobotPoint a) { DirectionZ = a; }
        /// <summary>
        /// Returns the stored object itself, the same reference GetDirectionX gives, so changes to
        /// it change this layout.
        /// </summary>
        public RobotPoint ReadDirectionX() { return DirectionX; }
        public RobotPoint ReadDirectionY() { return DirectionY; }
        public RobotPoint ReadDirectionZ() { return DirectionZ; }
        public System.Collections.ObjectModel.ReadOnlyCollection<RobotPoint> AsReadOnlyPositions()
        { return new System.Collections.ObjectModel.ReadOnlyCollection<RobotPoint>(Positions); }
        public int GetPositionCount() { return Positions.Count; }
        public System.Collections.ObjectModel.ReadOnlyCollection<App.Labels.LabeledValue> AsReadOnlyAttributes()
        { return new System.Collections.ObjectModel.ReadOnlyCollection<App.Labels.LabeledValue>(Attributes); }

        /// <summary>
        /// Returns false for a null collection. Otherwise it returns true, even when Positions is
        /// empty and no bar is added.
        /// </summary>
        public bool WriteBars(butl.IRCReinforcingBars a)
        {
            if (a != null)
            {
                butl.RCReinforcingBar bar;
                foreach (RobotPoint position in Positions)
                {
                    // The overload that takes a bend radius is used only when BendRadius is not
                    // exactly 0. Convert.ToInt16 throws OverflowException for a shape code above
                    // 32767.
                    if (BendRadius == 0.0) bar = a.Add(Convert.ToInt16(ShapeCode), BarType, BarSubType, Diameter);
                    else bar = a.Add(Convert.ToInt16(ShapeCode), BarType, BarSubType, Diameter, BendRadius);
                    for (int i = 0; i < Attributes.Count; i++)
                        bar.SetAttribute(Attributes[i].GetName(), Attributes[i].GetValue());
                    // Only the X and Y axes are passed; DirectionZ is not sent to the bar.
                    bar.SetDirections(
                        DirectionX.GetX(), DirectionX.GetY(), DirectionX.GetZ(), DirectionY.GetX(), DirectionY.GetY(), DirectionY.GetZ());
                    bar.Position.X = position.GetX();
                    bar.Position.Y = position.GetY();
                    bar.Position.Z = position.GetZ();
                    bar.Span = Convert.ToInt16(Span);
                    bar.SteelType = SteelType;
                    // Read on every pass, so after the loop ShapeLength and Weight hold the values
                    // of the last bar added. They are read before any custom segments are applied
                    // below.
                    ShapeLength = bar.Shape.Length;
                    Weight = bar.Weight;
                    if (ShapeCode == 999 || ShapeCode == 9999)
                    {
                        // Segment i goes to bar segment i + 1. For example, Segments[0] = (90,
                        // 300, 12) sets bar segment 1 to angle 90, length 300 and diameter 12.
                        for (int i = 0; i < Segments.Count; i++)
                        {
                            bar.Shape.Segments[i + 1].Angle = Segments[i].GetX();
                            bar.Shape.Segments[i + 1].Diameter = Segments[i].GetZ();
                            bar.Shape.Segments[i + 1].Length = Segments[i].GetY();
                        }
                    }
                    bar = null;
                }
                return true;
            }
            else return false;
        }

        /// <summary>
        /// Replaces this layout's data with one bar's data and leaves exactly one position.
        /// Attributes and Segments end up empty. BendRadius, Span and the hooks keep their earlier
        /// values.
        /// </summary>
        public bool ReadFromBar(butl.RCReinforcingBar a)
        {
            if (a != null)
            {
                Attributes.Clear(); Positions.Clear();
                Segments.Clear();
                // New point objects are made before the coordinates are set, so RobotPoint
                // instances handed in earlier through SetDirection* are not changed.
                DirectionX = new RobotPoint(0.0, 0.0, 0.0);
                DirectionY = new RobotPoint(0.0, 0.0, 0.0);
                DirectionZ = new RobotPoint(0.0, 0.0, 0.0);
                // Convert.ToUInt16 throws OverflowException if the bar reports a negative shape
                // code.
                ShapeCode = Convert.ToUInt16(a.ShapeCode);
                BarType = a.Type;
                BarSubType = a.SubType; 
                Diameter = a.Diameter;
                DirectionX.SetX(a.DirectionX.X); DirectionX.SetY(a.DirectionX.Y); DirectionX.SetZ(a.DirectionX.Z);
                DirectionY.SetX(a.DirectionY.X); DirectionY.SetY(a.DirectionY.Y); DirectionY.SetZ(a.DirectionY.Z);
                DirectionZ.SetX(a.DirectionZ.X); DirectionZ.SetY(a.DirectionZ.Y); DirectionZ.SetZ(a.DirectionZ.Z);
                ShapeLength = a.Shape.Length;
                Weight = a.Weight;
                SteelType = a.SteelType;
                Positions.Add(new RobotPoint(a.Position.X, a.Position.Y, a.Position.Z));
                return true;
            }
            else return false;
        }
        public static bool operator ==(RebarLayout a, RebarLayout b)
        {
            // If either side is null the result is false, even when both are null.
            if (!ReferenceEquals(a, null) && !ReferenceEquals(b, null))
            {
                if (a.GetShapeCode() == b.GetShapeCode() &&
                    Math.Abs(a.GetDiameter() - b.GetDiameter()) < Tolerance &&
                    Math.Abs(a.GetBendRadius() - b.GetBendRadius()) < Tolerance && a.StartHook == b.StartHook && a.EndHook == b.EndHook &&
                    a.GetBarType() == b.GetBarType() && a.GetBarSubType() == b.GetBarSubType() && a.Attributes.Count == b.Attributes.Count)
                {
                    // The direction axes and hooks are compared with the RobotPoint and Point3D
                    // operators. Attributes must match pair by pair in the same order.
                    if (a.GetDirectionX() != b.GetDirectionX() || a.GetDirectionY() != b.GetDirectionY() || a.GetDirectionZ() != b.GetDirectionZ())
                        return false;
                    double error = 0.02;
                    for (int i = 0; i < a.Attributes.Count; i++)
                        if (a.Attributes[i] != b.Attributes[i]) return false;
                    // Reads Positions[0] on both sides, so both layouts need at least one
                    // position. The result is true only when exactly one axis differs by more than
                    // 0.02 and the other two are within 0.02. For example, (0,0,0) against
                    // (1,0,0.01) gives true, while (0,0,0) against itself or against (1,1,0) gives
                    // false.
                    if ((Math.Abs(a.Positions[0].GetX() - b.Positions[0].GetX()) > error &&
                        Math.Abs(a.Positions[0].GetY() - b.Positions[0].GetY()) < error &&
                        Math.Abs(a.Positions[0].GetZ() - b.Positions[0].GetZ()) < error) ||
                        (Math.Abs(a.Positions[0].GetX() - b.Positions[0].GetX()) < error &&
                        Math.Abs(a.Positions[0].GetY() - b.Positions[0].GetY()) > error &&
                        Math.Abs(a.Positions[0].GetZ() - b.Positions[0].GetZ()) < error) ||
                        (Math.Abs(a.Positions[0].GetX() - b.Positions[0].GetX()) < error &&
                        Math.Abs(a.Positions[0].GetY() - b.Positions[0].GetY()) < error &&
                        Math.Abs(a.Positions[0].GetZ() - b.Positions[0].GetZ()) > error)) 
                        return true;
                }
                return false;
            }
            else return false;
        }
        public static bool operator !=(RebarLayout a, RebarLayout b)
        {
            // If either side is null this returns false as well, so with a null operand both ==
            // and != are false.
            if (ReferenceEquals(a, null) || ReferenceEquals(b, null)) return false;
            else return !(a == b);
        }
        public override bool Equals(object a)
        {
            // A value that is not a RebarLayout makes the cast throw, and the catch returns false.
            // An exception thrown inside ==, such as an empty Positions list, also ends up as
            // false.
            try
            {
                RebarLayout other = (RebarLayout)a;
                return this == other;
            }
            catch
            {  return false; }
        }
        public override int GetHashCode()
        {
            // Uses the inherited hash, which is not derived from the fields that == compares.
            return base.GetHashCode();
        }

        //相同的筋按照位置进行排序（如桩中的加强箍筋，暗梁中的筋）
        public bool SortPositions()
        {
            // Sorts in place with the default comparer for RobotPoint. The method returns true
            // whether or not anything was sorted.
            if (Positions.Count > 0) Positions.Sort();
            return true;
        }
        /// <summary>
        /// Sorts Positions in the same way as SortPositions.
        /// </summary>
        public bool SortPositionsFrom(RobotPoint a) 
        {
            if (Positions.Count > 0) Positions.Sort(); 
            return true; 
        }
    }
}
