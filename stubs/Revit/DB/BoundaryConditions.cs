// Stand-in for the BIM host's API: Autodesk.Revit.DB.BoundaryConditions (a support of the analytical
// model at a point, along curves or over an area of its host element).
using System;
using System.Collections.Generic;

namespace Autodesk.Revit.DB
{
    public class BoundaryConditions : Element
    {
        private readonly List<Curve> m_curves = new List<Curve>();

        public Element HostElement { get; set; }

        /// <summary>The point of a point support, or null.</summary>
        public XYZ Point { get; set; }

        public void AddCurve(Curve curve) { m_curves.Add(curve); }

        public int NumCurves { get { return m_curves.Count; } }

        public Curve get_Curve(int index) { return m_curves[index]; }

        public Curve Curve(int index) { return get_Curve(index); }
    }
}
