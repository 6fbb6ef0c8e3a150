/*
 * Treats a flat double array as consecutive x, y, z triples, so point i sits at indices 3i to
 * 3i+2.
 */
namespace VectorMath
{
    static class VectorExtensions
    {
	    public static double GetX(this double[] a)
	    {
		    return a[0];
        }

	    public static double GetY(this double[] a)
	    {
		    return a[1];
	    }

	    public static double GetZ (this double[] a)
	    {
		    return a[2];
	    }


	    public static int PointCount(this double[] a)
	    {
		    // Integer division drops a partial trailing point: a length of 7 gives 2.
		    return a.Length/3;
	    }

	    public static double[] GetPoint(this double[] a, int i)
	    {
		    var pt = new double[3];

		    pt[0] = a[i*3];
		    pt[1] = a[i*3+1];
		    pt[2] = a[i*3+2];

		    return pt;
	    }

	    public static double GetComponent(this double[] a, int i, int j)
	    {
		    return a[i*3+j];
	    }
    }
}
