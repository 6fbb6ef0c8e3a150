using REX.API.Reinforcement.RetainingWall;

namespace REX.API.Reinforcement.RetainingWall
{
    /// <summary>
    /// Reinforcement bars parameters on wall and on the foundation.
    /// </summary>
    public class ReinfDistributed
    {

        //============
        //   FIELDS
        //============
        
        /// <summary>
        /// Bar on left wall.
        /// </summary>
        private Rebar m_barWallLeft;

        /// <summary>
        /// Bar on right wall.
        /// </summary>
        private Rebar m_barWallRight;

        /// <summary>
        /// Bar on foundation.
        /// </summary>
        private Rebar m_barFoot;

        /// <summary>
        /// Bar on foundation under the wall.
        /// </summary>
        private Rebar m_barDistance;

        /// <summary>
        /// Bar on foundation key.
        /// </summary>
        private Rebar m_barKey;

        /// <summary>
        /// Bar on the side shelf.
        /// </summary>
        private Rebar m_barShelf;

        /// <summary>
        /// Bar spacing on left wall.
        /// </summary>
        private double m_spacingWallLeft;

        /// <summary>
        /// Bar spacing on right wall.
        /// </summary>
        private double m_spacingWallRight;

        /// <summary>
        /// Bar spacing on foundation.
        /// </summary>
        private double m_spacingFoot;

        /// <summary>
        /// Bar spacing on foundation key.
        /// </summary>
        private double m_spacingKey;
        
        /// <summary>
        /// Bar spacing on foundation under the wall.
        /// </summary>
        private double m_spacingDistance;
        
        /// <summary>
        /// Bar spacing on shelf.
        /// </summary>
        private double m_spacingShelf;

        //==============
        //   METHODS
        //==============
        
        /// <summary>
        /// Constructor
        /// </summary>
        public ReinfDistributed()
        {
            // Clear sets the defaults at construction, so all bars start as null and all spacings
            // as 0.0.
            Clear();
        }

        /// <summary>
        /// "Clear()" - Clear member variable.
        /// </summary>
        public void Clear()
        {
            // All six bar references reset to null, so a consumer must check each zone's bar
            // before it uses it.
            m_barWallLeft = null;
            m_barWallRight = null;
            m_barFoot = null;
            // The key and shelf bars here are independent of the ReinfKey and ReinfShelf objects.
            m_barKey = null;
            m_barDistance = null;
            m_barShelf = null;
            // Each spacing is paired with the bar of the same zone and resets to 0.0.
            m_spacingWallLeft = 0.0;
            m_spacingWallRight = 0.0;
            m_spacingFoot = 0.0;
            m_spacingDistance = 0.0;
            m_spacingKey = 0.0;
            m_spacingShelf = 0.0;
        }

        /// <summary>
        /// "BarWallLeft" - Reinforcement of the left wall.
        /// </summary>
        public Rebar BarWallLeft
        {
            // The setter stores the Rebar reference without copying it, so the same bar object may
            // be shared between zones.
            get { return m_barWallLeft; }
            set { m_barWallLeft = value; }
        }

        /// <summary>
        /// "BarWallRight" - Reinforcement of the right wall.
        /// </summary>
        public Rebar BarWallRight
        {
            get { return m_barWallRight; }
            set { m_barWallRight = value; }
        }

        /// <summary>
        /// "BarFoot" - Reinforcement of foundation.
        /// </summary>
        public Rebar BarFoot
        {
            get { return m_barFoot; }
            set { m_barFoot = value; }
        }

        /// <summary>
        /// "BarDistance" - Reinforcement of foundation under the wall.
        /// </summary>
        public Rebar BarDistance
        {
            // BarDistance is the bar in the foundation under the wall.
            get { return m_barDistance; }
            set { m_barDistance = value; }
        }

        /// <summary>
        /// "BarKey" - Reinforcement of foundation key.
        /// </summary>
        public Rebar BarKey
        {
            get { return m_barKey; }
            set { m_barKey = value; }
        }

        /// <summary>
        /// "BarShelf" - Reinforcement of shelf.
        /// </summary>
        public Rebar BarShelf
        {
            get { return m_barShelf; }
            set { m_barShelf = value; }
        }

        /// <summary>
        /// "SpacingBarWallLeft" - Spacing of the bar of left wall.
        /// </summary>
        public double SpacingBarWallLeft
        {
            // The spacing is stored as given; a value of zero means it has not been set.
            get { return m_spacingWallLeft; }
            set { m_spacingWallLeft = value; }
        }

        /// <summary>
        /// "SpacingBarWallRight" - Spacing of the bar of right wall.
        /// </summary>
        public double SpacingBarWallRight
        {
            get { return m_spacingWallRight; }
            set { m_spacingWallRight = value; }
        }

        /// <summary>
        /// "SpacingFootBar" - Spacing of the bar of foundation.
        /// </summary>
        public double SpacingFootBar
        {
            get { return m_spacingFoot; }
            set { m_spacingFoot = value; }
        }

        /// <summary>
        /// "SpacingKeyBar" - Spacing of the bar of foundation key.
        /// </summary>
        public double SpacingKeyBar
        {
            get { return m_spacingKey; }
            set { m_spacingKey = value; }
        }

        /// <summary>
        /// "SpacingDistanceBar" - Spacing of the bar of the true distance.
        /// </summary>
        public double SpacingDistanceBar
        {
            // This spacing pairs with BarDistance, the bar in the foundation under the wall.
            get { return m_spacingDistance; }
            set { m_spacingDistance = value; }
        }

        /// <summary>
        /// "SpacingShelfBar" - Spacing of the bar of the shelf.
        /// </summary>
        public double SpacingShelfBar
        {
            get { return m_spacingShelf; }
            set { m_spacingShelf = value; }
        }
    }
}
