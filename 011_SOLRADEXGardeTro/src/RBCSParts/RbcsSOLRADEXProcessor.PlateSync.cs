/*
 * Moves one plate's data between an RbcsPlate object and the part store in one of two directions,
 * chosen by the caller's flag. On the write path it opens a part editor, writes the plate's
 * general, material, shape and placement attributes unless the plate is a base part, removes the
 * machinings whose owner matches p.IDConn, appends one machining entry per item in p.Machinings,
 * and commits. On the read path it opens the same kind of editor and fills the plate's fields from
 * the stored attributes. Both paths reuse the instance fields SteelEditor, pData, SteelAttribute,
 * paramCount and inletPoint as scratch, so after the call they hold whatever the last step left in
 * them.
 */
using System;
using System.Linq;

using Autodesk.SOLRADEX.Root;
using Autodesk.SOLRADEX.Steel;
using Autodesk.SOLRADEX.Common;

using SOLRADEX.GardeTro.RBCSMachinings;
using SOLRADEX.GardeTro.RBCSGeometry;

namespace SOLRADEX.GardeTro.RBCSParts
{
    public partial class RbcsSOLRADEXProcessor
    {
        /// <summary>
        /// The writeToDatabase flag picks the direction: true copies p into the stored part, false
        /// copies the stored part into p. Both paths finish by calling Accept, store the returned
        /// id in p.PartId, and then dispose the editor. Every path that runs to the end returns
        /// true, so the result reports no failure; any exception thrown by the editor or attribute
        /// calls reaches the caller instead.
        /// </summary>
        private bool SyncPlateWithDatabase(RbcsPlate p, bool writeToDatabase)
        {
            // The counters i1 to i9 are declared once for the whole method; i9 is shared by
            // several loops that run one after another, so none of them sees another's value.
            int i1;
            int i2;
            int i3;
            int i4;
            int i5;
            int i6;
            int i7;
            int i8;
            int i9;

            // Write path: copies p into the part store.
            if (writeToDatabase == true)
            {
                // An IDPart of 0 means the plate has no stored part yet, so Create makes a new
                // one; any other value makes SetId open the existing part so its attributes are
                // overwritten in place.
                SteelEditor = this.ServiceT.CreateSteelEditor(eRBCS_OBJ.RBCS_OBJ_PART, eRBCS_EDITOR.RBCS_EDITOR_NEW);
                if (p.IDPart == 0)
                {
                    this.SteelEditor.Create();
                }
                else
                    this.SteelEditor.SetId(p.IDPart);

                // pData is the attribute container for this editor session, and every GetAttribute
                // call below goes through it, so it must be fetched after Create or SetId has
                // chosen the part.
                this.pData = this.SteelEditor.GetData();

                // A base part skips every plate attribute write and goes straight to the machining
                // step, so its stored shape, material and placement stay as they were; only its
                // machinings are rebuilt.
                if (!p.IsBasePart)
                {
                    // The attribute calls follow one pattern: fetch a named attribute group, set
                    // its values (index -1 for a single value, 0 and up for one slot of a
                    // multi-valued parameter), then clear SteelAttribute before the next group.
                    this.SteelAttribute = this.pData.GetAttribute("RBCS_PART_A_GENERAL", -1);
                    this.SteelAttribute.SetLongValue("RBCS_PART_P_SUBPART", p.isSubPart, -1);
                    this.SteelAttribute = null;

                    // The plate type written here decides below which shape values are stored, and
                    // the read path checks the same field to decide which values to load.
                    this.SteelAttribute = this.pData.GetAttribute("RBCS_PLT_A_GEN", -1);
                    this.SteelAttribute.SetLongValue("RBCS_PLT_P_TYPE", p.PlateType, -1);
                    this.SteelAttribute = null;

                    this.SteelAttribute = this.pData.GetAttribute("RBCS_A_MAT", -1);
                    this.SteelAttribute.SetStringValue("RBCS_P_MAT_NAME", p.Material, -1);
                    this.SteelAttribute.SetStringValue("RBCS_PART_P_FINISH_SURF", p.FinishSurface, -1);
                    this.SteelAttribute = null;

                    this.SteelAttribute = this.pData.GetAttribute("RBCS_A_FAM", -1);
                    this.SteelAttribute.SetStringValue("RBCS_P_FAM_NAME", p.Family, -1);
                    this.SteelAttribute = null;

                    // SteelAttribute keeps pointing at the shape group until the contour block
                    // ends, so thickness, size, chamfer lists and contour points all go into one
                    // group.
                    this.SteelAttribute = this.pData.GetAttribute("RBCS_PLT_A_SHAPE", -1);
                    this.SteelAttribute.SetDoubleValue("RBCS_PLT_P_THICKN", p.Thick, -1);

                    // Only type 0 stores length and width and only type 1 stores a radius; any
                    // other type writes neither, so for type 2 those fields stay as they were in
                    // the store.
                    if (p.PlateType == 0)
                    {
                        this.SteelAttribute.SetDoubleValue("RBCS_PLT_P_LENGTH", p.Length, -1);
                        this.SteelAttribute.SetDoubleValue("RBCS_PLT_P_WIDTH", p.With, -1);
                    }

                    if (p.PlateType == 1)
                        this.SteelAttribute.SetDoubleValue("RBCS_PLT_P_RADIUS", p.PlateRadius, -1);

                    // Insertion surface, offset and the three Dx, Dy, Dr values are written for
                    // every plate type.
                    this.SteelAttribute.SetLongValue("RBCS_PLT_P_INSURF", p.InsertSurf, -1);
                    this.SteelAttribute.SetDoubleValue("RBCS_PLT_P_OFFSET", p.Offset, -1);
                    this.SteelAttribute.SetDoubleValue("RBCS_PLT_P_DX", p.Dx, -1);
                    this.SteelAttribute.SetDoubleValue("RBCS_PLT_P_DY", p.Dy, -1);
                    this.SteelAttribute.SetDoubleValue("RBCS_PLT_P_DR", p.Dr, -1);

                    // Each list parameter is sized with SetParamNum before its slots are filled.
                    // For example, four entries in ChamfType give SetParamNum 4 and then writes at
                    // slots 0, 1, 2 and 3; an empty list gives a count of 0 and the loop does not
                    // run.
                    this.paramCount = p.ChamfType.Count;
                    this.SteelAttribute.SetParamNum("RBCS_PLT_MP_CHAMFTYPE", this.paramCount);
                    for (i1 = 0; i1 < this.paramCount; i1++)
                    {
                        this.SteelAttribute.SetLongValue("RBCS_PLT_MP_CHAMFTYPE", p.ChamfType[i1], i1);
                    }

                    // The two distance lists and the radius list are sized from their own counts,
                    // so nothing here makes ChamfType, ChamfDist1, ChamfDist2 and ChamfRadius keep
                    // the same length.
                    this.paramCount = p.ChamfDist1.Count;
                    this.SteelAttribute.SetParamNum("RBCS_PLT_MP_CHAMFDIST1", this.paramCount);
                    for (i2 = 0; i2 < this.paramCount; i2++)
                    {
                        this.SteelAttribute.SetDoubleValue("RBCS_PLT_MP_CHAMFDIST1", p.ChamfDist1[i2], i2);
                    }

                    this.paramCount = p.ChamfDist2.Count;
                    this.SteelAttribute.SetParamNum("RBCS_PLT_MP_CHAMFDIST2", this.paramCount);
                    for (i3 = 0; i3 < this.paramCount; i3++)
                    {
                        this.SteelAttribute.SetDoubleValue("RBCS_PLT_MP_CHAMFDIST2", p.ChamfDist2[i3], i3);
                    }

                    this.paramCount = p.ChamfRadius.Count;
                    this.SteelAttribute.SetParamNum("RBCS_PLT_MP_CHAMFRADIUS", this.paramCount);
                    for (i4 = 0; i4 < this.paramCount; i4++)
                    {
                        this.SteelAttribute.SetDoubleValue("RBCS_PLT_MP_CHAMFRADIUS", p.ChamfRadius[i4], i4);
                    }

                    // Only type 2 stores a contour made of segment start points and bulge values;
                    // for other types these parameters are not written.
                    if (p.PlateType == 2)
                    {
                        // The contour is stored in 2D: each StartSegPoint gives up its X and Y and
                        // its Z is dropped. For example, (120.5, 40, 7) is stored as (120.5, 40)
                        // and comes back from the read path as (120.5, 40, 0).
                        this.paramCount = p.StartSegPoint.Count;
                        this.SteelAttribute.SetParamNum("RBCS_PLT_P_SPOINT", this.paramCount);
                        for (i5 = 0; i5 < this.paramCount; i5++)
                        {
                            this.inletPoint = new RbctDotPoint2d(p.StartSegPoint[i5].X, p.StartSegPoint[i5].Y);
                            this.SteelAttribute.SetPoint2dValue("RBCS_PLT_P_SPOINT", this.inletPoint, i5);
                        }

                        // Bulges are sized from their own count, independent of the start points,
                        // so the stored counts match only if p keeps the two lists the same
                        // length.
                        this.paramCount = p.Bulge.Count;
                        this.SteelAttribute.SetParamNum("RBCS_PLT_P_BULGE", this.paramCount);
                        for (i6 = 0; i6 < this.paramCount; i6++)
                        {
                            this.SteelAttribute.SetDoubleValue("RBCS_PLT_P_BULGE", p.Bulge[i6], i6);
                        }
                    }
                    this.SteelAttribute = null;

                    // The placement frame is stored as three 3D values: the origin from mPoint,
                    // the normal from ZVector and the direction from XVector. No Y vector is
                    // written, and the read path rebuilds the Matrix from these three alone.
                    RbctDotPoint3d origin = new RbctDotPoint3d(p.Matrix.mPoint.X, p.Matrix.mPoint.Y, p.Matrix.mPoint.Z);
                    this.SteelAttribute = this.pData.GetAttribute("RBCS_PLT_A_DEFINE", -1);
                    this.SteelAttribute.SetPoint3dValue("RBCS_PLT_P_ORIGIN", origin, -1);

                    // The origin object is reused to carry the normal, and the origin value was
                    // written just before its components are overwritten.
                    origin.x = p.Matrix.ZVector.X;
                    origin.y = p.Matrix.ZVector.Y;
                    origin.z = p.Matrix.ZVector.Z;
                    this.SteelAttribute.SetPoint3dValue("RBCS_PLT_P_NORMAL", origin, -1);

                    // The same object then carries the X direction, written right after its
                    // components are set.
                    origin.x = p.Matrix.XVector.X;
                    origin.y = p.Matrix.XVector.Y;
                    origin.z = p.Matrix.XVector.Z;
                    this.SteelAttribute.SetPoint3dValue("RBCS_PLT_P_DIRECT", origin, -1);
                    this.SteelAttribute = null;
                }

                // Before new machinings are appended, the existing entries are scanned so that
                // those owned by p.IDConn can be removed. Each item in p.Machinings is later
                // written with p.IDConn as its owner, so on each save the set owned by this
                // connection is rebuilt from p.Machinings.
                this.SteelAttribute = this.pData.GetAttribute("RBCS_PART_A_MACH", -1);
                // The number of machining entries currently on the part; when it is 0 the loop
                // below does not run.
                int num = this.SteelAttribute.GetLongValue("RBCS_MACH_P_COUNT", -1);
                // The loop runs from the last entry down to 0. If removing an entry shifts the
                // entries after it, the lower indices still to be visited stay valid.
                for (i7 = num - 1; i7 >= 0; i7--)
                {
                    // Making entry i7 the active machining makes the following type and
                    // define-attribute reads refer to that entry.
                    this.SteelAttribute.SetLongValue("RBCS_MACH_P_ACTIVE", i7, -1);
                    // The type string of the active entry picks which define group holds its owner
                    // id.
                    String tipo = this.SteelAttribute.GetStringValue("RBCS_MACH_P_TYPE", -1);

                    // IDMach starts at 0 and keeps that value for any type not listed below. Such
                    // an entry is treated as owned by 0 and is removed when p.IDConn is also 0.
                    IRbCSDotAttribute attMach = null;
                    int IDMach = 0;
                    // The owner is found by looking up the define attribute for the machining's
                    // type. Split machinings are written with an owner below and are matched the
                    // same way.
                    switch (tipo)
                    {
                        case "RBCS_FITLINE_OBJ":
                            attMach = pData.GetAttribute("RBCS_FITLINE_A_DEFINE", -1);
                            IDMach = attMach.GetObjectIdValue("RBCS_FITLINE_P_OWNER", -1);
                            break;
                        case "RBCS_FITPLINE_OBJ":
                            attMach = pData.GetAttribute("RBCS_FITPLINE_A_DEFINE", -1);
                            IDMach = attMach.GetObjectIdValue("RBCS_FITPLINE_P_OWNER", -1);
                            break;
                        case "RBCS_FITOBJ_OBJ":
                            attMach = pData.GetAttribute("RBCS_FITOBJ_A_DEFINE", -1);
                            IDMach = attMach.GetObjectIdValue("RBCS_FITOBJ_P_OWNER", -1);
                            break;
                        case "RBCS_DRILL_OBJ":
                            attMach = pData.GetAttribute("RBCS_DRILL_A_DEFINE", -1);
                            IDMach = attMach.GetObjectIdValue("RBCS_DRILL_P_OWNER", -1);
                            break;
                        case "RBCS_BENTLINE_OBJ":
                            attMach = pData.GetAttribute("RBCS_BENTLINE_A_DEFINE", -1);
                            IDMach = attMach.GetObjectIdValue("RBCS_BENTLINE_P_OWNER", -1);
                            break;
                        case "RBCS_SPLIT_OBJ":
                            attMach = pData.GetAttribute("RBCS_SPLIT_A_DEFINE", -1);
                            IDMach = attMach.GetObjectIdValue("RBCS_SPLIT_P_OWNER", -1);
                            break;
                    }

                    // Only entries whose owner id equals p.IDConn are removed; machinings with
                    // other owners are left alone. For example, with p.IDConn 57, an entry whose
                    // owner is 57 is removed and one whose owner is 12 is kept.
                    if (IDMach == p.IDConn)
                    {
                        // The removal request is passed with the entry's index i7 as the slot
                        // argument.
                        SteelAttribute.SetObjectIdValue("RBCS_MACH_P_REMOVE", 0, i7);
                    }
                }

                // A null Machinings list skips the append step, so the plate ends up with only the
                // entries that survived the removal loop.
                if (p.Machinings != null)
                {
                    // Items are handled by their runtime type. An item matching none of the five
                    // checked types is skipped without a write and without an error.
                    for (i8 = 0; i8 < p.Machinings.Count; i8++)
                    {
                        // Every branch starts by writing a type name to RBCS_MACH_P_APPEND, which
                        // adds a new entry of that type. The define and value groups fetched
                        // afterwards are then written onto that new entry.
                        if (p.Machinings[i8] is RbcsFitObjMachining)
                        {
                            RbcsFitObjMachining MachiningFit = (RbcsFitObjMachining)(p.Machinings[i8]);

                            // Appending a fit-object entry creates the slot that the following
                            // group writes fill.
                            this.SteelAttribute = this.pData.GetAttribute("RBCS_PART_A_MACH", -1);
                            this.SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_FITOBJ_OBJ", -1);
                            this.SteelAttribute = null;

                            // The owner is set to p.IDConn, the same id the removal loop compares
                            // against on a later save.
                            this.SteelAttribute = this.pData.GetAttribute("RBCS_FITOBJ_A_DEFINE", -1);
                            this.SteelAttribute.SetObjectIdValue("RBCS_FITOBJ_P_OWNER", p.IDConn, -1);
                            this.SteelAttribute = null;

                            // Fit and intersection type codes and the flags are stored as plain
                            // numbers taken straight from the machining object.
                            this.SteelAttribute = this.pData.GetAttribute("RBCS_FITOBJ_A_GEN", -1);
                            this.SteelAttribute.SetLongValue("RBCS_FITOBJ_P_TYPFIT", MachiningFit.TypeFit, -1);
                            this.SteelAttribute.SetLongValue("RBCS_FITOBJ_P_TYPINT", MachiningFit.TypeInt, -1);
                            this.SteelAttribute.SetLongValue("RBCS_FITOBJ_P_INTFIL", MachiningFit.IntFil, -1);
                            this.SteelAttribute.SetLongValue("RBCS_FITOBJ_P_OUTERPLANE", MachiningFit.ToFase, -1);
                            this.SteelAttribute = null;

                            // Six gap values, slots 0 to 5, go into their own group.
                            this.SteelAttribute = this.pData.GetAttribute("RBCS_FITOBJ_A_GAP", -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP0", MachiningFit.Gap0, -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP1", MachiningFit.Gap1, -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP2", MachiningFit.Gap2, -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP3", MachiningFit.Gap3, -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP4", MachiningFit.Gap4, -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP5", MachiningFit.Gap5, -1);
                            this.SteelAttribute = null;

                            // Five chamfer sizes are stored with a matching flag for each,
                            // followed by radius and the XR, YR values.
                            this.SteelAttribute = this.pData.GetAttribute("RBCS_FITOBJ_A_CHAMF", -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM1", MachiningFit.Chamfer1, -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM2", MachiningFit.Chamfer2, -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM3", MachiningFit.Chamfer3, -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM4", MachiningFit.Chamfer4, -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM5", MachiningFit.Chamfer5, -1);
                            this.SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM1", MachiningFit.IsCham1, -1);
                            this.SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM2", MachiningFit.IsCham2, -1);
                            this.SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM3", MachiningFit.IsCham3, -1);
                            this.SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM4", MachiningFit.IsCham4, -1);
                            this.SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM5", MachiningFit.IsCham5, -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_RAD", MachiningFit.Radius, -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_XR", MachiningFit.XR, -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_YR", MachiningFit.YR, -1);
                            this.SteelAttribute = null;

                            // Stores the id of the part that makes this cut, taken from IDFitPart.
                            this.SteelAttribute = this.pData.GetAttribute("RBCS_FITOBJ_A_CUTBY", -1);
                            this.SteelAttribute.SetObjectIdValue("RBCS_FITOBJ_P_CUTBY", MachiningFit.IDFitPart, -1);
                            this.SteelAttribute = null;

                        }
                        else if (p.Machinings[i8] is RbcsDrillMachining)
                        {
                            // Drill branch: the entry is appended, the owner is set, and the
                            // remaining drill values are spread over the general, map, offset and
                            // define groups.
                            RbcsDrillMachining MachiningDrill = (RbcsDrillMachining)(p.Machinings[i8]);

                            this.SteelAttribute = this.pData.GetAttribute("RBCS_PART_A_MACH", -1);
                            this.SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_DRILL_OBJ", -1);
                            this.SteelAttribute = null;

                            // Setting the owner to p.IDConn lets the removal loop find this drill
                            // on the next save.
                            this.SteelAttribute = this.pData.GetAttribute("RBCS_DRILL_A_DEFINE", -1);
                            this.SteelAttribute.SetObjectIdValue("RBCS_DRILL_P_OWNER", p.IDConn, -1);
                            this.SteelAttribute = null;

                            // The general group holds hole size, depth, slot and bolt values; the
                            // Is fields are stored as numbers, not as booleans.
                            this.SteelAttribute = this.pData.GetAttribute("RBCS_DRILL_A_GEN", -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DIAM", MachiningDrill.Diam, -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DEPTHVAL", MachiningDrill.DephVal, -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_SLOT", MachiningDrill.Slot, -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_ROTATE", MachiningDrill.Rotate, -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_BOLTDIAM",MachiningDrill.Boltdiam, -1);
                            this.SteelAttribute.SetLongValue("RBCS_DRILL_P_ISDEPTH", MachiningDrill.IsDepth, -1);
                            this.SteelAttribute.SetLongValue("RBCS_DRILL_P_ISSLOT", MachiningDrill.IsSlot, -1);
                            this.SteelAttribute.SetLongValue("RBCS_DRILL_P_BFLANGE", MachiningDrill.BFlange, -1);
                            this.SteelAttribute.SetLongValue("RBCS_DRILL_P_TFLANGE", MachiningDrill.TFlange, -1);
                            this.SteelAttribute.SetLongValue("RBCS_DRILL_P_ISBOLT", MachiningDrill.IsBolt, -1);
                            this.SteelAttribute.SetStringValue("RBCS_DRILL_P_GRADE", MachiningDrill.Grade, -1);
                            this.SteelAttribute = null;

                            // The map group holds the hole pattern: spacing, radius, angle, the
                            // two distance lists, and the row, column and count values.
                            this.SteelAttribute = this.pData.GetAttribute("RBCS_DRILL_A_DRMAP", -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DROW", MachiningDrill.DRow, -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DCOL", MachiningDrill.DCol, -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_RAD", MachiningDrill.RadMap, -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_ANGLE", MachiningDrill.Angle, -1);
                            // Both distance lists are sized before either is filled, and each is
                            // sized from its own count. For example, three row distances and two
                            // column distances give counts 3 and 2, with slots 0 to 2 and 0 to 1
                            // written.
                            this.SteelAttribute.SetParamNum("RBCS_DRILL_P_DISTROWS", MachiningDrill.DistRows.Count);
                            this.SteelAttribute.SetParamNum("RBCS_DRILL_P_DISTCOLS", MachiningDrill.DistCols.Count);
                            for (i9 = 0; i9 < MachiningDrill.DistRows.Count; i9++)
                            {
                                this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DISTROWS", MachiningDrill.DistRows[i9], i9);
                            }
                            for (i9 = 0; i9 < MachiningDrill.DistCols.Count; i9++)
                            {
                                this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DISTCOLS", MachiningDrill.DistCols[i9], i9);
                            }
                            this.SteelAttribute.SetLongValue("RBCS_DRILL_P_TYPEMAP", MachiningDrill.TypeMap, -1);
                            this.SteelAttribute.SetLongValue("RBCS_DRILL_P_ROW", MachiningDrill.Row, -1);
                            this.SteelAttribute.SetLongValue("RBCS_DRILL_P_COL", MachiningDrill.Col, -1);
                            this.SteelAttribute.SetLongValue("RBCS_DRILL_P_NUM", MachiningDrill.Num, -1);
                            this.SteelAttribute.SetLongValue("RBCS_DRILL_P_AUTO", MachiningDrill.AutoFill, -1);
                            this.SteelAttribute.SetLongValue("RBCS_DRILL_P_IDREF", MachiningDrill.IDRef, -1);
                            this.SteelAttribute = null;

                            // The offset group takes the X and Y offsets and an angle value from
                            // the drill's Angle property.
                            this.SteelAttribute = this.pData.GetAttribute("RBCS_DRILL_A_OFFSET", -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_XOFFSET", MachiningDrill.XOffset, -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_YOFFSET", MachiningDrill.YOffset, -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_SANGLE", MachiningDrill.Angle, -1);
                            this.SteelAttribute = null;

                            // The drill's placement is written last, as origin, normal and
                            // direction on its define group.
                            this.SteelAttribute = this.pData.GetAttribute("RBCS_DRILL_A_DEFINE", -1);
                            this.SteelAttribute.SetPoint3dValue("RBCS_DRILL_P_ORIGIN", MachiningDrill.Origin.DotNet3DPoint, -1);
                            this.SteelAttribute.SetPoint3dValue("RBCS_DRILL_P_NORMAL", MachiningDrill.Normal.DotNet3DVector, -1);
                            this.SteelAttribute.SetPoint3dValue("RBCS_DRILL_P_DIRECT", MachiningDrill.Direction.DotNet3DVector, -1);
                            this.SteelAttribute = null; 
                        }
                        else if (p.Machinings[i8] is RbcsFitLineMachining)
                        {
                            // Fit-line branch: the entry is appended, the owner is set, and then
                            // only an origin and a normal are stored, with no direction.
                            RbcsFitLineMachining MachiningFitLine = (RbcsFitLineMachining)(p.Machinings[i8]);

                            this.SteelAttribute = this.pData.GetAttribute("RBCS_PART_A_MACH", -1);
                            this.SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_FITLINE_OBJ", -1);
                            this.SteelAttribute = null;

                            // The owner goes into the same define group that the removal loop
                            // reads for RBCS_FITLINE_OBJ entries.
                            this.SteelAttribute = this.pData.GetAttribute("RBCS_FITLINE_A_DEFINE", -1);
                            this.SteelAttribute.SetObjectIdValue("RBCS_FITLINE_P_OWNER", p.IDConn, -1);
                            this.SteelAttribute = null;

                            // The define group is fetched again after being cleared, so origin and
                            // normal are written to the same group that holds the owner.
                            this.SteelAttribute = this.pData.GetAttribute("RBCS_FITLINE_A_DEFINE", -1);
                            this.SteelAttribute.SetPoint3dValue("RBCS_FITLINE_P_ORIGIN", MachiningFitLine.Origin.DotNet3DPoint, -1);
                            this.SteelAttribute.SetPoint3dValue("RBCS_FITLINE_P_NORMAL", MachiningFitLine.Normal.DotNet3DVector, -1);
                            this.SteelAttribute = null;
                        }
                        else if (p.Machinings[i8] is RbcsFitPLineMachining)
                        {
                            // Fit-polyline branch: after the append and owner write, the frame is
                            // stored on the single define group, and the outline goes into a
                            // multi-entry define group with one entry per start point.
                            RbcsFitPLineMachining MachiningFitPLine = (RbcsFitPLineMachining)(p.Machinings[i8]);

                            this.SteelAttribute = this.pData.GetAttribute("RBCS_PART_A_MACH", -1);
                            this.SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_FITPLINE_OBJ", -1);
                            this.SteelAttribute = null;

                            // The owner goes into the same define group that the removal loop
                            // reads for RBCS_FITPLINE_OBJ entries.
                            this.SteelAttribute = this.pData.GetAttribute("RBCS_FITPLINE_A_DEFINE", -1);
                            this.SteelAttribute.SetObjectIdValue("RBCS_FITPLINE_P_OWNER", p.IDConn, -1);
                            this.SteelAttribute = null;

                            // Origin, normal and direction are written before the polyline is
                            // oriented, so they are not affected by AlignPolylineDirection.
                            this.SteelAttribute = this.pData.GetAttribute("RBCS_FITPLINE_A_DEFINE", -1);
                            this.SteelAttribute.SetPoint3dValue("RBCS_FITPLINE_P_ORIGIN", MachiningFitPLine.Origin.DotNet3DPoint, -1);
                            this.SteelAttribute.SetPoint3dValue("RBCS_FITPLINE_P_NORMAL", MachiningFitPLine.Normal.DotNet3DVector, -1);
                            this.SteelAttribute.SetPoint3dValue("RBCS_FITPLINE_P_DIRECT", MachiningFitPLine.Direction.DotNet3DVector, -1);
                            // The number of polyline define entries is set from the StartPoint
                            // count before orientation. This assumes AlignPolylineDirection does not
                            // change that count.
                            this.pData.SetAttributeNumber("RBCS_FITPLINE_MA_DEFINE", (short)MachiningFitPLine.StartPoint.Count);

                            // The curve is oriented before its points and bulges are written, so
                            // the stored polyline already follows the orientation AlignPolylineDirection
                            // applies.
                            AlignPolylineDirection(ref  MachiningFitPLine);

                            // Each point i9 is written to entry i9 of the multi-entry group, also
                            // at slot i9. For example, point 2 goes to entry 2, slot 2. Bulge[i9]
                            // is read for every start point, so the bulge list must hold at least
                            // as many values as StartPoint.
                            for (i9 = 0; i9 < MachiningFitPLine.StartPoint.Count; i9++)
                            {
                                // The attribute is fetched per entry because each vertex lives in
                                // its own entry of RBCS_FITPLINE_MA_DEFINE.
                                this.SteelAttribute = this.pData.GetAttribute("RBCS_FITPLINE_MA_DEFINE", (short)i9);
                                RbctDotPoint2d point2d = new RbctDotPoint2d();
                                point2d.x = MachiningFitPLine.StartPoint[i9].X;
                                point2d.y = MachiningFitPLine.StartPoint[i9].Y;
                                this.SteelAttribute.SetPoint2dValue("RBCS_FITPLINE_P_SPOINT", point2d, i9);
                                // Each bulge is stored next to its start point in the same entry
                                // and slot, so the point at i9 and bulge i9 stay paired.
                                this.SteelAttribute.SetDoubleValue("RBCS_FITPLINE_P_BULGE", MachiningFitPLine.Bulge[i9], i9);
                            }
                            this.SteelAttribute = null;
                        }
                        else if (p.Machinings[i8] is RbcsBentPlateMachining)
                        {
                            // A new bent-line entry is appended first, and its attributes are set
                            // on that entry.
                            RbcsBentPlateMachining MachiningBentPlate = (RbcsBentPlateMachining)(p.Machinings[i8]);

                            this.SteelAttribute = this.pData.GetAttribute("RBCS_PART_A_MACH", -1);
                            this.SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_BENTLINE_OBJ", -1);
                            this.SteelAttribute = null;

                            // The bent line's frame goes onto the define group of the entry just
                            // appended.
                            this.SteelAttribute = this.pData.GetAttribute("RBCS_BENTLINE_A_DEFINE", -1);
                            this.SteelAttribute.SetPoint3dValue("RBCS_BENTLINE_P_ORIGIN", MachiningBentPlate.Origin.DotNet3DPoint, -1);
                            this.SteelAttribute.SetPoint3dValue("RBCS_BENTLINE_P_NORMAL", MachiningBentPlate.Normal.DotNet3DVector, -1);
                            this.SteelAttribute.SetPoint3dValue("RBCS_BENTLINE_P_DIRECT", MachiningBentPlate.Direction.DotNet3DVector, -1);
                            this.SteelAttribute = null;

                            // The owner is set on the same define group after the frame, so the
                            // removal loop on a later save can find this entry.
                            this.SteelAttribute = this.pData.GetAttribute("RBCS_BENTLINE_A_DEFINE", -1);
                            this.SteelAttribute.SetObjectIdValue("RBCS_BENTLINE_P_OWNER", p.IDConn, -1);
                            this.SteelAttribute = null;

                            // Bend angle and radius are stored as doubles and the location as a
                            // number in the general group.
                            this.SteelAttribute = this.pData.GetAttribute("RBCS_BENTLINE_A_GEN", -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_BENTLINE_P_ANGLE", MachiningBentPlate.Angle, -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_BENTLINE_P_RADIUS", MachiningBentPlate.Radius, -1);
                            this.SteelAttribute.SetLongValue("RBCS_BENTLINE_A_LOCATION", MachiningBentPlate.Location, -1);
                            this.SteelAttribute = null;
                        }
                        else if (p.Machinings[i8] is RbcsSplitMergeMachining)
                        {
                            // Split branch: the entry is appended, the owner is set, and then the
                            // split distance, split point and segment count are stored on the
                            // define group.
                            RbcsSplitMergeMachining MachiningSplitPlate = (RbcsSplitMergeMachining)(p.Machinings[i8]);

                            this.SteelAttribute = this.pData.GetAttribute("RBCS_PART_A_MACH", -1);
                            this.SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_SPLIT_OBJ", -1);
                            this.SteelAttribute = null;

                            this.SteelAttribute = this.pData.GetAttribute("RBCS_SPLIT_A_DEFINE", -1);
                            this.SteelAttribute.SetObjectIdValue("RBCS_SPLIT_P_OWNER", p.IDConn, -1);
                            this.SteelAttribute = null;

                            // The define group is fetched again after the owner write, so the
                            // split values land on the same group as the owner.
                            this.SteelAttribute = this.pData.GetAttribute("RBCS_SPLIT_A_DEFINE", -1);
                            this.SteelAttribute.SetDoubleValue("RBCS_SPLIT_P_SPLDIST", MachiningSplitPlate.SplDist, -1);
                            this.SteelAttribute.SetPoint3dValue("RBCS_SPLIT_P_SPLPOINT", MachiningSplitPlate.SplitPoint.DotNet3DPoint, -1);
                            this.SteelAttribute.SetLongValue("RBCS_SPLIT_P_NUMSEGM", MachiningSplitPlate.NumSegment, -1);
                            this.SteelAttribute = null;
                        }
                    }
                }

                // Accept commits everything above and returns the part id, which is stored in
                // p.PartId. The editor is disposed only after this, so its data must not be used
                // past this point.
                p.PartId = this.SteelEditor.Accept();
                // Dispose runs only when Accept returns normally, because there is no try/finally
                // around these steps.
                this.SteelEditor.Dispose();
            }
            else
            {
                // Read path: copies the stored part into p. It opens the editor the same way as
                // the write path, so an IDPart of 0 still creates a new part, and the values are
                // then read from that new part.
                SteelEditor = this.ServiceT.CreateSteelEditor(eRBCS_OBJ.RBCS_OBJ_PART, eRBCS_EDITOR.RBCS_EDITOR_NEW);
                if (p.IDPart == 0)
                {
                    this.SteelEditor.Create();
                }
                else
                    this.SteelEditor.SetId(p.IDPart);

                // Unlike the write path, nothing here checks IsBasePart, so plate attributes are
                // read for every part.
                this.pData = this.SteelEditor.GetData();

                // The plate type is read first because the shape block below uses it to decide
                // which size values to load.
                this.SteelAttribute = this.pData.GetAttribute("RBCS_PLT_A_GEN", -1);
                p.PlateType = this.SteelAttribute.GetLongValue("RBCS_PLT_P_TYPE", -1);
                this.SteelAttribute = null;

                this.SteelAttribute = this.pData.GetAttribute("RBCS_A_MAT", -1);
                p.Material = this.SteelAttribute.GetStringValue("RBCS_P_MAT_NAME", -1);
                p.FinishSurface = this.SteelAttribute.GetStringValue("RBCS_PART_P_FINISH_SURF", -1);
                this.SteelAttribute = null;

                this.SteelAttribute = this.pData.GetAttribute("RBCS_A_FAM", -1);
                p.Family = this.SteelAttribute.GetStringValue("RBCS_P_FAM_NAME", -1);
                this.SteelAttribute = null;

                // The shape group stays current through thickness, size, chamfer lists and contour
                // points, the same layout the write path uses.
                this.SteelAttribute = this.pData.GetAttribute("RBCS_PLT_A_SHAPE", -1);
                p.Thick = this.SteelAttribute.GetDoubleValue("RBCS_PLT_P_THICKN", -1);

                // Length and width are loaded only for type 0 and the radius only for type 1; for
                // any other type those fields of p are left unchanged.
                if (p.PlateType == 0)
                {
                    p.Length = this.SteelAttribute.GetDoubleValue("RBCS_PLT_P_LENGTH", -1);
                    p.With = this.SteelAttribute.GetDoubleValue("RBCS_PLT_P_WIDTH", -1);
                }

                if (p.PlateType == 1)
                    p.PlateRadius = this.SteelAttribute.GetDoubleValue("RBCS_PLT_P_RADIUS", -1);

                p.InsertSurf = this.SteelAttribute.GetLongValue("RBCS_PLT_P_INSURF", -1);
                p.Offset = this.SteelAttribute.GetDoubleValue("RBCS_PLT_P_OFFSET", -1);
                p.Dx = this.SteelAttribute.GetDoubleValue("RBCS_PLT_P_DX", -1);
                p.Dy = this.SteelAttribute.GetDoubleValue("RBCS_PLT_P_DY", -1);
                p.Dr = this.SteelAttribute.GetDoubleValue("RBCS_PLT_P_DR", -1);

                // Each list is read by asking the stored count and then reading slots 0 up to
                // count minus 1. Values are added with Add, so a list ends up holding only the
                // stored values when it starts out empty.
                this.paramCount = this.SteelAttribute.GetParamNum("RBCS_PLT_MP_CHAMFTYPE");
                for (i1 = 0; i1 < this.paramCount; i1++)
                {
                    p.ChamfType.Add(this.SteelAttribute.GetLongValue("RBCS_PLT_MP_CHAMFTYPE", i1));
                }

                this.paramCount = this.SteelAttribute.GetParamNum("RBCS_PLT_MP_CHAMFDIST1");
                for (i2 = 0; i2 < this.paramCount; i2++)
                {
                    p.ChamfDist1.Add(this.SteelAttribute.GetDoubleValue("RBCS_PLT_MP_CHAMFDIST1", i2));
                }

                this.paramCount = this.SteelAttribute.GetParamNum("RBCS_PLT_MP_CHAMFDIST2");
                for (i3 = 0; i3 < this.paramCount; i3++)
                {
                    p.ChamfDist2.Add(this.SteelAttribute.GetDoubleValue("RBCS_PLT_MP_CHAMFDIST2", i3));
                }

                this.paramCount = this.SteelAttribute.GetParamNum("RBCS_PLT_MP_CHAMFRADIUS");
                for (i4 = 0; i4 < this.paramCount; i4++)
                {
                    p.ChamfRadius.Add(this.SteelAttribute.GetDoubleValue("RBCS_PLT_MP_CHAMFRADIUS", i4));
                }

                // Contour points and bulges are loaded only for type 2, matching the write path.
                if (p.PlateType == 2)
                {
                    this.paramCount = this.SteelAttribute.GetParamNum("RBCS_PLT_P_SPOINT");
                    for (i5 = 0; i5 < this.paramCount; i5++)
                    {

                        // Stored points are 2D, so each is turned into a Point3d with Z set to
                        // 0.0.
                        this.inletPoint = this.SteelAttribute.GetPoint2dValue("RBCS_PLT_P_SPOINT", i5);
                        p.StartSegPoint.Add(new Point3d(inletPoint.x, inletPoint.y, 0.0));
                    }

                    this.paramCount = this.SteelAttribute.GetParamNum("RBCS_PLT_P_BULGE");
                    for (i6 = 0; i6 < this.paramCount; i6++)
                    {
                        p.Bulge.Add(this.SteelAttribute.GetDoubleValue("RBCS_PLT_P_BULGE", i6));
                    }
                }
                this.SteelAttribute = null;

                // The general group supplies the bounding box corners and the sub-part flag.
                this.SteelAttribute = this.pData.GetAttribute("RBCS_PART_A_GENERAL", -1);

                // The part's bounding box is read into m_minB_Point (minimum corner) and m_maxB_Point (maximum
                // corner). The write path never sets these values.
                this.minPoint = this.SteelAttribute.GetPoint3dValue("RBCS_P_MIN", -1);
                this.maxPoint = this.SteelAttribute.GetPoint3dValue("RBCS_P_MAX", -1);
                p.m_minB_Point = new Point3d(this.minPoint.x, this.minPoint.y, this.minPoint.z);
                p.m_maxB_Point = new Point3d(this.maxPoint.x, this.maxPoint.y, this.maxPoint.z);
                // The sub-part flag is read back here; on the write path it is written only for
                // parts that are not base parts.
                p.isSubPart = this.SteelAttribute.GetLongValue("RBCS_PART_P_SUBPART", -1);
                this.SteelAttribute = null;

                // A new Matrix replaces whatever p held, and only its origin, X vector and Z
                // vector are set from the stored values.
                this.SteelAttribute = this.pData.GetAttribute("RBCS_PLT_A_DEFINE", -1);
                p.Matrix = new Matrix();
                p.Matrix.mPoint = new Point3d(this.SteelAttribute.GetPoint3dValue("RBCS_PLT_P_ORIGIN", -1));
                // The stored direction becomes XVector and the stored normal becomes ZVector, the
                // reverse of the mapping used by the write path.
                p.Matrix.XVector = new Vector3d(this.SteelAttribute.GetPoint3dValue("RBCS_PLT_P_DIRECT", -1));
                p.Matrix.ZVector = new Vector3d(this.SteelAttribute.GetPoint3dValue("RBCS_PLT_P_NORMAL", -1));
                this.SteelAttribute = null;

                // The stored machining count decides how many entries the loop below visits; when
                // it is 0, nothing is visited.
                this.SteelAttribute = this.pData.GetAttribute("RBCS_PART_A_MACH", -1);
                this.paramCount = this.SteelAttribute.GetParamNum("RBCS_MACH_P_COUNT");
                if (this.paramCount != 0)
                {
                    // Each entry in turn becomes the active machining. No machining values are
                    // read back into p, so p.Machinings is not filled on this path.
                    for (i9 = 0; i9 < this.paramCount; i9++)
                    {
                        this.SteelAttribute.SetLongValue("RBCS_MACH_P_ACTIVE", i9, -1);
                    }
                }

                // The read path also commits through Accept and overwrites p.PartId with the
                // returned id.
                p.PartId = this.SteelEditor.Accept();

                this.SteelEditor.Dispose();
            }
            // Both paths reach this point when no call throws, so the caller always receives true.
            return true;
        }
    }
}
