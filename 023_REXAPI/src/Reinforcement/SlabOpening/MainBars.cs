/*
 * Holds the main-bar settings around a slab opening: one bar, horizontal and vertical bar counts,
 * anchorage lengths and spacings, and three covers. The constructor runs Clear, which sets counts,
 * lengths and spacings to zero and every reference to null. Unlike the other opening groups, this
 * class has no Checked flag, so main bars cannot be switched on or off here.
 */
namespace REX.API.Reinforcement.SlabOpening
{
    public class MainBars
    {
        #region Variables

        private Rebar _bar;
        private int _numberBarHorizontal;
        private int _numberBarVertical;
        /// <summary>
        /// Cover, CoverBottom and CoverTop are three separate references; setting one does not fill
        /// in the others.
        /// </summary>
        private Cover _cover;
        private Cover _coverBottom;
        private Cover _coverTop;
        /// <summary>
        /// Anchorage lengths are ints while spacings are doubles, so a double anchorage value needs
        /// an explicit cast before it can be assigned.
        /// </summary>
        private int _anchorageLengthHorizontal;
        private int _anchorageLengthVertical;
        private double _spacingHorizontalBars;
        private double _spacingVerticalBars;

        #endregion

        #region Constructors

        public MainBars()
        {
            Clear();
        }

        #endregion

        #region Properties

        /// <summary>
        /// A single Bar serves both directions; the horizontal and vertical pairs differ only in
        /// count, anchorage and spacing.
        /// </summary>
        public Rebar Bar
        {
            get { return _bar; }
            set { _bar = value; }
        }

        public int NumberBarHorizontal
        {
            get { return _numberBarHorizontal; }
            set { _numberBarHorizontal = value; }
        }

        public int NumberBarVertical
        {
            get { return _numberBarVertical; }
            set { _numberBarVertical = value; }
        }

        public Cover Cover
        {
            get { return _cover; }
            set { _cover = value; }
        }
    
        public Cover CoverBottom
        {
            get { return _coverBottom; }
            set { _coverBottom = value; }
        }

        public Cover CoverTop
        {
            get { return _coverTop; }
            set { _coverTop = value; }
        }

        public int AnchorageLengthHorizontal
        {
            get { return _anchorageLengthHorizontal; }
            set { _anchorageLengthHorizontal = value; }
        }

        public int AnchorageLengthVertical
        {
            get { return _anchorageLengthVertical; }
            set { _anchorageLengthVertical = value; }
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

        #endregion

        #region Methods

        /// <summary>
        /// Resets all ten fields, so nothing carries over from earlier use.
        /// </summary>
        public void Clear()
        {
            _bar = null;
            _numberBarHorizontal = 0;
            _numberBarVertical = 0;
            _cover = null;
            _coverBottom = null;
            _coverTop = null;
            _anchorageLengthVertical = 0;
            _anchorageLengthHorizontal = 0;
            _spacingVerticalBars = 0;
            _spacingHorizontalBars = 0;
        }

        #endregion
    }
}
