/*
 * Fills compound profile b from the member parts recorded on its connection. Each read opens a
 * steel editor and closes it again, with SteelEditor, pData and SteelAttribute held as instance
 * fields across the steps. The method first collects the member ids, loads each member as a
 * profile and adds it to b. It then reads the compound's own start point, end point and two axes
 * to build its matrix and path. The outer vertical and horizontal planes are picked from all
 * member planes by signed offset, and section values come from the first member. Last, for each
 * member it marks for removal the machinings whose owner shares a representor id with the
 * connection, then writes all of its machinings of the four handled kinds again.
 */
namespace SOLRADEX.GardeTro.RBCSParts
{
    using System;
    using System.Collections;
    using SOLRADEX.GardeTro;
    using SOLRADEX.GardeTro.RBCSGeometry;
    using SOLRADEX.GardeTro.RBCSMachinings;

    public partial class RbcsSOLRADEXProcessor
    {
        /// <summary>
        /// Builds compound profile b from the member parts recorded on its connection, in place.
        /// Every failure is swallowed by the catch, so b can be left partly filled, for
        /// example with parts added but no matrix or planes.
        /// </summary>
        private void BuildCompoundProfile(ref RbcsProfile b)
        {
            int createdCount, createdId;
            Vector3d firstAxis;
            Vector3d thirdAxis;
            Vector3d secondAxis;
            Vector3d referenceAxis;
            int index;
            Point3d point;
            double minOffset;
            double maxOffset;
            double offset;
            Plane plane;
            Plane maxOffsetPlane;
            Plane minOffsetPlane;
            // memberIds keeps the ids that pass IsValidId, in the order the connection lists them.
            // The three plane lists gather four planes from each member.
            ArrayList memberIds = new ArrayList();
            ArrayList horizontalPlanes = new ArrayList();
            ArrayList verticalPlanes = new ArrayList();
            ArrayList endPlanes = new ArrayList();
            try
            {
                // NumOfSegments is set before anything can fail, so even a b left partly filled by
                // the catch carries one segment. This matches the single bulge and two path points
                // added later.
                b.NumOfSegments = 1L;
                // The editor already in SteelEditor is closed and disposed before a new one is
                // created. If SteelEditor is null on entry, this call throws, the catch swallows
                // it, and b gets nothing beyond NumOfSegments.
                this.SteelEditor.Close();
                ((IDisposable)this.SteelEditor).Dispose();
                this.pData = null;
                this.SteelAttribute = null;
                // Every read follows the same steps: create a read editor for a part, SetId,
                // GetData, GetAttribute, read the values, then Close and Dispose.
                this.SteelEditor = this.ServiceT.CreateSteelEditor(Autodesk.SOLRADEX.Steel.eRBCS_OBJ.RBCS_OBJ_RBCSPART, Autodesk.SOLRADEX.Steel.eRBCS_EDITOR.RBCS_EDITOR_READ);
                this.SteelEditor.SetId(b.IDPart);
                this.pData = this.SteelEditor.GetData();
                this.SteelAttribute = this.pData.GetAttribute("RBCS_CONNECTION_A_PARTS", -1);
                // createdCount is the length of the created-parts parameter. A count of zero
                // leaves memberIds empty and ends the same way as when every id is filtered out.
                createdCount = this.SteelAttribute.GetParamNum("RBCS_CONNECTION_P_CREATED");
                this.SteelEditor.Close();
                ((IDisposable)this.SteelEditor).Dispose();
                RbcsProfile profile = null;
                // A new editor is opened for every index, so three created parts mean three
                // editors opened and disposed here.
                for (int i = 0; i < createdCount; i++)
                {
                    this.SteelEditor = this.ServiceT.CreateSteelEditor(Autodesk.SOLRADEX.Steel.eRBCS_OBJ.RBCS_OBJ_RBCSPART, Autodesk.SOLRADEX.Steel.eRBCS_EDITOR.RBCS_EDITOR_READ);
                    this.SteelEditor.SetId(b.IDPart);
                    this.pData = this.SteelEditor.GetData();
                    this.SteelAttribute = this.pData.GetAttribute("RBCS_CONNECTION_A_PARTS", -1);
                    // Index i reads the i-th entry of the list whose length GetParamNum returned
                    // above.
                    createdId = this.SteelAttribute.GetObjectIdValue("RBCS_CONNECTION_P_CREATED", i);
                    this.SteelEditor.Close();
                    ((IDisposable)this.SteelEditor).Dispose();
                    // Ids that IsValidId rejects are skipped. Skipped members take no
                    // part in the planes, section values or machinings below.
                    if (this.IsValidId(createdId))
                    {
                        memberIds.Add(createdId);
                    }
                }
                // stateFlag stays true only while member profiles are loaded and added, and is
                // reset directly after.
                this.stateFlag = true;
                for (int j = 0; j < memberIds.Count; j++)
                {
                    // Each member is fetched with GetProfile, updated with Update(false) and
                    // handed to b.AddPart. The local is then cleared, so each pass starts from
                    // null.
                    profile = this.GetProfile((int)memberIds[j]);
                    profile.Update(false);
                    b.AddPart(profile);
                    profile = null;
                }
                // If GetProfile, Update or AddPart throws, this reset is skipped, and the catch
                // clears stateFlag instead.
                this.stateFlag = false;
                // A fresh read editor is opened on the compound part's own id, to read attribute
                // 0x65.
                this.SteelEditor = this.ServiceT.CreateSteelEditor(Autodesk.SOLRADEX.Steel.eRBCS_OBJ.RBCS_OBJ_RBCSPART, Autodesk.SOLRADEX.Steel.eRBCS_EDITOR.RBCS_EDITOR_READ);
                this.SteelEditor.SetId(b.IDPart);
                this.pData = this.SteelEditor.GetData();
                this.SteelAttribute = this.pData.GetAttribute(0x65, -1);
                // Parameters 2 to 4 of this attribute give the start point and 5 to 7 the end
                // point. MiddlePoint is then computed from these two.
                b.SPoint = new Point3d(this.SteelAttribute.GetDoubleValue(2, -1), this.SteelAttribute.GetDoubleValue(3, -1), this.SteelAttribute.GetDoubleValue(4, -1));
                b.EPoint = new Point3d(this.SteelAttribute.GetDoubleValue(5, -1), this.SteelAttribute.GetDoubleValue(6, -1), this.SteelAttribute.GetDoubleValue(7, -1));
                b.MiddlePoint = new Point3d(b.SPoint.MiddlePoint(b.EPoint));
                // Parameters 8 to 10 and 11 to 13 give the first and second axis. The third axis
                // is firstAxis.ProdVector(secondAxis), with the operands in that order.
                firstAxis = new Vector3d(this.SteelAttribute.GetDoubleValue(8, -1), this.SteelAttribute.GetDoubleValue(9, -1), this.SteelAttribute.GetDoubleValue(10, -1));
                secondAxis = new Vector3d(this.SteelAttribute.GetDoubleValue(11, -1), this.SteelAttribute.GetDoubleValue(12, -1), this.SteelAttribute.GetDoubleValue(13, -1));
                thirdAxis = new Vector3d();
                thirdAxis = firstAxis.ProdVector(secondAxis);
                // The three axes are written as columns 0, 1 and 2, with the row index picking the
                // X, Y or Z component. Column 3 receives the translation below.
                b.Matrix = new Matrix();
                b.Matrix[0, 0] = firstAxis.X;
                b.Matrix[1, 0] = firstAxis.Y;
                b.Matrix[2, 0] = firstAxis.Z;
                b.Matrix[0, 1] = secondAxis.X;
                b.Matrix[1, 1] = secondAxis.Y;
                b.Matrix[2, 1] = secondAxis.Z;
                b.Matrix[0, 2] = thirdAxis.X;
                b.Matrix[1, 2] = thirdAxis.Y;
                b.Matrix[2, 2] = thirdAxis.Z;
                firstAxis = null;
                secondAxis = null;
                thirdAxis = null;
                // The translation column is the start point taken into the frame of the first
                // member. b.Get(0) throws when every created id was filtered out, and the catch
                // then hides it.
                point = new Point3d(b.SPoint);
                profile = null;
                profile = new RbcsProfile();
                profile = (RbcsProfile)b.Get(0);
                point.TransformBy(profile.Matrix);
                profile = null;
                b.Matrix[0, 3] = point.X;
                b.Matrix[1, 3] = point.Y;
                b.Matrix[2, 3] = point.Z;
                point = null;
                // Of row 3, only [3,3] is set here; the other entries keep what new Matrix() gave
                // them.
                b.Matrix[3, 3] = 1.0;
                // Scale, gap, surface, section area and perimeter start at neutral values, and
                // secSymm, interBody and interPoly at 0. The compound is tagged as section type
                // "ProComp" on a "Linear" path.
                b.ScaleFactorValue = 1.0;
                b.rotateAngle = 0.0;
                b.gap = 0.0;
                b.surface = 0.0;
                b.secArea = 0.0;
                b.secPerimeter = 0.0;
                // One bulge of 0.0, together with the two path points added below, describes a
                // single segment from SPoint to EPoint, matching NumOfSegments of 1.
                b.pathBulges.Add(0.0);
                b.secSymm = 0L;
                b.interBody = 0L;
                b.interPoly = 0L;
                b.SecType = "ProComp";
                b.pathType = "Linear";
                b.ProfDescript = "compound profile";
                b.pathPoints.Add(b.SPoint);
                b.pathPoints.Add(b.EPoint);
                // BentNormal and the one path normal are both taken from column 2, the third axis,
                // each as its own new vector.
                b.BentNormal = new Vector3d(b.Matrix[0, 2], b.Matrix[1, 2], b.Matrix[2, 2]);
                b.pathNormals.Add(new Vector3d(b.Matrix[0, 2], b.Matrix[1, 2], b.Matrix[2, 2]));
                // Vertical planes are signed against the Y axis here, and horizontal planes
                // against the Z axis further down.
                referenceAxis = new Vector3d(0.0, 1.0, 0.0);
                for (int i = 0; i < memberIds.Count; i++)
                {
                    profile = new RbcsProfile();
                    // Planes are read from the parts that b.Get returns for indices below
                    // memberIds.Count, so the number of parts read follows the filtered id list.
                    profile = (RbcsProfile)b.Get(i);
                    // Four planes of each kind are taken from every member into flat lists. The
                    // end planes go into endPlanes and are never read again here.
                    for (int k = 0; k < 4; k++)
                    {
                        horizontalPlanes.Add(profile.HPlanes[k]);
                        verticalPlanes.Add(profile.VPlanes[k]);
                        endPlanes.Add(profile.EPlanes[k]);
                    }
                }
                // plane is overwritten on the first pass of the loop. This first copy from index 1
                // needs at least two entries, which the four planes of any member provide.
                plane = new Plane((Plane)verticalPlanes[1]);
                minOffset = 0.0;
                maxOffset = 0.0;
                minOffsetPlane = new Plane(0.0, 0.0, 0.0, 0.0);
                maxOffsetPlane = new Plane(0.0, 0.0, 0.0, 0.0);
                // Each plane's fourth coefficient, plane[3], is taken as its offset and negated
                // when the angle between referenceAxis and the plane exceeds 90 degrees. Example:
                // offsets 3 at angle 0, 5 at angle 180 and 2 at angle 0 give signed values 3, -5
                // and 2. The minimum plane becomes the second and the maximum plane the first.
                for (index = 0; index < verticalPlanes.Count; index++)
                {
                    plane = new Plane((Plane)verticalPlanes[index]);
                    offset = plane[3];
                    if (referenceAxis.AngleBy(plane) > Math.PI / 2)
                    {
                        offset = -offset;
                    }
                    // Both bounds start at 0 and the tests are strict. The minimum plane is set
                    // only by a negative signed offset and the maximum only by a positive one, and
                    // a plane that never qualifies stays (0,0,0,0). On ties, the earlier plane is
                    // kept.
                    if (offset < minOffset)
                    {
                        minOffset = offset;
                        minOffsetPlane.Set((Plane)verticalPlanes[index]);
                    }
                    if (offset > maxOffset)
                    {
                        maxOffset = offset;
                        maxOffsetPlane.Set((Plane)verticalPlanes[index]);
                    }
                }
                // minOffsetPlane is added twice and then maxOffsetPlane twice, so the four entries
                // run min, min, max, max. The search list is cleared afterwards because nothing
                // below reads it.
                b.vPlanes.Add(minOffsetPlane);
                b.vPlanes.Add(minOffsetPlane);
                b.vPlanes.Add(maxOffsetPlane);
                b.vPlanes.Add(maxOffsetPlane);
                referenceAxis = null;
                plane = null;
                minOffsetPlane = null;
                maxOffsetPlane = null;
                verticalPlanes.Clear();
                referenceAxis = new Vector3d(0.0, 0.0, 1.0);
                plane = new Plane((Plane)horizontalPlanes[1]);
                minOffset = 0.0;
                maxOffset = 0.0;
                minOffsetPlane = new Plane(0.0, 0.0, 0.0, 0.0);
                maxOffsetPlane = new Plane(0.0, 0.0, 0.0, 0.0);
                // This is the same search as for the vertical planes, now signed against the Z
                // axis. If every horizontal offset is positive, the first two entries of hPlanes
                // are the zero plane.
                for (index = 0; index < horizontalPlanes.Count; index++)
                {
                    plane = new Plane((Plane)horizontalPlanes[index]);
                    offset = plane[3];
                    if (referenceAxis.AngleBy(plane) > Math.PI / 2)
                    {
                        offset = -offset;
                    }
                    if (offset < minOffset)
                    {
                        minOffset = offset;
                        minOffsetPlane.Set((Plane)horizontalPlanes[index]);
                    }
                    if (offset > maxOffset)
                    {
                        maxOffset = offset;
                        maxOffsetPlane.Set((Plane)horizontalPlanes[index]);
                    }
                }
                b.hPlanes.Add(minOffsetPlane);
                b.hPlanes.Add(minOffsetPlane);
                b.hPlanes.Add(maxOffsetPlane);
                b.hPlanes.Add(maxOffsetPlane);
                referenceAxis = null;
                plane = null;
                minOffsetPlane = null;
                maxOffsetPlane = null;
                horizontalPlanes.Clear();
                // The first member supplies the section values and the path transform used below.
                // The new RbcsProfile is replaced at once by b.Get(0).
                profile = new RbcsProfile();
                profile = (RbcsProfile)b.Get(0);
                // This reuses the editor opened on the compound's id before the matrix was built,
                // which is still open here. It reads parameter 0x0b of attribute 1 as a string.
                this.SteelEditor.SetId(b.IDPart);
                this.pData = this.SteelEditor.GetData();
                this.SteelAttribute = this.pData.GetAttribute(1, -1);
                b.RotateAngle = Convert.ToDouble(this.SteelAttribute.GetStringValue(0x0b, -1));
                this.SteelEditor.Close();
                ((IDisposable)this.SteelEditor).Dispose();
                this.pData = null;
                this.SteelAttribute = null;
                // Both lines add the Offset of the first and fourth plane and take the absolute
                // value. The second write replaces the first, so flangeWidth keeps the HPlanes
                // result. Example: offsets -40 and 60 give |20| = 20.
                b.flangeWidth = Math.Abs(b.VPlanes[0].Offset + b.VPlanes[3].Offset);
                b.flangeWidth = Math.Abs(b.HPlanes[0].Offset + b.HPlanes[3].Offset);
                this.SteelEditor = this.ServiceT.CreateSteelEditor(Autodesk.SOLRADEX.Steel.eRBCS_OBJ.RBCS_OBJ_RBCSPART, Autodesk.SOLRADEX.Steel.eRBCS_EDITOR.RBCS_EDITOR_READ);
                // Root radius, toe radius, flange thickness and web thickness come from the first
                // member's profile definition, not from the compound part.
                this.SteelEditor.SetId(profile.IDPart);
                this.pData = this.SteelEditor.GetData();
                this.SteelAttribute = this.pData.GetAttribute("RBCS_PRF_A_DEFINE", -1);
                b.rootRadius = this.SteelAttribute.GetDoubleValue("RBCS_PRF_P_RA", -1);
                b.toeRadius = this.SteelAttribute.GetDoubleValue("RBCS_PRF_P_RS", -1);
                b.flangeThickness = this.SteelAttribute.GetDoubleValue("RBCS_PRF_P_ES", -1);
                b.webThickness = this.SteelAttribute.GetDoubleValue("RBCS_PRF_P_EA", -1);
                this.SteelEditor.Close();
                ((IDisposable)this.SteelEditor).Dispose();
                this.pData = null;
                this.SteelAttribute = null;
                // Shear centre and centroid are set to half of FlangeWidth and half of Depth, as
                // those properties read at this point; Depth is not written in this method.
                // Example: a FlangeWidth of 200 gives shearCenterY and centroidY of 100.
                b.shearCenterY = b.FlangeWidth / 2.0;
                b.centroidY = b.FlangeWidth / 2.0;
                b.shearCenterZ = b.Depth / 2.0;
                b.centroidZ = b.Depth / 2.0;
                b.dxExt = null;
                b.dyExt = null;
                // bodyLength and length both take SPoint.DistTo(EPoint).
                b.bodyLength = b.SPoint.DistTo(b.EPoint);
                b.length = b.SPoint.DistTo(b.EPoint);
                // The start and end path points are the compound's end points passed through the
                // first member's matrix, as the translation column was. Centroid and pathEndPoint
                // are then built from SPathPoint and EPathPoint.
                b.sPathPoint = b.SPoint;
                b.sPathPoint.TransformBy(profile.Matrix);
                b.ePathPoint = b.EPoint;
                b.ePathPoint.TransformBy(profile.Matrix);
                b.Centroid = new Point3d(b.SPathPoint);
                b.pathEndPoint = new Point3d(b.EPathPoint);
                // A single editor serves the whole machining loop; SetId and GetData switch it to
                // each member in turn.
                this.SteelEditor = this.ServiceT.CreateSteelEditor(Autodesk.SOLRADEX.Steel.eRBCS_OBJ.RBCS_OBJ_RBCSPART, Autodesk.SOLRADEX.Steel.eRBCS_EDITOR.RBCS_EDITOR_READ);
                for (int j = 0; j < b.Count(); j++)
                {
                    profile = new RbcsProfile();
                    profile = (RbcsProfile)b.Get(j);
                    // Each machining owned by this connection is first marked for removal, then
                    // every machining of the member is appended again from its stored values, in
                    // the member's own data.
                    this.SteelEditor.SetId(profile.IDPart);
                    this.pData = this.SteelEditor.GetData();
                    // Members whose Machinings is null are skipped. Entries of types other than
                    // the four handled here get no mark and no append.
                    if (profile.Machinings != null)
                    {
                        for (int k = 0; k < profile.Machinings.Count; k++)
                        {
                            if (profile.Machinings[k] is RbcsFitObjMachining)
                            {
                                // The owner id is read from the member's data, not from
                                // machining k.
                                Autodesk.SOLRADEX.Steel.IRbcsDotTools tools = this.m_rcad.GetSteelTools();
                                this.SteelAttribute = this.pData.GetAttribute("RBCS_BENTLINE_A_DEFINE", -1);
                                int ownerId = this.SteelAttribute.GetObjectIdValue("RBCS_FITOBJ_P_OWNER", -1);
                                // The connection id and the owner id are compared through
                                // getRepresentorId, so any owner with the same representor counts
                                // as a match. On a match, the removal parameter receives 0 at
                                // index k.
                                if (tools.getRepresentorId(b.IDConn) == tools.getRepresentorId(ownerId))
                                {
                                    this.SteelAttribute = this.pData.GetAttribute("RBCS_PART_A_MACH", -1);
                                    this.SteelAttribute.SetObjectIdValue("RBCS_MACH_P_REMOVE", 0, k);
                                }
                            }
                            else if (profile.Machinings[k] is RbcsDrillMachining)
                            {
                                Autodesk.SOLRADEX.Steel.IRbcsDotTools tools2 = this.m_rcad.GetSteelTools();
                                this.SteelAttribute = this.pData.GetAttribute("RBCS_BENTLINE_A_DEFINE", -1);
                                int ownerId2 = this.SteelAttribute.GetObjectIdValue("RBCS_DRILL_P_OWNER", -1);
                                if (tools2.getRepresentorId(b.IDConn) == tools2.getRepresentorId(ownerId2))
                                {
                                    this.SteelAttribute = this.pData.GetAttribute("RBCS_PART_A_MACH", -1);
                                    this.SteelAttribute.SetObjectIdValue("RBCS_MACH_P_REMOVE", 0, k);
                                }
                            }
                            else if (profile.Machinings[k] is RbcsFitLineMachining)
                            {
                                Autodesk.SOLRADEX.Steel.IRbcsDotTools tools3 = this.m_rcad.GetSteelTools();
                                this.SteelAttribute = this.pData.GetAttribute("RBCS_BENTLINE_A_DEFINE", -1);
                                int ownerId3 = this.SteelAttribute.GetObjectIdValue("RBCS_FITLINE_P_OWNER", -1);
                                if (tools3.getRepresentorId(b.IDConn) == tools3.getRepresentorId(ownerId3))
                                {
                                    this.SteelAttribute = this.pData.GetAttribute("RBCS_PART_A_MACH", -1);
                                    this.SteelAttribute.SetObjectIdValue("RBCS_MACH_P_REMOVE", 0, k);
                                }
                            }
                            else if (profile.Machinings[k] is RbcsFitPLineMachining)
                            {
                                Autodesk.SOLRADEX.Steel.IRbcsDotTools tools4 = this.m_rcad.GetSteelTools();
                                this.SteelAttribute = this.pData.GetAttribute("RBCS_BENTLINE_A_DEFINE", -1);
                                int ownerId4 = this.SteelAttribute.GetObjectIdValue("RBCS_FITPLINE_P_OWNER", -1);
                                if (tools4.getRepresentorId(b.IDConn) == tools4.getRepresentorId(ownerId4))
                                {
                                    this.SteelAttribute = this.pData.GetAttribute("RBCS_PART_A_MACH", -1);
                                    this.SteelAttribute.SetObjectIdValue("RBCS_MACH_P_REMOVE", 0, k);
                                }
                            }
                        }
                        // This pass starts only after the marking pass for the member has
                        // finished, so all of its marks are set before its first append.
                        for (int k = 0; k < profile.Machinings.Count; k++)
                        {
                            if (profile.Machinings[k] is RbcsFitObjMachining)
                            {
                                RbcsFitObjMachining machining = (RbcsFitObjMachining)profile.Machinings[k];
                                this.SteelAttribute = this.pData.GetAttribute("RBCS_PART_A_MACH", -1);
                                // The type name goes into the append parameter first. The
                                // attributes set after it receive the machining's stored values,
                                // one field at a time.
                                this.SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_FITOBJ_OBJ", -1);
                                this.SteelAttribute = null;
                                this.SteelAttribute = this.pData.GetAttribute("RBCS_FITOBJ_A_GEN", -1);
                                this.SteelAttribute.SetLongValue("RBCS_FITOBJ_P_TYPFIT", machining.TypeFit, -1);
                                this.SteelAttribute.SetLongValue("RBCS_FITOBJ_P_TYPINT", machining.TypeInt, -1);
                                this.SteelAttribute.SetLongValue("RBCS_FITOBJ_P_INTFIL", machining.IntFil, -1);
                                this.SteelAttribute = null;
                                this.SteelAttribute = this.pData.GetAttribute("RBCS_FITOBJ_A_GAP", -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP0", machining.Gap0, -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP1", machining.Gap1, -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP2", machining.Gap2, -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP3", machining.Gap3, -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP4", machining.Gap4, -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP5", machining.Gap5, -1);
                                this.SteelAttribute = null;
                                this.SteelAttribute = this.pData.GetAttribute("RBCS_FITOBJ_A_CHAMF", -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM1", machining.Chamfer1, -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM2", machining.Chamfer2, -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM3", machining.Chamfer3, -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM4", machining.Chamfer4, -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM5", machining.Chamfer5, -1);
                                this.SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM1", machining.IsCham1, -1);
                                this.SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM2", machining.IsCham2, -1);
                                this.SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM3", machining.IsCham3, -1);
                                this.SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM4", machining.IsCham4, -1);
                                this.SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM5", machining.IsCham5, -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_RAD", machining.Radius, -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_XR", machining.XR, -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_YR", machining.YR, -1);
                                this.SteelAttribute = null;
                            }
                            else if (profile.Machinings[k] is RbcsDrillMachining)
                            {
                                RbcsDrillMachining machining2 = (RbcsDrillMachining)profile.Machinings[k];
                                this.SteelAttribute = this.pData.GetAttribute("RBCS_PART_A_MACH", -1);
                                this.SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_DRILL_OBJ", -1);
                                this.SteelAttribute = null;
                                this.SteelAttribute = this.pData.GetAttribute("RBCS_DRILL_A_GEN", -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DIAM", machining2.Diam, -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DEPTHVAL", machining2.DephVal, -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_SLOT", machining2.Slot, -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_ROTATE", machining2.Rotate, -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_BOLTDIAM", machining2.Boltdiam, -1);
                                this.SteelAttribute.SetLongValue("RBCS_DRILL_P_ISDEPTH", machining2.IsDepth, -1);
                                this.SteelAttribute.SetLongValue("RBCS_DRILL_P_ISSLOT", machining2.IsSlot, -1);
                                this.SteelAttribute.SetLongValue("RBCS_DRILL_P_BFLANGE", machining2.BFlange, -1);
                                this.SteelAttribute.SetLongValue("RBCS_DRILL_P_TFLANGE", machining2.TFlange, -1);
                                this.SteelAttribute.SetLongValue("RBCS_DRILL_P_ISBOLT", machining2.IsBolt, -1);
                                this.SteelAttribute.SetStringValue("RBCS_DRILL_P_GRADE", machining2.Grade, -1);
                                this.SteelAttribute = null;
                                this.SteelAttribute = this.pData.GetAttribute("RBCS_DRILL_A_DRMAP", -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DROW", machining2.DRow, -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DCOL", machining2.DCol, -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_RAD", machining2.RadMap, -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_ANGLE", machining2.Angle, -1);
                                // The element counts are set with SetParamNum before the indexed
                                // values are written. An empty DistRows or DistCols writes a count
                                // of 0 and no values.
                                this.SteelAttribute.SetParamNum("RBCS_DRILL_P_DISTROWS", machining2.DistRows.Count);
                                this.SteelAttribute.SetParamNum("RBCS_DRILL_P_DISTCOLS", machining2.DistCols.Count);
                                for (index = 0; index < machining2.DistRows.Count; index++)
                                {
                                    this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DISTROWS", machining2.DistRows[index], index);
                                }
                                for (index = 0; index < machining2.DistCols.Count; index++)
                                {
                                    this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DISTCOLS", machining2.DistCols[index], index);
                                }
                                this.SteelAttribute.SetLongValue("RBCS_DRILL_P_TYPEMAP", machining2.TypeMap, -1);
                                this.SteelAttribute.SetLongValue("RBCS_DRILL_P_ROW", machining2.Row, -1);
                                this.SteelAttribute.SetLongValue("RBCS_DRILL_P_COL", machining2.Col, -1);
                                this.SteelAttribute.SetLongValue("RBCS_DRILL_P_NUM", machining2.Num, -1);
                                this.SteelAttribute.SetLongValue("RBCS_DRILL_P_AUTO", machining2.AutoFill, -1);
                                this.SteelAttribute.SetLongValue("RBCS_DRILL_P_IDREF", machining2.IDRef, -1);
                                this.SteelAttribute = null;
                                this.SteelAttribute = this.pData.GetAttribute("RBCS_DRILL_A_OFFSET", -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_XOFFSET", machining2.XOffset, -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_YOFFSET", machining2.YOffset, -1);
                                this.SteelAttribute.SetDoubleValue("RBCS_DRILL_P_SANGLE", machining2.Angle, -1);
                                this.SteelAttribute = null;
                                this.SteelAttribute = this.pData.GetAttribute("RBCS_DRILL_A_DEFINE", -1);
                                // Origin, normal and direction are passed through DotNet3DPoint
                                // and DotNet3DVector into the point-valued parameters.
                                this.SteelAttribute.SetPoint3dValue("RBCS_DRILL_P_ORIGIN", machining2.Origin.DotNet3DPoint, -1);
                                this.SteelAttribute.SetPoint3dValue("RBCS_DRILL_P_NORMAL", machining2.Normal.DotNet3DVector, -1);
                                this.SteelAttribute.SetPoint3dValue("RBCS_DRILL_P_DIRECT", machining2.Direction.DotNet3DVector, -1);
                                this.SteelAttribute = null;
                            }
                            else if (profile.Machinings[k] is RbcsFitLineMachining)
                            {
                                RbcsFitLineMachining machining3 = (RbcsFitLineMachining)profile.Machinings[k];
                                this.SteelAttribute = this.pData.GetAttribute("RBCS_PART_A_MACH", -1);
                                this.SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_FITLINE_OBJ", -1);
                                this.SteelAttribute = null;
                                this.SteelAttribute = this.pData.GetAttribute("RBCS_FITLINE_A_DEFINE", -1);
                                this.SteelAttribute.SetPoint3dValue("RBCS_FITLINE_P_ORIGIN", machining3.Origin.DotNet3DPoint, -1);
                                this.SteelAttribute.SetPoint3dValue("RBCS_FITLINE_P_NORMAL", machining3.Normal.DotNet3DVector, -1);
                                this.SteelAttribute = null;
                            }
                            else if (profile.Machinings[k] is RbcsFitPLineMachining)
                            {
                                RbcsFitPLineMachining machining4 = (RbcsFitPLineMachining)profile.Machinings[k];
                                this.SteelAttribute = this.pData.GetAttribute("RBCS_PART_A_MACH", -1);
                                this.SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_FITPLINE_OBJ", -1);
                                this.SteelAttribute = null;
                                this.SteelAttribute = this.pData.GetAttribute("RBCS_FITPLINE_A_DEFINE", -1);
                                this.SteelAttribute.SetPoint3dValue("RBCS_FITPLINE_P_ORIGIN", machining4.Origin.DotNet3DPoint, -1);
                                this.SteelAttribute.SetPoint3dValue("RBCS_FITPLINE_P_NORMAL", machining4.Normal.DotNet3DVector, -1);
                                this.SteelAttribute.SetPoint3dValue("RBCS_FITPLINE_P_DIRECT", machining4.Direction.DotNet3DVector, -1);
                                // The start point count is declared before the loop. Bulge is read
                                // at the same index as StartPoint, so it is expected to hold at
                                // least as many entries.
                                this.SteelAttribute.SetParamNum("RBCS_FITPLINE_P_SPOINT", machining4.StartPoint.Count);
                                for (index = 0; index < machining4.StartPoint.Count; index++)
                                {
                                    // Only X and Y of each start point are kept, each in a new 2D
                                    // point.
                                    Autodesk.SOLRADEX.Common.RbctDotPoint2d point3 = new Autodesk.SOLRADEX.Common.RbctDotPoint2d();
                                    point3.x = machining4.StartPoint[index].X;
                                    point3.y = machining4.StartPoint[index].Y;
                                    this.SteelAttribute.SetPoint2dValue("RBCS_FITLINE_P_SPOINT", point3, index);
                                    this.SteelAttribute.SetDoubleValue("RBCS_FITLINE_P_BULGE", machining4.Bulge[index], index);
                                }
                                this.SteelAttribute = null;
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
                // The catch only clears stateFlag, so a failure while members are being loaded
                // does not leave it set. SteelEditor, pData and SteelAttribute keep whatever they
                // held when the exception was thrown.
                this.stateFlag = false;
            }
        }
    }
}
