using System;
using System.Linq;

namespace REX.API.Reinforcement.Pile
{
    /// <summary>
    /// Main bars parameters
    /// </summary>
    public class BarsMain
    {

        //============
        //   FIELDS
        //============
        /// <summary>
        /// First main bar which are located nearly the pile head. 
        /// </summary>
        private Rebar m_barMain;

        /// <summary>
        /// Second main bar.
        /// </summary>
        private Rebar m_barAdditional;

        /// <summary>
        /// Reinforcement type single or double.
        /// </summary>
        private ReinforcementType m_type;

        /// <summary>
        /// All line of reinforcement length.
        /// </summary>
        private double m_length;

        /// <summary>
        /// Number of bars.
        /// </summary>
        private int m_numberBar;

        /// <summary>
        /// If true anchorage of number bars.
        /// </summary>
        private bool m_checkedAnchorage;

        /// <summary>
        /// If true reinforcement division od number bars.
        /// </summary>
        private bool m_checkedReinfDivision;

        /// <summary>
        /// If true ending of number bars.
        /// </summary>
        private bool m_checkedEnding;

        /// <summary>
        /// Length of anchorage of bars.
        /// </summary>
        private double m_lengthAnchorageLb;

        /// <summary>
        /// Length of reinforcement division of num.bars - lap.
        /// </summary>
        private double m_lengthReinfDivisionLp;

        /// <summary>
        /// Length of reinfDivision
        /// </summary>
        private double m_lengthReinfDivisionLd;

        /// <summary>
        /// Distance of ending of number bars - from top of the pile.
        /// </summary>
        private double m_distanceEndingBb;

        /// <summary>
        /// Length of bar from head.
        /// </summary>
        private double m_lengthEndingHb;

        //==============
        //   METHODS
        //==============
        public BarsMain()
        {
            // Defaults live only in Clear, so a new instance and a reset instance always start
            // from the same values.
            Clear();
        }

        /// <summary>
        /// "BarMain" - First main bar which are located nearly the pile head. 
        /// </summary>
        public Rebar BarMain
        {
            get { return m_barMain; }
            // The setter stores the given Rebar reference without copying or checking it, so later
            // edits to that object show up here.
            set { m_barMain = value; }
        }

        /// <summary>
        /// "BarAdditional" - Second main bar.
        /// </summary>
        public Rebar BarAdditional
        {
            get { return m_barAdditional; }
            set { m_barAdditional = value; }
        }

        /// <summary>
        /// "ReinforcementType" - Reinforcement type single or double.
        /// </summary>
        public ReinforcementType ReinforcementType
        {
            get { return m_type; }
            set { m_type = value; }
        }

        /// <summary>
        /// "Length" - All line of reinforcement length.
        /// </summary>
        public double Length
        {
            get { return m_length; }
            set { m_length = value; }
        }

        /// <summary>
        /// "NumberBar" - Number of bars.
        /// </summary>
        public int NumberBar
        {
            // The value is stored as given; zero or a negative count is not rejected here.
            get { return m_numberBar; }
            set { m_numberBar = value; }
        }

        /// <summary>
        /// "CheckedAnchorage" - If true anchorage of number bars.
        /// </summary>
        public bool CheckedAnchorage
        {
            get { return m_checkedAnchorage; }
            set { m_checkedAnchorage = value; }
        }

        /// <summary>
        /// "CheckedReinfDivision" - If true reinforcement division od number bars.
        /// </summary>
        public bool CheckedReinfDivision
        {
            get { return m_checkedReinfDivision; }
            set { m_checkedReinfDivision = value; }
        }

        /// <summary>
        /// "CheckedEnding" - If true ending of number bars.
        /// </summary>
        public bool CheckedEnding
        {
            get { return m_checkedEnding; }
            set { m_checkedEnding = value; }
        }

        /// <summary>
        /// "AnchorageLengthLb" - Length of anchorage of bars.
        /// </summary>
        public double AnchorageLengthLb
        {
            // Lengths are stored without unit conversion or range checks; callers must supply
            // values in the unit the rest of the model expects.
            get { return m_lengthAnchorageLb; }
            set { m_lengthAnchorageLb = value; }
        }

        /// <summary>
        /// "LengthReinfDivisionLp" - Length of reinforcement division of num.bars - lap.
        /// </summary>
        public double LengthReinfDivisionLp
        {
            get { return m_lengthReinfDivisionLp; }
            set { m_lengthReinfDivisionLp = value; }
        }

        /// <summary>
        /// "LengthReinfDivisionLd" - Length of reinfDivision
        /// </summary>
        public double LengthReinfDivisionLd
        {
            get { return m_lengthReinfDivisionLd; }
            set { m_lengthReinfDivisionLd = value; }
        }

        /// <summary>
        /// "DistanceEndingBb" - Distance of ending of number bars - from top of the pile.
        /// </summary>
        public double DistanceEndingBb
        {
            get { return m_distanceEndingBb; }
            set { m_distanceEndingBb = value; }
        }

        /// <summary>
        /// "LengthEndingHb" - Length of bar from head.
        /// </summary>
        public double LengthEndingHb
        {
            get { return m_lengthEndingHb; }
            set { m_lengthEndingHb = value; }
        }

        /// <summary>
        /// Clear bars member data variable.
        /// </summary>
        public void Clear()
        {
            // Both bars start as null, so a consumer must check them before reading a diameter or
            // a material.
            m_barMain = null;
            m_barAdditional = null;
            // Single is the reset type; with it, the additional bar may stay null.
            m_type = ReinforcementType.Single;
            // All lengths reset to 0.0, so a zero here means the value was never entered, not a
            // real length.
            m_length = 0.0;
            m_numberBar = 0;
            // The three check flags start false, so the anchorage, lap and ending lengths below
            // are ignored until a flag is switched on.
            m_checkedAnchorage = false;
            m_checkedReinfDivision = false;
            m_checkedEnding = false;
            // Lb belongs to the anchorage flag; Lp and Ld belong to the reinforcement-division
            // flag; Bb and Hb belong to the ending flag.
            m_lengthAnchorageLb = 0.0;
            m_lengthReinfDivisionLp = 0.0;
            m_lengthReinfDivisionLd = 0.0;
            m_distanceEndingBb = 0.0;
            m_lengthEndingHb = 0.0;
        }
    }
}
