/*
 * Compares the geometry of two bar profiles, a main one and a second one, and stores the results
 * once at construction. The constructor reads each profile's local X, Y and Z axes from the first
 * three columns of its Matrix, then fills every angle and flag field in a fixed order, and finally
 * turns some flag combinations into column kinds in ListManager. The private methods share scratch
 * fields: the sides sideA, sideB and sideC, the planeFound flag and workPlane. Each call
 * overwrites them, so the order of calls matters. VerifyGeomBBW is the one public check, and it
 * tests the stored axis angle against limits passed in by the caller.
 */
using System;
using System.Collections;

namespace SOLRADEX.GardeTro;

public class RbcsVBox
{
	private RBCSParts.RbcsProfile mainProfile;

	private RBCSParts.RbcsProfile secondProfile;

	/// <summary>
	/// Scratch plane shared by the angle and web methods. Each of them sets it back to null before
	/// returning, so no plane carries over between computations.
	/// </summary>
	private RBCSGeometry.Plane workPlane;

	/// <summary>
	/// Raw angle between mainX and secondX, written by CheckAxesParallel and then by
	/// CheckAxesPerpendicular. No property exposes it.
	/// </summary>
	private double axesAngle;

	/// <summary>
	/// sideA, sideB and sideC hold triangle side lengths. After SortDescending runs, sideA is the
	/// longest of the three.
	/// </summary>
	private double sideA;

	private double sideB;

	private double sideC;

	/// <summary>
	/// Set once a plane has been built from the main axis and an end of the second part.
	/// CalcAngleObjectsAxes never clears it, and the two web checks clear it at their start.
	/// </summary>
	private bool planeFound;

	/// <summary>
	/// mainX, mainY and mainZ come from Matrix columns 0, 1 and 2 of the main profile, and the
	/// second* fields come from the same columns of the second profile.
	/// </summary>
	private RBCSGeometry.Vector3d mainX;

	private RBCSGeometry.Vector3d mainY;

	private RBCSGeometry.Vector3d mainZ;

	private RBCSGeometry.Vector3d secondX;

	private RBCSGeometry.Vector3d secondY;

	private RBCSGeometry.Vector3d secondZ;

	private long objType1;

	private long objType2;

	private string objTypeSec1;

	private string objTypeSec2;

	private double angleObjectsAxes;

	private double angleYZPlaneXZToAxis;

	private double angleYZPlaneXYToAxis;

	private bool axesParallel;

	private bool axesPerpendicular;

	private bool xParallelToWeb;

	private bool xPerpendicularToWeb;

	private bool parallelFlanges;

	private bool parallelWebs;

	private bool coaxialObjs;

	private bool coplanarWebs;

	/// <summary>
	/// Filled only by FillListManager during construction.
	/// </summary>
	private ArrayList listManager = new ArrayList();

	public long IObjType1 => objType1;

	public long IObjType2 => objType2;

	public string IObjTypeSec1 => objTypeSec1;

	public string IObjTypeSec2 => objTypeSec2;

	public double dAngleObjectsAxes => angleObjectsAxes;

	public double dAngleYZPlane_XYToAxis => angleYZPlaneXYToAxis;

	/// <summary>
	/// Returns the live list, so a caller that adds or removes entries changes what this instance
	/// reports.
	/// </summary>
	public ArrayList ListManager => listManager;

	public double dAngleYZPlane_XZToAxis => angleYZPlaneXZToAxis;

	public bool bAxesParallel => axesParallel;

	public bool bAxesPerpendicular => axesPerpendicular;

	public bool BlsXParallelToWeb => xParallelToWeb;

	public bool BlsXPerpendicularToWeb => xPerpendicularToWeb;

	public bool BParallelFlanges => parallelFlanges;

	public bool BParallelWebs => parallelWebs;

	public bool BcoplanarWebs => coplanarWebs;

	public bool BCoaxialObjs => coaxialObjs;

	private long GetObjType1()
	{
		return mainProfile.PartType;
	}

	private string GetObjTypeSec1()
	{
		return mainProfile.SecType;
	}

	private long GetObjType2()
	{
		return secondProfile.PartType;
	}

	private string GetObjTypeSec2()
	{
		return secondProfile.SecType;
	}

