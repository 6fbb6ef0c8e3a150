using System.Linq;

namespace REX.API.Reinforcement.RetainingWall
{
    /// <summary>
    /// Vertical reinforcement bar parameters.
    /// </summary>
    public class ReinfVertical
    {

        //============
        //   FIELDS
        //============
        
        /// <summary>
        /// Vertical reinforcement type.
        /// </summary>
        private VerticalReinforcementType m_type;

        /// <summary>
        /// Cover - vertical reinforcement - if zero - cover not defined.
        /// </summary>
        private Cover m_cover;

        /// <summary>
        /// Bar1 - vertical reinforcement - band of different bar diameter possible.
        /// </summary>
        private Rebar m_bar1;

        /// <summary>
        /// Bar2 - vertical reinforcement - band of different bar diameter possible.
        /// </summary>
        private Rebar m_bar2;

        /// <summary>
        /// Bar3 - vertical reinforcement - band of different bar diameter possible.
        /// </summary>
        private Rebar m_bar3;

        /// <summary>
        /// Spacing of vertical reinforcement - read from bar1 - rebar parameter.
        /// </summary>
        private double m_spacingBar1;

        /// <summary>
        /// Anchorage length of vertical reinforcement.
        /// </summary>
        private double m_anchorageLengthBar1;

        /// <summary>
        /// Dimension of main geometry have matter in hook creation of main reinforcement.
        /// </summary>
        private double m_dimensionBar1;

        /// <summary>
        /// If true distance bar.
        /// </summary>
        private bool m_checkedDistanceBar;

        /// <summary>
        /// Distance between bar at the anchorage punctation.
        /// </summary>
        private double m_distanceBarAnchorage;

        /// <summary>
        /// Spacing of vertical reinforcement - read from bar2 - rebar parameter.
        /// </summary>
        private double m_spacingBar2;

        /// <summary>
        /// Anchorage length of vertical reinforcement.
        /// </summary>
        private double m_anchorageLengthBar2;

        /// <summary>
        /// Dimension of main geometry have matter in hook creation of main reinforcement.
        /// </summary>
        private double m_dimensionBar2;

        /// <summary>
        /// Spacing of vertical reinforcement - read from bar3 - rebar parameter.
        /// </summary>
        private double m_spacingBar3;

        /// <summary>
        /// Anchorage length of vertical reinforcement.
        /// </summary>
        private double m_anchorageLengthBar3;

        /// <summary>
        /// Dimension of main geometry have matter in hook creation of main reinforcement.
        /// </summary>
        private double m_dimensionBar3;

        //==============
        //   METHODS
        //==============
        
        /// <summary>
        /// Constructor
        /// </summary>
        public ReinfVertical()
        {
            // Clear sets the defaults, so the type is ReinfType1 and there are no bars.
            Clear();
        }

        /// <summary>
        /// "Clear()" - Clear member variable.
        /// </summary>
        public void Clear()
        {
            // ReinfType1 is the reset type.
            m_type = VerticalReinforcementType.ReinfType1;
            // The cover resets to null; a null cover is the unset case.
            m_cover = null;
            // Bar1, Bar2 and Bar3 are separate bands that may use different diameters, and all
            // three reset to null.
            m_bar1 = null;
            m_bar2 = null;
            m_bar3 = null;
            // Each band has its own spacing, anchorage length and dimension, and all of them reset
            // to 0.0.
            m_spacingBar1 = 0.0;
            m_anchorageLengthBar1 = 0.0;
            m_dimensionBar1 = 0.0;
            // The distance-bar flag resets to false, and DistanceBarAnchorage applies only when
            // the flag is on.
            m_checkedDistanceBar = false;
            m_distanceBarAnchorage = 0.0;
            m_spacingBar2 = 0.0;
            m_anchorageLengthBar2 = 0.0;
            m_dimensionBar2 = 0.0;
            m_spacingBar3 = 0.0;
            m_anchorageLengthBar3 = 0.0;
            m_dimensionBar3 = 0.0;
        }

        /// <summary>
        /// "ReinforcementType" - Vertical reinforcement type.
        /// </summary>
        public VerticalReinforcementType ReinforcementType
        {
            get { return m_type; }
            set { m_type = value; }
        }

