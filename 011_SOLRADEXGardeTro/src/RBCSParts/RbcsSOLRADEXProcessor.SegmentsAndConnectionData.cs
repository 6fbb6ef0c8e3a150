/*
 * Turns the plates that a connection created into one composite profile. RecalculateSegments
 * either derives the profile's frame, bounding planes and section sizes from those plates, or
 * pushes the profile's line and polyline machinings down onto each plate. The helper methods below
 * each open a steel editor on one object id, read or write one attribute, then close it or accept
 * it. Every method works through the shared SteelEditor, pData and SteelAttribute fields, so each
 * call replaces whatever those fields held and calls must not overlap. The geometry pass also
 * needs SteelEditor and pData to be set on entry, because it reads its first attributes before it
 * opens its own editor.
 */
using System;
using System.Collections.Generic;
using SOLRADEX.GardeTro;
using SOLRADEX.GardeTro.RBCSGeometry;
using SOLRADEX.GardeTro.RBCSMachinings;
using Autodesk.SOLRADEX.Root;
using Autodesk.SOLRADEX.Steel;
using Autodesk.SOLRADEX.Common;

namespace SOLRADEX.GardeTro.RBCSParts
{
    public partial class RbcsSOLRADEXProcessor
    {
        #region buildSegmentedPartSOLRADEX
        /// <summary>
        /// With updateMachinings false, rebuilds the profile from scratch: it loads every plate the
        /// connection created and orders them so that fixed indices mean the same plate for each
        /// part type, then fills the matrix, path, vPlanes, hPlanes and section sizes from those
        /// plates. With updateMachinings true, it only hands the profile's line and polyline
        /// machinings to each plate. The geometry pass appends to pathPoints, pathBulges,
        /// pathNormals, vPlanes and hPlanes and nothing here clears them first, so a second call on
        /// the same profile adds a second set of entries.
        /// </summary>
        private void RecalculateSegments(ref RbcsProfile profile, bool updateMachinings)
        {
            // partCount is the number of plate slots, which is one more than the created parts
            // when there is a cut; i is reused below as the plate index for each derived value.
            int partCount, i;
            string cutValue = "";
            // hasCut can only become true for the two welded V/H types, so only those get the
            // extra plate slot.
            bool hasCut = false;
            try
            {
                RBCSGeometry.Vector3d xAxis, zAxis, yAxis, dir;
                RBCSGeometry.Point3d p1, p2, pt;
                RBCSGeometry.Plane plane, n1, n2, n3;
                string str;
                RbcsPlate plate;
                if (!updateMachinings)
                {
                    // Every type other than segmented Z and S keeps one segment, so
                    // Get(NumOfSegments) below means plate 1 for those types.
                    profile.NumOfSegments = 1;
                    if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_V_WELDED_H || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_H_WELDED_V)
                    {
                        SteelAttribute = null;
                        // Reads from the pData the caller left open, before this method replaces
                        // the editor; any value other than exactly "0" counts as a cut.
                        SteelAttribute = pData.GetAttribute(1, (short)(-1));
                        cutValue = SteelAttribute.GetStringValue(52, -1);
                        if (cutValue.CompareTo("0") == 0)
                            hasCut = false;
                        else
                            hasCut = true;
                    }
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_SEGMENTED_Z || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_SEGMENTED_S)
                    {
                        // FlagList gets three booleans in the order of attribute indices 5, 3 and
                        // 4, so any reader that uses positions depends on that order.
                        FlagList = new System.Collections.ArrayList(3);
                        SteelAttribute = null;
                        SteelAttribute = pData.GetAttribute(1, (short)(-1));
                        str = SteelAttribute.GetStringValue(5, -1);
                        if (str.CompareTo("0") == 0)
                            FlagList.Add(false);
                        else
                            FlagList.Add(true);
                        str = SteelAttribute.GetStringValue(3, -1);
                        if (str.CompareTo("0") == 0)
                            FlagList.Add(false);
                        else
                            FlagList.Add(true);
                        str = SteelAttribute.GetStringValue(4, -1);
                        if (str.CompareTo("0") == 0)
                            FlagList.Add(false);
                        else
                            FlagList.Add(true);

                        SteelAttribute = null;
                        SteelAttribute = pData.GetAttribute(99, (short)(-1));
                        // The cast to long truncates toward zero, so a stored 3.9 gives 3
                        // segments.
                        profile.NumOfSegments = (long)SteelAttribute.GetDoubleValue(16, -1);
                    }
                    // The caller's editor is closed and disposed here before the shared field is
                    // reused for the connection editor on profile.IDPart.
                    SteelEditor.Close();
                    SteelEditor.Dispose();
                    SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_CONNECTION, eRBCS_EDITOR.eRBCS_EDITOR_DEFAULT);
                    SteelEditor.SetId(profile.IDPart);
                    pData = SteelEditor.GetData();
                    SteelAttribute = pData.GetAttribute("RBCS_CONNECTION_A_PARTS", (short)(-1));
                    // partCount starts as the number of values stored in the created-parts
                    // parameter.
                    partCount = SteelAttribute.GetParamNum("RBCS_CONNECTION_P_CREATED");

