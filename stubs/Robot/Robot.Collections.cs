// Stand-in for the analysis program's collections, arrays and selections (RobotOM.IRobotCollection,
// RobotNamesArray, RobotValuesArray, RobotNumbersArray, RobotPointsArray, RobotSelection, storeys).
// Indexes start at 1, as in the program.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;

namespace RobotOM
{
    /// <summary>A read-only list of objects, handed out for every kind of collection.</summary>
    public partial class RobotCollectionClass : RobotLabelCollection, RobotObjEdgeCollection, RobotGeoSegmentCollection
    {
        private readonly List<object> items;

        public RobotCollectionClass() { items = new List<object>(); }

        internal RobotCollectionClass(IEnumerable<object> items) { this.items = items.ToList(); }

        internal void Add(object item) { items.Add(item); }

        public int Count { get { return items.Count; } }

        public object Get(int index) { return items[index - 1]; }
    }

    public partial class RobotLabelCollectionClass
    {
        /// <summary>
        /// In this stub Count is always 0 and Get throws for any index, while in the program a
        /// label collection holds the labels it was asked for.
        /// </summary>
        public int Count { get { return 0; } }
        public object Get(int index) { throw new ArgumentOutOfRangeException("index"); }
    }

    public partial class RobotObjEdgeCollectionClass
    {
        private readonly List<RobotObjEdgeClass> edges = new List<RobotObjEdgeClass>();

        public int Count { get { return edges.Count; } }

        /// <summary>
        /// Get grows the list with new blank edges up to the index, so any index from 1 returns an
        /// edge and raises Count, while in the program the collection gives only the object's
        /// existing edges.
        /// </summary>
        public object Get(int index)
        {
            while (edges.Count < index) edges.Add(new RobotObjEdgeClass());
            return edges[index - 1];
        }
    }

    public partial class RobotGeoSegmentCollectionClass
    {
        private readonly List<object> segments = new List<object>();

        internal void Add(object segment) { segments.Add(segment); }
        internal void Clear() { segments.Clear(); }

        public int Count { get { return segments.Count; } }
        public object Get(int index) { return segments[index - 1]; }
    }

    /// <summary>A list of a fixed size, grown by SetSize and addressed from 1.</summary>
    [Serializable]
    public abstract class RobotArrayBase<T>
    {
        protected readonly List<T> values = new List<T>();

        public int Count { get { return values.Count; } }

        public void SetSize(int size)
        {
            while (values.Count < size) values.Add(default(T));
            if (values.Count > size) values.RemoveRange(size, values.Count - size);
        }

        public T Get(int index) { return values[index - 1]; }

        public void Set(int index, T value)
        {
            if (index > values.Count) SetSize(index);
            values[index - 1] = value;
        }
    }

    public partial class RobotNamesArrayClass : RobotArrayBase<string>
    {
    }

    public partial class RobotValuesArrayClass : RobotArrayBase<double>
    {
    }

    public partial class RobotNumbersArrayClass : RobotArrayBase<int>
    {
        public void AddOne(int value) { values.Add(value); }
        public void Clear() { values.Clear(); }
    }

    public partial class RobotNumbersDictionaryClass
    {
        private readonly Dictionary<int, int> map = new Dictionary<int, int>();

        public void Set(int key, int value) { map[key] = value; }
    }

    public partial class RobotPointsArrayClass
    {
        private readonly List<double[]> points = new List<double[]>();

        public int Count { get { return points.Count; } }

        public void SetSize(int size)
        {
            while (points.Count < size) points.Add(new double[3]);
            if (points.Count > size) points.RemoveRange(size, points.Count - size);
        }

        public void Get(int index, ref double x, ref double y, ref double z)
        {
            var p = points[index - 1];
            x = p[0]; y = p[1]; z = p[2];
        }

        public void Set(int index, double x, double y, double z)
        {
            if (index > points.Count) SetSize(index);
            points[index - 1] = new[] { x, y, z };
        }
    }

    /// <summary>
    /// Selections by object type. Get returns the structure's current selection of that type (what the
    /// user picked: the host sets it); Create makes an empty one.
    /// </summary>
    public partial class RobotSelectionFactoryClass
    {
        private readonly Dictionary<IRobotObjectType, RobotSelectionClass> current = new Dictionary<IRobotObjectType, RobotSelectionClass>();

