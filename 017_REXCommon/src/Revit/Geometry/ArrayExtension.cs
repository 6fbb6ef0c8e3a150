/*
 * Overwrites every slot of a one-dimensional array with the same value through Array.SetValue, and
 * leaves a null array alone.
 */
using System;
using Autodesk.Revit.DB;

namespace REX.Common.Revit.Geometry
{
    internal static class ArrayExtension
    {
        internal static void Fill<T>(this Array thisArray, T obj)
        {
            if (thisArray == null) return;
            for (int i = thisArray.Length, j = 0; j < i; j++)
                thisArray.SetValue(obj, j);
        }
    }
}