	/// <summary>
	/// Returns the angle between both bar axes inside the plane through the main axis and one end
	/// of the second part, folded into 0 to pi/2. It returns 0 when both ends of the second part
	/// lie on the main axis line, or when either axis is normal to that plane.
	/// </summary>
	private double CalcAngleObjectsAxes()
	{
		double result = 0.0;
		sideA = mainProfile.SPathPoint.DistTo(secondProfile.SPathPoint);
		sideB = mainProfile.EPathPoint.DistTo(secondProfile.SPathPoint);
		sideC = mainProfile.SPathPoint.DistTo(mainProfile.EPathPoint);
		// The sides are sorted so that the check below tests the triangle inequality against the
		// longest side. Example: a main axis from (0,0,0) to (10,0,0) with a second start at
		// (5,3,0) gives sides 10, 5.83 and 5.83. Then 5.83 + 5.83 - 10 = 1.66, which exceeds
		// 0.0001, so the three points span a plane.
		SortDescending(ref sideA, ref sideB, ref sideC);
		if (sideB + sideC - sideA > 0.0001)
		{
			workPlane = new RBCSGeometry.Plane(mainProfile.SPathPoint, mainProfile.EPathPoint, secondProfile.SPathPoint);
			planeFound = true;
		}
		else
		{
			// The start of the second part lies on the main axis line, so the same test is
			// repeated with the end of the second part.
			sideA = mainProfile.SPathPoint.DistTo(secondProfile.EPathPoint);
			sideB = mainProfile.EPathPoint.DistTo(secondProfile.EPathPoint);
			sideC = mainProfile.SPathPoint.DistTo(mainProfile.EPathPoint);
			SortDescending(ref sideA, ref sideB, ref sideC);
		}
		if (!planeFound)
		{
			if (sideB + sideC - sideA > 0.0001)
			{
				workPlane = new RBCSGeometry.Plane(mainProfile.SPathPoint, mainProfile.EPathPoint, secondProfile.EPathPoint);
				planeFound = true;
			}
			else
			{
				result = 0.0;
			}
		}
		if (planeFound)
		{
			// Both axes are projected into the found plane and normalised. The angle between them
			// is then folded so that a reversed axis counts the same as an aligned one.
			RBCSGeometry.Vector3d vector3d = new RBCSGeometry.Vector3d(mainX.Project(workPlane));
			vector3d.unitVector();
			RBCSGeometry.Vector3d vector3d2 = new RBCSGeometry.Vector3d(secondX.Project(workPlane));
			vector3d2.unitVector();
			if ((vector3d2.X == 0.0 && vector3d2.Y == 0.0 && vector3d2.Z == 0.0) || (vector3d.X == 0.0 && vector3d.Y == 0.0 && vector3d.Z == 0.0))
			{
				workPlane = new RBCSGeometry.Plane(mainProfile.SPathPoint, mainProfile.EPathPoint, secondProfile.SPathPoint);
				result = 0.0;
			}
			else
			{
				result = vector3d.AngleBy(vector3d2);
				if (vector3d.AngleBy(vector3d2) > (Math.PI / 2.0))
				{
					result = Math.PI - vector3d.AngleBy(vector3d2);
				}
			}
		}
		workPlane = null;
		return result;
	}

	/// <summary>
	/// Projects secondX onto the plane built from the main start point and mainZ. If that
	/// projection is the zero vector, the result is pi/2 at once. Otherwise the projection and
	/// secondX are both projected onto the plane built from mainX, and their angle is folded into 0
	/// to pi/2.
	/// </summary>
	private double CalcAngleYZPlaneXYToAxis()
	{
		double result = 0.0;
		RBCSGeometry.Plane plane = new RBCSGeometry.Plane(mainProfile.SPathPoint, mainZ);
		RBCSGeometry.Vector3d vector3d = new RBCSGeometry.Vector3d(secondX.Project(plane));
		vector3d.unitVector();
		if (vector3d.X == 0.0 && vector3d.Y == 0.0 && vector3d.Z == 0.0)
		{
			result = Math.PI / 2.0;
		}
		else
		{
			workPlane = new RBCSGeometry.Plane(mainProfile.SPathPoint, mainX);
			vector3d = vector3d.Project(workPlane);
			vector3d.unitVector();
			RBCSGeometry.Vector3d vector3d2 = new RBCSGeometry.Vector3d(secondX.Project(workPlane));
			vector3d2.unitVector();
			if ((vector3d2.X == 0.0 && vector3d2.Y == 0.0 && vector3d2.Z == 0.0) || (vector3d.X == 0.0 && vector3d.Y == 0.0 && vector3d.Z == 0.0))
			{
				result = 0.0;
			}
			else
			{
				result = vector3d.AngleBy(vector3d2);
				if (result > (Math.PI / 2.0))
				{
					result = Math.PI - result;
				}
			}
		}
		workPlane = null;
		return result;
	}

