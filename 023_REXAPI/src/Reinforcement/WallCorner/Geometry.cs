/*
 * Stores the joint type of a wall corner and the thickness and height of each of its two walls.
 * The constructor calls Clear, which selects LShape and zeroes the four dimensions. The properties
 * store values as given, so the first and second walls may have different sizes.
 */
namespace REX.API.Reinforcement.WallCorner
{
    public class Geometry
    {
        #region Variables

        /// <summary>
        /// Defaults to LShape after Clear; the two walls' sizes are kept whichever joint type is
        /// chosen.
        /// </summary>
        private JointType _type;
        private double _thicknessFirstWall;
        private double _thicknessSecondWall;
        private double _heightFirstWall;
        private double _heightSecondWall;

        #endregion

        #region Constructors

        public Geometry()
        {
            Clear();
        }

        #endregion

        #region Properties

        public JointType Type
        {
            get { return _type; }
            set { _type = value; }
        }

        public double ThicknessFirstWall
        {
            get { return _thicknessFirstWall; }
            set { _thicknessFirstWall = value; }
        }

        public double ThicknessSecondWall
        {
            get { return _thicknessSecondWall; }
            set { _thicknessSecondWall = value; }
        }

        public double HeightFirstWall
        {
            get { return _heightFirstWall; }
            set { _heightFirstWall = value; }
        }

        public double HeightSecondWall
        {
            get { return _heightSecondWall; }
            set { _heightSecondWall = value; }
        }

        #endregion

        #region Methods

        public void Clear()
        {
            _type = JointType.LShape;
            _thicknessFirstWall = 0;
            _thicknessSecondWall = 0;
            _heightFirstWall = 0;
            _heightSecondWall = 0;
        }

        #endregion
    }
}
