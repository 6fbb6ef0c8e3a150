/*
 * A mutable 3D point: Move, Set and TransformBy change it in place, while Project, MiddlePoint and
 * the operators return new points. The projection and distance methods read a Plane as
 * ax+by+cz+d=0. TransformBy treats the point as (x,y,z,1), so a Matrix's column 3 translates it.
 * Equality is tolerance-based through GardeTro.EqualPoint, and CompareTo reuses it.
 */
using System;
using Autodesk.SOLRADEX.Common;

namespace SOLRADEX.GardeTro.RBCSGeometry
{
	public class Point3d : GeItem
	{
		#region Construstors

		public Point3d (double x, double y, double z)
		{
			coordX=x;
			coordY=y;
			coordZ=z;
		}
		
		public Point3d (Point3d p)
		{
			coordX=p.X;
			coordY=p.Y;
			coordZ=p.Z;
		}
		
		public Point3d ()
		{
			coordX=0;
			coordY=0;
			coordZ=0;
		}

		public Point3d (RbctDotPoint3d pnt)
		{
			coordX=pnt.x;
			coordY=pnt.y;
			coordZ=pnt.z;
		}

		/// <summary>
		/// Z is set to 0 for a 2D source.
		/// </summary>
		public Point3d (RbctDotPoint2d pnt)
		{
			coordX=pnt.x;
			coordY=pnt.y;
			coordZ=0;
		}

		~Point3d()
		{
		}
		#endregion
		
		#region Methods
		
		public void Set (Point3d pnt)
		{
			coordX=pnt.X;
			coordY=pnt.Y;
			coordZ=pnt.Z;
		}
		
		public void Move (Vector3d MoveVector)
		{
			coordX=coordX+MoveVector.X;
			coordY=coordY+MoveVector.Y;
			coordZ=coordZ+MoveVector.Z;
		}
		
		/// <summary>
		/// Leaves this point unchanged and returns the moved copy.
		/// </summary>
		public void Move (Vector3d MoveVector, out Point3d pnt) 
		{
			pnt=new Point3d(this);
			pnt.X=pnt.X+MoveVector.X;
			pnt.Y=pnt.Y+MoveVector.Y;
			pnt.Z=pnt.Z+MoveVector.Z;
		}
		
		/// <summary>
		/// Builds a parallel plane through this point and moves along the normal by the offset
		/// difference, giving p - n(n·p + d). The result is the foot of the perpendicular only when
		/// the normal has unit length. For example, (1,1,5) projected onto z - 2 = 0 moves by -3 to
		/// (1,1,2).
		/// </summary>
		public Point3d Project (Plane plnProj)
		{
			Point3d pnt=new Point3d (this);
			Vector3d vctm=new Vector3d(plnProj.X,plnProj.Y,plnProj.Z);
			Plane pln=new Plane(pnt,vctm);
			pnt.Move(vctm*(pln.Offset-plnProj.Offset));

			return pnt;
		}
		
		/// <summary>
		/// Intersects the line p + t·v with the plane, where t = -(n·p + d)/(n·v). For example,
		/// (1,1,5) with v = (0,0,1) onto z - 2 = 0 gives t = -3 and the point (1,1,2). A v parallel
		/// to the plane makes n·v zero, and double division then yields infinite or NaN coordinates
		/// rather than an exception.
		/// </summary>
		public Point3d Project(Plane plnProj, Vector3d vct) 
		{
			Point3d pnt=new Point3d ();
			double db=0;

			db=-(plnProj.X*coordX+plnProj.Y*coordY+plnProj.Z*coordZ+plnProj.Offset);
			db=db/(plnProj.X*vct.X+plnProj.Y*vct.Y+plnProj.Z*vct.Z);
			pnt.X=vct.X*db+coordX;
			pnt.Y=vct.Y*db+coordY;
			pnt.Z=vct.Z*db+coordZ;

			return pnt;
		}
		
		/// <summary>
		/// Distance to Project(pln), so it shares that method's dependence on a unit normal.
		/// </summary>
		public double DistTo (Plane pln)
		{
			double db=0;
			
			db=DistTo(Project(pln));

			return db;
		}
		
		public double DistTo (Point3d pnt)
		{
			double db=0;

			db=Math.Sqrt(
				Math.Pow(coordX-pnt.X,2) + 
				Math.Pow(coordY-pnt.Y,2) + 
				Math.Pow(coordZ-pnt.Z,2));

			return db;
		}
		
