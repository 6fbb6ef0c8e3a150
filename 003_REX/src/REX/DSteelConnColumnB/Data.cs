/*
 * Holds every input parameter of a steel column base connection and moves the values between
 * binary streams, a content converter and other instances of this class. Each parameter group is a
 * nested serializable class. Data.OnSave and Data.OnLoad walk the groups in one fixed order. Most
 * groups give their plain fields to the base class through a list of member names and handle only
 * enums, nested sections and content names themselves. Library names of materials, bolts and
 * sections travel in each group's ContentList under the shared key constants.
 * ConvertContent2Context turns them into context names and checks them against the Global
 * availability lists.
 */
namespace REX.DSteelConnColumnB
{
    using REX.Common.Steel.Connections;
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.IO;
    using Autodesk.REX.Common;
    using REX.Common;
    using REX.Common.Robot.Tools;
    using REX.Common.Geometry;
    using REX.API.Steel;

    /// <summary>
    /// Overrides the hooks of REXConnectionData&lt;Data&gt;. Mode, VersionCurrent, VersionLoaded,
    /// SourceContext and ThisExtension are inherited from that base and are not declared here.
    /// </summary>
    public class Data : REXConnectionData<Data>
    {
        // References on DB
        internal const string DiameterNameKey = "diameter name";
        internal const string ClassNameKey = "class name";
        internal const string MaterialNameKey = "material name";
        internal const string SectionMaterialNameKey = "section material name";
        internal const string SectionNameKey = "section name";

        // Enums
        public enum ESerializeContext
        {
            /// <summary>
            /// The values act as bit flags: OnSave and OnLoad each test them with a bitwise AND. A
            /// context of 3 would select both the connection groups and the additional block, while
            /// 1 or 2 selects only one part.
            /// </summary>
            CONNECTION = 1,
            ADDITIONAL = 2,
        }

        // Parameters
        //major number of params groups
        public int GeomGroupsCount;
        //Global parameters
        public GlobalParams Global;
        //Column parameters
        public SectionParams Column;
        /// <summary>
        /// General content name of the column material. It is the first value written in the
        /// connection part of a stream. ConvertContent2Context converts it into
        /// Column.materialName, and ConvertContent2General refills it from that field.
        /// </summary>
        public string ColumnSectionContent = "default";
        //Section Shape
        public SectionShapeTypeParams SectionShapeType;
        //Base stiffeners parameters
        public BaseStiffTypesParams BaseStiffTypes;
        //Plates parameters
        public PlatesParams Plates;
        //Stiffeners parameters
        public StiffenersParams Stiffeners;
        //Foot parameters
        public FootParams Foot;
        //Bearing plates parameters
        public BearingParams Bearing;
        //Welds parameters
        public WeldsParams Welds;
        //Anchors parameters
        public AnchorParams Anchors;
        //Wedge parameters
        public WedgeParams Wedge;
        // EC3-2 params
        public ParamsEC32 EC32Params;
        // PN90 params
        public ParamsPN90 PN90Params;
        // CM66 params
        public ParamsCM66 CM66Params;
        //Angles parameters
        public AnglesParams Angles;
        //Connection type parameters
        public ConnectionTypeParams ConnectionType;

        /// <summary>
        /// Optional extra block. OnSave writes it after the connection groups only when
        /// SerializeContext includes ADDITIONAL and this field is not null. ActualizeParameters
        /// takes it over by reference from the reference instance.
        /// </summary>
        public REXSerializableObject AdditionalParameters;


        /// <summary>
        /// Selects which parts OnSave and OnLoad handle. Both methods reset it to CONNECTION in
        /// Local mode, so another value only takes effect in other modes.
        /// </summary>
        public ESerializeContext SerializeContext;

        /// <summary>
        /// Extension given to the constructor. It is kept so the copy constructor can build its new
        /// instance against the same extension.
        /// </summary>
        REXExtension extension;


        public Data(REXExtension Ext)
            : base(Ext)
        {
            SetExtension(Ext);
            // Stored streams carry this version. WedgeParams writes profType only for versions
            // above 1, and the foot group is in the stream from version 3.
            VersionCurrent = 3;
            // CONNECTION is the starting context, so a freshly built instance serializes only the
            // parameter groups unless a caller changes it.
            SerializeContext = ESerializeContext.CONNECTION;
            // Every group is created here, before OnSetDefaults or a load can run, because both of
            // those dereference each group without a null check.
            Global = new GlobalParams();
            SectionShapeType = new SectionShapeTypeParams();
            Column = new SectionParams();
            Plates = new PlatesParams();
            BaseStiffTypes = new BaseStiffTypesParams();
            Stiffeners = new StiffenersParams();
            Anchors = new AnchorParams();
            Foot = new FootParams();
            Bearing = new BearingParams();
            Welds = new WeldsParams();
            Wedge = new WedgeParams();
            CM66Params = new ParamsCM66();
            PN90Params = new ParamsPN90();
            EC32Params = new ParamsEC32();
            ConnectionType = new ConnectionTypeParams();
            Angles = new AnglesParams();
        }

        /// <summary>
        /// Builds a deep copy by a round trip through serialization. The source is saved to a
        /// string, and the string is read back into this freshly built instance. Local mode makes
        /// OnSave and OnLoad force the CONNECTION context, so AdditionalParameters is not copied.
        /// Afterwards the copy shares no group objects with the source, unlike after
        /// ActualizeParameters.
        /// </summary>
        public Data(Data d):this(d.GetExtension())
        {
            // copy data throught the serialization
            BinaryWriter W = REXSerialization.CreateBinaryWriter();
            // The same DataMode.Local is used for the save and for the load below, so the written
            // and the read layouts match.
            d.Save(ref W, DataMode.Local);
            string[] ss = new string[1];
            // The one-element array is passed by ref to receive the serialized text, and a reader
            // is then created over that same array.
            REXSerialization.SaveToString(ref ss, W);
            BinaryReader R = REXSerialization.CreateBinaryReader(ref ss);
            this.Load(ref R, DataMode.Local);
        }


        private void SetExtension(REXExtension value)
        {
            this.extension = value;
        }
        internal REXExtension GetExtension()
        {
            return this.extension;
        }
        /// <summary>
        /// Fills the groups with starting values for a new connection. Names become "default".
        /// Plate, stiffener, foot, bearing, weld and wedge sizes become zero, and the code-specific
        /// coefficients get fixed values. UnitsSystem is not consulted, so every number is the same
        /// under any unit system.
        /// </summary>
        protected override void OnSetDefaults(REXUnitsSystemType UnitsSystem)
        {
            string MatDefault = "default";
            Global.defComponentMaterialName = MatDefault;
            // Only slot 0 of each availability list is written, so each list must have at least
            // one element; the one-element arrays that GlobalParams creates meet this. While a
            // list holds only "default", SetUsedItemInAvailableList maps any other name back to
            // "default". For example, a material named S355 checked against it becomes "default".
            Global.availableMaterials[0] = MatDefault;
    	    Global.availableConcrets[0] = MatDefault;
            Global.availableBoltDiameters[0] = MatDefault;
            Global.availableBoltsClasses[0] = MatDefault;
            Global.availableAnchorBoltDiameters[0] = MatDefault;
            Global.availableAnchorBoltsClasses[0] = MatDefault;

            SectionShapeType.sectionShapeType = SectionShapeTypeParams.SectionShapeType.I;

            Column.materialName = MatDefault;

            Plates.Up.materialName = MatDefault;
            Plates.Up.length = 0.00;
            Plates.Up.width = 0.00;
            Plates.Up.thick = 0.00;

            Plates.Down.materialName = MatDefault;
            Plates.Down.length = 0.00;
            Plates.Down.width = 0.00;
            Plates.Down.thick = 0.00;

            Plates.Base.materialName = MatDefault;
            Plates.Base.length = 0.00;
            Plates.Base.width = 0.00;
            Plates.Base.thick = 0.00;
            Plates.isBasePlate = false;

            BaseStiffTypes.pinnCompl = BaseStiffTypesParams.PinnCompls.none;
            BaseStiffTypes.isUpperPlate = false;
            BaseStiffTypes.stiffType = BaseStiffTypesParams.StiffTypes.none;

            Stiffeners.simpleStiff.subType = StiffParams.SubTypes.Variant0;
            Stiffeners.simpleStiff.height = 0.00;
            Stiffeners.simpleStiff.length = 0.00;
            Stiffeners.simpleStiff.thick = 0.00;
            Stiffeners.simpleStiff.width = 0.00;
            Stiffeners.simpleStiff.cutHorizontal = 0.00;
            Stiffeners.simpleStiff.cutVertical = 0.00;

            Stiffeners.trapezoidStiff.subType = StiffParams.SubTypes.Variant0;
            Stiffeners.trapezoidStiff.height = 0.00;
            Stiffeners.trapezoidStiff.length = 0.00;
            Stiffeners.trapezoidStiff.thick = 0.00;
            Stiffeners.trapezoidStiff.width = 0.00;
            Stiffeners.trapezoidStiff.cutHorizontal = 0.00;
            Stiffeners.trapezoidStiff.cutVertical = 0.00;

            Stiffeners.complexStiff.height = 0.00;
            Stiffeners.complexStiff.length = 0.00;
            Stiffeners.complexStiff.thickStiff = 0.00;
            Stiffeners.complexStiff.thickPlateHor = 0.00;

            Stiffeners.pinnComplStiff.length = 0.00;
            Stiffeners.pinnComplStiff.width = 0.00;
            Stiffeners.pinnComplStiff.thick = 0.00;
            Stiffeners.pinnComplStiff.thickHoriz = 0.00;

            // The anchor plate is the only plate group that starts with non-zero sizes (0.1, 0.1
            // and 0.01), but its exist flag starts as false.
            Anchors.AnchorPlate.exist = false;
            Anchors.AnchorPlate.length = 0.1;
            Anchors.AnchorPlate.width = 0.1;
            Anchors.AnchorPlate.thick = 0.01;
            Anchors.AnchorPlate.materialName = MatDefault;

            Anchors.Bolts.className = MatDefault;
            Anchors.Bolts.diameterName = MatDefault;

            Anchors.Washer.materialName = MatDefault;
            Anchors.Bolts.materialName = MatDefault;

            Foot.materialName = MatDefault;
            Foot.length = 0.00;
            Foot.width = 0.00;
            Foot.height = 0.00;
            Foot.tg = 0.00;

            Bearing.length = 0.00;
            Bearing.width = 0.00;
            Bearing.thick = 0.00;
            Bearing.materialName = MatDefault;

            Bearing.Plate.length = 0.00;
            Bearing.Plate.width = 0.00;
            Bearing.Plate.thick = 0.00;
            Bearing.Plate.materialName = MatDefault;

            Bearing.limitBearingThick = 0.00;

            Welds.aPlate = 0.00;
            Welds.aWedge = 0.00;
            Welds.aWasher = 0.00;
            Welds.aStiff = 0.00;
            Welds.aBearn = 0.00;
            Welds.aPlates = 0.00;
            Welds.isPlatesWeld = false;

            Wedge.type = WedgeParams.Types.prof;
            Wedge.height = 0.00;
            Wedge.length = 0.00;
            Wedge.width = 0.00;
            Wedge.thick = 0.00;

            // CM66 starts with automatic steel-concrete coefficient selection. The manual
            // coefficient of 1.00 is still stored, because ParamsCM66 always serializes it.
            CM66Params.coeffPunchMethod = ParamsCM66.CoeffPunchMethods.lescouarch;
            CM66Params.steelConcrCoeffType = ParamsCM66.SteelConcrCoeffType.auto;
            CM66Params.manualSteelConcrCoeff = 1.00;

            PN90Params.calcModel = ParamsPN90.CalcModels.elastic;
            PN90Params.columnEndType = ParamsPN90.ColumnEndTypes.noFrez;

            // EC3 starts with a non-sway frame, uncracked concrete, a column length of 5.00, a
            // friction coefficient of 1.00 and a beta coefficient of 0.85.
            EC32Params.frameType = ParamsEC32.FrameTypes.noSway;
            EC32Params.concreteType = ParamsEC32.ConcreteTypes.noCracked;
            EC32Params.columnLength = 5.00;
            EC32Params.charactResist = 0.00;
            EC32Params.frictionCoeff = 1.00;
            EC32Params.betaCoeff = 0.85;

            // The angle index fields are reset to 0 together with the name fields set to
            // "default", and the angle count n starts at 0.
            Angles.class_idx = 0;
            Angles.className = MatDefault;
            Angles.diam = MatDefault;
            Angles.diam_idx = 0;
            Angles.diameter = 0.00;
            Angles.l = 0.00;
            Angles.a = 0.00;
            Angles.e = 0.00;
            Angles.n = 0;
            Angles.materalName = MatDefault;
            Angles.material_idx = 0;
        }


