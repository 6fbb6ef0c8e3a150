// Stand-in for the analysis program's steel-joint server (RobotOM.RJointConnectionServer): connections
// kept by number with their description (RJointConnectionInfo). The joint being edited (number -1) is
// the one the host opened with SetCurrent.
using System;
using System.Collections.Generic;
using System.Linq;

namespace RobotOM
{
    public partial class RJointConnectionServerClass
    {
        private readonly SortedDictionary<int, RJointConnectionInfoClass> infos = new SortedDictionary<int, RJointConnectionInfoClass>();
        private readonly Dictionary<int, RJointConnection> joints = new Dictionary<int, RJointConnection>();
        private int current = -1;

        /// <summary>The number of the connection being edited, -1 while none is.</summary>
        public int Current { get { return current; } }

        /// <summary>Stores a connection with its description (the host's model reader does, and SetToRobot does).</summary>
        public void Store(IRJointConnectionInfo info, IRJointConnection joint)
        {
            var i = (RJointConnectionInfoClass)info;
            if (i.Number <= 0) i.Number = infos.Count == 0 ? 1 : infos.Keys.Max() + 1;
            infos[i.Number] = i;
            joints[i.Number] = (RJointConnection)joint;
            var j = joint as RJointConnectionBase;
            if (j != null) j.Server = this;
        }

        /// <summary>Opens the connection of the number for editing (the host does, as the user opens a joint).</summary>
        public void SetCurrent(int number)
        {
            if (!infos.ContainsKey(number)) throw new ArgumentException("No connection " + number);
            current = number;
        }

        public RJointConnectionInfo CreateInfo() { return new RJointConnectionInfoClass(); }

        public RJointConnectionInfo GetInfo(int number)
        {
            RJointConnectionInfoClass info;
            return infos.TryGetValue(number == -1 ? current : number, out info) ? info : null;
        }

        public RJointConnection Get(int number)
        {
            RJointConnection joint;
            return joints.TryGetValue(number == -1 ? current : number, out joint) ? joint : null;
        }

        /// <summary>A new joint of the type, with its server; it is stored by SetToRobot.</summary>
        public RJointConnection Create(IRJointConnectionType type)
        {
            RJointConnectionBase joint;
            switch (type)
            {
                case IRJointConnectionType.JointT_Column_FixedColumnBase: joint = new RJointFixedColumnBaseClass(); break;
                case IRJointConnectionType.JointT_Column_PinnedColumnBase: joint = new RJointPinnedColumnBaseClass(); break;
                case IRJointConnectionType.cmBolted: joint = new RJointKneeClass { Type = type }; break;
                default: return null;
            }
            joint.Server = this;
            return (RJointConnection)joint;
        }

        public void Delete(int number)
        {
            infos.Remove(number);
            joints.Remove(number);
        }

        /// <summary>Which objects the connection commands work on; the stand-in keeps it only.</summary>
        public void SetExt(IRJointExtType ext) { Ext = ext; }

        internal IRJointExtType Ext { get; private set; }

        public RobotNumbersArray GetAllNumbers()
        {
            var numbers = new RobotNumbersArrayClass();
            foreach (int n in infos.Keys) numbers.AddOne(n);
            return numbers;
        }
    }

    /// <summary>What every joint shares: SetToRobot stores it under its description's number.</summary>
    [Serializable]
    public abstract class RJointConnectionBase
    {
        internal RJointConnectionServerClass Server;

        public void SetToRobot(IRJointConnectionInfo info)
        {
            if (Server == null) throw new InvalidOperationException("The joint belongs to no project.");
            Server.Store(info, (RJointConnection)this);
        }

        /// <summary>The profiles of the members that the joint joins, in the order of its bars (the main member first); none for a joint of another kind.</summary>
        internal virtual RJointProfile[] BarProfiles { get { return new RJointProfile[0]; } }

        /// <summary>Sets its profiles' angles from the unit directions of its bars away from the node, in the order of its bars; a joint of another kind keeps them.</summary>
        internal virtual void SetAngles(double[][] away) { }

        /// <summary>Marks the members that its bars make present (a beam on the left, a diagonal, a post), from the count of its bars; a joint of another kind keeps them.</summary>
        internal virtual void SetPresent(int bars) { }

        /// <summary>Sets its column length from the lengths of its bars, in the order of its bars (a column base: its column bar's); a joint of another kind keeps it.</summary>
        internal virtual void SetLengths(double[] lengths) { }

        internal static double Dot(double[] u, double[] v) { return u[0] * v[0] + u[1] * v[1] + u[2] * v[2]; }
    }

