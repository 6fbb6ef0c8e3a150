/*
 * Holds a 3D vector as three doubles kept in coordX, coordY and coordZ. It can be built from
 * components, from the difference of two points, from another vector, from a plane's X/Y/Z, or
 * from the library point types. Some methods change the vector in place (Set, unitVector(),
 * Invert(), RotateBy, TransformBy), while ProdVector, Project and the operators return new
 * vectors. Cross products all go through the private VectorProd. Length, parallel, perpendicular
 * and equality tests compare against the shared tolerance GardeTro.EqualVector, so == and
 * CompareTo treat vectors closer than that as equal.
 */
using System;

using Autodesk.SOLRADEX.Common;


  // *****************************************
  // ***************VECTOR GEOMETRY***************
  // *****************************************

namespace SOLRADEX.GardeTro.RBCSGeometry
{
  /// <summary>
  /// The Vector3d is class that represents vector in 3D space
  /// </summary>
  public class Vector3d : GeItem
  {      // ***********************
         // *****Constructors*****
         // ***********************
    /// <summary>
         /// Construct a Vector3d at 3d coordinate
         /// </summary>
         /// <param name="x">x component of the Vector3d</param>
         /// <param name="y">y component of the Vector3d</param>
         /// <param name="z">z component of the Vector3d</param>
    public Vector3d( double x , double y , double z ) 
    { this.coordX = x;
      this.coordY = y;
      this.coordZ = z;
    }
    /// <summary>
    /// Builds the displacement from pnt1 to pnt2; for example (1,2,3) to (4,6,3) gives (3,4,0).
    /// </summary>
    public Vector3d(Point3d pnt1, Point3d pnt2)
    {
        this.coordX = pnt2.X - pnt1.X;
        this.coordY = pnt2.Y - pnt1.Y;
        this.coordZ = pnt2.Z - pnt1.Z;
    }

    public Vector3d ( Vector3d vct )                                       /// Construct a Vector3d with another Vector3d
    { this.coordX = vct.X;
      this.coordY = vct.Y;
      this.coordZ = vct.Z;
    }
    /// <summary>
    /// Takes the plane's X, Y, Z, the same three values Project reads as the plane normal.
    /// </summary>
    public Vector3d ( Plane pln )                                          /// Construct a Vector3d with a Plane ( need to call the normal )
    { this.coordX = pln.X;
      this.coordY = pln.Y;
      this.coordZ = pln.Z;
    }
    public Vector3d ( )                                                    /// Construct a Vector3d with zeros
    { coordX = 0.0;
      coordY = 0.0;
      coordZ = 0.0;
    }
    public Vector3d ( Autodesk.SOLRADEX.Common.RbctDotPoint3d vct )             /// Construct a Vector3d with Autodesk.SOLRADEX.Common.RbctDotPoint3d
    { this.coordX = vct.x;
      this.coordY = vct.y;
      this.coordZ = vct.z;
    }
    /// <summary>
    /// A 2D source gives a vector lying in the XY plane, with Z set to 0.
    /// </summary>
    public Vector3d ( Autodesk.SOLRADEX.Common.RbctDotPoint2d vct )             /// Construct a Vector3d with Autodesk.SOLRADEX.Common.RbctDotPoint2d
    { this.coordX = vct.x;
      this.coordY = vct.y;
      this.coordZ = 0.0;
    }

