/*
 * Represents a plane by the four coefficients of ax+by+cz+d=0, with a, b and c in the inherited
 * coordinates and d in offset. Constructors derive d from a point and a normal, or from three
 * points after normalising the normal. TransformBy and Matrix move a plane into another frame
 * through PointOnPlane and the coefficient vector, then rebuild it. The indexer exposes the
 * coefficients as 0..3, and Set, IntersectPlane and PointOnPlane go through it.
 */
using System;
using Autodesk.SOLRADEX.Common;

namespace SOLRADEX.GardeTro.RBCSGeometry
{
	public class Plane : GeItem
	{
		#region Fields

		private double		offset;

		#endregion

		#region Constructors

		public Plane (double x, double y, double z, double d)
		{
			coordX = x;
			coordY = y;
			coordZ = z;
			offset = d;
		}

		
		/// <summary>
		/// d = -(n·p). For example, normal (0,0,1) through (5,5,2) gives offset -2, the plane z - 2
		/// = 0.
		/// </summary>
		public Plane (Point3d pnt, Vector3d vct)
		{
			coordX = vct.X;
			coordY = vct.Y;
			coordZ = vct.Z;
			double h = vct.X * pnt.X + vct.Y * pnt.Y + vct.Z * pnt.Z;
			offset = -h;
		}
		
		public Plane (Plane pln)
		{
			coordX = pln.X;
			coordY = pln.Y;
			coordZ = pln.Z;
			offset = pln.Offset;
		}

		public Plane (Point3d p1,Point3d p2,Point3d p3)
		{
			Vector3d vct1=new Vector3d(p1,p2);
			Vector3d vct2=new Vector3d(p1,p3);
			Vector3d vtc3=new Vector3d(vct1.ProdVector(vct2));

			if(vtc3.X==0 && vtc3.Y==0 && vtc3.Z==0)
			{
				coordX=0;
				coordY=0;
				coordZ=0;
				offset=0;
			}

			// The normal is normalised before d is computed, so a, b and c form a unit normal and
			// |d| is the plane's distance from the origin.
			vtc3.unitVector();
			double h=vtc3.X*p1.X+vtc3.Y*p1.Y+vtc3.Z*p1.Z;
			coordX=vtc3.X;
			coordY=vtc3.Y;
			coordZ=vtc3.Z;
			offset=-h;
		}

		~Plane()
		{
		}

		#endregion

		#region property
		
		/// <summary>
		/// Sets the coordinate with the largest-magnitude coefficient to -d divided by that
		/// coefficient, and the other two to 0. For example, (0,0,2,-4) gives (0,0,2), and the
		/// strict &gt; keeps the first index on ties.
		/// </summary>
		public Point3d PointOnPlane
		{
			get
			{
				Point3d	pnt=new Point3d  ();
				int		i=0;
				// Starts below any absolute value, so j=0 is always taken first.
				double		temp=-10000000;
				try
				{
					for (int j=0;j<3;j++)
					{
						if (System.Math.Abs(this[j])>temp)
						{	
							temp=System.Math.Abs(this[j]);
							i=j;
						}
					}
					for (int j=0;j<3;j++)
					{
						if (j==i)
							pnt[j]=-this[3]/this[j];
						else
							pnt[j]=0;
					}
					return pnt;
				}
				catch(Exception)
				{
					return pnt;
				}
			}
		}

		public double Offset
		{
			get 
			{
				return offset;
			}
			set 
			{
				offset=value;
			}
		}

		public Vector3d Normal
		{
			get 
			{
				Vector3d vct = new Vector3d (X, Y, Z);
				return vct;
			}
		}


		#endregion

		#region Methods
		
		public void Set (Plane pln)
		{
			for (int i=0; i<4;i++)
				this[i] = pln[i];
		}
		
		/// <summary>
		/// Negating all four coefficients keeps the same point set but flips the normal.
		/// </summary>
		public void Invert ()
		{
			coordX=-coordX;
			coordY=-coordY;
			coordZ=-coordZ;
			offset=-offset;
		}

		public void Invert (out Plane pln)
		{
			pln=new Plane(this);
			pln.X=-pln.X;
			pln.Y=-pln.Y;
			pln.Z=-pln.Z;
			pln.Offset=-pln.Offset;
		}
		
