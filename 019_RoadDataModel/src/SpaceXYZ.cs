/*
 * A point whose height may be absent, carrying a name, point code, id, a length value and links to
 * the horizontal and vertical elements it lies on. Comparisons use a fixed tolerance per axis, and
 * Clone copies the values while sharing the linked elements.
 */
using System;
using RoadDataModel.Common;
using RoadDataModel.Curves;
using RoadDataModel.Curves.Vertical;
using RoadDataModel.Curves.Horizontal;
using RoadDataModel.Topography;

namespace RoadDataModel.Common
{
    [Serializable]
    public class SpaceXYZ : TemporaryXYZ
    {
        private string _name;
        private PointCodeEnum _code;
        private int _id;
        private double _lengthX;
        private IHorizontalElement _hAppendant;
        private IVerticalElement _vAppendant;

        /// <summary>
        /// Public constructor
        /// </summary>
        /// <param name="x"></param>
        /// <param name="y"></param>
        /// <param name="z"></param>
        public SpaceXYZ(double x, double y, double? z)
            : base(x, y, z)
        {
        }

        /// <summary>
        /// Creates a point with no height, which Equal3D and ToString treat as missing.
        /// </summary>
        public SpaceXYZ(double x, double y)
            : base(x, y, null)
        {
        }

        public SpaceXYZ()
            : base() { }

        /// <summary>
        /// Convert topography point to 3DSpaceXYZ
        /// </summary>
        /// <param name="topoPoint"></param>
        public SpaceXYZ(TopographyPoint topoPoint)
            : base(topoPoint.X, topoPoint.Y, topoPoint.Z) { }

        /// <summary>
        /// Gets or sets name
        /// </summary>
        public string Name
        {
            get { return this._name; }
            set { this._name = value; }
        }

        /// <summary>
        /// Gets or sets code
        /// </summary>
        public PointCodeEnum Code
        {
            get { return this._code; }
            set { this._code = value; }
        }

        /// <summary>
        /// Gets or sets id
        /// </summary>
        public int Id
        {
            get { return this._id; }
            set { this._id = value; }
        }

        /// <summary>
        /// Stored in _lengthX; this class never reads it itself, it only travels with the point and
        /// through Clone.
        /// </summary>
        public double Length
        {
            get { return this._lengthX; }
            set { this._lengthX = value; }
        }

        /// <summary>
        /// Gets or sets Horizontal Segment
        /// </summary>
        public IHorizontalElement HorizontalSegment
        {
            get { return this._hAppendant; }
            set { this._hAppendant = value; }
        }

        /// <summary>
        /// Gets or sets Vertical Segment
        /// </summary>
        public IVerticalElement VerticalSegment
        {
            get { return this._vAppendant; }
            set { this._vAppendant = value; }
        }

        /// <summary>
        /// Copies coordinates and attributes into a new point; the horizontal and vertical element
        /// references are assigned as they are, so both points refer to the same element objects.
        /// </summary>
        public SpaceXYZ Clone()
        {
            SpaceXYZ res = new SpaceXYZ();
            res.X = this.X;
            res.Y = this.Y;
            res.Z = this.Z;
            res.Name = this.Name;
            res.Length = this.Length;
            res.Id = this.Id;
            res.Code = this.Code;

            res.HorizontalSegment = this.HorizontalSegment;
            res.VerticalSegment = this.VerticalSegment;

            return res;
        }

        /// <summary>
        /// Returns a string that represents the current object.
        /// </summary>
        /// <returns>
        /// A string that represents the current object.
        /// </returns>
        public override string ToString()
        {
            // Numbers follow the current culture, and a null name or height prints as nothing.
            // Example: an unnamed point (1.5, 2) without height gives "{1.5, 2, }".
            return Name + "{" + X + ", " + Y + ", " + Z + "}";
        }

        public string HorizontalPartName
        {
            get
            {
                // Gives empty text instead of null when no element is linked, so the name can be
                // shown directly.
                if (this._hAppendant != null)
                {
                    return this._hAppendant.ToString();
                }
                else
                {
                    return string.Empty;
                }
            }
        }

        public string VerticalPartName
        {
            get
            {
                if (this._vAppendant != null)
                {
                    return this._vAppendant.ToString();
                }
                else
                {
                    return string.Empty;
                }
            }

        }

        /// <summary>
        /// Each axis must differ by strictly less than the tolerance; the two points are not
        /// required to agree on height.
        /// </summary>
        public bool Equal2D(RoadDataModel.Common.SpaceXYZ otherPoint)
        {
            bool equal = true;
            equal &= (Math.Abs(this.X - otherPoint.X) < Constants.DeltaInDoubleComparsion);
            equal &= (Math.Abs(this.Y - otherPoint.Y) < Constants.DeltaInDoubleComparsion);
            return equal;
        }

        public bool Equal3D(RoadDataModel.Common.SpaceXYZ otherPoint)
        {
            bool equal = Equal2D(otherPoint);
            // Heights are compared only when both points have one, so a point without height
            // equals any point with the same X and Y. Example: (1, 2, null) equals (1, 2, 50).
            if ((this.Z != null) && (otherPoint.Z != null))
                equal &= (Math.Abs(this.Z.Value - otherPoint.Z.Value) < Constants.DeltaInDoubleComparsion);

            return equal;
        }

        /// <summary>
        /// Type of point
        /// </summary>
        public enum PointCodeEnum
        {
            PI, cl, MON, AlignmentChange, ProfileChange, BothAlignAndProfileChange, SurfacePoint
        }
    }
}