	/// <summary>
	/// Follows the same steps as CalcAngleYZPlaneXYToAxis, except that the first plane is built
	/// from mainY instead of mainZ.
	/// </summary>
	private double CalcAngleYZPlaneXZToAxis()
	{
		double result = 0.0;
		RBCSGeometry.Plane plane = new RBCSGeometry.Plane(mainProfile.SPathPoint, mainY);
		RBCSGeometry.Vector3d vector3d = new RBCSGeometry.Vector3d(secondX.Project(plane));
		vector3d.unitVector();
		if (vector3d.X == 0.0 && vector3d.Y == 0.0 && vector3d.Z == 0.0)
		{
			result = Math.PI / 2.0;
		}
		else
		{
			workPlane = new RBCSGeometry.Plane(mainProfile.SPathPoint, mainX);
			vector3d = vector3d.Project(workPlane);
			vector3d.unitVector();
			RBCSGeometry.Vector3d vector3d2 = new RBCSGeometry.Vector3d(secondX.Project(workPlane));
			vector3d2.unitVector();
			if ((vector3d2.X == 0.0 && vector3d2.Y == 0.0 && vector3d2.Z == 0.0) || (vector3d.X == 0.0 && vector3d.Y == 0.0 && vector3d.Z == 0.0))
			{
				result = 0.0;
			}
			else
			{
				result = vector3d.AngleBy(vector3d2);
				if (result > (Math.PI / 2.0))
				{
					result = Math.PI - result;
				}
			}
		}
		workPlane = null;
		return result;
	}

	/// <summary>
	/// True only when both ends of the second part are collinear with the main axis within 0.0001
	/// and neither part's PartType is 2, 3, 4 or 5.
	/// </summary>
	private bool CheckCoaxialObjs()
	{
		bool result = false;
		sideA = mainProfile.SPathPoint.DistTo(secondProfile.SPathPoint);
		sideB = mainProfile.EPathPoint.DistTo(secondProfile.SPathPoint);
		sideC = mainProfile.SPathPoint.DistTo(mainProfile.EPathPoint);
		SortDescending(ref sideA, ref sideB, ref sideC);
		// The start of the second part lies off the main axis line, so the parts cannot be
		// coaxial.
		if (sideB + sideC - sideA > 0.0001)
		{
			return result;
		}
		sideA = mainProfile.SPathPoint.DistTo(secondProfile.EPathPoint);
		sideB = mainProfile.EPathPoint.DistTo(secondProfile.EPathPoint);
		sideC = mainProfile.SPathPoint.DistTo(mainProfile.EPathPoint);
		SortDescending(ref sideA, ref sideB, ref sideC);
		if (sideB + sideC - sideA <= 0.0001)
		{
			result = !IsExcludedPartType();
		}
		return result;
	}

	private bool CheckAxesParallel()
	{
		bool result = false;
		RBCSGeometry.Vector3d vector3d = new RBCSGeometry.Vector3d(mainX);
		RBCSGeometry.Vector3d vector = new RBCSGeometry.Vector3d(secondX);
		axesAngle = vector3d.AngleBy(vector);
		// Accepts angles within pi/30 rad, which is 6 degrees, of 0 or of pi. That is below 6
		// degrees, or between 174 and 186 degrees, so opposite directions count as parallel.
		result = (axesAngle > 3.036872898470133 && axesAngle < 3.246312408709453) || (axesAngle > -0.10471975511965977 && axesAngle < 0.10471975511965977);
		return result;
	}

