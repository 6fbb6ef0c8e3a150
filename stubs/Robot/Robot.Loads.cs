// Stand-in for the analysis program's load cases, their load records and the results that are read
// (RobotOM.RobotCaseServer, RobotSimpleCase, RobotCaseCombination, RobotLoadRecord...,
// RobotUniversalResultAccess). The stand-in does no analysis: results are the values the host stored.
using System;
using System.Collections.Generic;
using System.Linq;

namespace RobotOM
{
    public partial class RobotCaseServerClass
    {
        private readonly SortedDictionary<int, RobotCaseClass> cases = new SortedDictionary<int, RobotCaseClass>();
        private int lastUniqueId;

        public int FreeNumber { get { return cases.Count == 0 ? 1 : cases.Keys.Max() + 1; } }

        public RobotSimpleCase CreateSimple(int number, string name, IRobotCaseNature nature, IRobotCaseAnalizeType analizeType)
        {
            var c = new RobotSimpleCaseClass();
            c.Init(number, name, ++lastUniqueId);
            cases[number] = c;
            return c;
        }

        public RobotCaseCombination CreateCombination(int number, string name, IRobotCombinationType combinationType, IRobotCaseNature nature, IRobotCaseAnalizeType analizeType)
        {
            var c = new RobotCaseCombinationClass(combinationType);
            c.Init(number, name, ++lastUniqueId);
            cases[number] = c;
            return c;
        }

        public object Get(int number)
        {
            RobotCaseClass c;
            return cases.TryGetValue(number, out c) ? c : null;
        }

        internal int Count { get { return cases.Count; } }
    }

    public partial class RobotCaseClass
    {
        internal void Init(int number, string name, int uniqueId)
        {
            Number = number;
            Name = name;
            UniqueId = uniqueId;
        }

        public int Number { get; private set; }
        public string Name { get; private set; }
        public int UniqueId { get; private set; }
    }

    public partial class RobotSimpleCaseClass
    {
        private readonly RobotLoadRecordMngrClass records = new RobotLoadRecordMngrClass();

        public RobotLoadRecordMngr Records { get { return records; } }
    }

    public partial class RobotCaseCombinationClass
    {
        private readonly IRobotCombinationType combinationType;
        private readonly RobotCaseFactorMngrClass factors = new RobotCaseFactorMngrClass();

        internal RobotCaseCombinationClass(IRobotCombinationType type) { combinationType = type; }

        public IRobotCombinationType CombinationType { get { return combinationType; } }
        public RobotCaseFactorMngr CaseFactors { get { return factors; } }
    }

    public partial class RobotCaseFactorMngrClass
    {
        private readonly List<KeyValuePair<int, double>> factors = new List<KeyValuePair<int, double>>();

        public void New(int caseNumber, double factor) { factors.Add(new KeyValuePair<int, double>(caseNumber, factor)); }
    }

    /// <summary>The load records of a simple case; New makes a record of the type and returns its index.</summary>
    public partial class RobotLoadRecordMngrClass
    {
        private readonly List<RobotLoadRecordClass> records = new List<RobotLoadRecordClass>();
        private static int lastUniqueId;

        public int New(IRobotLoadRecordType type)
        {
            RobotLoadRecordClass r;
            switch (type)
            {
                case IRobotLoadRecordType.I_LRT_LINEAR_3D: r = new RobotLoadRecordLinear3DClass(); break;
                default: r = type.ToString().Contains("CONTOUR") ? new RobotLoadRecordInContourClass() : new RobotLoadRecordClass(); break;
            }
            r.Init(type, ++lastUniqueId);
            records.Add(r);
            return records.Count;
        }

        /// <summary>Adds a record of a load on a contour (the host's model reader does).</summary>
        public int NewInContour(IRobotLoadRecordType type)
        {
            var r = new RobotLoadRecordInContourClass();
            r.Init(type, ++lastUniqueId);
            records.Add(r);
            return records.Count;
        }

        public object Get(int index) { return records[index - 1]; }
        public int Count { get { return records.Count; } }
    }

    public partial class RobotLoadRecordClass
    {
        private readonly RobotValueTable values = new RobotValueTable();
        private readonly RobotSelectionClass objects = new RobotSelectionClass(IRobotObjectType.I_OT_BAR);

        internal void Init(IRobotLoadRecordType type, int uniqueId)
        {
            Type = type;
            UniqueId = uniqueId;
        }

        public IRobotLoadRecordType Type { get; private set; }
        public int UniqueId { get; private set; }
        public RobotSelection Objects { get { return objects; } }
        public double GetValue(int index) { return values[index]; }
        public void SetValue(int index, double value) { values[index] = value; }
    }

    public partial class RobotLoadRecordLinear3DClass
    {
        private readonly double[][] points = { new double[3], new double[3] };

