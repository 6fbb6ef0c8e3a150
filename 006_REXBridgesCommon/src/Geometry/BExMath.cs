#region Namespaces

using System.Collections.Generic;

#endregion

namespace REX.Bridges.Common.Geometry
{
  /// <summary>
  ///   Extended math operations.
  /// </summary>
  public static class BExMath
  {
    /// <summary>
    ///   Allows us to get the max of a sequence passing ourselves as the 0th item.
    /// </summary>
    /// <typeparam name="T"> </typeparam>
    /// <param name="item"> </param>
    /// <param name="items"> </param>
    /// <returns> </returns>
    public static T Max<T>(this T item, IEnumerable<T> items) where T : System.IComparable
    {
      // The item itself seeds the result, so an empty sequence returns it unchanged. On ties the
      // earlier value is kept, because replacement needs a strictly greater value.
      T max = item;
      Comparer<T> cc = Comparer<T>.Default;

      foreach (T t in items)
      {
        if (cc.Compare(max, t) < 0) max = t;
      }

      return max;
    }

    /// <summary>
    ///   
    /// </summary>
    /// <typeparam name="T"> </typeparam>
    /// <param name="item"> </param>
    /// <param name="items"> </param>
    /// <returns> </returns>
    public static T Max<T>(this T item, params T[] items) where T : System.IComparable
    {
      // The cast makes the call reach the IEnumerable overload instead of recursing into this
      // params overload.
      return Max(item, (IEnumerable<T>) items);
    }

    /// <summary>
    /// Allows us to get the min of a sequence passing ourselves as the 0th item.
    /// </summary>
    /// <typeparam name="T"> </typeparam>
    /// <param name="item"> </param>
    /// <param name="items"> </param>
    /// <returns> </returns>
    public static T Min<T>(this T item, IEnumerable<T> items) where T : System.IComparable
    {
      // Mirrors Max: an empty sequence returns the item, and ties keep the earlier value.
      T min = item;
      Comparer<T> cc = Comparer<T>.Default;

      foreach (T t in items)
      {
        if (cc.Compare(min, t) > 0) min = t;
      }

      return min;
    }

    /// <summary>
    ///   
    /// </summary>
    /// <typeparam name="T"> </typeparam>
    /// <param name="item"> </param>
    /// <param name="items"> </param>
    /// <returns> </returns>
    public static T Min<T>(this T item, params T[] items) where T : System.IComparable
    {
      return Min(item, (IEnumerable<T>) items);
    }

    /// <summary>
    /// Converts a value in radians to degrees.
    /// </summary>
    /// <param name="radians"> The radians to convert. </param>
    /// <returns> The value in degrees. </returns>
    public static double RadiansToDeg(this double radians)
    {
      // For example, PI radians gives 180 and PI/2 gives 90.
      double deg = 180 * radians / System.Math.PI;
      return deg;
    }

    /// <summary>
    /// Converts a value in degrees to radians.
    /// </summary>
    /// <param name="deg"> The degrees to convert. </param>
    /// <returns> The value in radians </returns>
    public static double DegToRadians(this double deg)
    {
      // For example, 180 gives PI and 90 gives PI/2.
      double radians = System.Math.PI * deg / 180;
      return radians;
    }
  }
}
