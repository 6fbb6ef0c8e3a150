/*
 * Carries a column element's name, position, count, add flags and host element IDs. It provides
 * default setup, a binary format that ignores the data version, and an equality test that only
 * checks for null. Load and the SetDefault methods raise a zero Count to 1.
 */
using System;
using System.IO;

using REX.API;
using REX.Common;
using Autodesk.REX.Common;

namespace REX.DReinfColumn
{
    /// <summary>
    /// Класс, описывающий идентификаторы элемента для связи с Revit
    /// </summary>
    public class DataIdent : REXElementData
    {
        // Имя, позиция, кол-во элементов
        public string Name = "";
        public string Position = "";
        public int Count = 0;
        // Режим добавление элемента
        public bool AddElement = false;
        public bool AddReinf = false;
        // Ассоциированный элемент Revit
        public int RevitID = 0;

        /// <summary>
        /// Идентификатор Робота
        /// </summary>
        public int RobotID = 0;

        /// <summary>
        /// Идентификатор АСДа
        /// </summary>
        public int SolradexID = 0;

        public DataIdent()
        {
            Clear();
        }

        public void Clear()
        {
            Name = "";
            Position = "";
            Count = 0;
            AddElement = false;
            AddReinf = false;
            RevitID = 0;

            RobotID = 0;
            SolradexID = 0;
        }

        /// <summary>
        /// Raises a Count below 1, such as 0 or -2, to 1; other fields stay unchanged.
        /// </summary>
        public void SetDefault()
        {
            if (Count < 1)
                Count = 1;
        }

        /// <summary>
        /// For Revit in Metric or US this sets the localized name, a count of 1 and AddElement; for
        /// Revit in other unit systems nothing changes, and for any other host only Count is raised
        /// to at least 1.
        /// </summary>
        public void SetDefault(REXInterfaceType ItfType, REXUnitsSystemType UnitSystem)
        {
            if (ItfType == REXInterfaceType.Revit)
            {
                if (UnitSystem == REXUnitsSystemType.Metric)
                {
                    Name = Resources.Strings.Texts.NameColumn();
                    Count = 1;
                    AddElement = true;
                }
                else if (UnitSystem == REXUnitsSystemType.US)
                {
                    Name = Resources.Strings.Texts.NameColumn();
                    Count = 1;
                    AddElement = true;
                }
            }
            else
            {
                if (Count < 1)
                    Count = 1;
            }
        }

        /// <summary>
        /// The field order here must match Load exactly; BinaryWriter writes the strings
        /// length-prefixed.
        /// </summary>
        public void Save(BinaryWriter Data)
        {
            Data.Write(Name);
            Data.Write(Position);
            Data.Write(Count);
            Data.Write(AddElement);
            Data.Write(AddReinf);
            Data.Write(RevitID);

            Data.Write(RobotID);
            Data.Write(SolradexID);
        }

        /// <summary>
        /// Version is ignored, so every version uses the same layout.
        /// </summary>
        public void Save(BinaryWriter Data,double Version)
        {
            Save(Data);
        }

        public void Load(BinaryReader Data)
        {
            Name = Data.ReadString();
            Position = Data.ReadString();
            Count = Data.ReadInt32();
            // Only exactly 0 is replaced; a negative stored count is kept.
            if (Count == 0)
                Count = 1;
            AddElement = Data.ReadBoolean();
            AddReinf = Data.ReadBoolean();
            RevitID = Data.ReadInt32();

            RobotID = Data.ReadInt32();
            SolradexID = Data.ReadInt32();
        }

        public void Load(BinaryReader Data, double Version)
        {
            Load(Data);
        }

        /// <summary>
        /// Looks only at nullness: any two non-null instances are equal whatever their fields hold,
        /// and two nulls are equal too.
        /// </summary>
        public static bool operator ==(DataIdent cntr1, DataIdent cntr2)
        {
            if ((object)cntr1 != null && (object)cntr2 == null)
                return false;
            if ((object)cntr2 != null && (object)cntr1 == null)
                return false;
            return true;
        }

        public static bool operator !=(DataIdent cntr1, DataIdent cntr2)
        {
            if (cntr1 == cntr2)
                return false;
            return true;
        }
    }
}
