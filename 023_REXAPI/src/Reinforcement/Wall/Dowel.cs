/*
 * Holds wall dowel settings for three edges: left and right with horizontal bars, and top with
 * vertical bars. Each edge has a DowelType plus an in-wall length and an out-of-wall length. Each
 * direction has one bar and one hook, shared by all edges in that direction. The constructor calls
 * Clear, so every edge starts as NoDowels with zero lengths and null bars and hooks.
 */
namespace REX.API.Reinforcement.Wall
{
    public class Dowel
    {
        #region Variables

        /// <summary>
        /// There is no bottom edge; only left, right and top can be configured.
        /// </summary>
        private DowelType _typeDowelLeft;
        private DowelType _typeDowelRight;
        private DowelType _typeDowelTop;
        /// <summary>
        /// Each edge's length is split into the part inside the wall and the part outside it. For
        /// example, a left dowel with 300 inside and 500 outside is stored as 300 and 500, not as a
        /// total of 800.
        /// </summary>
        private double _horizontalLeftLengthOutWall;
        private double _horizontalLeftLengthInWall;
        private double _horizontalRightLengthOutWall;
        private double _horizontalRightLengthInWall;
        private double _verticalTopLengthInWall;
        private double _verticalTopLengthOutWall;
        /// <summary>
        /// Left and right dowels share BarHorizontal and HookHorizontal, so this class cannot give
        /// them different bars.
        /// </summary>
        private Rebar _barHorizontal;
        private Rebar _barVertical;
        private Hook _hookHorizontal;
        private Hook _hookVertical;


        #endregion

        #region Constructors

        public Dowel()
        {
            Clear();
        }

        #endregion

        #region Properties

        /// <summary>
        /// TypeLeft, TypeRight and TypeTop are independent, and setting a type to NoDowels does not
        /// clear that edge's lengths.
        /// </summary>
        public DowelType TypeLeft
        {
            get { return _typeDowelLeft; }
            set { _typeDowelLeft = value; }
        }

        public DowelType TypeRight
        {
            get { return _typeDowelRight; }
            set { _typeDowelRight = value; }
        }

        public DowelType TypeTop
        {
            get { return _typeDowelTop; }
            set { _typeDowelTop = value; }
        }

        public double HorizontalLeftLengthOutWall
        {
            get { return _horizontalLeftLengthOutWall; }
            set { _horizontalLeftLengthOutWall = value; }
        }

        public double HorizontalLeftLengthInWall
        {
            get { return _horizontalLeftLengthInWall; }
            set { _horizontalLeftLengthInWall = value; }
        }

        public double HorizontalRightLengthOutWall
        {
            get { return _horizontalRightLengthOutWall; }
            set { _horizontalRightLengthOutWall = value; }
        }

        public double HorizontalRightLengthInWall
        {
            get { return _horizontalRightLengthInWall; }
            set { _horizontalRightLengthInWall = value; }
        }

        public double VerticalTopLengthInWall
        {
            get { return _verticalTopLengthInWall; }
            set { _verticalTopLengthInWall = value; }
        }

        public double VerticalTopLengthOutWall
        {
            get { return _verticalTopLengthOutWall; }
            set { _verticalTopLengthOutWall = value; }
        }

        public Rebar BarHorizontal
        {
            get { return _barHorizontal; }
            set { _barHorizontal = value; }
        }

        public Rebar BarVertical
        {
            get { return _barVertical; }
            set { _barVertical = value; }
        }

        public Hook HookHorizontal
        {
            get { return _hookHorizontal; }
            set { _hookHorizontal = value; }
        }

        public Hook HookVertical
        {
            get { return _hookVertical; }
            set { _hookVertical = value; }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Sets the types before the lengths; nothing here reads the fields during the reset, so
        /// the order has no effect.
        /// </summary>
        public void Clear()
        {
            _typeDowelLeft = DowelType.NoDowels;
            _typeDowelRight = DowelType.NoDowels;
            _typeDowelTop = DowelType.NoDowels;
            _horizontalLeftLengthOutWall = 0;
            _horizontalLeftLengthInWall = 0;
            _horizontalRightLengthInWall = 0;
            _horizontalRightLengthOutWall = 0;
            _verticalTopLengthOutWall = 0;
            _verticalTopLengthInWall = 0;
            _barHorizontal = null;
            _barVertical = null;
            _hookHorizontal = null;
            _hookVertical = null;
        }

        #endregion
    }
}
