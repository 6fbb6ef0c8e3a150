/*
 * Holds the corner-bar settings for a slab opening: an enable flag, bar, bar type, bar count,
 * length and spacing. Clear, which the constructor also runs, switches the group off with type
 * Single, sets count, length and spacing to zero, and sets the bar to null.
 */
namespace REX.API.Reinforcement.SlabOpening
{
    public class CornerBars
    {
        #region Variables

        private bool _checked;
        private Rebar _bar;
        private CornerBarType _barType;
        /// <summary>
        /// NumberBar and Length are ints while Spacing is a double, so only spacing accepts
        /// fractional values without a cast.
        /// </summary>
        private int _numberBar;
        private int _length;
        private double _spacing;

        #endregion

        #region Constructors

        public CornerBars()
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

        public CornerBarType BarType
        {
            get { return _barType; }
            set { _barType = value; }
        }

        public int NumberBar
        {
            get { return _numberBar; }
            set { _numberBar = value; }
        }

        public int Length
        {
            get { return _length; }
            set { _length = value; }
        }

        public double Spacing
        {
            get { return _spacing; }
            set { _spacing = value; }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Calling this on a used instance drops the Bar reference instead of changing the existing
        /// bar object.
        /// </summary>
        public void Clear()
        {
            _checked = false;
            _bar = null;
            _barType = CornerBarType.Single;
            _numberBar = 0;
            _length = 0;
            _spacing = 0;
        }

        #endregion
    }
}
