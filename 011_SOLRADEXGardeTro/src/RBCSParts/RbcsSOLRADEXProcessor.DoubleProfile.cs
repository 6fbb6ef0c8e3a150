/*
 * Builds one combined profile from the segment parts recorded on a steel connection, reading and
 * writing model attributes through a steel editor service. ReadDoubleProfile first collects the
 * valid segment ids, loads each one as a profile and adds it to b. It then derives b's frame from
 * the segments' matrices and the stored start and end points, picks vertical and horizontal planes
 * from the first two segments, copies their section values and computes a bounding box. Last, it
 * sends each segment's machinings back to the model. The fields SteelEditor, pData and
 * SteelAttribute are shared state that every step overwrites, so each GetAttribute call must
 * follow the SetId and GetData for the part it means to read.
 */
using System;


using System.Collections;


using Autodesk.SOLRADEX.Root;

using Autodesk.SOLRADEX.Steel;

using Autodesk.SOLRADEX.Common;

using SOLRADEX.GardeTro.RBCSGeometry;

using SOLRADEX.GardeTro.RBCSMachinings;



namespace SOLRADEX.GardeTro.RBCSParts

{
    public partial class RbcsSOLRADEXProcessor

    {

        /// <summary>
        /// Rebuilds b as one combined profile from the segment parts listed on the part's
        /// connection attribute. It fills the axes, extents, planes and section values, then writes
        /// each segment's machinings back to the model attributes. Any exception is swallowed by
        /// the catch, so b can be left partly filled with no sign to the caller.
        /// </summary>
        private void ReadDoubleProfile (ref RbcsProfile b)
        {
            // Seg receives the number of entries on the created-parts list parameter; only the
            // valid ids among them end up in SegList.
            int Seg;
            Vector3d DBentnormal, DBendnormal, DBsbendnormal;
            Point3d PStart, PEnd;
            Point3d Pmi, PMa, PMi, PM;
            Plane Ptest;
            // The three plane lists get four planes per segment in segment order, so entry 4*i+j
            // is plane j of segment i; with two segments, indices 0 to 3 belong to the first and 4
            // to 7 to the second.
            ArrayList SegList = new ArrayList ();
            ArrayList HPlanes = new ArrayList ();
            ArrayList VPlanes = new ArrayList ();
            ArrayList EPlanes = new ArrayList ();

            Point3d PMaM, PmMM;

            try
            {
                // NumOfSegments is used further down as the index passed to b.Get when the second
                // origin for the frame is read.
                b.NumOfSegments = 1;

                /****************************************************************************
                 * R C B S _ D O T _ D B _ E D I T _ S E R V I C E
                 ***************************************************************************/



                SteelEditor.Close();

                ((IDisposable)SteelEditor).Dispose();



                // The editor left open on entry was closed and disposed just above, so both
                // references are cleared before a new read editor replaces them.
                pData = null;

                SteelAttribute = null;



                // A read editor bound to the combined part, used only to count the entries on its
                // connection attribute.
                SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.ERBCS_PARTS, eRBCS_EDITOR.ARBCS_READ);

                SteelEditor.SetId(b.IDPart);

                pData = SteelEditor.GetData();

                SteelAttribute = pData.GetAttribute("RBCS_CONNECTION_A_PARTS", -1);

                // With a count of zero the loop below adds nothing, SegList stays empty, and the
                // later SegList[0] access throws into the catch.
                Seg = SteelAttribute.GetParamNum("RBCS_CONNECTION_P_CREATED");

                SteelEditor.Close();

                ((IDisposable)SteelEditor).Dispose();



                int cis;

                // Each entry is read through its own editor, which is closed and disposed at the
                // end of the pass, so no editor is still open when the loop ends.
                for (cis = 0; cis < Seg; cis++)

                {

                    SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.ERBCS_PARTS, eRBCS_EDITOR.ARBCS_READ);

                    SteelEditor.SetId(b.IDPart);

                    pData = SteelEditor.GetData();

                    SteelAttribute = pData.GetAttribute("RBCS_CONNECTION_A_PARTS", -1);

                    int Sg;

                    // cis selects the cis-th entry of the list parameter, where the index -1 calls
                    // elsewhere read a single value.
                    Sg = SteelAttribute.GetObjectIdValue("RBCS_CONNECTION_P_CREATED", cis);

                    SteelEditor.Close();

                    ((IDisposable)SteelEditor).Dispose();

                    // Invalid ids are dropped, so SegList can be shorter than Seg and its
                    // positions need not match the stored indices.
                    if (IsValidId(Sg))

                    {

                        SegList.Add(Sg);

                    }



                }