        /// <summary>
        /// "Cover" - Cover - vertical reinforcement - if zero - cover not defined.
        /// </summary>
        public Cover Cover
        {
            // The cover reference is stored as given, and null is allowed.
            get { return m_cover; }
            set { m_cover = value; }
        }

        /// <summary>
        /// "Bar1" - Bar1 - vertical reinforcement - band of different bar diameter possible.
        /// </summary>
        public Rebar Bar1
        {
            get { return m_bar1; }
            set { m_bar1 = value; }
        }

        /// <summary>
        /// "Bar2" - Bar2 - vertical reinforcement - band of different bar diameter possible.
        /// </summary>
        public Rebar Bar2
        {
            get { return m_bar2; }
            set { m_bar2 = value; }
        }

        /// <summary>
        /// "Bar3" - Bar3 - vertical reinforcement - band of different bar diameter possible.
        /// </summary>
        public Rebar Bar3
        {
            get { return m_bar3; }
            set { m_bar3 = value; }
        }

        /// <summary>
        /// "SpacingBar1" - Spacing of vertical reinforcement - read from bar1 - rebar parameter.
        /// </summary>
        public double SpacingBar1
        {
            // The spacing for Bar1 is stored here as its own value and is not read back from the
            // Rebar.
            get { return m_spacingBar1; }
            set { m_spacingBar1 = value; }
        }

        /// <summary>
        /// "AnchorageLengthBar1" - Anchorage length of vertical reinforcement.
        /// </summary>
        public double AnchorageLengthBar1
        {
            get { return m_anchorageLengthBar1; }
            set { m_anchorageLengthBar1 = value; }
        }

        /// <summary>
        /// "DimensionBar1" - Dimension of main geometry have matter in hook creation of main reinforcement.
        /// </summary>
        public double DimensionBar1
        {
            // This dimension is used when the hook of the Bar1 band is created.
            get { return m_dimensionBar1; }
            set { m_dimensionBar1 = value; }
        }

        /// <summary>
        /// "CheckedDistanceBar" - If true distance bar.
        /// </summary>
        public bool CheckedDistanceBar
        {
            get { return m_checkedDistanceBar; }
            set { m_checkedDistanceBar = value; }
        }

        /// <summary>
        /// "DistanceBarAnchorage" - Distance between bar at the anchorage punctation.
        /// </summary>
        public double DistanceBarAnchorage
        {
            // This value applies when CheckedDistanceBar is true.
            get { return m_distanceBarAnchorage; }
            set { m_distanceBarAnchorage = value; }
        }

        /// <summary>
        /// "SpacingBar2" - Spacing of vertical reinforcement - read from bar2 - rebar parameter.
        /// </summary>
        public double SpacingBar2
        {
            // The Bar2 band has its own spacing, independent of Bar1.
            get { return m_spacingBar2; }
            set { m_spacingBar2 = value; }
        }

        /// <summary>
        /// "AnchorageLengthBar2" - Anchorage length of vertical reinforcement.
        /// </summary>
        public double AnchorageLengthBar2
        {
            get { return m_anchorageLengthBar2; }
            set { m_anchorageLengthBar2 = value; }
        }

        /// <summary>
        /// "DimensionBar2" - Dimension of main geometry have matter in hook creation of main reinforcement.
        /// </summary>
        public double DimensionBar2
        {
            get { return m_dimensionBar2; }
            set { m_dimensionBar2 = value; }
        }

        /// <summary>
        /// "SpacingBar3" - Spacing of vertical reinforcement - read from bar3 - rebar parameter.
        /// </summary>
        public double SpacingBar3
        {
            // The Bar3 band has its own spacing, independent of Bar1 and Bar2.
            get { return m_spacingBar3; }
            set { m_spacingBar3 = value; }
        }

        /// <summary>
        /// "AnchorageLengthBar3" - Anchorage length of vertical reinforcement.
        /// </summary>
        public double AnchorageLengthBar3
        {
            get { return m_anchorageLengthBar3; }
            set { m_anchorageLengthBar3 = value; }
        }
        /// <summary>
        /// "DimensionBar3" - Dimension of main geometry have matter in hook creation of main reinforcement.
        /// </summary>
        public double DimensionBar3
        {
            get { return m_dimensionBar3; }
            set { m_dimensionBar3 = value; }
        }
    }
}
