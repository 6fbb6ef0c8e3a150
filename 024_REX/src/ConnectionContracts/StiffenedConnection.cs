/*
 * Describes a stiffened steel connection whose shape comes from a set of part builders made in the
 * constructor, each given this object so it can read the shared connection state. GetSolidList
 * collects their solids into one list, and adds the bolted parts, the front plate and the
 * stiffener only when the matching flags are set. OnLoad and OnSave each handle one block of data,
 * chosen by the Kind field. Kind must therefore hold the wanted block before each call, and a load
 * must use the same Kind and order as the save it reads.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.Revit;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using RevitApi = Autodesk.Revit.DB;
using REX.Common;
using REX.Common.Geometry;


namespace ConnectionContracts
{
    internal class StiffenedConnection : REX.Common.Revit.Steel.Connections.REXRvtSteelConnection<REX.DSteelConnB2CEP.Data,
                                        BoltLibrarySync.RevitConnectionData, StiffenedConnection, ExtensionAccessor.SteelConnectionExtension>
    {
        #region Construction
        /// <summary>
        /// Builds every part builder before anything else runs, so GetSolidList can call them
        /// without null checks, then sets the defaults for serialization, layout and material
        /// names.
        /// </summary>
        public StiffenedConnection(SteelConnections.BeamColumnConnectionFactory fact)
            : base((REX.Common.Revit.Steel.Connections.REXConnectionBaseFactory_RVT<REX.DSteelConnB2CEP.Data,
                   BoltLibrarySync.RevitConnectionData, StiffenedConnection, ExtensionAccessor.SteelConnectionExtension>)fact)
        {
            StiffenerBuilder      = new SteelConnectionModels.BeamConnectionPart(this);
            FrontPlateBuilder     = new ColumnConnection.FrontPlateComponent(this);
            ConnectorBuilder      = new ConnectionPlates.ConnectorComponent(this);
            LowerPlateBuilder     = new ColumnPlates.ColumnPlateComponent(this, false);
            UpperPlateBuilder     = new ColumnPlates.ColumnPlateComponent(this, true);
            UpperFlangeBuilder    = new BracketGeometry.BracketSide(this, true);
            UpperWebBuilder       = new TensionPlates.TensionPlateComponent(this, true);
            LowerFlangeBuilder    = new BracketGeometry.BracketSide(this, false);
            LowerWebBuilder       = new TensionPlates.TensionPlateComponent(this, false);
            BoltBuilder           = new BoltConnection.BoltComponent(this);
            ColumnBuilder         = new StiffenerSolids.ColumnStiffenerSolid(this);
            BeamBuilder           = new ConnectionStiffeners.BeamComponent(this);
            EndPlateBuilder       = new StiffenerComponents.WebStiffenerComponent(this);

            // Starting with Dimensions means a plain save or load handles the two integer settings
            // unless the caller picks another block.
            Kind                  = DataKind.Dimensions;
            UseLegacyLayout       = false;

            //output lists---------------------------------
            FrontPlateIds         = new List<int>();
            // Both lists start empty rather than null, so saving an id list before any ids are
            // collected writes an empty list.
            StiffenerIds          = new List<int>();

            // The material name fields are filled here, so they hold their fixed labels before any
            // caller reads them.
            InitializeMaterialNames();
        }
        #endregion

        #region Properties
        public SteelConnectionModels.BeamConnectionPart StiffenerBuilder;
        public ColumnConnection.FrontPlateComponent FrontPlateBuilder;
        public Autodesk.Revit.DB.FamilyInstance ConnectionInstance;
        public ConnectionPlates.ConnectorComponent ConnectorBuilder;
        public ColumnPlates.ColumnPlateComponent UpperPlateBuilder;
        public ColumnPlates.ColumnPlateComponent LowerPlateBuilder;
        public BracketGeometry.BracketSide UpperFlangeBuilder;
        public BracketGeometry.BracketSide LowerFlangeBuilder;
        public TensionPlates.TensionPlateComponent UpperWebBuilder;
        public TensionPlates.TensionPlateComponent LowerWebBuilder;
        public StiffenerSolids.ColumnStiffenerSolid ColumnBuilder;
        public ConnectionStiffeners.BeamComponent BeamBuilder;
        public StiffenerComponents.WebStiffenerComponent EndPlateBuilder;
        public BoltConnection.BoltComponent BoltBuilder;
        public Autodesk.Revit.DB.Face ContactFace;
        public REXxyz Origin;


        /// <summary>
        /// Each field holds a fixed label set by InitializeMaterialNames; nothing in this class
        /// changes them afterwards.
        /// </summary>
        public string UpperStiffenerMaterial, LowerStiffenerMaterial, VerticalStiffenerMaterial, HorizontalStiffenerMaterial, AdditionalStiffenerMaterial;
        public string FrontPlateMaterial, ColumnBracketUpperMaterial, ColumnBracketLowerMaterial, BracketUpperMaterial, BracketLowerMaterial;
        public string ColumnMaterial, BeamMaterial;
        public bool UseLegacyLayout;
        /// <summary>
        /// These flags decide whether GetSolidList adds the stiffener and front plate solids; both
        /// start false, so those solids are left out until a caller sets them.
        /// </summary>
        public bool HasStiffener, HasFrontPlate;
        /// <summary>
        /// Set when the beam could not be coped and extended to the column; the connection is still
        /// created.
        /// </summary>
        public bool CopeFailed;
        #endregion

        #region Data members
        public List<int> StiffenerIds, FrontPlateIds;
        /// <summary>
        /// These two integers are the whole Dimensions block, written and read with FirstSetting
        /// first.
        /// </summary>
        public int SecondSetting, FirstSetting;

        public DataKind Kind;
        #endregion

        #region Enums
        /// <summary>
        /// Selects which block OnLoad and OnSave handle; Connection has no case in either switch,
        /// so with it both methods touch no data and still return true.
        /// </summary>
        public enum DataKind
        {
            Dimensions = 0, StiffenerIdList = 1, FrontPlateIdList = 2,
            Connection = 3
        };
        #endregion

        #region Methods
        void InitializeMaterialNames()
        {
            UpperStiffenerMaterial = "Material - stiffening upper";
            LowerStiffenerMaterial = "Material - stiffening lower";
            VerticalStiffenerMaterial = "Material - stiffeners vertical";
            HorizontalStiffenerMaterial = "Material - stiffeners horizontal";
            AdditionalStiffenerMaterial = "Material - stiffeners additionals";
            FrontPlateMaterial = "Material - front plate";
            ColumnBracketUpperMaterial = "Material - column bracket upper";
            ColumnBracketLowerMaterial = "Material - column bracket lower";
            BracketUpperMaterial = "Material - bracket upper";
            BracketLowerMaterial = "Material - bracket lower";
            ColumnMaterial = "Material - column";
            BeamMaterial = "Material - beam";
        }
        #endregion

        #region Operation methods
        /// <summary>
        /// Reads only the block chosen by Kind and always reports success; the version argument is
        /// not used, so every version is read the same way.
        /// </summary>
        public override bool OnLoad(ref System.IO.BinaryReader reader, long version)
        {
            switch (Kind)
            {
                case DataKind.Dimensions:
                    // The read order must match OnSave: FirstSetting, then SecondSetting, each as
                    // a 32-bit integer.
                    FirstSetting = reader.ReadInt32();
                    SecondSetting = reader.ReadInt32();
                    break;
                case DataKind.FrontPlateIdList:

                    // The loaded list replaces the current FrontPlateIds object instead of adding
                    // to it.
                    FrontPlateIds = REX.Common.Steel.Connections.REXSerializableObject.LoadIntList(ref reader);

                    break;
                case DataKind.StiffenerIdList:

                    StiffenerIds = REX.Common.Steel.Connections.REXSerializableObject.LoadIntList(ref reader);

                    break;
            }
            return true;
        }

        /// <summary>
        /// Writes only the block chosen by Kind, in the same order OnLoad reads it, and always
        /// returns true.
        /// </summary>
        public override bool OnSave(ref System.IO.BinaryWriter writer, long version)
        {
            switch (Kind)
            {
                case DataKind.Dimensions:
                    writer.Write(FirstSetting);
                    writer.Write(SecondSetting);
                    break;
                case DataKind.FrontPlateIdList:

                    REX.Common.Steel.Connections.REXSerializableObject.SaveIntList(FrontPlateIds, ref writer);

                    break;
                case DataKind.StiffenerIdList:

                    REX.Common.Steel.Connections.REXSerializableObject.SaveIntList(StiffenerIds, ref writer);

                    break;


            }
            return true;
        }
        #endregion

        #region Modification
        /// <summary>
        /// Returns a new list on each call; the bolted parts come first, then the seven solids that
        /// are always present, then the optional front plate and stiffener.
        /// </summary>
        public override List<REX.Common.Geometry.REXSolid> GetSolidList()
        {
            List<REX.Common.Geometry.REXSolid> solids = new List<REX.Common.Geometry.REXSolid>();
            // When the connection is not bolted, the connector, its bolts, the loose bolts and
            // both column plates are all left out.
            if (Data.Global.isBolted)
            {
                // The connector solid is made first because CreateBolts takes it as input to
                // produce the bolts attached to it.
                REX.Common.Geometry.REXSolid connectorSolid = ConnectorBuilder.GetSolid();
                REX.Common.Geometry.REXSolid connectorBoltSolid = BoltBuilder.CreateBolts(connectorSolid);
                REX.Common.Geometry.REXSolid boltSolid = BoltBuilder.GetSolid();

                solids.Add(connectorSolid);
                solids.Add(connectorBoltSolid);
                solids.Add(boltSolid);
                solids.Add(UpperPlateBuilder.GetSolid());
                solids.Add(LowerPlateBuilder.GetSolid());
            }

            solids.Add(LowerFlangeBuilder.GetSolid());
            solids.Add(LowerWebBuilder.GetSolid());
            solids.Add(UpperFlangeBuilder.GetSolid());
            solids.Add(UpperWebBuilder.GetSolid());
            solids.Add(ColumnBuilder.GetSolid());
            solids.Add(BeamBuilder.GetSolid());
            solids.Add(EndPlateBuilder.GetSolid());

            // The front plate and stiffener are added last and only when their flags are set, so
            // the list holds 7 solids at least and 14 at most.
            if (HasFrontPlate)
            {
                solids.Add(FrontPlateBuilder.GetSolid());
            }
            if (HasStiffener)
            {
                solids.Add(StiffenerBuilder.GetSolid());
            }
            return solids;
        }
        #endregion
    }
}