    public partial class RJointBeamColumnClass
    {
        internal override RJointProfile[] BarProfiles { get { return new[] { Column, BeamRight, BeamLeft }; } }

        internal override void SetPresent(int bars) { BeamLeftExist = bars > 2; }
    }

    public partial class RJointBeamGirderClass
    {
        internal override RJointProfile[] BarProfiles { get { return new[] { Girder, BeamRight.Profile, BeamLeft.Profile }; } }

        internal override void SetPresent(int bars) { BeamLeftExist = bars > 2; }
    }

    public partial class RJointFixedColumnBaseClass
    {
        internal override RJointProfile[] BarProfiles { get { return new[] { Profile }; } }

        internal override void SetLengths(double[] lengths) { if (lengths.Length > 0) ColumnLength = lengths[0]; }
    }

    public partial class RJointPinnedColumnBaseClass
    {
        internal override RJointProfile[] BarProfiles { get { return new[] { Profile }; } }

        internal override void SetLengths(double[] lengths) { if (lengths.Length > 0) ColumnLength = lengths[0]; }
    }

    public partial class RJointKneeClass
    {
        internal override RJointProfile[] BarProfiles { get { return new[] { Column, Beam }; } }

        /// <summary>The beam's slope (rad) from the horizontal, more than 0 where it rises away from the column.</summary>
        internal override void SetAngles(double[][] away)
        {
            if (away.Length > 1) Beam.Angle = Math.Atan2(away[1][2], Math.Sqrt(away[1][0] * away[1][0] + away[1][1] * away[1][1]));
        }
    }

    /// <summary>The chord's two bars (the first one's profile is the chord's), then the diagonals left and right, the post, the lower left diagonal.</summary>
    public partial class RJointTubeClass
    {
        internal override RJointProfile[] BarProfiles { get { return new[] { Flange.Profile, null, DiagLeftUpper.Profile, DiagRightUpper.Profile, PostUpper.Profile, DiagLeftLower.Profile }; } }

        internal override void SetPresent(int bars) { PostUpper.Exist = bars > 4; }

        /// <summary>Each diagonal's angle (rad) from the chord on the side away from it, the chord's first bar on the left; the lower left one's less than 0 across the chord from the upper left one.</summary>
        internal override void SetAngles(double[][] away)
        {
            RJointProfile[] diagonals = { null, null, DiagLeftUpper.Profile, DiagRightUpper.Profile, null, DiagLeftLower.Profile };
            for (int i = 2; i < away.Length && i < diagonals.Length; i++)
            {
                if (diagonals[i] == null) continue;
                double c = Dot(away[i], away[0]);
                diagonals[i].Angle = Math.Acos(i == 3 ? c : -c);
                if (i == 5 && Dot(away[5], away[2]) - c * Dot(away[2], away[0]) < 0) diagonals[i].Angle = -diagonals[i].Angle;
            }
        }
    }

    /// <summary>One diagonal's two bars, lower left then upper right, then the other's, upper left then lower right.</summary>
    public partial class RJointGussetCrossClass
    {
        internal override RJointProfile[] BarProfiles { get { return new[] { DiagLeftLower.Profile, DiagRightUpper.Profile, DiagLeftUpper.Profile, DiagRightLower.Profile }; } }

        internal override void SetPresent(int bars)
        {
            DiagLeftLower.Exist = bars > 0;
            DiagRightUpper.Exist = bars > 1;
            DiagLeftUpper.Exist = bars > 2;
            DiagRightLower.Exist = bars > 3;
        }

        /// <summary>Each diagonal's angle (rad) from the upward vertical, more than 0 to the right (where the upper right bar lies from the lower left one).</summary>
        internal override void SetAngles(double[][] away)
        {
            if (away.Length < 2) return;
            double rx = away[1][0] - away[0][0], ry = away[1][1] - away[0][1], r = Math.Sqrt(rx * rx + ry * ry);
            RJointProfile[] profiles = BarProfiles;
            for (int i = 0; i < away.Length && i < profiles.Length; i++)
                profiles[i].Angle = Math.Atan2((away[i][0] * rx + away[i][1] * ry) / r, away[i][2]);
        }
    }

    /// <summary>The bolt database installed with the program (RobotHost installs it): its bolt classes, and its bolts by name with their diameters (m).</summary>
    internal static class RJointBoltDatabase
    {
        internal static readonly List<string> Classes = new List<string>();
        internal static readonly List<string> Names = new List<string>();
        internal static readonly List<double> Diameters = new List<double>();

