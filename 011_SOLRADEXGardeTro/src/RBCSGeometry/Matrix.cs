/*
 * A 4x4 affine frame: columns 0 to 2 hold the X, Y and Z axis vectors, column 3 holds the origin,
 * and the bottom row is 0,0,0,1. ToWCS applies the matrix itself to points, vectors and planes,
 * while FromWCS applies Transpose, which builds the rigid-body inverse of the frame. The private
 * Determinant, Minor and TransposeArray helpers work on 2D double arrays and serve Invert. The
 * array constructor and the copy constructor move results between 3x3 arrays and the 4x4 form.
 * Most operations assume a 4x4 element array and index it up to [3,3].
 */
using System;
namespace SOLRADEX.GardeTro.RBCSGeometry
{
	public class Matrix
	{
		/// <summary>
		/// Defaults to 4x4. Only the array constructor replaces it with an array of the input's
		/// size, which Minor and Invert use for their 2x2 and 3x3 intermediates.
		/// </summary>
		private double[,] elements = new double[4,4];
		public Matrix(double[,] arrDouble)
		{
			elements = null;
			elements = new double[arrDouble.GetLength(0),arrDouble.GetLength(1)];
			for (int i=0; i<arrDouble.GetLength(0); i++)
				for (int j=0; j<arrDouble.GetLength(1); j++)
					elements[i,j] = arrDouble[i,j];
		}
		/// <summary>
		/// Places each axis vector in a column and the point in column 3, so transforming (x,y,z,1)
		/// by this matrix maps local coordinates into world ones.
		/// </summary>
		public Matrix(Point3d pnt, Vector3d vctX, Vector3d vctY, Vector3d vctZ)
		{
			elements[0,0] = vctX.X;
			elements[0,1] = vctY.X;
			elements[0,2] = vctZ.X;
			elements[0,3] = pnt.X;
			elements[1,0] = vctX.Y;
			elements[1,1] = vctY.Y;
			elements[1,2] = vctZ.Y;
			elements[1,3] = pnt.Y;
			elements[2,0] = vctX.Z;
			elements[2,1] = vctY.Z;
			elements[2,2] = vctZ.Z;
			elements[2,3] = pnt.Z;
			elements[3,0] = 0;
			elements[3,1] = 0;
			elements[3,2] = 0;
			elements[3,3] = 1;
		}
		/// <summary>
		/// A 3x3 source becomes a 4x4 with its block in the top-left, zeros in row and column 3,
		/// and 1 at [3,3]. A 4x4 source matches neither count, so every element is copied as is.
		/// </summary>
		public Matrix(Matrix mtr)
		{
			for (int i=0; i<4; i++)
				for (int j=0; j<4; j++)
				{
					if (mtr.GetRowCount()==i || mtr.GetColumnCount()==j)
					{
						if (i==3 && j==3)
							elements[i,j] = 1;
						else
							elements[i,j] = 0;
					}
					else
						elements[i,j] = mtr.elements[i,j];
				}
		}
		/// <summary>
		/// Identity: the axes lie along world X, Y and Z and the origin is at zero. Invert also
		/// returns this on failure.
		/// </summary>
		public Matrix()
		{
			for (int i=0; i<4; i++)
				for (int j=0; j<4; j++)
				{
					if (i==j)
						elements[i,j] = 1;
					else
						elements[i,j] = 0;
				}
		}
		~Matrix()
		{
		}
		public double this[int i, int j]
		{
			get { return elements[i,j]; }
			set { elements[i,j] = value; }
		}
				
		/// <summary>
		/// Element count, not a dimension: 16 for a 4x4.
		/// </summary>
		public long Length
		{
			get { return elements.Length; }
		}

		private long GetColumnCount()
		{
			return elements.GetLength(1);
		}

		private long GetRowCount()
		{
			return elements.GetLength(0);
		}

		//Внимание!!! При занесении данных по осям следует учитывать что ZxY = X.

