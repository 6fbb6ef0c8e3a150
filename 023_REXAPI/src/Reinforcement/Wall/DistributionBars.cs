/*
 * Holds the distribution-bar settings for a wall: reinforcement type, an edge type per direction,
 * four face distances, two spacings, a horizontal length, a bar and hook per direction, and three
 * covers. The constructor calls Clear, so a new instance matches the state described on Clear. The
 * properties are plain pass-throughs with no validation, so zero or negative distances and null
 * bars are stored as given.
 */
namespace REX.API.Reinforcement.Wall
{
    public class DistributionBars
    {
        #region Variables

        /// <summary>
        /// Exposed through the Type property rather than under the field's own name.
        /// </summary>
        private ReinforcementType _reinfType;
        /// <summary>
        /// The H and V suffixes map to TypeReinforcementEdgeHoriziontal and
        /// TypeReinforcementEdgeVertical; code that binds by name must use the horizontal
        /// property's exact spelling.
        /// </summary>
        private ReinforcementEdgeType _typeReinfEdgeH;
        private ReinforcementEdgeType _typeReinfEdgeV;
        /// <summary>
        /// The four face distances (bottom, top, left and right) are held independently; none is
        /// derived from the others or from the wall geometry.
        /// </summary>
        private double _distanceToBottomFace;
        private double _distanceToTopFace;
        private double _spaceHorizontal;
        /// <summary>
        /// Only the horizontal direction has a length field; vertical bars have a spacing here but
        /// no length.
        /// </summary>
        private double _lengthHorizontal;
        private double _distanceToLeftFace;
        private double _distanceToRightFace;
        private double _spaceVertical;
        /// <summary>
        /// Each direction has its own bar and hook fields, so the two directions can hold different
        /// Rebar and Hook objects.
        /// </summary>
        private Rebar _barHorizontal;
        private Rebar _barVertical;
        private Hook _hookHorizontal;
        private Hook _hookVertical;
        private Cover _coverExterior;
        private Cover _coverInterior;
        /// <summary>
        /// Cover sits alongside CoverExterior and CoverInterior; the three are independent and all
        /// become null after Clear.
        /// </summary>
        private Cover _cover;

        #endregion

        #region Constructors

        /// <summary>
        /// Construction and reset both go through Clear, so the defaults are defined in one place.
        /// </summary>
        public DistributionBars()
        {
            Clear();
        }

        #endregion

        #region Properties

        public ReinforcementType Type
        {
            get { return _reinfType; }
            set { _reinfType = value; }
        }

        /// <summary>
        /// Both edge types start as Simple and can be changed independently of each other.
        /// </summary>
        public ReinforcementEdgeType TypeReinforcementEdgeHoriziontal
        {
            get { return _typeReinfEdgeH; }
            set { _typeReinfEdgeH = value; }
        }

        public ReinforcementEdgeType TypeReinforcementEdgeVertical
        {
            get { return _typeReinfEdgeV; }
            set { _typeReinfEdgeV = value; }
        }

        public Cover CoverExterior
        {
            get { return _coverExterior; }
            set { _coverExterior = value; }
        }

        public Cover CoverInterior
        {
            get { return _coverInterior; }
            set { _coverInterior = value; }
        }

        public Cover Cover
        {
            get { return _cover; }
            set { _cover = value; }
        }

        public double DistanceToBottomFace
        {
            get { return _distanceToBottomFace; }
            set { _distanceToBottomFace = value; }
        }

        public double DistanceToTopFace
        {
            get { return _distanceToTopFace; }
            set { _distanceToTopFace = value; }
        }

        public double SpaceHorizontal
        {
            get { return _spaceHorizontal; }
            set { _spaceHorizontal = value; }
        }

        public double LengthHorizontal
        {
            get { return _lengthHorizontal; }
            set { _lengthHorizontal = value; }
        }

        public double DistanceToLeftFace
        {
            get { return _distanceToLeftFace; }
            set { _distanceToLeftFace = value; }
        }

        public double DistanceToRightFace
        {
            get { return _distanceToRightFace; }
            set { _distanceToRightFace = value; }
        }

        public double SpaceVertical
        {
            get { return _spaceVertical; }
            set { _spaceVertical = value; }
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
        /// Defaults to Double reinforcement with Simple edges both ways; bars, hooks and covers
        /// become null and distances, spacings and the horizontal length zero.
        /// </summary>
        public void Clear()
        {
            _reinfType = ReinforcementType.Double;
            _typeReinfEdgeH = ReinforcementEdgeType.Simple;
            _typeReinfEdgeV = ReinforcementEdgeType.Simple;
            _barHorizontal = null;
            _barVertical = null;
            _hookHorizontal = null;
            _hookVertical = null;
            _coverExterior = null;
            _coverInterior = null;
            _cover = null;
            _distanceToBottomFace = 0;
            _distanceToTopFace = 0;
            _spaceHorizontal = 0;
            _lengthHorizontal = 0;
            _distanceToLeftFace = 0;
            _distanceToRightFace = 0;
            _spaceVertical = 0;
        }

        #endregion
    }
}
