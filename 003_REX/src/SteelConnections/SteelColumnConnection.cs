/*
 * Groups one column-base connection: it takes the extension and its data, then creates each part
 * object with itself as owner so the parts can reach shared state. Serialization reads or writes a
 * single Int32 chosen by PartKind. PartKind must therefore be set the same way before OnSave and
 * OnLoad, or the stream is read out of step.
 */
using REX.Common.Steel.Connections;

namespace SteelConnections
{
    class SteelColumnConnection : REXSerializableObject
    {
        /// <summary>
        /// Values are 0, 1 and 2; only Extension and Column carry persisted data, and Section
        /// persists nothing.
        /// </summary>
        public enum ConnectionPartKind : int
        {
            Extension = 0,
            Column,
            Section
        }

        public ColumnBaseJoint.ColumnBaseExtension Extension = null;
        public REX.DSteelConnColumnB.Data ColumnData = null;

        public SteelConnections.Columns.ColumnMaterialElement Sections = null;

        /// <summary>
        /// HostInstance, HostFace and Point are not set by the constructor and stay null until a
        /// caller assigns them.
        /// </summary>
        public Autodesk.Revit.DB.FamilyInstance HostInstance = null;
        public Autodesk.Revit.DB.Face HostFace = null;
        public REX.Common.Geometry.REXxyz Point = null;
        public FoundationPlateConnections.FoundationPlate Welds = null;
        public DownPlateElements.DownPlateElement Anchors = null;
        public BasePlateConnections.BasePlateConnection Plates = null;


        public WedgeElements.WedgeConnectElement Stiffeners = null;
        public AnchorBoltModels.AnchorBoltElement Holes = null;
        public AnchorPlateElements.AnchorPlateConnectElement Gussets = null;
        public CleatModels.AnchorWasher Cleats = null;
        public Connections.ColumnBaseAnchors.AnchorBoltElement Angles = null;
        public SteelConnectionStiffeners.RibCollector Ribs = null;
        public StiffenerConnections.StiffenerConnectElement Dimensions = null;
        public PinnedStiffenedConnections.PinnedStiffenedConnection Clearances = null;
        public SimpleStiffenerConnections.SimpleStiffenerConnection Materials = null;
        public TrapezoidConnections.TrapezoidStiffenerConnection Tolerances = null;
        public SteelStiffenerConnections.ColumnBaseStiffener Coatings = null;
        public Connections.ColumnBaseStiffeners.SimpleStiffenerElement Loads = null;
        public PlateConnections.TopPlateElement Checks = null;
        public SteelConnections.ColumnSolids.StiffenedColumnElement Labels = null;
        public SteelAngleConnections.AngleConnector Exports = null;
        public BearingPlateElements.BearingPlateElement Notes = null;
        public BearingConnections.BearingConnectElement Records = null;

        /// <summary>
        /// ColumnCount is persisted only in Column mode and ExtensionIndex only in Extension mode;
        /// in any other mode each keeps its current value across a load.
        /// </summary>
        public int ColumnCount = 0;
        public int ExtensionIndex;

        public ConnectionPartKind PartKind;

        /// <summary>
        /// Starts false, and no method of this class changes it.
        /// </summary>
        public bool IsModified = false;

        /// <summary>
        /// Ext must not be null, because its ThisData is read first. Each part receives this
        /// instance before all parts exist, so a part constructor that reaches into sibling fields
        /// sees null for those created after it.
        /// </summary>
        public SteelColumnConnection(ColumnBaseJoint.ColumnBaseExtension Ext)
        {
            Extension = Ext;
            ColumnData = Ext.ThisData;
            Sections = new SteelConnections.Columns.ColumnMaterialElement(this);
            Welds = new FoundationPlateConnections.FoundationPlate(this);
            Anchors = new DownPlateElements.DownPlateElement(this);
            Plates = new BasePlateConnections.BasePlateConnection(this);


            Stiffeners = new WedgeElements.WedgeConnectElement(this);
            Holes = new AnchorBoltModels.AnchorBoltElement(this);
            Gussets = new AnchorPlateElements.AnchorPlateConnectElement(this);
            Cleats = new CleatModels.AnchorWasher(this);
            Angles = new Connections.ColumnBaseAnchors.AnchorBoltElement(this);
            Ribs = new SteelConnectionStiffeners.RibCollector(this);
            Dimensions = new StiffenerConnections.StiffenerConnectElement(this);
            Clearances = new PinnedStiffenedConnections.PinnedStiffenedConnection(this);
            Materials = new SimpleStiffenerConnections.SimpleStiffenerConnection(this);
            Tolerances = new TrapezoidConnections.TrapezoidStiffenerConnection(this);
            Coatings = new SteelStiffenerConnections.ColumnBaseStiffener(this);
            Loads = new Connections.ColumnBaseStiffeners.SimpleStiffenerElement(this);
            Checks = new PlateConnections.TopPlateElement(this);
            Labels = new SteelConnections.ColumnSolids.StiffenedColumnElement(this);
            Exports = new SteelAngleConnections.AngleConnector(this);
            Notes = new BearingPlateElements.BearingPlateElement(this);
            Records = new BearingConnections.BearingConnectElement(this);
        }

        /// <summary>
        /// For example, with PartKind set to Column the reader consumes four bytes into
        /// ColumnCount, while with Section nothing is read; the version argument is ignored and the
        /// result is always true.
        /// </summary>
        public override bool OnLoad(ref System.IO.BinaryReader reader, long version)
        {
            switch (PartKind)
            {
                case ConnectionPartKind.Extension:
                    ExtensionIndex = reader.ReadInt32();
                    break;
                case ConnectionPartKind.Column:
                    ColumnCount = reader.ReadInt32();
                    break;
            }
            return true;
        }

        public override bool OnSave(ref System.IO.BinaryWriter writer, long version)
        {
            // Mirrors OnLoad: the same PartKind selects which Int32 is written, so the two switch
            // statements must keep the same cases.
            switch (PartKind)
            {
                case ConnectionPartKind.Extension:
                    writer.Write(ExtensionIndex);
                    break;
                case ConnectionPartKind.Column:
                    writer.Write(ColumnCount);
                    break;
            }
            return true;
        }
    }
}
