/*
 * Synchronizes one grate part between an in-memory RbcsGrate and the steel database through a
 * steel editor, in a direction chosen by isNew. With isNew true it pushes the grate's plate,
 * material, family, grate, shape, chamfer and contour values into named attributes. It then
 * removes the machinings owned by the grate's connection and appends every machining in
 * gPart.Machinings under that connection id before accepting the editor. With isNew false it opens
 * the same kind of editor and fills gPart from the stored attributes instead, including bounding
 * points, the orientation matrix and the chamfer and contour lists. Both paths work through the
 * class fields SteelEditor, pData, SteelAttribute, paramCount, inletPoint, minPoint, maxPoint and
 * ocsMatrix, so two calls must not run at the same time.
 */
using System;
using System.Windows.Forms;
using Autodesk.SOLRADEX.Common;
using Autodesk.SOLRADEX.Steel;
using SOLRADEX.GardeTro.RBCSMachinings;

namespace SOLRADEX.GardeTro.RBCSParts
{
    public partial class RbcsSOLRADEXProcessor             //Collector for part and GLOBAL informations, Read and create DotDb objects. Translation from IDotDb to Rbcs
    {
        #region Instances

        #region Write
        /// <summary>
        /// Writes gPart into the database when isNew is true and reads it back from the database
        /// when isNew is false. In both directions IDPart decides the target: 0 creates a new
        /// object, and any other value binds the editor to that existing object. gPart must not be
        /// null, and its list members must already exist. Every path that finishes returns true,
        /// and PartId is set from the editor's Accept result in both branches.
        /// </summary>
        private bool SyncPartData(RbcsGrate gPart, bool isNew)
        {
            // Loop indices by use: k for the indexed plate writes, g for the backward walk over
            // stored machinings, u for the drill row and column distances, ll for polyline points,
            // m for the indexed reads, and v and p for the 4x4 matrix cells. gPoint and the tmp*
            // locals hold one value or one machining at a time.
            RbctDotPoint3d gPoint;
            int k;
            int g;
            int f;
            int m;
            string tmpS;
            IRbCSDotAttribute tmpAtr;
            int tmpI;
            RbcsFitObjMachining tmpMach;
            RbcsDrillMachining tmpDrill;
            int u;
            RbcsFitLineMachining tmpLine;
            RbcsFitPLineMachining tmpPLine;
            int ll;
            RbctDotPoint2d tmpPt;
            RbcsBentPlateMachining tmpBent;
            RbcsSplitMergeMachining tmpSplit;
            int v;
            int p;

            // Chooses the direction of the sync. The true branch copies gPart into the database
            // object, and the false branch copies the database object into gPart.
            if (isNew == true)
            {
                // Opens a part editor in create mode. Create or SetId below then decides whether a
                // fresh object is made or an existing one is edited.
                SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.RBCS_PART_OBJ, eRBCS_EDITOR.RBCS_EDITOR_CREATE);
                // An IDPart of 0 means the grate has no database object yet, so Create makes one.
                // Any other id is bound with SetId, and the writes below overwrite that object's
                // attributes.
                if (gPart.IDPart == 0)
                {
                    SteelEditor.Create();
                }
                else
                {
                    SteelEditor.SetId(gPart.IDPart);
                }
                // pData is fetched only after Create or SetId, so every GetAttribute call below
                // addresses the chosen object.
                pData = SteelEditor.GetData();
            
                // For a base part, the whole geometry and attribute block is skipped and only the
                // machining cleanup and append sections run.
                if (!gPart.IsBasePart)  //it Can't be a base part
                {
                    //plate Parameters
                    SteelAttribute = pData.GetAttribute("RBCS_PLT_A_GEN", -1);
                    // PlateType is stored first and also gates the shape writes further down: 0
                    // writes length and width, 1 writes the radius, and 2 writes the contour
                    // points and bulges.
                    SteelAttribute.SetLongValue("RBCS_PLT_P_TYPE", gPart.PlateType);
                    // SteelAttribute is set to null after each group, and each group fetches its
                    // own attribute with GetAttribute before it writes anything.
                    SteelAttribute = null;
                    //material Parameters
                    SteelAttribute = pData.GetAttribute("RBCS_A_MAT", -1);
                    SteelAttribute.SetStringValue("RBCS_P_MAT_NAME", gPart.Material);
                    SteelAttribute.SetStringValue("RBCS_PART_P_FINISH_SURF", gPart.FinishSurface);
                    SteelAttribute = null;
                    //Family Parameters
                    SteelAttribute = pData.GetAttribute("RBCS_A_FAM", -1);
                    SteelAttribute.SetStringValue("RBCS_P_FAM_NAME", gPart.Family);
                    SteelAttribute = null;
                    //Grate Parameters
                    SteelAttribute = pData.GetAttribute("RBCS_GRATE_A_GEN", -1);
                    SteelAttribute.SetStringValue("RBCS_GRATE_P_DESCR", gPart.Description);
                    SteelAttribute.SetDoubleValue("RBCS_GRATE_P_UNIWEIGHT", gPart.UnitWeight);
                    SteelAttribute.SetDoubleValue("RBCS_GRATE_P_CARRYANGLE", gPart.CarryAngle);
                    //Plate Parameters
                    SteelAttribute.SetDoubleValue("RBCS_PLT_P_THICKN", gPart.Thick);
                    SteelAttribute.SetLongValue("RBCS_PLT_P_INSURF", gPart.InsertSurf);
                    SteelAttribute.SetLongValue("RBCS_PART_P_SUBPART", gPart.isSubPart);
                    // One gPoint instance carries the origin from Matrix.mPoint. It is then
                    // refilled in place with ZVector for the normal and with XVector for the
                    // direction, each right before its SetPoint3dValue call.
                    gPoint = new RbctDotPoint3d(gPart.Matrix.mPoint.X, gPart.Matrix.mPoint.Y, gPart.Matrix.mPoint.Z);
                    SteelAttribute.SetPoint3dValue("RBCS_PLT_P_ORIGIN", gPoint);
                    gPoint.x = gPart.Matrix.ZVector.X; gPoint.y = gPart.Matrix.ZVector.Y; gPoint.z = gPart.Matrix.ZVector.Z;
                    SteelAttribute.SetPoint3dValue("RBCS_PLT_P_NORMAL", gPoint);
                    gPoint.x = gPart.Matrix.XVector.X; gPoint.y = gPart.Matrix.XVector.Y; gPoint.z = gPart.Matrix.XVector.Z;
                    SteelAttribute.SetPoint3dValue("RBCS_PLT_P_DIRECT", gPoint);
                    SteelAttribute = null;
                    //Shape
                    SteelAttribute = pData.GetAttribute("RBCS_PLT_A_SHAPE", -1);
                    //Rect-Oval Shape
                    if (gPart.PlateType == 0)
                    {
                        // Written only for PlateType 0. With is the member name as it stands on
                        // RbcsGrate.
                        SteelAttribute.SetDoubleValue("RBCS_PLT_P_LENGTH", gPart.Length);
                        SteelAttribute.SetDoubleValue("RBCS_PLT_P_WIDTH", gPart.With);
                    }
                    //Circular Shape
                    if (gPart.PlateType == 1)
                    {
                        // Written only for PlateType 1. For other types the radius parameter is
                        // not touched by this call.
                        SteelAttribute.SetDoubleValue("RBCS_PLT_P_RADIUS", gPart.PlateRadius);
                    }
                    //all Shape
                    SteelAttribute.SetDoubleValue("RBCS_PLT_P_OFFSET", gPart.Offset);
                    // Offset and the Dx, Dy and Dr values are written for every plate type,
                    // outside the type checks.
                    SteelAttribute.SetDoubleValue("RBCS_PLT_P_DX", gPart.Dx);
                    SteelAttribute.SetDoubleValue("RBCS_PLT_P_DY", gPart.Dy);
                    SteelAttribute.SetDoubleValue("RBCS_PLT_P_DR", gPart.Dr);
                    //chamfers
                    paramCount = gPart.ChamfType.Count;
                    // SetParamNum sizes the multi-valued parameter before the indexed writes fill
                    // slots 0 to count-1. For example, three chamfer types give SetParamNum 3 and
                    // writes at indices 0, 1 and 2, while an empty list sets a count of 0 and
                    // writes no values.
                    SteelAttribute.SetParamNum("RBCS_PLT_MP_CHAMFTYPE", paramCount);
                    for (k = 0; k < paramCount; k++)
                    {
                        SteelAttribute.SetLongValue("RBCS_PLT_MP_CHAMFTYPE", gPart.ChamfType[k], k);
                    }
                    paramCount = gPart.ChamfDist1.Count;
                    // Each chamfer list is sized from its own Count. Nothing checks that
                    // ChamfType, ChamfDist1, ChamfDist2 and ChamfRadius have the same length.
                    SteelAttribute.SetParamNum("RBCS_PLT_MP_CHAMFDIST1", paramCount);
                    for (k = 0; k < paramCount; k++)
                    {
                        SteelAttribute.SetDoubleValue("RBCS_PLT_MP_CHAMFDIST1", gPart.ChamfDist1[k], k);
                    }
                    paramCount = gPart.ChamfDist2.Count;
                    SteelAttribute.SetParamNum("RBCS_PLT_MP_CHAMFDIST2", paramCount);
                    for (k = 0; k < paramCount; k++)
                    {
                        SteelAttribute.SetDoubleValue("RBCS_PLT_MP_CHAMFDIST2", gPart.ChamfDist2[k], k);
                    }
                    paramCount = gPart.ChamfRadius.Count;
                    SteelAttribute.SetParamNum("RBCS_PLT_MP_CHAMFRADIUS", paramCount);
                    for (k = 0; k < paramCount; k++)
                    {
                        SteelAttribute.SetDoubleValue("RBCS_PLT_MP_CHAMFRADIUS", gPart.ChamfRadius[k], k);
                    }
                    //contours
                    if (gPart.PlateType == 2)
                    {
                        // Contour data is written only for PlateType 2. Start points and bulges
                        // get separate counts taken from their own lists.
                        paramCount = gPart.StartSegPoint.Count;
                        SteelAttribute.SetParamNum("RBCS_PLT_P_SPOINT", paramCount);
                        for (k = 0; k < paramCount; k++)
                        {
                            // Only X and Y of each start point are stored. The shared inletPoint
                            // field is replaced with a new 2D point on every pass.
                            inletPoint = new RbctDotPoint2d(gPart.StartSegPoint[k].X, gPart.StartSegPoint[k].Y);
                            SteelAttribute.SetPoint2dValue("RBCS_PLT_P_SPOINT", inletPoint, k);
                        }
                        paramCount = gPart.Bulge.Count;
                        SteelAttribute.SetParamNum("RBCS_PLT_P_BULGE", paramCount);
                        for (k = 0; k < paramCount; k++)
                        {
                            SteelAttribute.SetDoubleValue("RBCS_PLT_P_BULGE", gPart.Bulge[k], k);
                        }
                    }
                    SteelAttribute = null;
                }

                //machining
                SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH", -1);
                // f is the number of machinings already on the part. The loop below walks indices
                // from f-1 down to 0, so removing entry g leaves the indices of the entries not
                // yet visited unchanged. When f is 0 the body never runs.
                f = SteelAttribute.GetLongValue("RBCS_MACH_P_COUNT", -1);
                //machinings cleaning of conn removed
                for (g = f - 1; g >= 0; g--)
                {
                    // Makes entry g the active machining, so the type string and define attributes
                    // read next refer to that entry.
                    SteelAttribute.SetLongValue("RBCS_MACH_P_ACTIVE", g);
                    tmpS = SteelAttribute.GetStringValue("RBCS_MACH_P_TYPE", -1);
                    // tmpAtr and tmpI are reset on every pass, so a type that matches no case
                    // compares an owner of 0, not a value left over from the previous entry.
                    tmpAtr = null;
                    tmpI = 0;
                    // Each known machining type maps to its own define attribute and owner
                    // parameter, and the owner's object id is read from there.
                    switch (tmpS)
                    {
                        case "RBCS_FITLINE_OBJ":
                            tmpAtr = pData.GetAttribute("RBCS_FITLINE_A_DEFINE", -1);
                            tmpI = tmpAtr.GetObjectIdValue("RBCS_FITLINE_P_OWNER");
                            break;
                        case "RBCS_FITPLINE_OBJ":
                            tmpAtr = pData.GetAttribute("RBCS_FITPLINE_A_DEFINE", -1);
                            tmpI = tmpAtr.GetObjectIdValue("RBCS_FITPLINE_P_OWNER");
                            break;
                        case "RBCS_FITOBJ_OBJ":
                            tmpAtr = pData.GetAttribute("RBCS_FITOBJ_A_DEFINE", -1);
                            tmpI = tmpAtr.GetObjectIdValue("RBCS_FITOBJ_P_OWNER");
                            break;
                        case "RBCS_DRILL_OBJ":
                            tmpAtr = pData.GetAttribute("RBCS_DRILL_A_DEFINE", -1);
                            tmpI = tmpAtr.GetObjectIdValue("RBCS_DRILL_P_OWNER");
                            break;
                        case "RBCS_BENTLINE_OBJ":
                            tmpAtr = pData.GetAttribute("RBCS_BENTLINE_A_DEFINE");
                            tmpI = tmpAtr.GetObjectIdValue("RBCS_BENTLINE_P_OWNER");
                            break;
                        case "RBCS_SPLIT_OBJ":
                            tmpAtr = pData.GetAttribute("RBCS_SPLIT_A_DEFINE", -1);
                            tmpI = tmpAtr.GetObjectIdValue("RBCS_SPLIT_P_OWNER");
                            break;
                    }
                    // A machining whose owner equals the grate's connection id is removed. Because
                    // unmatched types keep tmpI at 0, they are removed as well when IDConn is 0.
                    if (tmpI == gPart.IDConn)
                    {
                        // The removal request is made against entry index g. Running this before
                        // the append loop means a repeated sync replaces the connection's
                        // machinings instead of piling up duplicates.
                        SteelAttribute.SetObjectIdValue("RBCS_MACH_P_REMOVE", 0, g);
                    }
                }
                //machinings add
                if (gPart.Machinings.Count != 0)
                {
                    // Appends each machining in list order. Each branch first appends an entry of
                    // its type string, then sets the owner to IDConn and writes the type's
                    // parameters. A machining that matches none of the type tests is skipped with
                    // nothing written.
                    for (int t1 = 0; t1 < gPart.Machinings.Count; t1++)
                    {
                        // The is-tests are checked in sequence and only the first one that matches
                        // runs, so the order matters if one machining class derives from another.
                        if (gPart.Machinings[t1] is RbcsFitObjMachining)
                        {
                            tmpMach = (RbcsFitObjMachining)gPart.Machinings[t1];
                            SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH", -1);
                            SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_FITOBJ_OBJ");
                            SteelAttribute = null;
                            // The owner id is written through the machining's own define
                            // attribute, under the parameter name of the same type.
                            SteelAttribute = pData.GetAttribute("RBCS_FITOBJ_A_DEFINE", -1);
                            SteelAttribute.SetObjectIdValue("RBCS_FITOBJ_P_OWNER", gPart.IDConn);
                            SteelAttribute = null;
                            SteelAttribute = pData.GetAttribute("RBCS_FITOBJ_A_GEN", -1);
                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_TYPFIT", tmpMach.TypeFit);
                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_TYPINT", tmpMach.TypeInt);
                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_INTFIL", tmpMach.IntFil);
                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_OUTERPLANE", tmpMach.ToFase);
                            SteelAttribute = null;
                            SteelAttribute = pData.GetAttribute("RBCS_FITOBJ_A_GAP", -1);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP0", tmpMach.Gap0);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP1", tmpMach.Gap1);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP2", tmpMach.Gap2);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP3", tmpMach.Gap3);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP4", tmpMach.Gap4);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP5", tmpMach.Gap5);
                            SteelAttribute = null;
                            SteelAttribute = pData.GetAttribute("RBCS_FITOBJ_A_CHAMF", -1);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM1", tmpMach.Chamfer1);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM2", tmpMach.Chamfer2);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM3", tmpMach.Chamfer3);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM4", tmpMach.Chamfer4);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM5", tmpMach.Chamfer5);
                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM1", tmpMach.IsCham1);
                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM2", tmpMach.IsCham2);
                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM3", tmpMach.IsCham3);
                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM4", tmpMach.IsCham4);
                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM5", tmpMach.IsCham5);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_RAD", tmpMach.Radius);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_XR", tmpMach.XR);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_YR", tmpMach.YR);
                            SteelAttribute = null;
                        }
                        else if (gPart.Machinings[t1] is RbcsDrillMachining)
                        {
                            // Drill branch: the owner id written next is the same IDConn that the
                            // cleanup loop compares, so a later sync of this grate will remove
                            // this drill before adding the current ones.
                            tmpDrill = (RbcsDrillMachining)gPart.Machinings[t1];
                            SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH", -1);
                            SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_DRILL_OBJ");
                            SteelAttribute = null;
                            SteelAttribute = pData.GetAttribute("RBCS_DRILL_A_DEFINE", -1);
                            SteelAttribute.SetObjectIdValue("RBCS_DRILL_P_OWNER", gPart.IDConn);
                            SteelAttribute = null;
                            SteelAttribute = pData.GetAttribute("RBCS_DRILL_A_GEN", -1);
                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DIAM", tmpDrill.Diam);
                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DEPTHVAL", tmpDrill.DephVal);
                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_SLOT", tmpDrill.Slot);
                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_ROTATE", tmpDrill.Rotate);
                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_BOLTDIAM", tmpDrill.Boltdiam);
                            SteelAttribute.SetLongValue("RBCS_DRILL_P_ISDEPTH", tmpDrill.IsDepth);
                            SteelAttribute.SetLongValue("RBCS_DRILL_P_ISSLOT", tmpDrill.IsSlot);
                            SteelAttribute.SetLongValue("RBCS_DRILL_P_BFLANGE", tmpDrill.BFlange);
                            SteelAttribute.SetLongValue("RBCS_DRILL_P_TFLANGE", tmpDrill.TFlange);
                            SteelAttribute.SetLongValue("RBCS_DRILL_P_ISBOLT", tmpDrill.IsBolt);
                            SteelAttribute.SetStringValue("RBCS_DRILL_P_GRADE", tmpDrill.Grade);
                            SteelAttribute = null;
                            SteelAttribute = pData.GetAttribute("RBCS_DRILL_A_DRMAP", -1);
                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DROW", tmpDrill.DRow);
                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DCOL", tmpDrill.DCol);
                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_RAD", tmpDrill.RadMap);
                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_ANGLE", tmpDrill.Angle);
                            // Row and column distances are sized separately before their loops, so
                            // the two lists may have different lengths, and either may be empty.
                            SteelAttribute.SetParamNum("RBCS_DRILL_P_DISTROWS", tmpDrill.DistRows.Count);
                            SteelAttribute.SetParamNum("RBCS_DRILL_P_DISTCOLS", tmpDrill.DistCols.Count);
                            for (u = 0; u < tmpDrill.DistRows.Count; u++)
                            {
                                SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DISTROWS", tmpDrill.DistRows[u], u);
                            }
                            for (u = 0; u < tmpDrill.DistCols.Count; u++)
                            {
                                SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DISTCOLS", tmpDrill.DistCols[u], u);
                            }
                            SteelAttribute.SetLongValue("RBCS_DRILL_P_TYPEMAP", tmpDrill.TypeMap);
                            SteelAttribute.SetLongValue("RBCS_DRILL_P_ROW", tmpDrill.Row);
                            SteelAttribute.SetLongValue("RBCS_DRILL_P_COL", tmpDrill.Col);
                            SteelAttribute.SetLongValue("RBCS_DRILL_P_NUM", tmpDrill.Num);
                            SteelAttribute.SetLongValue("RBCS_DRILL_P_AUTO", tmpDrill.AutoFill);
                            SteelAttribute.SetLongValue("RBCS_DRILL_P_IDREF", tmpDrill.IDRef);
                            SteelAttribute = null;
                            SteelAttribute = pData.GetAttribute("RBCS_DRILL_A_OFFSET", -1);
                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_XOFFSET", tmpDrill.XOffset);
                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_YOFFSET", tmpDrill.YOffset);
                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_SANGLE", tmpDrill.Angle);
                            SteelAttribute = null;
                            SteelAttribute = pData.GetAttribute("RBCS_DRILL_A_DEFINE", -1);
                            // Placement comes from the machining's Origin, Normal and Direction,
                            // converted through their DotNet3DPoint and DotNet3DVector members.
                            SteelAttribute.SetPoint3dValue("RBCS_DRILL_P_ORIGIN", tmpDrill.Origin.DotNet3DPoint);
                            SteelAttribute.SetPoint3dValue("RBCS_DRILL_P_NORMAL", tmpDrill.Normal.DotNet3DVector);
                            SteelAttribute.SetPoint3dValue("RBCS_DRILL_P_DIRECT", tmpDrill.Direction.DotNet3DVector);
                            SteelAttribute = null;
                        }
                        else if (gPart.Machinings[t1] is RbcsFitLineMachining)
                        {
                            // Fit-line branch: only the owner, the origin and the normal are
                            // written, with no general or gap attributes.
                            tmpLine = (RbcsFitLineMachining)gPart.Machinings[t1];
                            SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH", -1);
                            SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_FITLINE_OBJ");
                            SteelAttribute = null;
                            SteelAttribute = pData.GetAttribute("RBCS_FITLINE_A_DEFINE", -1);
                            SteelAttribute.SetObjectIdValue("RBCS_FITLINE_P_OWNER", gPart.IDConn);
                            SteelAttribute = null;
                            SteelAttribute = pData.GetAttribute("RBCS_FITLINE_A_DEFINE", -1);
                            SteelAttribute.SetPoint3dValue("RBCS_FITLINE_P_ORIGIN", tmpLine.Origin.DotNet3DPoint);
                            SteelAttribute.SetPoint3dValue("RBCS_FITLINE_P_NORMAL", tmpLine.Normal.DotNet3DVector);
                            SteelAttribute = null;
                        }
                        else if (gPart.Machinings[t1] is RbcsFitPLineMachining)
                        {
                            // Polyline-fit branch: it carries a direction as well as an origin and
                            // normal, and a point list with one bulge per point.
                            tmpPLine = (RbcsFitPLineMachining)gPart.Machinings[t1];
                            SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH", -1);
                            SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_FITPLINE_OBJ");
                            SteelAttribute = null;
                            SteelAttribute = pData.GetAttribute("RBCS_FITPLINE_A_DEFINE", -1);
                            SteelAttribute.SetObjectIdValue("RBCS_FITPLINE_P_OWNER", gPart.IDConn);
                            SteelAttribute = null;
                            SteelAttribute = pData.GetAttribute("RBCS_FITPLINE_A_DEFINE", -1);
                            SteelAttribute.SetPoint3dValue("RBCS_FITPLINE_P_ORIGIN", tmpPLine.Origin.DotNet3DPoint);
                            SteelAttribute.SetPoint3dValue("RBCS_FITPLINE_P_NORMAL", tmpPLine.Normal.DotNet3DVector);
                            SteelAttribute.SetPoint3dValue("RBCS_FITPLINE_P_DIRECT", tmpPLine.Direction.DotNet3DVector);
                            // The count comes from StartPoint, and Bulge is read with the same
                            // index ll. Bulge must therefore hold at least as many entries as
                            // StartPoint. For example, 4 points need bulges at indices 0 to 3.
                            SteelAttribute.SetParamNum("RBCS_FITPLINE_P_SPOINT", tmpPLine.StartPoint.Count);
                            for (ll = 0; ll < tmpPLine.StartPoint.Count; ll++)
                            {
                                // A new 2D point is built for every vertex, and any Z value of the
                                // start point is dropped.
                                tmpPt = new RbctDotPoint2d();
                                tmpPt.x = tmpPLine.StartPoint[ll].X;
                                tmpPt.y = tmpPLine.StartPoint[ll].Y;
                                SteelAttribute.SetPoint2dValue("RBCS_FITLINE_P_SPOINT", tmpPt, ll);
                                SteelAttribute.SetDoubleValue("RBCS_FITLINE_P_BULGE", tmpPLine.Bulge[ll], ll);
                            }
                            SteelAttribute = null;
                        }
                        else if (gPart.Machinings[t1] is RbcsBentPlateMachining)
                        {
                            // A bent plate is appended like the other machining types before
                            // its define and general data are written.
                            tmpBent = (RbcsBentPlateMachining)gPart.Machinings[t1];
                            // Bent-plate branch: the placement is written before the owner, both
                            // through the define attribute. Angle, radius and location then go
                            // into the general attribute.
                            SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH", -1);
                            SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_BENTLINE_OBJ");
                            SteelAttribute = null;
                            SteelAttribute = pData.GetAttribute("RBCS_BENTLINE_A_DEFINE", -1);
                            SteelAttribute.SetPoint3dValue("RBCS_BENTLINE_P_ORIGIN", tmpBent.Origin.DotNet3DPoint);
                            SteelAttribute.SetPoint3dValue("RBCS_BENTLINE_P_NORMAL", tmpBent.Normal.DotNet3DVector);
                            SteelAttribute.SetPoint3dValue("RBCS_BENTLINE_P_DIRECT", tmpBent.Direction.DotNet3DVector);
                            SteelAttribute = null;
                            SteelAttribute = pData.GetAttribute("RBCS_BENTLINE_A_DEFINE", -1);
                            SteelAttribute.SetObjectIdValue("RBCS_BENTLINE_P_OWNER", gPart.IDConn);
                            SteelAttribute = null;
                            SteelAttribute = pData.GetAttribute("RBCS_BENTLINE_A_GEN", -1);
                            SteelAttribute.SetDoubleValue("RBCS_BENTLINE_P_ANGLE", tmpBent.Angle);
                            SteelAttribute.SetDoubleValue("RBCS_BENTLINE_P_RADIUS", tmpBent.Radius);
                            // Location is stored as a long value, unlike angle and radius, which
                            // are doubles.
                            SteelAttribute.SetLongValue("RBCS_BENTLINE_A_LOCATION", tmpBent.Location);
                            SteelAttribute = null;
                        }
                        else if (gPart.Machinings[t1] is RbcsSplitMergeMachining)
                        {
                            // Split branch: the owner, split distance, split point and segment
                            // count are all written through the split define attribute.
                            tmpSplit = (RbcsSplitMergeMachining)gPart.Machinings[t1];
                            SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH", -1);
                            SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_SPLIT_OBJ");
                            SteelAttribute = null;
                            SteelAttribute = pData.GetAttribute("RBCS_SPLIT_A_DEFINE", -1);
                            SteelAttribute.SetObjectIdValue("RBCS_SPLIT_P_OWNER", gPart.IDConn);
                            SteelAttribute = null;
                            SteelAttribute = pData.GetAttribute("RBCS_SPLIT_A_DEFINE", -1);
                            SteelAttribute.SetDoubleValue("RBCS_SPLIT_P_SPLDIST", tmpSplit.SplDist);
                            SteelAttribute.SetPoint3dValue("RBCS_SPLIT_P_SPLPOINT", tmpSplit.SplitPoint.DotNet3DPoint);
                            SteelAttribute.SetLongValue("RBCS_SPLIT_P_NUMSEGM", tmpSplit.NumSegment);
                            SteelAttribute = null;
                        }
                    }
                }
                // Accept commits every write above and returns the object id, which is stored back
                // into gPart.PartId. The editor is disposed only after Accept has returned.
                gPart.PartId = SteelEditor.Accept();
                SteelEditor.Dispose();

            }
            else
            {

                // The read branch opens the editor in create mode too, with the same IDPart rule.
                // With an IDPart of 0 it creates a new object and reads that object's values.
                SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.RBCS_PART_OBJ, eRBCS_EDITOR.RBCS_EDITOR_CREATE);
                if (gPart.IDPart == 0)
                {
                    SteelEditor.Create();
                }
                else
                {
                    SteelEditor.SetId(gPart.IDPart);
                }
                pData = SteelEditor.GetData();
                //part command
                SteelAttribute = pData.GetAttribute("RBCS_PART_A_GENERAL", -1);
                // The bounding box corners come back as database points and are copied coordinate
                // by coordinate into gPart's own geometry type.
                minPoint = SteelAttribute.GetPoint3dValue("RBCS_P_MIN");
                maxPoint = SteelAttribute.GetPoint3dValue("RBCS_P_MAX");
                gPart.m_minB_Point = new SOLRADEX.GardeTro.RBCSGeometry.Point3d(minPoint.x, minPoint.y, minPoint.z);
                gPart.m_maxB_Point = new SOLRADEX.GardeTro.RBCSGeometry.Point3d(maxPoint.x, maxPoint.y, maxPoint.z);
                // isSubPart is read from the same grate attribute and parameter name the write
                // branch uses.
                gPart.isSubPart = pData.GetAttribute("RBCS_GRATE_A_GEN", -1).GetLongValue("RBCS_PART_P_SUBPART", -1);
                SteelAttribute = null;
                //plate Parameters
                SteelAttribute = pData.GetAttribute("RBCS_PLT_A_GEN", -1);
                // PlateType is read before the shape values because it decides whether length and
                // width, the radius, or the contour lists are loaded below.
                gPart.PlateType = SteelAttribute.GetLongValue("RBCS_PLT_P_TYPE", -1);
                SteelAttribute = null;
                //material Parameters
                SteelAttribute = pData.GetAttribute("RBCS_A_MAT", -1);
                gPart.Material = SteelAttribute.GetStringValue("RBCS_P_MAT_NAME");
                gPart.FinishSurface = SteelAttribute.GetStringValue("RBCS_PART_P_FINISH_SURF");
                SteelAttribute = null;
                //Family Parameters
                SteelAttribute = pData.GetAttribute("RBCS_A_FAM", -1);
                gPart.Family = SteelAttribute.GetStringValue("RBCS_P_FAM_NAME");
                SteelAttribute = null;
                //Grate Parameters
                SteelAttribute = pData.GetAttribute("RBCS_GRATE_A_GEN", -1);
                gPart.Description = SteelAttribute.GetStringValue("RBCS_GRATE_P_DESCR");
                gPart.UnitWeight = SteelAttribute.GetDoubleValue("RBCS_GRATE_P_UNIWEIGHT");
                gPart.CarryAngle = SteelAttribute.GetDoubleValue("RBCS_GRATE_P_CARRYANGLE");
                SteelAttribute = null;
                //Plate Parameters
                SteelAttribute = pData.GetAttribute("RBCS_PLT_A_SHAPE", -1);
                // Thickness is read from the grate attribute, where the write branch stores it.
                gPart.Thick = pData.GetAttribute("RBCS_GRATE_A_GEN", -1).GetDoubleValue("RBCS_PLT_P_THICKN");
                //Rect-Oval Shape
                if (gPart.PlateType == 0)
                {
                    // Loaded only for PlateType 0. Other types leave Length and With at whatever
                    // gPart already held.
                    gPart.Length = SteelAttribute.GetDoubleValue("RBCS_PLT_P_LENGTH");
                    gPart.With = SteelAttribute.GetDoubleValue("RBCS_PLT_P_WIDTH");
                }
                //Circular Shape
                if (gPart.PlateType == 1)
                {
                    // Loaded only for PlateType 1.
                    gPart.PlateRadius = SteelAttribute.GetDoubleValue("RBCS_PLT_P_RADIUS", -1);
                }
                // InsertSurf, like Thick, is read from the grate attribute, where the write branch
                // put it. The offsets are read from the shape attribute.
                gPart.InsertSurf = pData.GetAttribute("RBCS_GRATE_A_GEN", -1).GetLongValue("RBCS_PLT_P_INSURF", -1);
                gPart.Offset = SteelAttribute.GetDoubleValue("RBCS_PLT_P_OFFSET", -1);
                gPart.Dx = SteelAttribute.GetDoubleValue("RBCS_PLT_P_DX", -1);
                // Dy and Dr are read under the same names the write branch uses.
                gPart.Dy = SteelAttribute.GetDoubleValue("RBCS_PLT_P_DY", -1);
                gPart.Dr = SteelAttribute.GetDoubleValue("RBCS_PLT_P_DR", -1);
                //chamfers
                paramCount = SteelAttribute.GetParamNum("RBCS_PLT_MP_CHAMFTYPE");
                for (m = 0; m < paramCount; m++)
                {
                    gPart.ChamfType.Add(SteelAttribute.GetLongValue("RBCS_PLT_MP_CHAMFTYPE", m));
                }
                paramCount = SteelAttribute.GetParamNum("RBCS_PLT_MP_CHAMFDIST1");
                for (m = 0; m < paramCount; m++)
                {
                    gPart.ChamfDist1.Add(SteelAttribute.GetDoubleValue("RBCS_PLT_MP_CHAMFDIST1", m));
                }
                paramCount = SteelAttribute.GetParamNum("RBCS_PLT_MP_CHAMFDIST2");
                for (m = 0; m < paramCount; m++)
                {
                    gPart.ChamfDist2.Add(SteelAttribute.GetDoubleValue("RBCS_PLT_MP_CHAMFDIST2", m));
                }
                paramCount = SteelAttribute.GetParamNum("RBCS_PLT_MP_CHAMFRADIUS");
                for (m = 0; m < paramCount; m++)
                {
                    gPart.ChamfRadius.Add(SteelAttribute.GetDoubleValue("RBCS_PLT_MP_CHAMFRADIUS", m));
                }
                //contours
                if (gPart.PlateType == 2)
                {
                    // Contour lists are loaded only for PlateType 2. Each list uses its own stored
                    // count.
                    paramCount = SteelAttribute.GetParamNum("RBCS_PLT_P_SPOINT");
                    for (m = 0; m < paramCount; m++)
                    {
                        // Each stored 2D point becomes a 3D point with Z set to 0, the reverse of
                        // the write branch, which drops Z.
                        inletPoint = SteelAttribute.GetPoint2dValue("RBCS_PLT_P_SPOINT", m);
                        gPart.StartSegPoint.Add(new RBCSGeometry.Point3d(inletPoint.x, inletPoint.y, 0));
                    }
                    paramCount = SteelAttribute.GetParamNum("RBCS_PLT_P_BULGE");
                    for (m = 0; m < paramCount; m++)
                    {
                        gPart.Bulge.Add(SteelAttribute.GetDoubleValue("RBCS_PLT_P_BULGE", m));
                    }
                }
                SteelAttribute = null;

                //Rep Parameters cl100378 information for read the main "sistem" of Rbs
                SteelAttribute = pData.GetAttribute("RBCS_REP_A_DEFINE", -1);
                // Reads the part's OCS matrix and copies all 16 cells into gPart.Matrix. The write
                // branch takes the origin, ZVector and XVector from that same Matrix.
                ocsMatrix = SteelAttribute.GetMatrix3dValue("RBCS_REP_DEFINE_P_OCS", -1);
                //TEMP Rotation Matrix Reader
                for (v = 0; v < 4; v++)
                {
                    for (p = 0; p < 4; p++)
                    {
                        // Cells are copied by row index v and column index p, from 0 to 3 each.
                        gPart.Matrix[v, p] = ocsMatrix.m[v, p];
                    }
                }
                SteelAttribute = null;

                //machining
                SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH", -1);
                // The machining count is read here with GetParamNum, while the write branch reads
                // it with GetLongValue from the same parameter name.
                paramCount = SteelAttribute.GetParamNum("RBCS_MACH_P_COUNT");
                if (paramCount != 0)
                {
                    // Visits each index from 0 to paramCount-1 and sets it as the active
                    // machining. No machining data is copied into gPart in this loop.
                    for (m = 0; m < paramCount; m++)
                    {
                        SteelAttribute.SetLongValue("RBCS_MACH_P_ACTIVE", m, -1);
                    }
                }
                // The read branch also ends with Accept, so PartId is refreshed from the editor
                // before it is disposed.
                gPart.PartId = SteelEditor.Accept();
                SteelEditor.Dispose();
            }
            // Neither branch returns anything but true, so callers cannot use the result to tell
            // success from failure.
            return true;
        }
        #endregion
        #endregion
    }
}