	private bool CheckAxesPerpendicular()
	{
		bool result = false;
		RBCSGeometry.Vector3d vector3d = new RBCSGeometry.Vector3d(mainX);
		RBCSGeometry.Vector3d vector = new RBCSGeometry.Vector3d(secondX);
		axesAngle = vector3d.AngleBy(vector);
		// The open range 1.4661 to 1.6755 rad is 84 to 96 degrees, that is, 90 degrees plus or
		// minus 6.
		result = (axesAngle > 1.4660765716752369 && axesAngle < 1.6755160819145563) || axesAngle == 4.71238898038469;
		return result;
	}

	/// <summary>
	/// Builds the plane through the main axis and an end of the second part, using the same
	/// triangle test as CalcAngleObjectsAxes. It then compares the vector made from that plane's X,
	/// Y and Z with secondY, after both are projected onto the plane built from mainX. It returns
	/// false when no plane exists or when either projection is zero.
	/// </summary>
	private bool CheckXParallelToWeb()
	{
		bool result = false;
		double angle = 0.0;
		// Cleared here because CalcAngleObjectsAxes may have left it true, and a stale true would
		// use a workPlane that is already null.
		planeFound = false;
		sideA = mainProfile.SPathPoint.DistTo(secondProfile.SPathPoint);
		sideB = mainProfile.EPathPoint.DistTo(secondProfile.SPathPoint);
		sideC = mainProfile.SPathPoint.DistTo(mainProfile.EPathPoint);
		SortDescending(ref sideA, ref sideB, ref sideC);
		if (sideB + sideC - sideA > 0.0001)
		{
			workPlane = new RBCSGeometry.Plane(mainProfile.SPathPoint, mainProfile.EPathPoint, secondProfile.SPathPoint);
			planeFound = true;
		}
		else
		{
			sideA = mainProfile.SPathPoint.DistTo(secondProfile.EPathPoint);
			sideB = mainProfile.EPathPoint.DistTo(secondProfile.EPathPoint);
			sideC = mainProfile.SPathPoint.DistTo(mainProfile.EPathPoint);
			SortDescending(ref sideA, ref sideB, ref sideC);
		}
		if (!planeFound)
		{
			if (sideB + sideC - sideA > 0.0001)
			{
				workPlane = new RBCSGeometry.Plane(mainProfile.SPathPoint, mainProfile.EPathPoint, secondProfile.EPathPoint);
				planeFound = true;
			}
			else
			{
				planeFound = false;
			}
		}
		if (planeFound)
		{
			RBCSGeometry.Plane plane = new RBCSGeometry.Plane(mainProfile.SPathPoint, mainX);
			RBCSGeometry.Vector3d vector3d = new RBCSGeometry.Vector3d(workPlane.X, workPlane.Y, workPlane.Z);
			RBCSGeometry.Vector3d vector3d2 = new RBCSGeometry.Vector3d(vector3d.Project(plane));
			vector3d2.unitVector();
			RBCSGeometry.Vector3d vector3d3 = new RBCSGeometry.Vector3d(secondY.Project(plane));
			vector3d3.unitVector();
			if ((vector3d3.X == 0.0 && vector3d3.Y == 0.0 && vector3d3.Z == 0.0) || (vector3d2.X == 0.0 && vector3d2.Y == 0.0 && vector3d2.Z == 0.0))
			{
				result = false;
			}
			else
			{
				angle = vector3d2.AngleBy(vector3d3);
				result = (angle > 3.036872898470133 && angle < 3.246312408709453) || (angle > -0.10471975511965977 && angle < 0.10471975511965977);
			}
		}
		workPlane = null;
		return result;
	}