                // stateFlag is true only while the segment profiles are built; the catch resets it
                // too, so a throw from GetProfile cannot leave it set.
                stateFlag = true;

                int nSP;

                RbcsProfile P;

                for (nSP = 0; nSP < SegList.Count; nSP++)

                {

                    // SegList holds boxed ints, hence the cast back before GetProfile.
                    P = GetProfile((int)SegList[nSP]);

                    // Each segment is updated before AddPart, so b holds segment profiles in
                    // SegList order: position 0 is the first valid segment.
                    P.Update(false);

                    b.AddPart(P);

                }



                stateFlag = false;

                 

                // This editor stays open and is reused by the later SetId and GetData calls, through
                // the machining loop.
                SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.ERBCS_PARTS, eRBCS_EDITOR.ARBCS_READ);

                SteelEditor.SetId(b.IDPart);

                pData = SteelEditor.GetData();

                SteelAttribute = pData.GetAttribute("RBCS_PROFASSO_A_DEFINE", -1);

                // Start and end are built from six separate coordinates of the association
                // attribute; both are later put through the first segment's matrix to reach that
                // segment's frame.
                b.SPoint = new Point3d(SteelAttribute.GetDoubleValue("RBCS_PROFASSO_P_NOSX", -1), SteelAttribute.GetDoubleValue("RBCS_PROFASSO_P_NOSY", -1), SteelAttribute.GetDoubleValue("RBCS_PROFASSO_P_NOSZ", -1));

                b.EPoint = new Point3d(SteelAttribute.GetDoubleValue("RBCS_PROFASSO_P_NOEX", -1), SteelAttribute.GetDoubleValue("RBCS_PROFASSO_P_NOEY", -1), SteelAttribute.GetDoubleValue("RBCS_PROFASSO_P_NOEZ", -1));

                // The middle point is derived from the two stored ends, so it must be computed
                // after SPoint and EPoint are set.
                b.MiddlePoint = new Point3d(b.SPoint.MiddlePoint(b.EPoint));

                SteelAttribute = null;





                SteelEditor.SetId(b.IDPart);

                pData = SteelEditor.GetData();

                SteelAttribute = pData.GetAttribute("RBCS_PROFASSO_A_DEFINE", -1);



                P = new RbcsProfile();

                P = (RbcsProfile)b.Get(0);

                // Column 0 of the first segment's matrix seeds the new x axis, column 2 the new z
                // axis, and column 3 (just below) is its origin.
                DBentnormal = new Vector3d(P.Matrix[0, 0], P.Matrix[1, 0], P.Matrix[2, 0]);

                DBendnormal = new Vector3d(P.Matrix[0, 2], P.Matrix[1, 2], P.Matrix[2, 2]);

                DBsbendnormal = new Vector3d();

                PStart = new Point3d(P.Matrix[0, 3], P.Matrix[1, 3], P.Matrix[2, 3]);

                P = null;



                P = new RbcsProfile();

                // The segment at position NumOfSegments supplies the second origin; its matrix
                // column 3 is read the same way as for the first segment.
                P = (RbcsProfile)b.Get((int)b.NumOfSegments);

                PEnd = new Point3d(P.Matrix[0, 3], P.Matrix[1, 3], P.Matrix[2, 3]);

                P = null;



                // The vector between the two segment origins is the reference for orienting the z
                // axis.
                DBsbendnormal = new Vector3d(PStart, PEnd);

                // If z makes more than 90 degrees with that vector it is inverted, so z never
                // points away from it; for example 120 degrees becomes 60 after inversion.
                if (DBendnormal.AngleBy(DBsbendnormal) > Math.PI / 2)

                {

                    DBendnormal.Invert();

                }

                PStart = null;

                PEnd = null;

                DBsbendnormal = null;





