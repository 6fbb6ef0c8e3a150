using RoadDataModel.Road;
using RoadDataModel.Common;
using LandXMLProject = RoadDataModel.Common.LandXMLProject;

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// Obaluje RoadPart
    /// </summary>
    public class BRoadWrapper : BElement
    {
        /// <summary>
        /// RoadPart
        /// </summary>
        private RoadPart m_pRoad;

        /// <summary>
        /// Konstruktor
        /// </summary>
        /// <param name="bridge">Bridge, ktresy se obaluje</param>
        /// <param name="road">road</param>
        public BRoadWrapper(BBridge bridge, RoadPart road)
            : base(bridge)
        {
            m_pRoad = road;
        }

        #region Properties
        /// <summary>
        /// Road part
        /// </summary>
        public RoadPart Road
        {
            get { return m_pRoad; }
        }
        #endregion Properties

        #region Workflow

        /// <summary>
        /// Vrací Cross section
        /// </summary>
        /// <param name="station">pozice podélně stanice</param>
        /// <param name="skewAngle">úhel šikmosti</param>
        /// <returns>Cross Section</returns>
        public virtual Geometry.BCrossSection GetCrossSection(double station, double skewAngle)
        {
            Geometry.BCrossSection bb = new Geometry.BCrossSection(station, skewAngle, this.m_pRoad);
            return bb;
        }

        /// <summary>
        /// Vrací pozici bodu na alignmentu v dané pozici 
        /// </summary>
        /// <param name="stationInLandXML">Stanice</param>
        /// <returns>Point na alignmentu Road/Bridge</returns>
        public virtual BXyz GetAlignmentPointAtStation(double stationInLandXML)
        {
            Geometry.BCrossSection bb = this.GetCrossSection(stationInLandXML, 0);
            return bb.Origin;
        }

        #region Topology
        /// <summary>
        /// Je Valdidní profil topology v tomto roadu
        /// </summary>
        public virtual bool IsTopologyValid
        {
            get
            {
                // Topology counts as valid only when a topology profile exists and it differs from
                // the vertical profile, either by group index or by profile index.
                bool retval = (m_pRoad.TopologyProfile != null && ((m_pRoad.TopologyGroupIndex != m_pRoad.VerticalGroupIndex) ||
                    !(m_pRoad.TopologyProfileIndex == m_pRoad.VerticalProfileIndex)));
                return retval;
            }
        }


        /// <summary>
        /// Vrací pozici bodu na topology alignmentu v dané pozici 
        /// </summary>
        /// <param name="stationInLandXML">Stanice</param>
        /// <returns>Point na topology alignmentu Road/Bridge if any</returns>
        public virtual BXyz GetTopologyPointAtStation(double stationInLandXML)
        {
            // When the road gives no point at this station, this returns null instead of throwing.
            SpaceXYZ pnt = this.m_pRoad.GetPointAtLength(stationInLandXML, this.m_pRoad.TopologyProfile);

            if (pnt == null)
            {
                return null;
            }

            BXyz bPnt = new BXyz(pnt);
            return bPnt;
        }
        #endregion Topology

        /// <summary>
        /// Vrací začátek stanice v LandXML
        /// </summary>
        /// <returns>Vrací začátek stanice v LandXML(v metrech)</returns>
        public virtual double GetRoadStartStation()
        {
            // Stations are returned as stored, so anything not in metres is rejected instead of
            // converted.
            if (this.m_pRoad.LinearUnit != LandXMLProject.Units.meter)
            {
                BException.ThrowNotImplementedMethod_LinearUnitsAreNotInMeaters(System.Reflection.MethodBase.GetCurrentMethod().Name);
            }

            return this.m_pRoad.Start;
        }

        /// <summary>
        /// Vrací konec stanice v LandXML
        /// </summary>
        /// <returns>Vrací kon stanice v LandXML(v metrech)</returns>
        public virtual double GetRoadEndStation()
        {
            // The same metres-only rule as the start station, so start and end always share one
            // unit.
            if (this.m_pRoad.LinearUnit != LandXMLProject.Units.meter)
            {
                BException.ThrowNotImplementedMethod_LinearUnitsAreNotInMeaters(System.Reflection.MethodBase.GetCurrentMethod().Name);
            }

            return this.m_pRoad.End;
        }

        /// <summary>
        /// Vrací Azimut mezi dvěma body
        /// </summary>
        /// <param name="firstPoint">Potom z ktered</param>
        /// <param name="secondPoint">Potom kam</param>
        /// <returns>Azimut</returns>
        public virtual double GetAzimuthFromCrossSection(BXyz firstPoint, BXyz secondPoint)
        {
            // Only metres are accepted here, even though the azimuth is computed from the points
            // themselves.
            if (this.m_pRoad.LinearUnit != LandXMLProject.Units.meter)
            {
                BException.ThrowNotImplementedMethod_LinearUnitsAreNotInMeaters(System.Reflection.MethodBase.GetCurrentMethod().Name);
            }

            // The points are converted to the road model's own type so that its azimuth routine
            // can be used.
            SpaceXYZ point1 = new SpaceXYZ(firstPoint.X, firstPoint.Y, firstPoint.Z);
            SpaceXYZ point2 = new SpaceXYZ(secondPoint.X, secondPoint.Y, secondPoint.Z);

            return GeomUtility.GetAzymut(point1, point2);
        }

        #endregion Workflow

        #region BElement interface
        /// <summary>
        /// Může do parametrické vazby
        /// </summary>
        public override bool IsCollection
        {
            get { return false; }
        }

        /// <summary>
        /// Je to element u kterého se zapinají mechanizmy BElementu
        /// </summary>
        public override bool EnableBElementWithFirstMechanism
        {
            get { return false; }
        }

        /// <summary>
        /// Vrací název
        /// </summary>
        public override string Name
        {
            get { return Resources.Strings.Bridge.ElementName_RoadWrapper; }
        }
        #endregion BElement
    }
}
