/*
 * Copies bolt and weld connector data between the program's RbcsBolt and RbcsWeld objects and
 * steel objects in the SOLRADEX drawing, using a steel editor from ServiceT. Each method takes the
 * same path: it gets an editor, creates a new object when IDConnector is 0 or binds to an existing
 * id, then gets the data block and works through named attribute groups one at a time. The editor,
 * the data block, the current attribute group and the paramCount counter are shared fields of this
 * partial class, so each call overwrites whatever the previous call left in them. Writes end with
 * Accept, whose returned id is stored as ConnectorNumber, and the editor is then disposed.
 */
namespace SOLRADEX.GardeTro.RBCSParts
{
    using SOLRADEX.GardeTro.RBCSGeometry;

    public partial class RbcsSOLRADEXProcessor
    {
        /// <summary>
        /// Process the bolt data from the object.
        /// </summary>
        /// <param name="d">if true write, else read</param>
        private bool SyncBolt(RbcsBolt b, bool d)
        {
            // The d flag sets the direction: true copies the fields of b into the bolt object and
            // stores it, false fills b from the object's values. Both branches end with return
            // true, so the result carries no status.
            if (d)
            {
                // write data to SOLRADEX DWG from the RbcsBolt
                SteelEditor = ServiceT.CreateSteelEditor(Autodesk.SOLRADEX.Steel.eRBCS_OBJ.RBCS_ERB_BOLT, Autodesk.SOLRADEX.Steel.eRBCS_EDITOR.RBCS_EDITOR_TOP);
                // An IDConnector of 0 marks a bolt that is not yet in the drawing, so a new object
                // is created. Any other value binds the editor to that existing object, and the
                // setters below overwrite its values.
                if (b.IDConnector == 0) SteelEditor.Create();
                else SteelEditor.SetId(b.IDConnector);
                // GetData has to come after Create or SetId because the data block belongs to
                // whichever object the editor is bound to. Every GetAttribute call below reads
                // from this block.
                pData = SteelEditor.GetData();

                // general parameters
                SteelAttribute = pData.GetAttribute("RBCS_BOLT_A_GENERAL");
                // Each setter names a property inside the group fetched just before it, so a
                // property has to be set after its own group is fetched and before the next group
                // replaces SteelAttribute.
                SteelAttribute.SetDoubleValue("RBCS_BOLT_P_DIAMETER", b.Diameter);
                SteelAttribute.SetLongValue("RBCS_BOLT_P_MARK", b.Mark);
                SteelAttribute.SetStringValue("RBCS_BOLT_P_GRADE", b.Grade);
                SteelAttribute.SetStringValue("RBCS_BOLT_P_DESCR", b.Description);
                SteelAttribute.SetLongValue("RBCS_BOLT_P_AUTOLEN", b.AutoLength);
                SteelAttribute.SetStringValue("RBCS_BOLT_P_BOLTSTAND", b.BoltStandard);
                SteelAttribute.SetStringValue("RBCS_BOLT_P_NUTSTAND", b.NutStandard);
                SteelAttribute.SetStringValue("RBCS_BOLT_P_WASHSTAND", b.WasherStandard);
                SteelAttribute.SetStringValue("RBCS_BOLT_P_CLAMPSTAND", b.ClamRangeStandard);
                SteelAttribute.SetDoubleValue("RBCS_BOLT_P_EXACTLEN", b.ExactLength);
                SteelAttribute.SetDoubleValue("RBCS_BOLT_P_THREADLEN", b.ThreadLength);
                SteelAttribute.SetDoubleValue("RBCS_BOLT_P_PITCH", b.Pitch);
                SteelAttribute.SetLongValue("RBCS_BOLT_P_PATHVER", b.PathVerify);
                // Setting the shared field back to null between groups means a setter with no
                // fresh GetAttribute before it fails on null instead of writing into the previous
                // group.
                SteelAttribute = null;

                // included flags
                SteelAttribute = pData.GetAttribute("RBCS_BOLT_A_INCLUDE");
                // The nut presence flags are written with SetLongValue, so they are stored as
                // numbers, not bools, next to the washer counts and the depth and thickness
                // doubles.
                SteelAttribute.SetLongValue("RBCS_BOLT_P_ISNUT1", b.IsNut1);
                SteelAttribute.SetLongValue("RBCS_BOLT_P_ISNUT2", b.IsNut2);
                SteelAttribute.SetLongValue("RBCS_BOLT_P_HDWASHNUM", b.NumOfHeadWash);
                SteelAttribute.SetLongValue("RBCS_BOLT_P_NTWASHNUM", b.NumOfNutsWash);
                SteelAttribute.SetDoubleValue("RBCS_BOLT_P_NUT1DEPTH", b.Nut1Depth);
                SteelAttribute.SetDoubleValue("RBCS_BOLT_P_NUT2DEPTH", b.Nut2Depth);
                SteelAttribute.SetDoubleValue("RBCS_BOLT_P_WASH1THICK", b.HeadWashThick);
                SteelAttribute.SetDoubleValue("RBCS_BOLT_P_WASH2THICK", b.NutWashThick);
                SteelAttribute.SetDoubleValue("RBCS_BOLT_P_WASHTHICK", b.WasherThick);
                SteelAttribute.SetDoubleValue("RBCS_BOLT_P_WASHTHICKDEF", b.WasherThickDefault);
                SteelAttribute = null;

                // defining parameters
                SteelAttribute = pData.GetAttribute("RBCS_BOLT_A_DEFINE");
                // Origin, normal and direction all go through SetPoint3dValue. The two vectors are
                // converted with DotNet3DVector and stored as three-component values, just like
                // the point.
                SteelAttribute.SetPoint3dValue("RBCS_BOLT_P_ORIGIN", b.Origin.DotNet3DPoint);
                SteelAttribute.SetPoint3dValue("RBCS_BOLT_P_NORMAL", b.Normal.DotNet3DVector);
                SteelAttribute.SetPoint3dValue("RBCS_BOLT_P_DIRECT", b.Direction.DotNet3DVector);
                SteelAttribute = null;

                // attached parts
                SteelAttribute = pData.GetAttribute("RBCS_BOLT_A_PARTS");
                
                // The count of bolted parts is set as the multi-parameter size before any part id
                // is written. paramCount is a shared scratch field that each list below reuses.
                paramCount = b.BoltedParts.Count;
                SteelAttribute.SetParamNum("RBCS_BOLT_MP_PARTS", paramCount);
                for (int i = 0; i < b.BoltedParts.Count; i++) SteelAttribute.SetObjectIdValue("RBCS_BOLT_P_ADDPART", b.BoltedParts[i]);
                SteelAttribute = null;

                SteelAttribute = pData.GetAttribute("RBCS_BOLT_A_LISTS");
                
                paramCount = b.DiameterList.Count;
                // Empty lists are skipped: neither a count nor a value is written, so this code
                // leaves any stored count as it is. For three diameters, SetParamNum gets 3 and
                // the values go to indices 0, 1 and 2.
                if (paramCount != 0)
                {
                    SteelAttribute.SetParamNum("RBCS_BOLT_MP_DIAMLST", paramCount);
                    for (int i = 0; i < paramCount; i++) SteelAttribute.SetDoubleValue("RBCS_BOLT_MP_DIAMLST", b.DiameterList[i], i);
                }
                paramCount = b.GradeList.Count;
                if (paramCount != 0)
                {
                    SteelAttribute.SetParamNum("RBCS_BOLT_MP_GRADELST", paramCount);
                    for (int i = 0; i < paramCount; i++) SteelAttribute.SetStringValue("RBCS_BOLT_MP_GRADELST", b.GradeList[i], i);
                }
                SteelAttribute = null;

                // custom hole lists
                SteelAttribute = pData.GetAttribute("RBCS_BOLT_A_CUSTOMHOLES");
                
                // The six custom hole lists are written one after another under the same
                // empty-list guard, each with its own count. Nothing here checks that they have
                // the same length, so lists of different lengths are stored as given.
                paramCount = b.UsageOfInd.Count;
                if (paramCount != 0)
                {
                    SteelAttribute.SetParamNum("RBCS_BOLT_MPCUSTOMUSAGE", paramCount);
                    for (int i = 0; i < paramCount; i++) SteelAttribute.SetLongValue("RBCS_BOLT_MPCUSTOMUSAGE", b.UsageOfInd[i], i);
                }

                paramCount = b.PartInd.Count;
                if (paramCount != 0)
                {
                    SteelAttribute.SetParamNum("RBCS_BOLT_MP_CUSTOMINDEX", paramCount);
                    for (int i = 0; i < paramCount; i++) SteelAttribute.SetLongValue("RBCS_BOLT_MP_CUSTOMINDEX", b.PartInd[i], i);
                }

                paramCount = b.CustHoleDiam.Count;
                if (paramCount != 0)
                {
                    SteelAttribute.SetParamNum("RBCS_BOLT_MP_CUSTOMDIAM", paramCount);
                    for (int i = 0; i < paramCount; i++) SteelAttribute.SetDoubleValue("RBCS_BOLT_MP_CUSTOMDIAM", b.CustHoleDiam[i], i);
                }

                paramCount = b.UseSlotedHole.Count;
                if (paramCount != 0)
                {
                    SteelAttribute.SetParamNum("RBCS_BOLT_MP_CUSTOMISSLOT", paramCount);
                    for (int i = 0; i < paramCount; i++) SteelAttribute.SetLongValue("RBCS_BOLT_MP_CUSTOMISSLOT", b.UseSlotedHole[i], i);
                }

                paramCount = b.SlottingDist.Count;
                if (paramCount != 0)
                {
                    SteelAttribute.SetParamNum("RBCS_BOLT_MP_CUSTOMSLOTTED", paramCount);
                    for (int i = 0; i < paramCount; i++) SteelAttribute.SetDoubleValue("RBCS_BOLT_MP_CUSTOMSLOTTED", b.SlottingDist[i], i);
                }

                paramCount = b.RotationOfSlot.Count;
                if (paramCount != 0)
                {
                    SteelAttribute.SetParamNum("RBCS_BOLT_MP_CUSTOMROTATION", paramCount);
                    for (int i = 0; i < paramCount; i++) SteelAttribute.SetDoubleValue("RBCS_BOLT_MP_CUSTOMROTATION", b.RotationOfSlot[i], i);
                }
                SteelAttribute = null;

                // standard hole parameters
                SteelAttribute = pData.GetAttribute("RBCS_DRILL_A_GEN");
                
                // A drill diameter of 0 is not written, so any stored diameter stays. The slot
                // flag, slot value and rotation are written only when IsSlotted is nonzero. With
                // IsSlotted 0, none of the three is written.
                if (b.DrillDiam != 0) SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DIAM", b.DrillDiam);
                if (b.IsSlotted != 0)
                {
                    SteelAttribute.SetLongValue("RBCS_DRILL_P_ISSLOT", b.IsSlotted);
                    SteelAttribute.SetDoubleValue("RBCS_DRILL_P_SLOT", b.DrillSlotVal);
                    SteelAttribute.SetDoubleValue("RBCS_DRILL_P_ROTATE", b.DrillSlotAngle);
                }
                // The flange flags are written every time, whichever way the slot branch went.
                SteelAttribute.SetLongValue("RBCS_DRILL_P_BFLANGE", b.BottomFlange);
                SteelAttribute.SetLongValue("RBCS_DRILL_P_TFLANGE", b.TopFlange);
                SteelAttribute = null;

                // directrix map
                SteelAttribute = pData.GetAttribute("RBCS_DRILL_A_DRMAP");
                
                SteelAttribute.SetLongValue("RBCS_DRILL_P_TYPEMAP", b.MapType);
                SteelAttribute.SetLongValue("RBCS_DRILL_P_ROW", b.MapRows);
                SteelAttribute.SetLongValue("RBCS_DRILL_P_COL", b.MapCols);
                SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DROW", b.MapDistRow);
                SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DCOL", b.MapDistCol);
                SteelAttribute.SetLongValue("RBCS_DRILL_P_NUM", b.MapNum);
                SteelAttribute.SetDoubleValue("RBCS_DRILL_P_RAD", b.MapRadius);
                SteelAttribute.SetDoubleValue("RBCS_DRILL_P_ANGLE", b.MapAngle);
                SteelAttribute.SetLongValue("RBCS_DRILL_P_AUTO", b.MapAutofill);
                // Unlike the bolt lists above, the counts for the irregular row and column
                // distances are set even when they are zero, so an empty list writes a count of 0.
                SteelAttribute.SetParamNum("RBCS_DRILL_MP_DISTROWS", b.MapIrregDistRow.Count);
                for (int i = 0; i < b.MapIrregDistRow.Count; i++) SteelAttribute.SetDoubleValue("RBCS_DRILL_MP_DISTROWS", b.MapIrregDistRow[i], i);
                SteelAttribute.SetParamNum("RBCS_DRILL_MP_DISTCOLS", b.MapIrregDistCol.Count);
                for (int i = 0; i < b.MapIrregDistCol.Count; i++) SteelAttribute.SetDoubleValue("RBCS_DRILL_MP_DISTCOLS", b.MapIrregDistCol[i], i);
                SteelAttribute.SetLongValue("RBCS_DRILL_P_IDREF", b.MapRefPos);
                SteelAttribute = null;

                // hole offsets
                SteelAttribute = pData.GetAttribute("RBCS_DRILL_A_OFFSET");
                
                SteelAttribute.SetDoubleValue("RBCS_DRILL_P_XOFFSET", b.MapOffsetX);
                SteelAttribute.SetDoubleValue("RBCS_DRILL_P_YOFFSET", b.MapOffsetY);
                SteelAttribute.SetDoubleValue("RBCS_DRILL_P_SANGLE", b.MapStartBoltAngle);
                SteelAttribute = null;
                //
                // write final to database
                b.ConnectorNumber = SteelEditor.Accept();

                // After Accept the new object id in b.ConnectorNumber is handed to the steel tools, which save
                // that object as the registry defaults.
                Autodesk.SOLRADEX.Steel.IRbcsDotTools st = GardeTro.Rcad.GetSteelTools();
                st.saveDOToRegistryDefaults(b.ConnectorNumber);
                // The editor is disposed after the accepted object has been saved as defaults. The
                // shared SteelEditor field still refers to the disposed editor until the next
                // method assigns a new one.
                SteelEditor.Dispose();
            }
            else
            {
                // open, read main parameters
                SteelEditor = ServiceT.CreateSteelEditor(Autodesk.SOLRADEX.Steel.eRBCS_OBJ.RBCS_ERB_BOLT, Autodesk.SOLRADEX.Steel.eRBCS_EDITOR.RBCS_EDITOR_TOP);
                // The read branch binds the editor the same way. With IDConnector 0 a fresh object
                // is created, so the values read are those of that new object.
                if (b.IDConnector == 0) SteelEditor.Create();
                else SteelEditor.SetId(b.IDConnector);
                pData = SteelEditor.GetData();

                // general attributes
                SteelAttribute = pData.GetAttribute("RBCS_BOLT_A_GENERAL");
                // Each getter matches a setter in the write branch by property name. A property
                // added to one branch needs its counterpart in the other for the value to
                // round-trip.
                b.Diameter = SteelAttribute.GetDoubleValue("RBCS_BOLT_P_DIAMETER");
                b.Mark = SteelAttribute.GetLongValue("RBCS_BOLT_P_MARK");
                b.Grade = SteelAttribute.GetStringValue("RBCS_BOLT_P_GRADE");
                b.Description = SteelAttribute.GetStringValue("RBCS_BOLT_P_DESCR");
                b.AutoLength = SteelAttribute.GetLongValue("RBCS_BOLT_P_AUTOLEN");
                b.BoltStandard = SteelAttribute.GetStringValue("RBCS_BOLT_P_BOLTSTAND");
                b.NutStandard = SteelAttribute.GetStringValue("RBCS_BOLT_P_NUTSTAND");
                b.WasherStandard = SteelAttribute.GetStringValue("RBCS_BOLT_P_WASHSTAND");
                b.ClamRangeStandard = SteelAttribute.GetStringValue("RBCS_BOLT_P_CLAMPSTAND");
                b.ExactLength = SteelAttribute.GetDoubleValue("RBCS_BOLT_P_EXACTLEN");
                b.ThreadLength = SteelAttribute.GetDoubleValue("RBCS_BOLT_P_THREADLEN");
                b.Pitch = SteelAttribute.GetDoubleValue("RBCS_BOLT_P_PITCH");
                b.PathVerify = SteelAttribute.GetLongValue("RBCS_BOLT_P_PATHVER");
                SteelAttribute = null;

                // included geometry attributes
                SteelAttribute = pData.GetAttribute("RBCS_BOLT_A_INCLUDE");
                b.IsNut1 = SteelAttribute.GetLongValue("RBCS_BOLT_P_ISNUT1");
                b.IsNut2 = SteelAttribute.GetLongValue("RBCS_BOLT_P_ISNUT2");
                b.NumOfHeadWash = SteelAttribute.GetLongValue("RBCS_BOLT_P_HDWASHNUM");
                b.NumOfNutsWash = SteelAttribute.GetLongValue("RBCS_BOLT_P_NTWASHNUM");
                b.Nut1Depth = SteelAttribute.GetDoubleValue("RBCS_BOLT_P_NUT1DEPTH");
                b.Nut2Depth = SteelAttribute.GetDoubleValue("RBCS_BOLT_P_NUT2DEPTH");
                b.HeadWashThick = SteelAttribute.GetDoubleValue("RBCS_BOLT_P_WASH1THICK");
                b.NutWashThick = SteelAttribute.GetDoubleValue("RBCS_BOLT_P_WASH2THICK");
                b.WasherThick = SteelAttribute.GetDoubleValue("RBCS_BOLT_P_WASHTHICK");
                b.WasherThickDefault = SteelAttribute.GetDoubleValue("RBCS_BOLT_P_WASHTHICKDEF");
                SteelAttribute = null;

                // defining parameters
                SteelAttribute = pData.GetAttribute("RBCS_BOLT_A_DEFINE");
                // Stored three-component values are wrapped in the program's Point3d and Vector3d
                // types. The normal and direction are read with the same point getter they were
                // written with.
                b.Origin = new Point3d(SteelAttribute.GetPoint3dValue("RBCS_BOLT_P_ORIGIN"));
                b.Normal = new Vector3d(SteelAttribute.GetPoint3dValue("RBCS_BOLT_P_NORMAL"));
                b.Direction = new Vector3d(SteelAttribute.GetPoint3dValue("RBCS_BOLT_P_DIRECT"));
                // The inlet point, drill length and the two required lengths have no setter in the
                // write branch, so here they are only read from the object.
                b.InletPointValue = new Point3d(SteelAttribute.GetPoint3dValue("RBCS_BOLT_PINLET"));
                b.DrillLengthValue = SteelAttribute.GetDoubleValue("RBCS_BOLT_P_DRILLLEN");
                b.ReqChunkLengthValue = SteelAttribute.GetDoubleValue("RBCS_BOLT_P_RSLEN");
                b.ReqTreadLengthValue = SteelAttribute.GetDoubleValue("RBCS_BOLT_P_RTLEN");
                SteelAttribute = null;

                // attached parts
                SteelAttribute = pData.GetAttribute("RBCS_BOLT_A_PARTS");
                
                paramCount = SteelAttribute.GetParamNum("RBCS_BOLT_MP_PARTS");
                // Parts are appended with Add and the list is not cleared first. If b already
                // holds parts, the drawing's parts are added after them, and the same holds for
                // every list read below.
                for (int i = 0; i < paramCount; i++) b.BoltedParts.Add(SteelAttribute.GetObjectIdValue("RBCS_BOLT_MP_PARTS", i));
                // The bolt status comes from the parts group and is only read, never written.
                b.BoltStatusValue = SteelAttribute.GetLongValue("RBCS_BOLT_P_STATUS");
                SteelAttribute = null;

                // read bolt lists
                SteelAttribute = pData.GetAttribute("RBCS_BOLT_A_LISTS");
                
                // Read lists use their stored count with no zero guard. A count of 0 just leaves
                // the loop empty and the list unchanged.
                paramCount = SteelAttribute.GetParamNum("RBCS_BOLT_MP_DIAMLST");
                for (int i = 0; i < paramCount; i++) b.DiameterList.Add(SteelAttribute.GetDoubleValue("RBCS_BOLT_MP_DIAMLST", i));
                paramCount = SteelAttribute.GetParamNum("RBCS_BOLT_MP_GRADELST");
                for (int i = 0; i < paramCount; i++) b.GradeList.Add(SteelAttribute.GetStringValue("RBCS_BOLT_MP_GRADELST", i));
                SteelAttribute = null;

                // custom hole maps
                SteelAttribute = pData.GetAttribute("RBCS_BOLT_A_CUSTOMHOLES");
                
                // The six custom hole lists are read by their own stored counts, so lists that
                // were stored with different lengths come back with those lengths.
                paramCount = SteelAttribute.GetParamNum("RBCS_BOLT_MPCUSTOMUSAGE");
                for (int i = 0; i < paramCount; i++) b.UsageOfInd.Add(SteelAttribute.GetLongValue("RBCS_BOLT_MPCUSTOMUSAGE", i));
                paramCount = SteelAttribute.GetParamNum("RBCS_BOLT_MP_CUSTOMINDEX");
                for (int i = 0; i < paramCount; i++) b.PartInd.Add(SteelAttribute.GetLongValue("RBCS_BOLT_MP_CUSTOMINDEX", i));
                paramCount = SteelAttribute.GetParamNum("RBCS_BOLT_MP_CUSTOMDIAM");
                for (int i = 0; i < paramCount; i++) b.CustHoleDiam.Add(SteelAttribute.GetDoubleValue("RBCS_BOLT_MP_CUSTOMDIAM", i));
                paramCount = SteelAttribute.GetParamNum("RBCS_BOLT_MP_CUSTOMISSLOT");
                for (int i = 0; i < paramCount; i++) b.UseSlotedHole.Add(SteelAttribute.GetLongValue("RBCS_BOLT_MP_CUSTOMISSLOT", i));
                paramCount = SteelAttribute.GetParamNum("RBCS_BOLT_MP_CUSTOMSLOTTED");
                for (int i = 0; i < paramCount; i++) b.SlottingDist.Add(SteelAttribute.GetDoubleValue("RBCS_BOLT_MP_CUSTOMSLOTTED", i));
                paramCount = SteelAttribute.GetParamNum("RBCS_BOLT_MP_CUSTOMROTATION");
                for (int i = 0; i < paramCount; i++) b.RotationOfSlot.Add(SteelAttribute.GetDoubleValue("RBCS_BOLT_MP_CUSTOMROTATION", i));
                SteelAttribute = null;

                // standard hole parameters
                SteelAttribute = pData.GetAttribute("RBCS_DRILL_A_GEN");
                // All slot values are read whatever IsSlotted holds, while the write branch writes
                // them only when IsSlotted is nonzero.
                b.DrillDiam = SteelAttribute.GetDoubleValue("RBCS_DRILL_P_DIAM");
                b.IsSlotted = SteelAttribute.GetLongValue("RBCS_DRILL_P_ISSLOT");
                b.DrillSlotVal = SteelAttribute.GetDoubleValue("RBCS_DRILL_P_SLOT");
                b.DrillSlotAngle = SteelAttribute.GetDoubleValue("RBCS_DRILL_P_ROTATE");
                b.BottomFlange = SteelAttribute.GetLongValue("RBCS_DRILL_P_BFLANGE");
                b.TopFlange = SteelAttribute.GetLongValue("RBCS_DRILL_P_TFLANGE");
                SteelAttribute = null;

                // directrix map
                SteelAttribute = pData.GetAttribute("RBCS_DRILL_A_DRMAP");
                // Map type, grid size, spacings, radius, angle and autofill are plain values. The
                // irregular spacings that follow are lists sized by their stored counts.
                b.MapType = SteelAttribute.GetLongValue("RBCS_DRILL_P_TYPEMAP");
                b.MapRows = SteelAttribute.GetLongValue("RBCS_DRILL_P_ROW");
                b.MapCols = SteelAttribute.GetLongValue("RBCS_DRILL_P_COL");
                b.MapDistRow = SteelAttribute.GetDoubleValue("RBCS_DRILL_P_DROW");
                b.MapDistCol = SteelAttribute.GetDoubleValue("RBCS_DRILL_P_DCOL");
                b.MapNumValue = SteelAttribute.GetLongValue("RBCS_DRILL_P_NUM");
                b.MapRadius = SteelAttribute.GetDoubleValue("RBCS_DRILL_P_RAD");
                b.MapAngle = SteelAttribute.GetDoubleValue("RBCS_DRILL_P_ANGLE");
                b.MapAutofill = SteelAttribute.GetLongValue("RBCS_DRILL_P_AUTO");
                paramCount = SteelAttribute.GetParamNum("RBCS_DRILL_MP_DISTROWS");
                for (int i = 0; i < paramCount; i++) b.MapIrregDistRow.Add(SteelAttribute.GetDoubleValue("RBCS_DRILL_MP_DISTROWS", i));
                paramCount = SteelAttribute.GetParamNum("RBCS_DRILL_MP_DISTCOLS");
                for (int i = 0; i < paramCount; i++) b.MapIrregDistCol.Add(SteelAttribute.GetDoubleValue("RBCS_DRILL_MP_DISTCOLS", i));
                b.MapRefPos = SteelAttribute.GetLongValue("RBCS_DRILL_P_IDREF");
                SteelAttribute = null;

                // hole offsets
                SteelAttribute = pData.GetAttribute("RBCS_DRILL_A_OFFSET");
                b.MapOffsetX = SteelAttribute.GetDoubleValue("RBCS_DRILL_P_XOFFSET");
                b.MapOffsetY = SteelAttribute.GetDoubleValue("RBCS_DRILL_P_YOFFSET");
                b.MapStartBoltAngle = SteelAttribute.GetDoubleValue("RBCS_DRILL_P_SANGLE");
                SteelAttribute = null;
            
                // The read branch also ends with Accept, and the id it returns replaces
                // ConnectorNumber before the editor is disposed.
                b.ConnectorNumber = SteelEditor.Accept(); SteelEditor.Dispose(); 
            }
            return true;
        }

