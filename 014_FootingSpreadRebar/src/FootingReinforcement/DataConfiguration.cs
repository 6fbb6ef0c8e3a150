using Geometry;
using Measurement;

namespace FootingReinforcement
{
    /// <summary>
    /// The choices the host model offers the pages: bar sizes, hook types and cover types (kept in
    /// the footing data's catalog), and the cover types chosen for the bottom and lateral faces.
    /// </summary>
    internal class DataConfiguration
    {
        public readonly ConfigurationOptions Options;
        public readonly CoverTypeChoice bottomCoverType = new CoverTypeChoice();
        public readonly CoverTypeChoice lateralCoverType = new CoverTypeChoice();

        /// <summary>
        /// True when the selection check also asks for the bar types of the model.
        /// </summary>
        public bool ScaleFlag;

        public DataConfiguration(FootingReinforcementData data)
        {
            Options = new ConfigurationOptions(data);
        }

        public bool GetScaleFlag()
        {
            return ScaleFlag;
        }

        /// <summary>
        /// The cover type chosen for one face.
        /// </summary>
        internal class CoverTypeChoice
        {
            public NamedDistance CoverTypeItem;
        }

        /// <summary>
        /// Fills the data's catalog with what the host model offers.
        /// </summary>
        internal class ConfigurationOptions
        {
            private readonly FootingReinforcementData data;

            public ConfigurationOptions(FootingReinforcementData data)
            {
                this.data = data;
            }

            public void ClearRebarStrength() { data.Catalog.ClearShapes(); }
            public void ClearRebarDiam() { data.Catalog.ClearAngles(); }
            public void ClearCoverTypes() { data.Catalog.ClearDistances(); }
            public void AddRebarStrengthItem(BarBendingShape shape) { data.Catalog.AddShape(shape); }
            public void AddRebarHoopItem(PolarSegment hook) { data.Catalog.AddAngle(hook); }
            public void AddCoverType(NamedDistance cover) { data.Catalog.AddDistance(cover); }
        }
    }
}
