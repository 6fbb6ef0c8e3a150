/*
 * Holds a rebar shape in a RebarGeometry.PointPattern and maps bar data onto that pattern's
 * fields. The point count goes to StyleIndex and TypeIndex, and the points go to both Points and
 * Outline. Hook lengths go to StartAngle and EndAngle. Diameter, steel, bend, hook bend and
 * material go to Radius, Label, Width, WebThickness and Variant. The shorter constructors chain to
 * the full one and reuse one direction array in several roles. The copy constructors duplicate
 * every array, while GetShapeData and SetShapeData hand the stored pattern over as is.
 */
namespace RebarShapes
{
    using System;
    using RebarBendCalc;

    using Rcad.Common;

    using REX.Common.Geometry;

    internal class RebarShape2
    {
        /// <summary>
        /// Fields carry the shape-specific meanings set by the constructors, not their names' usual
        /// ones.
        /// </summary>
        protected RebarGeometry.PointPattern shapeData;

        public RebarShape2()
        {
            // Starts from the default pattern, with no points or vectors allocated.
            shapeData = default(RebarGeometry.PointPattern);
        }

        /// <summary>
        /// Same as the full constructor with both hook lengths 0.
        /// </summary>
        public RebarShape2(double[] _dPts, double[] _dDistributionDir, double[] _dHookDirStart, double[] _dHookDirEnd, int _nPts, int _hookStart, int _hookEnd, double _Diam, string _Steel, double _Bend, double _HookBend, int _Material)
            : this(_dPts, _dDistributionDir, _dHookDirStart, _dHookDirEnd, _nPts, _hookStart, _hookEnd, _Diam, _Steel, _Bend, _HookBend, _Material, 0.0, 0.0)
        {
        }

        public RebarShape2(double[] _dPts, double[] _dDistributionDir, double[] _dHookDirStart, double[] _dHookDirEnd, int _nPts, int _hookStart, int _hookEnd, double _Diam, string _Steel, double _Bend, double _HookBend, int _Material, double _dblHookStartLen, double _dblHookEndLen)
        {
            shapeData = default(RebarGeometry.PointPattern);
            // Points and Outline get separate copies of the same coordinates, so changing one
            // later leaves the other alone.
            shapeData.Points = new double[_dPts.Length];
            _dPts.CopyTo(shapeData.Points, 0);
            // _nPts goes into both StyleIndex and TypeIndex as given and is not compared with the
            // array length.
            shapeData.StyleIndex = _nPts;
            shapeData.Outline = new double[_dPts.Length];
            _dPts.CopyTo(shapeData.Outline, 0);
            shapeData.TypeIndex = _nPts;
            shapeData.NormalVector = new double[_dDistributionDir.Length];
            _dDistributionDir.CopyTo(shapeData.NormalVector, 0);
            shapeData.StartDirection = new double[_dHookDirStart.Length];
            _dHookDirStart.CopyTo(shapeData.StartDirection, 0);
            shapeData.EndDirection = new double[_dHookDirEnd.Length];
            _dHookDirEnd.CopyTo(shapeData.EndDirection, 0);
            // Reads the first two points as x, y, z triples, so _dPts needs at least six values.
            RCADVector rCADVector = new RCADVector(new RCADPoint(shapeData.Points[0], shapeData.Points[1], shapeData.Points[2]), new RCADPoint(shapeData.Points[3], shapeData.Points[4], shapeData.Points[5]));
            // The axis is the cross product of the start hook direction and the first segment.
            // When they are parallel or near zero length the product is 0.001 or shorter and
            // AxisVector is left unset.
            RCADVector rCADVector2 = RCADVector.ProductVector(new RCADVector(shapeData.StartDirection), rCADVector);
            if (rCADVector2.Length > 0.001)
            {
                shapeData.AxisVector = rCADVector2.Unitary.ToArray();
            }
            shapeData.StartIndex = _hookStart;
            shapeData.EndIndex = _hookEnd;
            // Hook lengths are stored in the angle fields.
            shapeData.StartAngle = _dblHookStartLen;
            shapeData.EndAngle = _dblHookEndLen;
            shapeData.Radius = _Diam;
            shapeData.Label = _Steel;
            shapeData.Width = _Bend;
            shapeData.WebThickness = _HookBend;
            shapeData.Height = 0.0;
            shapeData.Variant = _Material;
        }

        /// <summary>
        /// Passes the start hook direction as the distribution direction too, so NormalVector
        /// equals StartDirection.
        /// </summary>
        public RebarShape2(double[] _dPts, double[] _dHookDirStart, double[] _dHookDirEnd, int _nPts, int _hookStart, int _hookEnd, double _Diam, string _Steel, double _Bend, double _HookBend, int _Material)
            : this(_dPts, _dHookDirStart, _dHookDirStart, _dHookDirEnd, _nPts, _hookStart, _hookEnd, _Diam, _Steel, _Bend, _HookBend, _Material)
        {
        }

        /// <summary>
        /// Passes _dHookDir as both hook directions to the overload above, so all three stored
        /// vectors are equal copies.
        /// </summary>
        public RebarShape2(double[] _dPts, double[] _dHookDir, int _nPts, int _hookStart, int _hookEnd, double _Diam, string _Steel, double _Bend, double _HookBend, int _Material)
            : this(_dPts, _dHookDir, _dHookDir, _nPts, _hookStart, _hookEnd, _Diam, _Steel, _Bend, _HookBend, _Material)
        {
        }

