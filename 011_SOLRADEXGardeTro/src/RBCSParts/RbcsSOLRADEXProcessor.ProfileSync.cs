/*
 * Moves a steel profile part between an in-memory RbcsProfile and the SOLRADEX steel editor, in
 * the direction chosen by a boolean. With Tipo true it opens an editor on a new or existing part,
 * writes placement, section, family, material, connection IDs, reference data, result arrays and
 * path vectors into named attribute groups, marks for removal the machinings owned by the
 * profile's connection, appends the profile's own machinings, then accepts. With Tipo false it
 * opens the same kind of editor and reads section data, scaled dimensions, bounding planes, path
 * points, normals, bulges, connection IDs and result arrays back into the profile. Both directions
 * work through shared instance members (SteelEditor, pData, SteelAttribute, partIndex, the
 * matrices and point arrays), which each call overwrites. Each direction ends by storing the value
 * from Accept in Profile.PartId and disposing the editor.
 */
using System;
using Autodesk.SOLRADEX.Common;
using Autodesk.SOLRADEX.Steel;
using SOLRADEX.GardeTro.RBCSGeometry;

#pragma warning disable 162

namespace SOLRADEX.GardeTro.RBCSParts
{
    /// <summary>
    /// Gestore delle communicazioni con solradex
    /// </summary>
    public partial class RbcsSOLRADEXProcessor
    {
        #region Profile
        /// <summary>
        /// Tipo true writes the profile into the part and Tipo false reads the part into the
        /// profile. Only two exceptions are caught, around the result-double and result-vector
        /// writes; every path that reaches the end returns true. Profile.ConnID and
        /// Profile.ResPoint are read through Count in the write path, so they must not be null
        /// there.
        /// </summary>
        private bool SyncPartData(RbcsProfile Profile, Boolean Tipo)
        {
            //******************* memorizzazione del profilo ***********************
            if (Tipo == true)
            {
                //  Creazione oggetto
                SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.RBCS_PRF_OBJ, eRBCS_EDITOR.RBCS_EDITOR_DEFAULT);
                //controllo sul nullo id
                if (Profile.IDPart == 0)
                {
                    // An IDPart of 0 means there is no part yet, so Create makes one; the ID of
                    // the new part comes back from Accept at the end of this branch.
                    SteelEditor.Create();
                }
                else
                {
                    // A nonzero IDPart binds the editor to that part, so every write below
                    // replaces values already stored on it.
                    SteelEditor.SetId(Profile.IDPart);
                }

                // data
                pData = SteelEditor.GetData();

                //A_DEFINE
                if (Profile.IsBasePart == false)
                {

                    // Placement is written only for a straight profile, one with none of the three
                    // path kinds set. A profile with a plain, 3D or spiral path skips the OCS
                    // matrix, length, points, offsets and rotation in this group.
                    if (Profile.FullPath == null && Profile.Full3DPath == null && Profile.SpiralPath == null)
                    {
                        #region

                        // Column 0 receives the X axis, column 1 the Y axis, column 2 the Z axis,
                        // and column 3 the origin point: the layout the reader below takes.
                        ocsMatrix.m[0, 0] = Profile.Matrix.XVector.X;
                        ocsMatrix.m[1, 0] = Profile.Matrix.XVector.Y;
                        ocsMatrix.m[2, 0] = Profile.Matrix.XVector.Z;
                        ocsMatrix.m[0, 1] = Profile.Matrix.YVector.X;
                        ocsMatrix.m[1, 1] = Profile.Matrix.YVector.Y;
                        ocsMatrix.m[2, 1] = Profile.Matrix.YVector.Z;
                        ocsMatrix.m[0, 2] = Profile.Matrix.ZVector.X;
                        ocsMatrix.m[1, 2] = Profile.Matrix.ZVector.Y;
                        ocsMatrix.m[2, 2] = Profile.Matrix.ZVector.Z;
                        // Only rows 0 to 2 are filled here. Row 3 keeps whatever ocsMatrix already
                        // held, which may be the matrix the read branch last stored in it.
                        ocsMatrix.m[0, 3] = Profile.Matrix.mPoint.X;
                        ocsMatrix.m[1, 3] = Profile.Matrix.mPoint.Y;
                        ocsMatrix.m[2, 3] = Profile.Matrix.mPoint.Z;
                        // RBCS_REP_A_DEFINE holds the placement group that the read branch later
                        // reads back as the OCS matrix.
                        SteelAttribute = pData.GetAttribute("RBCS_REP_A_DEFINE");

                        // The first full-path point is read before the result-point count and
                        // result-double are changed, then written back at index 0. The stored
                        // value at that slot therefore ends up as it was read.
                        RbctDotPoint3d ReferencePoint = SteelAttribute.GetPoint3dValue("RBCS_PRF_P_FULLPATH", 0);

                        // On this placement group the result-point array is sized to 2 and its
                        // first double set to 0.0, before the per-profile result arrays are
                        // written in the general group further down.
                        SteelAttribute.SetParamNum("RBCS_PART_MP_RESPOINT", 2);
                        SteelAttribute.SetDoubleValue("RBCS_PART_MP_RESDOUBLE", 0.0, 0);

                        SteelAttribute.SetPoint3dValue("RBCS_PRF_P_FULLPATH", ReferencePoint, 0);

                        SteelAttribute.SetMatrix3dValue("RBCS_REP_DEFINE_P_OCS", ocsMatrix);
                        // Length is written in every case, and its value picks how the axis is
                        // described next.
                        SteelAttribute.SetDoubleValue("RBCS_PRF_P_LENGTH", Profile.Length);
                        // A zero length describes the axis by start and end points, and any other
                        // length by origin, normal and direction. For example, Length 0 with
                        // SPoint (0,0,0) and EPoint (1000,0,0) writes both points plus the
                        // direction, while Length 1500 writes origin, normal and direction and no
                        // end points.
                        if (Profile.Length == 0)
                        {
                            // Either end point may be null. A missing point is not written and the
                            // part keeps its stored value, but Profile.Direction is dereferenced
                            // without a check and must be set.
                            if (Profile.SPoint != null)
                            {
                                SteelAttribute.SetPoint3dValue("RBCS_PRF_P_SPOINT", Profile.SPoint.DotNet3DPoint);
                            }
                            if (Profile.EPoint != null)
                            {
                                SteelAttribute.SetPoint3dValue("RBCS_PRF_P_EPOINT", Profile.EPoint.DotNet3DPoint);
                            }
                            SteelAttribute.SetPoint3dValue("RBCS_REP_DEFINE_P_DIRECTION", Profile.Direction.DotNet3DVector);
                        }
                        else
                        {
                            // Origin, Normal and Direction are all dereferenced without null
                            // checks, so a profile with nonzero length needs all three.
                            SteelAttribute.SetPoint3dValue("RBCS_REP_DEFINE_P_ORIGIN", Profile.Origin.DotNet3DPoint);
                            SteelAttribute.SetPoint3dValue("RBCS_REP_DEFINE_P_NORMAL", Profile.Normal.DotNet3DVector);
                            SteelAttribute.SetPoint3dValue("RBCS_REP_DEFINE_P_DIRECTION", Profile.Direction.DotNet3DVector);
                        }

                        // The X and Y extension strings are passed through unchanged; the read
                        // branch takes them back from RBCS_PRF_A_DEFINE rather than from this
                        // group.
                        SteelAttribute.SetStringValue("RBCS_PRF_P_DX_EX", Profile.DxExt);
                        SteelAttribute.SetStringValue("RBCS_PRF_P_DY_EX", Profile.DyExt);

                        SteelAttribute.SetDoubleValue("RBCS_PRF_P_ROTATE", Profile.RotateAngle);
                        // Clearing the reference ends work on this group. Each following block
                        // fetches its own group from pData before writing.
                        SteelAttribute = null;
                        #endregion
                    }

                    //A_SEC
                    SteelAttribute = pData.GetAttribute("RBCS_PRF_A_SEC");
                    // Section type is written for every non-base part, whatever its path kind.
                    SteelAttribute.SetStringValue("RBCS_PRF_P_SEC_TYPE", Profile.SecType);
                    SteelAttribute = null;

                    ////A_FAM
                    SteelAttribute = pData.GetAttribute("RBCS_A_FAM");
                    // Family name goes into its own group.
                    SteelAttribute.SetStringValue("RBCS_P_FAM_NAME", Profile.Family);
                    SteelAttribute = null;

                    //A_GENERAL
                    SteelAttribute = pData.GetAttribute("RBCS_PART_A_GENERAL");
                    // The general group takes material, the sub-part flag and the finish surface.
                    // The sub-part flag is read back from the same key in the read branch.
                    SteelAttribute.SetStringValue("RBCS_P_MAT_NAME", Profile.Material);
                    SteelAttribute.SetLongValue("RBCS_PART_P_SUBPART", Profile.isSubPart);

                    SteelAttribute.SetStringValue("RBCS_PART_P_FINISH_SURF", Profile.FinishSurface);
                    SteelAttribute = null;

                    //A_GEN
                    SteelAttribute = pData.GetAttribute("RBCS_PRF_A_GEN");
                    // This repeats the straight-profile test, so pathed profiles keep the type
                    // description and segment division already stored on the part.
                    if (Profile.FullPath == null && Profile.Full3DPath == null && Profile.SpiralPath == null)
                    {
                        SteelAttribute.SetStringValue("RBCS_PRF_P_TYPE", Profile.ProfDescript);
                        SteelAttribute.SetLongValue("RBCS_PRF_P_DIVSEG", Profile.DivSeg);
                    }

                    // partIndex is reused as a plain counter. The array size is set first so that
                    // indices 0 to Count-1 exist; for example, three connection IDs give a size of
                    // 3 and writes at 0, 1 and 2. An empty list writes nothing and leaves any
                    // stored IDs in place.
                    partIndex = Profile.ConnID.Count;
                    if (partIndex > 0)
                    {
                        SteelAttribute.SetParamNum("RBCS_PRF_P_CONN_ID", partIndex);
                        for (var i = 0; i < partIndex; i++)
                        {
                            SteelAttribute.SetLongValue("RBCS_PRF_P_CONN_ID", Profile.ConnID[i], i);
                        }
                    }

                    if (Profile.FullPath == null && Profile.Full3DPath == null && Profile.SpiralPath == null)
                    {
                        // RefPoint is optional and written only when present. RefPart is always
                        // written for straight profiles.
                        if (Profile.RefPoint != null)
                        {
                            SteelAttribute.SetPoint3dValue("RBCS_PART_P_REFPOINT", Profile.RefPoint.DotNet3DPoint);
                        }
                        SteelAttribute.SetLongValue("RBCS_PART_P_REFPART", Profile.RefPart);
                    }

                    // The number of result points sizes three parallel arrays. It is also kept in
                    // ResPoint, which becomes the index of the full-path vector in the
                    // free-definition group.
                    partIndex = Profile.ResPoint.Count;

                    int ResPoint = partIndex;

                    //PART_A_GENERAL
                    if (partIndex > 0)
                    {
                        // The three arrays get the same size, so index i refers to the same result
                        // entry in the point, double and vector arrays.
                        SteelAttribute.SetParamNum("RBCS_PART_MP_RESPOINT", partIndex);
                        SteelAttribute.SetParamNum("RBCS_PART_MP_RESDOUBLE", partIndex);
                        SteelAttribute.SetParamNum("RBCS_PART_MP_RESVECTOR", partIndex);
                        for (var i = 0; i < partIndex; i++)
                        {
                            SteelAttribute.SetPoint3dValue("RBCS_PART_MP_RESPOINT", Profile.ResPoint[i].DotNet3DPoint, i);
                            
                            // Per il problema di mancanza di resdouable in sededit. Rileva anche se è stato cancellato
                            try
                            {
                                // ResDoubes can hold fewer values than ResPoint. Any exception
                                // here, such as an index past its end, writes 0.0 instead, so
                                // every slot is filled. With four points and two doubles, slots 2
                                // and 3 get 0.0.
                                SteelAttribute.SetDoubleValue("RBCS_PART_MP_RESDOUBLE", Profile.ResDoubes[i], i);
                            }
                            catch
                            {
                                SteelAttribute.SetDoubleValue("RBCS_PART_MP_RESDOUBLE", 0.0, i);
                            }
                            
                            
                            // Per la necessita di riempire anche i vettori nulli come se fossero diversi da null. 
                            try
                            {
                                // Only spiral profiles take their vectors from ResVector. Every
                                // other profile gets a zero vector in each slot, and a spiral
                                // profile with a short ResVector list also falls back to zero
                                // through the catch.
                                if (Profile.SpiralPath != null)
                                {
                                    SteelAttribute.SetPoint3dValue("RBCS_PART_MP_RESVECTOR", Profile.ResVector[i].DotNet3DVector, i);
                                }
                                else
                                {
                                    SteelAttribute.SetPoint3dValue("RBCS_PART_MP_RESVECTOR", new RbctDotPoint3d(0, 0, 0), i);
                                }
                            }
                            catch
                            {
                                SteelAttribute.SetPoint3dValue("RBCS_PART_MP_RESVECTOR", new RbctDotPoint3d(0, 0, 0), i);
                            }

                        }
                    }
                    SteelAttribute = null;

                    //A_DEFINE_FREE
                    SteelAttribute = pData.GetAttribute("RBCS_PRF_A_DEFINE_FREE");

                    if (Profile.FullPath == null | Profile.Full3DPath == null | Profile.SpiralPath == null)
                    {
                        SteelAttribute.SetDoubleValue("RBCS_PRF_P_ROTATE", Profile.RotateAngle);
                    }

                    // Each path kind goes to its own parameter. FullPath is stored at index
                    // ResPoint, so a profile with two result points writes it at index 2, while
                    // the 3D and spiral paths are written without an index.
                    if (Profile.FullPath != null)
                    {
                        SteelAttribute.SetPoint3dValue("RBCS_PRF_P_FULLPATH", Profile.FullPath.DotNet3DVector, ResPoint);
                    }
                    if (Profile.Full3DPath != null)
                    {
                        SteelAttribute.SetPoint3dValue("RBCS_PRF_P_FULL3DPATH", Profile.Full3DPath.DotNet3DVector);
                    }
                    if (Profile.SpiralPath != null)
                    {
                        SteelAttribute.SetPoint3dValue("RBCS_PRF_P_SPIRALPATH", Profile.SpiralPath.DotNet3DVector);
                    }
                    SteelAttribute = null;

                }

                //A_MACH
                SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH");

                // RBCS_MACH_P_COUNT is the number of machinings already on the part. The loop
                // below walks them from Count-1 down to 0, so a removal at index i does not shift
                // the indices still to be visited.
                int Count = SteelAttribute.GetLongValue("RBCS_MACH_P_COUNT");

                //itero all'indietro la ricerca delle machinings appartenenti a questa parte
                for (int i = Count - 1; i >= 0; i--)
                {
                    //setto la macchinig attiva
                    SteelAttribute.SetLongValue("RBCS_MACH_P_ACTIVE", i);

                    // Setting RBCS_MACH_P_ACTIVE first selects which machining this type string
                    // and the owner lookups below refer to.
                    string MachType = SteelAttribute.GetStringValue("RBCS_MACH_P_TYPE");
                    // The owner defaults to 0, and a type outside the switch leaves it at 0.
                    IRbCSDotAttribute iAtt0 = null;
                    int iAtt0_idobject = 0;

                    // Only these seven types are checked for ownership. Any other type keeps an
                    // owner of 0.
                    switch (MachType)
                    {
                        // Each case reads the owner object ID from the define group of its own
                        // machining type. These are the same groups the append blocks below fill
                        // with Profile.IDConn.
                        case "RBCS_FITLINE_OBJ":
                            iAtt0 = pData.GetAttribute("RBCS_FITLINE_A_DEFINE");
                            iAtt0_idobject = iAtt0.GetObjectIdValue("RBCS_FITLINE_P_OWNER");
                            break;

                        case "RBCS_FITPLINE_OBJ":
                            iAtt0 = pData.GetAttribute("RBCS_FITPLINE_A_DEFINE");
                            iAtt0_idobject = iAtt0.GetObjectIdValue("RBCS_FITPLINE_P_OWNER");
                            break;

                        case "RBCS_FITOBJ_OBJ":
                            iAtt0 = pData.GetAttribute("RBCS_FITOBJ_A_DEFINE");
                            iAtt0_idobject = iAtt0.GetObjectIdValue("RBCS_FITOBJ_P_OWNER");
                            break;

                        case "RBCS_DRILL_OBJ":
                            iAtt0 = pData.GetAttribute("RBCS_DRILL_A_DEFINE");
                            iAtt0_idobject = iAtt0.GetObjectIdValue("RBCS_DRILL_P_OWNER");
                            break;

                        case "RBCS_BENTLINE_OBJ":
                            iAtt0 = pData.GetAttribute("RBCS_BENTLINE_A_DEFINE");
                            iAtt0_idobject = iAtt0.GetObjectIdValue("RBCS_BENTLINE_P_OWNER");
                            break;

                        case "RBCS_LENSHORT_OBJ":
                            iAtt0 = pData.GetAttribute("RBCS_LENSHORT_A_DEFINE");
                            iAtt0_idobject = iAtt0.GetObjectIdValue("RBCS_LENSHORT_P_OWNER");
                            break;

                        case "RBCS_SPLIT_OBJ":
                            iAtt0 = pData.GetAttribute("RBCS_SPLIT_A_DEFINE");
                            iAtt0_idobject = iAtt0.GetObjectIdValue("RBCS_SPLIT_P_OWNER");
                            break;
                    }

                    // A machining whose owner equals the profile's connection ID is marked for
                    // removal, so machinings written by an earlier sync of the same connection are
                    // dropped before new ones are appended. When IDConn is 0, machinings of types
                    // outside the switch also match, because their owner stays 0.
                    if (iAtt0_idobject == Profile.IDConn)
                    {
                        // The removal flag is written at the machining's own index i.
                        SteelAttribute.SetObjectIdValue("RBCS_MACH_P_REMOVE", 0, i);
                    }
                }
                // inserimento delle machinings

                if (Profile.Machinings != null)
                {

                    // Machinings are appended in list order, and the runtime type picks which
                    // groups are filled. An item that matches none of the six types is skipped
                    // without error.
                    for (var i = 0; i < Profile.Machinings.Count; i++)
                    {
                        if (Profile.Machinings[i] is RBCSMachinings.RbcsFitObjMachining)
                        {
                            #region

                            // Each append block follows the same order: RBCS_MACH_P_APPEND adds an
                            // entry of the named type, then the owner is set to Profile.IDConn.
                            // That owner is what the removal pass above compares on the next write
                            // of this profile.
                            var oMach = (RBCSMachinings.RbcsFitObjMachining)Profile.Machinings[i];

                            //A_MACH
                            SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH");
                            SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_FITOBJ_OBJ");
                            SteelAttribute = null;

                            //A_FITOBJ_DEFINE
                            SteelAttribute = pData.GetAttribute("RBCS_FITOBJ_A_DEFINE");
                            SteelAttribute.SetObjectIdValue("RBCS_FITOBJ_P_OWNER", Profile.IDConn);
                            SteelAttribute = null;

                            //A_FITOBJ_GEN
                            SteelAttribute = pData.GetAttribute("RBCS_FITOBJ_A_GEN");
                            // Fit type, intersection type, fillet flag and outer-plane selector
                            // are stored as long values taken from the machining.
                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_TYPFIT", oMach.TypeFit);
                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_TYPINT", oMach.TypeInt);
                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_INTFIL", oMach.IntFil);
                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_OUTERPLANE", oMach.ToFase);
                            SteelAttribute = null;

                            //A_FITOBJ_GAP
                            SteelAttribute = pData.GetAttribute("RBCS_FITOBJ_A_GAP");
                            // Six gap values, 0 to 5, are copied one to one.
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP0", oMach.Gap0);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP1", oMach.Gap1);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP2", oMach.Gap2);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP3", oMach.Gap3);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP4", oMach.Gap4);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP5", oMach.Gap5);
                            SteelAttribute = null;

                            //A_FITOBJ_CHAMF
                            SteelAttribute = pData.GetAttribute("RBCS_FITOBJ_A_CHAMF");
                            // Chamfer sizes 1 to 5 are written here and their on/off flags below,
                            // so index n of a size pairs with flag n.
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM1", oMach.Chamfer1);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM2", oMach.Chamfer2);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM3", oMach.Chamfer3);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM4", oMach.Chamfer4);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM5", oMach.Chamfer5);

                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM1", oMach.IsCham1);
                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM2", oMach.IsCham2);
                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM3", oMach.IsCham3);
                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM4", oMach.IsCham4);
                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM5", oMach.IsCham5);

                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_RAD", oMach.Radius);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_XR", oMach.XR);
                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_YR", oMach.YR);
                            SteelAttribute = null;

                            //A_FITOBJ_CUTBY
                            SteelAttribute = pData.GetAttribute("RBCS_FITOBJ_A_CUTBY");
                            // CUTBY records the ID of the part that does the cut. The reference is
                            // not cleared after this group, and the next block reassigns it.
                            SteelAttribute.SetObjectIdValue("RBCS_FITOBJ_P_CUTBY", oMach.IDFitPart);
                            #endregion
                        }
                        else if (Profile.Machinings[i] is RBCSMachinings.RbcsDrillMachining)
                        {
                            #region

                            // A drill machining fills five groups in turn: append, owner, hole
                            // parameters, hole map, offset and placement.
                            var oMach = (RBCSMachinings.RbcsDrillMachining)Profile.Machinings[i];

                            //A_MACH
                            SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH");
                            SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_DRILL_OBJ");
                            SteelAttribute = null;

                            //A_DRILL_DEFINE
                            SteelAttribute = pData.GetAttribute("RBCS_DRILL_A_DEFINE");
                            SteelAttribute.SetObjectIdValue("RBCS_DRILL_P_OWNER", Profile.IDConn);
                            SteelAttribute = null;

                            //A_DRILL_GEN
                            SteelAttribute = pData.GetAttribute("RBCS_DRILL_A_GEN");
                            // Diameter, depth, slot, rotation and bolt diameter are doubles. The
                            // flags that enable depth, slot, flanges and bolt are written as longs
                            // below.
                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DIAM", oMach.Diam);
                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DEPTHVAL", oMach.DephVal);
                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_SLOT", oMach.Slot);
                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_ROTATE", oMach.Rotate);
                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_BOLTDIAM", oMach.Boltdiam);

                            SteelAttribute.SetLongValue("RBCS_DRILL_P_ISDEPTH", oMach.IsDepth);
                            SteelAttribute.SetLongValue("RBCS_DRILL_P_ISSLOT", oMach.IsSlot);
                            SteelAttribute.SetLongValue("RBCS_DRILL_P_BFLANGE", oMach.BFlange);
                            SteelAttribute.SetLongValue("RBCS_DRILL_P_TFLANGE", oMach.TFlange);
                            SteelAttribute.SetLongValue("RBCS_DRILL_P_ISBOLT", oMach.IsBolt);

                            SteelAttribute.SetStringValue("RBCS_DRILL_P_GRADE", oMach.Grade);
                            SteelAttribute = null;

                            //A_DRILL_DRMAP
                            SteelAttribute = pData.GetAttribute("RBCS_DRILL_A_DRMAP");
                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DROW", oMach.DRow);
                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DCOL", oMach.DCol);
                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_RAD", oMach.RadMap);
                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_ANGLE", oMach.Angle);
                            // Both distance arrays are sized before their values are written, so
                            // indices 0 to Count-1 exist. For example, DistRows [50, 75] gives a
                            // size of 2 with writes at 0 and 1, and an empty list gives a size of
                            // 0 with no writes.
                            SteelAttribute.SetParamNum("RBCS_DRILL_P_DISTROWS", oMach.DistRows.Count);
                            SteelAttribute.SetParamNum("RBCS_DRILL_P_DISTCOLS", oMach.DistCols.Count);
                            for (int a = 0; a < oMach.DistRows.Count; a++)
                            {
                                SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DISTROWS", oMach.DistRows[a], a);
                            }
                            for (int a = 0; a < oMach.DistCols.Count; a++)
                            {
                                SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DISTCOLS", oMach.DistCols[a], a);
                            }
                            SteelAttribute.SetLongValue("RBCS_DRILL_P_TYPEMAP", oMach.TypeMap);
                            SteelAttribute.SetLongValue("RBCS_DRILL_P_ROW", oMach.Row);
                            SteelAttribute.SetLongValue("RBCS_DRILL_P_COL", oMach.Col);
                            SteelAttribute.SetLongValue("RBCS_DRILL_P_NUM", oMach.Num);
                            SteelAttribute.SetLongValue("RBCS_DRILL_P_AUTO", oMach.AutoFill);

                            // The reference ID is written as a long value in the map group.
                            SteelAttribute.SetLongValue("RBCS_DRILL_P_IDREF", oMach.IDRef);
                            SteelAttribute = null;

                            //A_DRILL_OFFSET
                            SteelAttribute = pData.GetAttribute("RBCS_DRILL_A_OFFSET");
                            // X and Y offsets locate the hole pattern in the offset group.
                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_XOFFSET", oMach.XOffset);
                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_YOFFSET", oMach.YOffset);
                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_SANGLE", oMach.Angle);
                            SteelAttribute = null;

                            //A_DRILL_DEFINE
                            SteelAttribute = pData.GetAttribute("RBCS_DRILL_A_DEFINE");
                            // Origin, Normal and Direction are dereferenced without null checks,
                            // so a drill machining must have all three.
                            SteelAttribute.SetPoint3dValue("RBCS_DRILL_P_ORIGIN", oMach.Origin.DotNet3DPoint);
                            SteelAttribute.SetPoint3dValue("RBCS_DRILL_P_NORMAL", oMach.Normal.DotNet3DVector);
                            SteelAttribute.SetPoint3dValue("RBCS_DRILL_P_DIRECT", oMach.Direction.DotNet3DVector);
                            #endregion
                        }
                        else if (Profile.Machinings[i] is RBCSMachinings.RbcsFitLineMachining)
                        {
                            #region

                            // A fit line is defined by an origin and a normal only. The define
                            // group is fetched once for the owner and again for the geometry.
                            var oMach = (RBCSMachinings.RbcsFitLineMachining)Profile.Machinings[i];

                            //A_MACH
                            SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH");
                            SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_FITLINE_OBJ");
                            SteelAttribute = null;

                            //A_FITLINE_DEFINE
                            SteelAttribute = pData.GetAttribute("RBCS_FITLINE_A_DEFINE");
                            SteelAttribute.SetObjectIdValue("RBCS_FITLINE_P_OWNER", Profile.IDConn);
                            SteelAttribute = null;

                            //A_FITLINE_DEFINE
                            SteelAttribute = pData.GetAttribute("RBCS_FITLINE_A_DEFINE");
                            SteelAttribute.SetPoint3dValue("RBCS_FITLINE_P_ORIGIN", oMach.Origin.DotNet3DPoint);
                            SteelAttribute.SetPoint3dValue("RBCS_FITLINE_P_NORMAL", oMach.Normal.DotNet3DVector);
                            #endregion
                        }
                        else if (Profile.Machinings[i] is RBCSMachinings.RbcsFitPLineMachining)
                        {
                            #region

                            // A polyline fit stores origin, normal and direction in one define
                            // group, then one indexed group per vertex.
                            var oMach = (RBCSMachinings.RbcsFitPLineMachining)Profile.Machinings[i];

                            //A_MACH
                            SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH");
                            SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_FITPLINE_OBJ");
                            SteelAttribute = null;

                            //A_FITPLINE_IDPART
                            SteelAttribute = pData.GetAttribute("RBCS_FITPLINE_A_DEFINE");
                            SteelAttribute.SetObjectIdValue("RBCS_FITPLINE_P_OWNER", Profile.IDConn);
                            SteelAttribute = null;

                            SteelAttribute = pData.GetAttribute("RBCS_FITPLINE_A_DEFINE");
                            SteelAttribute.SetPoint3dValue("RBCS_FITPLINE_P_ORIGIN", oMach.Origin.DotNet3DPoint);
                            SteelAttribute.SetPoint3dValue("RBCS_FITPLINE_P_NORMAL", oMach.Normal.DotNet3DVector);
                            SteelAttribute.SetPoint3dValue("RBCS_FITPLINE_P_DIRECT", oMach.Direction.DotNet3DVector);

                            // The vertex group count is taken from StartPoint before
                            // AlignPolylineDirection runs, and the loop below reads
                            // StartPoint.Count again. The Int16 cast means a count above 32767
                            // wraps to a negative value.
                            pData.SetAttributeNumber("RBCS_FITPLINE_MA_DEFINE", (Int16)oMach.StartPoint.Count);

                            //aggiusta le distanze
                            AlignPolylineDirection(ref oMach);

                            // Vertex p is written into group p at index p, taking only X and Y of
                            // the start point, so any Z is dropped. Bulge must have at least as
                            // many entries as StartPoint.
                            for (var p = 0; p < oMach.StartPoint.Count; p++)
                            {
                                SteelAttribute = pData.GetAttribute("RBCS_FITPLINE_MA_DEFINE", (Int16)p);
                                RbctDotPoint2d dtpoint = new RbctDotPoint2d();
                                dtpoint.x = oMach.StartPoint[p].X;
                                dtpoint.y = oMach.StartPoint[p].Y;

                                SteelAttribute.SetPoint2dValue("RBCS_FITPLINE_P_SPOINT", dtpoint, p);
                                SteelAttribute.SetDoubleValue("RBCS_FITPLINE_P_BULGE", oMach.Bulge[p], p);
                            }
                            #endregion
                        }
                        else if (Profile.Machinings[i] is RBCSMachinings.RbcsLenShortMachining)
                        {
                            #region

                            // A length-shortening machining carries three doubles: the L value,
                            // the S value and the total length.
                            var oMach = (RBCSMachinings.RbcsLenShortMachining)Profile.Machinings[i];

                            //A_MACH
                            SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH");
                            SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_LENSHORT_OBJ");
                            SteelAttribute = null;

                            //A_FITLINE_DEFINE
                            SteelAttribute = pData.GetAttribute("RBCS_LENSHORT_A_DEFINE");
                            SteelAttribute.SetObjectIdValue("RBCS_LENSHORT_P_OWNER", Profile.IDConn);
                            SteelAttribute = null;

                            //A_FITLINE_DEFINE
                            SteelAttribute = pData.GetAttribute("RBCS_LENSHORT_A_DEFINE");
                            SteelAttribute.SetDoubleValue("RBCS_LENSHORT_P_LVALUE", oMach.LValue);
                            SteelAttribute.SetDoubleValue("RBCS_LENSHORT_P_SVALUE", oMach.SValue);
                            SteelAttribute.SetDoubleValue("RBCS_LENSHORT_P_TLENGTH", oMach.TLength);
                            SteelAttribute = null;
                            #endregion
                        }
                        else if (Profile.Machinings[i] is RBCSMachinings.RbcsSplitMergeMachining)
                        {
                            #region

                            // A split machining stores the split distance, the split point and the
                            // number of segments in its define group.
                            var oMach = (RBCSMachinings.RbcsSplitMergeMachining)Profile.Machinings[i];

                            //A_MACH
                            SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH");
                            SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_SPLIT_OBJ");
                            SteelAttribute = null;

                            //A_FITLINE_DEFINE
                            SteelAttribute = pData.GetAttribute("RBCS_SPLIT_A_DEFINE");
                            SteelAttribute.SetObjectIdValue("RBCS_SPLIT_P_OWNER", Profile.IDConn);
                            SteelAttribute = null;

                            //A_FITLINE_DEFINE
                            SteelAttribute = pData.GetAttribute("RBCS_SPLIT_A_DEFINE");
                            SteelAttribute.SetDoubleValue("RBCS_SPLIT_P_SPLDIST", oMach.SplDist);
                            // SplitPoint is dereferenced without a null check.
                            SteelAttribute.SetPoint3dValue("RBCS_SPLIT_P_SPLPOINT", oMach.SplitPoint.DotNet3DPoint);
                            SteelAttribute.SetLongValue("RBCS_SPLIT_P_NUMSEGM", oMach.NumSegment);
                            SteelAttribute = null;
                            #endregion
                        }
                    }
                }

                //accept della modifica
                Profile.PartId = SteelEditor.Accept();
                ((IDisposable)SteelEditor).Dispose();
            }
            //*******************  acquisizione del profilo ********************************** 
            else
            {
                //creo l'editor
                SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.RBCS_PRF_OBJ, eRBCS_EDITOR.RBCS_EDITOR_DEFAULT);
                //controllo sul nullo id
                if (Profile.IDPart == 0)
                {
                    // In the read direction an IDPart of 0 still creates a new part, so every
                    // value read below comes from that new part rather than from an existing one.
                    SteelEditor.Create();
                }
                else
                {
                    // A nonzero ID binds the editor to the existing part whose data is read into
                    // the profile.
                    SteelEditor.SetId(Profile.IDPart);
                }
                pData = SteelEditor.GetData();

                //A_SEC
                SteelAttribute = pData.GetAttribute("RBCS_PRF_A_SEC");
                // The section group is read first because ScaleFactorValue, taken from it,
                // multiplies the dimensions read from RBCS_PRF_A_DEFINE further down.
                Profile.SecType = SteelAttribute.GetStringValue("RBCS_PRF_P_SEC_TYPE");
                Profile.ScaleFactorValue = SteelAttribute.GetDoubleValue("RBCS_PRF_P_SEC_SCALE");
                Profile.gap = SteelAttribute.GetDoubleValue("RBCS_PRF_P_GAP");
                Profile.massCentr = SteelAttribute.GetDoubleValue("RBCS_PRF_P_MASS");
                Profile.surface = SteelAttribute.GetDoubleValue("RBCS_PRF_P_SURF");
                Profile.secArea = SteelAttribute.GetDoubleValue("RBCS_PRF_P_SEC_AREA");
                Profile.secPerimeter = SteelAttribute.GetDoubleValue("RBCS_PRF_P_SEC_PERIMETER");
                // Symmetry and section ID are read as long values.
                Profile.secSymm = SteelAttribute.GetLongValue("RBCS_PRF_P_SEC_SYM");
                Profile.secId = SteelAttribute.GetLongValue("RBCS_PRF_P_SEC_ID");
                SteelAttribute = null;

                //A_FAM
                SteelAttribute = pData.GetAttribute("RBCS_A_FAM");
                // The family name comes back from the same key the write branch used.
                Profile.Family = SteelAttribute.GetStringValue("RBCS_P_FAM_NAME");
                SteelAttribute = null;

                //A_GENERAL
                SteelAttribute = pData.GetAttribute("RBCS_PART_A_GENERAL");
                Profile.isSubPart = SteelAttribute.GetLongValue("RBCS_PART_P_SUBPART");
                // The three matrices each hold four planes, one per row, with the four row entries
                // passed as the plane's coefficients. For example, a row of (0, 0, 1, -100)
                // becomes one plane. The planes are appended to hPlanes, vPlanes and ePlanes
                // without clearing them first.
                baseMatrix = SteelAttribute.GetMatrix3dValue("RBCS_P_HPLANES");
                offsetMatrix = SteelAttribute.GetMatrix3dValue("RBCS_P_VPLANES");
                normalMatrix = SteelAttribute.GetMatrix3dValue("RBCS_P_EPLANES");

                // Rows 0 to 3 of the HPLANES matrix become the four horizontal planes.
                for (int j = 0; j < 4; j++)
                {
                    workPlane = new Plane(baseMatrix.m[j, 0], baseMatrix.m[j, 1], baseMatrix.m[j, 2], baseMatrix.m[j, 3]);
                    Profile.hPlanes.Add(workPlane);
                }
                // Rows 0 to 3 of the VPLANES matrix become the four vertical planes.
                for (int j = 0; j < 4; j++)
                {
                    workPlane = new Plane(offsetMatrix.m[j, 0], offsetMatrix.m[j, 1], offsetMatrix.m[j, 2], offsetMatrix.m[j, 3]);
                    Profile.vPlanes.Add(workPlane);
                }
                // Rows 0 to 3 of the EPLANES matrix become the four end planes.
                for (int j = 0; j < 4; j++)
                {
                    workPlane = new Plane(normalMatrix.m[j, 0], normalMatrix.m[j, 1], normalMatrix.m[j, 2], normalMatrix.m[j, 3]);
                    Profile.ePlanes.Add(workPlane);
                }

                // Material is read after the planes, still from the general group.
                Profile.Material = SteelAttribute.GetStringValue("RBCS_P_MAT_NAME");
                SteelAttribute = null;

                //A_DEFINE
                SteelAttribute = pData.GetAttribute("RBCS_PRF_A_DEFINE");
                // Section dimensions are multiplied by the scale factor read earlier. For example,
                // a stored B of 200 with a scale of 0.5 gives a flangeWidth of 100. Angles, length
                // and points are not scaled.
                Profile.flangeWidth = SteelAttribute.GetDoubleValue("RBCS_PRF_P_B") * Profile.ScaleFactorValue;
                Profile.depth = SteelAttribute.GetDoubleValue("RBCS_PRF_P_H") * Profile.ScaleFactorValue;
                Profile.rootRadius = SteelAttribute.GetDoubleValue("RBCS_PRF_P_RA") * Profile.ScaleFactorValue;
                Profile.toeRadius = SteelAttribute.GetDoubleValue("RBCS_PRF_P_RS") * Profile.ScaleFactorValue;
                Profile.flangeThickness = SteelAttribute.GetDoubleValue("RBCS_PRF_P_ES") * Profile.ScaleFactorValue;
                Profile.webThickness = SteelAttribute.GetDoubleValue("RBCS_PRF_P_EA") * Profile.ScaleFactorValue;
                Profile.shearCenterY = SteelAttribute.GetDoubleValue("RBCS_PRF_P_VPY") * Profile.ScaleFactorValue;
                Profile.shearCenterZ = SteelAttribute.GetDoubleValue("RBCS_PRF_P_VPZ") * Profile.ScaleFactorValue;
                Profile.centroidY = SteelAttribute.GetDoubleValue("RBCS_PRF_P_VY") * Profile.ScaleFactorValue;
                Profile.centroidZ = SteelAttribute.GetDoubleValue("RBCS_PRF_P_VZ") * Profile.ScaleFactorValue;
                // Gamma, length, rotation, path angle and the extension strings are taken as
                // stored, with no scaling.
                Profile.alfa = SteelAttribute.GetDoubleValue("RBCS_PRF_P_GAMMA");
                Profile.length = SteelAttribute.GetDoubleValue("RBCS_PRF_P_LENGTH");
                // The bounding minimum and maximum points are wrapped as Point3d and used below to
                // compute BodyLength.
                Profile.m_minB_Point = new Point3d(SteelAttribute.GetPoint3dValue("RBCS_PRF_P_MIN"));
                Profile.m_maxB_Point = new Point3d(SteelAttribute.GetPoint3dValue("RBCS_PRF_P_MAX"));
                Profile.SPoint = new Point3d(SteelAttribute.GetPoint3dValue("RBCS_PRF_P_SPOINT"));
                Profile.EPoint = new Point3d(SteelAttribute.GetPoint3dValue("RBCS_PRF_P_EPOINT"));
                Profile.RotateAngle = SteelAttribute.GetDoubleValue("RBCS_PRF_P_ROTATE");
                Profile.DxExt = SteelAttribute.GetStringValue("RBCS_PRF_P_DX_EX");
                Profile.DyExt = SteelAttribute.GetStringValue("RBCS_PRF_P_DY_EX");
                Profile.pathAngle = SteelAttribute.GetDoubleValue("RBCS_PRF_P_PATHANG");
                SteelAttribute = null;

                //A_DEFINE_FREE
                SteelAttribute = pData.GetAttribute("RBCS_PRF_A_DEFINE_FREE");

                // The number of path points decides whether the start, end, points, normals and
                // bulges are read at all. When it is 0 the profile's path data is left as it was.
                partIndex = SteelAttribute.GetParamNum("RBCS_PRF_P_POINT");

                if (partIndex > 0)
                {
                    //Punto di inizio
                    Profile.SPathPoint = new Point3d(SteelAttribute.GetPoint3dValue("RBCS_PRF_P_POINT", 0));

                    //Punto di fine
                    Profile.EPathPoint = new Point3d(SteelAttribute.GetPoint3dValue("RBCS_PRF_P_POINT", partIndex - 1));

                    // memorizzazione dei punti del profilo
                    pointList = new RbctDotPoint3d[partIndex];
                    // pathPoints is cleared before filling, so after this loop it holds exactly
                    // partIndex points in stored order.
                    Profile.pathPoints.Clear();
                    for (var k = 0; k < partIndex; k++)
                    {
                        pointList[k] = SteelAttribute.GetPoint3dValue("RBCS_PRF_P_POINT", k);
                        Profile.pathPoints.Add(new Point3d(pointList[k].x, pointList[k].y, pointList[k].z));
                    }

                    // getstione del vettore normale a ciascun punto
                    pointArray = new RbctDotPoint3d[partIndex];
                    // pathNormals is cleared and refilled with one normal per path point, at the
                    // same indices as the points.
                    Profile.pathNormals.Clear();
                    for (var k = 0; k < partIndex; k++)
                    {
                        pointArray[k] = SteelAttribute.GetPoint3dValue("RBCS_PRF_P_NORMAL", k);
                        Profile.pathNormals.Add(new Vector3d(pointArray[k].x, pointArray[k].y, pointArray[k].z));
                    }

                    // memorizzazione del bulge dei nodi
                    for (var k = 0; k < partIndex; k++)
                    {
                        // One bulge is read for each path node, at the same indices as the points.
                        Profile.pathBulges.Add(SteelAttribute.GetDoubleValue("RBCS_PRF_P_BULGE", k));
                    }

                    minPoint = SteelAttribute.GetPoint3dValue("RBCS_PRF_P_FULLPATH", partIndex);
                }
                SteelAttribute = null;

                //A_DEFINE
                SteelAttribute = pData.GetAttribute("RBCS_REP_A_DEFINE");
                // The OCS matrix read here replaces the shared ocsMatrix member, and
                // Profile.Matrix is built from its array.
                ocsMatrix = SteelAttribute.GetMatrix3dValue("RBCS_REP_DEFINE_P_OCS");
                Profile.Matrix = new RBCSGeometry.Matrix(ocsMatrix.m);
                // MiddlePoint uses SPathPoint and EPathPoint, which this call sets only when the
                // path has at least one point.
                Profile.MiddlePoint = Profile.SPathPoint.MiddlePoint(Profile.EPathPoint);
                // BodyLength is the X extent of the bounding box. For example, min X 0 and max X
                // 6000 give 6000.
                Profile.BodyLength = Profile.m_maxB_Point[0] - Profile.m_minB_Point[0];
                SteelAttribute = null;

                //A_GEN
                SteelAttribute = pData.GetAttribute("RBCS_PRF_A_GEN");
                // The body and polyline intersection flags are read as longs from the general
                // profile group.
                Profile.interBody = SteelAttribute.GetLongValue("RBCS_PRF_P_INTERBODY");
                Profile.interPoly = SteelAttribute.GetLongValue("RBCS_PRF_P_INTERPOLY");

                Profile.ProfDescript = SteelAttribute.GetStringValue("RBCS_PRF_P_TYPE");
                Profile.DivSeg = SteelAttribute.GetLongValue("RBCS_PRF_P_DIVSEG");
                Profile.pathType = SteelAttribute.GetStringValue("RBCS_PRF_P_TYPE");

                // Connection IDs are appended in index order.
                partIndex = SteelAttribute.GetParamNum("RBCS_PRF_P_CONN_ID");
                if (partIndex > 0)
                {
                    for (var i = 0; i < partIndex; i++)
                    {
                        Profile.ConnID.Add(SteelAttribute.GetLongValue("RBCS_PRF_P_CONN_ID", i));
                    }
                }

                // The reference point is read unconditionally and wrapped as Point3d, even though
                // the write branch stores it only when present.
                Profile.RefPoint = new Point3d(SteelAttribute.GetPoint3dValue("RBCS_PART_P_REFPOINT"));
                Profile.RefPart = SteelAttribute.GetLongValue("RBCS_PART_P_REFPART");

                //PART_A_GENERAL
                partIndex = SteelAttribute.GetParamNum("RBCS_PART_MP_RESPOINT");
                if (partIndex > 0)
                {
                    Profile.ResPoint.Clear();
                    for (var k = 0; k < partIndex; k++)
                    {
                        var tmp = new Point3d(SteelAttribute.GetPoint3dValue("RBCS_PART_MP_RESPOINT", k));
                        Profile.ResPoint.Add(tmp);
                    }
                }

                partIndex = SteelAttribute.GetParamNum("RBCS_PART_MP_RESDOUBLE");
                if (partIndex > 0)
                {
                    Profile.ResDoubes.Clear();
                    for (var k = 0; k < partIndex; k++)
                    {
                        Profile.ResDoubes.Add(SteelAttribute.GetDoubleValue("RBCS_PART_MP_RESDOUBLE", k));
                    }
                }

                partIndex = SteelAttribute.GetParamNum("RBCS_PART_MP_RESVECTOR");
                if (partIndex > 0)
                {
                    Profile.ResVector.Clear();
                    for (var k = 0; k < partIndex; k++)
                    {
                        // The result vector is built empty and then given the stored point value
                        // through DotNet3DVector, mirroring the write branch, which stores vectors
                        // as 3D points.
                        var tmp = new Vector3d();
                        tmp.DotNet3DVector = SteelAttribute.GetPoint3dValue("RBCS_PART_MP_RESVECTOR", k);
                        Profile.ResVector.Add(tmp);
                    }
                }

                // paramByPoint is read as a double from the same general profile group.
                Profile.paramByPoint = SteelAttribute.GetDoubleValue("RBCS_PRF_P_PARAMBYPNT");
                SteelAttribute = null;

                //A_MACH
                SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH");
                SteelAttribute.GetLongValue("RBCS_MACH_P_COUNT", paramCount);
                if (paramCount != 0)
                {
                    for (int j = 0; j < paramCount; j++)
                    {
                        SteelAttribute.SetLongValue("RBCS_MACH_P_ACTIVE", j);
                    }
                }

                // The read branch also accepts the edit and overwrites Profile.PartId with the
                // result. For a profile with IDPart 0 this is the ID of the part created above.
                Profile.PartId = SteelEditor.Accept();
                ((IDisposable)SteelEditor).Dispose();
            }

            // No path of the method returns false. Callers only see a failure through an exception
            // raised by an editor call outside the two guarded writes.
            return true;
        }


        #endregion
    }
}
