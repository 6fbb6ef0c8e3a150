// Stand-in for the analysis program's API (RobotOM), the members that the model exchange with the BIM host
// (016) calls besides the others': deleting a label or a group, the bracket label of a bar end, a panel's defining
// points (taken from the contour it is given) read as a collection, and the selection of the supported nodes.
using System.Collections.Generic;

namespace RobotOM
{
    public partial class RobotLabelServerClass
    {
        /// <summary>Removes the stored label of the type and name; nothing when none is stored.</summary>
        public void Delete(IRobotLabelType type, string name)
        {
            if (name != null) OfType(type).Remove(name);
        }
    }

    public partial class RobotGroupServerClass
    {
        /// <summary>Removes the group of the number; nothing when none has it.</summary>
        public void Delete(int number) { groups.Remove(number); }
    }

    public partial class RobotBarClass
    {
        /// <summary>The labels given to the bar's ends (by end, then type).</summary>
        internal readonly Dictionary<bool, Dictionary<IRobotLabelType, string>> endLabels = new Dictionary<bool, Dictionary<IRobotLabelType, string>>();
    }

    public partial class RobotBarEndClass
    {
        /// <summary>Gives the bar's end a label of the type (a bracket), kept with the bar.</summary>
        public void SetLabel(IRobotLabelType type, string name)
        {
            Dictionary<IRobotLabelType, string> labels;
            if (!bar.endLabels.TryGetValue(start, out labels)) bar.endLabels[start] = labels = new Dictionary<IRobotLabelType, string>();
            labels[type] = name;
        }
    }

    /// <summary>The defining points of a panel read as a collection: each point (1-based) as a point object.</summary>
    public partial class RobotPointsArrayClass : IRobotCollection
    {
        object IRobotCollection.Get(int index)
        {
            double x = 0, y = 0, z = 0;
            Get(index, ref x, ref y, ref z);
            return new RobotGeoPoint3DClass { X = x, Y = y, Z = z };
        }
    }

    public partial class RobotObjPartMainClass
    {
        /// <summary>An object given a contour as its geometry takes the contour's points (each segment's P1) as its defining points.</summary>
        internal void TakeGeometryPoints()
        {
            RobotGeoContourClass contour = Geometry as RobotGeoContourClass;
            if (contour == null) return;
            points.SetSize(contour.Segments.Count);
            for (int i = 1; i <= contour.Segments.Count; i++)
            {
                RobotGeoPoint3D p = ((IRobotGeoSegment)contour.Segments.Get(i)).P1;
                points.Set(i, p.X, p.Y, p.Z);
            }
        }
    }

    public partial class RobotSelectionFactoryClass
    {
        /// <summary>The predefined selection that the exchange's update walks for its supports (016 asks it as 23).</summary>
        private const IRobotPredefinedSelection SupportNodesSelection = (IRobotPredefinedSelection)23;

        /// <summary>The structure the selections are of.</summary>
        internal RobotStructureClass Owner { get; set; }

        /// <summary>The nodes that carry a support label.</summary>
        private RobotSelection SupportNodes()
        {
            var s = new RobotSelectionClass(IRobotObjectType.I_OT_NODE);
            if (Owner == null) return s;
            IRobotCollection nodes = Owner.Nodes.GetAll();
            for (int i = 1; i <= nodes.Count; i++)
            {
                var node = (RobotNode)nodes.Get(i);
                if (node.HasLabel(IRobotLabelType.I_LT_SUPPORT) != 0) s.AddOne(node.Number);
            }
            return s;
        }
    }
}