        /// <summary>
        /// Writes the column content name and section, then every parameter group, in the fixed
        /// order that OnLoad reads. A new or reordered group must change both methods in the same
        /// way. If older streams must stay readable, the change also needs a version check in
        /// OnLoad, as Foot has. The return value is true only if every group that ran reported
        /// success.
        /// </summary>
        protected override bool OnSave(ref BinaryWriter Data)
        {
            // Local mode, which the copy constructor uses, always writes only the connection
            // groups, whatever context was set before.
            if (Mode == DataMode.Local)
                SerializeContext = ESerializeContext.CONNECTION;

            bool b = true;
            if ((SerializeContext & ESerializeContext.CONNECTION) != 0)
            {
                // The content name and the column section sit outside the && chain. They are
                // always written when CONNECTION is selected, and their writers return no status.
                Data.Write(ColumnSectionContent);

                SaveSectionParams(ref Column, ref Data, VersionCurrent);

                // The && chain short-circuits: the first group whose OnSave returns false stops
                // it, later groups are not written, and b becomes false. A false result therefore
                // means an incomplete stream. Foot is last, so OnLoad can skip it for versions
                // below 3 without shifting any earlier group.
                b &= ((REXSerializableObject)(Global)).OnSave(ref Data, VersionCurrent)
                    && ((REXSerializableObject)(SectionShapeType)).OnSave(ref Data, VersionCurrent)
                    && ((REXSerializableObject)(BaseStiffTypes)).OnSave(ref Data, VersionCurrent)
                    && ((REXSerializableObject)(Plates)).OnSave(ref Data, VersionCurrent)
                    && ((REXSerializableObject)(Stiffeners)).OnSave(ref Data, VersionCurrent)
                    && ((REXSerializableObject)(Bearing)).OnSave(ref Data, VersionCurrent)
                    && ((REXSerializableObject)(Welds)).OnSave(ref Data, VersionCurrent)

                    && ((REXSerializableObject)(Anchors)).OnSave(ref Data, VersionCurrent)
                    && ((REXSerializableObject)(Wedge)).OnSave(ref Data, VersionCurrent)
                    && ((REXSerializableObject)(EC32Params)).OnSave(ref Data, VersionCurrent)
                    && ((REXSerializableObject)(PN90Params)).OnSave(ref Data, VersionCurrent)
                    && ((REXSerializableObject)(CM66Params)).OnSave(ref Data, VersionCurrent)
                    && ((REXSerializableObject)(Angles)).OnSave(ref Data, VersionCurrent)
                    && ((REXSerializableObject)(ConnectionType)).OnSave(ref Data, VersionCurrent)
                    && ((REXSerializableObject)(Foot)).OnSave(ref Data, VersionCurrent);
            }
            // With a null AdditionalParameters nothing more is written, and the result stays as
            // the connection part left it.
            if ((SerializeContext & ESerializeContext.ADDITIONAL) != 0 && AdditionalParameters != null)
                b &= AdditionalParameters.OnSave(ref Data, VersionCurrent);

            return b;
        }

        /// <summary>
        /// Reads the stream in the same order OnSave wrote it. The nested groups receive
        /// VersionLoaded, the version of the stream, rather than VersionCurrent. This lets groups
        /// such as WedgeParams and the Foot check branch on how the data was written.
        /// </summary>
        protected override bool OnLoad(ref BinaryReader Data)
        {
            if (Mode == DataMode.Local)
                SerializeContext = ESerializeContext.CONNECTION;

            bool b = true;
            if ((SerializeContext & ESerializeContext.CONNECTION) != 0)
            {
                ColumnSectionContent = Data.ReadString();

                // LoadSectionParams reports no failure. A stream that ends early shows up as an
                // EndOfStreamException thrown by the BinaryReader.
                LoadSectionParams(ref Column, ref Data, VersionLoaded);
                // The order matches OnSave group for group. For VersionLoaded below 3, the ||
                // short-circuits before Foot.OnLoad, counts as success, and leaves Foot as it was
                // before the load. For example, the connection part of a version 2 stream ends
                // after ConnectionType.
                b &= ((REXSerializableObject)(Global)).OnLoad(ref Data, VersionLoaded)
                    && ((REXSerializableObject)(SectionShapeType)).OnLoad(ref Data, VersionLoaded)
                    && ((REXSerializableObject)(BaseStiffTypes)).OnLoad(ref Data, VersionLoaded)
                    && ((REXSerializableObject)(Plates)).OnLoad(ref Data, VersionLoaded)
                    && ((REXSerializableObject)(Stiffeners)).OnLoad(ref Data, VersionLoaded)
                    && ((REXSerializableObject)(Bearing)).OnLoad(ref Data, VersionLoaded)
                    && ((REXSerializableObject)(Welds)).OnLoad(ref Data, VersionLoaded)

                    && ((REXSerializableObject)(Anchors)).OnLoad(ref Data, VersionLoaded)
                    && ((REXSerializableObject)(Wedge)).OnLoad(ref Data, VersionLoaded)
                    && ((REXSerializableObject)(EC32Params)).OnLoad(ref Data, VersionLoaded)
                    && ((REXSerializableObject)(PN90Params)).OnLoad(ref Data, VersionLoaded)
                    && ((REXSerializableObject)(CM66Params)).OnLoad(ref Data, VersionLoaded)
                    && ((REXSerializableObject)(Angles)).OnLoad(ref Data, VersionLoaded)
                    && ((REXSerializableObject)(ConnectionType)).OnLoad(ref Data, VersionLoaded)
                    && (VersionLoaded < 3 || ((REXSerializableObject)(Foot)).OnLoad(ref Data, VersionLoaded));
            }

            // Unlike OnSave, this step has no null check, so AdditionalParameters must be assigned
            // before a load with the ADDITIONAL flag. Its result is not folded into b, so the
            // returned value covers only the connection part.
            if ((SerializeContext & ESerializeContext.ADDITIONAL) != 0)
                AdditionalParameters.OnLoad(ref Data, VersionLoaded);

            return b;
        }

        //------------------------------------------
        //  section params
        //------------------------------------------
        public static void SaveSectionParams(ref SectionParams sectParams, ref BinaryWriter Data, long Version)
        {
            // Writes the family name, name and material name as strings, then type and shapeType,
            // then the dimensions, in the order LoadSectionParams reads. A null name is written as
            // "default", because BinaryWriter.Write(string) throws on null. After a round trip, a
            // null name therefore comes back as "default".
            if (sectParams.familyName == null)
                Data.Write("default");
            else
                Data.Write(sectParams.familyName);

            if (sectParams.name == null)
                Data.Write("default");
            else
                Data.Write(sectParams.name);


            if (sectParams.materialName == null)
                Data.Write("default");
            else
                Data.Write(sectParams.materialName);

            // LoadSectionParams reads both values back with ReadInt32, so each must take exactly
            // four bytes in the stream.
            Data.Write(sectParams.type);
            Data.Write(sectParams.shapeType);

            SaveSectionDim(ref sectParams.Dimens, ref Data, Version);
        }