		public Vector3d XVector
		{
			get 
			{
				Vector3d vct = new Vector3d(elements[0,0], elements[1,0], elements[2,0]);
				return vct;
			}
			// Keeps the origin and hands the current Z and Y columns to ProdPerpVector by ref, so
			// the call can replace them to suit the new X. It then rebuilds all 16 elements
			// through the frame constructor.
			set 
			{
				Vector3d vct = new Vector3d(value);
				Vector3d vctz = new Vector3d(elements[0,2], elements[1,2], elements[2,2]);
				Vector3d vcty = new Vector3d(elements[0,1], elements[1,1], elements[2,1]);
				Point3d pnt = new Point3d(elements[0,3], elements[1,3], elements[2,3]);
				vct.ProdPerpVector(ref vctz, ref vcty);

				Matrix m = new Matrix(pnt, vct, vcty, vctz);

				for (int i=0; i<4; i++)
					for (int j=0; j<4; j++)
					{
						elements[i,j] = m[i,j];
					}
			}
		}

		public Vector3d YVector
		{
			get 
			{
				Vector3d vct = new Vector3d(elements[0,1], elements[1,1], elements[2,1]);
				return vct;
			}
			// Same scheme as XVector, with the X and Z columns as the by-ref pair.
			set 
			{
				Vector3d vct = new Vector3d(value);
				Vector3d vctz = new Vector3d(elements[0,2], elements[1,2], elements[2,2]);
				Vector3d vctx = new Vector3d(elements[0,0], elements[1,0], elements[2,0]);
				Point3d pnt = new Point3d(elements[0,3], elements[1,3], elements[2,3]);

				vct.ProdPerpVector(ref vctx, ref vctz);
				Matrix m = new Matrix(pnt, vctx, vct, vctz);

				for (int i=0; i<4; i++)
					for (int j=0; j<4; j++)
					{
						elements[i,j] = m[i,j];
					}
			}
		}

		public Vector3d ZVector
		{
			get 
			{
				Vector3d vct = new Vector3d(elements[0,2], elements[1,2], elements[2,2]);
				return vct;
			}
			// Here vctx is read from column 1 and vctz from column 0. After ProdPerpVector, the
			// column-1 vector is negated and written back as the Y axis, and vctz becomes the X
			// axis.
			set 
			{
				Vector3d vct = new Vector3d(value);
				Vector3d vctx = new Vector3d(elements[0,1], elements[1,1], elements[2,1]);
				Vector3d vctz = new Vector3d(elements[0,0], elements[1,0], elements[2,0]);
				Point3d pnt = new Point3d(elements[0,3], elements[1,3], elements[2,3]);

				vct.ProdPerpVector(ref vctz, ref vctx);
				vctx.Invert();
				Matrix m = new Matrix(pnt, vctz, vctx, vct);

				for (int i=0; i<4; i++)
					for (int j=0; j<4; j++)
					{
						elements[i,j] = m[i,j];
					}

			}
		}

		/// <summary>
		/// Origin of the frame in column 3; setting it changes only the translation, never the
		/// axes.
		/// </summary>
		public Point3d mPoint
		{
			get { return new Point3d(elements[0,3], elements[1,3], elements[2,3]);}
			set 
			{
				elements[0,3] = value.X;
				elements[1,3] = value.Y;
				elements[2,3] = value.Z;
			}
		}

		//Обновить
		public void Set(Matrix mtr)
		{
			// Copies all 16 entries, so mtr must be at least 4x4.
			for (int i=0; i<4; i++)
				for (int j=0; j<4; j++)
				{
					elements[i,j] = mtr.elements[i,j];
				}
		}

		//Обратная матрица
		public Matrix Invert()
		{
			Matrix newm;

			double d=0; //Определитель

			try
			{
				// For a 4x4 matrix n and m are both 3, so only the upper-left 3x3 block is
				// inverted.
				long n=GetColumnCount()-1;
				long m=GetRowCount()-1;
				
				d=Determinant(this);
				// A singular block yields identity instead of an exception, and the catch below
				// returns identity for any other exception.
				if (d==0)
				{
					newm=new Matrix();
					return newm;
				}

				int k;
				double[,] inv=new double[m,n];

				for (int i=0; i<m; i++)
					for (int j=0; j<n; j++)
					{
						// Cofactor sign: +1 when i+j is even, so (0,1) gives -1.
						if ((i+j)%2!=0)
							k=-1;
						else
							k=1;

						// Minor drops row i and column j from the 3x3 block, leaving a 2x2 whose
						// determinant is computed directly.
						inv[i,j] = Determinant(Minor(this,i,j,false))*k;
					}

				//Транспонирование
				inv = TransposeArray(inv);

				//Делим на детерминант.
				for (int i=0; i<m; i++)
					for (int j=0; j<n; j++)
						inv[i,j] = inv[i,j]/d;

				// The inner constructor holds the 3x3 result and the outer one pads it to 4x4. The
				// returned matrix therefore has zero translation and 1 at [3,3]; identity inverts
				// to identity.
				newm = new Matrix(new Matrix(inv));
				return newm;
			}
			catch(Exception)
			{
				newm = new Matrix();
				return newm;
			}
		}

