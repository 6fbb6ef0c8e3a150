using System;
using System.IO;
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;
using Autodesk.Revit.ApplicationServices;
using REX.Common;
using REX.Common.Parameters;
using REX.Common.Data;
using REX.Reinforcement.ReinfAreas.CalculationPoints;

namespace REX.Reinforcement.ReinfAreas
{
    /// <summary>
    /// Class for main REXReinfAreas_
    /// </summary>
    public abstract class REXReinfAreas : IREXReinfAreaSerialization
    {
        #region Fields

        /// <summary>
        /// Static, so one value is shared by every instance of every subclass. Each constructor
        /// resets it to VersionCurrent, and each Load overwrites it.
        /// </summary>
        public static double VersionLoad;

        #endregion Fields

        #region Properties

        #region Private

        /// <summary>
        /// Handles the link to the host element. It calls back into this object through
        /// IREXReinfAreaSerialization to produce and consume the bytes.
        /// </summary>
        private REXReinfAreaParameters Parameters;
        
        #endregion Private

        #region Constants

        /// <summary>
        /// Current version of the stored structure.
        /// </summary>
        public const double VersionCurrent = 1.0;

        #endregion Constants

        #endregion Properties

        #region Constructors

        /// <summary>
        /// Class constructor
        /// </summary>
        /// <param name="App">Revit Application.</param>
        public REXReinfAreas(Autodesk.Revit.ApplicationServices.Application App)
        {
            // Runs before Setup so the shared version is at the current value for this instance.
            VersionLoad = VersionCurrent;
            Parameters = new REXReinfAreaParameters(this);
            // The name delegate is virtual. Subclasses return their own ExtensionName, which
            // identifies their data on the element.
            Parameters.Setup(App, OnGetExtensionName);
        }

        #endregion Constructors

        #region Methods

        #region Protected

        /// <summary>
        /// Implementation of delegate GetExtensionName.
        /// </summary>
        /// <param name="nameContext">Context of method caller.</param>
        /// <returns>Extension name.</returns>
        protected virtual string OnGetExtensionName(REXExtensionNameContext nameContext)
        {
            return string.Empty;
        }

        #endregion Protected

        #region Public

        /// <summary>
        /// This method save structure to the host element.
        /// </summary>
        /// <param name="element">Element which data are written to.</param>
        /// <returns>True if the data are saved, else false.</returns>
        public bool SaveToHost(Element element)
        {
            // Writes the whole payload produced by OnSave to the given element.
            return Parameters.SaveToHost(element, REXSystem.DataOperationType.All, true);
        }

        /// <summary>
        /// This method load structure from the host element.
        /// </summary>
        /// <param name="element">Element which data are read from.</param>
        /// <returns>True if the data are loaded, else false.</returns>
        public bool LoadFromHost(Element element)
        {
            return Parameters.LoadFromHost(element, REXSystem.DataOperationType.All);
        }

        /// <summary>
        /// Save structure into Binary.
        /// </summary>
        /// <param name="Data">Binary writer.</param>
        /// <returns>True if the data are saved, else false.</returns>
        internal virtual bool Save(ref BinaryWriter Data)
        {
            // The version double is written by the base class after the subclass data, so it is
            // the last 8 bytes of the payload.
            Data.Write(VersionCurrent);
            return true;
        }

        /// <summary>
        /// Load structure from Binary.
        /// </summary>
        /// <param name="Data">Binary reader.</param>
        /// <returns>True if the data are loaded, else false.</returns>
        internal virtual bool Load(ref BinaryReader Data)
        {
            // Reads the trailing version. Subclass records are read before this line, using the
            // VersionLoad value that OnLoad took from the same trailing bytes.
            VersionLoad = Data.ReadDouble();
            return true;
        }

        #region ExternalStorage

        /// <summary>
        /// Load structure from Binary.
        /// </summary>
        /// <param name="Data">Binary reader.</param>
        /// <returns>True if the data are loaded, else false.</returns>
        public bool OnLoad(ref BinaryReader Data)
        {
            // Entry point used by the serialization helper. It takes the trailing version first,
            // then dispatches to the subclass override.
            if (Data.BaseStream.CanSeek)
            {
                long start = Data.BaseStream.Position;
                Data.BaseStream.Seek(-sizeof(double), SeekOrigin.End);
                VersionLoad = Data.ReadDouble();
                Data.BaseStream.Position = start;
            }
            return Load(ref Data);
        }

        /// <summary>
        /// Save structure into Binary.
        /// </summary>
        /// <param name="Data">Binary writer.</param>
        /// <returns>True if the data are saved, else false.</returns>
        public bool OnSave(ref BinaryWriter Data)
        {
            return Save(ref Data);
        }

