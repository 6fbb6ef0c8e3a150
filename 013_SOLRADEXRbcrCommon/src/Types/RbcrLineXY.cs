using SOLRADEX.RbcrCommon.Main;
using System.Reflection;
using Autodesk.SOLRADEX.Reinforcement;

namespace SOLRADEX.RbcrCommon.Types
{
	/// <summary>
	/// Straight with XY triple plane in glbal coordinate system.
	/// </summary>
	public class RbcrLineXY
	{
		/// <summary>
		/// These hold the line equation A*x + B*y + C = 0 in the XY plane, and C is never used for
		/// Z.
		/// </summary>
		private double objA;
		private double objB;
		private double objC;
		private RbcrPoint objPoint;
		private RbcrVector objVector;

		/// <summary>
		/// Konstruktor.
		/// </summary>
		/// <param name="pt1">Point one.</param>
		/// <param name="pt2">Point two.</param>
		public RbcrLineXY( RbcrPoint pt1, RbcrPoint pt2 )
		{
			if ( null == pt1 || null == pt2 )
				throw new RbcrException( MethodBase.GetCurrentMethod(), RbcrTxt.ParameterIsNull(), ERbcrErrorCode.ParameterNull );

			objPoint = new RbcrPoint( pt1 );
			objVector = new RbcrVector( pt1, pt2 );

			RbcrVector pt;
			// (A, B) is the in-plane normal of the direction from pt1 to pt2. If no normal can be
			// found, for example when the points coincide, the constructor throws.
			if ( objVector.NormalOnPlane( RbcrPlane.XY, out pt ) )
			{
				objA = pt.X;
				objB = pt.Y;
				objC = 0d;

				// C is derived only here, from the normal and pt1, so the equation passes through
				// pt1.
				MoveTo( objPoint );
			}
			else
				throw new RbcrException( MethodBase.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), RbcrError.Code );
		}

		/// <summary>
		/// Constant A for this cartesian in its equation.
		/// </summary>
		public double A
		{
			get { return objA; }
		}

		/// <summary>
		/// Constant B for this cartesian in its equation.
		/// </summary>
		public double B
		{
			get { return objB; }
		}

		/// <summary>
		/// Constant C for this cartesian in its equation.
		/// </summary>
		public double C
		{
			get { return objC; }
		}

		/// <summary>
		/// Moves origin (starting point) of this vector to a new location giving point.
		/// </summary>
		/// <param name="pt">New point.</param>
		/// <returns>True if successfull.</returns>
		public bool MoveTo( RbcrPoint pt )
		{
			if ( null == pt )
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			// C is chosen so that the new point satisfies the equation. For example, with A=0, B=1
			// and the point (2,3), C becomes -3, giving y = 3. The direction vector is left
			// unchanged.
			objC = -objA * pt.X - objB * pt.Y;
			objPoint = new RbcrPoint( pt );

			return true;
		}

		/// <summary>
		/// Calculates crossing point between this and an arbitrary given cartesian.
		/// </summary>
		/// <param name="line"></param>
		/// <param name="point"></param>
		/// <returns></returns>
		public bool Intersection( RbcrLineXY line, out RbcrPoint point )
		{
			// The calculation is delegated to RbcrGeom, which sets point through the out parameter
			// and reports success in the return value.
			return RbcrGeom.Intersection( this, line, out point );
		}
	}
}
