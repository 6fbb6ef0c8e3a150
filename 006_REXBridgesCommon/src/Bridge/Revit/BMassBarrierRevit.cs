/*
 * Places barrier profiles in a bridge mass family and sets their family parameters for each cross
 * section. Right-side profiles are first mirrored, then shifted outward past the section edge and
 * down by the vertical offset. Unsloped barriers are then rotated by the edge angle, while sloped
 * barriers are dropped by the slope times their distance. Width is divided by cos(skew), and
 * sloped barriers also get a BottomAngle. Validation builds the same values, so checks match what
 * the update writes, and the default family path follows the barrier category.
 */
using System;
using Autodesk.Revit.DB;
using REX.Bridges.Common.Bridge.ElementCategory;
using REX.Bridges.Common.Collections;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Utilities;
using Curve = Autodesk.Revit.DB.Curve;

namespace REX.Bridges.Common.Bridge.Revit
{
    /// <summary>Represents the barriers mass family.</summary>
    /// <since>2011.3</since>
    public class BMassBarrierRevit : BElementRevitMass<BMassBarrier>
    {
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="BMassBarrierRevit" /> class.
        /// </summary>
        /// <param name="element">The interface element.</param>
        /// <since>2011.3</since>
        public BMassBarrierRevit(BMassBarrier element)
            : base(element)
        { }

        #endregion

        #region Methods

        /// <summary>
        /// Transforms the family.
        /// </summary>
        /// <param name="curve">The curve.</param>
        /// <since>2011.4.1.0000</since>
        public override Curve TransformFamily(Curve curve)
        {
            // Right-side profiles are reflected in the plane through the origin with normal
            // BasisX, so x becomes -x: a point at x = 0.3 moves to x = -0.3.
            if (Element.Side.Contains(BElementSides.Right))
            {
                Transform reflection = Transform.get_Reflection(new Plane(XYZ.BasisX, XYZ.Zero));
                curve = curve.get_Transformed(reflection);
            }
            return curve;
        }

        /// <summary>
        /// Transforms the curve.
        /// </summary>
        /// <param name="curve">The curve.</param>
        /// <param name="crossSection">The cross section.</param>
        /// <since>2011.2</since>
        public override Curve TransformFamily(Curve curve, BCrossSection crossSection)
        {
            // The offset is divided by cos(skew): 0.5 stays 0.5 at zero skew and becomes 1.0 at
            // π/3 radians.
            Double horizontalOffset = Element.HorizontalOffset / Math.Cos(crossSection.SkewAngle);
            // Place
            if (Element.Side.Contains(BElementSides.Right))
            {
                // Right barriers move +x past DistanceRight and left barriers move -x past
                // DistanceLeft, both dropping by VerticalOffset. With DistanceRight 5, offset 0.5,
                // skew 0 and VerticalOffset 0.2, the shift is (5.5, -0.2, 0). A side with neither
                // flag is not moved.
                Transform moveHorizontal = Factory.GetTranslation(crossSection.DistanceRight + horizontalOffset, -Element.VerticalOffset, 0);
                curve = curve.get_Transformed(moveHorizontal);
            }
            else if (Element.Side.Contains(BElementSides.Left))
            {
                Transform moveHorizontal = Factory.GetTranslation(-crossSection.DistanceLeft - horizontalOffset, -Element.VerticalOffset, 0);
                curve = curve.get_Transformed(moveHorizontal);
            }
            // Slope
            if (Element.Categories.Contains(BElementCategory.Barrier.Type.Unsloped))
            {
                // Unsloped barriers are rotated about Z by the edge angle, which is negated on the
                // right side.
                if (Element.Side.Contains(BElementSides.Right))
                {
                    Transform moveHorizontal = Factory.GetRotationZ(-crossSection.AngleRight);
                    curve = curve.get_Transformed(moveHorizontal);
                }
                else if (Element.Side.Contains(BElementSides.Left))
                {
                    Transform moveHorizontal = Factory.GetRotationZ(crossSection.AngleLeft);
                    curve = curve.get_Transformed(moveHorizontal);
                }
            }
            else if (Element.Categories.Contains(BElementCategory.Barrier.Type.Sloped))
            {
                // Sloped barriers are not rotated; they drop by the slope times their distance.
                // SlopeRight 0.02 at distance 5.5 gives -0.11 in y.
                if (Element.Side.Contains(BElementSides.Right))
                {
                    Transform moveVertical = Factory.GetTranslation(0, -crossSection.SlopeRight * (crossSection.DistanceRight + horizontalOffset), 0);
                    curve = curve.get_Transformed(moveVertical);
                }
                else if (Element.Side.Contains(BElementSides.Left))
                {
                    Transform moveVertical = Factory.GetTranslation(0, -crossSection.SlopeLeft * (crossSection.DistanceLeft + horizontalOffset), 0);
                    curve = curve.get_Transformed(moveVertical);
                }
            }
            return curve;
        }

