using SOLRADEX.GardeTro.RBCSGeometry;

namespace SOLRADEX.GardeTro.RBCSMachinings
{
    /// <summary>
    ///  RbcsFitLineMachining define the fitline class for the work of the fitline.
    /// </summary>
    public class RbcsFitLineMachining : RbcsMachining
    {
        private Point3d origin;					        /// Axis word Points
        private Vector3d normal; 						/// Normal of the section 

        ///<summary>
        ///<para>Default constructor per RBCSFitLine work class </para>
        ///</summary>
        public RbcsFitLineMachining(){}
        ///<summary>
        ///<para>Constructor for copy per RBCSFitLine work class based on other class</para>
        ///</summary>
        public RbcsFitLineMachining(RbcsFitLineMachining MachToCopy):base(MachToCopy)
        {
            // New Point3d and Vector3d instances are made, so the copy and the source do not share
            // these objects. A source with a null Normal makes the Vector3d constructor throw when
            // it reads the components.
            this.Origin = new RBCSGeometry.Point3d(MachToCopy.Origin);
            this.Normal = new RBCSGeometry.Vector3d(MachToCopy.Normal);
        }
        /// <summary>
        /// Gets and sets the Origin 3d coordinate.
        /// </summary>
        public Point3d Origin { get { return origin; } set { origin = value; } }
        /// <summary>
        /// Gets and sets the Normal 3d vector.
        /// </summary>
        public Vector3d Normal { get { return normal; } set { normal = value; } }        
    } //class RbcsFitLineMachining
} //namespace RBCSMachinings
