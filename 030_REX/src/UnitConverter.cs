/*
 * Converts lengths and points between formwork work units and internal meters using one
 * multiplicative scale factor. SetWorkUnits picks the factor from the unit names, ToInternal
 * multiplies by it and FromInternal divides by it, and the point helpers apply these to each
 * coordinate.
 */
using System;
using REX.Common.Geometry;
using Autodesk.SOLRADEX.Common;
using Autodesk.SOLRADEX.Common.Units;

internal class UnitConverter {
    private double coeff;

    public UnitConverter(double A_coeff) {
        coeff = A_coeff;
    }

    public double ScaleFactor {
        get { return coeff; }
        set { coeff = value; }
    }

    public void SetWorkUnits(string A_unitGlobal, string A_unitFormwork) {
        // Only a meter-based internal system is supported, and any other global unit sets the
        // factor to zero. A formwork unit other than mm, cm or m leaves the factor as it was.
        if (A_unitGlobal != "m") {
            coeff = 0.0;
            return;
        }

        if (A_unitFormwork == "mm") {
            coeff = 0.001;
            return;
        }

        if (A_unitFormwork == "cm") {
            coeff = 0.01;
            return;
        }

        if (A_unitFormwork == "m") {
            coeff = 1.0;
            return;
        }
    }

    /// <summary>
    /// For example, with cm work units (factor 0.01), 250 becomes 2.5.
    /// </summary>
    public double ToInternal(double A_Val) {
        return (A_Val * coeff);
    }

    /// <summary>
    /// With a zero factor, the double division yields infinity or NaN rather than throwing.
    /// </summary>
    public double FromInternal(double A_Val) {
        return (A_Val / coeff);
    }

    public double WorkUnitsToInternal(WorkUnits A_Val) {
        return ToInternal((double)A_Val);
    }

    public WorkUnits InternalToWorkUnits(double A_Val) {
        return (WorkUnits)FromInternal(A_Val);
    }

    public double PassThrough(double A_Val) {
        return (A_Val);
    }

    public double PassThroughValue(double A_Val) {
        return (A_Val);
    }

    /// <summary>
    /// The 2D point gets z = 0, and XyzToPoint2d drops z going the other way.
    /// </summary>
    public REXxyz Point2dToXyz(RbctDotPoint2d A_xyz) {
        return new REXxyz(ToInternal(A_xyz.x), ToInternal(A_xyz.y), 0.0);
    }

    public RbctDotPoint2d XyzToPoint2d(REXxyz A_xyz) {
        return new RbctDotPoint2d(FromInternal(A_xyz.x), FromInternal(A_xyz.y));
    }

    public REXxyz Point3dToXyz(RbctDotPoint3d A_xyz) {
        return new REXxyz(ToInternal(A_xyz.x), ToInternal(A_xyz.y), ToInternal(A_xyz.z));
    }

    public RbctDotPoint3d XyzToPoint3d(REXxyz A_xyz) {
        return new RbctDotPoint3d(FromInternal(A_xyz.x), FromInternal(A_xyz.y), FromInternal(A_xyz.z));
    }

    /// <summary>
    /// Uses an inclusive absolute tolerance of 0.001 in whatever units the arguments use, so a
    /// difference equal to the tolerance still counts as equal.
    /// </summary>
    public bool AreEqual(double d, double e) {
        double beh = 0.001;

        if (Math.Abs(d - e) > beh)
            return false;

        return true;
    }
}