                // The start-to-end vector is put through the first segment's matrix so it is
                // compared in the same space as the matrix columns.
                DBsbendnormal = new Vector3d(b.SPoint, b.EPoint);



                P = null;

                P = new RbcsProfile();

                P = (RbcsProfile)b.Get(0);

                DBsbendnormal.TransformBy(P.Matrix);

                P = null;





                // Same orientation rule for the x axis: above 90 degrees against the transformed
                // start-to-end vector it is flipped.
                if (DBentnormal.AngleBy(DBsbendnormal) > Math.PI / 2)

                {

                    DBentnormal.Invert();

                }



                // The y column comes from the already flipped z and x, so both flips must happen
                // before this line or y will not match them.
                DBsbendnormal = DBendnormal.ProdVector(DBentnormal);



                // Columns 0 to 2 hold the x, y and z axes, column 3 holds the origin set below,
                // and [3,3] = 1 completes the homogeneous matrix.
                b.Matrix = new Matrix();

                b.Matrix[0, 0] = DBentnormal.X;

                b.Matrix[1, 0] = DBentnormal.Y;

                b.Matrix[2, 0] = DBentnormal.Z;

                b.Matrix[0, 1] = DBsbendnormal.X;

                b.Matrix[1, 1] = DBsbendnormal.Y;

                b.Matrix[2, 1] = DBsbendnormal.Z;

                b.Matrix[0, 2] = DBendnormal.X;

                b.Matrix[1, 2] = DBendnormal.Y;

                b.Matrix[2, 2] = DBendnormal.Z;

                DBentnormal = null;

                DBsbendnormal = null;

                DBendnormal = null;



                // The origin is the stored start point moved into the first segment's frame,
                // matching the space of the axes.
                PStart = new Point3d(b.SPoint);

                P = null;

                P = new RbcsProfile();

                P = (RbcsProfile)b.Get(0);

                PStart.TransformBy(P.Matrix);

                P = null;

                b.Matrix[0, 3] = PStart.X;

                b.Matrix[1, 3] = PStart.Y;

                b.Matrix[2, 3] = PStart.Z;

                PStart = null;

                b.Matrix[3, 3] = 1;



                // From here b is given fixed values for a straight special section: zero weight
                // and areas, no symmetry or inner bodies, and a linear path.
                b.Angle = 1.0;

                

                b.weight = 0.0;

                b.gap = 0.0;

                b.surface = 0.0;

                b.secArea = 0.0;

                b.secPerimeter = 0.0;



                // The path has one bulge of 0.0 for its single straight span between the two
                // points added below.
                b.pathBulges.Add(0.0);

                b.secSymm = 0;

                b.interBody  = 0;

                b.interPoly = 0;

                b.SecType = "ProSpe";

                b.pathType = "Linear";

                b.ProfDescript = "double profile";

                b.pathPoints.Add(b.SPoint);

                b.pathPoints.Add(b.EPoint);

                // BentNormal and the single path normal both equal the z column of the new matrix.
                b.BentNormal = new Vector3d(b.Matrix[0, 2], b.Matrix[1, 2], b.Matrix[2, 2]);

                b.pathNormals.Add(new Vector3d(b.Matrix[0, 2], b.Matrix[1, 2], b.Matrix[2, 2]));



                int i, j;

                // Each segment must hold at least four planes of each kind, since P.HPlanes[j],
                // P.VPlanes[j] and P.EPlanes[j] are read for j from 0 to 3.
                for (i = 0; i < SegList.Count; i++)

                {

                    P = new RbcsProfile();

                    P = (RbcsProfile)b.Get(i);

                    for (j = 0; j < 4; j++)

                    {



                        HPlanes.Add(P.HPlanes[j]);

                        VPlanes.Add(P.VPlanes[j]);

                        EPlanes.Add(P.EPlanes[j]);

                    }



                }



                // vPlanes takes planes 0 and 1 of the first segment and planes 2 and 3 of the
                // second (entries 6 and 7); any further segments are ignored.
                b.vPlanes.Add((Plane)VPlanes[0]);

                b.vPlanes.Add((Plane)VPlanes[1]);

                b.vPlanes.Add((Plane)VPlanes[6]);

                b.vPlanes.Add((Plane)VPlanes[7]);

