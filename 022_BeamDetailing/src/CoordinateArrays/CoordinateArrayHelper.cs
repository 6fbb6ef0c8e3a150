/*
 * Works on flat double arrays that hold points as consecutive x, y, z triples with 1-based point
 * numbers, so point i takes slots (i-1)*3 to (i-1)*3+2. The get, set and copy methods address
 * single points. The range and copy methods cut out new arrays. The reverse, swap and rotate
 * methods reorder points, and the min, max and distance methods measure them. No state is kept;
 * each method works only on the arrays passed in, and the point accessors do no range checks.
 */
using System;



namespace CoordinateArrays

{

  class CoordinateArrayHelper

  {

    public CoordinateArrayHelper() 

    {}



    /// <summary>
    /// On equal values the first argument is returned; Min below does the same.
    /// </summary>
    public double Max(double first, double second)

    {

      return (second > first) ? second : first;

    }



    public double Min(double first, double second)

    {

      return (second < first) ? second : first;

    }



    /// <summary>
    /// Example: index 2 writes x, y and z to slots 3, 4 and 5, so the array must already be long
    /// enough.
    /// </summary>
    public void SetPoint(double[] coords, int index, double x, double y, double z)

    {

      coords[(index-1) * 3]     = x;

      coords[(index-1) * 3 + 1] = y;

      coords[(index-1) * 3 + 2] = z;

    }



    /// <summary>
    /// Copies the three components of one point; target and source may be the same array, which the
    /// reorder methods below rely on.
    /// </summary>
    public void CopyPoint(double[] target, int targetIndex, double[] source, int sourceIndex)

    {

      for (int k=0; k<3; k++)

        target[(targetIndex-1) * 3 + k] = source[(sourceIndex-1) * 3 + k];

    }



    public double GetPointX(double[] coords, int index)

    {

      return coords[(index-1) * 3];

    }



    public double GetPointY(double[] coords, int index)

    {

      return coords[(index-1) * 3 + 1];

    }



    public double GetPointZ(double[] coords, int index)

    {

      return coords[(index-1) * 3 + 2];

    }



    public double[] GetPoint(double[] coords, int index)

    {

      double[] point = new double[3];



      for (int i=0; i<3; i++)

        point[i] = coords[ (index-1) * 3 + i];



      return point;

    }



    /// <summary>
    /// Both ends are inclusive: first 2 and last 3 give 6 values, copied from slot 3 onward.
    /// </summary>
    public double[] GetPointRange(double[] coords, int first, int last)

    {

      double[] arr = new double[3 * (last - first + 1)];



      for (int i=0; i<3 * (last-first+1); i++)

        arr[i] = coords[3 * (first-1) + i];



      return arr;

    }



    /// <summary>
    /// Returns a new array with the first count points; coords must hold at least that many.
    /// </summary>
    public double[] CopyFirstPoints(double[] coords, int count)

    {

      double[] arr = new double[3 * count];



      for (int i=0; i<count; i++)

      {

        CopyPoint( arr, i + 1, coords, i + 1);

      }



      return arr;

    }



    /// <summary>
    /// The reversed copy is built first and then written back into the same array object. Reversing
    /// in place from one end would overwrite values that have not been read yet.
    /// </summary>
    public void ReverseArray(ref int[] values)

    {

      int[] arr = new int[values.Length];



      for (int i=0; i<values.Length; i++)

        arr[i] = values[values.Length - 1 - i];



      arr.CopyTo( values, 0 );

    }



    /// <summary>
    /// Reverses the order of the points but keeps x, y, z order inside each one, so triples A, B, C
    /// become C, B, A.
    /// </summary>
    public void ReversePoints(ref double[] coords)

    {

      double[] arr = new double[coords.Length];



      int count = coords.Length / 3;



      for (int i=1; i<=count; i++)

        CopyPoint( arr, i, coords, count - i + 1);



      arr.CopyTo( coords, 0 );

    }



    /// <summary>
    /// The first point is saved to a separate array before it is overwritten; without that copy,
    /// both slots would end up holding the second point.
    /// </summary>
    public void SwapPoints( double[] coords, int first, int second )

    {

      double[] points = GetPoint( coords, first );



      CopyPoint(coords, first, coords, second);

      CopyPoint(coords, second, points, 1);

    }



    /// <summary>
    /// Example with 5 points: swaps 1 with 5, then the loop swaps 2 with 4 and stops, leaving point
    /// 3 in place. Fewer than 2 points leaves the array as it is.
    /// </summary>
    public void ReversePointsInPlace( double[] coords )

    {

      int points = coords.Length / 3;



      if (points < 2)

        return;



      SwapPoints( coords, 1, points );



      for (int i=2; i < points/2 + 1; i++)

      {

        SwapPoints( coords, i, points-(i-1) );

      }

    }