        #endregion ExternalStorage

        #endregion Public

        #endregion Methods
    }

    /// <summary>
    /// Structure for beams.
    /// This structure about reinforcement distance in extension.
    /// </summary>
    public class REXReinfAreasBeam : REXReinfAreas
    {
        #region Constants

        /// <summary>
        /// Extension name.
        /// </summary>
        public const string ExtensionName = "ReinforcementBeamAreas";

        #endregion Constants

        #region Properties

        /// <summary>
        /// Gets or sets ReinfAreaList.
        /// </summary>
        public List<ReinfAreaBeam> ReinfAreasList { get; set; }

        #endregion Properties

        #region Constructor

        /// <summary>
        /// Class constructor
        /// </summary>
        /// <param name="App">Revit Application.</param>
        public REXReinfAreasBeam(Autodesk.Revit.ApplicationServices.Application App)
            : base(App)
        {
            ReinfAreasList = new List<ReinfAreaBeam>();
        }

        #endregion Constructor

        #region Methods

        #region Protected

        /// <summary>
        /// Implementation of delegate GetExtensionName.
        /// </summary>
        /// <param name="nameContext">Context of method caller.</param>
        /// <returns>Extension name.</returns>
        protected override string OnGetExtensionName(REXExtensionNameContext nameContext)
        {
            return ExtensionName;
        }

        #endregion Protected

        #region Internal

        /// <summary>
        /// Save structure into Binary.
        /// </summary>
        /// <param name="Data">Binary writer.</param>
        /// <returns>True if the data are saved, else false.</returns>
        internal override bool Save(ref BinaryWriter Data)
        {
            // Layout is the count, then 24 bytes per beam area, then the 8-byte version from the
            // base class. Example: three areas take 4 + 72 + 8 = 84 bytes.
            Data.Write(ReinfAreasList.Count);
            foreach (ReinfAreaBeam reinfArea in ReinfAreasList)
                reinfArea.Save(ref Data);
            return base.Save(ref Data);
        }

        /// <summary>
        /// Load structure from Binary.
        /// </summary>
        /// <param name="Data">Binary reader.</param>
        /// <returns>True if the data are loaded, else false.</returns>
        internal override bool Load(ref BinaryReader Data)
        {
            // Appends to ReinfAreasList without clearing it. Loading into a list that already has
            // entries keeps them.
            int count = Data.ReadInt32();
            for (int i = 0; i < count; i++) {
                ReinfAreaBeam reinfArea = new ReinfAreaBeam();
                reinfArea.Load(ref Data, VersionLoad);
                ReinfAreasList.Add(reinfArea);
            }

            // The base call must come last to match Save, where the version follows the list.
            return base.Load(ref Data);
        }

        #endregion Internal

        #endregion Methods
    }

    /// <summary>
    /// Structure for columns
    /// </summary>
    public class REXReinfAreaColumn : REXReinfAreas
    {
        #region Constants

        /// <summary>
        /// Extension name.
        /// </summary>
        public const string ExtensionName = "ReinforcementColumnAreas";

        #endregion Constants

        #region Properties

        /// <summary>
        /// Gets or sets ReinfAreaList.
        /// </summary>
        public List<ReinfAreaColumn> ReinfAreasList { get; set; }

        #endregion Properties

        #region Constructor

        /// <summary>
        /// Class constructor
        /// </summary>
        /// <param name="App">Revit Application.</param>
        public REXReinfAreaColumn(Autodesk.Revit.ApplicationServices.Application App)
            : base(App)
        {
            ReinfAreasList = new List<ReinfAreaColumn>();
        }

        #endregion Constructor

        #region Methods

        #region Protected

        /// <summary>
        /// Implementation of delegate GetExtensionName.
        /// </summary>
        /// <param name="nameContext">Context of method caller.</param>
        /// <returns>Extension name.</returns>
        protected override string OnGetExtensionName(REXExtensionNameContext nameContext)
        {
            return ExtensionName;
        }

        #endregion Protected

        #region Internal

        /// <summary>
        /// Save structure into Binary.
        /// </summary>
        /// <param name="Data">Binary writer.</param>
        /// <returns>True if the data are saved, else false.</returns>
        internal override bool Save(ref BinaryWriter Data)
        {
            // Same layout as the beam list: the count, 24 bytes per column area, then the trailing
            // version.
            Data.Write(ReinfAreasList.Count);
            foreach (ReinfAreaColumn reinfArea in ReinfAreasList)
                reinfArea.Save(ref Data);
            return base.Save(ref Data);
        }