        /// <summary>
        /// Process weld object.
        /// </summary>
        private bool SyncWeld(RbcsWeld b, bool d)
        {
            // The editor is opened and the weld object created or bound before the direction
            // check. All value handling below happens in the d true branch.
            SteelEditor = ServiceT.CreateSteelEditor(Autodesk.SOLRADEX.Steel.eRBCS_OBJ.RBCS_ERB_WELD, Autodesk.SOLRADEX.Steel.eRBCS_EDITOR.RBCS_EDITOR_TOP);
            if (b.IDConnector == 0) SteelEditor.Create();
            else SteelEditor.SetId(b.IDConnector);
            pData = SteelEditor.GetData();

            if (d)
            {
                // flag records that the weld object was erased and its editor already disposed, so
                // the Accept and Dispose at the end are skipped.
                bool flag = false;

                // write data
                SteelAttribute = pData.GetAttribute("RBCS_WELD_A_GEN");
                // Type and marking are stored as long values and throat thickness as a double in
                // the general group.
                SteelAttribute.SetLongValue("RBCS_WELD_P_TYPE", b.WeldType);
                SteelAttribute.SetLongValue("RBCS_WELD_P_MARK", b.WeldMarking);
                SteelAttribute.SetDoubleValue("RBCS_WELD_P_THICK", b.WeldThick);
                SteelAttribute = null;

                SteelAttribute = pData.GetAttribute("RBCS_WELD_A_DEFINE");
                // The master and slave part ids both go into the define group, before any path
                // data is written.
                SteelAttribute.SetObjectIdValue("RBCS_WELD_P_MASTER", b.MasterPart);
                SteelAttribute.SetObjectIdValue("RBCS_WELD_P_SLAVE", b.SlavePart);
                SteelAttribute = null;

                // segmented parameters
                if (b is RbcsAutoWeld)
                {
                    // Automatic welds take this branch. Every other weld goes to the RbcsUserWeld
                    // cast in the else branch.
                    RbcsAutoWeld ra = (RbcsAutoWeld)b;

                    // erase if empty
                    if (ra.AutoWay.Count > 0 && ra.AutoWay.NumberFrags == 0)
                    {
                        // A path that has entries but zero fragments leaves nothing to weld. The
                        // object is erased and the editor disposed at once, and the weld is marked
                        // with ConnectorNumber 0 and status -1. A path with no entries at all goes
                        // to the else branch and writes a fragment count of 0.
                        SteelEditor.Erase(); flag = true;
                        SteelEditor.Dispose();
                        ra.ConnectorNumber = 0;
                        ra.status = -1;
                    }
                    else
                    {
                        // The fragment group count is set to NumberFrags before any fragment is
                        // filled. The loops below assume this equals the total number of fragments
                        // across all segments.
                        pData.SetAttributeNumber("RBCS_WELD_MA_FRAGS", ra.AutoWay.NumberFrags);
                        // i runs through the flat fragment range while z walks the segments and x
                        // the fragments within each one. For segments with 2 and 3 fragments, i
                        // takes 0 and 1 for segment 0, then 2, 3 and 4 for segment 1.
                        short i = 0;
                        for (int z = 0; z < ra.AutoWay.segments.Count; z++)
                        {
                            WeldSegment wld = ra.AutoWay.segments[z];
                            for (short x = 0; x < wld.frags.Count; x++, i++)
                            {
                                SteelAttribute = pData.GetAttribute("RBCS_WELD_MA_FRAGS", i);
                                // Each fragment slot stores its segment number z and its start and
                                // end parameters. These single values are passed index -1.
                                SteelAttribute.SetLongValue("RBCS_WELD_P_SEGMENT", z, -1);
                                SteelAttribute.SetDoubleValue("RBCS_WELD_P_SPOINT", wld.frags[x].SPoint, -1);
                                SteelAttribute.SetDoubleValue("RBCS_WELD_P_EPOINT", wld.frags[x].EPoint, -1);
                            }
                        }
                    }
                }
                else
                {
                    RbcsUserWeld ru = (RbcsUserWeld)b;
                    // A user weld gets one way attribute per segment. Its count is set before the
                    // loop gets each attribute by index.
                    pData.SetAttributeNumber("RBCS_WELD_MA_WAY", (short)ru.way.Count());
                    for (short i = 0; i < ru.way.Count(); i++)
                    {
                        WeldUserSegment us = ru.way.segments[i];
                        SteelAttribute = pData.GetAttribute("RBCS_WELD_MA_WAY", i);
                        // The waypoint count and both vector counts are set to the number of
                        // points, and the bulge count to the size of the bulge list, before values
                        // are written at their indices.
                        SteelAttribute.SetParamNum("RBCS_WELD_P_WAYPOINT", us.Points.Count);
                        SteelAttribute.SetParamNum("RBCS_WELD_P_WAYMASTERVECTOR", us.Points.Count);
                        SteelAttribute.SetParamNum("RBCS_WELD_P_WAYSLAVEVECTOR", us.Points.Count);
                        SteelAttribute.SetParamNum("RBCS_WELD_P_WAYBULGE", us.Bulges.Count);
                        for (int z = 0; z < us.Points.Count; z++)
                        {
                            bool fff = false;
                            SteelAttribute.SetPoint3dValue("RBCS_WELD_P_WAYPOINT", us.Points[z].DotNet3DPoint, z);
                            // A bulge is written only for indices below the bulge count. With 4
                            // points and 3 bulges, point 3 gets no bulge.
                            if (z < us.Bulges.Count)
                            {
                                SteelAttribute.SetDoubleValue("RBCS_WELD_P_WAYBULGE", us.Bulges[z], z);
                                fff = true;
                            }
                            // fff chooses which normal is written: the arc normal for a point that
                            // has a bulge, the plain normal otherwise. In both cases it is written
                            // only when a normal exists at that index.
                            if (fff)
                            {
                                if (z < us.Normals.Count) SteelAttribute.SetPoint3dValue("RBCS_WELD_P_WAYARCNORMAL", us.Normals[z].DotNet3DVector);
                            }
                            else
                            {
                                if (z < us.Normals.Count) SteelAttribute.SetPoint3dValue("RBCS_WELD_P_WAYNORMAL", us.Normals[z].DotNet3DVector);
                            }
                        }
                        // add master and slave vectors
                        if (ru.wayMasterVector.Count > 0 && i < ru.wayMasterVector.Count) SteelAttribute.SetPoint3dValue("RBCS_WELD_P_WAYMASTERVECTOR", ru.wayMasterVector[i].DotNet3DVector, i);
                        // The master and slave vectors are picked by segment index i and guarded
                        // by their list lengths, so a segment with no vector is skipped instead of
                        // failing.
                        if (ru.waySlaveVector.Count > 0 && i < ru.waySlaveVector.Count) SteelAttribute.SetPoint3dValue("RBCS_WELD_P_WAYSLAVEVECTOR", ru.waySlaveVector[i].DotNet3DVector, i);
                    }
                }

                // Accept runs only when the weld was not erased. The id it returns becomes the
                // weld's ConnectorNumber, and the editor is then disposed.
                if (SteelEditor != null && !flag)
                {
                    b.ConnectorNumber = SteelEditor.Accept(); 
                    SteelEditor.Dispose();
                }
            }
            return true;
        }

