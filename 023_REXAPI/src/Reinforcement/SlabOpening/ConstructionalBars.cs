/*
 * Holds the constructional-bar settings for a slab opening: an enable flag, bar, hook, bar type,
 * length and spacing. The constructor calls Clear, which switches the group off, selects Opened,
 * zeroes length and spacing, and sets bar and hook to null.
 */
namespace REX.API.Reinforcement.SlabOpening
{
    public class ConstructionalBars
    {
        #region Variables

        private bool _checked;
        private Rebar _bar;
        private Hook _hook;
        private ConstructBarType _barType;
        /// <summary>
        /// Length is stored as an int while Spacing is a double, so assigning a double length needs
        /// an explicit cast.
        /// </summary>
        private int _length;
        private double _spacing;

        #endregion

        #region Constructors

        public ConstructionalBars()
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

        public Hook Hook
        {
            get { return _hook; }
            set { _hook = value; }
        }

        public ConstructBarType BarType
        {
            get { return _barType; }
            set { _barType = value; }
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

        public void Clear()
        {
            // Starts false, so the group stays off until a caller sets Checked.
            _checked = false;
            _bar = null;
            _hook = null;
            _barType = ConstructBarType.Opened;
            _length = 0;
            _spacing = 0;
        }

        #endregion
    }
}
