using SOLRADEX.RbcrCommon.Main;

namespace SOLRADEX.RbcrCommon.Types
{
	/// <summary>
	/// Special case of a matrix - square.
	/// </summary>
	public class RbcrMatrixSquare : RbcrMatrix
	{
		/// <summary>
		/// Squre size.
		/// </summary>
		protected int ObjSize;

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="size">Size.</param>
		public RbcrMatrixSquare( int size )
			: base( size, size )
		{
			// Size matches both base dimensions, and the base constructor has already rejected a
			// size below 1.
			ObjSize = size;
		}

		/// <summary>
		/// Copy Constructor.
		/// </summary>
		/// <param name="source">Source.</param>
		public RbcrMatrixSquare( RbcrMatrixSquare source )
			: base( source )
		{
			ObjSize = source.Size;
		}

		/// <summary>
		/// Change this matrix to unitary matrix.
		/// </summary>
		public void SetUnitary()
		{
			// This allocates a fresh array, so any previous contents are discarded rather than
			// overwritten.
			ObjMatrix = new double[Size, Size];
			for ( int m = 0; m < Size; m++ )
				for ( int n = 0; n < Size; n++ )
					ObjMatrix[m, n] = m == n ? 1 : 0;
		}

		/// <summary>
		/// Sets a new unitary matrix.
		/// </summary>
		/// <param name="size">Size.</param>
		/// <returns></returns>
		public static RbcrMatrixSquare Unitary( int size )
		{
			// A size below 1 returns null with ParameterZero instead of throwing.
			if ( size < 1 )
			{
				RbcrError.Code = ERbcrErrorCode.ParameterZero;
				return null;
			}

			RbcrMatrixSquare retval = new RbcrMatrixSquare( size );
			retval.SetUnitary();

			return retval;
		}

		/// <summary>
		/// Transposes a matrix.
		/// </summary>
		/// <returns></returns>
		public new RbcrMatrixSquare Transpose()
		{
			// The base Transpose returns a plain RbcrMatrix. Its values are copied into a new
			// square matrix so the result keeps the square type.
			RbcrMatrixSquare ret = new RbcrMatrixSquare( Size );
			ret.CopyFrom( base.Transpose() );

			return ret;
		}

		/// <summary>
		/// Size
		/// </summary>
		public int Size
		{
			get { return ObjSize; }
		}
	}
}
