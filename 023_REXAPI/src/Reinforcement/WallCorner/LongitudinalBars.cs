/*
 * Holds a wall corner's longitudinal bars as an enable flag, one cover and one bar. The
 * constructor calls Clear, which turns the flag off and sets the cover and bar to null.
 */
namespace REX.API.Reinforcement.WallCorner
{
    public class LongitudinalBars
    {
        #region Variables

        private bool _checked;
        private Cover _cover;
        private Rebar _bar;

        #endregion

        #region Constructors

        public LongitudinalBars()
        {
            Clear();
        }

        #endregion

        #region Properties

        /// <summary>
        /// Starts false, so these bars stay off until a caller enables them.
        /// </summary>
        public bool Checked
        {
            get { return _checked; }
            set { _checked = value; }
        }

        public Cover Cover
        {
            get { return _cover; }
            set { _cover = value; }
        }

        public Rebar Bar
        {
            get { return _bar; }
            set { _bar = value; }
        }

        #endregion

        #region Methods

        public void Clear()
        {
            _checked = false;
            _cover = null;
            _bar = null;
        }

        #endregion
    }
}
