using System;

namespace REX.API.Reinforcement.PileCap
{
    /// <summary>
    /// Piley-Cap reinforcement parameters of main bottom reinforcement
    /// </summary>
    public class MainBottomBars
    {

        //============
        //   FIELDS
        //============
        /// <summary>
        /// Main bars grid - reinforcement type.
        /// </summary>
        private ReinforcementType m_type;

        /// <summary>
        /// Main bars grid - shape type.
        /// </summary>
        private BarShape m_shapeGrid;

        /// <summary>
        /// Main bars bundles - shape type.
        /// </summary>
        private BarShape m_shapeBundles;

        /// <summary>
        /// Cover grid.
        /// </summary>
        private Cover m_cover;

        /// <summary>
        /// Side cover of bundle
        /// </summary>
        private Cover m_coverSide;

        /// <summary>
        /// Bar "BarGrid".
        /// </summary>
        private Rebar m_barGrid;

        /// <summary>
        /// Hook bars.
        /// </summary>
        private Hook m_hookGrid;

        /// <summary>
        /// Bar "BarBundles".
        /// </summary>
        private Rebar m_barBundles;

        /// <summary>
        /// Bundles hook.
        /// </summary>
        private Hook m_hookBundles;

        /// <summary>
        /// Spacing between bars.
        /// </summary>
        private double m_spaceGrid;

        /// <summary>
        /// Spacing between bundle of bars.
        /// </summary>
        private double m_distanceBundles;

        /// <summary>
        /// Length of bars arm on both sides.
        /// </summary>
        private double m_lengthArmGrid;

        /// <summary>
        /// Length of bundle arm on both sides.
        /// </summary>
        private double m_lengthArmBundles;


        //===============
        //  METHODS
        //===============

        /// <summary>
        /// Constructor 
        /// </summary>
        public MainBottomBars()
        {
            // Clear sets every default, so the grid and the bundles both start with no bar, hook
            // or cover.
            Clear();
        }

        /// <summary>
        /// "BarGrid" - Bar.
        /// </summary>
        public Rebar BarGrid
        {
            get { return m_barGrid; }
            set { m_barGrid = value; }
        }

        /// <summary>
        /// "BarBundles" - Bar.
        /// </summary>
        public Rebar BarBundles
        {
            get { return m_barBundles; }
            set { m_barBundles = value; }
        }

        /// <summary>
        /// "HookBundles" - Bundles hook.
        /// </summary>
        public Hook HookBundles
        {
            get { return m_hookBundles; }
            set { m_hookBundles = value; }
        }

        /// <summary>
        /// "HookGrid" - Bars hook.
        /// </summary>
        public Hook HookGrid
        {
            get { return m_hookGrid; }
            set { m_hookGrid = value; }
        }

        /// <summary>
        /// "Cover" - Cover.
        /// </summary>
        public Cover Cover
        {
            get { return m_cover; }
            set { m_cover = value; }
        }

        /// <summary>
        /// "CoverSide" - Side cover.
        /// </summary>
        public Cover CoverSide
        {
            get { return m_coverSide; }
            set { m_coverSide = value; }
        }

        /// <summary>
        /// "LengthArmBundlesBar" - Arm length on both sides.
        /// </summary>
        public double LengthArmBundlesBar
        {
            // The arm length applies to each side of the bundle bars.
            get { return m_lengthArmBundles; }
            set { m_lengthArmBundles = value; }
        }

        /// <summary>
        /// "LengthArmGridBar" - Arm length on both sides.
        /// </summary>
        public double LengthArmGridBar
        {
            get { return m_lengthArmGrid; }
            set { m_lengthArmGrid = value; }
        }

        /// <summary>
        /// "SpaceBundles" - Spacing of bundle of bars.
        /// </summary>
        public double SpaceBundles
        {
            // This property is backed by m_distanceBundles, so the names differ between the
            // property and the field.
            get { return m_distanceBundles; }
            set { m_distanceBundles = value; }
        }

        /// <summary>
        /// "SpaceGrid" - Spacing between bars.
        /// </summary>
        public double SpaceGrid
        {
            get { return m_spaceGrid; }
            set { m_spaceGrid = value; }
        }

        /// <summary>
        /// "ReinforcementType" - Main bars bundles - reinforcement type.
        /// </summary>
        public ReinforcementType ReinforcementType
        {
            // The reinforcement type decides whether the bundle fields are read alongside the grid
            // fields.
            get { return m_type; }
            set { m_type = value; }
        }

        /// <summary>
        /// "BarShapeBundles" - Main bars bundles - shape type.
        /// </summary>
        public BarShape BarShapeBundles
        {
            get { return m_shapeBundles; }
            set { m_shapeBundles = value; }
        }

        /// <summary>
        /// "BarShapeGrid" - Main bars grid - shape type.
        /// </summary>
        public BarShape BarShapeGrid
        {
            get { return m_shapeGrid; }
            set { m_shapeGrid = value; }
        }

        /// <summary>
        /// Clear main bars of pile-cap data member variable.
        /// </summary>
        public void Clear()
        {
            // Single is the reset reinforcement type; the bundle fields come into play depending
            // on this type.
            m_type = ReinforcementType.Single;
            m_shapeBundles = BarShape.Simple;
            m_shapeGrid = BarShape.Simple;
            // Both covers reset to null; the side cover belongs to the bundles.
            m_cover = null;
            m_coverSide = null;
            // The grid bar and hook and the bundle bar and hook are separate pairs, and all four
            // reset to null.
            m_barGrid = null;
            m_hookGrid = null;
            m_barBundles = null;
            m_hookBundles = null;
            // All spacings and arm lengths reset to 0.0; a zero spacing must not be used to count
            // bars.
            m_spaceGrid = 0.0;
            m_distanceBundles = 0.0;
            m_lengthArmGrid = 0.0;
            m_lengthArmBundles = 0.0;
        }
    }
}
