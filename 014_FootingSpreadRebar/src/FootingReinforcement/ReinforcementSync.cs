using REX.Common;
using REX.DReinfFootingSpread;

namespace FootingReinforcement
{
    /// <summary>
    /// Keeps the stirrup page's picture variant in step with the footing data: the variant (0, 1
    /// or 2) is the number of stirrup layers the pier takes, from none for a low pier to two.
    /// </summary>
    internal class ReinforcementSync
    {
        private readonly RexExtensions.FootingSpreadExtension2 extension;
        private int variant;

        public ReinforcementSync(RexExtensions.FootingSpreadExtension2 Extension)
        {
            extension = Extension;
        }

        public int GetVariant()
        {
            return variant;
        }

        /// <summary>
        /// Recomputes the variant from the pier height above the footing and the stirrup spacing.
        /// </summary>
        public void Update()
        {
            FootingReinforcementData data = extension.GetFootingData();
            DataGeometry geometry = data.Geometry;
            double pier = geometry.Hs;
            double spacing = data.Stirrups.Cover > 0 ? data.Stirrups.Cover : 0;
            if (pier <= 0) variant = 0;
            else if (spacing <= 0 || pier <= 2 * spacing) variant = 1;
            else variant = 2;
        }
    }
}