		/// <summary>
		/// Uses the same t as Project(plane, vct), so the result is the length along vct to the
		/// plane, not the perpendicular distance.
		/// </summary>
		public double DistTo (Plane pln, Vector3d vct) 
		{
			double db=0;
			Point3d pnt=new Point3d();
			db=-(pln.X*coordX+pln.Y*coordY+pln.Z*coordZ+pln.Offset);
			db=db/(pln.X*vct.X+pln.Y*vct.Y+pln.Z*vct.Z);
			pnt=new Point3d(vct.X*db+coordX,vct.Y*db+coordY,vct.Z*db+coordZ);
			db=DistTo(pnt);
			return db;
		}
		
		public Point3d MiddlePoint(Point3d pnt) 
		{
			Point3d pnt1=new Point3d();
			pnt1.X=(coordX+pnt.X)/2;
			pnt1.Y=(coordY+pnt.Y)/2;
			pnt1.Z=(coordZ+pnt.Z)/2;
			return pnt1;
		}
		
		/// <summary>
		/// With w = 1, column 3 adds the translation, and row 3 of the matrix is never read. For
		/// example, identity axes with origin (1,2,3) move (0,0,0) to (1,2,3).
		/// </summary>
		public void TransformBy (Matrix mtr)
		{
			double[] _4d1 = new double[4];
			double[] vect   = new double[3];

			_4d1[0]=coordX;
			_4d1[1]=coordY;
			_4d1[2]=coordZ;
			_4d1[3]=1;
			for (int i=0; i<3; i++)
			{
				vect[i]=0;
				for (int j=0; j<4; j++)
					vect[i]=vect[i] + mtr[i,j] * _4d1[j];
			}	
    
			coordX=vect[0];
			coordY=vect[1];
			coordZ=vect[2];
		}

		/// <summary>
		/// Returns 0 when the points are within the == tolerance and -1 otherwise; it never returns
		/// 1.
		/// </summary>
		public override int CompareTo (object obj)
		{
			if (this == (Point3d)obj) return 0;
			return -1;
		}
		#endregion

		#region property

		public RbctDotPoint3d DotNet3DPoint
		{
 			get { return new RbctDotPoint3d(X, Y, Z); }
			set 
			{ 
				X = value.x;
				Y = value.y;
				Z = value.z;
			}
		}
		
		public RbctDotPoint2d DotNet2DPoint
		{
			get { return new RbctDotPoint2d(X,Y); }
			set 
			{ 
				X = value.x;
				Y = value.y;
				Z = 0;

			}
		}

		#endregion 

		#region operators
		
		public static Point3d operator+ (Point3d p, Point3d p1)
		{
			return new Point3d(p.X+p1.X, p.Y+p1.Y, p.Z+p1.Z);
		}
		
		public static Vector3d operator- (Point3d pnt1, Point3d pnt2)   
		{
			return new Vector3d(pnt1, pnt2);
		}

		public static bool operator== (Point3d pnt1, Point3d pnt2)
		{
			// The null checks cast to object so they don't recurse into this overloaded ==.
			if ((object)pnt1 != null && (object)pnt2 == null) return false;
			if ((object)pnt1 == null && (object)pnt2 != null) return false;
			if ((object)pnt1 == null && (object)pnt2 == null) return true;

			Vector3d vect = new Vector3d(pnt1, pnt2);

			// Points within GardeTro.EqualPoint count as equal, so equality is not transitive.
			if (vect.ModulVector() <= GardeTro.EqualPoint) return true;

			return false;
		}

		public static bool operator!= (Point3d pnt1, Point3d pnt2)
		{
			return !(pnt1 == pnt2);
		}
		#endregion
		
		#region Indexators
		
		
		/// <summary>
		/// Indexator for point double values. For example:
		/// Point3d myPoint = new Point3d(20,30,10);
		/// double zVal = myPoint[2]; // this will yield 10.0
		/// </summary>
		public double this[int i]
		{
			get
			{
				switch (i)
				{
					case (0):
						return coordX;
					case (1):
						return coordY;
					case (2):
						return coordZ;
					// Indices other than 0..2 read as 0, and the setter ignores them.
					default:
						return 0;
				}
			}
			set
			{
				switch (i)
				{
					case (0):
						coordX=value;
						break;
					case (1):
						coordY=value;
						break;
					case (2):
						coordZ=value;
						break;
				}
			}
		}
		#endregion

	}
}
