using System.Linq;


namespace REX.API.Reinforcement.RetainingWall
{
    /// <summary>
    /// Define geometry of abutment rectangular retaining wall.
    /// </summary>
    public class Geometry
    {

        //============
        //   FIELDS
        //============
        
        /// <summary>
        /// Wall section - rectangular or triangular.
        /// </summary>
        private WallShapeType m_wall;

        /// <summary>
        /// If true - bent wall.
        /// </summary>
        private bool m_wallBent;

        /// <summary>
        /// If true - bent wall - slanted edge of the foot - sheeting side.
        /// </summary>
        private bool m_footBent;

        /// <summary>
        /// Height of the wall to longitudinal axis of the bridge [m].
        /// </summary>
        private double m_wallHeight;

        /// <summary>
        /// Width of the wall on the top [m].
        /// </summary>
        private double m_wallWidth;

        /// <summary>
        /// Inclination of the front (inside) side wall angle - for triangular wall shape [deg].
        /// </summary>
        private double m_beta;

        /// <summary>
        /// Inclination of the back (outside) side wall angle [deg].
        /// </summary>
        private double m_alpha;

        /// <summary>
        /// Length of the wall foot to longitudinal axis of the bridge [m].
        /// </summary>
        private double m_length;

        /// <summary>
        /// Width of the left foundation side [m].
        /// </summary>
        private double m_foundationLeftSideWidth;

        /// <summary>
        /// Width of the top wall near back wall [m].
        /// </summary>
        private double m_topWallWidth;

        /// <summary>
        /// Width of the bottom wall near back wall [m].
        /// </summary>
        private double m_bottomWallWidth;

        /// <summary>
        /// Wall foot - rectangular or triangular.
        /// </summary>
        private FootShapeType m_foot;

        /// <summary>
        /// Creation of key in footing if true.
        /// </summary>
        private bool m_key;

        /// <summary>
        /// Height of the bottom plane of left foundation [m].
        /// </summary>
        private double m_leftFoundationHeight;

        /// <summary>
        /// Height of the bottom plane of left foundation near wall [m].
        /// </summary>
        private double m_leftFoundationHeightNearWall;

        /// <summary>
        /// Height of the bottom plane of right foundation [m].
        /// </summary>
        private double m_rightFoundationHeight;

        /// <summary>
        /// Height of the bottom plane of right foundation near wall [m].
        /// </summary>
        private double m_rightFoundationHeightNearWall;

        /// <summary>
        /// Height of the key - near back bottom plane [m].
        /// </summary>
        private double m_keyHeight;

        /// <summary>
        /// Width of the key [m].
        /// </summary>
        private double m_keyWidth;

        /// <summary>
        /// Distance from the left side of footing to the key [m].
        /// </summary>
        private double m_keyDistance;

        /// <summary>
        /// Number of shelf on the back side.
        /// </summary>
        private int m_shelfCount;

        /// <summary>
        /// Distance to the first shelf [m].
        /// </summary>
        private double m_shelfDistance1;

        /// <summary>
        /// Height of the first shelf [m].
        /// </summary>
        private double m_shelfHeight1;

        /// <summary>
        /// Width of the first shelf [m].
        /// </summary>
        private double m_shelfWidth1;

        /// <summary>
        /// Distance to the second shelf [m].
        /// </summary>
        private double m_shelfDistance2;

        /// <summary>
        /// Height of the second shelf [m].
        /// </summary>
        private double m_shelfHeight2;

        /// <summary>
        /// Width of the second shelf [m].
        /// </summary>
        private double m_shelfWidth2;

        /// <summary>
        /// Distance to the third shelf [m].
        /// </summary>
        private double m_shelfDistance3;

        /// <summary>
        /// Height of the third shelf [m].
        /// </summary>
        private double m_shelfHeight3;

        /// <summary>
        /// Width of the third shelf [m].
        /// </summary>
        private double m_shelfWidth3;

        //==============
        //   METHODS
        //==============
        /// <summary>
        /// Constructor 
        /// </summary>
        public Geometry()
        {
            // Clear sets every default, so a new wall is rectangular with a rectangular foot, no
            // key and no shelves.
            Clear();
        }