		/// <summary>
		/// Solves the 3x3 system whose rows are the three normals and whose right-hand side is each
		/// plane's -d. For example, x-1=0, y-2=0 and z-3=0 give (1,2,3). A singular system makes
		/// Matrix.Invert return identity, so p is then just that right-hand side.
		/// </summary>
		public Point3d IntersectPlane (Plane pln1, Plane pln2)
		{
			Matrix	m=new Matrix();
			Point3d	p=new Point3d();
			Vector3d vect=new Vector3d();
		
			try
			{
				for (int i=0; i<3; i++)
				{
					m[0,i]=this[i];
					m[1,i]=pln1[i];
					m[2,i]=pln2[i];
				}
					


				vect[0]=-this[3];
				vect[1]=-pln1[3];
				vect[2]=-pln2[3];
			
				m=m.Invert ();
				m=new Matrix(m);

				p=m.MatrixByVector (vect);
				return p;
			}
			catch(Exception)
			{
				return p;
			}
		}

		/// <summary>
		/// Moves a point on the plane and the coefficient vector through mtr, then rebuilds d from
		/// them. The new normal is not renormalised.
		/// </summary>
		public void TransformBy (Matrix mtr)
		{	
			Point3d pnt=new Point3d ();
			Vector3d vct=new Vector3d ();

			pnt=PointOnPlane;
			pnt.TransformBy (mtr);

			for (int i=0; i<3; i++)
				vct[i] = this[i];
			vct.TransformBy (mtr);

			Plane plane = new Plane(pnt, vct);
			Set(plane);
		}

		public void unitPlane(out Plane pln)
		{
			pln=new Plane(this);
			double a=Math.Sqrt(Math.Pow(pln.X,2)
				+Math.Pow(pln.Y,2)+Math.Pow(pln.Z,2));
			if (a!=0)
			{
				pln.X=pln.X/a;
				pln.Y=pln.Y/a;
				pln.Z=pln.Z/a;
				pln.Offset=pln.Offset/a;
			}
		}

		/// <summary>
		/// Dividing all four coefficients by the normal's length keeps the same plane, so
		/// (0,0,2,-4) becomes (0,0,1,-2). A zero normal is left untouched.
		/// </summary>
		public void unitPlane()
		{
			double a=Math.Sqrt(Math.Pow(X,2)+Math.Pow(Y,2)+Math.Pow(Z,2));
			if (a!=0)
			{
				coordX/=a;
				coordY/=a;
				coordZ/=a;
				offset/=a;
			}
		}
		#endregion
		
		#region Other methods

		/// <summary>
		/// Returns only 0 or -1: 0 when the offsets are exactly equal and the normals compare
		/// equal. Casting obj throws for anything other than a Plane.
		/// </summary>
		public override int CompareTo (object obj)
		{
			Vector3d v1=new Vector3d(X,Y,Z);
			Vector3d v2=new Vector3d(((Plane)obj).X,((Plane)obj).Y,((Plane)obj).Z);
			if (offset==((Plane)obj).Offset && v1.CompareTo(v2)==0)
				return 0;

			return -1;
		}

		/// <summary>
		/// The normal is ProdVector of the unit direction between the two points and this plane's
		/// normal, and the result passes through firstPoint.
		/// </summary>
		public Plane DefPlnBy2point (Point3d firstPoint, Point3d secondPoint)
		{
			Vector3d a=new Vector3d(firstPoint,secondPoint);	
			a.unitVector();
			Vector3d b=new Vector3d(coordX,coordY,coordZ);
			Vector3d c=a.ProdVector(b);
			return new Plane(firstPoint,c);
		}
		#endregion

		#region operators
		
		public static Plane operator- (Plane pln)
		{
			Plane l1 = new Plane (pln);
			l1.Invert();
			return l1;
		}

		#endregion
		
		#region indexator

		public double this[int i]
		{
			get
			{
				switch (i)
				{
					case 0:
						return coordX;
					case 1:
						return coordY;
					case 2:
						return coordZ;
					case 3:
						return offset;
					// Indices outside 0..3 read as 0, and the setter ignores them.
					default:
						return 0;
				}
			}
			set
			{
				switch (i)
				{
					case 0:
						coordX=value;
						break;
					case 1:
						coordY=value;
						break;
					case 2:
						coordZ=value;
						break;
					case 3:
						offset=value;
						break;
				}
			}
		}


		#endregion
	}
}