        /// <summary>
        /// Reads the layout of SaveSectionParams back without checks. A "default" written for a
        /// null name is restored as the string "default", not as null.
        /// </summary>
        public static void LoadSectionParams(ref SectionParams sectParams, ref BinaryReader Data, long Version)
        {
            sectParams.familyName = Data.ReadString();

            sectParams.name = Data.ReadString();

            sectParams.materialName = Data.ReadString();

            sectParams.type = Data.ReadInt32();
            sectParams.shapeType = Data.ReadInt32();

            LoadSectionDim(ref sectParams.Dimens, ref Data, Version);
        }

        /// <summary>
        /// Writes thirteen dimensions as doubles in a fixed order that LoadSectionDim repeats.
        /// Version is accepted but does not change the layout, so a new dimension would need the
        /// same position in both methods.
        /// </summary>
        public static void SaveSectionDim(ref REXSectionDimens sectParams, ref BinaryWriter Data, long Version)
        {
            Data.Write(sectParams.b);
            Data.Write(sectParams.b2);
            Data.Write(sectParams.bf);
            Data.Write(sectParams.bf2);
            Data.Write(sectParams.h);
            Data.Write(sectParams.tf);
            Data.Write(sectParams.tf2);
            Data.Write(sectParams.tw);
            Data.Write(sectParams.rad);
            Data.Write(sectParams.r);
            Data.Write(sectParams.r2);
            Data.Write(sectParams.hadd);
            Data.Write(sectParams.hadd2);
        }

        /// <summary>
        /// Reads the thirteen doubles in the same order SaveSectionDim writes them. A mismatch in
        /// order would silently swap values, because every entry is a double of the same size.
        /// </summary>
        public static void LoadSectionDim(ref REXSectionDimens sectParams, ref BinaryReader Data, long Version)
        {
            sectParams.b = Data.ReadDouble();
            sectParams.b2 = Data.ReadDouble();
            sectParams.bf = Data.ReadDouble();
            sectParams.bf2 = Data.ReadDouble();
            sectParams.h = Data.ReadDouble();
            sectParams.tf = Data.ReadDouble();
            sectParams.tf2 = Data.ReadDouble();
            sectParams.tw = Data.ReadDouble();
            sectParams.rad = Data.ReadDouble();
            sectParams.r = Data.ReadDouble();
            sectParams.r2 = Data.ReadDouble();
            sectParams.hadd = Data.ReadDouble();
            sectParams.hadd2 = Data.ReadDouble();
        }

        
        /// <summary>
        /// Tells whether the given instance has the same column geometry as this one, and stops at
        /// the first difference. The column type must match exactly. Then bf, h, rad, tf, tw, b, r
        /// and w are each compared with REXGeomUtilityBase.IsEqual. Other column dimensions, such
        /// as b2, tf2 and hadd, and all the non-column groups take no part in the result.
        /// </summary>
        public override bool IfGeometryFit(Data m_DataRefCurrent)
        {
            // The type is compared as an exact value, before any of the dimension comparisons.
            if (m_DataRefCurrent.Column.type != this.Column.type)
                return false;
            if (!REXGeomUtilityBase.IsEqual(m_DataRefCurrent.Column.Dimens.bf, this.Column.Dimens.bf))
                return false;
            if (!REXGeomUtilityBase.IsEqual(m_DataRefCurrent.Column.Dimens.h, this.Column.Dimens.h))
                return false;
            if (!REXGeomUtilityBase.IsEqual(m_DataRefCurrent.Column.Dimens.rad, this.Column.Dimens.rad))
                return false;
            if (!REXGeomUtilityBase.IsEqual(m_DataRefCurrent.Column.Dimens.tf, this.Column.Dimens.tf))
                return false;
            if (!REXGeomUtilityBase.IsEqual(m_DataRefCurrent.Column.Dimens.tw, this.Column.Dimens.tw))
                return false;

            if (!REXGeomUtilityBase.IsEqual(m_DataRefCurrent.Column.Dimens.b, this.Column.Dimens.b))
                return false;
            if (!REXGeomUtilityBase.IsEqual(m_DataRefCurrent.Column.Dimens.r, this.Column.Dimens.r))
                return false;
            if (!REXGeomUtilityBase.IsEqual(m_DataRefCurrent.Column.Dimens.w, this.Column.Dimens.w))
                return false;

            return true;
        }

        /// <summary>
        /// Takes over the parameter groups of m_DataRef by reference, not by copy. After the call
        /// both instances point at the same group objects, so an edit through either one shows in
        /// both. Global, Column, SectionShapeType, Foot and ColumnSectionContent are not taken, so
        /// this instance keeps its own column, availability lists and foot.
        /// </summary>
        public override void ActualizeParameters(Data m_DataRef)
        {
            this.AdditionalParameters = m_DataRef.AdditionalParameters;
            this.Anchors = m_DataRef.Anchors;
            this.Angles = m_DataRef.Angles;
            this.BaseStiffTypes = m_DataRef.BaseStiffTypes;
            this.Bearing = m_DataRef.Bearing;
            this.CM66Params = m_DataRef.CM66Params;
            this.ConnectionType = m_DataRef.ConnectionType;
            this.EC32Params = m_DataRef.EC32Params;
            this.Plates = m_DataRef.Plates;
            this.PN90Params = m_DataRef.PN90Params;
            this.CM66Params = m_DataRef.CM66Params;
            this.EC32Params = m_DataRef.EC32Params;
            this.Stiffeners = m_DataRef.Stiffeners;
            this.Wedge = m_DataRef.Wedge;
            this.Welds = m_DataRef.Welds;
        }



        /// <summary>
        /// Turns the general names held in ContentList into names for the current context and
        /// writes them into the name fields. Nothing happens when ContentConverter is null.
        /// Materials are converted first, then bolt diameters and classes, then sections.
        /// CheckParamsAvailable then replaces any resulting name that the availability lists do not
        /// hold.
        /// </summary>
        public override void ConvertContent2Context(IContentConverter ContentConverter)
        {
            string m_Type = null;
        	if (ContentConverter != null)
            {
        	    // A non-null ThisExtension of any other type throws InvalidCastException here,
        	    // before any name is converted.
        	    ColumnBaseJoint.ColumnBaseExtension oSteelConnextBase = (ColumnBaseJoint.ColumnBaseExtension)(this.ThisExtension);

                Anchors.AnchorPlate.materialName = ContentConverter.ConvertGeneralToContext(this.SourceContext, EContentType.C_MATERIAL, Anchors.AnchorPlate.ContentList[MaterialNameKey], ref m_Type);
        	    Anchors.Bolts.materialName = ContentConverter.ConvertGeneralToContext(this.SourceContext, EContentType.C_MATERIAL, Anchors.Bolts.ContentList[MaterialNameKey], ref m_Type);
                Anchors.Washer.materialName = ContentConverter.ConvertGeneralToContext(this.SourceContext, EContentType.C_MATERIAL, Anchors.Washer.ContentList[MaterialNameKey], ref m_Type);
                Angles.materalName = ContentConverter.ConvertGeneralToContext(this.SourceContext, EContentType.C_MATERIAL, Angles.ContentList[MaterialNameKey], ref m_Type);
                Angles.section.materialName = ContentConverter.ConvertGeneralToContext(this.SourceContext, EContentType.C_MATERIAL, Angles.ContentList[SectionMaterialNameKey], ref m_Type);
                Bearing.materialName = ContentConverter.ConvertGeneralToContext(this.SourceContext, EContentType.C_MATERIAL, Bearing.ContentList[MaterialNameKey], ref m_Type);
                Bearing.Plate.materialName = ContentConverter.ConvertGeneralToContext(this.SourceContext, EContentType.C_MATERIAL, Bearing.Plate.ContentList[MaterialNameKey], ref m_Type);
                // The column material is the one name converted from ColumnSectionContent rather
                // than from a ContentList entry.
                Column.materialName = ContentConverter.ConvertGeneralToContext(this.SourceContext, EContentType.C_MATERIAL, ColumnSectionContent, ref m_Type);
        	    Foot.materialName = ContentConverter.ConvertGeneralToContext(this.SourceContext, EContentType.C_MATERIAL, Foot.ContentList[MaterialNameKey], ref m_Type);
                Foot.section.materialName = ContentConverter.ConvertGeneralToContext(this.SourceContext, EContentType.C_MATERIAL, Foot.ContentList[SectionMaterialNameKey], ref m_Type);
                Global.defComponentMaterialName = ContentConverter.ConvertGeneralToContext(this.SourceContext, EContentType.C_MATERIAL, Global.ContentList[MaterialNameKey], ref m_Type);
        	    Plates.Base.materialName = ContentConverter.ConvertGeneralToContext(this.SourceContext, EContentType.C_MATERIAL, Plates.Base.ContentList[MaterialNameKey], ref m_Type);
                Plates.Down.materialName = ContentConverter.ConvertGeneralToContext(this.SourceContext, EContentType.C_MATERIAL, Plates.Down.ContentList[MaterialNameKey], ref m_Type);
                Plates.Up.materialName = ContentConverter.ConvertGeneralToContext(this.SourceContext, EContentType.C_MATERIAL, Plates.Up.ContentList[MaterialNameKey], ref m_Type);
                Wedge.section.materialName = ContentConverter.ConvertGeneralToContext(this.SourceContext, EContentType.C_MATERIAL, Wedge.ContentList[SectionMaterialNameKey], ref m_Type);

                // Each foundation or section conversion sets m_Type, which goes straight to LoadDB
                // for the same content type. Every conversion must stay directly before its LoadDB
                // call, because the next conversion overwrites m_Type.
                Anchors.Bolts.diameterName = ContentConverter.ConvertGeneralToContext(this.SourceContext, EContentType.C_FOUNDATION, Anchors.Bolts.ContentList[DiameterNameKey], ref m_Type);
                oSteelConnextBase.LoadDB(EContentType.C_FOUNDATION, m_Type);
        	    Anchors.Bolts.className = ContentConverter.ConvertGeneralToContext(this.SourceContext, EContentType.C_FOUNDATION, Anchors.Bolts.ContentList[ClassNameKey], ref m_Type);
                oSteelConnextBase.LoadDB(EContentType.C_FOUNDATION, m_Type);
        	    Angles.diam = ContentConverter.ConvertGeneralToContext(this.SourceContext, EContentType.C_FOUNDATION, Angles.ContentList[DiameterNameKey], ref m_Type);
                oSteelConnextBase.LoadDB(EContentType.C_FOUNDATION, m_Type);
        	    Angles.className = ContentConverter.ConvertGeneralToContext(this.SourceContext, EContentType.C_FOUNDATION, Angles.ContentList[ClassNameKey], ref m_Type);
                oSteelConnextBase.LoadDB(EContentType.C_FOUNDATION, m_Type);
        	    Angles.section.name = ContentConverter.ConvertGeneralToContext(this.SourceContext, EContentType.C_SECTION, Angles.ContentList[SectionNameKey], ref m_Type);
                oSteelConnextBase.LoadDB(EContentType.C_SECTION, m_Type);
                Wedge.section.name = ContentConverter.ConvertGeneralToContext(this.SourceContext, EContentType.C_SECTION, Wedge.ContentList[SectionNameKey], ref m_Type);
                oSteelConnextBase.LoadDB(EContentType.C_SECTION, m_Type);
                Foot.section.name = ContentConverter.ConvertGeneralToContext(this.SourceContext, EContentType.C_SECTION, Foot.ContentList[SectionNameKey], ref m_Type);
                oSteelConnextBase.LoadDB(EContentType.C_SECTION, m_Type);

                // This runs only after all the conversions, so names that came out of the
                // converter are checked against the availability lists before anything uses them.
                CheckParamsAvailable();
            }
        	return;
        }

        