    // ************************************************
    // *****NOTE THAT all operators are in the end*****
    // ************************************************
    ~Vector3d() { }
    // ****************************
    // *****MEMBER ACCESS FUNCTIONS*****
    // ****************************
    public void Set(Vector3d vct)
    {
        // Overwrites the components in place, so every holder of a reference to this instance sees
        // the new values.
        this.coordX = vct.X;
        this.coordY = vct.Y;
        this.coordZ = vct.Z;
    }
    // **********************************
    // *****MATHEMATICAL FUNCTIONS*****
    // **********************************
    public Vector3d ProdVector ( Vector3d vct )
    {
       // ret only serves as the instance for the private VectorProd call; the result is this ×
       // vct, e.g. (1,0,0) × (0,1,0) = (0,0,1).
       Vector3d ret = new Vector3d ( );
       return ret.VectorProd ( this , vct );
    }
    public void ProdPerpVector ( ref Vector3d vct1 , ref Vector3d vct2 )
    {
       Point3d pnt = new Point3d ( );
       Vector3d vct = new Vector3d ( );
       // Plane through the origin with this vector as its normal; vct1 and vct2 are projected into
       // it so both end up perpendicular to this.
       Plane pln = new Plane ( pnt , this );
       // The first branch is taken when vct1 is not aligned with this (angle neither 0 nor π) and
       // is longer than the tolerance.
       if ( AngleBy ( vct1 ) != 0.0 && AngleBy ( vct1 ) != Math.PI && 
            vct1.ModulVector ( ) > GardeTro.EqualVector )
       {
         // Projection removes vct1's component along this; it must happen before normalizing so
         // the unit vector lies in the plane.
         vct1 = vct1.Project ( pln );
         vct1.unitVector ( );
         // vct2 = vct1 × this, normalized, so vct1, vct2 and this are mutually perpendicular.
         vct = vct1.ProdVector ( this );
         vct.unitVector ( );
         vct2 = vct;
       }
       else
       {
         // vct1 cannot be used here, so vct2 is made usable: if it is parallel to this, it is
         // replaced by this × vct1, and if still near zero, by vct1 × this.
         if ( this.IsParallel ( vct2 ) )
           vct2 = this.ProdVector ( vct1 );
         if ( vct2.ModulVector ( ) < GardeTro.EqualVector )
         {
           vct = vct1.ProdVector ( this );
           vct.unitVector ( );
           vct2 = vct;
         }
         vct2 = vct2.Project ( pln );
         vct2.unitVector ( );
         // vct1 is rebuilt as this × vct2, completing the perpendicular pair from the vct2 side.
         vct = ProdVector ( vct2 );
         vct.unitVector ( );
         vct1 = vct;
      }
    }
    // **********************************
    // *****Projection a vector onto plane*****
    public Vector3d Project ( Plane plnProj )
    {
       // Computes n × (v × n) / |n|², which equals the part of this lying in the plane; e.g.
       // v=(1,1,1), n=(0,0,2): v×n=(2,-2,0), n×that=(4,4,0), divided by 4 gives (1,1,0).
       Vector3d vctPlnProj = new Vector3d ( plnProj.X, plnProj.Y , plnProj.Z );
         Vector3d tmpVct = new Vector3d ( );
       Vector3d retVct = new Vector3d ( );
       tmpVct = this.ProdVector ( vctPlnProj );
       retVct = vctPlnProj.ProdVector ( tmpVct );
       double scale = 1.0 / ( vctPlnProj.X * vctPlnProj.X + vctPlnProj.Y * vctPlnProj.Y + vctPlnProj.Z * vctPlnProj.Z );
       retVct.X *= scale;
       retVct.Y *= scale;
       retVct.Z *= scale;

       return retVct;
    }
    // **********************************
    // *****Angle 2 vectors*****
    public double AngleBy ( Vector3d vct )
    { try
      { double angle , cos , sin;
        double modul1 = Math.Sqrt ( Math.Pow ( coordX , 2 ) + Math.Pow ( coordY , 2 ) + Math.Pow ( coordZ , 2 ) );
        double modul2 = Math.Sqrt ( Math.Pow ( vct.X , 2 ) + Math.Pow ( vct.Y , 2 ) + Math.Pow ( vct.Z , 2 ) );
        double Dot = coordX * vct.X + coordY * vct.Y + coordZ * vct.Z;

        // The cosine of the angle comes from the dot product divided by both lengths.
        cos = Dot / ( modul1 * modul2 );
        sin = ( long ) ( ( 1 - Math.Pow ( cos , 2 ) ) * 1000.0 ) / 1000L;
        // Rounding can push cos slightly past ±1, which would make Math.Acos return NaN; such
        // values are snapped to ±1.
        if ( Math.Abs ( cos ) > 1.0 ) cos = Math.Round ( cos );
        // The angle comes from Math.Acos; e.g. (1,0,0) and (0,1,0) give cos 0 and an angle of π/2.
        angle = Math.Sqrt ( sin ) < 0.0 ? Math.PI * 2 - Math.Acos ( cos ) : Math.Acos ( cos );
        return angle;
      }
      catch ( Exception )
      { return -2.0;
      }
    }
    // **********************************
    // *****Angle 2 vectors*****
    public double AngleBy ( Plane pln )
    { double ang = 0.0;
      // The angle to a plane is measured as the angle between this vector and its own projection
      // onto that plane.
      Vector3d vct = new Vector3d ( );
      vct = Project ( pln );
      // As in the vector overload, -2.0 signals an exception, a value outside the normal 0..π
      // result.
      try
      {
        ang = AngleBy ( vct );
        return ang;
      }
      catch ( Exception )
      { return -2.0;
      }
    }
      // *****Rotate the vector*****
    public void RotateBy ( double ang , Vector3d vctNormal )
    {
       // co = 1 − cos(ang) feeds the axis-angle rotation terms about vctNormal.
       double co = 1 - Math.Cos ( ang ) , x1 , y1 , z1 , x2 , y2 , z2;
       // The original components are copied first because coordX, coordY and coordZ are
       // overwritten while the sums still need the old values.
       Vector3d vct = new Vector3d ( this );

       // Column by column, each term is an old component times a rotation entry; e.g. (1,0,0)
       // rotated by π/2 about (0,0,1) gives x1=0, y1=1, z1=0, so (0,1,0).
       x1 = vct.X * ( vctNormal.X * co * vctNormal.X + Math.Cos ( ang ) );
       y1 = vct.X * ( vctNormal.X * co * vctNormal.Y + Math.Sin ( ang ) * vctNormal.Z );
       z1 = vct.X * ( vctNormal.X * co * vctNormal.Z - Math.Sin ( ang ) * vctNormal.Y );

       x2 = vct.Y * ( vctNormal.Y * co * vctNormal.X - Math.Sin ( ang ) * vctNormal.Z );
       y2 = vct.Y * ( vctNormal.Y * co * vctNormal.Y + Math.Cos ( ang ) );
       z2 = vct.Y * ( vctNormal.Y * co * vctNormal.Z + Math.Sin ( ang ) * vctNormal.X );

       coordX = x1 + x2 + vct.Z * ( vctNormal.Z * co * vctNormal.X + Math.Sin ( ang ) * vctNormal.Y );
       coordY = y1 + y2 + vct.Z * ( vctNormal.Z * co * vctNormal.Y - Math.Sin ( ang ) * vctNormal.X );
       coordZ = z1 + z2 + vct.Z * ( vctNormal.Z * co * vctNormal.Z + Math.Cos ( ang ) );
       // The result is normalized, so after RotateBy the vector has unit length unless it came out
       // zero.
       unitVector ( );
    }
       // *****Unit the vector*****
    public void unitVector ( out Vector3d vct )
    { vct = new Vector3d ( this );
      // Returns a normalized copy and leaves this vector unchanged; a zero-length vector is
      // returned as zero instead of being divided.
      double Modul = vct.ModulVector ( );
      if ( Modul != 0.0 ) { vct.X = vct.X/Modul; vct.Y = vct.Y/Modul; vct.Z = vct.Z/Modul; }
    }
    public void unitVector ( )
    { double Modul = ModulVector ( );
      if ( Modul != 0.0 ) { coordX = coordX/Modul; coordY = coordY/Modul; coordZ = coordZ/Modul; }
    }
      // *****Invert the vector*****
    public void Invert ( )
    {
       coordX =-coordX;
       coordY =-coordY;
       coordZ =-coordZ;
    }
    public void Invert ( out Vector3d vct )
    {
       vct = new Vector3d ( this );
       vct.X =-vct.X;
       vct.Y =-vct.Y;
       vct.Z =-vct.Z;
    }
      // *****Vector lenght*****
    public double ModulVector ( )
    { return Math.Sqrt ( Math.Pow ( coordX , 2 ) + Math.Pow ( coordY , 2 ) + 
             Math.Pow ( coordZ , 2 ) );
    }
    /// <summary>
    /// Reports zero when the length is at or below the shared tolerance, not only when it is
    /// exactly 0.
    /// </summary>
    public bool IsZeroLength ( )
    { if ( ModulVector ( ) <= GardeTro.EqualVector ) return true;
      else return false;
    }
    public bool IsParallel ( Vector3d vct )
    {
       // Compares the two unit vectors for equality or for opposite direction, so antiparallel
       // vectors also count as parallel.
       if ( ( this / ModulVector ( ) - vct / vct.ModulVector ( ) ).ModulVector ( ) < GardeTro.EqualVector ||
            ( this / ModulVector ( ) + vct / vct.ModulVector ( ) ).ModulVector ( ) < GardeTro.EqualVector ) return true;
       else return false;
    }
    public bool IsPerpendicular ( Vector3d vct )
    { if ( Math.Abs ( X * vct.X + Y * vct.Y + Z * vct.Z ) < GardeTro.EqualVector ) return true;
      else return false;
    }
    // **********************************
    // *****Transform by the Matrix*****
    public void TransformBy ( Matrix mtr )
    { double [ ] dist = new double [ 4 ];
      double [ ] oldProp = new double [ 3 ];
      dist [ 0 ] = coordX;
      dist [ 1 ] = coordY;
      dist [ 2 ] = coordZ;
      // A w component of 0 makes column 3 of the matrix (the translation) contribute nothing, so
      // only the 3×3 part rotates or scales the vector.
      dist [ 3 ] = 0;
      for ( int i = 0 ; i < 3 ; i++ )
      {
        oldProp [ i ] = 0;
        for ( int j = 0 ; j < 4 ; j++ )
          oldProp [ i ] = oldProp [ i ] + mtr [ i , j ] * dist [ j ];
      }
      this.coordX = oldProp [ 0 ];
      this.coordY = oldProp [ 1 ];
      this.coordZ = oldProp [ 2 ];
    }
    public override int CompareTo ( object obj )
    { if( this == ( Vector3d ) obj ) return 0;
      else return -1;
    }
    // *****Autodesk.SOLRADEX.Common.RbctDotPoint3d Property*****
    public Autodesk.SOLRADEX.Common.RbctDotPoint3d DotNet3DVector
    { set{coordX = value.x;coordY = value.y;coordZ = value.z;}
      // Each get builds a new library point from the current components.
      get{ return new RbctDotPoint3d(coordX, coordY, coordZ);}
    }


