/*
 * Holds horizontal bar settings for a wall corner in two variants, M and S, each with its own
 * spacing, length and bar, plus a cover per wall and an overall type. The constructor calls Clear,
 * which selects Type1, zeroes spacings and lengths, and sets bars and covers to null.
 */
namespace REX.API.Reinforcement.WallCorner
{
    public class HorizontalBars
    {
        #region Variables

        private HorizontalType _type;
        /// <summary>
        /// Fields come in M and S pairs, and changing one variant never changes the other.
        /// </summary>
        private double _spaceTypeM;
        private double _spaceTypeS;
        private double _lengthTypeM;
        private double _lengthTypeS;
        private Rebar _barTypeM;
        private Rebar _barTypeS;
        private Cover _coverFirstWall;
        private Cover _coverSecondWall;

        #endregion

        #region Constructors

        public HorizontalBars()
        {
            Clear();
        }

        #endregion

        #region Properties

        /// <summary>
        /// Starts as Type1; nothing here checks the type against which variant has values set.
        /// </summary>
        public HorizontalType Type
        {
            get { return _type; }
            set { _type = value; }
        }

        public double SpaceTypeM
        {
            get { return _spaceTypeM; }
            set { _spaceTypeM = value; }
        }

        public double SpaceTypeS
        {
            get { return _spaceTypeS; }
            set { _spaceTypeS = value; }
        }

        public double LengthTypeM
        {
            get { return _lengthTypeM; }
            set { _lengthTypeM = value; }
        }

        public double LengthTypeS
        {
            get { return _lengthTypeS; }
            set { _lengthTypeS = value; }
        }

        /// <summary>
        /// BarTypeS is declared before BarTypeM, the reverse of the field order; this has no effect
        /// on behaviour.
        /// </summary>
        public Rebar BarTypeS
        {
            get { return _barTypeS; }
            set { _barTypeS = value; }
        }

        public Rebar BarTypeM
        {
            get { return _barTypeM; }
            set { _barTypeM = value; }
        }

        /// <summary>
        /// Covers are kept per wall rather than per variant; there is no separate cover for the M
        /// or S bars.
        /// </summary>
        public Cover CoverFirstWall
        {
            get { return _coverFirstWall; }
            set { _coverFirstWall = value; }
        }

        public Cover CoverSecondWall
        {
            get { return _coverSecondWall; }
            set { _coverSecondWall = value; }
        }

        #endregion

        #region Methods

        public void Clear()
        {
            _type = HorizontalType.Type1;
            _spaceTypeM = 0;
            _spaceTypeS = 0;
            _lengthTypeM = 0;
            _lengthTypeS = 0;
            _barTypeM = null;
            _barTypeS = null;
            _coverFirstWall = null;
            _coverSecondWall = null;
        }

        #endregion
    }
}
