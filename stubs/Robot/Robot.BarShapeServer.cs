// Stand-in for the REX automation server (AREX.Application, the out-of-process server the modules start):
// a registry of named objects the modules connect to, and the maker of the analysis program's server
// objects (by class id or ProgID) the modules ask it for; and, made through it, the analysis program's
// bar shape service (ROBarShapeDbLib): bars made and edited as attribute data, whose real geometry is
// their boundary polygon (straight segments between its points; one circle for a closed bar).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;

namespace ArexAutomationServer
{
    [ProgId("AREX.Application")]
    public class ArexApplicationClass
    {
        private static readonly Dictionary<string, object> registered = new Dictionary<string, object>();

        public int Language { get; set; }

        /// <summary>The object registered under the name (null when none is).</summary>
        public object Connect(string name, string computer, long timeOut) { return GetObject(name); }

        public bool RegisterObject(string name, object value) { registered[name] = value; return true; }

        public void UnRegisterObject(string name) { registered.Remove(name); }

        public object GetObject(string name)
        {
            object value;
            return name != null && registered.TryGetValue(name, out value) ? value : null;
        }

        public object WaitForObject(string name, long timeOut) { return GetObject(name); }

        public void ReleaseApplication() { }

        public object CreateServerObjectByCLSID(string clsid) { return Make(t => Attribute.IsDefined(t, typeof(GuidAttribute), false) && t.GUID == new Guid(clsid)); }

        public object CreateServerObjectByProgID(string progId) { return Make(t => HasProgId(t, progId)); }

        public object CreateObjectByCLSID(string clsid) { return CreateServerObjectByCLSID(clsid); }

        public object CreateObjectByProgID(string progId) { return CreateServerObjectByProgID(progId); }

        private static bool HasProgId(Type type, string progId)
        {
            ProgIdAttribute attribute = (ProgIdAttribute)Attribute.GetCustomAttribute(type, typeof(ProgIdAttribute), false);
            return attribute != null && attribute.Value == progId;
        }

        /// <summary>A new object of the program's class that fits (a class, not an interface), or null.</summary>
        private static object Make(Func<Type, bool> fits)
        {
            Type type = typeof(ArexApplicationClass).Assembly.GetTypes().FirstOrDefault(t => t.IsClass && !t.IsAbstract && t.GetConstructor(Type.EmptyTypes) != null && fits(t));
            return type == null ? null : Activator.CreateInstance(type);
        }
    }
}

namespace ROBarShapeDbLib
{
    [Guid("47673D9A-DAC9-4C06-A80A-136EF49567FD")]
    public partial class ROBarShapeDbAccessClass
    {
        /// <summary>The bars of the service, by id: one store for every access object, as the server keeps them.</summary>
        internal static readonly Dictionary<int, RbctDataClass> Bars = new Dictionary<int, RbctDataClass>();

        /// <summary>Makes an empty bar; its id (from 1).</summary>
        public int CreateBar()
        {
            lock (Bars)
            {
                int id = Bars.Count + 1;
                Bars[id] = new RbctDataClass();
                return id;
            }
        }

        public object CreateBarEditor() { return new ROBarEditorClass(); }
    }

    public partial class ROBarEditorClass
    {
        private RbctDataClass bar;

        /// <summary>Opens the bar of the id (mode 0 reading, 1 writing); 1 when the bar is there, else 0.</summary>
        public int Open(int id, int mode)
        {
            lock (ROBarShapeDbAccessClass.Bars)
                return ROBarShapeDbAccessClass.Bars.TryGetValue(id, out bar) ? 1 : 0;
        }

        /// <summary>
        /// Works out the bar's real geometry from its boundary segments: a straight segment between each two
        /// points in turn, or one circle through the three points of a closed bar.
        /// </summary>
        private void BuildRealGeometry()
        {
            if (bar == null)
                return;
            int count = bar.GetAttributeNumber("RBCR_ATT_BOUNDARYSEGMENT");
            IRbctAttribute first = bar.GetAttribute("RBCR_ATT_BOUNDARYSEGMENT", 0);
            bool circle = count == 1;
            IRbctData geometry = bar.GetAttribute("RBCR_ATT_REAL_GEOMETRY", -1).GetDataPointerValue("RBCR_PAR_OBJECTDATA", -1);
            int segments = circle ? 1 : Math.Max(0, count - 1);
            geometry.SetAttributeNumber("RBCR_ATT_RG_SEGMENT", segments);
            for (int i = 0; i < segments; i++)
            {
                IRbctAttribute segment = geometry.GetAttribute("RBCR_ATT_RG_SEGMENT", i);
                segment.SetLongValue("RBCR_PAR_BOUNDARYSEGMENT_TYPE", circle ? 2 : 0, -1);
                IRbctAttribute boundary = segment.GetDataPointerValue("RBCR_PAR_SEGMENT", -1).GetAttribute("RBCR_ATT_BOUNDARYSEGMENT", 1);
                boundary.SetLongValue("RBCR_PAR_BOUNDARYSEGMENT_TYPE", circle ? 2 : 0, -1);
                IRbctAttribute from = circle ? first : bar.GetAttribute("RBCR_ATT_BOUNDARYSEGMENT", i);
                double[] start = (double[])from.GetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_FIRSTPOINT", -1);
                boundary.SetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_FIRSTPOINT", start, -1);
                if (circle)
                {
                    boundary.SetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_CURVESECONDPOINT", (double[])first.GetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_CURVESECONDPOINT", -1), -1);
                    boundary.SetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_CIRCLETHIRDPOINT", (double[])first.GetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_CIRCLETHIRDPOINT", -1), -1);
                    boundary.SetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_LASTPOINT", start, -1);
                }
                else
                {
                    double[] end = (double[])bar.GetAttribute("RBCR_ATT_BOUNDARYSEGMENT", i + 1).GetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_FIRSTPOINT", -1);
                    boundary.SetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_LASTPOINT", end, -1);
                }
            }
        }
    }
}