	/// <summary>
	/// Same steps as CheckXParallelToWeb, but it tests secondZ instead of secondY against the plane
	/// vector.
	/// </summary>
	private bool CheckXPerpendicularToWeb()
	{
		bool result = false;
		double angle = 0.0;
		planeFound = false;
		sideA = mainProfile.SPathPoint.DistTo(secondProfile.SPathPoint);
		sideB = mainProfile.EPathPoint.DistTo(secondProfile.SPathPoint);
		sideC = mainProfile.SPathPoint.DistTo(mainProfile.EPathPoint);
		SortDescending(ref sideA, ref sideB, ref sideC);
		if (sideB + sideC - sideA > 0.0001)
		{
			workPlane = new RBCSGeometry.Plane(mainProfile.SPathPoint, mainProfile.EPathPoint, secondProfile.SPathPoint);
			planeFound = true;
		}
		else
		{
			sideA = mainProfile.SPathPoint.DistTo(secondProfile.EPathPoint);
			sideB = mainProfile.EPathPoint.DistTo(secondProfile.EPathPoint);
			sideC = mainProfile.SPathPoint.DistTo(mainProfile.EPathPoint);
			SortDescending(ref sideA, ref sideB, ref sideC);
		}
		if (!planeFound)
		{
			if (sideB + sideC - sideA > 0.0001)
			{
				workPlane = new RBCSGeometry.Plane(mainProfile.SPathPoint, mainProfile.EPathPoint, secondProfile.EPathPoint);
				planeFound = true;
			}
			else
			{
				planeFound = false;
				result = false;
			}
		}
		if (planeFound)
		{
			RBCSGeometry.Plane plane = new RBCSGeometry.Plane(mainProfile.SPathPoint, mainX);
			RBCSGeometry.Vector3d vector3d = new RBCSGeometry.Vector3d(workPlane.X, workPlane.Y, workPlane.Z);
			RBCSGeometry.Vector3d vector3d2 = new RBCSGeometry.Vector3d(vector3d.Project(plane));
			vector3d2.unitVector();
			RBCSGeometry.Vector3d vector3d3 = new RBCSGeometry.Vector3d(secondZ.Project(plane));
			vector3d3.unitVector();
			if ((vector3d3.X == 0.0 && vector3d3.Y == 0.0 && vector3d3.Z == 0.0) || (vector3d2.X == 0.0 && vector3d2.Y == 0.0 && vector3d2.Z == 0.0))
			{
				result = false;
			}
			else
			{
				angle = vector3d2.AngleBy(vector3d3);
				result = (angle > 3.036872898470133 && angle < 3.246312408709453) || (angle > -0.10471975511965977 && angle < 0.10471975511965977);
			}
		}
		workPlane = null;
		return result;
	}

	/// <summary>
	/// Tests mainZ against secondZ with the 6-degree band around 0 and pi. A zero vector on either
	/// side gives false.
	/// </summary>
	private bool CheckParallelFlanges()
	{
		bool result = false;
		double angle = 0.0;
		RBCSGeometry.Vector3d vector3d = new RBCSGeometry.Vector3d(mainZ);
		RBCSGeometry.Vector3d vector = new RBCSGeometry.Vector3d(secondZ);
		if ((vector.X == 0.0 && vector.Y == 0.0 && vector.Z == 0.0) || (vector3d.X == 0.0 && vector3d.Y == 0.0 && vector3d.Z == 0.0))
		{
			result = false;
		}
		else
		{
			angle = vector3d.AngleBy(vector);
			result = (angle > 3.036872898470133 && angle < 3.246312408709453) || (angle > -0.10471975511965977 && angle < 0.10471975511965977);
		}
		return result;
	}

	/// <summary>
	/// Same test as CheckParallelFlanges, applied to mainY and secondY.
	/// </summary>
	private bool CheckParallelWebs()
	{
		bool result = false;
		double angle = 0.0;
		RBCSGeometry.Vector3d vector3d = new RBCSGeometry.Vector3d(mainY);
		RBCSGeometry.Vector3d vector = new RBCSGeometry.Vector3d(secondY);
		if ((vector.X == 0.0 && vector.Y == 0.0 && vector.Z == 0.0) || (vector3d.X == 0.0 && vector3d.Y == 0.0 && vector3d.Z == 0.0))
		{
			result = false;
		}
		else
		{
			angle = vector3d.AngleBy(vector);
			result = (angle > 3.036872898470133 && angle < 3.246312408709453) || (angle > -0.10471975511965977 && angle < 0.10471975511965977);
		}
		return result;
	}