		//Транспонированная матрица
		public Matrix Transpose()
		{
			// Builds the axes block transposed and replaces the translation with -R^T·t, which is
			// the exact inverse whenever the axes are orthonormal.
			long n=GetColumnCount();
			long m=GetRowCount();
			double[,] inv=new double[m,n];
			Matrix newm;
			for (int i=0; i<m; i++)
				for (int j=0; j<n; j++)
				{
					inv[i,j] = this[i,j];
				}

			// TransposeArray leaves row and column 3 as they were, so inv[.,3] still holds the
			// original origin t.
			inv = TransposeArray(inv);
			newm = new Matrix(new Matrix(inv));

			Point3d pnt=new Point3d(inv[0,3],inv[1,3],inv[2,3]);
			double[] _4d1 = new double[4];
			double[] vect = new double[3];

			_4d1[0]=pnt.X;
			_4d1[1]=pnt.Y;
			_4d1[2]=pnt.Z;
			// With w set to 0, only the 3x3 block acts, giving vect = R^T·t.
			_4d1[3]=0;
			for (int i=0; i<3; i++)
			{
				vect[i]=0;
				for (int j=0; j<4; j++)
					vect[i]=vect[i] + inv[i,j] * _4d1[j];
			}	
    
			pnt.X=vect[0];
			pnt.Y=vect[1];
			pnt.Z=vect[2];

			// Example: identity axes with origin (1,2,3) give a translation of (-1,-2,-3).
			for (int i=0;i<m-1;i++)
				newm[i,3]=-pnt[i];
			return newm;
		}

		/// <summary>
		/// Uses only the 3x3 block and ignores column 3, so translation never applies. p starts at
		/// zero and accumulates each row's dot product with vct.
		/// </summary>
		public Point3d MatrixByVector (Vector3d vct)
		{
			Point3d p = new Point3d();
			for (int i=0; i<3; i++)
				for (int j=0; j<3; j++)
					p[i] += this[i,j]*vct[j];

			return p;
		}

		/// <summary>
		/// For a 4x4 argument this is the determinant of its upper-left 3x3 block, expanded along
		/// column 0 over i = 0..2 with alternating signs. For identity, only the i=0 term is
		/// nonzero, giving 1·1 = 1.
		/// </summary>
		private double Determinant(Matrix funm)
		{
			long n=funm.GetColumnCount();
			long m=funm.GetRowCount();

			// Для матрицы 2х2
			if (n==2 && m==2)
				return (funm[0,0]*funm[1,1] - funm[1,0]*funm[0,1]);

			double d = 0;

			// Для матриц размером больше 2х2
			double k = 0;
			Matrix currentm;
			for (int i=0; i<m-1; i++)
			{ 
				currentm = Minor(funm, i, 0, true);
				k = Determinant(currentm);
				int sig=1 - 2*(i%2);
				d += funm[i,0]*sig*k;
			}
			return d;
		}

		/// <summary>
		/// Works on the source's first dimension-minus-one rows and columns, which for a 4x4 is the
		/// 3x3 block. It returns that block without row mstart and column nstart, leaving a 2x2.
		/// </summary>
		private Matrix Minor(Matrix source, int mstart, int nstart, bool delete)
		{
			Matrix newm;
			long n = source.elements.GetLength(1)-1;
			long m = source.elements.GetLength(0)-1;
			double[,] matrix = new double[m-1, n-1];
			for (int i=0; i<mstart; i++)
				for (int j=0; j<nstart; j++)
					matrix[i,j]=source[i,j];
			for (int i=0; i<mstart; i++)
				for (int j=nstart+1; j<n; j++)
					matrix[i,j-1]=source[i,j];
			for (int i=mstart+1; i<m; i++)
				for (int j=0; j<nstart; j++)
					matrix[i-1,j]=source[i,j];
			for (int i=mstart+1; i<m; i++)
				for (int j=nstart+1; j<n; j++)
					matrix[i-1,j-1]=source[i,j];
			newm = new Matrix(matrix);
			return newm;
		}