        /// <summary>
        /// Reverse of ConvertContent2Context: it stores the general form of each current name field
        /// back into ContentList, or into ColumnSectionContent for the column. Each key written
        /// here is read there. Nothing happens when the converter is null, and every call passes an
        /// empty string as its last argument.
        /// </summary>
        public override void ConvertContent2General(IContentConverter ContentConverter)
        {
            if (ContentConverter != null)
            {
                Anchors.AnchorPlate.ContentList[MaterialNameKey] = ContentConverter.ConvertContextToGeneral(this.SourceContext, EContentType.C_MATERIAL, Anchors.AnchorPlate.materialName, "");
                Anchors.Bolts.ContentList[MaterialNameKey] = ContentConverter.ConvertContextToGeneral(this.SourceContext, EContentType.C_MATERIAL, Anchors.Bolts.materialName, "");
                Anchors.Washer.ContentList[MaterialNameKey] = ContentConverter.ConvertContextToGeneral(this.SourceContext, EContentType.C_MATERIAL, Anchors.Washer.materialName, "");
                Angles.ContentList[MaterialNameKey] = ContentConverter.ConvertContextToGeneral(this.SourceContext, EContentType.C_MATERIAL, Angles.materalName, "");
                Angles.ContentList[SectionMaterialNameKey] = ContentConverter.ConvertContextToGeneral(this.SourceContext, EContentType.C_MATERIAL, Angles.section.materialName, "");
                Bearing.ContentList[MaterialNameKey] = ContentConverter.ConvertContextToGeneral(this.SourceContext, EContentType.C_MATERIAL, Bearing.materialName, "");
                Bearing.Plate.ContentList[MaterialNameKey] = ContentConverter.ConvertContextToGeneral(this.SourceContext, EContentType.C_MATERIAL, Bearing.Plate.materialName, "");
                // The result is turned into a string because ColumnSectionContent is a string
                // field that OnSave writes directly.
                ColumnSectionContent = ContentConverter.ConvertContextToGeneral(this.SourceContext, EContentType.C_MATERIAL, Column.materialName, "").ToString();
                Foot.ContentList[MaterialNameKey] = ContentConverter.ConvertContextToGeneral(this.SourceContext, EContentType.C_MATERIAL, Foot.materialName, "");
                Foot.ContentList[SectionMaterialNameKey] = ContentConverter.ConvertContextToGeneral(this.SourceContext, EContentType.C_MATERIAL, Foot.section.materialName, "");
                Global.ContentList[MaterialNameKey] = ContentConverter.ConvertContextToGeneral(this.SourceContext, EContentType.C_MATERIAL, Global.defComponentMaterialName, "");
                Plates.Base.ContentList[MaterialNameKey] = ContentConverter.ConvertContextToGeneral(this.SourceContext, EContentType.C_MATERIAL, Plates.Base.materialName, "");
                Plates.Down.ContentList[MaterialNameKey] = ContentConverter.ConvertContextToGeneral(this.SourceContext, EContentType.C_MATERIAL, Plates.Down.materialName, "");
                Plates.Up.ContentList[MaterialNameKey] = ContentConverter.ConvertContextToGeneral(this.SourceContext, EContentType.C_MATERIAL, Plates.Up.materialName, "");
                Wedge.ContentList[SectionMaterialNameKey] = ContentConverter.ConvertContextToGeneral(this.SourceContext, EContentType.C_MATERIAL, Wedge.section.materialName, "");

                Anchors.Bolts.ContentList[DiameterNameKey] = ContentConverter.ConvertContextToGeneral(this.SourceContext, EContentType.C_FOUNDATION, Anchors.Bolts.diameterName, "");
                Anchors.Bolts.ContentList[ClassNameKey] = ContentConverter.ConvertContextToGeneral(this.SourceContext, EContentType.C_FOUNDATION, Anchors.Bolts.className, "");
                Angles.ContentList[DiameterNameKey] = ContentConverter.ConvertContextToGeneral(this.SourceContext, EContentType.C_FOUNDATION, Angles.diam, "");
                Angles.ContentList[ClassNameKey] = ContentConverter.ConvertContextToGeneral(this.SourceContext, EContentType.C_FOUNDATION, Angles.className, "");
                Angles.ContentList[SectionNameKey] = ContentConverter.ConvertContextToGeneral(this.SourceContext, EContentType.C_SECTION, Angles.section.name, "");
                Wedge.ContentList[SectionNameKey] = ContentConverter.ConvertContextToGeneral(this.SourceContext, EContentType.C_SECTION, Wedge.section.name, "");
                Foot.ContentList[SectionNameKey] = ContentConverter.ConvertContextToGeneral(this.SourceContext, EContentType.C_SECTION, Foot.section.name, "");
            }
        }

        
        /// <summary>
        /// Checks every name field against the Global availability lists through
        /// SetUsedItemInAvailableList. Materials are checked against availableMaterials. Both the
        /// anchor bolts and the angles use availableBoltDiameters and availableBoltsClasses, not
        /// the anchor-bolt lists. The return values are ignored, so an unknown name is replaced by
        /// the list's first entry without any report.
        /// </summary>
        private void CheckParamsAvailable()
        {
            SetUsedItemInAvailableList(Global.availableMaterials, ref Anchors.AnchorPlate.materialName);
            SetUsedItemInAvailableList(Global.availableMaterials, ref Anchors.AnchorPlate.materialName);
            SetUsedItemInAvailableList(Global.availableMaterials, ref Anchors.Bolts.materialName);
            SetUsedItemInAvailableList(Global.availableMaterials, ref Anchors.Washer.materialName);
            SetUsedItemInAvailableList(Global.availableMaterials, ref Angles.materalName);
            SetUsedItemInAvailableList(Global.availableMaterials, ref Angles.section.materialName);
            SetUsedItemInAvailableList(Global.availableMaterials, ref Bearing.materialName);
            SetUsedItemInAvailableList(Global.availableMaterials, ref Bearing.Plate.materialName);
            SetUsedItemInAvailableList(Global.availableMaterials, ref Column.materialName);
            SetUsedItemInAvailableList(Global.availableMaterials, ref Foot.materialName);
            SetUsedItemInAvailableList(Global.availableMaterials, ref Foot.section.materialName);
            SetUsedItemInAvailableList(Global.availableMaterials, ref Global.defComponentMaterialName);
            SetUsedItemInAvailableList(Global.availableMaterials, ref Plates.Base.materialName);
            SetUsedItemInAvailableList(Global.availableMaterials, ref Plates.Down.materialName);
            SetUsedItemInAvailableList(Global.availableMaterials, ref Plates.Up.materialName);
            SetUsedItemInAvailableList(Global.availableMaterials, ref Wedge.section.materialName);

            SetUsedItemInAvailableList(Global.availableBoltDiameters, ref Anchors.Bolts.diameterName);
            SetUsedItemInAvailableList(Global.availableBoltsClasses, ref Anchors.Bolts.className);
            SetUsedItemInAvailableList(Global.availableBoltDiameters, ref Angles.diam);
            SetUsedItemInAvailableList(Global.availableBoltsClasses, ref Angles.className);
        }

        /// <summary>
        /// Returns true when usedItem is in the list. A null or empty usedItem first becomes
        /// "&lt;By Category&gt;", which is then checked like any other name. A null or empty list
        /// returns false and leaves usedItem as it now is. Otherwise a missing name is replaced by
        /// the first entry. For example, with the list S235, S355, the name S275 becomes S235 and
        /// the result is false.
        /// </summary>
        bool SetUsedItemInAvailableList(string[] available_Items, ref string usedItem)
        {
            bool found;
            if (string.IsNullOrEmpty(usedItem))
                usedItem = "<By Category>";

            if (available_Items == null || available_Items.Length < 1)
                return false;

            // The value is copied into a local because C# does not let a lambda capture a ref
            // parameter. Each list entry must be non-null, because Equals is called on it; the
            // comparison is ordinal and case-sensitive.
            string item = usedItem;
            found = Array.Exists(available_Items, s => s.Equals(item));
            if (!found)
                usedItem = available_Items[0];
            return found;
        }

	    //-------------------------------------------
        // the key parameter
	    //-------------------------------------------
        //the type of base
        public enum ColumnBaseType
        {
            /// <summary>
            /// GlobalParams stores this value as an Int16, so the order of the two members is part
            /// of the stream format.
            /// </summary>
            FIXED,
            PINNED
        }

