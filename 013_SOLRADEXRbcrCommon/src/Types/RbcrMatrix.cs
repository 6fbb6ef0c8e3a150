using SOLRADEX.RbcrCommon.Main;
using System.Reflection;

namespace SOLRADEX.RbcrCommon.Types
{
	/// <summary>
	/// Universal matrix simulator.
	/// </summary>
	public class RbcrMatrix
	{
		/// <summary>
		/// Number of rows.
		/// </summary>
		protected int ObjDimRows;

		/// <summary>
		/// Number of columns.
		/// </summary>
		protected int ObjDimColumns;

		/// <summary>
		/// Matrix.
		/// </summary>
		protected double[,] ObjMatrix;

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="row">Number of rows.</param>
		/// <param name="column">Number of columns.</param>
		public RbcrMatrix( int row, int column )
		{
			// A size below 1 in either dimension makes SetMatrix fail with ParameterZero, so the
			// constructor throws.
			if ( !SetMatrix( row, column ) )
				throw new RbcrException( MethodBase.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), RbcrError.Code );
		}

		/// <summary>
		/// Copy Constructor
		/// </summary>
		/// <param name="source"></param>
		public RbcrMatrix( RbcrMatrix source )
		{
			if ( null == source )
				throw new RbcrException( MethodBase.GetCurrentMethod(), RbcrTxt.ParameterIsNull(), ERbcrErrorCode.ParameterNull );

			// The copy gets the source's dimensions and its own storage array, so later edits do
			// not affect the source.
			if ( !SetMatrix( source.DimRows, source.DimColumns ) )
				throw new RbcrException( MethodBase.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), RbcrError.Code );