                    // A cut adds one slot, because index 3 is filled below with a copy of the id
                    // at index 2.
                    if (hasCut)
                        partCount++;
                    int[] partIds = new int[partCount];
                    // Worked case with a cut and four created ids A, B, C, D: partCount is 5, k
                    // runs over 0 to 3 and puts A, B, C at 0 to 2 and D at 4, which leaves index 3
                    // empty. The last k is skipped because there is no fifth created value.
                    for (int k = 0; k < partCount; k++)
                    {
                        if (hasCut)
                        {
                            if (k < partCount - 1)
                            {
                                if (k < 3)
                                    partIds[k] = SteelAttribute.GetObjectIdValue("RBCS_CONNECTION_P_CREATED", (short)k);
                                else
                                    partIds[k + 1] = SteelAttribute.GetObjectIdValue("RBCS_CONNECTION_P_CREATED", (short)k);
                            }
                        }
                        else
                            partIds[k] = SteelAttribute.GetObjectIdValue("RBCS_CONNECTION_P_CREATED", (short)k);
                    }
                    // Fills the gap left by the shift and gives [A, B, C, C, D]. Writing index 3
                    // needs partCount to be at least four.
                    if (hasCut)
                        partIds[3] = partIds[2];
                    // The connection editor is closed and the fields are cleared before GetPlate
                    // runs. The editor is reopened afterwards to read the start and end points.
                    SteelEditor.Close();
                    SteelEditor.Dispose();
                    SteelEditor = null;
                    pData = null;
                    // stateFlag is raised only while the plates load. It is lowered after the
                    // loop, and also in the catch block if loading fails.
                    stateFlag = true;
                    for (int k = 0; k < partIds.Length; k++)
                    {
                        // Plates are added in partIds order. The fixed Get indices used later in
                        // this method are chosen per part type against that order, including the
                        // duplicated slot 3 when there is a cut.
                        plate = GetPlate(partIds[k]);
                        plate.Update(false);
                        plate.IDConn = profile.IDConn;
                        plate.IsBasePart = true;
                        profile.AddPart(plate);
                        plate = null;
                    }
                    stateFlag = false;
                    SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_CONNECTION, eRBCS_EDITOR.eRBCS_EDITOR_DEFAULT);
                    SteelEditor.SetId(profile.IDPart);
                    pData = SteelEditor.GetData();
                    SteelAttribute = null;
                    SteelAttribute = pData.GetAttribute(99, (short)(-1));
                    // The start and end points are read from the group 99 doubles at indices 1 to
                    // 3 and 4 to 6, and the middle point lies between them.
                    profile.SPoint = new RBCSGeometry.Point3d(SteelAttribute.GetDoubleValue(1, -1),
                        SteelAttribute.GetDoubleValue(2, -1), SteelAttribute.GetDoubleValue(3, -1));
                    profile.EPoint = new RBCSGeometry.Point3d(SteelAttribute.GetDoubleValue(4, -1),
                       SteelAttribute.GetDoubleValue(5, -1), SteelAttribute.GetDoubleValue(6, -1));
                    profile.MiddlePoint = new RBCSGeometry.Point3d(profile.SPoint.MiddlePoint(profile.EPoint));
                    SteelAttribute = null;
                    SteelAttribute = pData.GetAttribute(99, (short)(-1));
                    plate = new RbcsPlate();
                    plate = (RbcsPlate)profile.Get(0);
                    // The profile's x and z axes start as the first and third columns of plate 0's
                    // matrix. p1 is plate 0's translation column.
                    xAxis = new RBCSGeometry.Vector3d(plate.Matrix[0, 0], plate.Matrix[1, 0], plate.Matrix[2, 0]);
                    zAxis = new RBCSGeometry.Vector3d(plate.Matrix[0, 2], plate.Matrix[1, 2], plate.Matrix[2, 2]);
                    yAxis = new RBCSGeometry.Vector3d();
                    p1 = new RBCSGeometry.Point3d(plate.Matrix[0, 3], plate.Matrix[1, 3], plate.Matrix[2, 3]);
                    plate = null;
                    plate = new RbcsPlate();
                    // The plate at index NumOfSegments acts as the far plate; its translation
                    // gives p2.
                    plate = (RbcsPlate)profile.Get((int)profile.NumOfSegments);
                    p2 = new RBCSGeometry.Point3d(plate.Matrix[0, 3], plate.Matrix[1, 3], plate.Matrix[2, 3]);
                    plate = null;
                    dir = new RBCSGeometry.Vector3d(p1, p2);
                    dir.unitVector();
                    // z is inverted when its angle to the unit direction from p1 to p2 is above 90
                    // degrees, so afterwards z is within 90 degrees of the direction toward the
                    // far plate.
                    if (zAxis.AngleBy(dir) > Math.PI / 2)
                        zAxis.Invert();
                    p1 = null;
                    p2 = null;
                    dir = null;
                    // The start-to-end direction is transformed by plate 0's matrix before it is
                    // compared with x. x is flipped the same way, so it follows the profile's
                    // start-to-end run.
                    dir = new RBCSGeometry.Vector3d(profile.SPoint, profile.EPoint);
                    plate = null;
                    plate = new RbcsPlate();
                    plate = (RbcsPlate)profile.Get(0);
                    dir.TransformBy(plate.Matrix);
                    dir.unitVector();
                    plate = null;
                    if (xAxis.AngleBy(dir) > Math.PI / 2)
                        xAxis.Invert();
                    // y is ProdVector of z and x in that order; the operand order fixes the sign
                    // of y.
                    yAxis = zAxis.ProdVector(xAxis);
                    //Matrix
                    profile.Matrix = new RBCSGeometry.Matrix();
                    // The columns of the profile matrix are x, y and z. The translation column is
                    // filled next, per part type.
                    profile.Matrix[0, 0] = xAxis.X;
                    profile.Matrix[1, 0] = xAxis.Y;
                    profile.Matrix[2, 0] = xAxis.Z;
                    profile.Matrix[0, 1] = yAxis.X;
                    profile.Matrix[1, 1] = yAxis.Y;
                    profile.Matrix[2, 1] = yAxis.Z;
                    profile.Matrix[0, 2] = zAxis.X;
                    profile.Matrix[1, 2] = zAxis.Y;
                    profile.Matrix[2, 2] = zAxis.Z;
                    xAxis = null;
                    yAxis = null;
                    zAxis = null;
                    // Segmented types put the origin at the start point transformed by plate 0's
                    // matrix. Welded V/H types use plate 1's origin. Every other type uses the
                    // origin of the last plate slot.
                    if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_SEGMENTED_Z || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_SEGMENTED_S)
                    {
                        pt = new RBCSGeometry.Point3d(profile.SPoint);
                        plate = null;
                        plate = new RbcsPlate();
                        plate = (RbcsPlate)profile.Get(0);
                        pt.TransformBy(plate.Matrix);
                        plate = null;
                        profile.Matrix[0, 3] = pt.X;
                        profile.Matrix[1, 3] = pt.Y;
                        profile.Matrix[2, 3] = pt.Z;
                        pt = null;
                    }
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_V_WELDED_H || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_H_WELDED_V)
                    {
                        plate = null;
                        plate = new RbcsPlate();
                        plate = (RbcsPlate)profile.Get(1);
                        profile.Matrix[0, 3] = plate.Matrix[0, 3];
                        profile.Matrix[1, 3] = plate.Matrix[1, 3];
                        profile.Matrix[2, 3] = plate.Matrix[2, 3];
                        plate = null;
                    }
                    else
                    {
                        plate = null;
                        plate = new RbcsPlate();
                        plate = (RbcsPlate)profile.Get(partCount - 1);
                        profile.Matrix[0, 3] = plate.Matrix[0, 3];
                        profile.Matrix[1, 3] = plate.Matrix[1, 3];
                        profile.Matrix[2, 3] = plate.Matrix[2, 3];
                        plate = null;
                    }
                    // These are fixed placeholder section values: a linear path with one zero
                    // bulge, the section type string and zeroed mass, area and perimeter figures.
                    profile.Matrix[3, 3] = 1;
                    profile.size2 = 1;
                    profile.weight = 0;
                    profile.gap = 0;
                    profile.surface = 0;
                    profile.secArea = 0;
                    profile.secPerimeter = 0;
                    profile.RotateAngle = 0;
                    profile.pathBulges.Add(0d);
                    profile.secSymm = 0;
                    profile.interBody = 0;
                    profile.interPoly = 0;
                    profile.SecType = "PRS";
                    profile.pathType = "Linear";
                    profile.ProfDescript = "plate recalculate segment";
                    // The path is the straight run from SPoint to EPoint. BentNormal and the
                    // single path normal are both the profile's z column.
                    profile.pathPoints.Add(profile.SPoint);
                    profile.pathPoints.Add(profile.EPoint);
                    profile.BentNormal = new RBCSGeometry.Vector3d(profile.Matrix[0, 2], profile.Matrix[1, 2], profile.Matrix[2, 2]);
                    profile.pathNormals.Add(new RBCSGeometry.Vector3d(profile.Matrix[0, 2], profile.Matrix[1, 2], profile.Matrix[2, 2]));
                    // i picks the plate whose origin and z direction anchor the four vPlanes: 2 *
                    // NumOfSegments for segmented types, 1 for welded V/H, and the last slot
                    // otherwise.
                    if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_SEGMENTED_Z || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_SEGMENTED_S)
                        i = 2 * (int)profile.NumOfSegments;
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_V_WELDED_H || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_H_WELDED_V) i = 1;
                    else i = partCount - 1;
                    plate = null;
                    plate = new RbcsPlate();
                    plate = (RbcsPlate)profile.Get(i);
                    pt = new RBCSGeometry.Point3d(plate.Matrix.mPoint);
                    dir = new RBCSGeometry.Vector3d(plate.Matrix.ZVector);
                    plate = null;
                    RBCSGeometry.Point3d offsetPt = new RBCSGeometry.Point3d(pt);
                    plate = null;
                    plate = new RbcsPlate();
                    plate = (RbcsPlate)profile.Get(0);
                    // All four planes have their normal along plate i's z. The outer planes sit at
                    // plus and minus half of plate 0's With, and the inner ones at plus and minus
                    // half of plate i's Thick. With With 200 and Thick 10 the offsets are +100,
                    // +5, -5 and -100. The two planes on the negative side are inverted, so every
                    // normal points away from plate i's origin.
                    offsetPt.Move(dir * (plate.With / 2d), out p1);
                    plane = new RBCSGeometry.Plane(p1, dir);
                    plate = null;
                    offsetPt = new RBCSGeometry.Point3d(pt);
                    plate = null;
                    plate = new RbcsPlate();
                    plate = (RbcsPlate)profile.Get(i);
                    offsetPt.Move(dir * (plate.Thick / 2d), out p1);
                    n1 = new RBCSGeometry.Plane(p1, dir);
                    plate = null;
                    offsetPt = new RBCSGeometry.Point3d(pt);
                    plate = null;
                    plate = new RbcsPlate();
                    plate = (RbcsPlate)profile.Get(i);
                    offsetPt.Move(-dir * (plate.Thick / 2d), out p1);
                    n2 = new RBCSGeometry.Plane(p1, dir);
                    n2.Invert();
                    plate = null;
                    offsetPt = new RBCSGeometry.Point3d(pt);
                    plate = null;
                    plate = new RbcsPlate();
                    plate = (RbcsPlate)profile.Get(0);
                    offsetPt.Move(-dir * (plate.With / 2d), out p1);
                    n3 = new RBCSGeometry.Plane(p1, dir);
                    n3.Invert();
                    plate = null;
                    // The planes are added in order of offset, from most negative to most
                    // positive: n3, n2, n1, plane. vPlanes[0] and [3] are the outer pair and [1]
                    // and [2] the inner pair.
                    profile.vPlanes.Add(n3);
                    profile.vPlanes.Add(n2);
                    profile.vPlanes.Add(n1);
                    profile.vPlanes.Add(plane);
                    plane = null;
                    n1 = null;
                    n2 = null;
                    n3 = null;
                    dir = null;
                    pt = null;
                    i = 0;
                    plate = null;
                    plate = new RbcsPlate();
                    // The horizontal set starts at plate 0. plane passes through plate 0's origin
                    // and faces against its z axis, and n1 is placed per type.
                    plate = (RbcsPlate)profile.Get(0);
                    pt = new RBCSGeometry.Point3d(plate.Matrix.mPoint);
                    dir = new RBCSGeometry.Vector3d(plate.Matrix.ZVector);
                    plane = new RBCSGeometry.Plane(pt, dir);
                    plane.Invert();
                    if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_L_WELDED || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_U_WELDED)
                    {
                        // For L and U types, n1 is moved the full Thick along z, so plane and n1
                        // are one plate thickness apart and face opposite ways.
                        pt.Move(dir * plate.Thick);
                        n1 = new RBCSGeometry.Plane(pt, dir);
                    }
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_Z_ANGLE || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_S_ANGLE)
                    {
                        // For angles, n1 is plane turned back to face +z, so both lie on the same
                        // surface with opposite normals.
                        n1 = new RBCSGeometry.Plane(plane);
                        n1.Invert();
                    }
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_SEGMENTED_S || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_SEGMENTED_Z)
                    {
                        // p1 still holds the last point produced by Move above and is reused here
                        // as scratch. pt and p1 move half a Thick in opposite directions, so for
                        // segmented types plane and n1 are centred on plate 0's origin.
                        p1.Set(pt);
                        pt.Move(dir * (plate.Thick / 2));
                        n1 = new RBCSGeometry.Plane(pt, dir);
                        p1.Move(dir * (-plate.Thick / 2));
                        plane = null;
                        plane = new RBCSGeometry.Plane(p1, dir);
                        plane.Invert();
                        p1 = null;
                    }
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_V_WELDED_H || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_H_WELDED_V)
                    {
                        // For welded V/H, n1 passes through plate 0's origin facing +z, opposite
                        // to plane on the same surface.
                        n1 = new RBCSGeometry.Plane(pt, dir);
                    }
                    dir = null;
                    pt = null;
                    plate = null;
                    // The second pair comes from a plate chosen per type: NumOfSegments for
                    // segmented, 2 for welded V/H, partCount - 2 for L and U, and 0 for angles.
                    // Any other type keeps the i = 0 set just above.
                    if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_SEGMENTED_S || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_SEGMENTED_Z)
                        i = (int)profile.NumOfSegments;
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_V_WELDED_H || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_H_WELDED_V)
                        i = 2;
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_L_WELDED || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_U_WELDED)
                        i = partCount - 2;
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_Z_ANGLE || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_S_ANGLE)
                        i = 0;
                    plate = null;
                    plate = new RbcsPlate();
                    plate = (RbcsPlate)profile.Get(i);
                    pt = new RBCSGeometry.Point3d(plate.Matrix.mPoint);
                    dir = new RBCSGeometry.Vector3d(plate.Matrix.ZVector);
                    if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_Z_ANGLE || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_S_ANGLE)
                    {
                        n3 = new RBCSGeometry.Plane(pt, dir);
                        // For angles, n2 is not offset from a plate origin. It comes from
                        // ComputeNearestFacePlane on the raw id at partIds[1], searched along dir.
                        ComputeNearestFacePlane(partIds[1], dir, out n2);
                    }
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_L_WELDED || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_U_WELDED)
                    {
                        // For L and U types, n2 lies on the chosen plate's origin, and n3 is one
                        // Thick back along -z and inverted.
                        n2 = new RBCSGeometry.Plane(pt, dir);
                        pt.Move(dir * (-plate.Thick));
                        n3 = new RBCSGeometry.Plane(pt, dir);
                        n3.Invert();
                    }
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_SEGMENTED_S || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_SEGMENTED_Z)
                    {
                        p1 = new RBCSGeometry.Point3d(pt);
                        // For segmented types, n3 and n2 sit half a Thick on either side of the
                        // far plate's origin, with n3 inverted.
                        pt.Move(dir * (double)(plate.Thick / 2));
                        n3 = new RBCSGeometry.Plane(pt, dir);
                        n3.Invert();
                        p1.Move(dir * (-plate.Thick / 2));
                        n2 = new RBCSGeometry.Plane(p1, dir);
                        p1 = null;
                    }
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_V_WELDED_H || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_H_WELDED_V)
                    {
                        // For welded V/H, both planes lie one full Thick along z from plate 2's
                        // origin, with opposite normals.
                        pt.Move(dir * plate.Thick);
                        n3 = new RBCSGeometry.Plane(pt, dir);
                        n3.Invert();
                        n2 = new RBCSGeometry.Plane(pt, dir);
                    }
                    // The storage order is plane, n1, n3, n2, so the names do not match the
                    // positions: n3 is at index 2 and n2 at index 3.
                    profile.hPlanes.Add(plane);
                    profile.hPlanes.Add(n1);
                    profile.hPlanes.Add(n3);
                    profile.hPlanes.Add(n2);
                    plane = null;
                    n1 = null;
                    n3 = null;
                    n2 = null;
                    dir = null;
                    pt = null;
                    i = 0;
                    // BuildSegmentPlanes reads the vPlanes and hPlanes already filled in, so it
                    // has to run after both lists are complete.
                    BuildSegmentPlanes(ref profile);
                    // For angles, a plane through plate 0's origin with plate 0's x axis as normal
                    // is cut with VPlanes[0] and VPlanes[3], both along HPlanes[0]. The distance
                    // between the two points is the flange width.
                    if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_Z_ANGLE || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_S_ANGLE)
                    {
                        plate = new RbcsPlate();
                        plate = (RbcsPlate)profile.Get(0);
                        p1 = new RBCSGeometry.Point3d(plate.Matrix[0, 3], plate.Matrix[1, 3], plate.Matrix[2, 3]);
                        dir = new RBCSGeometry.Vector3d(plate.Matrix[0, 0], plate.Matrix[1, 0], plate.Matrix[2, 0]);
                        plane = new RBCSGeometry.Plane(p1, dir);
                        dir = null;
                        p1 = null;
                        p1 = new RBCSGeometry.Point3d(plane.IntersectPlane(profile.VPlanes[0], profile.HPlanes[0]));
                        plate = null;
                        p2 = new RBCSGeometry.Point3d(plane.IntersectPlane(profile.VPlanes[3], profile.HPlanes[0]));
                        plane = null;
                        profile.flangeWidth = p1.DistTo(p2);
                        p1 = null;
                        p2 = null;
                    }
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_SEGMENTED_Z || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_SEGMENTED_S)
                    {
                        // For segmented types, the flange width is the larger With of plate 0 and
                        // the far plate.
                        plate = new RbcsPlate();
                        plate = (RbcsPlate)profile.Get(0);
                        RbcsPlate otherPlate = new RbcsPlate();
                        otherPlate = (RbcsPlate)profile.Get((int)profile.NumOfSegments);
                        if (plate.With > otherPlate.With)
                            profile.flangeWidth = plate.With;
                        else
                            profile.flangeWidth = otherPlate.With;
                        otherPlate = null;
                        plate = null;
                    }
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_V_WELDED_H || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_H_WELDED_V)
                    {
                        plate = new RbcsPlate();
                        plate = (RbcsPlate)profile.Get(0);
                        // For welded V/H, the flange width starts at plate 0's With and grows to
                        // the largest With among plates 2 to partCount - 1. Plate 1 is left out of
                        // the comparison.
                        profile.flangeWidth = plate.With;
                        for (int k = 2; k < partCount; k++)
                        {
                            RbcsPlate otherPlate = new RbcsPlate();
                            otherPlate = (RbcsPlate)profile.Get(k);
                            if (profile.flangeWidth < otherPlate.With)
                                profile.flangeWidth = otherPlate.With;
                            otherPlate = null;
                        }
                        plate = null;
                    }
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_L_WELDED || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_U_WELDED)
                    {
                        // For L and U types, the flange width is the larger With of plates 0 and
                        // 1.
                        plate = new RbcsPlate();
                        plate = (RbcsPlate)profile.Get(0);
                        RbcsPlate otherPlate = new RbcsPlate();
                        otherPlate = (RbcsPlate)profile.Get(1);
                        if (plate.With > otherPlate.With)
                            profile.flangeWidth = plate.With;
                        else
                            profile.flangeWidth = otherPlate.With;
                        otherPlate = null;
                        plate = null;
                    }
                    // Depth is the distance from a point tied to plate 0 to a point tied to a
                    // second plate. Segmented types move both origins half a Thick along their own
                    // z. Welded V/H moves plate 2's origin a full Thick. L and U use the two raw
                    // origins. Angles use the x-normal plane with VPlanes[1] and HPlanes[0] or
                    // HPlanes[3].
                    plate = new RbcsPlate();
                    plate = (RbcsPlate)profile.Get(0);
                    p1 = new RBCSGeometry.Point3d(plate.Matrix.mPoint);
                    if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_SEGMENTED_Z || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_SEGMENTED_S)
                    {
                        dir = new RBCSGeometry.Vector3d(plate.Matrix.ZVector);
                        // If plate 0 and the far plate share the same z axis and Thick, the two
                        // half-thickness shifts cancel, and depth equals the distance between
                        // their origins.
                        p1.Move(dir * (double)(plate.Thick / 2));
                        dir = null;
                    }
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_Z_ANGLE || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_S_ANGLE)
                    {
                        dir = new RBCSGeometry.Vector3d(plate.Matrix.XVector);
                        plane = new RBCSGeometry.Plane(p1, dir);
                        dir = null;
                        p1 = null;
                        // plane is set only in this angle branch and is still held for the second
                        // intersection below.
                        p1 = new RBCSGeometry.Point3d(plane.IntersectPlane(profile.VPlanes[1], profile.HPlanes[0]));
                    }
                    plate = null;
                    if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_SEGMENTED_Z || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_SEGMENTED_S)
                        i = (int)profile.NumOfSegments;
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_V_WELDED_H || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_H_WELDED_V)
                        i = 2;
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_L_WELDED || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_U_WELDED)
                        i = 1;
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_Z_ANGLE || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_S_ANGLE)
                        i = 0;
                    plate = null;
                    plate = new RbcsPlate();
                    plate = (RbcsPlate)profile.Get(i);
                    p2 = new RBCSGeometry.Point3d(plate.Matrix.mPoint);
                    if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_SEGMENTED_Z || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_SEGMENTED_S)
                    {
                        dir = new RBCSGeometry.Vector3d(plate.Matrix.ZVector);
                        p2.Move(dir * (double)(plate.Thick / 2));
                        dir = null;
                    }
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_V_WELDED_H || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_H_WELDED_V)
                    {
                        dir = new RBCSGeometry.Vector3d(plate.Matrix.ZVector);
                        p2.Move(dir * plate.Thick);
                        dir = null;
                    }
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_Z_ANGLE || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_S_ANGLE)
                    {
                        p2 = null;
                        // This reuses the x-normal plane from the angle branch above, so the two
                        // angle points differ only in the horizontal plane used.
                        p2 = new RBCSGeometry.Point3d(plane.IntersectPlane(profile.VPlanes[1], profile.HPlanes[3]));
                        plane = null;
                    }
                    profile.depth = p1.DistTo(p2);
                    plate = null;
                    p1 = null;
                    p2 = null;
                    profile.rootRadius = 0;
                    profile.toeRadius = 0;
                    plate = new RbcsPlate();
                    plate = (RbcsPlate)profile.Get(0);
                    // flangeThickness always comes from plate 0. thick comes from the plate that
                    // anchored the vPlanes: 2 * NumOfSegments, 1, or the last slot.
                    profile.flangeThickness = plate.Thick;
                    plate = null;
                    if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_SEGMENTED_Z || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_SEGMENTED_S)
                        i = 2 * (int)profile.NumOfSegments;
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_V_WELDED_H || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_H_WELDED_V)
                        i = 1;
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_L_WELDED || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_U_WELDED)
                        i = partCount - 1;
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_Z_ANGLE || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_S_ANGLE)
                        i = partCount - 1;
                    plate = null;
                    plate = new RbcsPlate();
                    plate = (RbcsPlate)profile.Get(i);
                    profile.thick = plate.Thick;
                    plate = null;
                    // Shear centre, centroid and out_radius are halves of the flange width and
                    // depth. With FlangeWidth 200 and Depth 300 they come to 100, 100, 150 and
                    // 150.
                    profile.shearCenterY = profile.FlangeWidth / 2;
                    profile.out_radius = profile.FlangeWidth / 2;
                    profile.shearCenterZ = profile.Depth / 2;
                    profile.centroidZ = profile.Depth / 2;
                    profile.dxExt = null;
                    profile.dyExt = null;
                    // bodyLength and length are both the straight distance from SPoint to EPoint.
                    profile.bodyLength = profile.SPoint.DistTo(profile.EPoint);
                    profile.length = profile.SPoint.DistTo(profile.EPoint);
                    plate = new RbcsPlate();
                    plate = (RbcsPlate)profile.Get(0);
                    // sPathPoint pairs the start point in plate 0's frame with the nearer
                    // bounding-box corner of plate i. i is NumOfSegments + 1 for segmented types,
                    // 2 for welded V/H and 1 otherwise.
                    pt = new RBCSGeometry.Point3d(profile.SPoint);
                    pt.TransformBy(plate.Matrix);
                    if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_SEGMENTED_Z || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_SEGMENTED_S)
                        i = (int)profile.NumOfSegments + 1;
                    else if (profile.PartType == (long)eRbcsPartType.eRBCS_PRT_V_WELDED_H || profile.PartType == (long)eRbcsPartType.eRBCS_PRT_H_WELDED_V)
                        i = 2;
                    else
                        i = 1;
                    plate = null;
                    plate = new RbcsPlate();
                    plate = (RbcsPlate)profile.Get(i);
                    RBCSGeometry.Point3d po = new RBCSGeometry.Point3d(plate.MinBPoint);
                    po.TransformBy(plate.Matrix);
                    RBCSGeometry.Point3d pc = new RBCSGeometry.Point3d(plate.MaxBPoint);
                    pc.TransformBy(plate.Matrix);
                    // MinBPoint is tried first, so on equal distances the min corner is kept.
                    if (pt.DistTo(po) > pt.DistTo(pc))
                        po = new RBCSGeometry.Point3d(pc);
                    dir = new RBCSGeometry.Vector3d(profile.Matrix[0, 1], profile.Matrix[1, 1], profile.Matrix[2, 1]);
                    RBCSGeometry.Plane pl = new RBCSGeometry.Plane(pt, dir);
                    // The corner is projected onto the plane through the start point whose normal
                    // is the profile's y column, and the midpoint is the path point. Example:
                    // start (0,0,0), y along (0,1,0), corner (50,80,0) projects to (50,0,0),
                    // giving (25,0,0).
                    po = po.Project(pl);
                    pt = pt.MiddlePoint(po);
                    profile.sPathPoint = new RBCSGeometry.Point3d(pt);
                    pt = null;
                    plate = new RbcsPlate();
                    plate = (RbcsPlate)profile.Get(0);
                    // The end point uses the same construction on the same plate i, but MaxBPoint
                    // is tried first, so a tie keeps the max corner.
                    pt = new RBCSGeometry.Point3d(profile.EPoint);
                    pt.TransformBy(plate.Matrix);
                    plate = null;
                    plate = new RbcsPlate();
                    plate = (RbcsPlate)profile.Get(i);
                    po = new RBCSGeometry.Point3d(plate.MaxBPoint);
                    po.TransformBy(plate.Matrix);
                    pc = new RBCSGeometry.Point3d(plate.MinBPoint);
                    pc.TransformBy(plate.Matrix);
                    if (pt.DistTo(po) > pt.DistTo(pc))
                        po = new RBCSGeometry.Point3d(pc);
                    dir = new RBCSGeometry.Vector3d(profile.Matrix[0, 1], profile.Matrix[1, 1], profile.Matrix[2, 1]);
                    pl = new RBCSGeometry.Plane(pt, dir);
                    po = po.Project(pl);
                    pt = pt.MiddlePoint(po);
                    // ePathPoint is the midpoint of the transformed end point and the projected
                    // corner, as for the start.
                    profile.ePathPoint = new RBCSGeometry.Point3d(pt);
                    pt = null;
                    plate = null;
                    plate = new RbcsPlate();
                    plate = (RbcsPlate)profile.Get(0);
                    // FirstPoint and SecondPoint are the start and end transformed by plate 0's
                    // matrix, which are the same points the path-point steps began from.
                    pt = new RBCSGeometry.Point3d(profile.SPoint);
                    pt.TransformBy(plate.Matrix);
                    profile.FirstPoint = new RBCSGeometry.Point3d(pt);
                    pt = null;
                    pt = new RBCSGeometry.Point3d(profile.EPoint);
                    pt.TransformBy(plate.Matrix);
                    profile.SecondPoint = new RBCSGeometry.Point3d(pt);
                    pt = null;
                    plate = null;

                    // Closes the editor opened for the start and end read. pData is cleared, but
                    // SteelEditor keeps the disposed instance.
                    SteelEditor.Close();
                    SteelEditor.Dispose();
                    pData = null;
                }
                else
                {
                    // Machining pass: each plate gets its own new instance of every line and
                    // polyline machining on the profile. Fit-object, drill and any other machining
                    // types are skipped.
                    for (int k = 0; k < profile.Count(); k++)
                    {
                        plate = new RbcsPlate();
                        plate = (RbcsPlate)profile.Get(k);
                        if (profile.Machinings.Count != 0)
                        {
                            for (int m = 0; m < profile.Machinings.Count; m++)
                            {
                                if (!(profile.Machinings[m] is RbcsFitObjMachining) && !(profile.Machinings[m] is RbcsDrillMachining))
                                {
                                    if (profile.Machinings[m] is RbcsFitLineMachining)
                                    {
                                        RbcsFitLineMachining machining = new RbcsFitLineMachining((RbcsFitLineMachining)profile.Machinings[m]);
                                        // Each vector goes through profile.Matrix first and then
                                        // through the transpose of plate.Matrix. The two calls are
                                        // not interchangeable in general.
                                        machining.Normal.TransformBy(profile.Matrix);
                                        machining.Normal.TransformBy(plate.Matrix.Transpose());
                                        machining.Origin.TransformBy(profile.Matrix);
                                        machining.Origin.TransformBy(plate.Matrix.Transpose());
                                        plate.Machinings.Add(machining);
                                        // Update(true) runs after every machining is added, so a
                                        // plate that receives n machinings is updated n times.
                                        plate.Update(true);
                                    }
                                    else if (profile.Machinings[m] is RbcsFitPLineMachining)
                                    {
                                        RbcsFitPLineMachining machining = new RbcsFitPLineMachining((RbcsFitPLineMachining)profile.Machinings[m]);
                                        // Polyline machinings also carry CourseVector and
                                        // Direction, and both go through the same two transforms
                                        // as the normal and origin.
                                        machining.Normal.TransformBy(profile.Matrix);
                                        machining.Normal.TransformBy(plate.Matrix.Transpose());
                                        machining.Origin.TransformBy(profile.Matrix);
                                        machining.Origin.TransformBy(plate.Matrix.Transpose());
                                        machining.CourseVector.TransformBy(profile.Matrix);
                                        machining.CourseVector.TransformBy(plate.Matrix.Transpose());
                                        machining.Direction.TransformBy(profile.Matrix);
                                        machining.Direction.TransformBy(plate.Matrix.Transpose());
                                        plate.Machinings.Add(machining);
                                        plate.Update(true);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
                // On failure stateFlag is lowered. In the geometry pass, the shared editor is also
                // closed and disposed with its own errors ignored, and both fields are cleared.
                // The machining pass leaves the editor untouched. The original exception is then
                // rethrown with its stack unchanged.
                stateFlag = false;
                if (!updateMachinings && SteelEditor != null)
                {
                    try
                    {
                        SteelEditor.Close();
                        SteelEditor.Dispose();
                    }
                    catch (Exception) { }
                    SteelEditor = null;
                    pData = null;
                }
                throw;
            }
        }
        #endregion
        #region Globals
        /// <summary>
        /// Reads the origin point from a fitting's define attribute. The editor is closed and
        /// disposed, but pData and SteelAttribute still point at its data afterwards.
        /// </summary>
        internal RBCSGeometry.Point3d GetOriginPoint(int id)
        {
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_FITTING, eRBCS_EDITOR.eRBCS_EDITOR_DEFAULT);
            SteelEditor.SetId(id);
            pData = SteelEditor.GetData();
            SteelAttribute = pData.GetAttribute("RBCS_CONNECTION_A_DEFINE", (short)(-1));
            RBCSGeometry.Point3d o = new RBCSGeometry.Point3d(
            SteelAttribute.GetPoint3dValue("RBCS_CONNECTION_P_ORIGIN", -1));
            SteelEditor.Close();
            SteelEditor.Dispose();
            return o;
        }

        /// <summary>
        /// The id is replaced by getRepresentorId before the edit, so the write goes to that object
        /// and not to the id passed in. Accept commits the change. Any exception is swallowed, so a
        /// failed write returns normally and the caller is not told.
        /// </summary>
        internal void SetOriginPoint(int id, RBCSGeometry.Point3d origin)
        {
            try
            {
                id = m_rcad.GetSteelTools().getRepresentorId(id);
                SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_FITTING, eRBCS_EDITOR.eRBCS_EDITOR_DEFAULT);
                SteelEditor.SetId(id);
                pData = SteelEditor.GetData();
                SteelAttribute = pData.GetAttribute("RBCS_CONNECTION_A_DEFINE", (short)(-1));
                SteelAttribute.SetPoint3dValue("RBCS_CONNECTION_P_ORIGIN", origin.DotNet3DPoint, -1);
                SteelEditor.Accept();
                SteelEditor.Dispose();
            }
            catch
            {
            }
        }

        /// <summary>
        /// Returns the stored type with its first character removed, which undoes the "$" prefix
        /// that SetConnectionType adds: a stored "$X" comes back as "X". A zero-length stored value
        /// makes Remove throw before the editor is closed.
        /// </summary>
        internal String GetConnectionType(int id)
        {
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_FITTING, eRBCS_EDITOR.eRBCS_EDITOR_DEFAULT);
            SteelEditor.SetId(id);
            pData = SteelEditor.GetData();
            SteelAttribute = pData.GetAttribute("RBCS_CONNECTION_A_GENERAL", (short)(-1));
            String syp = SteelAttribute.GetStringValue("RBCS_CONNECTION_P_TYPE", -1);
            syp = syp.Remove(0, 1);
            SteelEditor.Close();
            SteelEditor.Dispose();
            return syp;
        }

        /// <summary>
        /// Stores the type with a "$" prefix. Accept commits the change before Dispose.
        /// </summary>
        internal void SetConnectionType(int id, String type)
        {
            String str = "$" + type;
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_FITTING, eRBCS_EDITOR.eRBCS_EDITOR_DEFAULT);
            SteelEditor.SetId(id);
            pData = SteelEditor.GetData();
            SteelAttribute = pData.GetAttribute("RBCS_CONNECTION_A_GENERAL", (short)(-1));
            SteelAttribute.SetStringValue("RBCS_CONNECTION_P_TYPE", str, -1);
            SteelEditor.Accept();
            SteelEditor.Dispose();
        }

        /// <summary>
        /// Sets the fitting's valid flag to 1 in its general attribute and commits it. Nothing in
        /// these methods sets the flag back.
        /// </summary>
        internal void MarkConnectionValid(int id)
        {
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_FITTING, eRBCS_EDITOR.eRBCS_EDITOR_DEFAULT);
            SteelEditor.SetId(id);
            pData = SteelEditor.GetData();
            SteelAttribute = pData.GetAttribute("RBCS_CONNECTION_A_GENERAL", (short)(-1));
            SteelAttribute.SetLongValue("RBCS_CONNECTION_P_VALID", 1, -1);
            SteelEditor.Accept();
            SteelEditor.Dispose();
        }
        #endregion
    }
}