        //the parameter of anchor bolts
        public class AnchorBoltsParams : REXSerializableContent
        {
            /// <summary>
            /// Each name in GetMembersStringList matches a field, so renaming one of these lengths
            /// means changing its entry there too.
            /// </summary>
            public double L1 = 0.00;
            public double L2 = 0.00;
            public double L3 = 0.00;
            public double L4 = 0.00;

            /// <summary>
            /// There is no special-member override here, so all four names are handled by the base
            /// class.
            /// </summary>
            protected override List<string> GetMembersStringList(long Version)
            {
                List<string> members = new List<string>();
                members.Add("L1");
                members.Add("L2");
                members.Add("L3");
                members.Add("L4");
                return members;
            }
            public AnchorBoltsParams()
            {
            }
        }

        //the parameters of anchor bolt hole
        public class AnchorParams : REXSerializableContent
        {
            /// <summary>
            /// The anchor type is stored as an Int16 after the four sub-groups. The order of the
            /// members is therefore part of the stream format.
            /// </summary>
            public enum AnchorType
            {
                pin,
                plate,
                rod,
                simple
            }

            /// <summary>
            /// The sub-groups are created inline, so OnLoad can run on a new instance without any
            /// other setup.
            /// </summary>
            public AnchorPlateParams AnchorPlate = new AnchorPlateParams();
            public WashersParams Washer = new WashersParams();
            public FootBoltsParams Bolts = new FootBoltsParams();
            public AnchorBoltsParams Tigle = new AnchorBoltsParams();
            public AnchorType Type;

            /// <summary>
            /// Reads the four sub-groups in the order OnSave writes them and stops at the first
            /// failure. Type is read only after all four succeed. On failure the reader is left in
            /// the middle of the group.
            /// </summary>
            public override bool OnLoad(ref BinaryReader Data, long Version)
            {
                // load composite parameters
                bool parentLoad = ((REXSerializableObject)AnchorPlate).OnLoad(ref Data, Version) &&
                                  ((REXSerializableObject)Washer).OnLoad(ref Data, Version) &&
                                  ((REXSerializableObject)Bolts).OnLoad(ref Data, Version) &&
                                  ((REXSerializableObject)Tigle).OnLoad(ref Data, Version);
                // load special parameters
                if (!parentLoad)
                    return false;
                Type = (AnchorType)Data.ReadInt16();
                return true;
            }

            /// <summary>
            /// Mirrors OnLoad: Type is written as an Int16 only after all four sub-groups have
            /// saved successfully.
            /// </summary>
            public override bool OnSave(ref BinaryWriter Data, long Version)
            {
                // save composite parameters
                bool parentSave = ((REXSerializableObject)AnchorPlate).OnSave(ref Data, Version) &&
                                 ((REXSerializableObject)Washer).OnSave(ref Data, Version) &&
                                 ((REXSerializableObject)Bolts).OnSave(ref Data, Version) &&
                                 ((REXSerializableObject)Tigle).OnSave(ref Data, Version);
                // save special parameters
                if (!parentSave)
                    return false;
                Data.Write((Int16)Type);
                return true;
            }
        }

        //------------------------
        // base plate parameters
        //------------------------
        //the parameters of anchor plate
        public class AnchorPlateParams : PlateParams
        {
            /// <summary>
            /// The plate shape is stored as an Int16 by the special-member handlers, so the two
            /// values keep their positions.
            /// </summary>
            public enum AnchorPlateType
            {
                rect,
                tube
            };

            public bool exist = false;
            public AnchorPlateType type;

            /// <summary>
            /// Appends exist and type after the inherited plate names. The base class handles
            /// exist, and the handlers below handle type.
            /// </summary>
            protected override List<string> GetMembersStringList(long Version)
            {
                List<string> members = base.GetMembersStringList(Version);
                members.Add("exist");
                members.Add("type");
                return members;
            }

            /// <summary>
            /// Only type needs special handling; returning false leaves the other members to the
            /// base. The stream holds no material content name here, so it is taken from
            /// materialName, read before it.
            /// </summary>
            protected override bool LoadSpecialMember(string member, ref BinaryReader Data, long Version)
            {
                if (member.Equals("KEY_MATERIAL_NAME"))
                    ContentList[MaterialNameKey] = materialName;
                if (!member.Equals("type"))
                    return false;
                type = (AnchorPlateType)Data.ReadInt16();
                return true;
            }

            /// <summary>
            /// Only type is written here, as a short that matches ReadInt16 on load. As on the load
            /// side, KEY_MATERIAL_NAME is not claimed, so both directions leave it to the base
            /// class.
            /// </summary>
            protected override bool SaveSpecialMember(string member, ref BinaryWriter Data, long Version)
            {
                if (!member.Equals("type"))
                    return false;
                Data.Write((short)type);
                return true;
            }
        }

        /// <summary>
        /// The names are kept twice: as fields (materalName, className, diam and the section names)
        /// and as general content names in ContentList. Saving writes the current fields under the
        /// KEY_ entries. Loading puts those strings only into ContentList, from which
        /// ConvertContent2Context later sets the fields.
        /// </summary>
        public class AnglesParams : REXSerializableContent
        {
            public SectionParams section = new SectionParams();
            public string materalName;
            public int material_idx = 0;
            public string className;
            public int class_idx = 0;
            public double diameter = 0;
            public string diam;
            public int diam_idx = 0;
            public double l = 0;
            public double a = 0;
            public double e = 0;
            public int n = 0;

            /// <summary>
            /// Seeds all five keys with placeholder objects, so every key the conversion methods
            /// index is present before any load.
            /// </summary>
            public AnglesParams()
            {
                ContentList.Add(MaterialNameKey, new Object());
                ContentList.Add(ClassNameKey, new Object());
                ContentList.Add(DiameterNameKey, new Object());
                ContentList.Add(SectionMaterialNameKey, new Object());
                ContentList.Add(SectionNameKey, new Object());
            }

            /// <summary>
            /// The plain fields come first, then the nested section, then five KEY_ names. The KEY_
            /// names are not fields; they exist only so the special-member handlers can read and
            /// write content names.
            /// </summary>
            protected override List<string> GetMembersStringList(long Version)
            {
                List<string> members = new List<string>();
                members.Add("materalName");
                members.Add("material_idx");
                members.Add("className");
                members.Add("class_idx");
                members.Add("diameter");
                members.Add("diam");
                members.Add("diam_idx");
                members.Add("l");
                members.Add("a");
                members.Add("e");
                members.Add("n");

                members.Add("section");
                members.Add("KEY_MATERIAL_NAME");
                members.Add("KEY_CLASS_NAME");
                members.Add("KEY_DIAMETER_NAME");
                members.Add("KEY_SECTION_MATERIAL_NAME");
                members.Add("KEY_SECTION_NAME");

                return members;
            }

            /// <summary>
            /// The section uses the shared section layout. Each KEY_ string goes into ContentList
            /// and not into a field. The default branch returns false, so the plain fields go to
            /// the base class.
            /// </summary>
            protected override bool LoadSpecialMember(string member, ref BinaryReader Data, long Version)
            {
                switch (member)
                {
                    case "section":
                        LoadSectionParams(ref section, ref Data, Version);
                        break;
                    case "KEY_MATERIAL_NAME":
                        ContentList[MaterialNameKey] = Data.ReadString();
                        break;
                    case "KEY_CLASS_NAME":
                        ContentList[ClassNameKey] = Data.ReadString();
                        break;
                    case "KEY_DIAMETER_NAME":
                        ContentList[DiameterNameKey] = Data.ReadString();
                        break;
                    case "KEY_SECTION_MATERIAL_NAME":
                        ContentList[SectionMaterialNameKey] = Data.ReadString();
                        break;
                    case "KEY_SECTION_NAME":
                        ContentList[SectionNameKey] = Data.ReadString();
                        break;
                    default:
                        return false;
                }
                return true;
            }

            /// <summary>
            /// The KEY_ entries write the current field values, not the ContentList entries.
            /// BinaryWriter.Write rejects null, so materalName, className, diam and the section
            /// names must be set before saving. OnSetDefaults fills the first three.
            /// </summary>
            protected override bool SaveSpecialMember(string member, ref BinaryWriter Data, long Version)
            {
                switch (member)
                {
                    case "section":
                        SaveSectionParams(ref section, ref Data, Version);
                        break;
                    case "KEY_MATERIAL_NAME":
                        Data.Write(materalName);
                        break;
                    case "KEY_CLASS_NAME":
                        Data.Write(className);
                        break;
                    case "KEY_DIAMETER_NAME":
                        Data.Write(diam);
                        break;
                    case "KEY_SECTION_MATERIAL_NAME":
                        Data.Write(section.materialName);
                        break;
                    case "KEY_SECTION_NAME":
                        Data.Write(section.name);
                        break;
                    default:
                        return false;
                }
                return true;
            }
        }

        //the parameters of base stiffeners types
        public class BaseStiffTypesParams : REXSerializableContent
        {
            /// <summary>
            /// Each of the enums below is stored as an Int16 by position, so reordering members
            /// would change the meaning of values already stored.
            /// </summary>
            public enum StiffTypes
            {
                none,
                simple,
                trapezoid,
                complex
            }

            public enum PinnCompls
            {
                none,
                welds,
                angles
            }

            /// <summary>
            /// Fourteen values stored by position: the CM66 variants follow the first seven.
            /// Inserting a value would shift the meaning of every later value in existing streams.
            /// </summary>
            public enum PinnComplStiffTypes
            {
                LRdiag, Ldiag, Rdiag, LRI, RI, LI, none,
                LRdiagCM66, LdiagCM66, RdiagCM66, LRICM66, RICM66, LICM66, noneCM66
            }

            public StiffTypes stiffType;
            public PinnCompls pinnCompl;
            public PinnComplStiffTypes pinnComplStiffType;
            public bool isUpperPlate;

            protected override List<string> GetMembersStringList(long Version)
            {
                List<string> members = new List<string>();
                members.Add("stiffType");
                members.Add("pinnCompl");
                members.Add("pinnComplStiffType");
                members.Add("isUpperPlate");
                return members;
            }

