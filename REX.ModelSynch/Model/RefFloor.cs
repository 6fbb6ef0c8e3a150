using System;
using System.Collections.Generic;
using REX.ModelSynch.Data;

namespace REX.ModelSynch.Model
{
    /// <summary>
    /// A floor or foundation slab: its analytical contours at a level, its type and its openings.
    /// </summary>
    [Serializable]
    public class RefFloor : RefElementBase
    {
        /// <summary>
        /// What the slab is used for. Below 1 is a plain floor; the rest are foundations (the
        /// parts name the slab-on-ground foundation Foundation or bearingGround).
        /// </summary>
        public enum StructuralUsage
        {
            Floor = 0,
            isolatedFoundation = 1,
            stripFoundation = 2,
            bearingGround = 3,
            Foundation = bearingGround
        }

        public StructuralUsage structuralUsage = StructuralUsage.Floor;

        public DataLevel baseLevel = new DataLevel();

        public DataAnalyticalModelFloor analyticalModel = new DataAnalyticalModelFloor();

        public DataFloorType floorType = new DataFloorType();

        /// <summary>
        /// The slope arrow of a sloped floor; null for a level floor.
        /// </summary>
        public DataSlopeArrow slopeArrow;

        /// <summary>
        /// Where the analytical model is projected: a level or a host setting.
        /// </summary>
        public DataParameter vertProjection = new DataParameter();

        public List<DataOpening> openingsArray = new List<DataOpening>();

        public bool IsSlope()
        {
            return slopeArrow != null;
        }
    }

    /// <summary>
    /// A wall along its location curve, from its base constraint up to its top constraint.
    /// </summary>
    [Serializable]
    public class RefWall : RefElementBase
    {
        public DataLocationCurve location = new DataLocationCurve();

        /// <summary>
        /// Which line of the wall's section the location curve is (host-specific value).
        /// </summary>
        public int locationLine;

        public DataLevel baseConstraint = new DataLevel();

        /// <summary>
        /// The top: a level with an offset, or a host setting together with unconnectedHeight.
        /// </summary>
        public DataParameter topConstraint = new DataParameter();

        public double unconnectedHeight;

        public DataAnalyticalModelWall analyticalModel = new DataAnalyticalModelWall();

        public DataWallType wallType = new DataWallType();

        /// <summary>
        /// Unit vector of the wall's exterior side.
        /// </summary>
        public REX.Common.Geometry.REXxyz orientation = new REX.Common.Geometry.REXxyz();

        public List<DataOpening> openingsArray = new List<DataOpening>();
    }

    /// <summary>
    /// An opening: a rectangle given by two corners, or a boundary of curves; in a host floor or
    /// wall or standing free between its constraints.
    /// </summary>
    [Serializable]
    public class RefOpening : RefElementBase
    {
        public bool IsRectangle;

        public REX.Common.Geometry.REXxyz[] rectangle = new REX.Common.Geometry.REXxyz[] { new REX.Common.Geometry.REXxyz(), new REX.Common.Geometry.REXxyz() };

        public DataCurveArray curveArray = new DataCurveArray();

        public DataLevel BaseConstraint = new DataLevel();

        public DataLevel TopConstraint = new DataLevel();

        public double UnconnectedHeight;

        public bool IsAttachedToHost;
    }

    /// <summary>
    /// A named group of reference-model elements.
    /// </summary>
    [Serializable]
    public class RefGroup : RefElementBase
    {
        public string GroupName = string.Empty;

        private readonly List<RefElementBase> m_elements = new List<RefElementBase>();

        public void AddElementToGroup(ref RefElementBase element)
        {
            m_elements.Add(element);
        }

        public RefElementBase GetElementFromGroup(int index)
        {
            return m_elements[index];
        }

        public int GroupSize()
        {
            return m_elements.Count;
        }
    }
}