        /// <inheritdoc />
        public override Boolean UpdateFamilyParameters()
        {
            Boolean result = base.UpdateFamilyParameters();
            result &= SetFamilyParameter(Element.GetParameterByBridgeName("Height"), Element.Height);
            return result;
        }

        /// <inheritdoc />
        public override Boolean UpdateFamilyParameters(BCrossSection crossSection)
        {
            Boolean result = true;
            // Width
            Double width = Element.Width / Math.Cos(crossSection.SkewAngle);
            // Width is written divided by cos(skew), matching the offset above.
            result &= SetFamilyParameter(Element.GetParameterByBridgeName("Width"), width);
            // Angle
            if (Element.Categories.Contains(BElementCategory.Barrier.Type.Sloped))
            {
                // Any side without the Left flag, including Right, takes AngleRight.
                Double angle = Element.Side.Contains(BElementSides.Left) ? crossSection.AngleLeft : crossSection.AngleRight;
                result &= SetFamilyParameter(Element.GetParameterByBridgeName("BottomAngle"), angle);
            }

            return result;
        }

        /// <summary>Sets the default family paths.</summary>
        protected override void UpdateDefaultFamilyPaths()
        {
            // Sloped is tested first, so an element in both categories gets the sloped path;
            // neither category gives the empty path.
            if (Element.Categories.Contains(BElementCategory.Barrier.Type.Sloped))
            {
                DefaultBothCore = BDefaultPathsRevit.Barrier.Sloped;
            }
            else if (Element.Categories.Contains(BElementCategory.Barrier.Type.Unsloped))
            {
                DefaultBothCore = BDefaultPathsRevit.Barrier.Unsloped;
            }
            else
            {
                DefaultBothCore = BDefaultPathsRevit.Empty;
            }
        }

        /// <summary>Gets validation bridge parameters.</summary>
        protected override System.Collections.Generic.List<BValidationParameterRevit> GetValidationBridgeParametersCore(BCrossSection crossSection)
        {
            // Builds the same values that UpdateFamilyParameters writes: Height, skew-adjusted
            // Width and, for sloped barriers, BottomAngle. Names the element lacks are skipped.
            System.Collections.Generic.List<BValidationParameterRevit> result = base.GetValidationBridgeParametersCore(crossSection);

            // Height
            AdbrinoZaParameterCore(result, "Height", Element.Height);

            // Width
            Double width = Element.Width / Math.Cos(crossSection.SkewAngle);
            AdbrinoZaParameterCore(result, "Width", width);

            // Angle
            if (Element.Categories.Contains(BElementCategory.Barrier.Type.Sloped))
            {
                Double angle = Element.Side.Contains(BElementSides.Left) ? crossSection.AngleLeft : crossSection.AngleRight;
                AdbrinoZaParameterCore(result, "BottomAngle", angle);
            }

            return result;
        }
        #endregion
    }
}