	/// <summary>
	/// Compares only the directions of mainY and secondY, with the same band as CheckParallelWebs
	/// but without its zero-vector guard. No distance between the parts enters the result.
	/// </summary>
	private bool CheckCoplanarWebs()
	{
		bool result = false;
		double angle = 0.0;
		RBCSGeometry.Vector3d vector3d = new RBCSGeometry.Vector3d(mainY);
		RBCSGeometry.Vector3d vector = new RBCSGeometry.Vector3d(secondY);
		angle = vector3d.AngleBy(vector);
		result = (angle > 3.036872898470133 && angle < 3.246312408709453) || (angle > -0.10471975511965977 && angle < 0.10471975511965977);
		return result;
	}

	/// <summary>
	/// Angles are given in degrees and converted to radians. For example, a maxHorizontAngle of 30
	/// gives minAxesAngle = 60 degrees = 1.047 rad, so the axis angle must be at least 60 degrees minus eps.
	/// </summary>
	public bool VerifyGeomBBW(double maxHorizontAngle, double maxVerticAngle, double eps, bool rotIn2Planes)
	{
		double minAxesAngle = (90.0 - maxHorizontAngle) / 180.0 * Math.PI;
		// Example: a maxVerticAngle of 20 gives minVerticalAngle = 70 degrees = 1.222 rad.
		double minVerticalAngle = (90.0 - maxVerticAngle) / 180.0 * Math.PI;
		double epsAngle = eps / 180.0 * Math.PI;
		bool axesNotPerpendicular = false;
		bool secondXSkewed = false;
		// axesNotPerpendicular marks axes that are not near 90 degrees, and secondXSkewed marks a
		// second X that is not near 90 degrees to main Z. Both together mean the part is rotated
		// in two planes, which is refused unless rotIn2Planes is set.
		if (dAngleObjectsAxes < Math.PI / 2.0 - epsAngle)
		{
			axesNotPerpendicular = true;
		}
		// Raw angle from main Z to second X, from 0 to pi. It is folded further below only after
		// the skew test, because that test needs the unfolded value on both sides of 90 degrees.
		double zToXAngle = mainProfile.Matrix.ZVector.AngleBy(secondProfile.Matrix.XVector);
		if (zToXAngle < Math.PI / 2.0 - epsAngle || zToXAngle > Math.PI / 2.0 + epsAngle)
		{
			secondXSkewed = true;
		}
		if (!rotIn2Planes && axesNotPerpendicular && secondXSkewed)
		{
			return false;
		}
		// dAngleObjectsAxes is already folded into 0 to pi/2 by CalcAngleObjectsAxes, so a single
		// lower bound is enough.
		if (dAngleObjectsAxes < minAxesAngle - epsAngle)
		{
			return false;
		}
		// Folding makes 120 degrees count as 60. With minVerticalAngle at 70 degrees, 60 is below
		// 70 minus eps, so the check returns false.
		if (zToXAngle > Math.PI / 2.0)
		{
			zToXAngle = Math.PI - zToXAngle;
		}
		if (zToXAngle < minVerticalAngle - epsAngle)
		{
			return false;
		}
		// When the part is rotated in both planes, main X to second Z only has to reach 90
		// degrees. Otherwise it must lie within eps of 90 degrees.
		if (axesNotPerpendicular && secondXSkewed)
		{
			if (mainProfile.Matrix.XVector.AngleBy(secondProfile.Matrix.ZVector) < Math.PI / 2.0)
			{
				return false;
			}
		}
		else if (mainProfile.Matrix.XVector.AngleBy(secondProfile.Matrix.ZVector) < Math.PI / 2.0 - epsAngle || mainProfile.Matrix.XVector.AngleBy(secondProfile.Matrix.ZVector) > Math.PI / 2.0 + epsAngle)
		{
			return false;
		}
		return true;
	}

	/// <summary>
	/// Appends in the fixed order Flange, Primary, Secondary. More than one kind can be added, and
	/// the constructor calls this only once, so no kind is added twice.
	/// </summary>
	private void FillListManager()
	{
		if (parallelFlanges && axesPerpendicular)
		{
			listManager.Add(ListColumns.ColumnKind.Flange);
		}
		if (parallelWebs && axesPerpendicular && xParallelToWeb)
		{
			listManager.Add(ListColumns.ColumnKind.Primary);
		}
		if (parallelWebs && axesPerpendicular && xPerpendicularToWeb)
		{
			listManager.Add(ListColumns.ColumnKind.Secondary);
		}
	}