            /// <summary>
            /// The three enums are read as Int16. isUpperPlate falls through to false, so the base
            /// class reads it as a plain field.
            /// </summary>
            protected override bool LoadSpecialMember(string member, ref BinaryReader Data, long Version)
            {
                switch (member)
                {
                    case "stiffType":
                        stiffType = (StiffTypes)Data.ReadInt16();
                        break;
                    case "pinnCompl":
                        pinnCompl = (PinnCompls)Data.ReadInt16();
                        break;
                    case "pinnComplStiffType":
                        pinnComplStiffType = (PinnComplStiffTypes)Data.ReadInt16();
                        break;
                    default:
                        return false;
                }
                return true;
            }

            protected override bool SaveSpecialMember(string member, ref BinaryWriter Data, long Version)
            {
                switch (member)
                {
                    case "stiffType":
                        Data.Write((short)stiffType);
                        break;
                    case "pinnCompl":
                        Data.Write((short)pinnCompl);
                        break;
                    case "pinnComplStiffType":
                        Data.Write((short)pinnComplStiffType);
                        break;
                    default:
                        return false;
                }
                return true;
            }
        }

        //---------------
        // bearing
        //---------------
        //the parameters of bearing participant
        public class BearingParams : BearParams
        {
            /// <summary>
            /// The members inherited from BearParams come first, then the nested Plate, the limit
            /// thickness and the Exists flag.
            /// </summary>
            public BearParams Plate = new BearParams();
            public double limitBearingThick = 0.00;
            public bool Exists = true;

            protected override List<string> GetMembersStringList(long Version)
            {
                List<string> members = base.GetMembersStringList(Version);
                members.Add("Plate");
                members.Add("limitBearingThick");
                members.Add("Exists");
                return members;
            }

            /// <summary>
            /// As in AnchorPlateParams, KEY_MATERIAL_NAME is not read from the stream here:
            /// ContentList takes materialName, which was read earlier, and the false return leaves
            /// the member to the base class. The BearParams reader of that key is not called. Plate
            /// loads through its own BearParams handling, and this method reports success whatever
            /// Plate returns.
            /// </summary>
            protected override bool LoadSpecialMember(string member, ref BinaryReader Data, long Version)
            {
                if (member.Equals("KEY_MATERIAL_NAME"))
                    ContentList[MaterialNameKey] = materialName;
                if (!member.Equals("Plate"))
                    return false;
                Plate.OnLoad(ref Data, Version);
                return true;
            }

            /// <summary>
            /// Only Plate is claimed on save, so KEY_MATERIAL_NAME also goes to the base class
            /// here, matching the load side.
            /// </summary>
            protected override bool SaveSpecialMember(string member, ref BinaryWriter Data, long Version)
            {
                if (!member.Equals("Plate"))
                    return false;
                Plate.OnSave(ref Data, Version);
                return true;
            }
        }

        //the parameters of bearing
        public class BearParams : REXSerializableContent
        {
            /// <summary>
            /// The material name is both a plain serialized field and, through KEY_MATERIAL_NAME,
            /// the source of the ContentList entry on load.
            /// </summary>
            public string materialName;
            public double length = 0.00;
            public double width = 0.00;
            public double thick = 0.00;

            /// <summary>
            /// The material key is seeded, so both the outer bearing and its nested Plate can be
            /// indexed by the conversion methods.
            /// </summary>
            public BearParams()
            {
                ContentList.Add(MaterialNameKey, new Object());
            }

            protected override List<string> GetMembersStringList(long Version)
            {
                List<string> members = new List<string>();
                members.Add("materialName");
                members.Add("length");
                members.Add("width");
                members.Add("thick");
                members.Add("KEY_MATERIAL_NAME");
                return members;
            }

            protected override bool LoadSpecialMember(string member, ref BinaryReader Data, long Version)
            {
                switch (member)
                {
                    case "KEY_MATERIAL_NAME":
                        ContentList[MaterialNameKey] = Data.ReadString();
                        break;
                    default:
                        return false;
                }
                return true;
            }

            /// <summary>
            /// The key entry writes materialName, so the field must be non-null when the group is
            /// saved.
            /// </summary>
            protected override bool SaveSpecialMember(string member, ref BinaryWriter Data, long Version)
            {
                switch (member)
                {
                    case "KEY_MATERIAL_NAME":
                        Data.Write(materialName);
                        break;
                    default:
                        return false;
                }
                return true;
            }
        }

        /// <summary>
        /// Four doubles, all handled by the base class through the member names, with no special
        /// cases.
        /// </summary>
        public class ComplexStiff : REXSerializableContent
        {
            public double height = 0.00;
            public double length = 0.00;
            public double thickPlateHor = 0.00;
            public double thickStiff = 0.00;

            protected override List<string> GetMembersStringList(long Version)
            {
                List<string> members = new List<string>();
                members.Add("height");
                members.Add("length");
                members.Add("thickPlateHor");
                members.Add("thickStiff");
                return members;
            }
        }

        //the parameters of connection type
        public class ConnectionTypeParams : REXSerializableContent
        {
            public enum ConnectType
            {
                welded,
                bolted
            }

            public ConnectType Type;

            /// <summary>
            /// Overrides OnLoad and OnSave directly and bypasses the member list. The whole group
            /// is one Int16, and it always reports success.
            /// </summary>
            public override bool OnLoad(ref BinaryReader Data, long Version)
            {
                Type = (ConnectType)Data.ReadInt16();
                return true;
            }

            public override bool OnSave(ref BinaryWriter Data, long Version)
            {
                Data.Write((short)Type);
                return true;
            }
        }

        //the parameters of boldet foot hole
        public class FootBoltsParams : REXSerializableContent
        {
            public enum BoltsArrangement
            {
                TwoHorizontal,
                TwoVertical,
                FourCombined
            }

            /// <summary>
            /// The three name fields are the context names. Their general counterparts live in
            /// ContentList under the matching keys.
            /// </summary>
            public string diameterName;
            public string className;
            public string materialName;
            public double area = 0;
            public BoltsArrangement arrangement;
            public int rows = 0;
            public int cols = 0;
            public double spacingH = 0;
            public double spacingV = 0;
            public int diameter = 0;
            public double distance = 0;
            public double friction = 0;

            /// <summary>
            /// Seeds the three keys that the conversion methods index for the anchor bolts.
            /// </summary>
            public FootBoltsParams()
            {
                ContentList.Add(MaterialNameKey, new Object());
                ContentList.Add(DiameterNameKey, new Object());
                ContentList.Add(ClassNameKey, new Object());
            }

            /// <summary>
            /// materialName follows the numeric members, and the three KEY_ names close the list.
            /// The KEY_ names save the current diameterName, className and materialName.
            /// </summary>
            protected override List<string> GetMembersStringList(long Version)
            {
                List<string> members = new List<string>();
                members.Add("diameterName");
                members.Add("className");
                members.Add("area");
                members.Add("arrangement");
                members.Add("rows");
                members.Add("cols");
                members.Add("spacingH");
                members.Add("spacingV");
                members.Add("diameter");
                members.Add("distance");
                members.Add("friction");
                members.Add("materialName");
                members.Add("KEY_MATERIAL_NAME");
                members.Add("KEY_CLASS_NAME");
                members.Add("KEY_DIAMETER_NAME");
                return members;
            }

            /// <summary>
            /// arrangement is read as an Int16, and the KEY_ strings go into ContentList. Every
            /// other name returns false and goes to the base class.
            /// </summary>
            protected override bool LoadSpecialMember(string member, ref BinaryReader Data, long Version)
            {
                switch (member)
                {
                    case "arrangement":
                        arrangement = (BoltsArrangement)Data.ReadInt16();
                        break;
                    case "KEY_MATERIAL_NAME":
                        ContentList[MaterialNameKey] = Data.ReadString();
                        break;
                    case "KEY_CLASS_NAME":
                        ContentList[ClassNameKey] = Data.ReadString();
                        break;
                    case "KEY_DIAMETER_NAME":
                        ContentList[DiameterNameKey] = Data.ReadString();
                        break;
                    default:
                        return false;
                }
                return true;
            }

            /// <summary>
            /// The KEY_ entries write the current name fields, which must be non-null.
            /// OnSetDefaults sets all three to "default".
            /// </summary>
            protected override bool SaveSpecialMember(string member, ref BinaryWriter Data, long Version)
            {
                switch (member)
                {
                    case "arrangement":
                        Data.Write((short)arrangement);
                        break;
                    case "KEY_MATERIAL_NAME":
                        Data.Write(materialName);
                        break;
                    case "KEY_CLASS_NAME":
                        Data.Write(className);
                        break;
                    case "KEY_DIAMETER_NAME":
                        Data.Write(diameterName);
                        break;
                    default:
                        return false;
                }
                return true;
            }
        }

        //the parameters of foot
        public class FootParams : REXSerializableContent
        {
            /// <summary>
            /// Data.OnLoad reads this group only from stream version 3, so older streams leave it
            /// unchanged.
            /// </summary>
            public string materialName;
            public SectionParams section = new SectionParams();
            public double length = 0.00;
            public double width = 0.00;
            public double height = 0.00;
            public double tg = 0.00;

            /// <summary>
            /// Seeds the material, section material and section name keys that the conversion
            /// methods use for the foot.
            /// </summary>
            public FootParams()
            {
                ContentList.Add(MaterialNameKey, new Object());
                ContentList.Add(SectionMaterialNameKey, new Object());
                ContentList.Add(SectionNameKey, new Object());
            }

            protected override List<string> GetMembersStringList(long Version)
            {
                List<string> members = new List<string>();
                members.Add("materialName");
                members.Add("section");
                members.Add("length");
                members.Add("width");
                members.Add("height");
                members.Add("tg");
                members.Add("KEY_MATERIAL_NAME");
                members.Add("KEY_SECTION_MATERIAL_NAME");
                members.Add("KEY_SECTION_NAME");
                return members;
            }