			for ( int m = 0; m < DimRows; m++ )
				for ( int n = 0; n < DimColumns; n++ )
					ObjMatrix[m, n] = source[m, n];
		}

		/// <summary>
		/// Number of rows.
		/// </summary>
		public int DimRows
		{
			get { return ObjDimRows; }
		}

		/// <summary>
		/// Number of columns.
		/// </summary>
		public int DimColumns
		{
			get { return ObjDimColumns; }
		}

		/// <summary>
		/// Sets up dimensions and creates matrix.
		/// </summary>
		/// <param name="row">Number of rows.</param>
		/// <param name="column">Number of columns.</param>
		/// <returns>True if successfull.</returns>
		private bool SetMatrix( int row, int column )
		{
			// Both dimensions must be at least 1, which is what lets every loop and index check in
			// this class assume at least one cell.
			if ( row < 1 || column < 1 )
			{
				RbcrError.Code = ERbcrErrorCode.ParameterZero;
				return false;
			}

			ObjDimRows = row;
			ObjDimColumns = column;

			// A new array starts with every element at 0.
			ObjMatrix = new double[DimRows, DimColumns];

			return true;
		}

		/// <summary>
		/// Implementation default.
		/// </summary>
		/// <param name="obj"></param>
		/// <returns></returns>
		public override bool Equals( object obj )
		{
			// Equality uses the == operator below, which compares element by element within a
			// tolerance rather than by reference.
			return ( obj is RbcrMatrix && this == ( RbcrMatrix ) obj );
		}

		/// <summary>
		/// Implementation defalt.
		/// </summary>
		/// <returns></returns>
		public override int GetHashCode()
		{
			return base.GetHashCode();
		}

		/// <summary>
		/// Transposed a matrix.
		/// </summary>
		/// <returns>Transpoeed matrix.</returns>
		public RbcrMatrix Transpose()
		{
			return Transpose( this );
		}

		/// <summary>
		/// Transposed a matrix.
		/// </summary>
		/// <param name="matrix">Matrix to transpose.</param>
		/// <returns>Transpoeed matrix.</returns>
		public static RbcrMatrix Transpose( RbcrMatrix matrix )
		{
			if ( null == matrix )
				return null;

			// The result has the rows and columns swapped. For example, a 2x3 input gives a 3x2
			// result in which [m,n] = input[n,m].
			RbcrMatrix newmatrix = new RbcrMatrix( matrix.DimColumns, matrix.DimRows );
			if ( null != newmatrix )
				for ( int m = 0; m < newmatrix.DimRows; m++ )
					for ( int n = 0; n < newmatrix.DimColumns; n++ )
						newmatrix[m, n] = matrix[n, m];

			return newmatrix;
		}

		/// <summary>
		/// Check if two matrixes are the same size.
		/// </summary>
		/// <param name="matrix">Matrix to compare with.</param>
		/// <returns>True if the same.</returns>
		public bool EqualSize( RbcrMatrix matrix )
		{
			return EqualSize( this, matrix );
		}

		/// <summary>
		/// Check if two matrixes are the same size.
		/// </summary>
		/// <param name="matrix1">This matrix.</param>
		/// <param name="matrix2">Given matrix.</param>
		/// <returns>True if the same.</returns>
		public static bool EqualSize( RbcrMatrix matrix1, RbcrMatrix matrix2 )
		{
			// A null argument throws here, unlike the arithmetic operators, which return null.
			if ( null == matrix1 || null == matrix2 )
				throw new RbcrException( MethodBase.GetCurrentMethod(), RbcrTxt.ParameterIsNull(), ERbcrErrorCode.ParameterNull );

			return matrix1.DimRows == matrix2.DimRows && matrix1.DimColumns == matrix2.DimColumns;
		}

		/// <summary>
		/// Copies matrix from a given source.
		/// </summary>
		/// <param name="source">Source matrix.</param>
		/// <returns>True if successfull.</returns>
		public bool CopyFrom( RbcrMatrix source )
		{
			if ( null == source )
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			// Only the overlapping block is copied. For example, a 2x2 source into a 4x4 target
			// changes only [0..1,0..1], and every other cell keeps its value.
			int dimR = System.Math.Min( DimRows, source.DimRows );
			int dimC = System.Math.Min( DimColumns, source.DimColumns );

			for ( int m = 0; m < dimR; m++ )
				for ( int n = 0; n < dimC; n++ )
					this[m, n] = source[m, n];

			return true;
		}

		/// <summary>
		/// Gets column as a one dimensional matrix.
		/// </summary>
		/// <param name="idx">Column number.</param>
		/// <returns>Colimn</returns>
		public RbcrMatrix GetColumn( int idx )
		{
			// An invalid index returns null with IndexOutOfRange rather than throwing.
			if ( idx < 0 || idx > DimColumns - 1 )
			{
				RbcrError.Code = ERbcrErrorCode.IndexOutOfRange;
				return null;
			}

			RbcrMatrix ret = new RbcrMatrix( DimRows, 1 );
			for ( int m = 0; m < DimRows; m++ )
				ret[m, 0] = ObjMatrix[m, idx];

			return ret;
		}

		/// <summary>
		/// Gets row.
		/// </summary>
		/// <param name="idx">row number.</param>
		/// <returns>Row</returns>
		public RbcrMatrix GetRow( int idx )
		{
			if ( idx < 0 || idx > DimRows - 1 )
			{
				RbcrError.Code = ERbcrErrorCode.IndexOutOfRange;
				return null;
			}

			RbcrMatrix ret = new RbcrMatrix( 1, DimColumns );
			for ( int m = 0; m < DimColumns; m++ )
				ret[0, m] = ObjMatrix[idx, m];

			return ret;
		}

		/// <summary>
		/// Sets given column.
		/// </summary>
		/// <param name="idx">Column number.</param>
		/// <param name="column">Column.</param>
		public bool SetColumn( int idx, RbcrMatrix column )
		{
			if ( null == column )
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}
			if ( idx < 0 || idx > DimColumns - 1 )
			{
				RbcrError.Code = ERbcrErrorCode.IndexOutOfRange;
				return false;
			}

			// Only column 0 of the argument is read, and only as many rows as both matrices share;
			// any remaining rows of this column stay unchanged.
			int dimR = System.Math.Min( DimRows, column.DimRows );
			for ( int m = 0; m < dimR; m++ )
				ObjMatrix[m, idx] = column[m, 0];

			return true;
		}

		/// <summary>
		/// Sets given row.
		/// </summary>
		/// <param name="idx">Row number.</param>
		/// <param name="row">Column.</param>
		public bool SetRow( int idx, RbcrMatrix row )
		{
			if ( null == row )
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}
			if ( idx < 0 || idx > DimRows - 1 )
			{
				RbcrError.Code = ERbcrErrorCode.IndexOutOfRange;
				return false;
			}

			// Only row 0 of the argument is read, and only as many columns as both matrices share;
			// any remaining columns of this row stay unchanged.
			int dimC = System.Math.Min( DimColumns, row.DimColumns );
			for ( int m = 0; m < dimC; m++ )
				ObjMatrix[idx, m] = row[0, m];

			return true;
		}

		/// <summary>
		/// Access operator
		/// </summary>
		public double this[int row, int column]
		{
			get
			{
				// Indices are zero-based. Out-of-range access throws instead of returning a
				// sentinel.
				if ( row < 0 || row > DimRows - 1 || column < 0 || column > DimColumns - 1 )
					throw new RbcrException( MethodBase.GetCurrentMethod(), RbcrTxt.OutOfRange(), ERbcrErrorCode.IndexOutOfRange );

				return ObjMatrix[row, column];
			}
			set
			{
				if ( row < 0 || row > DimRows - 1 || column < 0 || column > DimColumns - 1 )
					throw new RbcrException( MethodBase.GetCurrentMethod(), RbcrTxt.OutOfRange(), ERbcrErrorCode.IndexOutOfRange );

				ObjMatrix[row, column] = value;
			}
		}

		/// <summary>
		/// Overload operator of multiplication a metrix by a number.
		/// </summary>
		/// <param name="dval">Number to multiply.</param>
		/// <param name="matrix">A matrix.</param>
		/// <returns>New matrix.</returns>
		public static RbcrMatrix operator *( double dval, RbcrMatrix matrix )
		{
			if ( null == matrix )
				return null;

			RbcrMatrix ret = new RbcrMatrix( matrix.DimRows, matrix.DimColumns );
			for ( int m = 0; m < ret.DimRows; m++ )
				for ( int n = 0; n < ret.DimColumns; n++ )
					ret[m, n] = dval * matrix[m, n];

			return ret;
		}

		/// <summary>
		/// Operator : matrix1 * matrix2.<br/>
		/// A number of columns in left matrix must be the same as a number of rows in right matrix.
		/// </summary>
		/// <param name="matrixleft">Left matrix.</param>
		/// <param name="matrixright">Rigth matrix.</param>
		/// <returns>New matrix.</returns>
		public static RbcrMatrix operator *( RbcrMatrix matrixleft, RbcrMatrix matrixright )
		{
			// Invalid operands return null and set RbcrError.Code, so callers must check the
			// result for null.
			if ( null == matrixleft || null == matrixright )
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return null;
			}

			// A (r x k) matrix times a (k x c) matrix gives an (r x c) result. For example, 4x4
			// times 4x1 gives 4x1.
			if ( matrixleft.DimColumns != matrixright.DimRows )
			{
				RbcrError.Code = ERbcrErrorCode.WrongMatrixDimensions;
				return null;
			}

			RbcrMatrix ret = new RbcrMatrix( matrixleft.DimRows, matrixright.DimColumns );
			for ( int m = 0; m < ret.DimRows; m++ )
				for ( int n = 0; n < ret.DimColumns; n++ )
				{
					// Each cell is the dot product of row m on the left with column n on the
					// right.
					double value = 0;
					for ( int i = 0; i < matrixleft.DimColumns; i++ )
						value = value + matrixleft[m, i] * matrixright[i, n];

					ret[m, n] = value;
				}

			return ret;
		}

		/// <summary>
		/// Operator : matrix1 + matrix2.<br/>
		/// Matrixes must be the same size.
		/// </summary>
		/// <param name="matrixleft">Left matrix.</param>
		/// <param name="matrixright">Right matrix.</param>
		/// <returns>New matrix.</returns>
		public static RbcrMatrix operator +( RbcrMatrix matrixleft, RbcrMatrix matrixright )
		{
			if ( null == matrixleft || null == matrixright )
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return null;
			}

			if ( !EqualSize( matrixleft, matrixright ) )
			{
				RbcrError.Code = ERbcrErrorCode.WrongMatrixDimensions;
				return null;
			}

			// The result starts as a copy of the left operand, so neither input is modified.
			RbcrMatrix ret = new RbcrMatrix( matrixleft );
			for ( int m = 0; m < ret.DimRows; m++ )
				for ( int n = 0; n < ret.DimColumns; n++ )
					ret[m, n] = ret[m, n] + matrixright[m, n];

			return ret;
		}

		/// <summary>
		/// Operator : matrix1 - matrix2.<br/>
		/// Matrixes must be the same size.
		/// </summary>
		/// <param name="matrixleft">Left matrix</param>
		/// <param name="matrixright">Rigth matrix</param>
		/// <returns>New matrix.</returns>
		public static RbcrMatrix operator -( RbcrMatrix matrixleft, RbcrMatrix matrixright )
		{
			if ( null == matrixleft || null == matrixright )
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return null;
			}

			if ( !EqualSize( matrixleft, matrixright ) )
			{
				RbcrError.Code = ERbcrErrorCode.WrongMatrixDimensions;
				return null;
			}

			RbcrMatrix ret = new RbcrMatrix( matrixleft );
			for ( int m = 0; m < ret.DimRows; m++ )
				for ( int n = 0; n < ret.DimColumns; n++ )
					ret[m, n] = ret[m, n] - matrixright[m, n];

			return ret;
		}

		/// <summary>
		/// Operator : -matrix.
		/// </summary>
		/// <param name="matrix"></param>
		/// <returns>New matrix.</returns>
		public static RbcrMatrix operator -( RbcrMatrix matrix )
		{
			if ( null == matrix )
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return null;
			}
			// Negation is scaling by -1, which always produces a new matrix.
			return -1d * matrix;
		}

		/// <summary>
		/// Operator : matrix / number.
		/// </summary>
		/// <param name="matrix"></param>
		/// <param name="dval"></param>
		/// <returns></returns>
		public static RbcrMatrix operator /( RbcrMatrix matrix, double dval )
		{
			// A divisor with magnitude below EpsylonPoint counts as zero and the result is null.
			// Otherwise the matrix is multiplied by the reciprocal.
			if ( System.Math.Abs( dval ) < RbcrGeom.EpsylonPoint )
			{
				RbcrError.Code = ERbcrErrorCode.DivisionByZero;
				return null;
			}
			return ( 1 / dval ) * matrix;
		}

		/// <summary>
		/// Operator : matrix1 == matrix2.
		/// </summary>
		/// <param name="matrix1"></param>
		/// <param name="matrix2"></param>
		/// <returns></returns>
		public static bool operator ==( RbcrMatrix matrix1, RbcrMatrix matrix2 )
		{
			bool null1, null2;

			// The casts to object avoid calling this operator recursively when testing for null.
			null1 = null == ( object ) matrix1;
			null2 = null == ( object ) matrix2;

			if ( null1 || null2 )
			{
				// Two nulls are equal; exactly one null is not equal.
				if ( null1 )
					return null2;

				return false;
			}

			if ( !EqualSize( matrix1, matrix2 ) )
			{
				return false;
			}

			for ( int m = 0; m < matrix1.DimRows; m++ )
				for ( int n = 0; n < matrix1.DimColumns; n++ )
					if ( System.Math.Abs( matrix1[m, n] - matrix2[m, n] ) > RbcrGeom.EpsylonPoint )
						return false;

			return true;
		}

		/// <summary>
		/// Operator : matrix1 != matrix2.
		/// </summary>
		/// <param name="matrix1"></param>
		/// <param name="matrix2"></param>
		/// <returns></returns>
		public static bool operator !=( RbcrMatrix matrix1, RbcrMatrix matrix2 )
		{
			return !( matrix1 == matrix2 );
		}
	}
}
