/*
 * Holds the settings for one slab-corner reinforcement entry as plain fields behind get/set
 * properties, with Clear supplying the defaults. The constructor runs Clear, so a new instance
 * matches a cleared one: checked, bar shape OneSect, type Cross, lengths and spacings zero, and
 * bar and covers null. Callers must assign Bar and the covers before using them through these
 * properties.
 */
namespace REX.API.Reinforcement.SlabCorner
{
    public class CornerReinf
    {
        #region Variables

        /// <summary>
        /// Clear sets this to true, so a new corner entry starts enabled, unlike the slab-opening
        /// bar groups, which start unchecked.
        /// </summary>
        private bool _checked;
        private Rebar _bar;
        private double _lengthA;
        private double _lengthB;
        private BarShape _barShape;
        private ReinforcementType _reinforcementType;
        /// <summary>
        /// Horizontal and vertical bars each carry their own length and spacing, and all four are
        /// zero until set.
        /// </summary>
        private double _lengthHorizontalBar;
        private double _lengthVerticalBar;
        private double _spacingHorizontalBars;
        private double _spacingVerticalBars;
        private Cover _coverHorizontal;
        private Cover _coverVertical;
        /// <summary>
        /// Three covers are kept separate: a general one plus one each for horizontal and vertical
        /// bars, and Clear nulls all three independently.
        /// </summary>
        private Cover _cover;

        #endregion

        #region Constructors

        /// <summary>
        /// Delegates to Clear, so construction and reset share a single set of defaults.
        /// </summary>
        public CornerReinf()
        {
            Clear();
        }

        #endregion

        #region Properties

        public bool Checked
        {
            get { return _checked; }
            set { _checked = value; }
        }

        public Rebar Bar
        {
            get { return _bar; }
            set { _bar = value; }
        }

        public double LengthA
        {
            get { return _lengthA; }
            set { _lengthA = value; }
        }

        public double LengthB
        {
            get { return _lengthB; }
            set { _lengthB = value; }
        }

        public BarShape BarShape
        {
            get { return _barShape; }
            set { _barShape = value; }
        }

        public ReinforcementType ReinforcementType
        {
            get { return _reinforcementType; }
            set { _reinforcementType = value; }
        }

        public double LengthHorizontalBar
        {
            get { return _lengthHorizontalBar; }
            set { _lengthHorizontalBar = value; }
        }

        public double LengthVerticalBar
        {
            get { return _lengthVerticalBar; }
            set { _lengthVerticalBar = value; }
        }

        public double SpacingHorizontalBars
        {
            get { return _spacingHorizontalBars; }
            set { _spacingHorizontalBars = value; }
        }

        public double SpacingVerticalBars
        {
            get { return _spacingVerticalBars; }
            set { _spacingVerticalBars = value; }
        }

        public Cover CoverHorizontal
        {
            get { return _coverHorizontal; }
            set { _coverHorizontal = value; }
        }

        public Cover CoverVertical
        {
            get { return _coverVertical; }
            set { _coverVertical = value; }
        }

        public Cover Cover
        {
            get { return _cover; }
            set { _cover = value; }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Resets every field, so calling it on a used instance drops the Bar and cover references
        /// rather than changing the objects they point to.
        /// </summary>
        public void Clear()
        {
            _checked = true;
            _bar = null;
            _lengthA = 0;
            _lengthB = 0;
            _barShape = BarShape.OneSect;
            _reinforcementType = ReinforcementType.Cross;
            _lengthHorizontalBar = 0;
            _lengthVerticalBar = 0;
            _spacingHorizontalBars = 0;
            _spacingVerticalBars = 0;
            _coverHorizontal = null;
            _coverVertical = null;
            _cover = null;
        }

        #endregion
    }
}
