using Autodesk.Revit.DB;

using REX.Common;
using FootingReinforcement;
using RexExtensions;

namespace FootingSpreadRebar
{
    /// <summary>
    /// The footing handler's helpers that the other parts call: hook segments by angle, the
    /// default rebar set export, the view refresh and the concrete strength of the counted
    /// elements.
    /// </summary>
    internal partial class FootingReinforcementExtension : REXExtensionObject, IExportCommand
    {
        /// <summary>
        /// A hook segment of the given angle in whole degrees (labelled as the hook pages label it);
        /// null for a straight end.
        /// </summary>
        private global::Geometry.PolarSegment CreateHookSegment(int angle)
        {
            if (angle == 0) return null;
            return new global::Geometry.PolarSegment(BuildHookAngleLabel(angle), angle, 0.0);
        }

        /// <summary>
        /// Exports the rebar set of a layout built on the model's own bar and hook types (the
        /// detailed builders), into the bar sets as GenerateFootingRebars reads them: the main bars
        /// with the distribution added to each (LinkItems, LinkHooks; the bar placement reads them
        /// so too), the dowels (AnchorItems) and the stirrups with their distributions (BarItems,
        /// HookItems). No family database: the types are already in the model.
        /// </summary>
        private bool ExportRebarSetDefault(CalculationResult result, PointGeometryData pointData)
        {
            FootingReinforcementData data = ((ExtensionHost)ThisExtension).GetReinforcementData();
            if (result.MainBars != null)
                for (int i = 0; i < result.MainBars.Length; i++)
                {
                    data.BarSets.LinkItems().Add(new BarEntry(result.MainBars[i]));
                    data.BarSets.LinkHooks().Add(new CurveEntry(result.MainBarDistributions != null && i < result.MainBarDistributions.Length ? result.MainBarDistributions[i] : null));
                }
            if (result.Dowels != null)
                foreach (FootingReinforcement.BarGeometry dowel in result.Dowels)
                    data.BarSets.AnchorItems().Add(new BarEntry(dowel));
            for (int i = 0; i < result.StirrupCount; i++)
            {
                data.BarSets.BarItems().Add(new RebarBar(result.Stirrup));
                data.BarSets.HookItems().Add(new CurveEntry(result.StirrupDistributions != null && i < result.StirrupDistributions.Length ? result.StirrupDistributions[i] : null));
            }
            return true;
        }

        /// <summary>
        /// Brings the host's view up to date with the rebars created or removed.
        /// </summary>
        private void RefreshView(ExtensionHost ext)
        {
            RevitDocument.Regenerate();
        }

        /// <summary>
        /// Takes the concrete strength of the counted elements where the calculation gave none.
        /// </summary>
        private void ApplyLayoutInfo(ref ConcreteStrength strength)
        {
            ConcreteStrength counted = ElementCounter.GetLayoutInfo();
            if (strength == null) strength = new ConcreteStrength();
            if (strength.Value <= 0 && counted != null)
            {
                strength.Value = counted.Value;
                strength.IsMetric = counted.IsMetric;
            }
        }
    }
}
