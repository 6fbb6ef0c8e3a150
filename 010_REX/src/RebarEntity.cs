/*
 * Reads one existing reinforcement object, given by its drawing ID, into plain fields. The
 * constructor creates a double-click reinforcement editor for the object's type, opens it, takes
 * its data, runs the readers in a fixed order and then calls KillEdAll. The readers share the
 * inherited pData and reuse pAtt, each pointing it at the attribute it is reading; most lengths
 * are converted from work to user units as they are read. The user functions then work on the
 * local boundary points: cover offsets along a segment, segment angles and points on an arc.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using Rcad;
using Rcad.Common.Acad;
using Rcad.Common.Reinforcement;
using Rcad.Common;
using RBCTCOMSERVERLib;

internal class RebarEntity : Rcad.Common.Reinforcement.RCADRnfEntity
{
    public string BarClass;
    public double Diameter;
    public string DiameterName;
    public double RealDiameter;
    public double Cover;
    public double StartNodeCover;
    public double EndNodeCover;
    public double[] SegmentCovers;
    public double HookAngle1;
    public double HookAngle2;
    public double HookLength1;
    public double HookLength2;
    public int SegmentCount;

    /// <summary>
    /// World boundary points and their copies in local coordinates, both ending in user units. The
    /// two curve mid-point arrays stay null unless some segment has type value 1.
    /// </summary>
    public RCADPointArray BoundaryPoints = null;
    public RCADPoint[] CurveMidPoints = null;
    public RCADPointArray LocalBoundaryPoints = null;
    public RCADPoint[] LocalCurveMidPoints = null;
    public RCADPoint Origin = null;
    public RCADVector XAxis = null;

    /// <summary>
    /// ToLocal reads this as a 4x4 matrix and multiplies it with points in work units.
    /// </summary>
    public double[,] LocalTransform;
    public double LapLength;
    public EBarType BarType;
    public long ObjectId;

    internal RebarEntity(RCADSystem _sys, long _id)
        : base(_sys, _sys.Trash.GetDefaultAreaName())
    {
        ObjectId = _id;
        ObjType = rcSys.Tool.IdToRcadEnt((int)ObjectId).ObjectType();
        irEd = rcSys.RBCTService.CreateReinforcementEditor(ObjType, ERbcrEditorType.ERBCR_EDITOR_DOUBLECLICK);
        // The editor is given the ID and opened before GetData, and every reader below works from
        // that data.
        irEd.SetId((int)ObjectId);
        irEd.Open(0);
        pData = irEd.GetData();

        // Order matters: SectionsPoint needs SegmentCount and BarType from Parameters, and
        // ReadBoundaryPoints needs LocalTransform from LCSAxes. KillEdAll is reached only if no
        // reader throws.
        Parameters();
        SectionsPoint();
        BarDefParam();
        LCSAxes();
        ReadBoundaryPoints();

        KillEdAll();
    }

    static RebarEntity() { }
    void Parameters()
    {
        // Index -1 reads attributes that occur once per bar; the boundary segment attribute is
        // read per segment index.
        SegmentCount = pData.GetAttributeNumber("RBCR_ATT_BOUNDARYSEGMENT");

        pAtt = pData.GetAttribute("RBCR_ATT_BAR_GEN", -1);
        // The bar type arrives as a long and is parsed from its text. A number that no EBarType
        // member defines still parses, to that numeric value.
        BarType = (EBarType)Enum.Parse(typeof(EBarType), pAtt.GetLongValue("RBCR_PAR_BAR_TYPE").ToString());
        Cover = rcSys.Pref.Convert(pAtt.GetDoubleValue("RBCR_PAR_BAR_COV"), rcSys.Pref.Unit.Work, rcSys.Pref.Unit.User);

        pAtt = pData.GetAttribute("RBCR_ATT_SHAPE_GEN", -1);
        BarClass = pAtt.GetStringValue("RBCR_PAR_CLASS");
        Diameter = rcSys.Pref.Convert(pAtt.GetDoubleValue("RBCR_PAR_DIAMETER"), rcSys.Pref.Unit.Work, rcSys.Pref.Unit.User);
        // Reads the same parameter as Diameter, but as text and without unit conversion.
        DiameterName = pAtt.GetStringValue("RBCR_PAR_DIAMETER");
        RealDiameter = rcSys.Pref.Convert(pAtt.GetDoubleValue("RBCR_PAR_DIAMETER_REAL"), rcSys.Pref.Unit.Work, rcSys.Pref.Unit.User);
    }

    void SectionsPoint()
    {
        SegmentCovers = new double[SegmentCount];
        // Covers are read only for these three bar types. For any other type, SegmentCovers stays
        // all zeros and both node covers stay 0.
        if (BarType == EBarType.Bar || BarType == EBarType.Stirrup || BarType == EBarType.Special)
        {
            for (int i = 0; i < SegmentCount; i++)
            {
                pAtt = pData.GetAttribute("RBCR_ATT_BOUNDARYSEGMENT", (short)i);
                SegmentCovers[i] = rcSys.Pref.Convert(pAtt.GetDoubleValue("RBCR_PAR_BOUNDARYSEGMENT_COVER"), rcSys.Pref.Unit.Work, rcSys.Pref.Unit.User);
            }
            // The start node cover comes from the first segment and the end node cover from the
            // last; with one segment, both come from segment 0.
            pAtt = pData.GetAttribute("RBCR_ATT_BOUNDARYSEGMENT", 0);
            StartNodeCover = rcSys.Pref.Convert(pAtt.GetDoubleValue("RBCR_PAR_BOUNDARYSEGMENT_NODECOVER"), rcSys.Pref.Unit.Work, rcSys.Pref.Unit.User);
            pAtt = pData.GetAttribute("RBCR_ATT_BOUNDARYSEGMENT", (short)(SegmentCount - 1));
            EndNodeCover = rcSys.Pref.Convert(pAtt.GetDoubleValue("RBCR_PAR_BOUNDARYSEGMENT_NODECOVER"), rcSys.Pref.Unit.Work, rcSys.Pref.Unit.User);
        }
    }

    void BarDefParam()
    {
        pAtt = pData.GetAttribute("RBCR_ATT_BAR_DEFPARAM", -1);
        // Hook angles are kept as read; only the hook lengths are converted to user units.
        HookAngle1 = pAtt.GetDoubleValue("RBCR_PAR_BAR_HOOKA1");
        HookAngle2 = pAtt.GetDoubleValue("RBCR_PAR_BAR_HOOKA2");
        HookLength1 = rcSys.Pref.Convert(pAtt.GetDoubleValue("RBCR_PAR_BAR_HOOKL1"), rcSys.Pref.Unit.Work, rcSys.Pref.Unit.User);
        HookLength2 = rcSys.Pref.Convert(pAtt.GetDoubleValue("RBCR_PAR_BAR_HOOKL2"), rcSys.Pref.Unit.Work, rcSys.Pref.Unit.User);
    }

    void LCSAxes()
    {
        pAtt = pData.GetAttribute("RBCR_ATT_LCS", 0);
        // The matrix and X vector are kept as read; only the origin is converted.
        LocalTransform = (double[,])pAtt.GetPoint3dValue("RBCR_PAR_MATRIX");
        XAxis = new RCADVector((double[])pAtt.GetPoint3dValue("RBCR_PAR_X_VECTOR"));
        Origin = new RCADPoint(rcSys.Pref.Convert((double[])pAtt.GetPoint3dValue("RBCR_PAR_ORIGIN"),
            rcSys.Pref.Unit.Work, rcSys.Pref.Unit.User));
    }

    /// <summary>
    /// Treats the point as (x, y, z, 1) and multiplies the matrix by it row by row, so column 3
    /// acts as the translation. Example: an identity matrix with 5 at [0,3] maps (1, 2, 3) to (6,
    /// 2, 3, 1). If the loop throws, for instance because LocalTransform is null or smaller than
    /// 4x4, the point is returned unchanged.
    /// </summary>
    public RCADPoint ToLocal(RCADPoint _p)
    {
        double[] p1 = new double[4];
        _p.ToArray().CopyTo(p1, 0);
        p1[3] = 1.0;

        double[] p2 = new double[4];
        try
        {
            for (Int32 i = 0; i < 4; i++)
                for (Int32 j = 0; j < 4; j++)
                    p2[i] += LocalTransform[i, j] * p1[j];

            return new RCADPoint(p2);
        }
        catch
        {
            return _p;
        }
    }

    void ReadBoundaryPoints()
    {
        BoundaryPoints = new RCADPointArray();

        // A single segment stores three points, which GetPointOnArc passes to
        // RCADGeom.CircleCenter. Only this case reads LapLength, and it is kept unconverted.
        if (SegmentCount == 1)
        {
            pAtt = pData.GetAttribute("RBCR_ATT_BOUNDARYSEGMENT", 0);
            BoundaryPoints.Add(new RCADPoint((double[])pAtt.GetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_FIRSTPOINT")));
            BoundaryPoints.Add(new RCADPoint((double[])pAtt.GetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_CURVESECONDPOINT")));
            BoundaryPoints.Add(new RCADPoint((double[])pAtt.GetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_CIRCLETHIRDPOINT")));

            //Get Lap data.
            try
            {
                pAtt = pData.GetAttribute("RBCR_ATT_BAR_DEFPARAM", -1);
                LapLength = pAtt.GetDoubleValue("RBCR_PAR_BAR_LAP");
            }
            catch
            {
                // A missing lap parameter leaves LapLength at 0.
                LapLength = 0.0;
            }

        }
        else
        {
            // Each segment adds only its first point, so N segments give N points. A segment with
            // type value 1 also stores its curve point at its own index in CurveMidPoints.
            for (int i = 0; i < SegmentCount; i++)
            {
                pAtt = pData.GetAttribute("RBCR_ATT_BOUNDARYSEGMENT", (short)i);
                BoundaryPoints.Add(new RCADPoint((double[])pAtt.GetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_FIRSTPOINT")));

                if (1 == pAtt.GetLongValue("RBCR_PAR_BOUNDARYSEGMENT_TYPE"))
                {
                    if (null == CurveMidPoints)
                    {
                        CurveMidPoints = new RCADPoint[SegmentCount];
                    }
                    CurveMidPoints[i] = new RCADPoint((double[])pAtt.GetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_CURVESECONDPOINT"));
                }

            }
        }

        // Points are mapped to local coordinates while still in work units. Both arrays are
        // converted to user units afterwards.
        LocalBoundaryPoints = new RCADPointArray();
        for (int i = 0; i < BoundaryPoints.Count; i++)
        {
            LocalBoundaryPoints.Add(ToLocal(BoundaryPoints[i]));
        }

        BoundaryPoints = rcSys.Pref.Convert(BoundaryPoints, rcSys.Pref.Unit.Work, rcSys.Pref.Unit.User);
        LocalBoundaryPoints = rcSys.Pref.Convert(LocalBoundaryPoints, rcSys.Pref.Unit.Work, rcSys.Pref.Unit.User);

        if (null != CurveMidPoints)
        {
            LocalCurveMidPoints = new RCADPoint[CurveMidPoints.Length];
            for (int i = 0; i < LocalCurveMidPoints.Length; i++)
            {
                // Entries of segments whose type is not 1 stay null in both mid-point arrays.
                if (null != CurveMidPoints[i])
                {
                    LocalCurveMidPoints[i] = ToLocal(CurveMidPoints[i]);
                    CurveMidPoints[i] = rcSys.Pref.Convert(CurveMidPoints[i], rcSys.Pref.Unit.Work, rcSys.Pref.Unit.User);
                    LocalCurveMidPoints[i] = rcSys.Pref.Convert(LocalCurveMidPoints[i], rcSys.Pref.Unit.Work, rcSys.Pref.Unit.User);
                }

            }
        }
    }
    #region Polymorphism attributes
    /// <summary>
    /// Rebar data is only read here; Draw adds nothing and returns 0.
    /// </summary>
    internal override long Draw() { return 0; }
    #endregion
    #region User functions
    /// <summary>
    /// Walks the fraction _prop along segment _indSect, then offsets by that segment's cover along
    /// the segment normal. Example: _prop 0.5 on (0,0,0)-(10,0,0) with cover 2 gives the point at 5
    /// shifted 2 along Normal. Index _indSect + 1 must exist in LocalBoundaryPoints.
    /// </summary>
    internal RCADPoint GetCoverPoint(int _indSect, double _prop)
    {
        RCADVector v = new RCADVector(LocalBoundaryPoints[_indSect], LocalBoundaryPoints[_indSect + 1]);
        RCADPoint center = v.Start + v.Unitary * (_prop * v.Length) + v.Normal * SegmentCovers[_indSect];
        return center;
    }
    internal double GetSegmentAngle(int _indSect)
    {
        // Measured against the local X axis (1, 0, 0), using the segment's endpoints in local
        // coordinates.
        RCADVector v = new RCADVector(LocalBoundaryPoints[_indSect], LocalBoundaryPoints[_indSect + 1]);
        return v.Angle(new RCADVector(1, 0, 0));
    }
    /// <summary>
    /// Finds the circle through the local boundary points and takes its radius to the first point,
    /// then adjusts by cover. Example: R 50 with Cover 3 gives 47. With Cover -3 and Diameter 12,
    /// the diameter is added too: 50 + 12 + 3 = 65.
    /// </summary>
    public RCADPoint GetPointOnArc(double _angRad)
    {
        RCADPoint center = RCADGeom.CircleCenter(LocalBoundaryPoints);
        double R = new RCADVector(LocalBoundaryPoints[0], center).Length;
        int gRad = (Cover >= 0) ? 0 : 1;

        R = R + gRad * Diameter - Cover;

        double dX = R * Math.Cos(_angRad);
        double dY = R * Math.Sin(_angRad);

        return center + new RCADPoint(dX, dY, center.Z);
    }
    #endregion
}