        /// <summary>
        /// This method checks if weld is defined by the user.
        /// </summary>
        /// <param name="b">SOLRADEX Weld id.</param>
        /// <returns>True or false</returns>
        internal bool IsUserDefined(int b)
        {
            // This binds straight to the given weld id with no Create fallback, reads only the
            // user-defined flag from the define group, and closes and disposes the editor before
            // the flag is checked.
            SteelEditor = ServiceT.CreateSteelEditor(Autodesk.SOLRADEX.Steel.eRBCS_OBJ.RBCS_ERB_WELD, Autodesk.SOLRADEX.Steel.eRBCS_EDITOR.RBCS_EDITOR_TOP);
            SteelEditor.SetId(b);
            pData = SteelEditor.GetData();
            SteelAttribute = pData.GetAttribute("RBCS_WELD_A_DEFINE");
            int r = SteelAttribute.GetLongValue("RBCS_WELD_P_USERDEF");  
            SteelEditor.Close();
            SteelEditor.Dispose();

            // Only a flag of 0 gives false. Any other value, negative ones included, counts as
            // user defined.
            if (r == 0) return false;
            return true;
        }

        /// <summary>
        /// Read automatic weld parameters from drawing.
        /// </summary>
        internal void ReadAutoWeld(RbcsAutoWeld b)
        {
            // The weld is bound or created as in SyncWeld. Its general and define values are
            // written first, and only then are the status and the path read back.
            SteelEditor = ServiceT.CreateSteelEditor(Autodesk.SOLRADEX.Steel.eRBCS_OBJ.RBCS_ERB_WELD, Autodesk.SOLRADEX.Steel.eRBCS_EDITOR.RBCS_EDITOR_TOP);
            if (b.IDConnector == 0) SteelEditor.Create();
            else SteelEditor.SetId(b.IDConnector);
            pData = SteelEditor.GetData();

            // write general params
            SteelAttribute = pData.GetAttribute("RBCS_WELD_A_GEN");
            SteelAttribute.SetLongValue("RBCS_WELD_P_TYPE", b.WeldType);
            SteelAttribute.SetLongValue("RBCS_WELD_P_MARK", b.WeldMarking);
            SteelAttribute.SetDoubleValue("RBCS_WELD_P_THICK", b.WeldThick);
            SteelAttribute = null;

            SteelAttribute = pData.GetAttribute("RBCS_WELD_A_DEFINE");
            SteelAttribute.SetObjectIdValue("RBCS_WELD_P_MASTER", b.MasterPart);
            SteelAttribute.SetObjectIdValue("RBCS_WELD_P_SLAVE", b.SlavePart);

            // The stored status is read from the define group after the master and slave ids have
            // been written to it.
            b.status = SteelAttribute.GetLongValue("RBCS_WELD_P_STATUS");
            SteelAttribute = null;

            // if saved state is normal read real fragments
            if (b.Status == 0)
            {
                // The segments are cleared before they are refilled, so the path is replaced
                // rather than added to. With any other status the existing segments stay as they
                // are.
                b.AutoWay.segments.Clear();
                // The number of way attributes gives the segment count, and each attribute's
                // waypoint count gives that segment's points. Two way attributes with 3 and 5
                // points give 2 segments of 3 and 5 points.
                int frgQty = pData.GetAttributeNumber("RBCS_WELD_MA_WAY");

                for (int z = 0; z < frgQty; z++)
                {
                    SteelAttribute = pData.GetAttribute("RBCS_WELD_MA_WAY", (short)z);
                    int ccrt = SteelAttribute.GetParamNum("RBCS_WELD_P_WAYPOINT");
                    WeldSegment wld = new WeldSegment();
                    for (int x = 0; x < ccrt; x++)
                    {
                        Autodesk.SOLRADEX.Common.RbctDotPoint3d pnt = SteelAttribute.GetPoint3dValue("RBCS_WELD_P_WAYPOINT", x);
                        // Each stored point is wrapped in the program's Point3d before it is added
                        // to the segment, and the segment is added to the path only after all of
                        // its points are in.
                        Point3d pp = new Point3d(pnt);
                        wld.points.Add(pp);
                    }
                    b.AutoWay.segments.Add(wld);
                }
            }
            // Accept stores the values written above and sets ConnectorNumber. Close and Dispose
            // then end the editor's use.
            b.ConnectorNumber = SteelEditor.Accept(); 
            SteelEditor.Close();
            SteelEditor.Dispose();
        }
    }
}