        public RobotSelection Create(IRobotObjectType type) { return new RobotSelectionClass(type); }

        /// <summary>A selection of every object of the type: its text is "all".</summary>
        public RobotSelection CreateFull(IRobotObjectType type)
        {
            var s = new RobotSelectionClass(type);
            s.FromText("all");
            return s;
        }

        public RobotSelection CreatePredefined(IRobotPredefinedSelection kind) { return kind == SupportNodesSelection ? SupportNodes() : new RobotSelectionClass(IRobotObjectType.I_OT_OBJECT); }

        public RobotSelection Get(IRobotObjectType type)
        {
            RobotSelectionClass s;
            if (!current.TryGetValue(type, out s)) current[type] = s = new RobotSelectionClass(type);
            return s;
        }
    }

    /// <summary>Numbers of objects of one type, read from and written to the program's list text ("1to5 7 9").</summary>
    public partial class RobotSelectionClass
    {
        private readonly IRobotObjectType type;
        private readonly List<int> numbers = new List<int>();

        internal RobotSelectionClass(IRobotObjectType type) { this.type = type; }

        internal bool IsAll { get; private set; }

        public IRobotObjectType Type { get { return type; } }
        public int Count { get { return numbers.Count; } }
        public int Get(int index) { return numbers[index - 1]; }
        public bool Contains(int number) { return numbers.Contains(number); }

        public void Add(IRobotSelection other)
        {
            for (int i = 1; i <= other.Count; i++) AddOne(other.Get(i));
        }

        public void AddOne(int number)
        {
            if (!numbers.Contains(number)) numbers.Add(number);
        }

        public void Clear()
        {
            numbers.Clear();
            IsAll = false;
        }

        public void FromText(string text)
        {
            Clear();
            if (text != null && text.Trim().Equals("all", StringComparison.OrdinalIgnoreCase))
            {
                // "all" only sets the flag here: Count stays 0 and Get and Contains find no
                // numbers, whereas in the program a selection of all objects counts and returns
                // each of them.
                IsAll = true;
                return;
            }
            foreach (int n in ParseText(text)) AddOne(n);
        }

        /// <summary>Reads "1 2 5to9 12to20by2" into numbers.</summary>
        internal static IEnumerable<int> ParseText(string text)
        {
            if (string.IsNullOrWhiteSpace(text)) yield break;
            foreach (string token in text.Split(new[] { ' ', ',', ';' }, StringSplitOptions.RemoveEmptyEntries))
            {
                string t = token.ToLowerInvariant();
                int to = t.IndexOf("to", StringComparison.Ordinal);
                if (to < 0)
                {
                    int n;
                    if (int.TryParse(t, NumberStyles.Integer, CultureInfo.InvariantCulture, out n)) yield return n;
                    continue;
                }
                int step = 1;
                string end = t.Substring(to + 2);
                int by = end.IndexOf("by", StringComparison.Ordinal);
                if (by >= 0)
                {
                    int.TryParse(end.Substring(by + 2), NumberStyles.Integer, CultureInfo.InvariantCulture, out step);
                    end = end.Substring(0, by);
                }
                int first, last;
                if (!int.TryParse(t.Substring(0, to), NumberStyles.Integer, CultureInfo.InvariantCulture, out first) ||
                    !int.TryParse(end, NumberStyles.Integer, CultureInfo.InvariantCulture, out last) || step <= 0)
                    continue;
                for (int n = first; n <= last; n += step) yield return n;
            }
        }
    }

    /// <summary>The storeys of the structure, from the lowest.</summary>
    public partial class RobotStoreyMngrClass
    {
        private readonly List<RobotStoreyClass> storeys = new List<RobotStoreyClass>();

        /// <summary>A new storey of the name, above the others.</summary>
        public RobotStorey Create(string name)
        {
            var s = new RobotStoreyClass { Name = name ?? "" };
            storeys.Add(s);
            return s;
        }

        public int Count { get { return storeys.Count; } }
        public RobotStorey Get(int index) { return storeys[index - 1]; }
    }
}