                VPlanes.Clear();





                DBendnormal = new Vector3d(b.Matrix[0, 2], b.Matrix[1, 2], b.Matrix[2, 2]);



                // The angle between the z axis and the first segment's plane 1 selects which
                // segment supplies the first pair of horizontal planes.
                Ptest = new Plane((Plane)HPlanes[1]);

                // At 90 degrees or more the first segment's planes 0 and 1 come first and the
                // second segment's planes 2 and 3 follow; below 90 the second segment's planes 0
                // and 1 (entries 4 and 5) lead, followed by the first segment's 2 and 3.
                if (DBendnormal.AngleBy(Ptest) >= Math.PI / 2)

                {

                    b.hPlanes.Add((Plane)HPlanes[0]);

                    b.hPlanes.Add((Plane)HPlanes[1]);

                    b.hPlanes.Add((Plane)HPlanes[6]);

                    b.hPlanes.Add((Plane)HPlanes[7]);

                }

                else

                {

                    b.hPlanes.Add((Plane)HPlanes[4]);

                    b.hPlanes.Add((Plane)HPlanes[5]);

                    b.hPlanes.Add((Plane)HPlanes[2]);

                    b.hPlanes.Add((Plane)HPlanes[3]);

                }



                DBendnormal = null;

                Ptest = null;

                HPlanes.Clear();





                P = null;

                P = new RbcsProfile();

                P = (RbcsProfile)b.Get(0);



                SteelEditor.SetId(b.IDPart);

                pData = SteelEditor.GetData();

                SteelAttribute = pData.GetAttribute("RBCS_PART_A_ROTATE", -1);

                b.RotateAngle = Convert.ToDouble(SteelAttribute.GetStringValue("RBCS_PART_P_ROTFT", -1));

                pData = null;

                SteelAttribute = null;





                b.flangeWidth = Math.Abs(b.VPlanes[0].Offset + b.VPlanes[3].Offset);



                b.flangeWidth = Math.Abs(b.HPlanes[0].Offset + b.HPlanes[3].Offset);





                // Root and toe radius and both thicknesses are copied from the first segment only.
                b.rootRadius = P.RootRadius;

                b.toeRadius = P.ToeRadius;

                b.flangeThickness = P.FlangeThickness;

                b.webThickness = P.WebThickness;

                // Shear center and centroid are set to the middle of the flange width and depth,
                // for example width 200 and depth 300 give Y 100 and Z 150.
                b.shearCenterY = b.FlangeWidth / 2;

                b.centroidY = b.FlangeWidth / 2;



                b.shearCenterZ = b.Depth / 2;

                b.centroidZ = b.Depth / 2;



                b.dxExt = null;

                b.dyExt = null;



                // Both lengths are the straight distance between the stored ends, for example
                // (0,0,0) to (3000,0,4000) gives 5000.
                b.bodyLength = b.SPoint.DistTo(b.EPoint);

                b.length = b.SPoint.DistTo(b.EPoint);



              
                // The path start and end points take the stored ends and apply the first segment's
                // matrix to them, the same transform used for the frame origin.
                b.sPathPoint =  b.SPoint ;
                b.sPathPoint.TransformBy( P.Matrix);

           


                b.ePathPoint = b.EPoint;

                 

                b.ePathPoint.TransformBy(P.Matrix);

             

                P = null;



                /****************************************************************************
                 * R C B S _ D O T _ D B _ E D I T _ S E R V I C E
                 ***************************************************************************/



                P = new RbcsProfile();

                // The first segment's stored min and max points are read from its own id and moved
                // into its frame by its matrix.
                P = (RbcsProfile)b.Get(0);

                SteelEditor.SetId((int)SegList[0]);

                pData = SteelEditor.GetData();

                SteelAttribute = pData.GetAttribute("RBCS_PRF_A_DEFINE", -1);

                RbctDotPoint3d DPmi = new RbctDotPoint3d();

                DPmi = SteelAttribute.GetPoint3dValue("RBCS_PRF_P_MIN", -1);

                RbctDotPoint3d DPMa = new RbctDotPoint3d();

                DPMa = SteelAttribute.GetPoint3dValue("RBCS_PRF_P_MAX", -1);

