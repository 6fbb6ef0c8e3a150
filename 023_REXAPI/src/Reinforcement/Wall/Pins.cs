/*
 * Holds wall pin settings: an enable flag, pin type, distribution type, horizontal and vertical
 * spacing, three dimensions A, B and C, and one bar. The constructor calls Clear, which switches
 * pins off, selects Single with Free distribution, zeroes spacings and dimensions, and sets the
 * bar to null.
 */
namespace REX.API.Reinforcement.Wall
{
    public class Pins
    {
        #region Variables

        /// <summary>
        /// Starts false, so a default Pins instance stays off until a caller sets it.
        /// </summary>
        private bool _checked;
        private PinsType _type;
        private PinsDistributionType _distributionType;
        private double _spaceHorizontal;
        private double _spaceVertical;
        /// <summary>
        /// DimensionA, DimensionB and DimensionC are stored independently; nothing here ties them
        /// to each other or to the spacings.
        /// </summary>
        private double _dimensionA;
        private double _dimensionB;
        private double _dimensionC;
        private Rebar _bar;

        #endregion

        #region Constructors

        public Pins()
        {
            Clear();
        }

        #endregion

        #region Properties

        /// <summary>
        /// Type and DistributionType are separate choices; Clear pairs Single with Free, but any
        /// combination can be assigned.
        /// </summary>
        public PinsType Type
        {
            get { return _type; }
            set { _type = value; }
        }

        public PinsDistributionType DistributionType
        {
            get { return _distributionType; }
            set { _distributionType = value; }
        }

        public bool Checked
        {
            get { return _checked; }
            set { _checked = value; }
        }

        public double SpaceHorizontal
        {
            get { return _spaceHorizontal; }
            set { _spaceHorizontal = value; }
        }

        public double SpaceVertical
        {
            get { return _spaceVertical; }
            set { _spaceVertical = value; }
        }

        public double DimensionA
        {
            get { return _dimensionA; }
            set { _dimensionA = value; }
        }

        public double DimensionB
        {
            get { return _dimensionB; }
            set { _dimensionB = value; }
        }

        public double DimensionC
        {
            get { return _dimensionC; }
            set { _dimensionC = value; }
        }

        public Rebar Bar
        {
            get { return _bar; }
            set { _bar = value; }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Resets every field including Checked, so a reused instance returns to the switched-off
        /// defaults.
        /// </summary>
        public void Clear()
        {
            _checked = false;
            _type = PinsType.Single;
            _distributionType = PinsDistributionType.Free;
            _spaceHorizontal = 0;
            _spaceVertical = 0;
            _dimensionA = 0;
            _dimensionB = 0;
            _dimensionC = 0;
            _bar = null;
        }

        #endregion
    }
}