		/// <summary>
		/// Writes both b[i,j] and b[j,i] for each pair, so the input must be square. For sizes
		/// above 3, row and column 3 are then copied back unchanged, so only the 3x3 block ends up
		/// transposed.
		/// </summary>
		private double [,] TransposeArray(double [,] a)
		//процедура транспонирования матрицы
		{
			long n = a.GetLength(1);
			long m = a.GetLength(0);
			double [,] b = new double[m,n];
			for (int i=0; i<m; i++)
			{
				for (int j=0; j<n; j++)
				{
					b[i,j] = a[j,i];
					b[j,i] = a[i,j];
				}
			}

			//особый случай: четвёртые строка и столбец
			//матрицы не транспонируются
			if (n>3 && m>3)
			{
				for (int i=0; i<m; i++)
				{
					b[i,3] = a[i,3];
					b[3,i] = a[3,i];
				}
			}
			return b;
		}

		//Для перемещения в классах
		//из глобальной в локальную систему координат
		public void FromWCS (ref Point3d pnt)
		{
			// PointFromWcs transforms the passed point object itself and then assigns it back.
			pnt = PointFromWcs(pnt);
		}
		public Point3d FromWCS(Point3d pnt)
		{
			return PointFromWcs(pnt);
		}

		//Из глобальной в локальную
		private Point3d PointFromWcs(Point3d p)
		{
			// Transpose supplies the inverse frame, so world coordinates become local; a new
			// Transpose is built on every call.
			p.TransformBy(Transpose());
			return p;
		}

		//Для перемещения в классах
		//из локальной в глобальную систему координат
		public void ToWCS (ref Point3d pnt)
		{
			pnt = PointToWcs(pnt);
		}
		public Point3d ToWCS(Point3d pnt)
		{
			return PointToWcs(pnt);
		}

		//из локальной в глобальную
		private Point3d PointToWcs(Point3d p)
		{
			// Applies this frame including its translation column, because Point3d.TransformBy
			// uses w=1.
			p.TransformBy(this);
			return p;
		}

		//Для векторов
		public void FromWCS (ref Vector3d vct)
		{
			vct = VectorFromWcs(vct);
		}
		public Vector3d FromWCS(Vector3d vct)
		{
			return VectorFromWcs(vct);
		}

		//Из глобальной в локальную
		private Vector3d VectorFromWcs(Vector3d v)
		{
			v.TransformBy(Transpose());
			return v;
		}

		//Из локальной в глобальную
		public void ToWCS (ref Vector3d vct)
		{
			vct = VectorToWcs(vct);
		}
		public Vector3d ToWCS(Vector3d vct)
		{
			return VectorToWcs(vct);
		}

		//из локальной в глобальную
		private Vector3d VectorToWcs(Vector3d v)
		{
			v.TransformBy(this);
			return v;
		}


		//Для перемещения в классах
		//из глобальной в локальную систему координат
		public void FromWCS (ref Plane pln)
		{
			// Copies first, so the plane object the caller held is left unchanged and pln is
			// pointed at the new one.
			Plane p = new Plane(pln);
			pln = PlaneFromWcs(p);
		}
		public Plane FromWCS(Plane pln)
		{
			// Unlike the ref overload, this transforms the passed plane in place and returns the
			// same instance.
			return PlaneFromWcs(pln);
		}

		//Из глобальной в локальную
		private Plane PlaneFromWcs(Plane p)
		{
			p.TransformBy(Transpose());
			return p;
		}

		//Из локальной в глобальную
		public void ToWCS (ref Plane pln)
		{
			pln = PlaneToWcs(pln);
		}
		public Plane ToWCS(Plane pln)
		{
			return PlaneToWcs(pln);
		}

		private Plane PlaneToWcs(Plane p)
		{
			// Rebuilds the plane from a transformed point on it and a transformed normal, so the
			// argument is not modified; the offset is recomputed from the two.
			Point3d pnt = new Point3d(PointToWcs(p.PointOnPlane));
			Vector3d vct = new Vector3d(p.X,p.Y,p.Z);
			vct = VectorToWcs(vct);
			Plane pln=new Plane(pnt,vct);
			return pln;
		}

	}
}
