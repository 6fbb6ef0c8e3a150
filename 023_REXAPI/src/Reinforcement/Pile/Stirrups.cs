namespace REX.API.Reinforcement.Pile
{
    /// <summary>
    /// Stirrups parameters.
    /// </summary>
    public class Stirrups
    {

        //============
        //   FIELDS
        //============
        /// <summary>
        /// Stirrup bar.
        /// </summary>
        private Rebar m_bar;

        /// <summary>
        /// Stirrup hook.
        /// </summary>
        private Hook m_hook;

        /// <summary>
        /// Stirrup cover.
        /// </summary>
        private Cover m_cover;

        /// <summary>
        /// spiral lap splice.
        /// </summary>
        private int m_lapSplice;

        /// <summary>
        /// Stirrup type - spiral or orthogonal.
        /// </summary>
        private StirrupType m_type;

        /// <summary>
        /// Distribution type - simple or multi.
        /// </summary>
        private DistributionType m_distType;

        /// <summary>
        /// Spiral pitch in top zone.
        /// </summary>
        private double m_distanceTopZone;

        /// <summary>
        /// Spiral pitch in bottom zone.
        /// </summary>
        private double m_distanceBottomZone;

        /// <summary>
        /// Spiral pitch in central zone.
        /// </summary>
        private double m_distanceCentralZone;

        /// <summary>
        /// Length of top zone.
        /// </summary>
        private double m_lengthTopZone;

        /// <summary>
        /// Length of bottom zone.
        /// </summary>
        private double m_lengthBottomZone;

        /// <summary>
        /// Spiral pitch.
        /// </summary>
        private double m_spiralPitch;

        /// <summary>
        /// Spiral offset.
        /// </summary>
        private double m_spiralOffset;

        /// <summary>
        /// If true construction stirrups.
        /// </summary>
        private bool m_checkedConstructStirrups;

        /// <summary>
        /// Construction stirrups bar.
        /// </summary>
        private Rebar m_barConstructional;

        /// <summary>
        /// Construction stirrups hook.
        /// </summary>
        private Hook m_hookConstructional;

        //===============
        //  METHODS
        //===============

        /// <summary>
        /// Constructor 
        /// </summary>
        public Stirrups()
        {
            // Clear sets the defaults at construction, so the constructor adds nothing of its own.
            Clear();
        }

        /// <summary>
        /// "Bar" - Stirrup bar.
        /// </summary>
        public Rebar Bar
        {
            get { return m_bar; }
            // The stored reference may be shared with other parameter objects; changing it through
            // one object changes it for all of them.
            set { m_bar = value; }
        }

        /// <summary>
        /// "Hook" - Stirrup hook.
        /// </summary>
        public Hook Hook
        {
            get { return m_hook; }
            set { m_hook = value; }
        }

        /// <summary>
        /// "Cover" - Stirrup cover.
        /// </summary>
        public Cover Cover
        {
            get { return m_cover; }
            set { m_cover = value; }
        }

        /// <summary>
        /// "LapSplice" - Spiral lap splice.
        /// </summary>
        public int LapSplice
        {
            // The value is stored as an integer count or length, with no conversion.
            get { return m_lapSplice; }
            set { m_lapSplice = value; }
        }

        /// <summary>
        /// "StirrupType" - Stirrup type - spiral or orthogonal.
        /// </summary>
        public StirrupType StirrupType
        {
            // The spiral type uses SpiralPitch and SpiralOffset; the orthogonal type uses the zone
            // spacings.
            get { return m_type; }
            set { m_type = value; }
        }

        /// <summary>
        /// "DistributionType" - Distribution type - simple or multi.
        /// </summary>
        public DistributionType DistributionType
        {
            get { return m_distType; }
            set { m_distType = value; }
        }

        /// <summary>
        /// "LengthTopZone" - Length of top zone.
        /// </summary>
        public double LengthTopZone
        {
            get { return m_lengthTopZone; }
            set { m_lengthTopZone = value; }
        }

        /// <summary>
        /// "DistanceTopZone" - Spiral pitch in top zone.
        /// </summary>
        public double DistanceTopZone
        {
            get { return m_distanceTopZone; }
            set { m_distanceTopZone = value; }
        }

        /// <summary>
        /// "LengthBottomZone" - Length of bottom zone.
        /// </summary>
        public double LengthBottomZone
        {
            get { return m_lengthBottomZone; }
            set { m_lengthBottomZone = value; }
        }

        /// <summary>
        /// "DistanceBottomZone" - Spiral pitch in bottom zone.
        /// </summary>
        public double DistanceBottomZone
        {
            get { return m_distanceBottomZone; }
            set { m_distanceBottomZone = value; }
        }

        /// <summary>
        /// "DistanceCentralZone" - Spiral pitch in midle zone.
        /// </summary>
        public double DistanceCentralZone
        {
            get { return m_distanceCentralZone; }
            set { m_distanceCentralZone = value; }
        }

        /// <summary>
        /// "SpiralPitch" - Spiral pitch.
        /// </summary>
        public double SpiralPitch
        {
            // The pitch is stored as given; a zero or negative pitch is not rejected here.
            get { return m_spiralPitch; }
            set { m_spiralPitch = value; }
        }

        /// <summary>
        /// "SpiralOffset" - Spiral offset.
        /// </summary>
        public double SpiralOffset
        {
            get { return m_spiralOffset; }
            set { m_spiralOffset = value; }
        }

        /// <summary>
        /// "CheckedConstructStirrups" - If true construction stirrups.
        /// </summary>
        public bool CheckedConstructStirrups
        {
            get { return m_checkedConstructStirrups; }
            set { m_checkedConstructStirrups = value; }
        }

        /// <summary>
        /// "BarConstructional" - Construction stirrups bar.
        /// </summary>
        public Rebar BarConstructional
        {
            get { return m_barConstructional; }
            set { m_barConstructional = value; }
        }

        /// <summary>
        /// "HookConstructional" - Construction stirrups hook.
        /// </summary>
        public Hook HookConstructional
        {
            get { return m_hookConstructional; }
            set { m_hookConstructional = value; }
        }

        /// <summary>
        /// Clear stirrups member data variable.
        /// </summary>
        public void Clear()
        {
            // The main stirrup bar, hook and cover reset to null; a consumer must check each one
            // before it uses it.
            m_bar = null;
            m_hook = null;
            m_cover = null;
            // LapSplice is an int, unlike the other lengths, which are double.
            m_lapSplice = 0;
            // Simple is the reset distribution; the top, bottom and central zone values matter
            // mainly when the distribution is multi.
            m_distType = DistributionType.Simple;
            // Each zone has a length and a pitch, and all of them reset to 0.0, so a zero pitch
            // must not be used as a step size.
            m_lengthTopZone = 0.0;
            m_distanceTopZone = 0.0;
            m_lengthBottomZone = 0.0;
            m_distanceBottomZone = 0.0;
            m_distanceCentralZone = 0.0;
            // The constructional stirrup bar and hook reset together with the flag, so when the
            // flag is false both are null.
            m_checkedConstructStirrups = false;
            m_barConstructional = null;
            m_hookConstructional = null;
        }
    }
}
