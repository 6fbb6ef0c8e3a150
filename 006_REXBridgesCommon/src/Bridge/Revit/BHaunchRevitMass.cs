using System;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Bridge.ElementCategory;

namespace REX.Bridges.Common.Bridge.Revit
{
    /// <summary>
    /// Represents the Revit mass family of a BHaunch.
    /// </summary>
    internal class BHaunchRevitMass : BElementRevitMass<BHaunch>
    {
        /// <summary>
        /// Initializes a new instance of the BHaunchRevitMass class.
        /// </summary>
        /// <param name="element">The haunch.</param>
        public BHaunchRevitMass(BHaunch element)
            : base(element)
        {
        }
        /// <summary>
        /// Returns the curve unchanged.
        /// </summary>
        /// <param name="curve">The curve.</param>
        /// <returns></returns>
        public override Autodesk.Revit.DB.Curve TransformFamily(Autodesk.Revit.DB.Curve curve)
        {
            return curve;
        }
        /// <summary>
        /// Moves the curve to the side offset and top of the haunch at the given cross-section.
        /// </summary>
        /// <param name="curve">The curve.</param>
        /// <param name="crossSection">The cross-section.</param>
        /// <returns></returns>
        public override Autodesk.Revit.DB.Curve TransformFamily(Autodesk.Revit.DB.Curve curve, BCrossSection crossSection)
        {
            var sideOffset = Element.GetSideOffset(crossSection);
            // The point at the side offset is mapped back to global coordinates and only its
            // height is kept as the base elevation.
            var elevation = crossSection.TransformBack(crossSection.GetPoint(sideOffset)).Z;
            // The top offset of the haunch from the bridge is added to reach the haunch top.
            elevation += Element.Bridge.GetTopOffset(Element, crossSection, sideOffset);
            // The offset is negated on the family's X axis; Z of the translation stays zero
            // because the elevation goes into Y.
            var translation = Factory.GetTranslation(-sideOffset, elevation, 0d);
            curve = curve.get_Transformed(translation);
            return curve;
        }
        /// <summary>
        /// Updates the family parameters that depend on the haunch type.
        /// </summary>
        /// <returns></returns>
        public override Boolean UpdateFamilyParameters()
        {
            var result = true;
            var minHeight = Element.MinHeight;
            // Results are combined with &=, so every parameter is still set and a single failure
            // makes the whole update false.
            result &= SetFamilyParameter(Element.GetParameterByBridgeName("HaunchMinHeight"), minHeight);
            // The category checks are independent; a haunch with both types gets both parameters.
            if (Element.Categories.Contains(BElementCategory.Haunch.Type.AngleOnly))
            {
                var haunchAngle = Element.HaunchAngle;
                result &= SetFamilyParameter(Element.GetParameterByBridgeName("HaunchBottomAngle"), haunchAngle);
            }
            if (Element.Categories.Contains(BElementCategory.Haunch.Type.AngleAndStraight))
            {
                var heightWithAngle = Element.HeightWithAngle;
                result &= SetFamilyParameter(Element.GetParameterByBridgeName("TopHeight"), heightWithAngle);
            }
            return result;
        }
        /// <summary>
        /// Updates the family parameters at the given cross-section.
        /// </summary>
        /// <param name="crossSection">The cross-section.</param>
        /// <returns></returns>
        public override Boolean UpdateFamilyParameters(BCrossSection crossSection)
        {
            var result = true;
            var width = Element.Width;
            result &= SetFamilyParameter(Element.GetParameterByBridgeName("HaunchWidth"), width);
            var sideOffset = Element.GetSideOffset(crossSection);
            var height = Element.GetHeight(crossSection);
            // Here the height at this cross-section fills HaunchMinHeight, while the parameterless
            // overload fills it with MinHeight.
            result &= SetFamilyParameter(Element.GetParameterByBridgeName("HaunchMinHeight"), height);
            var angle = crossSection.GetAngle(sideOffset);
            result &= SetFamilyParameter(Element.GetParameterByBridgeName("HaunchAngle"), angle);
            return result;
        }
        /// <summary>
        /// Selects the default family path from the haunch type.
        /// </summary>
        protected override void UpdateDefaultFamilyPaths()
        {
            // AngleAndStraight is checked first, so it wins over the other types when several are
            // present; none present gives the empty path.
            if (Element.Categories.Contains(BElementCategory.Haunch.Type.AngleAndStraight))
                DefaultBothCore = BDefaultPathsRevit.Haunch.AngleAndStraight;
            else if (Element.Categories.Contains(BElementCategory.Haunch.Type.AngleOnly))
                DefaultBothCore = BDefaultPathsRevit.Haunch.AngleOnly;
            else if (Element.Categories.Contains(BElementCategory.Haunch.Type.Straight))
                DefaultBothCore = BDefaultPathsRevit.Haunch.Straight;
            else
                DefaultBothCore = BDefaultPathsRevit.Empty;
        }
    }
}