        /// <summary>
        /// Deep copy: each array is duplicated, and optional vectors stay null when the source has
        /// none. The source's Points and Outline must be non-null. Thickness is copied here, though
        /// the point-based constructors never set it.
        /// </summary>
        public RebarShape2(RebarShape2 Source)
        {
            shapeData = default(RebarGeometry.PointPattern);
            RebarGeometry.PointPattern sourceData = Source.GetShapeData();
            shapeData.Points = new double[sourceData.Points.Length];
            sourceData.Points.CopyTo(shapeData.Points, 0);
            shapeData.StyleIndex = sourceData.StyleIndex;
            shapeData.Outline = new double[sourceData.Outline.Length];
            sourceData.Outline.CopyTo(shapeData.Outline, 0);
            shapeData.TypeIndex = sourceData.TypeIndex;
            if (sourceData.AxisVector != null)
            {
                shapeData.AxisVector = new double[sourceData.AxisVector.Length];
                sourceData.AxisVector.CopyTo(shapeData.AxisVector, 0);
            }
            else
            {
                shapeData.AxisVector = null;
            }
            if (sourceData.NormalVector != null)
            {
                shapeData.NormalVector = new double[sourceData.NormalVector.Length];
                sourceData.NormalVector.CopyTo(shapeData.NormalVector, 0);
            }
            else
            {
                shapeData.NormalVector = null;
            }
            if (sourceData.StartDirection != null)
            {
                shapeData.StartDirection = new double[sourceData.StartDirection.Length];
                sourceData.StartDirection.CopyTo(shapeData.StartDirection, 0);
            }
            else
            {
                shapeData.StartDirection = null;
            }
            if (sourceData.EndDirection != null)
            {
                shapeData.EndDirection = new double[sourceData.EndDirection.Length];
                sourceData.EndDirection.CopyTo(shapeData.EndDirection, 0);
            }
            else
            {
                shapeData.EndDirection = null;
            }
            shapeData.StartIndex = sourceData.StartIndex;
            shapeData.EndIndex = sourceData.EndIndex;
            shapeData.Radius = sourceData.Radius;
            shapeData.Label = sourceData.Label;
            shapeData.Width = sourceData.Width;
            shapeData.WebThickness = sourceData.WebThickness;
            shapeData.Height = sourceData.Height;
            shapeData.Variant = sourceData.Variant;
            shapeData.StartAngle = sourceData.StartAngle;
            shapeData.EndAngle = sourceData.EndAngle;
            shapeData.WebThickness = sourceData.WebThickness;
            shapeData.Thickness = sourceData.Thickness;
        }

        /// <summary>
        /// Same deep copy as the copy constructor above, taken from a pattern value.
        /// </summary>
        public RebarShape2(RebarGeometry.PointPattern Source)
        {
            shapeData = default(RebarGeometry.PointPattern);
            shapeData.Points = new double[Source.Points.Length];
            Source.Points.CopyTo(shapeData.Points, 0);
            shapeData.StyleIndex = Source.StyleIndex;
            shapeData.Outline = new double[Source.Outline.Length];
            Source.Outline.CopyTo(shapeData.Outline, 0);
            shapeData.TypeIndex = Source.TypeIndex;
            if (Source.AxisVector != null)
            {
                shapeData.AxisVector = new double[Source.AxisVector.Length];
                Source.AxisVector.CopyTo(shapeData.AxisVector, 0);
            }
            else
            {
                shapeData.AxisVector = null;
            }
            if (Source.NormalVector != null)
            {
                shapeData.NormalVector = new double[Source.NormalVector.Length];
                Source.NormalVector.CopyTo(shapeData.NormalVector, 0);
            }
            else
            {
                shapeData.NormalVector = null;
            }
            if (Source.StartDirection != null)
            {
                shapeData.StartDirection = new double[Source.StartDirection.Length];
                Source.StartDirection.CopyTo(shapeData.StartDirection, 0);
            }
            else
            {
                shapeData.StartDirection = null;
            }
            if (Source.EndDirection != null)
            {
                shapeData.EndDirection = new double[Source.EndDirection.Length];
                Source.EndDirection.CopyTo(shapeData.EndDirection, 0);
            }
            else
            {
                shapeData.EndDirection = null;
            }
            shapeData.StartIndex = Source.StartIndex;
            shapeData.EndIndex = Source.EndIndex;
            shapeData.Radius = Source.Radius;
            shapeData.Label = Source.Label;
            shapeData.Width = Source.Width;
            shapeData.WebThickness = Source.WebThickness;
            shapeData.Height = Source.Height;
            shapeData.Variant = Source.Variant;
            shapeData.StartAngle = Source.StartAngle;
            shapeData.EndAngle = Source.EndAngle;
            shapeData.WebThickness = Source.WebThickness;
            shapeData.Thickness = Source.Thickness;
        }

        public RebarGeometry.PointPattern GetShapeData()
        {
            return shapeData;
        }

        /// <summary>
        /// Stores the pattern as given; its arrays are not copied as the constructors copy them.
        /// </summary>
        public void SetShapeData(RebarGeometry.PointPattern data)
        {
            shapeData = data;
        }

        /// <summary>
        /// Delegates to the pattern's own ApplyTransform. Virtual, so derived shapes can override
        /// it.
        /// </summary>
        public virtual void Transform(TransformDbl transform)
        {
            shapeData.ApplyTransform(transform);
        }

        /// <summary>
        /// Delegates to PointPattern's == on the two patterns. Both operands must be non-null,
        /// since GetShapeData is called on each.
        /// </summary>
        public static bool operator ==(RebarShape2 left, RebarShape2 right)
        {
            if (left.GetShapeData() == right.GetShapeData())
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Negation of ==, with the same non-null requirement.
        /// </summary>
        public static bool operator !=(RebarShape2 left, RebarShape2 right)
        {
            if (left == right)
            {
                return false;
            }
            return true;
        }
    }
}
