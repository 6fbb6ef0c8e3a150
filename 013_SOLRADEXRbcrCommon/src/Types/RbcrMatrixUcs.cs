using SOLRADEX.RbcrCommon.Main;
using System.Reflection;

namespace SOLRADEX.RbcrCommon.Types
{
	/// <summary>
	/// Transformation matrix.
	/// </summary>
	public class RbcrMatrixUcs : RbcrMatrixSquare
	{
		/// <summary>
		/// A 4x4 homogeneous matrix: the upper-left 3x3 block holds the axes, and column 3 holds
		/// the translation.
		/// </summary>
		private const int UcsSize = 4;

		private bool objInverseValid;
		private RbcrMatrixSquare objInverse;

		/// <summary>
		/// Default constructor creates unitary matrix.
		/// </summary>
		public RbcrMatrixUcs()
			: base( UcsSize )
		{
			// The identity is its own inverse, so the cached inverse starts valid.
			SetUnitary();
			objInverse = RbcrMatrixSquare.Unitary( UcsSize );
			objInverseValid = true;
		}

		/// <summary>
		/// Constructor. Given by three axes.
		/// </summary>
		/// <param name="origin">Origin of new system of coordinates.</param>
		/// <param name="versorX">Axis X.</param>
		/// <param name="versorY">Axis Y.</param>
		/// <param name="versorZ">Axis Z.</param>
		public RbcrMatrixUcs( RbcrPoint origin, RbcrVector versorX,
							  RbcrVector versorY, RbcrVector versorZ )
			: base( UcsSize )
		{
			try
			{
				// If anything in this block throws, the error is only logged. The object is still
				// created, and its elements keep the values written so far, which are all zero if
				// nothing was copied.
				Autodesk.SOLRADEX.Common.RbctDotMatrix3d ret = Autodesk.SOLRADEX.Common.RbctDotMatrix3d.AlignCoordinateSystem( origin.asDotPoint3d(),
																													 versorX.asRbctDotVector3d(),
																													 versorY.asRbctDotVector3d(),
																													 versorZ.asRbctDotVector3d() );
				for ( int m = 0; m < UcsSize; m++ )
					for ( int n = 0; n < UcsSize; n++ )
						this.ObjMatrix[m, n] = ret[m, n];

				// The inverse is computed right away so that ToLocal can use it without
				// recalculating.
				SetInverse();
			}
			catch ( System.Exception exception )
			{
#if RBCR_HIDDEN_TEXTS
				// Out of the build: the two texts are hidden and nothing readable stands for them.
				RbcrError.Info( exception, RbcrTxt.tqNw0Ovti() + RbcrTxt.bb() + " " + GetType().FullName + "." + MethodBase.GetCurrentMethod().Name );
#else
				RbcrError.Info( exception, GetType().FullName + "." + MethodBase.GetCurrentMethod().Name );
#endif
			}
		}

		/// <summary>
		/// Adds a new rotation.
		/// </summary>
		/// <param name="axis">Rotation axis.</param>
		/// <param name="angle">Rotation angle.</param>
		/// <returns>True if successfull.</returns>
		public bool AddRotation( ERbcrAxis axis, double angle )
		{
			RbcrMatrix tmp = null;
			switch ( axis )
			{
				case ERbcrAxis.X:
					// Pre-multiplying applies the new rotation after the existing transform, about
					// the global axis.
					tmp = ( RbcrMatrix ) GetRotationX( angle ) * ( RbcrMatrix ) this;
					break;
				case ERbcrAxis.Y:
					tmp = ( RbcrMatrix ) GetRotationY( angle ) * ( RbcrMatrix ) this;
					break;
				case ERbcrAxis.Z:
					tmp = ( RbcrMatrix ) GetRotationZ( angle ) * ( RbcrMatrix ) this;
					break;
				default:
					return false;
			}

			if ( null == tmp )
				return false;

			// Any change to the matrix makes the cached inverse stale; ToLocal and the other local
			// conversions rebuild it when needed.
			objInverseValid = false;

			return CopyFrom( tmp );
		}