                Pmi = new Point3d(DPmi.x, DPmi.y, DPmi.z);

                PMa = new Point3d(DPMa.x, DPMa.y, DPMa.z);

                Pmi.TransformBy(P.Matrix);

                PMa.TransformBy(P.Matrix);





                P = null;

                DPmi = null;

                DPMa = null;

                pData = null;

                SteelAttribute = null;







                // The same read for the second segment; it needs SegList to hold at least two ids,
                // otherwise SegList[1] throws into the catch.
                P = new RbcsProfile();

                P = (RbcsProfile)b.Get(1);

                SteelEditor.SetId((int)SegList[1]);

                pData = SteelEditor.GetData();

                SteelAttribute = pData.GetAttribute("RBCS_PRF_A_DEFINE", -1);

                DPmi = new RbctDotPoint3d();

                DPmi = SteelAttribute.GetPoint3dValue("RBCS_PRF_P_MIN", -1);

                DPMa = new RbctDotPoint3d();

                DPMa = SteelAttribute.GetPoint3dValue("RBCS_PRF_P_MAX", -1);

                PMi = new Point3d(DPmi.x, DPmi.y, DPmi.z);

                PM = new Point3d(DPMa.x, DPMa.y, DPMa.z);

                PMi.TransformBy(P.Matrix);

                PM.TransformBy(P.Matrix);





                P = null;

                DPmi = null;

                DPMa = null;

                pData = null;

                SteelAttribute = null;



                // PL order is first-segment min, first-segment max, second-segment min,
                // second-segment max.
                ArrayList PL = new ArrayList();

                PL.Add(Pmi);

                PL.Add(PMa);

                PL.Add(PMi);

                PL.Add(PM);

                Pmi = null;

                PMa = null;

                PMi = null;

                PM = null;

                PMaM = new Point3d();

                Pmi = new Point3d();

                Pmi.Set((Point3d)PL[0]);

                // PMaM ends as the last entry whose x, y and z are all at least those of PL[0];
                // PL[0] passes its own test, so a value is always set. For example PL = (0,0,0),
                // (100,50,20), (-10,0,0), (300,50,20) gives (300,50,20).
                for (int ci = 0; ci < PL.Count; ci++)

                {

                    PmMM = new Point3d();

                    PmMM.Set((Point3d)PL[ci]);



                    // The non-short-circuit & evaluates all three comparisons; the result is the
                    // same as with &&.
                    if (Pmi.X <= PmMM.X & Pmi.Y <= PmMM.Y & Pmi.Z <= PmMM.Z)

                    {

                        PMaM.Set((Point3d)PL[ci]);

                    }

                    PmMM = null;

                }



                b.m_maxB_Point = new Point3d(PMaM);



                PMaM = null;

                Pmi = null;



                PMaM = new Point3d();

                Pmi = new Point3d();



                Pmi.Set((Point3d)PL[0]);

                // The mirror pass keeps the last entry whose coordinates are all at most those of
                // PL[0]; with the example above it gives (-10,0,0).
                for (int cp = 0; cp < PL.Count; cp++)

                {

                    PmMM = new Point3d();

                    PmMM.Set((Point3d)PL[cp]);

                    if (Pmi.X >= PmMM.X & Pmi.Y >= PmMM.Y & Pmi.Z >= PmMM.Z)

                    {

                        PMaM.Set((Point3d)PL[cp]);

                    }

                    PmMM = null;

                }



                b.m_minB_Point = new Point3d(PMaM);



                PMaM = null;

                Pmi = null;



                //update machinings

                int N;

                // Every part held by b is processed in two passes, in the part's own data. The
                // first pass marks for removal, by index MC, the machinings whose owner has the
                // same representor as this connection. The second pass appends each machining
                // again with its current values.
                for (N = 0; N < b.Count(); N++)