        /// <summary>
        /// Clear wall member data variable.
        /// </summary>
        public void Clear()
        {
            // Rectangular is the reset wall shape; Beta applies to the triangular shape.
            m_wall = WallShapeType.Rectangular;
            // Both bent flags reset to false.
            m_wallBent = false;
            m_footBent = false;
            // All wall dimensions are in metres and reset to 0.0.
            m_wallHeight = 0.0;
            m_wallWidth = 0.0;
            // The angles are in degrees, not radians; convert them before calling Math
            // trigonometric functions, for example 30 deg becomes 0.5236 rad.
            m_beta = 0.0;
            m_alpha = 0.0;
            m_length = 0.0;
            m_foundationLeftSideWidth = 0.0;
            m_topWallWidth = 0.0;
            m_bottomWallWidth = 0.0;
            // The foot shape resets to Rectangular, independently of the wall shape.
            m_foot = FootShapeType.Rectangular;
            // The key is off by default, so KeyHeight, KeyWidth and KeyDistance are ignored until
            // Key is true.
            m_key = false;
            m_leftFoundationHeight = 0.0;
            m_leftFoundationHeightNearWall = 0.0;
            m_rightFoundationHeight = 0.0;
            m_rightFoundationHeightNearWall = 0.0;
            m_keyHeight = 0.0;
            m_keyWidth = 0.0;
            m_keyDistance = 0.0;
            // ShelfCount starts at 0, and three fixed sets of shelf fields follow; the count tells
            // how many of those sets apply.
            m_shelfCount = 0;
            // The shelf fields are grouped by index 1 to 3, each with a distance, a height and a
            // width.
            m_shelfDistance1 = 0.0;
            m_shelfHeight1 = 0.0;
            m_shelfWidth1 = 0.0;
            m_shelfDistance2 = 0.0;
            m_shelfHeight2 = 0.0;
            m_shelfWidth2 = 0.0;
            m_shelfDistance3 = 0.0;
            m_shelfHeight3 = 0.0;
            m_shelfWidth3 = 0.0;
        }

        /// <summary>
        /// "WallShape" - Wall section - rectangular or triangular.
        /// </summary>
        public WallShapeType WallShape
        {
            get { return m_wall; }
            set { m_wall = value; }
        }

        /// <summary>
        /// "WallBent" - If true - bent wall.
        /// </summary>
        public bool WallBent
        {
            get { return m_wallBent; }
            set { m_wallBent = value; }
        }

        /// <summary>
        /// "FootBent" - If true - bent wall - slanted edge of the foot - sheeting side.
        /// </summary>
        public bool FootBent
        {
            get { return m_footBent; }
            set { m_footBent = value; }
        }

        /// <summary>
        /// "Height" - Height of the wall to longitudinal axis of the bridge [m].
        /// </summary>
        public double Height
        {
            // The height is measured to the longitudinal axis of the bridge and is in metres.
            get { return m_wallHeight; }
            set { m_wallHeight = value; }
        }

        /// <summary>
        /// "Width" - Width of the wall on the top [m].
        /// </summary>
        public double Width
        {
            get { return m_wallWidth; }
            set { m_wallWidth = value; }
        }

        /// <summary>
        /// "Beta" - Inclination of the front (inside) side wall angle - for triangular wall shape [deg].
        /// </summary>
        public double Beta
        {
            // Beta is in degrees and is used for the triangular wall.
            get { return m_beta; }
            set { m_beta = value; }
        }

        /// <summary>
        /// "Alpha" - Inclination of the back (outside) side wall angle [deg].
        /// </summary>
        public double Alpha
        {
            // Alpha is in degrees.
            get { return m_alpha; }
            set { m_alpha = value; }
        }

        /// <summary>
        /// "Length" - Length of the wall foot to longitudinal axis of the bridge [m].
        /// </summary>
        public double Length
        {
            // The foot length is measured to the bridge axis and is in metres.
            get { return m_length; }
            set { m_length = value; }
        }

        /// <summary>
        /// "FoundationLeftSideWidth" - Width of the left foundation side [m].
        /// </summary>
        public double FoundationLeftSideWidth
        {
            get { return m_foundationLeftSideWidth; }
            set { m_foundationLeftSideWidth = value; }
        }

        /// <summary>
        /// "TopWallWidth" - Width of the top wall near back wall [m].
        /// </summary>
        public double TopWallWidth
        {
            get { return m_topWallWidth; }
            set { m_topWallWidth = value; }
        }

        /// <summary>
        /// "BottomWallWidth" - Width of the bottom wall near back wall [m].
        /// </summary>
        public double BottomWallWidth
        {
            get { return m_bottomWallWidth; }
            set { m_bottomWallWidth = value; }
        }

        /// <summary>
        /// "FootShape" - Wall foot - rectangular or triangular.
        /// </summary>
        public FootShapeType FootShape
        {
            get { return m_foot; }
            set { m_foot = value; }
        }

        /// <summary>
        /// "Key" - Creation of key in footing if true.
        /// </summary>
        public bool Key
        {
            get { return m_key; }
            set { m_key = value; }
        }