		/// <summary>
		/// Adds a new translation.
		/// </summary>
		/// <param name="vector">Translation vector.</param>
		/// <returns>True if successfull.</returns>
		public bool AddTranslation( RbcrVector vector )
		{
			// Pre-multiplying applies the translation after the existing transform, in global
			// coordinates.
			RbcrMatrix tmp = ( RbcrMatrix ) GetTranslation( vector ) * ( RbcrMatrix ) this;
			if ( null == tmp )
				return false;

			objInverseValid = false;

			return CopyFrom( tmp );
		}

		/// <summary>
		/// Transform a point from local to global system.
		/// </summary>
		/// <param name="pt">Source point - in local system.</param>
		/// <returns>Transformed point - in global system.</returns>
		public RbcrPoint ToGlobal( RbcrPoint pt )
		{
			if ( null == pt )
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return null;
			}

			// The point becomes a column matrix for the 4x4 product. Only rows 0 to 2 of the
			// result are read back.
			RbcrMatrix objptg = pt.asMatrix3d();
			objptg = ( RbcrMatrix ) this * objptg;

			// Any component within EpsylonPoint of zero is returned as exactly 0.
			return new RbcrPoint(
				System.Math.Abs( objptg[0, 0] ) > RbcrGeom.EpsylonPoint ? objptg[0, 0] : 0,
				System.Math.Abs( objptg[1, 0] ) > RbcrGeom.EpsylonPoint ? objptg[1, 0] : 0,
				System.Math.Abs( objptg[2, 0] ) > RbcrGeom.EpsylonPoint ? objptg[2, 0] : 0 );
		}

		/// <summary>
		/// Transform a point from global to local system.
		/// </summary>
		/// <param name="pt">Source point - in global system.</param>
		/// <returns>Transformed point - in local system.</returns>
		public RbcrPoint ToLocal( RbcrPoint pt )
		{
			if ( null == pt )
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return null;
			}

			// The inverse is rebuilt only when an earlier rotation or translation has invalidated
			// it.
			if ( !objInverseValid )
				SetInverse();

			RbcrMatrix objptg = pt.asMatrix3d();
			objptg = ( RbcrMatrix ) objInverse * objptg;