                {

                    // The shared editor is rebound to each segment, so the mark and append writes
                    // below go into that segment's data, not the combined part's.
                    P = new RbcsProfile();

                    P = (RbcsProfile)b.Get(N);

                    SteelEditor.SetId(P.IDPart);

                    pData = SteelEditor.GetData();



                    // Parts with no machining list are skipped by both passes.
                    if (P.Machinings != null)

                    {

                        int MC;

                        for (MC = 0; MC < P.Machinings.Count; MC++)

                        {

                            if (P.Machinings[MC] is RbcsFitObjMachining)

                            {

                                IRbcsDotTools RbcT;

                                RbcT = m_rcad.GetSteelTools();



                                SteelAttribute = pData.GetAttribute("RBCS_BENTLINE_A_DEFINE", -1);

                                int IDC;

                                // Each machining kind reads its owner from its own parameter name,
                                // but all of them read it from the same define attribute.
                                IDC = SteelAttribute.GetObjectIdValue("RBCS_FITOBJ_P_OWNER", -1);

                                // Owners are compared by representor, so a machining counts as
                                // this connection's when its owner and b.IDConn map to the same
                                // representor, even when the ids differ.
                                if (RbcT.getRepresentorId(b.IDConn) == RbcT.getRepresentorId(IDC))

                                {

                                    SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH", -1);

                                    // The value 0 is written at index MC, which is the machining's
                                    // position in P.Machinings, so marking goes by position in
                                    // that list.
                                    SteelAttribute.SetObjectIdValue("RBCS_MACH_P_REMOVE", 0, MC);

                                }



                            }

                            else if (P.Machinings[MC] is RbcsDrillMachining)

                            {

                                IRbcsDotTools RbcT;

                                RbcT = m_rcad.GetSteelTools();



                                SteelAttribute = pData.GetAttribute("RBCS_BENTLINE_A_DEFINE", -1);

                                int IDC;

                                IDC = SteelAttribute.GetObjectIdValue("RBCS_DRILL_P_OWNER", -1);

                                if (RbcT.getRepresentorId(b.IDConn) == RbcT.getRepresentorId(IDC))

                                {

                                    SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH", -1);

                                    SteelAttribute.SetObjectIdValue("RBCS_MACH_P_REMOVE", 0, MC);

                                }



                            }

                            else if (P.Machinings[MC] is RbcsFitLineMachining)

                            {

                                IRbcsDotTools RbcT;

                                RbcT = m_rcad.GetSteelTools();



                                SteelAttribute = pData.GetAttribute("RBCS_BENTLINE_A_DEFINE", -1);

                                int IDC;

                                IDC = SteelAttribute.GetObjectIdValue("RBCS_FITLINE_P_OWNER", -1);

                                if (RbcT.getRepresentorId(b.IDConn) == RbcT.getRepresentorId(IDC))

                                {

                                    SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH", -1);

                                    SteelAttribute.SetObjectIdValue("RBCS_MACH_P_REMOVE", 0, MC);

                                }



                            }

                            else if (P.Machinings[MC] is RbcsFitPLineMachining)

                            {

                                IRbcsDotTools RbcT;

                                RbcT = m_rcad.GetSteelTools();



                                SteelAttribute = pData.GetAttribute("RBCS_BENTLINE_A_DEFINE", -1);

                                int IDC;

                                IDC = SteelAttribute.GetObjectIdValue("RBCS_FITPLINE_P_OWNER", -1);

                                if (RbcT.getRepresentorId(b.IDConn) == RbcT.getRepresentorId(IDC))

                                {

                                    SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH", -1);

                                    SteelAttribute.SetObjectIdValue("RBCS_MACH_P_REMOVE", 0, MC);

                                }

                            }

                        }



                        // The append pass writes every machining of the four handled kinds, not
                        // only the ones marked above; other kinds are neither marked nor appended.
                        for (int CM1 = 0; CM1 < P.Machinings.Count; CM1++)

                        {

                            if (P.Machinings[CM1] is RbcsFitObjMachining)

                            {

                                RbcsFitObjMachining RF ;

                            RF = (RbcsFitObjMachining)P.Machinings[CM1];

                            SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH", -1);

                            // The append request, which names the object kind, comes before the
                            // attribute writes that fill it with this machining's values.
                            SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_FITOBJ_OBJ", -1);

                            SteelAttribute = null;

                            SteelAttribute= pData.GetAttribute("RBCS_FITOBJ_A_GEN",-1);

                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_TYPFIT",RF.TypeFit, -1);

                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_TYPINT",RF.TypeInt, -1);

                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_INTFIL",RF.IntFil,-1);
                       

                       
                            SteelAttribute= null;

                            SteelAttribute= pData.GetAttribute("RBCS_FITOBJ_A_GAP",-1);

                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP0",RF.Gap0,-1);

                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP1",RF.Gap1,-1);

                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP2",RF.Gap2,-1);

                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP3",RF.Gap3,-1);

                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP4",RF.Gap4,-1);

                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_GAP5",RF.Gap5,-1);
                       
                            SteelAttribute= null;

                            SteelAttribute= pData.GetAttribute("RBCS_FITOBJ_A_CHAMF",-1);

                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM1",RF.Chamfer1,-1);

                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM2",RF.Chamfer2,-1);

                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM3",RF.Chamfer3,-1);

                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM4",RF.Chamfer4,-1);

                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_CHAM5",RF.Chamfer5,-1);

                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM1",RF.IsCham1,-1);

                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM2",RF.IsCham2,-1);

                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM3",RF.IsCham3,-1);

                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM4",RF.IsCham4,-1);

                            SteelAttribute.SetLongValue("RBCS_FITOBJ_P_ISCHAM5",RF.IsCham5,-1);

                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_RAD",RF.Radius, -1);

                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_XR",RF.XR, -1);

                            SteelAttribute.SetDoubleValue("RBCS_FITOBJ_P_YR",RF.YR, -1);

                           SteelAttribute= null;
                            }
                            else if (P.Machinings[CM1] is RbcsDrillMachining)

                            {

                            RbcsDrillMachining RF ;

                            RF = (RbcsDrillMachining)P.Machinings[CM1];

                            SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH", -1);

                            SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_DRILL_OBJ", -1);

                            SteelAttribute = null;

                            SteelAttribute= pData.GetAttribute("RBCS_DRILL_A_GEN",-1);

                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DIAM",RF.Diam, -1);

                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DEPTHVAL",RF.DephVal, -1);

                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_SLOT",RF.Slot, -1);

                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_ROTATE",RF.Rotate, -1);

                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_BOLTDIAM",RF.Boltdiam, -1);

                            SteelAttribute.SetLongValue("RBCS_DRILL_P_ISDEPTH",RF.IsDepth, -1);

                            SteelAttribute.SetLongValue("RBCS_DRILL_P_ISSLOT",RF.IsSlot, -1);

                            SteelAttribute.SetLongValue("RBCS_DRILL_P_BFLANGE",RF.BFlange, -1);

                            SteelAttribute.SetLongValue("RBCS_DRILL_P_TFLANGE",RF.TFlange, -1);

                            SteelAttribute.SetLongValue("RBCS_DRILL_P_ISBOLT",RF.IsBolt, -1);

                            SteelAttribute.SetStringValue("RBCS_DRILL_P_GRADE",RF.Grade, -1);

                           SteelAttribute= null;

                            SteelAttribute= pData.GetAttribute("RBCS_DRILL_A_DRMAP",-1);

                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DROW",RF.DRow, -1);

                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DCOL",RF.DCol, -1);

                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_RAD",RF.RadMap, -1);

                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_ANGLE",RF.Angle, -1);

                            // The list lengths are set before the indexed writes, so indices 0 to
                            // Count-1 exist when each distance is stored.
                            SteelAttribute.SetParamNum("RBCS_DRILL_P_DISTROWS",RF.DistRows.Count);

                            SteelAttribute.SetParamNum("RBCS_DRILL_P_DISTCOLS",RF.DistCols.Count);

                            for(int a=0;a<RF.DistRows.Count;a++)

                            {

                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DISTROWS",RF.DistRows[a], a);

                            }

                            for(int ab=0;ab<RF.DistCols.Count;ab++)

                            {

                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_DISTCOLS",RF.DistCols[ab],ab);

                            }

                            

                            SteelAttribute.SetLongValue("RBCS_DRILL_P_TYPEMAP",RF.TypeMap, -1);

                            SteelAttribute.SetLongValue("RBCS_DRILL_P_ROW",RF.Row, -1);

                            SteelAttribute.SetLongValue("RBCS_DRILL_P_COL",RF.Col, -1);

                            SteelAttribute.SetLongValue("RBCS_DRILL_P_NUM",RF.Num, -1);

                            SteelAttribute.SetLongValue("RBCS_DRILL_P_AUTO",RF.AutoFill, -1);

                            SteelAttribute.SetLongValue("RBCS_DRILL_P_IDREF",RF.IDRef, -1);



                           SteelAttribute= null;

                            SteelAttribute= pData.GetAttribute("RBCS_DRILL_A_OFFSET",-1);

                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_XOFFSET",RF.XOffset, -1);

                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_YOFFSET",RF.YOffset, -1);

                            SteelAttribute.SetDoubleValue("RBCS_DRILL_P_SANGLE",RF.Angle, -1);

                           SteelAttribute= null;

                            SteelAttribute= pData.GetAttribute("RBCS_DRILL_A_DEFINE",-1);

                            SteelAttribute.SetPoint3dValue("RBCS_DRILL_P_ORIGIN",RF.Origin.DotNet3DPoint, -1);

                            SteelAttribute.SetPoint3dValue("RBCS_DRILL_P_NORMAL",RF.Normal.DotNet3DVector, -1);

                            SteelAttribute.SetPoint3dValue("RBCS_DRILL_P_DIRECT",RF.Direction.DotNet3DVector, -1);

                          SteelAttribute= null; 
                            
                            }
                            else if (P.Machinings[CM1] is RbcsFitLineMachining)

                            {
                            RbcsFitLineMachining RF;

                            RF = (RbcsFitLineMachining)P.Machinings[CM1]; 

                          

                            SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH", -1);

                            SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_FITLINE_OBJ", -1);

                           SteelAttribute= null;

                            SteelAttribute= pData.GetAttribute("RBCS_FITLINE_A_DEFINE",-1);

                            SteelAttribute.SetPoint3dValue("RBCS_FITLINE_P_ORIGIN",RF.Origin.DotNet3DPoint, -1);

                            SteelAttribute.SetPoint3dValue("RBCS_FITLINE_P_NORMAL",RF.Normal.DotNet3DVector, -1);
                       
                           SteelAttribute= null;
                            }
                            else if (P.Machinings[CM1] is RbcsFitPLineMachining)

                            {

                            RbcsFitPLineMachining RF;

                            RF = (RbcsFitPLineMachining)P.Machinings[CM1];

                            SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH", -1);

                            SteelAttribute.SetStringValue("RBCS_MACH_P_APPEND", "RBCS_FITPLINE_OBJ", -1);

                          SteelAttribute= null;

                            SteelAttribute= pData.GetAttribute("RBCS_FITPLINE_A_DEFINE",-1);

                            SteelAttribute.SetPoint3dValue("RBCS_FITPLINE_P_ORIGIN",RF.Origin.DotNet3DPoint, -1);

                            SteelAttribute.SetPoint3dValue("RBCS_FITPLINE_P_NORMAL",RF.Normal.DotNet3DVector, -1);

                            SteelAttribute.SetPoint3dValue("RBCS_FITPLINE_P_DIRECT",RF.Direction.DotNet3DVector, -1);

                            // The start-point count sets the list length; Bulge is read with the
                            // same index k, so it must hold at least as many entries as StartPoint
                            // or the loop throws into the catch.
                            SteelAttribute.SetParamNum("RBCS_FITPLINE_P_SPOINT",RF.StartPoint.Count);

                            for(int k = 0; k < RF.StartPoint.Count; k++)

                            {

                            RbctDotPoint2d SP=new RbctDotPoint2d();

                            SP.x=RF.StartPoint[k].X;

                            SP.y=RF.StartPoint[k].Y;

                            SteelAttribute.SetPoint2dValue("RBCS_FITLINE_P_SPOINT",SP,k);

                            SteelAttribute.SetDoubleValue("RBCS_FITLINE_P_BULGE",RF.Bulge[k],k);

                            }

                         SteelAttribute= null;
                         }
                        }

                    }

                }



            }

            catch (Exception)

            {

                // Clears the flag after any failure, including one during GetProfile, and then
                // returns with b possibly only partly filled.
                stateFlag = false;

            }



        }



    } // class RbcsSOLRADEXProcessor

} // namespace SOLRADEX.GardeTro.RBCSParts
