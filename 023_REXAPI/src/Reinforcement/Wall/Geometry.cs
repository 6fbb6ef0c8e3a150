/*
 * Stores a wall's thickness, length and height as doubles with no validation; the constructor
 * calls Clear, so all three start at zero.
 */
namespace REX.API.Reinforcement.Wall
{
    public class Geometry
    {
        #region Variables

        private double _thickness;
        private double _length;
        private double _height;

        #endregion

        #region Constructors

        public Geometry()
        {
            Clear();
        }

        #endregion

        #region Properties

        public double Height
        {
            get { return _height; }
            set { _height = value; }
        }

        public double Length
        {
            get { return _length; }
            set { _length = value; }
        }

        public double Thickness
        {
            get { return _thickness; }
            set { _thickness = value; }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Zero is only a reset value; no member here replaces it with a computed default.
        /// </summary>
        public void Clear()
        {
            _height = 0;
            _length = 0;
            _thickness = 0;
        }

        #endregion
    }
}
