using SOLRADEX.RbcrCommon.Main;
using System.Reflection;
using Autodesk.SOLRADEX.Reinforcement;

namespace SOLRADEX.RbcrCommon.Types
{
	/// <summary>
	/// Straight (cartesian as it passes through a point and has a given vector) used for finding intersection points in AsDesign.
	/// <br/>Intersection point is assumed as those accordingly closest to one: Point or Vector.End
	/// </summary>
	public class RbcrLine
	{
		/// <summary>
		/// The line keeps its own copies of the point and direction, so later changes to the
		/// caller's objects do not move it.
		/// </summary>
		private RbcrPoint objPoint;
		private RbcrVector objVector;

		/// <summary>
		/// Construktor.
		/// </summary>
		/// <param name="point">Starting point.</param>
		/// <param name="vector">Vector describing this cartesian.</param>
		public RbcrLine( RbcrPoint point, RbcrVector vector )
		{
			if ( null == point || null == vector )
				throw new RbcrException( MethodBase.GetCurrentMethod(), RbcrTxt.ParameterIsNull(), ERbcrErrorCode.ParameterNull );

			// Set records the reason for a failure in RbcrError.Code, and that code is passed into
			// the exception.
			if ( !Set( point, vector ) )
				throw new RbcrException( MethodBase.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), RbcrError.Code );
		}

		/// <summary>
		/// Konstruktor.
		/// </summary>
		/// <param name="point1">Point one.</param>
		/// <param name="point2">Point two.</param>
		public RbcrLine( RbcrPoint point1, RbcrPoint point2 )
		{
			if ( null == point1 || null == point2 )
				throw new RbcrException( MethodBase.GetCurrentMethod(), RbcrTxt.ParameterIsNull(), ERbcrErrorCode.ParameterNull );

			// Two coinciding points give a zero direction vector, which Set rejects with
			// ParameterZero.
			if ( !Set( point1, point2 ) )
				throw new RbcrException( MethodBase.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), RbcrError.Code );
		}

		/// <summary>
		/// Sets up the line object
		/// </summary>
		/// <param name="point">Origin</param>
		/// <param name="vector">Direction</param>
		/// <returns>True if successfull.</returns>
		public bool Set( RbcrPoint point, RbcrVector vector )
		{
			if ( null == point || null == vector )
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			// A direction shorter than EpsylonPoint is treated as zero length and rejected. On
			// failure the stored point and vector stay unchanged.
			if ( vector.Len < RbcrGeom.EpsylonPoint )
			{
				RbcrError.Code = ERbcrErrorCode.ParameterZero;
				return false;
			}

			// Copies are stored so the line does not share state with the arguments.
			objPoint = new RbcrPoint( point );
			objVector = new RbcrVector( vector );

			return true;
		}

		/// <summary>
		/// Sets up the line object
		/// </summary>
		/// <param name="point1">Origin</param>
		/// <param name="point2">Point two</param>
		/// <returns>True if successfull.</returns>
		public bool Set( RbcrPoint point1, RbcrPoint point2 )
		{
			if ( null == point1 || null == point2 )
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			// The direction runs from point1 to point2, so its length is the distance between
			// them.
			return Set( point1, new RbcrVector( point1, point2 ) );
		}

		/// <summary>
		/// Moves base point for a given point.
		/// </summary>
		/// <param name="point"></param>
		/// <returns></returns>
		public bool MoveTo( RbcrPoint point )
		{
			if ( null == point )
				throw new RbcrException( MethodBase.GetCurrentMethod(), RbcrTxt.ParameterIsNull(), ERbcrErrorCode.ParameterNull );

			// Only the base point changes; the direction is passed back into Set and copied again.
			return Set( point, Vector );
		}

		/// <summary>
		/// Override for ToString().
		/// </summary>
		/// <returns>This RbcrLine.</returns>
		public override string ToString()
		{
			// The format is "point->vector", using each part's own ToString.
			return Point.ToString() + "->" + Vector.ToString();
		}

		/// <summary>
		/// Base for this line witch is a given point.
		/// </summary>
		public RbcrPoint Point
		{
			get { return objPoint; }
		}

		/// <summary>
		/// Vector.
		/// </summary>
		public RbcrVector Vector
		{
			get { return objVector; }
		}
	}
}