            /// <summary>
            /// The section is read in the shared section layout, and the KEY_ strings go into
            /// ContentList. The order of the cases has no effect; the member list sets the order.
            /// </summary>
            protected override bool LoadSpecialMember(string member, ref BinaryReader Data, long Version)
            {
                switch (member)
                {
                    case "KEY_MATERIAL_NAME":
                        ContentList[MaterialNameKey] = Data.ReadString();
                        break;
                    case "KEY_SECTION_MATERIAL_NAME":
                        ContentList[SectionMaterialNameKey] = Data.ReadString();
                        break;
                    case "KEY_SECTION_NAME":
                        ContentList[SectionNameKey] = Data.ReadString();
                        break;
                    case "section":
                        LoadSectionParams(ref section, ref Data, Version);
                        break;
                    default:
                        return false;
                }
                return true;
            }

            /// <summary>
            /// Writes materialName and the section's material name and name directly. Unlike
            /// SaveSectionParams, these writes do not replace null with "default".
            /// </summary>
            protected override bool SaveSpecialMember(string member, ref BinaryWriter Data, long Version)
            {
                switch (member)
                {
                    case "KEY_MATERIAL_NAME":
                        Data.Write(materialName);
                        break;
                    case "KEY_SECTION_MATERIAL_NAME":
                        Data.Write(section.materialName);
                        break;
                    case "KEY_SECTION_NAME":
                        Data.Write(section.name);
                        break;
                    case "section":
                        SaveSectionParams(ref section, ref Data, Version);
                        break;
                    default:
                        return false;
                }
                return true;
            }
        }

        //the parameters of foot plate
        public class FootPlateParams : PlateParams
        {
            /// <summary>
            /// Starts at 0.018. It is appended after the inherited plate names and read as a plain
            /// double by the base class.
            /// </summary>
            public double diameter_d0 = 0.018;

            protected override List<string> GetMembersStringList(long Version)
            {
                List<string> members = base.GetMembersStringList(Version);
                members.Add("diameter_d0");
                return members;
            }
        }

        //foot stiffeners parameters
        public class FootStiffTypeParams : REXSerializableContent
        {
            /// <summary>
            /// The stiffener variant is one Int16 with its own OnLoad and OnSave, so its position
            /// in the enum is the stored value.
            /// </summary>
            public enum FootStiffType
            {
                Variant0, Variant1, Variant2, Variant3, Variant4, Variant5, Variant6, Variant7, Variant8
            };

            public FootStiffType footStiffType;

            public override bool OnLoad(ref BinaryReader Data, long Version)
            {
                footStiffType = (FootStiffType)Data.ReadInt16();
                return true;
            }

            public override bool OnSave(ref BinaryWriter Data, long Version)
            {
                Data.Write((short)footStiffType);
                return true;
            }
        }

        //the global parameters
        public class GlobalParams : REXSerializableContent
        {
            /// <summary>
            /// Starts empty; OnSetDefaults sets it to "default". It is saved twice, as a plain
            /// field and under KEY_MATERIAL_NAME, which loads into ContentList.
            /// </summary>
            public string defComponentMaterialName = "";
            /// <summary>
            /// The design code is cast to short when saved, so only values that fit in 16 bits
            /// survive a round trip.
            /// </summary>
            public JointCodeNumber code = JointCodeNumber.UNKNOWN; // design code
            public ColumnBaseType columnBaseType;
            public bool isFromStructure = false;
            /// <summary>
            /// Each availability list starts with one null slot. SetUsedItemInAvailableList calls
            /// Equals on every entry, so slot 0 must be filled before CheckParamsAvailable runs;
            /// OnSetDefaults fills it. The lists and Location are not in the member list.
            /// </summary>
            public String[] availableMaterials = new String[1];
            public String[] availableConcrets = new String[1];
            public String[] availableBoltDiameters = new String[1];
            public String[] availableAnchorBoltsClasses = new String[1];
            public String[] availableAnchorBoltDiameters = new String[1];
            public String[] availableBoltsClasses = new String[1];
            public double[] availableDimensionsBolts = new double[1];
            public Point Location = new Point(1, 1);

            public GlobalParams()
            {
                ContentList.Add(MaterialNameKey, new Object());
            }

            /// <summary>
            /// isFromStructure is left to the base class. code, columnBaseType and the KEY_ entry
            /// are claimed by the handlers below.
            /// </summary>
            protected override List<string> GetMembersStringList(long Version)
            {
                List<string> members = new List<string>();
                members.Add("defComponentMaterialName");
                members.Add("isFromStructure");
                members.Add("code");
                members.Add("columnBaseType");
                members.Add("KEY_MATERIAL_NAME");
                return members;
            }

            protected override bool LoadSpecialMember(string member, ref BinaryReader Data, long Version)
            {
                switch (member)
                {
                    case "code":
                        code = (JointCodeNumber)Data.ReadInt16();
                        break;
                    case "columnBaseType":
                        columnBaseType = (ColumnBaseType)Data.ReadInt16();
                        break;
                    case "KEY_MATERIAL_NAME":
                        ContentList[MaterialNameKey] = Data.ReadString();
                        break;
                    default:
                        return false;
                }
                return true;
            }

            /// <summary>
            /// code and columnBaseType are written as shorts. The KEY_ entry writes
            /// defComponentMaterialName, which loads into ContentList.
            /// </summary>
            protected override bool SaveSpecialMember(string member, ref BinaryWriter Data, long Version)
            {
                switch (member)
                {
                    case "code":
                        Data.Write((short)code);
                        break;
                    case "columnBaseType":
                        Data.Write((short)columnBaseType);
                        break;
                    case "KEY_MATERIAL_NAME":
                        Data.Write(defComponentMaterialName);
                        break;
                    default:
                        return false;
                }
                return true;
            }
        }

        //the parameters CM66
        public class ParamsCM66 : REXSerializableContent
        {
            public enum CoeffPunchMethods
            {
                lescouarch,
                B_A_E_L
            }

            public enum SteelConcrCoeffType
            {
                auto,
                manual
            }

            public CoeffPunchMethods coeffPunchMethod;
            public SteelConcrCoeffType steelConcrCoeffType;
            public double manualSteelConcrCoeff;

            /// <summary>
            /// Fixed layout with no member list: two Int16 values, then one double. A new field
            /// needs matching changes in both methods.
            /// </summary>
            public override bool OnLoad(ref BinaryReader Data, long Version)
            {
                coeffPunchMethod = (CoeffPunchMethods)Data.ReadInt16();
                steelConcrCoeffType = (SteelConcrCoeffType)Data.ReadInt16();
                manualSteelConcrCoeff = Data.ReadDouble();
                return true;
            }

            public override bool OnSave(ref BinaryWriter Data, long Version)
            {
                Data.Write((short)coeffPunchMethod);
                Data.Write((short)steelConcrCoeffType);
                Data.Write(manualSteelConcrCoeff);
                return true;
            }
        }

        //the parameters EC32
        public class ParamsEC32 : REXSerializableContent
        {
            public enum FrameTypes
            {
                sway,
                noSway
            }

            public enum ConcreteTypes
            {
                noCracked,
                cracked
            }

            public FrameTypes frameType;
            /// <summary>
            /// concreteType starts as noCracked from its initializer. The other fields get their
            /// starting values from OnSetDefaults.
            /// </summary>
            public ConcreteTypes concreteType = ConcreteTypes.noCracked;
            public double columnLength;
            public double charactResist = 0.00;
            public double frictionCoeff;
            public double betaCoeff;

            protected override List<string> GetMembersStringList(long Version)
            {
                List<string> members = new List<string>();
                members.Add("frameType");
                members.Add("concreteType");
                members.Add("columnLength");
                members.Add("charactResist");
                members.Add("frictionCoeff");
                members.Add("betaCoeff");
                return members;
            }

            /// <summary>
            /// Only the two enums are claimed, as Int16. The four doubles fall to the base class
            /// through the member names.
            /// </summary>
            protected override bool LoadSpecialMember(string member, ref BinaryReader Data, long Version)
            {
                switch (member)
                {
                    case "frameType":
                        frameType = (FrameTypes)Data.ReadInt16();
                        break;
                    case "concreteType":
                        concreteType = (ConcreteTypes)Data.ReadInt16();
                        break;
                    default:
                        return false;
                }
                return true;
            }

            protected override bool SaveSpecialMember(string member, ref BinaryWriter Data, long Version)
            {
                switch (member)
                {
                    case "frameType":
                        Data.Write((short)frameType);
                        break;
                    case "concreteType":
                        Data.Write((short)concreteType);
                        break;
                    default:
                        return false;
                }
                return true;
            }
        }

        //the parameters PN90
        public class ParamsPN90 : REXSerializableContent
        {
            public enum CalcModels
            {
                elastic,
                plastic
            }

            public enum ColumnEndTypes
            {
                noFrez,
                frez
            }

            public CalcModels calcModel;
            public ColumnEndTypes columnEndType;

            /// <summary>
            /// Fixed layout of two Int16 values with no member list, and it always reports success.
            /// </summary>
            public override bool OnLoad(ref BinaryReader Data, long Version)
            {
                calcModel = (CalcModels)Data.ReadInt16();
                columnEndType = (ColumnEndTypes)Data.ReadInt16();
                return true;
            }

            public override bool OnSave(ref BinaryWriter Data, long Version)
            {
                Data.Write((Int16)calcModel);
                Data.Write((Int16)columnEndType);
                return true;
            }
        }

        //the parameters of base stiffenrers
        //stiffeners parameters
        public class PinnComplStiffParams : REXSerializableContent
        {
            /// <summary>
            /// Four doubles serialized by name through the base class. OnSetDefaults sets all four
            /// to zero.
            /// </summary>
            public double length = 0.00;
            public double width = 0.00;
            public double thick = 0.00;
            public double thickHoriz = 0.00;

            protected override List<string> GetMembersStringList(long Version)
            {
                List<string> members = new List<string>();
                members.Add("length");
                members.Add("width");
                members.Add("thick");
                members.Add("thickHoriz");
                return members;
            }
        }

        //the parameters of platees
        public class PlateParams : REXSerializableContent
        {
            /// <summary>
            /// Base of AnchorPlateParams, FootPlateParams and WashersParams. Its member list starts
            /// each of their stream layouts.
            /// </summary>
            public string materialName;
            public double length = 0.00;
            public double width = 0.00;
            public double thick = 0.00;