        public void SetPoint(int index, double x, double y, double z) { points[index - 1] = new[] { x, y, z }; }
    }

    public partial class RobotLoadRecordInContourClass
    {
        private readonly SortedDictionary<int, double[]> points = new SortedDictionary<int, double[]>();
        private readonly SortedDictionary<int, double[]> contour = new SortedDictionary<int, double[]>();
        private double[] vector = new double[3];
        private IRobotGeoLayer limits;

        public void SetPoint(int index, double x, double y, double z) { points[index] = new[] { x, y, z }; }
        public void SetContourPoint(int index, double x, double y, double z) { contour[index] = new[] { x, y, z }; }
        public void GetContourPoint(int index, out double x, out double y, out double z) { x = contour[index][0]; y = contour[index][1]; z = contour[index][2]; }
        public void SetVector(double x, double y, double z) { vector = new[] { x, y, z }; }
        public void SetGeoLimits(IRobotGeoLayer layer) { limits = layer; }
    }

    /// <summary>
    /// The results of the structure. The stand-in computes none: the host stores the values it read with
    /// the model (StoreValue), and the result access reads them back by result id, object and case.
    /// </summary>
    public partial class RobotResultServerClass
    {
        private readonly RobotUniversalResultAccessClass any;
        private readonly RobotBarResultServerClass bars = new RobotBarResultServerClass();
        internal readonly Dictionary<string, double> Values = new Dictionary<string, double>();
        private bool barForcesStored;

        public RobotResultServerClass() { any = new RobotUniversalResultAccessClass(this); }

        internal static string Key(int resultId, int node, int bar, int panel, int calcPoint, int @case)
        {
            return string.Join(":", resultId, node, bar, panel, calcPoint, @case);
        }

        /// <summary>Stores a result value (the host's model reader does); results are then available.</summary>
        public void StoreValue(int resultId, int node, int bar, int panel, int calcPoint, int @case, double value)
        {
            Values[Key(resultId, node, bar, panel, calcPoint, @case)] = value;
        }

        public RobotUniversalResultAccess Any { get { return any; } }
        public int Available { get { return Values.Count > 0 || barForcesStored ? 1 : 0; } }

        /// <summary>Stores the forces of a bar (the host's model reader does); results are then available.</summary>
        public void StoreBarForces(int bar, int caseNumber, double position, double fx, double fy, double fz, double mx, double my, double mz)
        {
            ((RobotBarForceServerClass)bars.Forces).Store(bar, caseNumber, position, fx, fy, fz, mx, my, mz);
            barForcesStored = true;
        }

        public RobotBarResultServer Bars { get { return bars; } }
    }

    public partial class RobotBarResultServerClass
    {
        private readonly RobotBarForceServerClass forces = new RobotBarForceServerClass();

        public RobotBarForceServer Forces { get { return forces; } }
    }

    /// <summary>Internal forces of bars by bar, case and relative position along the bar, as the host stored them.</summary>
    public partial class RobotBarForceServerClass
    {
        private readonly Dictionary<string, RobotBarForceDataClass> values = new Dictionary<string, RobotBarForceDataClass>();

        private static string Key(int bar, int caseNumber, double position) { return bar + ":" + caseNumber + ":" + position.ToString("R", System.Globalization.CultureInfo.InvariantCulture); }

        /// <summary>Stores the forces of a bar at a position for a case (the host's model reader does).</summary>
        public void Store(int bar, int caseNumber, double position, double fx, double fy, double fz, double mx, double my, double mz)
        {
            values[Key(bar, caseNumber, position)] = new RobotBarForceDataClass { FX = fx, FY = fy, FZ = fz, MX = mx, MY = my, MZ = mz };
        }

        /// <summary>The stored forces; zero forces where none were stored.</summary>
        public RobotBarForceData Value(int bar, int caseNumber, double position)
        {
            RobotBarForceDataClass f;
            return values.TryGetValue(Key(bar, caseNumber, position), out f) ? f : new RobotBarForceDataClass();
        }
    }

    public partial class RobotUniversalResultAccessClass
    {
        private readonly RobotResultServerClass server;

        internal RobotUniversalResultAccessClass(RobotResultServerClass server) { this.server = server; }

        /// <summary>Whether a value was stored for the current result id, object and case.</summary>
        public int Available { get { return server.Values.ContainsKey(RobotResultServerClass.Key(ResultId, Node, Bar, Panel, CalcPoint, Case)) ? 1 : 0; } }

        /// <summary>The stored value for the current result id, object and case (0 where none was stored).</summary>
        public double ResultValue
        {
            get
            {
                double v;
                return server.Values.TryGetValue(RobotResultServerClass.Key(ResultId, Node, Bar, Panel, CalcPoint, Case), out v) ? v : 0.0;
            }
        }

        public void Reset()
        {
            ResultId = Node = Bar = Panel = CalcPoint = Case = 0;
        }
    }
}