    /// <summary>
    /// Point i takes the old point i+shift and wraps past the end, so 4 points A, B, C, D with
    /// shift 1 become B, C, D, A. The working copy is needed because source points are overwritten
    /// while the loop runs.
    /// </summary>
    public void RotatePoints(double[] coords, int shift)

    {

      int points = coords.Length / 3;

      double[] arr = new double[3*points];



      coords.CopyTo(arr, 0);



      // A shift equal to the point count is not reduced, but every j then wraps back to i, so the
      // array stays unchanged.
      if (shift > points)

        shift %= points;



      for (int i = 1; i <= points; i++)

      {

        int j = i + shift;



        if (j > points)

          j -= points;



        CopyPoint( coords, i, arr, j );

      }

    }



    /// <summary>
    /// A null argument counts as empty, so two nulls give an empty array; a new array is always
    /// returned.
    /// </summary>
    public double[] ConcatArrays(double[] first, double[] second)

    {

      int firstLength = (first == null) ? 0 : first.Length;

      int secondLength = (second == null) ? 0 : second.Length;



      double[] arr = new double[firstLength+secondLength];



      if (firstLength > 0)

        first.CopyTo( arr, 0 );



      if (secondLength > 0)

      {

        for (int i=firstLength; i<arr.Length; i++)

        {

          arr[i] = second[i-firstLength];

        }

      }



      return arr;

    }



    /// <summary>
    /// A null array yields tan(-π/2), a negative number of huge magnitude, and the Min methods
    /// mirror this with tan(π/2). A non-null array needs at least one point, or the first read
    /// throws.
    /// </summary>
    public double MaxX(double[] coords)

    {

      if (coords == null)

      {

        return Math.Tan(- Math.PI / 2.0);

      }



      double max = GetPointX(coords, 1);



      // Starts at the second point because the first one seeds max.
      for (int i=1; i<coords.Length / 3; i++)

      {

        max = Math.Max( max, GetPointX(coords, i+1));

      }



      return max;

    }



    public double MaxY(double[] coords)

    {

      if (coords == null)

      {

        return Math.Tan(- Math.PI / 2.0);

      }



      double max = GetPointY(coords, 1);



      for (int i=1; i<coords.Length / 3; i++)

      {

        max = Math.Max( max, GetPointY(coords, i+1));

      }



      return max;

    }



    public double MaxZ(double[] coords)

    {

      if (coords == null)

      {

        return Math.Tan(- Math.PI / 2.0);

      }



      double max = GetPointZ(coords, 1);



      for (int i=1; i<coords.Length / 3; i++)

      {

        max = Math.Max( max, GetPointZ(coords, i+1));

      }



      return max;

    }



    public double MinX(double[] coords)

    {

      if (coords == null)

      {

        return Math.Tan(Math.PI / 2.0);

      }



      double min = GetPointX(coords, 1);



      for (int i=1; i<coords.Length / 3; i++)

      {

        min = Math.Min( min, GetPointX(coords, i+1));

      }



      return min;

    }



    public double MinY(double[] coords)

    {

      if (coords == null)

      {

        return Math.Tan(Math.PI / 2.0);

      }



      double min = GetPointY(coords, 1);



      for (int i=1; i<coords.Length / 3; i++)

      {

        min = Math.Min( min, GetPointY(coords, i+1));

      }



      return min;

    }



    public double MinZ(double[] coords)

    {

      if (coords == null)

      {

        return Math.Tan(Math.PI / 2.0);

      }



      double min = GetPointZ(coords, 1);



      for (int i=1; i<coords.Length / 3; i++)

      {

        min = Math.Min( min, GetPointZ(coords, i+1));

      }



      return min;

    }



    /// <summary>
    /// If either point is null or shorter than three values, the result is PositiveInfinity; only
    /// the first three values are used.
    /// </summary>
    public double Distance(double[] p1, double[] p2)

    {

      if (p1 == null || p2 == null)

      {

        return Double.PositiveInfinity;

      }



      if (p1.Length < 3 || p2.Length < 3)

      {

        return Double.PositiveInfinity;

      }



      return Math.Sqrt( Math.Pow(p2[0] - p1[0], 2) +

                        Math.Pow(p2[1] - p1[1], 2) +

                        Math.Pow(p2[2] - p1[2], 2));

    }



    /// <summary>
    /// Takes two points by number from one array and measures them with Distance. A null array or a
    /// number above the computed count gives PositiveInfinity.
    /// </summary>
    public double PointDistance(double[] coords, int first, int second)

    {

      if (coords == null)

        return Double.PositiveInfinity;



      int count = (coords.Length + 1) / 3;



      if (first < 0 || first > count || second < 0 || second > count)

      {

        return Double.PositiveInfinity;

      }



      return Distance( GetPoint(coords, first), GetPoint(coords, second));

    }

  }

}