            /// <summary>
            /// The material key is seeded here, so every derived plate can be indexed by the
            /// conversion methods.
            /// </summary>
            public PlateParams()
            {
                ContentList.Add(MaterialNameKey, new Object());
            }

            protected override List<string> GetMembersStringList(long Version)
            {
                List<string> members = new List<string>();
                members.Add("materialName");
                members.Add("length");
                members.Add("width");
                members.Add("thick");
                members.Add("KEY_MATERIAL_NAME");
                return members;
            }

            /// <summary>
            /// The KEY_ string goes into ContentList. The materialName field is read separately by
            /// the base class under its own name.
            /// </summary>
            protected override bool LoadSpecialMember(string member, ref BinaryReader Data, long Version)
            {
                switch (member)
                {
                    case "KEY_MATERIAL_NAME":
                        ContentList[MaterialNameKey] = Data.ReadString();
                        break;
                    default:
                        return false;
                }
                return true;
            }

            /// <summary>
            /// Writes the current materialName under the key, so the field must be non-null when
            /// the plate is saved.
            /// </summary>
            protected override bool SaveSpecialMember(string member, ref BinaryWriter Data, long Version)
            {
                switch (member)
                {
                    case "KEY_MATERIAL_NAME":
                        Data.Write(materialName);
                        break;
                    default:
                        return false;
                }
                return true;
            }
        }

        //the parameters of platees
        public class PlatesParams : REXSerializableContent
        {
            /// <summary>
            /// Up and Base are plain plates, while Down carries the extra hole diameter of
            /// FootPlateParams.
            /// </summary>
            public PlateParams Up;
            public FootPlateParams Down;
            public PlateParams Base;
            public bool isBasePlate;
            public bool isCenterAnchor;

            /// <summary>
            /// All three plates are created here, so OnLoad and OnSetDefaults can use them right
            /// away.
            /// </summary>
            public PlatesParams()
            {
                Up = new PlateParams();
                Down = new FootPlateParams();
                Base = new PlateParams();
            }
            /// <summary>
            /// Reads Up, Down and Base in turn. The two flags are read only if all three succeed.
            /// </summary>
            public override bool OnLoad(ref BinaryReader Data, long Version)
            {
                // load composite parameters
                bool parentLoad = Up.OnLoad(ref Data, Version) &&
                    Down.OnLoad(ref Data, Version) && Base.OnLoad(ref Data, Version);
                // load special parameters
                if (!parentLoad)
                    return false;
                isBasePlate = Data.ReadBoolean();
                isCenterAnchor = Data.ReadBoolean();
                return true;
            }

            /// <summary>
            /// Mirrors OnLoad: the two flags are written only after all three plates have saved
            /// successfully.
            /// </summary>
            public override bool OnSave(ref BinaryWriter Data, long Version)
            {
                // save composite parameters
                bool parentSave = Up.OnSave(ref Data, Version) &&
                 Down.OnSave(ref Data, Version) && Base.OnSave(ref Data, Version);
                // save special parameters
                if (!parentSave)
                    return false;
                Data.Write(isBasePlate);
                Data.Write(isCenterAnchor);
                return true;
            }
        }

        //column section type
        public class SectionShapeTypeParams : REXSerializableContent
        {
            public enum SectionShapeType
            {
                /// <summary>
                /// Stored as an Int16 by position, and OnSetDefaults picks I.
                /// </summary>
                I,
                O,
                R
            }

            public SectionShapeType sectionShapeType;

            public override bool OnLoad(ref BinaryReader Data, long Version)
            {
                sectionShapeType = (SectionShapeType)Data.ReadInt16();
                return true;
            }

            public override bool OnSave(ref BinaryWriter Data, long Version)
            {
                Data.Write((short)sectionShapeType);
                return true;
            }
        }

        //the parameters of stiffeners
        public class StiffenersParams : REXSerializableContent
        {
            /// <summary>
            /// The four sub-groups are created inline, and OnSetDefaults sets the fields of each.
            /// </summary>
            public StiffParams simpleStiff = new StiffParams();
            public StiffParams trapezoidStiff = new StiffParams();
            public ComplexStiff complexStiff = new ComplexStiff();
            public PinnComplStiffParams pinnComplStiff = new PinnComplStiffParams();

            /// <summary>
            /// Reads the four sub-groups in fixed order and stops at the first failure. The
            /// combined result goes back to Data.OnLoad.
            /// </summary>
            public override bool OnLoad(ref BinaryReader Data, long Version)
            {
                return ((REXSerializableObject)(simpleStiff)).OnLoad(ref Data, Version) &&
                    ((REXSerializableObject)(trapezoidStiff)).OnLoad(ref Data, Version) &&
                    ((REXSerializableObject)(complexStiff)).OnLoad(ref Data, Version) &&
                    ((REXSerializableObject)(pinnComplStiff)).OnLoad(ref Data, Version);
            }

            public override bool OnSave(ref BinaryWriter Data, long Version)
            {
                return ((REXSerializableObject)(simpleStiff)).OnSave(ref Data, Version) &&
                    ((REXSerializableObject)(trapezoidStiff)).OnSave(ref Data, Version) &&
                    ((REXSerializableObject)(complexStiff)).OnSave(ref Data, Version) &&
                    ((REXSerializableObject)(pinnComplStiff)).OnSave(ref Data, Version);
            }
        }

        //the parameters of stiffeners
        public class StiffParams : REXSerializableContent
        {
            public enum SubTypes
            {
                /// <summary>
                /// Nine variants stored as Int16 by position, so reordering them would change the
                /// meaning of stored values.
                /// </summary>
                Variant0, Variant1, Variant2, Variant3, Variant4, Variant5, Variant6, Variant7, Variant8
            }

            public SubTypes subType;
            public double height = 0.00;
            public double length = 0.00;
            public double thick = 0.00;
            public double width = 0.00;
            public double cutHorizontal = 0.00;
            public double cutVertical = 0.00;

            /// <summary>
            /// subType is claimed by the handlers below. The six doubles fall to the base class.
            /// </summary>
            protected override List<string> GetMembersStringList(long Version)
            {
                List<string> members = new List<string>();
                members.Add("subType");
                members.Add("height");
                members.Add("length");
                members.Add("thick");
                members.Add("width");
                members.Add("cutHorizontal");
                members.Add("cutVertical");
                return members;
            }

            protected override bool LoadSpecialMember(string member, ref BinaryReader Data, long Version)
            {
                if (!member.Equals("subType"))
                    return false;
                subType = (SubTypes)Data.ReadInt16();
                return true;
            }

            protected override bool SaveSpecialMember(string member, ref BinaryWriter Data, long Version)
            {
                if (!member.Equals("subType"))
                    return false;
                Data.Write((short)subType);
                return true;
            }
        }

        //the parameters of wrashers
        public class WashersParams : PlateParams
        {
        }

        //the parameters wedges
        public class WedgeParams : REXSerializableContent
        {
            public enum Types
            {
                prof,
                x,
                no
            }

            public enum ProfTypes
            {
                prof_I, prof_T, prof_L
            }

            public Types type;
            /// <summary>
            /// Only streams of version above 1 carry this value. When it is skipped on load,
            /// profType keeps the value it had before.
            /// </summary>
            public ProfTypes profType;
            public SectionParams section = new SectionParams();
            public double height = 0.00;
            public double length = 0.00;
            public double width = 0.00;
            public double thick = 0.00;

            /// <summary>
            /// Only the two section keys are seeded, and the conversion methods use only those keys
            /// for the wedge.
            /// </summary>
            public WedgeParams()
            {
                ContentList.Add(SectionMaterialNameKey, new Object());
                ContentList.Add(SectionNameKey, new Object());
            }

            /// <summary>
            /// Fixed layout with no member list: the section, type as an Int16, profType when
            /// Version is above 1, four doubles, then two content names into ContentList. For
            /// example, in a version 1 stream the Int16 type is followed directly by height.
            /// </summary>
            public override bool OnLoad(ref BinaryReader Data, long Version)
            {
                LoadSectionParams(ref section, ref Data, Version);
                type = (Types)Data.ReadInt16();
                // The same check guards the write in OnSave, so both sides agree for every
                // version.
                if (Version > 1)
                    profType = (ProfTypes)Data.ReadInt16();
                height = Data.ReadDouble();
                length = Data.ReadDouble();
                width = Data.ReadDouble();
                thick = Data.ReadDouble();

                ContentList[SectionMaterialNameKey] = Data.ReadString();
                ContentList[SectionNameKey] = Data.ReadString();

                return true;
            }

            public override bool OnSave(ref BinaryWriter Data, long Version)
            {
                SaveSectionParams(ref section, ref Data, Version);
                Data.Write((short)type);
                if (Version > 1)
                    Data.Write((Int16)profType);
                Data.Write(height);
                Data.Write(length);
                Data.Write(width);
                Data.Write(thick);

                // The section's material name and name are written again after the section, as
                // content names. They are written directly, so unlike inside SaveSectionParams a
                // null is not replaced with "default".
                Data.Write(section.materialName);
                Data.Write(section.name);

                return true;
            }
        }

        //the parameters of welds
        public class WeldsParams : REXSerializableContent
        {
            /// <summary>
            /// Six doubles and a flag, all handled by the base class through their member names,
            /// with no special cases.
            /// </summary>
            public double aPlate = 0.00;
            public double aWedge = 0.00;
            public double aWasher = 0.00;
            public double aStiff = 0.00;
            public double aBearn = 0.00;
            public double aPlates = 0.00;
            public bool isPlatesWeld = false;

            protected override List<string> GetMembersStringList(long Version)
            {
                List<string> members = new List<string>();
                members.Add("aPlate");
                members.Add("aWedge");
                members.Add("aWasher");
                members.Add("aStiff");
                members.Add("aBearn");
                members.Add("aPlates");
                members.Add("isPlatesWeld");
                return members;
            }
        }
    }
}