        /// <summary>
        /// Load structure from Binary.
        /// </summary>
        /// <param name="Data">Binary reader.</param>
        /// <returns>True if the data are loaded, else false.</returns>
        internal override bool Load(ref BinaryReader Data)
        {
            // Appends to the current list. Items present before the load remain.
            int count = Data.ReadInt32();
            for (int i = 0; i < count; i++)
            {
                ReinfAreaColumn reinfArea = new ReinfAreaColumn();
                reinfArea.Load(ref Data, VersionLoad);
                ReinfAreasList.Add(reinfArea);
            }

            // Consumes the trailing version that Save wrote after the list.
            return base.Load(ref Data);
        }

        #endregion Internal

        #endregion Methods
    }

    /// <summary>
    /// Structure for serialization if FESystem.
    /// </summary>
    public class REXReinfAreaSlab : REXReinfAreas
    {
        #region Constants

        /// <summary>
        /// Extension name.
        /// </summary>
        public const string ExtensionName = "ReinforcementSlabAreas";

        #endregion Constants

        #region Properties

        /// <summary>
        /// Gets or sets the Slab calculation system.
        /// </summary>
        public FESystem Structure { get; set; }

        #endregion Properties

        #region Constructor

        /// <summary>
        /// Class constructor
        /// </summary>
        /// <param name="App">Revit Application.</param>
        public REXReinfAreaSlab(Autodesk.Revit.ApplicationServices.Application App) 
            : base(App)
        {
            Structure = new FESystem();
        }

        #endregion Constructor

        #region Methods

        #region Protected

        /// <summary>
        /// Implementation of delegate GetExtensionName.
        /// </summary>
        /// <param name="nameContext">Context of method caller.</param>
        /// <returns>Extension name.</returns>
        protected override string OnGetExtensionName(REXExtensionNameContext nameContext)
        {
            return ExtensionName;
        }

        #endregion Protected

        #region Internal

        /// <summary>
        /// Save structure into Binary.
        /// </summary>
        /// <param name="Data">Binary writer.</param>
        /// <returns>True if the data are saved, else false.</returns>
        internal override bool Save(ref BinaryWriter Data)
        {
            // The FE sections come first, then the version. Load mirrors this order.
            Structure.Save(ref Data);
            return base.Save(ref Data);
        }

        /// <summary>
        /// Load structure from Binary.
        /// </summary>
        /// <param name="Data">Binary reader.</param>
        /// <returns>True if the data are loaded, else false.</returns>
        internal override bool Load(ref BinaryReader Data)
        {
            // FESystem.Load replaces its maps, so unlike the beam and column lists nothing from
            // before survives.
            Structure.Load(ref Data, VersionLoad);
            return base.Load(ref Data);
        }

        #endregion Internal

        #region MeshResults

        /// <summary>
        /// Adds AX top reinforcement area result value for one node.
        /// </summary>
        /// <param name="nodeId">Node's number.</param>
        /// <param name="value">AX reinforcement area result value.</param>
        public void AddAreaTopAXResult(int nodeId, double value)
        {
            // Stored only when the node already exists in Structure.Nodes; otherwise the value is
            // silently dropped. The same applies to the three methods below.
            Structure.AddMeshResult(nodeId, eResultName.REINF_AX_TOP, value);
        }

        /// <summary>
        /// Adds AY top reinforcement area result value for one node.
        /// </summary>
        /// <param name="nodeId">Node's number.</param>
        /// <param name="value">AY reinforcement area result value.</param>
        public void AddAreaTopAYResult(int nodeId, double value)
        {
            Structure.AddMeshResult(nodeId, eResultName.REINF_AY_TOP, value);
        }

        /// <summary>
        /// Adds AX bottom reinforcement area result value for one node.
        /// </summary>
        /// <param name="nodeId">Node's number.</param>
        /// <param name="value">AX reinforcement area result value.</param>
        public void AddAreaBottomAXResult(int nodeId, double value)
        {
            Structure.AddMeshResult(nodeId, eResultName.REINF_AX_BOTTOM, value);
        }

        /// <summary>
        /// Adds AY bottom reinforcement area result value for one node.
        /// </summary>
        /// <param name="nodeId">Node's number.</param>
        /// <param name="value">AY reinforcement area result value.</param>
        public void AddAreaBottomAYResult(int nodeId, double value)
        {
            Structure.AddMeshResult(nodeId, eResultName.REINF_AY_BOTTOM, value);
        }

        #endregion MeshResults

        #endregion Methods
    }
}
