/*
 * Holds seismic reinforcement settings for a wall: an enable flag, type, width, spacing, bar
 * counts across width and thickness, stirrup and longitudinal bars, and hooks for stirrups, studs
 * and longitudinal bars. The constructor calls Clear, which selects SingleStirrup, zeroes sizes
 * and counts, and sets every bar and hook to null.
 */
namespace REX.API.Reinforcement.Wall
{
    public class SeismicReinforcement
    {
        #region Variables

        /// <summary>
        /// Clear does not assign this flag, so a new instance starts false from the field default,
        /// and a later Clear keeps whatever value was last set.
        /// </summary>
        private bool _checked;
        private SeismicType _type;
        private double _width;
        private double _space;
        /// <summary>
        /// Counts are ints, one across the width and one across the thickness, and both are zero
        /// after Clear.
        /// </summary>
        private int _numberBarWidth;
        private int _numberBarThickness;
        private Rebar _barStirrup;
        private Rebar _barLongitudinal;
        private Hook _hookStirrup;
        /// <summary>
        /// The class has three hooks but only two bars, so HookStud has no bar of its own here.
        /// </summary>
        private Hook _hookStud;
        private Hook _hookLongitudinal;

        #endregion

        #region Constructors

        public SeismicReinforcement()
        {
            Clear();
        }

        #endregion

        #region Properties

        public SeismicType Type
        {
            get { return _type; }
            set { _type = value; }
        }

        public bool Checked
        {
            get { return _checked; }
            set { _checked = value; }
        }

        public double Width
        {
            get { return _width; }
            set { _width = value; }
        }

        public double Space
        {
            get { return _space; }
            set { _space = value; }
        }

        public int NumberBarWidth
        {
            get { return _numberBarWidth; }
            set { _numberBarWidth = value; }
        }

        public int NumberBarThickness
        {
            get { return _numberBarThickness; }
            set { _numberBarThickness = value; }
        }

        public Rebar BarStirrup
        {
            get { return _barStirrup; }
            set { _barStirrup = value; }
        }

        /// <summary>
        /// The property is spelled BarLonguitudinal while its field is _barLongitudinal; code that
        /// binds by name must use the property's spelling.
        /// </summary>
        public Rebar BarLonguitudinal
        {
            get { return _barLongitudinal; }
            set { _barLongitudinal = value; }
        }

        public Hook HookStirrup
        {
            get { return _hookStirrup; }
            set { _hookStirrup = value; }
        }

        public Hook HookLongitudinal
        {
            get { return _hookLongitudinal; }
            set { _hookLongitudinal = value; }
        }

        public Hook HookStud
        {
            get { return _hookStud; }
            set { _hookStud = value; }
        }

        #endregion

        #region Methods

        public void Clear()
        {
            _type = SeismicType.SingleStirrup;
            _width = 0;
            _space = 0;
            _numberBarWidth = 0;
            _numberBarThickness = 0;
            _barStirrup = null;
            _barLongitudinal = null;
            _hookStirrup = null;
            _hookStud = null;
            _hookLongitudinal = null;
        }

        #endregion
    }
}
