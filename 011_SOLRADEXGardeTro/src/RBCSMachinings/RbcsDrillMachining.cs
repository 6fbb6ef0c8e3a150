using System;
using SOLRADEX.GardeTro.RBCSGeometry;

namespace SOLRADEX.GardeTro.RBCSMachinings
{
    /// <summary>
    ///  RbcsDrillMachining define the class for the drill work.
    /// </summary>
    public class RbcsDrillMachining : RbcsMachining
    {
        /// <summary>
        /// Plain data holder: every value stays at its default (0 or null) until a caller sets it.
        /// No property checks or relates the others.
        /// </summary>
        private double diam;                            /// Diameter
        private double deph; 							/// Deph
        private double slot; 							/// Slot
        private double rotation; 					    /// Gap about the axis extruded of the drilling
        private double boltDiam;                        /// Diameter of the Bolt
        /// <summary>
        /// The Is... and flange members are int rather than bool; the class stores whatever value
        /// is set and gives it no meaning.
        /// </summary>
        private int isDepth; 							/// If depth is defined
        private int isSlot; 							/// If slot is defined
        private int bFlange; 					        /// Overlap Flange Bottom
        private int tFlange; 				            /// Overlap Flange TOP
        private int isBolt; 						    /// is over a bolt
        /// <summary>
        /// Grade is null until set.
        /// </summary>
        private string grade; 					        /// Grade
        private double drow;                            /// Distance between drillings (Along Row) 
        private double dcol; 					        /// Distance between Drillings (Along Column)
        private double radMap; 					        /// Radius Map 
        private double angle; 					        /// Angle
        /// <summary>
        /// DistRows and DistCols are created here and have no setter, so they are never null and
        /// always the same instance. Callers fill them in place instead of replacing them.
        /// </summary>
        private RbcsCollection<double> distRows = new RbcsCollection<double>();		  /// Row Distanses
        private RbcsCollection<double> distCols = new RbcsCollection<double>();		  /// Column Distanses
        private int typeMap; 							/// Type Map
        /// <summary>
        /// Row, Col and Num are stored independently. The class does not keep Num equal to Row ×
        /// Col, nor the collection counts equal to Row or Col.
        /// </summary>
        private int row; 								/// Rows
        private int col; 								/// Columns
        private int num; 								/// Numbers of holes
        private int autoFil; 							/// Automatic Filling
        /// <summary>
        /// Exposed as IDRef.
        /// </summary>
        private int iDFitPart;							/// IDRef
        private double xOffset;						    /// X Offset
        private double yOffset;						    /// Y Offset
        private double startAngle;						/// Start Angle of the Map
        /// <summary>
        /// Origin, Normal and Direction are null until set. Normal and Direction keep the caller's
        /// Vector3d instance, so later changes to it show here.
        /// </summary>
        private Point3d origin; 							/// Axis word Points
        private Vector3d normal; 							/// Normal of the section
        private Vector3d direction; 					    /// The direction of the axis
        /// <summary>
        /// Construct a DrillingMachining.
        /// </summary>

        public RbcsDrillMachining() 
        { 
        }            

        /// <summary>
        /// Gets and sets the diameter.
        /// </summary>
        public double Diam { get { return diam; } set { diam = value; } }
        /// <summary>
        /// Gets and sets the dept of the hole.
        /// </summary>
        public double DephVal { get { return deph; } set { deph = value; } }
        /// <summary>
        /// Gets and sets the slot of the hole.
        /// </summary>
        public double Slot { get { return slot; } set { slot = value; } }
        /// <summary>
        /// Gets and sets the rotation.
        /// </summary>
        public double Rotate { get { return rotation; } set { rotation = value; } }
        /// <summary>
        /// Gets and sets the bolt diametr dimention.
        /// </summary>
        public double Boltdiam { get { return boltDiam; } set { boltDiam = value; } }
        /// <summary>
        /// Define if the hole has got the dept
        /// </summary>
        public int IsDepth { get { return isDepth; } set { isDepth = value; } }
        /// <summary>
        /// Define if the hole has got the slot
        /// </summary>
        public int IsSlot { get { return isSlot; } set { isSlot = value; } }
        /// <summary>
        /// Define if the hole has got the Bottom Flange overlapping
        /// </summary>
        public int BFlange { get { return bFlange; } set { bFlange = value; } }
        /// <summary>
        /// Define if the hole has got the Top Flange overlapping
        /// </summary>
        public int TFlange { get { return tFlange; } set { tFlange = value; } }
        /// <summary>
        /// Define if the hole is a bolt
        /// </summary>
        public int IsBolt { get { return isBolt; } set { isBolt = value; } }
        /// <summary>
        /// It set and gets grade of work
        /// </summary>
        public string Grade { get { return grade; } set { grade = value; } }
        /// <summary>
        /// Distance between holes along the row
        /// </summary>
        public double DRow { get { return drow; } set { drow = value; } }
        /// <summary>
        /// Distance between holes along the column
        /// </summary>
        public double DCol { get { return dcol; } set { dcol = value; } }
        /// <summary>
        /// It set and gets radius
        /// </summary>
        public double RadMap { get{return radMap;} set{radMap = value;} }
        /// <summary>
        /// It set and gets angle
        /// </summary>
        public double Angle { get{return angle ;} set{angle = value;} }
        /// <summary>
        /// Gets Collection
        /// </summary>       
        public RbcsCollection<double> DistRows { get { return distRows; } }
        /// <summary>
        /// Gets Collection
        /// </summary>       
        public RbcsCollection<double> DistCols { get { return distCols; } }
        /// <summary>
        /// It set and gets the map type
        /// </summary>
        public int TypeMap { get{ return typeMap; } set{ typeMap = value; } }
        /// <summary>
        /// It yields number of rows
        /// </summary>
        public int Row{ get { return row; } set { row = value; } }
        /// <summary>
        /// It yields number of col
        /// </summary>
        public int Col{ get { return col; } set { col = value; } }
        /// <summary>
        /// It defines the numbers of holes
        /// </summary>
        public int Num{ get {return num; } set { num = value; } }
        /// <summary>
        /// Automatic filling
        /// </summary>
        public int AutoFill{ get {return autoFil; } set { autoFil = value; } }
        /// <summary>
        /// Holes Referenced to a fit id
        /// </summary>
        public int IDRef{ get {return iDFitPart; } set { iDFitPart = value; } }
        /// <summary>
        /// X Offset
        /// </summary>
        public double XOffset{ get {return xOffset; } set { xOffset = value; } }
        /// <summary>
        /// Y Offset
        /// </summary>
        public double YOffset{ get {return yOffset; } set { yOffset = value; } }
        /// <summary>
        /// Start Angle
        /// </summary>
        public double StartAngle{ get { return startAngle; } set { startAngle = value; } }
      
        /// <summary>
        /// Gets and sets the Origin 3d coordinate.
        /// </summary>
        public Point3d Origin { get { return origin; } set { origin = value; } }
        /// <summary>
        /// Gets and sets the Normal 3d vector.
        /// </summary>
        public Vector3d Normal { get { return normal; } set { normal = value; } }
        /// <summary>
        /// Gets and sets the Direction 3d vector.
        /// </summary>
        public Vector3d Direction { get { return direction; } set { direction = value; } }
    } //class RbcsDrillMachining
} //namespace RBCSMachinings