    /// <summary>
    /// Multiply a Vector3d by a scaller
    /// </summary>
    /// <param name="vct">Vector3d to multiply</param>
    /// <param name="dist">scaller value for the multiplication</param>
    /// <returns>the scaled Vector3d</returns>
    private Vector3d ScaleProd ( Vector3d vct , double dist )
    { Vector3d res = new Vector3d ( );
      res.X = vct.X * dist;
        res.Y = vct.Y * dist;
        res.Z = vct.Z * dist;
      return res;
    }
    /// <summary>
    /// Calcolate the cross product from two Vector3d
    /// </summary>
    /// <param name="vct1">1 Vector3d</param>
    /// <param name="vct2">2 Vector3d</param>
    /// <returns>Result of the cross product</returns>
    private Vector3d VectorProd ( Vector3d vct1 , Vector3d vct2 )
    { 
      Vector3d res = new Vector3d();
      // Standard right-handed cross product of vct1 and vct2; the instance's own fields are not
      // read.
      res.coordX = + ( vct1.Y * vct2.Z - vct1.Z * vct2.Y );
      res.coordY = + ( vct1.Z * vct2.X - vct1.X * vct2.Z );
      res.coordZ = + ( vct1.X * vct2.Y - vct1.Y * vct2.X );
      return res;
    }

