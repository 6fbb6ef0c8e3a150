/*
 * Builds a vertical profile from a list of PVIs and stores the resulting line, arc and parabola
 * elements. The elements are built lazily on first read of VerticalProjection and kept until the
 * list is replaced or left empty. The builder walks the PVIs in overlapping triples. The type of
 * the middle PVI decides whether a plain line, a line plus a circular arc, or a line plus a
 * parabola is added. A running length, measured as X differences, gives each element its start
 * length.
 */
using System;
using System.Collections.Generic;

using RoadDataModel.Common;
using RoadDataModel.Curves.Vertical;


namespace RoadDataModel.Road
{
    [Serializable]
    public class ProfAlign
    {
        #region private fields

        private String _ObjectGuid;
        /// <summary>
        /// Cached result of CreateVerticalProjection, or a list assigned from outside.
        /// </summary>
        private List<IVerticalElement> _VerticalProjection;
        private String _Name;
        /// <summary>
        /// Ordered by position along the profile; the builder takes neighbours by index.
        /// </summary>
        private List<PVI> _PVIPoits;

        #endregion

        #region ctor

        public ProfAlign()
        {
            _VerticalProjection = new List<IVerticalElement>();
            _PVIPoits = new List<PVI>();
        }

        #endregion

        #region public fields

        public String Name
        {
            get { return _Name; }
            set { _Name = value; }
        }

        public String ObjectGuid
        {
            get { return this._ObjectGuid; }
            set { _ObjectGuid = value; }
        }

        /// <summary>
        /// Returns the set of vertical elements (1.gen)
        /// </summary>
        public List<IVerticalElement> VerticalProjection
        {
            // The list is rebuilt only when it is null or empty, so PVIs changed after the first
            // build are not reflected. With fewer than two PVIs the result is empty and is rebuilt
            // on every read.
            get
            {
              if( _VerticalProjection == null || _VerticalProjection.Count == 0 )
                {
                    _VerticalProjection = CreateVerticalProjection();
                    return _VerticalProjection;
                }
                else return _VerticalProjection;
            }
            set { _VerticalProjection = value; }
        }

        public List<PVI> PVIPoits
        {
            get { return _PVIPoits; }
            set { _PVIPoits = value; }
        }

        #endregion

        #region ProfAlign Members

        public override String ToString()
        {
            return Name;
        }

        #endregion

        #region prvate members

