using System;
using System.Collections.Generic;

namespace REX.ModelSynch.Data
{
    /// <summary>
    /// An ordered chain of curves, e.g. the boundary of a floor, an opening or a hole.
    /// </summary>
    [Serializable]
    public class DataCurveArray
    {
        /// <summary>
        /// The curves, in order along the chain.
        /// </summary>
        public List<SynCurve> curveArray = new List<SynCurve>();

        public void AddSegment(SynCurve curve)
        {
            curveArray.Add(curve);
        }

        public SynCurve GetSegment(int index)
        {
            return curveArray[index];
        }

        public int Size()
        {
            return curveArray.Count;
        }

        /// <summary>
        /// Makes the chain a closed loop: each curve ends where the next one starts, the last where
        /// the first starts.
        /// </summary>
        public void CloseSegments()
        {
            if (curveArray == null)
                return;
            int count = curveArray.Count;
            for (int i = 0; i < count; i++)
            {
                SynCurve curve = curveArray[i];
                SynCurve next = curveArray[(i + 1) % count];
                if (curve != null && next != null)
                    curve.LastPoint = new REX.Common.Geometry.REXxyz(next.FirstPoint);
            }
        }
    }

    /// <summary>
    /// One planar piece of a floor's or wall's analytical model: its outer boundary and its holes.
    /// </summary>
    [Serializable]
    public class SingleSolid
    {
        public DataCurveArray curveArray = new DataCurveArray();

        public List<DataCurveArray> holesCurveArrayList = new List<DataCurveArray>();
    }

    /// <summary>
    /// Analytical model of a floor: its planar pieces.
    /// </summary>
    [Serializable]
    public class DataAnalyticalModelFloor
    {
        public List<SingleSolid> singleFloorArrayList = new List<SingleSolid>();
    }

    /// <summary>
    /// Analytical model of a wall: its planar pieces.
    /// </summary>
    [Serializable]
    public class DataAnalyticalModelWall
    {
        public List<SingleSolid> singleWallArrayList = new List<SingleSolid>();
    }
}
