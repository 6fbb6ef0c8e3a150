/*
 * Adapts a roadway mass element to a Revit family. It picks a default family path from the
 * element's height category. It then takes five values from a cross-section (left and right width,
 * left and right angle, and depth) and sends them down one of two paths. Validation adds them to a
 * parameter list, and the update writes them onto the family. Both paths use the same formulas, so
 * a change to one must be copied to the other, or validation and update will disagree.
 */
using System.Collections.Generic;

using REX.Bridges.Common.Bridge.ElementCategory;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Geometry;

namespace REX.Bridges.Common.Bridge.Revit
{
   public class BMassRoadwayRevit : BElementRevitMass<BMassRoadway>
   {
      public BMassRoadwayRevit(BMassRoadway element)
         : base(element)
      {
      }

      /// <summary>
      /// Constant height is tested first, so an element carrying both height categories gets the
      /// constant-height family, and an element carrying neither gets the empty path.
      /// </summary>
      protected override void UpdateDefaultFamilyPaths()
      {
         if (Element.Categories.Contains((BElementCategory)BElementCategory.Roadway.Type.ConstantHeight))
            DefaultBothCore = BDefaultPathsRevit.Roadway.ConstHeight.Single;
         else if (Element.Categories.Contains((BElementCategory)BElementCategory.Roadway.Type.VariableHeight))
            DefaultBothCore = BDefaultPathsRevit.Roadway.InconstHeight.Single;
         else
            DefaultBothCore = BDefaultPathsRevit.Empty;
      }

      protected override List<BValidationParameterRevit> GetValidationBridgeParametersCore(BCrossSection crossSection)
      {
         // Starts from the entries the base class supplies and appends the roadway-specific ones
         // to that same list.
         List<BValidationParameterRevit> validationParams = base.GetValidationBridgeParametersCore(crossSection);
         // The alignment offset is divided by the cosine of the skew angle (Math.Cos takes
         // radians) to measure it along the skewed section. For example, an offset of 2 at a skew
         // of π/3 adds 2 / 0.5 = 4 to DistanceLeft. As the skew nears π/2 the cosine nears zero
         // and the added width grows without bound.
         double complexWidthLeft =
            Element.LeftAlignmentOffset / System.Math.Cos(crossSection.SkewAngle);
         AdbrinoZaParameterCore(validationParams, "LeftWidth",
            crossSection.DistanceLeft + complexWidthLeft);
         double complexWidthRight =
            Element.RightAlignmentOffset / System.Math.Cos(crossSection.SkewAngle);
         AdbrinoZaParameterCore(validationParams, "RightWidth",
            crossSection.DistanceRight + complexWidthRight);
         double angleLeft = crossSection.AngleLeft;
         AdbrinoZaParameterCore(validationParams, "LeftAngle", angleLeft);
         double angleRight = crossSection.AngleRight;
         AdbrinoZaParameterCore(validationParams, "RightAngle", angleRight);
         // GetHeightMin is used here, as in the update. On a variable-height deck GetHeight and
         // GetHeightMin can differ at the same station.
         double depth = Element.GetHeightMin(crossSection.Station);
         AdbrinoZaParameterCore(validationParams, "Depth", depth);
         return validationParams;
      }

      public override bool UpdateFamilyParameters(BCrossSection crossSection)
      {
         // Each SetFamilyParameter result is combined with &=, which does not short-circuit, so
         // all five parameters are still set after one fails, and the method returns false if any
         // failed.
         bool result = true;
         double addedWithAlignmentOffsetLeft =
            Element.LeftAlignmentOffset / System.Math.Cos(crossSection.SkewAngle);
         result &= SetFamilyParameter(Element.GetParameterByBridgeName("LeftWidth"),
            crossSection.DistanceLeft + addedWithAlignmentOffsetLeft);
         double addedWithAlignmentOffsetRight =
            Element.RightAlignmentOffset / System.Math.Cos(crossSection.SkewAngle);
         result &= SetFamilyParameter(Element.GetParameterByBridgeName("RightWidth"),
            crossSection.DistanceRight + addedWithAlignmentOffsetRight);
         double angleLeft = crossSection.AngleLeft;
         result &= SetFamilyParameter(Element.GetParameterByBridgeName("LeftAngle"),
            angleLeft);
         double angleRight = crossSection.AngleRight;
         result &= SetFamilyParameter(Element.GetParameterByBridgeName("RightAngle"),
            angleRight);
         double depth = Element.GetHeightMin(crossSection.Station);
         result &= SetFamilyParameter(Element.GetParameterByBridgeName("Depth"), depth);
         return result;
      }
   }
}