        /// <summary>
        /// actPoint is the end of the last element added, and actLen is the running length where
        /// the next element starts.
        /// </summary>
        private List<IVerticalElement> CreateVerticalProjection()
        {
            List<IVerticalElement> vProjection = new List<IVerticalElement>();

            SpaceXYZ actPoint = null;
            double actLen = 0.0;
            // The running length starts at the X of the first PVI, and the start point copies its
            // X and Y with Z set to 0.
            if (PVIPoits.Count > 0)
            {
                actLen = PVIPoits[0].PviPoint.X;
                actPoint = new SpaceXYZ(PVIPoits[0].PviPoint.X, PVIPoits[0].PviPoint.Y, 0);
            }
            // The loop runs only with at least two PVIs, so actPoint is set before it is used.
            for (int i = 0; i < (PVIPoits.Count - 1); i++)
            {
                PVI nPVI = (i + 1) < PVIPoits.Count ? PVIPoits[i + 1] : null;
                PVI nnPVI = (i + 2) < PVIPoits.Count ? PVIPoits[i + 2] : null;
                PVI actPVI = PVIPoits[i];
                // The curve at the middle PVI needs both neighbours to fix its tangents. The last
                // pair of PVIs therefore always gets a straight line.
                if (nnPVI != null)
                {
                    switch (nPVI.Type)
                    {
                        case PVI.PVIType.CircCurve:
                            {
                                // Tangent length is R·tan(L / 2R); for L = 100 and R = 1000 the
                                // angle is 0.1, its half is 0.05 and tDist is about 50.04.
                                double arcAngle = nPVI.Length / nPVI.Radius;
                                double tanAngle = arcAngle / 2.0;
                                double tDist = nPVI.Radius * Math.Tan(tanAngle);

                                // The arc starts tDist back from the middle PVI toward the
                                // previous one and ends tDist ahead toward the next one. A line
                                // joins the previous end point to the arc start.
                                SpaceXYZ cP = GeomUtility.MovePoint(nPVI.PviPoint, GeomUtility.SubXYZ(actPVI.PviPoint, nPVI.PviPoint), tDist);
                                SpaceXYZ epPoint = GeomUtility.MovePoint(nPVI.PviPoint, GeomUtility.SubXYZ(nnPVI.PviPoint, nPVI.PviPoint), tDist);
                                double deltaLen = Math.Abs(actPoint.X - cP.X);
                                VerticalLine vLine = new VerticalLine(actPoint, cP, deltaLen, actLen);
                                vProjection.Add(vLine);
                                actLen += deltaLen;

                                // Two candidate centres lie at distance R from the arc start, one
                                // on each side normal to the incoming tangent.
                                SpaceXYZ[] circCenters = GeomUtility.GetOrthogonalVectors(actPVI.PviPoint, nPVI.PviPoint);
                                SpaceXYZ c1Center = GeomUtility.MovePoint(cP, circCenters[0], nPVI.Radius);
                                SpaceXYZ c2Center = GeomUtility.MovePoint(cP, circCenters[1], nPVI.Radius);
                                double dist1 = GeomUtility.GetLength(epPoint, c1Center);
                                double dist2 = GeomUtility.GetLength(epPoint, c2Center);
                                deltaLen = Math.Abs(epPoint.X - cP.X);
                                VerticalArc vArc = new VerticalArc(cP, epPoint, deltaLen, actLen);
                                actLen += deltaLen;
                                vArc.CrvType = RoadDataModel.Curves.Common.CoordGeomCurve.CurveTypeEnum.arc;
                                vArc.PVI = nPVI.PviPoint;
                                vArc.Radius = nPVI.Radius;
                                // The true centre is R from the arc end as well, so the candidate
                                // nearer to the end point is kept.
                                vArc.Center = dist1 > dist2 ? c2Center : c1Center;
                                vProjection.Add(vArc);
                                actPoint = epPoint;
                            }
                            break;
                        case PVI.PVIType.line:
                            {
                                double deltaLen = Math.Abs(actPoint.X - nPVI.PviPoint.X);
                                VerticalLine vLine = new VerticalLine(actPoint, nPVI.PviPoint, deltaLen, actLen);
                                vProjection.Add(vLine);
                                actLen += deltaLen;
                                actPoint = nPVI.PviPoint;
                            }
                            break;
                        case PVI.PVIType.ParaCurve:
                            {
                                // The parabola works out its own start and end points from the
                                // three PVIs and the curve length. The code then adds a line up to
                                // its start and continues from its end.
                                VerticalParabola vPar = new VerticalParabola(actPVI.PviPoint, nPVI.PviPoint, nnPVI.PviPoint, nPVI.Length, -1.0);
                                SpaceXYZ epPoint = vPar.StartPoint;
                                SpaceXYZ actPoint2 = vPar.EndPoint;
                                double deltaLen = Math.Abs(actPoint.X - epPoint.X);
                                VerticalLine vLine = new VerticalLine(actPoint, epPoint, deltaLen, actLen);
                                vProjection.Add(vLine);
                                actLen += deltaLen;
                                // The parabola's start and end lengths are set here from the
                                // running length, after the joining line is counted.
                                vPar.StartLength = actLen;
                                vPar.EndLength = actLen + vPar.Length;
                                vProjection.Add(vPar);
                                actLen += vPar.Length;
                                actPoint = actPoint2;
                            }
                            break;
                    }
                }//!nnPVI
                else
                {
                    // Closing line to the last PVI. The running length is not advanced, since no
                    // element follows.
                    double deltaLen = Math.Abs(actPoint.X - nPVI.PviPoint.X);
                    VerticalLine vLine = new VerticalLine(actPoint, nPVI.PviPoint, deltaLen, actLen);
                    vProjection.Add(vLine);
                    actPoint = nPVI.PviPoint;
                }
            }
            return vProjection;
        }

        #endregion
    }
}
