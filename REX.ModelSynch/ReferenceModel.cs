using System;
using System.Collections.Generic;
using REX.ModelSynch.Data;
using REX.ModelSynch.Model;

namespace REX.ModelSynch
{
    /// <summary>
    /// The neutral model that synchronization modules exchange: levels, members (family
    /// instances), floors, walls, openings and groups, with the wall and floor types they use. A
    /// module's LoadRefModel fills it from its host; UpdateRefModel writes it into its host.
    /// Elements keep the order they were added in.
    /// </summary>
    [Serializable]
    public class ReferenceModel
    {
        /// <summary>
        /// The levels, in the order added.
        /// </summary>
        public List<RefLevel> LevelArr = new List<RefLevel>();

        private readonly List<RefFamilyInstance> m_familyInstances = new List<RefFamilyInstance>();
        private readonly List<RefFloor> m_floors = new List<RefFloor>();
        private readonly List<RefWall> m_walls = new List<RefWall>();
        private readonly List<RefOpening> m_openings = new List<RefOpening>();
        private readonly List<RefGroup> m_groups = new List<RefGroup>();
        private readonly List<DataWallType> m_wallTypes = new List<DataWallType>();
        private readonly List<DataFloorType> m_floorTypes = new List<DataFloorType>();

        #region add

        public void Add(RefLevel level)
        {
            LevelArr.Add(level);
        }

        public void Add(RefFamilyInstance instance)
        {
            m_familyInstances.Add(instance);
        }

        public void Add(RefFloor floor)
        {
            m_floors.Add(floor);
        }

        public void Add(RefWall wall)
        {
            m_walls.Add(wall);
        }

        public void Add(RefOpening opening)
        {
            m_openings.Add(opening);
        }

        public void Add(RefGroup group)
        {
            m_groups.Add(group);
        }

        public void Add(DataWallType wallType)
        {
            m_wallTypes.Add(wallType);
        }

        public void Add(DataFloorType floorType)
        {
            m_floorTypes.Add(floorType);
        }

        #endregion add

        #region sizes and items

        public int SizeLevel() { return LevelArr.Count; }
        public RefLevel GetLevel(int index) { return LevelArr[index]; }

        public int SizeFamInst() { return m_familyInstances.Count; }
        public RefFamilyInstance GetFamInstance(int index) { return m_familyInstances[index]; }

        public int SizeFloor() { return m_floors.Count; }
        public RefFloor GetFloor(int index) { return m_floors[index]; }

        public int SizeWall() { return m_walls.Count; }
        public RefWall GetWall(int index) { return m_walls[index]; }

        public int SizeOpenings() { return m_openings.Count; }
        public RefOpening GetOpening(int index) { return m_openings[index]; }

        public int SizeGroups() { return m_groups.Count; }
        public RefGroup GetGroup(int index) { return m_groups[index]; }

        public int SizeWallType() { return m_wallTypes.Count; }
        public DataWallType GetWallType(int index) { return m_wallTypes[index]; }

        public int SizeFloorType() { return m_floorTypes.Count; }
        public DataFloorType GetFloorType(int index) { return m_floorTypes[index]; }

        #endregion sizes and items

        #region look-ups

        /// <summary>
        /// Index of the wall type with this name, or -1.
        /// </summary>
        public int CheckExistWallType(string name)
        {
            return m_wallTypes.FindIndex(t => t != null && t.name == name);
        }

        /// <summary>
        /// Index of the floor type with this name and foundation flag, or -1.
        /// </summary>
        public int CheckExistFloorType(string name, bool isFundation)
        {
            return m_floorTypes.FindIndex(t => t != null && t.name == name && t.IsFundation == isFundation);
        }

        /// <summary>
        /// The element with this id (level, member, floor, wall, opening or group), or null.
        /// </summary>
        public RefElementBase GetElemFromUnId(UniqueId id)
        {
            RefElementBase found = Find(LevelArr, id);
            if (found == null) found = Find(m_familyInstances, id);
            if (found == null) found = Find(m_floors, id);
            if (found == null) found = Find(m_walls, id);
            if (found == null) found = Find(m_openings, id);
            if (found == null) found = Find(m_groups, id);
            return found;
        }

        public RefFloor GetFloorFromUnId(UniqueId id)
        {
            return Find(m_floors, id);
        }

        public RefWall GetWallFromUnId(UniqueId id)
        {
            return Find(m_walls, id);
        }

        private static T Find<T>(List<T> elements, UniqueId id) where T : RefElementBase
        {
            if (id == null)
                return null;
            foreach (T element in elements)
            {
                if (element != null && element.UnId != null && element.UnId.IsEqual(id))
                    return element;
            }
            return null;
        }

        #endregion look-ups
    }
}