        /// <summary>
        /// "LeftFoundationHeight" - Height of the bottom plane of left foundation [m].
        /// </summary>
        public double LeftFoundationHeight
        {
            // The left and right foundation heights each have a separate value near the wall,
            // which lets the bottom plane slope.
            get { return m_leftFoundationHeight; }
            set { m_leftFoundationHeight = value; }
        }

        /// <summary>
        /// "LeftFoundationHeightNearWall" - Height of the bottom plane of left foundation near wall [m].
        /// </summary>
        public double LeftFoundationHeightNearWall
        {
            get { return m_leftFoundationHeightNearWall; }
            set { m_leftFoundationHeightNearWall = value; }
        }

        /// <summary>
        /// "RightFoundationHeight" - Height of the bottom plane of right foundation [m].
        /// </summary>
        public double RightFoundationHeight
        {
            get { return m_rightFoundationHeight; }
            set { m_rightFoundationHeight = value; }
        }

        /// <summary>
        /// "RightFoundationHeightNearWall" - Height of the bottom plane of right foundation near wall [m].
        /// </summary>
        public double RightFoundationHeightNearWall
        {
            get { return m_rightFoundationHeightNearWall; }
            set { m_rightFoundationHeightNearWall = value; }
        }

        /// <summary>
        /// "KeyHeight" - Height of the key - near back bottom plane [m].
        /// </summary>
        public double KeyHeight
        {
            get { return m_keyHeight; }
            set { m_keyHeight = value; }
        }

        /// <summary>
        /// "KeyWidth" - Width of the key [m].
        /// </summary>
        public double KeyWidth
        {
            get { return m_keyWidth; }
            set { m_keyWidth = value; }
        }

        /// <summary>
        /// "KeyDistance" - Distance from the left side of footing to the key [m].
        /// </summary>
        public double KeyDistance
        {
            // KeyDistance is measured from the left side of the footing.
            get { return m_keyDistance; }
            set { m_keyDistance = value; }
        }

        /// <summary>
        /// "ShelfCount" - Number of shelf on the back side.
        /// </summary>
        public int ShelfCount
        {
            // The count is stored without a check; only indexes 1 to 3 have fields.
            get { return m_shelfCount; }
            set { m_shelfCount = value; }
        }

        /// <summary>
        /// "ShelfDistance1" - Distance to the first shelf [m].
        /// </summary>
        public double ShelfDistance1
        {
            // The first shelf fields are read when ShelfCount is at least 1.
            get { return m_shelfDistance1; }
            set { m_shelfDistance1 = value; }
        }

        /// <summary>
        /// "ShelfHeight1" - Height of the first shelf [m].
        /// </summary>
        public double ShelfHeight1
        {
            get { return m_shelfHeight1; }
            set { m_shelfHeight1 = value; }
        }

        /// <summary>
        /// "ShelfWidth1" - Width of the first shelf [m].
        /// </summary>
        public double ShelfWidth1
        {
            get { return m_shelfWidth1; }
            set { m_shelfWidth1 = value; }
        }

        /// <summary>
        /// "ShelfDistance2" - Distance to the second shelf [m].
        /// </summary>
        public double ShelfDistance2
        {
            // The second shelf fields are read when ShelfCount is at least 2.
            get { return m_shelfDistance2; }
            set { m_shelfDistance2 = value; }
        }

        /// <summary>
        /// "ShelfHeight2" - Height of the second shelf [m].
        /// </summary>
        public double ShelfHeight2
        {
            get { return m_shelfHeight2; }
            set { m_shelfHeight2 = value; }
        }

        /// <summary>
        /// "ShelfWidth2" - Width of the second shelf [m].
        /// </summary>
        public double ShelfWidth2
        {
            get { return m_shelfWidth2; }
            set { m_shelfWidth2 = value; }
        }

        /// <summary>
        /// "ShelfDistance3" - Distance to the third shelf [m].
        /// </summary>
        public double ShelfDistance3
        {
            // The third shelf fields are read when ShelfCount is 3.
            get { return m_shelfDistance3; }
            set { m_shelfDistance3 = value; }
        }

        /// <summary>
        /// "ShelfHeight3" - Height of the third shelf [m].
        /// </summary>
        public double ShelfHeight3
        {
            get { return m_shelfHeight3; }
            set { m_shelfHeight3 = value; }
        }

        /// <summary>
        /// "ShelfWidth3" - Width of the third shelf [m].
        /// </summary>
        public double ShelfWidth3
        {
            get { return m_shelfWidth3; }
            set { m_shelfWidth3 = value; }
        }
    }


}
