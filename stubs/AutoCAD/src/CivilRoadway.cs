// Stand-in for the civil-design host's corridors (Autodesk.Civil.Roadway.DatabaseServices), as far as 006 reads them: a
// corridor holds baselines (alignment and profile ids, regions); an applied assembly gives the calculated
// points of a station by point code. Plain data holders that a model reader fills.
using System.Collections;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.Civil.Roadway.DatabaseServices
{
    public class Corridor : Entity
    {
        private readonly BaselineCollection m_Baselines = new BaselineCollection();

        public string Name { get; set; }

        public BaselineCollection Baselines
        {
            get { return m_Baselines; }
        }
    }

    public class BaselineCollection : IEnumerable
    {
        private readonly List<Baseline> m_Items = new List<Baseline>();

        public void Add(Baseline baseline)
        {
            m_Items.Add(baseline);
        }

        public IEnumerator GetEnumerator()
        {
            return m_Items.GetEnumerator();
        }
    }

    /// <summary>The run of a corridor along one alignment and profile.</summary>
    public class Baseline
    {
        private readonly BaselineRegionCollection m_Regions = new BaselineRegionCollection();
        private readonly SortedDictionary<double, AppliedAssembly> m_Assemblies = new SortedDictionary<double, AppliedAssembly>();

        public Baseline(ObjectId alignmentId, ObjectId profileId)
        {
            AlignmentId = alignmentId;
            ProfileId = profileId;
        }

        public ObjectId AlignmentId { get; private set; }

        public ObjectId ProfileId { get; private set; }

        public BaselineRegionCollection BaselineRegions
        {
            get { return m_Regions; }
        }

        /// <summary>Sets the assembly applied at the station.</summary>
        public void SetAppliedAssembly(double station, AppliedAssembly assembly)
        {
            m_Assemblies[station] = assembly;
        }

        /// <summary>The assembly applied at the station, or null where none was set.</summary>
        public AppliedAssembly get_AppliedAssembly(double station)
        {
            AppliedAssembly assembly;
            return m_Assemblies.TryGetValue(station, out assembly) ? assembly : null;
        }
    }

    public class BaselineRegionCollection : IEnumerable
    {
        private readonly List<BaselineRegion> m_Items = new List<BaselineRegion>();

        public int Count
        {
            get { return m_Items.Count; }
        }

        public void Add(BaselineRegion region)
        {
            m_Items.Add(region);
        }

        public IEnumerator GetEnumerator()
        {
            return m_Items.GetEnumerator();
        }
    }

    /// <summary>A station range of a baseline and the stations at which its assembly is applied.</summary>
    public class BaselineRegion
    {
        private readonly List<double> m_Stations = new List<double>();

        public BaselineRegion(double startStation, double endStation)
        {
            StartStation = startStation;
            EndStation = endStation;
        }

        public double StartStation { get; private set; }

        public double EndStation { get; private set; }

        /// <summary>Adds an applied station (kept once).</summary>
        public void AddStation(double station)
        {
            if (!m_Stations.Contains(station))
                m_Stations.Add(station);
        }

        /// <summary>The applied stations in increasing order.</summary>
        public double[] SortedStations()
        {
            double[] stations = m_Stations.ToArray();
            System.Array.Sort(stations);
            return stations;
        }
    }

    /// <summary>The assembly at one station: its calculated points, each with its point codes.</summary>
    public class AppliedAssembly
    {
        private readonly List<CalculatedPoint> m_Points = new List<CalculatedPoint>();

        public void Add(CalculatedPoint point)
        {
            m_Points.Add(point);
        }

        /// <summary>The points that carry the code, in the order they were added.</summary>
        public CalculatedPointCollection get_PointsByCode(string code)
        {
            CalculatedPointCollection result = new CalculatedPointCollection();
            foreach (CalculatedPoint point in m_Points)
            {
                if (point.HasCode(code))
                    result.Add(point);
            }
            return result;
        }
    }

    public class CalculatedPointCollection : IEnumerable
    {
        private readonly List<CalculatedPoint> m_Items = new List<CalculatedPoint>();

        public int Count
        {
            get { return m_Items.Count; }
        }

        internal void Add(CalculatedPoint point)
        {
            m_Items.Add(point);
        }

        public IEnumerator GetEnumerator()
        {
            return m_Items.GetEnumerator();
        }
    }

    /// <summary>A point of an applied assembly: (station, offset, elevation) and its codes.</summary>
    public class CalculatedPoint
    {
        private readonly string[] m_Codes;

        public CalculatedPoint(Point3d stationOffsetElevation, params string[] codes)
        {
            StationOffsetElevationToBaseline = stationOffsetElevation;
            m_Codes = codes ?? new string[0];
        }

        public Point3d StationOffsetElevationToBaseline { get; private set; }

        internal bool HasCode(string code)
        {
            return System.Array.IndexOf(m_Codes, code) >= 0;
        }
    }
}
