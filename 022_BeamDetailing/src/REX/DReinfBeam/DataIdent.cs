// .NET
using System;
using System.IO;
// revit
using Autodesk.Revit.UI;
// other
using Autodesk.REX.Common;
using REX.API;
using REX.Common;
using REX.DReinfBeam.Resources.Strings;

namespace REX.DReinfBeam
{
    /// <summary>
    /// Holds the identification and creation flags of a beam and is stored in binary next to the
    /// geometry.
    /// </summary>
    public class DataIdent : REXElementData
    {
        /// <summary>
        /// Name.
        /// </summary>
        public string Name;        
        
        /// <summary>
        /// Position.
        /// </summary>
        public string Position;

        /// <summary>
        /// Number of rods.
        /// </summary>
        public int Count;

        /// <summary>
        /// Create element.
        /// </summary>
        public bool AddElement;

        /// <summary>
        /// Create reinforcement.
        /// </summary>
        public bool AddReinf;

        /// <summary>
        /// Add Pulled reinforcement.
        /// </summary>
        public bool AddPulledReinf;
        
        /// <summary>
        /// Revit ID.
        /// </summary>
        public int RevitID;

        /// <summary>
        /// Robot ID.
        /// </summary>
        public int RobotID;

        /// <summary>
        /// SOLRADEX ID.
        /// </summary>
        public int SolradexID;

        /// <summary>
        /// Default constructor for class DataIdent.
        /// </summary>
        public DataIdent()
        {
            // initialize class
            Clear();
        }
        /// <summary>
        /// Sets default input data.
        /// </summary>
        public void Clear()
        {
            // reset values
            Name = "";
            Position = "";
            Count = 0;
            AddElement = false;
            AddReinf = false;
            AddPulledReinf = false;
            RevitID = 0;
            RobotID = 0;
            SolradexID = 0;
        }
        /// <summary>
        /// Sets default input data for container.
        /// </summary>
        public void SetDefault()
        {
            // A count below 1 is raised to 1, so a container with a valid count keeps it.
            if (Count < 1)
                Count = 1;
        }
        /// <summary>
        /// Sets default input data for container.
        /// </summary>
        /// <param name="ItfType">Interface type</param>
        /// <param name="UnitSystem">Units system to be set</param>
        public void SetDefault(REXInterfaceType ItfType, REXUnitsSystemType UnitSystem)
        {
            // defaults in the detailing host only (its handler is the one caller, with the host's type)
            if (ItfType == REXInterfaceType.SOLRADEX)
            {
                // units
                if (UnitSystem == REXUnitsSystemType.METRIC)
                {
                    // The metric and imperial branches set identical values, and none of them
                    // depend on units.
                    Name = Texts.NameBeam();
                    Count = 1;
                    AddElement = true;
                    AddReinf = true;
                }
                else if (UnitSystem == REXUnitsSystemType.IMPERIAL)
                {
                    Name = Texts.NameBeam();
                    Count = 1;
                    AddElement = true;
                    AddReinf = true;
                }
            }
            // common sanity
            else
            {
                // Outside Revit only the count is normalised, and the other fields keep their
                // values.
                if (Count < 1)
                    Count = 1;
            }
        }
        /// <summary>
        /// Save container data to stream.
        /// </summary>
        /// <param name="Data">Stream for saving paramter data</param>
        public void Save(System.IO.BinaryWriter Data)
        {
            // save values
            Data.Write(Name);
            // The field order here must match Load exactly, since the binary stream carries no
            // field tags.
            Data.Write(Position);
            Data.Write(Count);
            Data.Write(AddElement);
            Data.Write(AddReinf);
            Data.Write(AddPulledReinf);
            Data.Write(RevitID);
            Data.Write(RobotID);
            Data.Write(SolradexID);
        }
        /// <summary>
        /// Save container data to stream.
        /// </summary>
        /// <param name="Data">Stream for saving paramter data</param>
        /// <param name="Version">Version</param>
        public void Save(System.IO.BinaryWriter Data,
            double Version)
        {
            // save
            Save(Data);
        }
        /// <summary>
        /// Load container data from stream.
        /// </summary>
        /// <param name="Data">Stream for reading paramter data</param>
        public void Load(System.IO.BinaryReader Data)
        {
            // load values
            Name = Data.ReadString();
            Position = Data.ReadString();
            Count = Data.ReadInt32();

            // Only an exact zero is replaced with 1, so a negative count read from the stream is
            // kept as is.
            if (Count == 0) 
                Count = 1;

            AddElement = Data.ReadBoolean();
            AddReinf = Data.ReadBoolean();
            AddPulledReinf = Data.ReadBoolean();
            RevitID = Data.ReadInt32();
            RobotID = Data.ReadInt32();
            SolradexID = Data.ReadInt32();
        }
        /// <summary>
        /// Load container data from stream.
        /// </summary>
        /// <param name="Data">Stream for reading paramter data</param>
        /// <param name="Version">Version</param>
        public void Load(System.IO.BinaryReader Data,
            double Version)
        {
            // load
            Load(Data);
        }
        /// <summary>
        /// Comparison of two DataIdent.
        /// </summary>
        /// <param name="cntr1">First DataIdent container for comparison</param>
        /// <param name="cntr2">Second DataIdent container for comparison</param>
        public static bool operator ==(DataIdent cntr1, DataIdent cntr2)
        {
            // is null
            if ((object)cntr1 != null && (object)cntr2 == null) return false;
            if ((object)cntr2 != null && (object)cntr1 == null) return false;

            if ((object)cntr1 == null) return true;

            // the same
            return cntr1.Name == cntr2.Name &&
                cntr1.Position == cntr2.Position &&
                cntr1.Count == cntr2.Count &&
                cntr1.AddElement == cntr2.AddElement &&
                cntr1.AddReinf == cntr2.AddReinf &&
                cntr1.AddPulledReinf == cntr2.AddPulledReinf &&
                cntr1.RevitID == cntr2.RevitID &&
                cntr1.RobotID == cntr2.RobotID &&
                cntr1.SolradexID == cntr2.SolradexID;
        }
        /// <summary>
        /// Comparison of two DataIdent.
        /// </summary>
        /// <param name="cntr1">First DataIdent container for comparison</param>
        /// <param name="cntr2">Second DataIdent container for comparison</param>
        /// <returns>DataIdent comparison result</returns>
        public static bool operator !=(DataIdent cntr1, DataIdent cntr2)
        {
            // not identical
            if (cntr1 == cntr2) return false;
            // This delegates to ==, so != is true whenever the two containers differ.
            return true;
        }
    }
}
