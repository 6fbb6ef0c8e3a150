using System;

namespace SOLRADEX.GardeTro.RBCSMachinings
{
    /// <summary>
    ///  RbcsFitObjMachining define the fit class for the work of a fit.
    /// </summary>
    public class RbcsFitObjMachining : RbcsMachining
    {
        /// <summary>
        /// Plain holder with no copy constructor: a new instance starts with every value at 0 and
        /// carries no base data. Duplicate it by setting each property.
        /// </summary>
        private int typeFit;							/// Type Of Fit 
        private int typeInt;							/// Type of intersection
        private int intFil;							    /// Filling
        private int toFase;							    /// To Phase
        /// <summary>
        /// The six gaps are separate members with no array behind them, so code that loops over
        /// them has to name each property from Gap0 to Gap5.
        /// </summary>
        private double gap0;                            /// Gap0 0 = TOP , 1 = Bottom , 2 = Right , 3 = Left
        private double gap1; 					        /// Gap1 0 = TOP , 1 = Bottom , 2 = Right , 3 = Left
        private double gap2; 					        /// Gap2 0 = TOP , 1 = Bottom , 2 = Right , 3 = Left
        private double gap3; 					        /// Gap3 0 = TOP , 1 = Bottom , 2 = Right , 3 = Left
        private double gap4; 					        /// Gap4 0 = TOP , 1 = Bottom , 2 = Right , 3 = Left
        private double gap5; 					        /// Gap5 0 = TOP , 1 = Bottom , 2 = Right , 3 = Left
        /// <summary>
        /// Exposed as IDFitPart here, while RbcsDrillMachining exposes its field of the same name
        /// as IDRef.
        /// </summary>
        private int iDFitPart;							/// IDRef
        /// <summary>
        /// The class keeps no link between an IsChamN flag and the ChamferN value; either can be
        /// set without the other.
        /// </summary>
        private int isCham1; 							/// Cham1 Active
        private int isCham2; 							/// Cham2 Active
        private int isCham3; 							/// Cham3 Active
        private int isCham4; 							/// Cham4 Active
        private int isCham5; 							/// Cham5 Active    
        private double chamfer1;						/// Chamfer 1 
        private double chamfer2; 					    /// Chamfer 2 
        private double chamfer3; 					    /// Chamfer 3 
        private double chamfer4; 					    /// Chamfer 4 
        private double chamfer5; 					    /// Chamfer 5 
        /// <summary>
        /// Radius, XR and YR are three independent stored values; none is derived from another.
        /// </summary>
        private double radius; 					        /// Raggio
        private double xR; 				                /// Raggio in XDirection
        private double yR; 					            /// Raggio in YDirection
        
        ///<summary>
        ///<para>Default constructor per RBCSFitObj work class </para>
        ///</summary>
        public RbcsFitObjMachining(){}
              
      /// <summary>
      /// Gets or sets the fit type
      /// </summary>
      public int TypeFit { get { return typeFit; } set { typeFit = value; } }
      /// <summary>
      /// Gets or sets intersection type
      /// </summary>
      public int TypeInt{ get { return typeInt; } set { typeInt = value; } }
      /// <summary>
      /// Gets or sets filling
      /// </summary>
      public int IntFil { get { return intFil; } set { intFil = value; } }
      /// <summary>
      /// Gets or sets phase
      /// </summary>
      public int ToFase { get { return toFase; } set { toFase = value; } }
      /// <summary>
      /// Gets or sets gap 0
      /// </summary>
      public double Gap0 { get { return gap0; } set { gap0 = value; } }
      /// <summary>
      /// Gets or sets gap 1
      /// </summary>
      public double Gap1{ get { return gap1; } set { gap1 = value; } }
      /// <summary>
      /// Gets or sets gap 2
      /// </summary>
      public double Gap2{ get { return gap2; } set { gap2 = value; } }
      /// <summary>
      /// Gets or sets gap 3
      /// </summary>
      public double Gap3{ get { return gap3; } set { gap3 = value; } }
      /// <summary>
      /// Gets or sets gap 4
      /// </summary>
      public double Gap4{ get { return gap4; } set { gap4 = value; } }
      /// <summary>
      /// Gets or sets gap 5
      /// </summary>
      public double Gap5{ get { return gap5; } set { gap5 = value; } }
      /// <summary>
      /// Gets or sets IDRef
      /// </summary>
      public int IDFitPart { get{ return iDFitPart; } set{ iDFitPart = value; } }
      /// <summary>
      /// Gets or sets isCham1
      /// </summary>
      public int IsCham1{ get { return isCham1; } set { isCham1 = value; } }
      /// <summary>
      /// Gets or sets isCham2
      /// </summary>
      public int IsCham2{ get { return isCham2; } set { isCham2 = value; } }
      /// <summary>
      /// Gets or sets isCham3
      /// </summary>
      public int IsCham3{ get { return isCham3; } set { isCham3 = value; } }
      /// <summary>
      /// Gets or sets isCham4
      /// </summary>
      public int IsCham4{ get { return isCham4; } set { isCham4 = value; } }
      /// <summary>
      /// Gets or sets isCham5
      /// </summary>
      public int IsCham5{ get { return isCham5; } set { isCham5 = value; } }
      /// <summary>
      /// Gets or sets Chamfer 1
      /// </summary>
      public double Chamfer1{ get { return chamfer1; } set { chamfer1 = value; } }
      /// <summary>
      /// Gets or sets Chamfer 2
      /// </summary>
      public double Chamfer2{ get { return chamfer2; } set { chamfer2 = value; } }
      /// <summary>
      /// Gets or sets Chamfer 3
      /// </summary>
      public double Chamfer3{ get { return chamfer3; } set { chamfer3 = value; } }
      /// <summary>
      /// Gets or sets Chamfer 4
      /// </summary>
      public double Chamfer4{ get { return chamfer4; } set { chamfer4 = value; } }
      /// <summary>
      /// Gets or sets Chamfer 5
      /// </summary>
      public double Chamfer5{ get { return chamfer5; } set { chamfer5 = value; } }
      /// <summary>
      /// Gets or sets Radius
      /// </summary>
      public double Radius{ get { return radius; } set { radius = value; } }
      /// <summary>
      /// Gets or sets Raggio in XDirection
      /// </summary>
      public double XR{ get { return xR; } set { xR = value; } }
      /// <summary>
      /// Gets or sets Raggio in YDirection
      /// </summary>
      public double YR{ get { return yR; } set { yR = value; } }
      
    }
}
