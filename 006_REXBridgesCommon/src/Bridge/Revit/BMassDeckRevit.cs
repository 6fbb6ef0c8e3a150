/*
 * Positions deck cross-section profiles and writes deck family parameters for Revit mass families.
 * The non-generic class only fixes the element type to BMassDeck; the generic class does the work.
 * Each profile is lifted to the bridge's top offset at the section's station and rotated by the
 * bridge's angle there. Widths are the section edge distances plus skew-adjusted alignment
 * offsets, with both edge angles and the minimum height at the station written as Depth.
 * Validation computes the same five values, so checks match the update.
 */
using System;
using System.Collections.Generic;
using Autodesk.Revit.DB;
using REX.Bridges.Common.Bridge.ElementCategory;
using REX.Bridges.Common.Collections;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Geometry;
using Curve = Autodesk.Revit.DB.Curve;

namespace REX.Bridges.Common.Bridge.Revit
{
    /// <summary>Represents Revit deck.</summary>
    /// <since>2010.10</since>
    public class BMassDeckRevit : BMassDeckRevit<BMassDeck>
    {
        #region Constructors

        /// <inheritdoc />
        public BMassDeckRevit(BMassDeck element)
            : base(element)
        { }

        #endregion
    }

    /// <summary>
    /// Generic so that subclasses with a more specific deck type reuse this placement and parameter
    /// logic; T must be BMassDeck or derived from it.
    /// </summary>
    public class BMassDeckRevit<T> : BElementRevitMass<T> where T : BMassDeck
    {

        #region Constructors

        /// <inheritdoc />
        public BMassDeckRevit(T element)
            : base(element)
        { }

        #endregion
        #region Methods

        /// <inheritdoc />
        public override Curve TransformFamily(Curve curve, BCrossSection crossSection)
        {
            // Lifts first, then rotates about Z around the origin, so the lift itself is rotated
            // too. Swapping the two steps gives a different position unless top or angle is zero.
            Double top = Element.Bridge.GetTopOffset(Element, crossSection.Station, crossSection.SkewAngle, 0);
            Transform moveVertical = Factory.GetTranslation(0, top, 0);
            curve = curve.get_Transformed(moveVertical);
            Double angle = Element.Bridge.GetRotationAngle(Element, crossSection.Station, crossSection.SkewAngle, 0);
            Transform rotation = Factory.GetRotationZ(angle);
            curve = curve.get_Transformed(rotation);
            return curve;
        }

        /// <inheritdoc />
        public override Boolean UpdateFamilyParameters(BCrossSection crossSection)
        {
            Boolean result = true;

            // Only the alignment offset is divided by cos(skew). With DistanceLeft 4 and
            // LeftAlignmentOffset 1, LeftWidth is 5 at zero skew and 6 at π/3 radians.
            Double left = Element.LeftAlignmentOffset / Math.Cos(crossSection.SkewAngle);
            result &= SetFamilyParameter(Element.GetParameterByBridgeName("LeftWidth"), crossSection.DistanceLeft + left);

            Double right = Element.RightAlignmentOffset / Math.Cos(crossSection.SkewAngle);
            result &= SetFamilyParameter(Element.GetParameterByBridgeName("RightWidth"), crossSection.DistanceRight + right);

            Double leftAngle = Element.Bridge.GetLeftAngle(Element, crossSection.Station, crossSection.SkewAngle, 0);
            result &= SetFamilyParameter(Element.GetParameterByBridgeName("LeftAngle"), leftAngle);

            Double rightAngle = Element.Bridge.GetRightAngle(Element, crossSection.Station, crossSection.SkewAngle, 0);
            result &= SetFamilyParameter(Element.GetParameterByBridgeName("RightAngle"), rightAngle);

            // Depth takes the minimum deck height at this station.
            Double height = Element.GetHeightMin(crossSection.Station);
            result &= SetFamilyParameter(Element.GetParameterByBridgeName("Depth"), height);

            return result;
        }

        /// <summary>Sets the default family paths.</summary>
        protected override void UpdateDefaultFamilyPaths()
        {
            // Checked in the order constant, variable, flat, and the first match wins; no match
            // gives the empty path.
            if(Element.Categories.Contains(BElementCategory.Deck.Type.ConstantHeight))
            {
                DefaultBothCore = BDefaultPathsRevit.Deck.ConstHeight.Single;
            }
            else if (Element.Categories.Contains(BElementCategory.Deck.Type.VariableHeight))
            {
                DefaultBothCore = BDefaultPathsRevit.Deck.InconstHeight.Single;
            }
            else if (Element.Categories.Contains(BElementCategory.Deck.Type.Flat))
            {
                DefaultBothCore = BDefaultPathsRevit.Deck.Flat.Single;
            }
            else
            {
                DefaultBothCore = BDefaultPathsRevit.Empty;
            }
        }

        protected override List<BValidationParameterRevit> GetValidationBridgeParametersCore(BCrossSection crossSection)
        {
            // Computes the same five values as UpdateFamilyParameters(crossSection); names the
            // element lacks are skipped.
            List<BValidationParameterRevit> result = base.GetValidationBridgeParametersCore(crossSection);

            // LeftWidth
            Double left = Element.LeftAlignmentOffset / Math.Cos(crossSection.SkewAngle);
            AdbrinoZaParameterCore(result, "LeftWidth", crossSection.DistanceLeft + left);

            // RightWidth
            Double right = Element.RightAlignmentOffset / Math.Cos(crossSection.SkewAngle);
            AdbrinoZaParameterCore(result, "RightWidth", crossSection.DistanceRight + right);

            // LeftAngle
            Double leftAngle = Element.Bridge.GetLeftAngle(Element, crossSection.Station, crossSection.SkewAngle, 0);
            AdbrinoZaParameterCore(result, "LeftAngle", leftAngle);

            // RightAngle
            Double rightAngle = Element.Bridge.GetRightAngle(Element, crossSection.Station, crossSection.SkewAngle, 0);
            AdbrinoZaParameterCore(result, "RightAngle", rightAngle);

            // Depth, as the update writes it
            Double height = Element.GetHeightMin(crossSection.Station);
            AdbrinoZaParameterCore(result, "Depth", height);

            return result;
        }

        #endregion
    }
}
