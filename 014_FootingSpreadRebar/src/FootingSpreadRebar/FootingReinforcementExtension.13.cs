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
        /// Exports the rebar set with the family path the controller gives.
        /// </summary>
        private bool ExportRebarSetDefault(CalculationResult result, PointGeometryData pointData)
        {
            return ExportRebarSet(result, pointData, Controller.GetFamilyPath());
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