	/// <summary>
	/// Both parts are cast with as, so a part that is not an RbcsProfile becomes null and the first
	/// Matrix read throws NullReferenceException.
	/// </summary>
	public RbcsVBox(RBCSParts.RbcsPart m, RBCSParts.RbcsPart s)
	{
		mainProfile = m as RBCSParts.RbcsProfile;
		mainX = new RBCSGeometry.Vector3d(mainProfile.Matrix[0, 0], mainProfile.Matrix[1, 0], mainProfile.Matrix[2, 0]);
		mainY = new RBCSGeometry.Vector3d(mainProfile.Matrix[0, 1], mainProfile.Matrix[1, 1], mainProfile.Matrix[2, 1]);
		mainZ = new RBCSGeometry.Vector3d(mainProfile.Matrix[0, 2], mainProfile.Matrix[1, 2], mainProfile.Matrix[2, 2]);
		secondProfile = s as RBCSParts.RbcsProfile;
		secondX = new RBCSGeometry.Vector3d(secondProfile.Matrix[0, 0], secondProfile.Matrix[1, 0], secondProfile.Matrix[2, 0]);
		secondY = new RBCSGeometry.Vector3d(secondProfile.Matrix[0, 1], secondProfile.Matrix[1, 1], secondProfile.Matrix[2, 1]);
		secondZ = new RBCSGeometry.Vector3d(secondProfile.Matrix[0, 2], secondProfile.Matrix[1, 2], secondProfile.Matrix[2, 2]);
		objType1 = GetObjType1();
		objType2 = GetObjType2();
		objTypeSec1 = GetObjTypeSec1();
		objTypeSec2 = GetObjTypeSec2();
		// Runs before the two web checks, because it relies on planeFound still having its default
		// false and never clears it itself.
		angleObjectsAxes = CalcAngleObjectsAxes();
		angleYZPlaneXZToAxis = CalcAngleYZPlaneXZToAxis();
		angleYZPlaneXYToAxis = CalcAngleYZPlaneXYToAxis();
		axesParallel = CheckAxesParallel();
		axesPerpendicular = CheckAxesPerpendicular();
		xParallelToWeb = CheckXParallelToWeb();
		xPerpendicularToWeb = CheckXPerpendicularToWeb();
		parallelFlanges = CheckParallelFlanges();
		parallelWebs = CheckParallelWebs();
		coaxialObjs = CheckCoaxialObjs();
		coplanarWebs = CheckCoplanarWebs();
		FillListManager();
	}

	~RbcsVBox()
	{
		mainProfile = null;
		secondProfile = null;
		workPlane = null;
		mainX = null;
		mainY = null;
		mainZ = null;
		secondX = null;
		secondY = null;
		secondZ = null;
		listManager = null;
	}

	/// <summary>
	/// Reorders the three values in place so that b &gt;= d &gt;= h. Example: with b=3, d=5, h=4,
	/// the test b &gt; d fails and d &gt; h holds. So b becomes 5, then 3 &gt; 4 fails, so d
	/// becomes 4 and h becomes 3, which gives 5, 4, 3.
	/// </summary>
	private void SortDescending(ref double b, ref double d, ref double h)
	{
		if (b > d)
		{
			if (b > h)
			{
				if (d <= h)
				{
					double num = d;
					d = h;
					h = num;
				}
				return;
			}
			double num2 = b;
			b = h;
			h = d;
			d = num2;
		}
		else
		{
			if (!(d > h))
			{
				double num3 = b;
				b = h;
				h = num3;
				return;
			}
			double num4 = b;
			b = d;
			if (num4 > h)
			{
				d = num4;
				return;
			}
			d = h;
			h = num4;
		}
	}

	/// <summary>
	/// Reads both part types from the profiles again rather than from the cached fields. It returns
	/// true if either part's type is 2, 3, 4 or 5.
	/// </summary>
	private bool IsExcludedPartType()
	{
		long objType = GetObjType1();
		long objType2 = GetObjType2();
		return objType == 2L || objType == 3L || objType == 4L || objType == 5L || objType2 == 2L || objType2 == 3L || objType2 == 4L || objType2 == 5L;
	}
}