      // *****************************
      // ***OVERLOADED OPERATORS***
      // *****************************
      public static Vector3d operator * ( Vector3d vct1 , Vector3d vct2 )
      { Vector3d ret = new Vector3d();
        return ret.VectorProd(vct1, vct2);
      }

      public static Vector3d operator * ( Vector3d vct , double dist )
      { Vector3d ret = new Vector3d ( );
        // Scales each component by dist and returns a new vector.
        return ret.ScaleProd ( vct , dist );
      }

      public static Vector3d operator - ( Vector3d vct )
      { Vector3d ret = new Vector3d ( vct );
        ret.Invert();
        return ret;
      }

      public static Vector3d operator - ( Vector3d vct1 , Vector3d vct2 )
      { return new Vector3d ( vct1.X - vct2.X , 
                              vct1.Y - vct2.Y , 
                              vct1.Z - vct2.Z );
      }

      public static Vector3d operator + ( Vector3d vct1 , Vector3d vct2 )
      { return new Vector3d ( vct1.X + vct2.X , 
                              vct1.Y + vct2.Y , 
                              vct1.Z + vct2.Z );
      }

      public static Vector3d operator / ( Vector3d vct1 , Vector3d vct2 )
      {
        // Divides component by component, but only when vct2 is longer than the tolerance;
        // otherwise it returns the zero vector.
        if(vct2.ModulVector() > GardeTro.EqualVector)
          return new Vector3d ( vct1.X / vct2.X , 
                                vct1.Y / vct2.Y , 
                                vct1.Z / vct2.Z );
        else
          return new Vector3d();
      }

      public static Vector3d operator / ( Vector3d vct1 , double dist )
      { return new Vector3d ( vct1.X / dist , 
                              vct1.Y / dist , 
                              vct1.Z / dist );
      }

      public static bool operator == ( Vector3d vct1 , Vector3d vct2 )
      {
        // The casts to object test null by reference and avoid calling this operator again; both
        // null gives true, exactly one null gives false.
        if((object)vct1 == null || (object)vct2 == null)
        {
        if((object)vct1 == null && (object)vct2 != null)
          return false;
        else if((object)vct1 != null && (object)vct2 == null)
          return false;
        else if((object)vct1 == null && (object)vct2 == null)
          return true;
        }
        // Equal means the difference is no longer than the tolerance, so equality is approximate
        // and need not be transitive.
        if( ( vct1 - vct2 ).ModulVector ( ) <= GardeTro.EqualVector ) 
          return true;
        else 
          return false;
      }

      public static bool operator != ( Vector3d vct1 , Vector3d vct2 )
      {
        return !( vct1 == vct2 );
      }
      /// <summary>
      /// Indices 0, 1 and 2 map to X, Y and Z; setting any other index does nothing, and getting
      /// one returns 0.0.
      /// </summary>
      public double this [ int i ]
      { set{ switch ( i ) { case 0 : coordX = value; break;
                            case 1 : coordY = value; break;
                            case 2 : coordZ = value; break;
                          }
           }
        get{ switch ( i ) { case 0 : return coordX;
                            case 1 : return coordY;
                            case 2 : return coordZ;
                            default: return 0.0;
                          }
            }
      }
    }
  }