			return new RbcrPoint(
				System.Math.Abs( objptg[0, 0] ) > RbcrGeom.EpsylonPoint ? objptg[0, 0] : 0,
				System.Math.Abs( objptg[1, 0] ) > RbcrGeom.EpsylonPoint ? objptg[1, 0] : 0,
				System.Math.Abs( objptg[2, 0] ) > RbcrGeom.EpsylonPoint ? objptg[2, 0] : 0 );
		}

		/// <summary>
		/// Transform a vector from local to global system.
		/// </summary>
		/// <param name="vec">Source vector - in local system.</param>
		/// <returns>Transformed vector - in global system.</returns>
		public RbcrVector ToGlobal( RbcrVector vec )
		{
			if ( null == vec )
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return null;
			}

			// The vector goes through the same 4x4 product as a point. Whether translation affects
			// it depends on the homogeneous row that asMatrix3d supplies.
			RbcrMatrix objptg = vec.asMatrix3d();
			objptg = ( RbcrMatrix ) this * objptg;

			return new RbcrVector(
				System.Math.Abs( objptg[0, 0] ) > RbcrGeom.EpsylonPoint ? objptg[0, 0] : 0,
				System.Math.Abs( objptg[1, 0] ) > RbcrGeom.EpsylonPoint ? objptg[1, 0] : 0,
				System.Math.Abs( objptg[2, 0] ) > RbcrGeom.EpsylonPoint ? objptg[2, 0] : 0 );
		}

		/// <summary>
		/// Transform a vector from global to local system.
		/// </summary>
		/// <param name="vec">Source vector - in global system.</param>
		/// <returns>Transformed vector - in local system.</returns>
		public RbcrVector ToLocal( RbcrVector vec )
		{
			if ( null == vec )
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return null;
			}

			if ( !objInverseValid )
				SetInverse();

			RbcrMatrix objptg = vec.asMatrix3d();
			objptg = ( RbcrMatrix ) objInverse * objptg;

			return new RbcrVector(
				System.Math.Abs( objptg[0, 0] ) > RbcrGeom.EpsylonPoint ? objptg[0, 0] : 0,
				System.Math.Abs( objptg[1, 0] ) > RbcrGeom.EpsylonPoint ? objptg[1, 0] : 0,
				System.Math.Abs( objptg[2, 0] ) > RbcrGeom.EpsylonPoint ? objptg[2, 0] : 0 );
		}

		/// <summary>
		/// Gets rotation matrix around X axis.
		/// </summary>
		/// <param name="rotVal"></param>
		/// <returns></returns>
		private RbcrMatrixSquare GetRotationX( double rotVal )
		{
			RbcrMatrixSquare retval = new RbcrMatrixSquare( UcsSize );
			retval.SetUnitary();

			double rC = RbcrGeom.Cosinus( rotVal );

			// When the cosine is within EpsylonPoint of 1, the identity is returned unchanged, so
			// angles close to zero apply no rotation.
			if ( 1 - rC > RbcrGeom.EpsylonPoint )
			{
				double rS = RbcrGeom.Sinus( rotVal );
				retval[1, 1] = rC;
				retval[1, 2] = -rS;
				retval[2, 1] = rS;
				retval[2, 2] = rC;
			}

			return retval;
		}

		/// <summary>
		/// Gets rotation matrix around Y axis.
		/// </summary>
		/// <param name="rotVal"></param>
		/// <returns></returns>
		private RbcrMatrixSquare GetRotationY( double rotVal )
		{
			RbcrMatrixSquare retval = new RbcrMatrixSquare( UcsSize );
			retval.SetUnitary();

			double rC = RbcrGeom.Cosinus( rotVal );

			if ( 1 - rC > RbcrGeom.EpsylonPoint )
			{
				double rS = RbcrGeom.Sinus( rotVal );
				retval[0, 0] = rC;
				retval[0, 2] = rS;
				retval[2, 0] = -rS;
				retval[2, 2] = rC;
			}

			return retval;
		}

		/// <summary>
		/// Gets rotation matrix around Z axis.
		/// </summary>
		/// <param name="rotVal"></param>
		/// <returns></returns>
		private RbcrMatrixSquare GetRotationZ( double rotVal )
		{
			RbcrMatrixSquare retval = new RbcrMatrixSquare( UcsSize );
			retval.SetUnitary();

			double rC = RbcrGeom.Cosinus( rotVal );

			if ( 1 - rC > RbcrGeom.EpsylonPoint )
			{
				double rS = RbcrGeom.Sinus( rotVal );
				retval[0, 0] = rC;
				retval[0, 1] = -rS;
				retval[1, 0] = rS;
				retval[1, 1] = rC;
			}

			return retval;
		}

		/// <summary>
		/// Sets tranlation matrix by a given vector.
		/// </summary>
		/// <param name="vec"></param>
		/// <returns></returns>
		private RbcrMatrixSquare GetTranslation( RbcrVector vec )
		{
			RbcrMatrixSquare retval = new RbcrMatrixSquare( UcsSize );
			retval.SetUnitary();

			// A translation shorter than EpsylonPoint leaves the identity, so it causes no
			// movement.
			if ( vec.Len > RbcrGeom.EpsylonPoint )
			{
				retval[0, 3] = vec.X;
				retval[1, 3] = vec.Y;
				retval[2, 3] = vec.Z;
			}

			return retval;
		}

		/// <summary>
		/// Calculates self inverse matrix.
		/// </summary>
		private void SetInverse()
		{
			// This relies on the rotation block being orthonormal, so that its transpose is its
			// inverse. Transposing the 4x4 matrix also moves the translation, which is why the
			// loop below restores the last row and column.
			objInverse = this.Transpose();

			if ( null == objInverse )
			{
				RbcrError.Code = ERbcrErrorCode.CanNotCalculateMatrix;
				return;
			}

			for ( int i = 0; i < Size; i++ )
			{
				objInverse[i, Size - 1] = this[i, Size - 1];
				objInverse[Size - 1, i] = this[Size - 1, i];
			}// setRow and setColumn not used because of different size

			// The translation is taken with its w component set to 0, so the product gives only
			// the rotated translation.
			RbcrMatrix pt = objInverse.GetColumn( Size - 1 );
			pt[Size - 1, 0] = 0;
			RbcrMatrix wpt = ( RbcrMatrix ) objInverse * pt;

			// The inverse translation is the negated rotated translation, -(R^T * t).
			objInverse.SetColumn( Size - 1, -wpt );

			objInverseValid = true;
			return;
		}
	}
}