        /// <summary>A copy of the installed items, as a joint made in the program holds its bolt catalogue.</summary>
        internal static A Copy<A, T>(List<T> installed) where A : RobotArrayBase<T>, new()
        {
            A v = new A();
            foreach (T item in installed) v.Set(v.Count + 1, item);
            return v;
        }
    }

    public partial class RJointProfileClass
    {
        /// <summary>The angle in the unit asked for; Angle holds it in radians.</summary>
        public double get_AngleExt(IRJointAngleUnit unit) { return IsDegrees(unit) ? Angle * 180.0 / Math.PI : Angle; }

        public void set_AngleExt(IRJointAngleUnit unit, double value) { Angle = IsDegrees(unit) ? value * Math.PI / 180.0 : value; }

        internal static bool IsDegrees(IRJointAngleUnit unit)
        {
            return unit == IRJointAngleUnit.ANGLE_DEGREE || unit == IRJointAngleUnit.I_J_AU_DEG;
        }
    }

    public partial class RJointKneeBracketClass
    {
        private double angle;

        public double get_AngleExt(IRJointAngleUnit unit) { return RJointProfileClass.IsDegrees(unit) ? angle * 180.0 / Math.PI : angle; }

        public void set_AngleExt(IRJointAngleUnit unit, double value) { angle = RJointProfileClass.IsDegrees(unit) ? value * Math.PI / 180.0 : value; }
    }

    public partial class RJointKneeClass
    {
        private readonly Dictionary<IRJointKneeMaterials, string> materials = new Dictionary<IRJointKneeMaterials, string>();

        public string get_Material(IRJointKneeMaterials part)
        {
            string name;
            return materials.TryGetValue(part, out name) ? name : DefComponentMaterial;
        }

        public void set_Material(IRJointKneeMaterials part, string name) { materials[part] = name; }
    }

    /// <summary>A row, or a spacing, that the knee's bolts hold no value for holds the program's default: the bolt columns in a row (2 when none), 0.1 m apart.
    /// A bolt named (DiameterName) of the installed bolt database takes its diameter (m) from it.</summary>
    public partial class RJointKneeBoltsClass
    {
        private string diameterName = "";
        private RobotValuesArray quantityH = new RobotValuesArrayClass(), spacingH = new RobotValuesArrayClass(), spacingV = new RobotValuesArrayClass();

        private static RobotValuesArray Filled(RobotValuesArray values, int count, double value)
        {
            while (values.Count < count) values.Set(values.Count + 1, value);
            return values;
        }
    }

    /// <summary>What the bolts of a beam-to-girder or beam-to-column joint made in the program hold until they are set: one column
    /// of two rows, 0.1 m apart as the knee's.</summary>
    internal static class RJointBoltDefaults
    {
        internal const int Rows = 2, Cols = 1;
        internal const double Spacing = 0.1;
    }

    /// <summary>The material of each element of a column base, by element.</summary>
    [Serializable]
    public abstract class RJointColumnBaseBase : RJointConnectionBase
    {
        private readonly Dictionary<IRJointColumnBElementType, string> materials = new Dictionary<IRJointColumnBElementType, string>();
        private readonly Dictionary<int, RobotNamesArrayClass> classes = new Dictionary<int, RobotNamesArrayClass>();
        private readonly Dictionary<int, RobotNamesArrayClass> dimensionNames = new Dictionary<int, RobotNamesArrayClass>();
        private readonly Dictionary<int, RobotValuesArrayClass> dimensions = new Dictionary<int, RobotValuesArrayClass>();

        public string GetMaterialName(IRJointColumnBElementType element)
        {
            string name;
            return materials.TryGetValue(element, out name) ? name : "";
        }

        public void SetMaterialName(IRJointColumnBElementType element, string name) { materials[element] = name; }

        /// <summary>The bolt classes available for the bolt group of the index (0: the anchors), at first those of the installed bolt database.</summary>
        public RobotNamesArray BoltsClassVector(int index) { return Of(classes, index, RJointBoltDatabase.Classes); }
        public RobotNamesArray BoltsDimensionNamesVector(int index) { return Of(dimensionNames, index, RJointBoltDatabase.Names); }
        public RobotValuesArray BoltsDimensionsVector(int index) { return Of(dimensions, index, RJointBoltDatabase.Diameters); }

        private static A Of<A, T>(Dictionary<int, A> map, int index, List<T> installed) where A : RobotArrayBase<T>, new()
        {
            A v;
            if (!map.TryGetValue(index, out v))
                map[index] = v = RJointBoltDatabase.Copy<A, T>(installed);
            return v;
        }
    }
}
