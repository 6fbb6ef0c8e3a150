/*
 * Overwrites each existing element of a list with one value, keeping Count unchanged; nothing is
 * appended, and a null list is ignored.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;

namespace REX.Common.Revit.Geometry
{
    internal static class ListExtension
    {
        internal static void Fill<T>(this List<T> thisList, T obj)
        {
            if (thisList == null) return;
            for (int i = thisList.Count, j = 0; j < i; j++)
                thisList[j] = obj;
        }
    }
}
