// REX.ContentGenerator (the program's own content generator): contours. The outline of a section (for
// solids and for the detailing host's arbitrary profiles) and the centre line of a placed bar.
// Lengths in metres.
using System;
using System.Collections.Generic;
using REX.Common.Geometry;
using REX.ContentGenerator.Families;

namespace REX.ContentGenerator.Geometry
{
    /// <summary>A closed or open chain of lines and arcs.</summary>
    [Serializable]
    public class ContourCont
    {
        public List<ContourElem> ElemList = new List<ContourElem>();

        /// <summary>The points of the chain in order; the last element's end point only when withEnd is true.</summary>
        public List<REXxyz> GetPointList(bool withEnd)
        {
            List<REXxyz> points = new List<REXxyz>();
            for (int i = 0; i < ElemList.Count; i++)
            {
                List<REXxyz> p = ElemList[i].GetPointList(withEnd && i == ElemList.Count - 1);
                points.AddRange(p);
            }
            return points;
        }

        /// <summary>A closed polygon through the points.</summary>
        public static ContourCont Polygon(IList<REXxyz> points)
        {
            ContourCont c = new ContourCont();
            for (int i = 0; i < points.Count; i++)
                c.ElemList.Add(new ContourLine(points[i], points[(i + 1) % points.Count]));
            return c;
        }
    }

    /// <summary>
    /// The outline of a section in its plane (y to the right, z up, origin at the centroid): Shape[0] is
    /// the outer contour, further ones are holes.
    /// </summary>
    [Serializable]
    public class Contour_Section
    {
        public List<ContourCont> Shape = new List<ContourCont>();

        /// <summary>The outline of a parametric section, at its start or (tapered) at its end.</summary>
        public Contour_Section(REXSectionParamDescription description, bool atStart)
        {
            if (description == null) return;
            REXSectionParamDimensions d = atStart || !description.Tapered ? description.Dimensions : description.DimensionsEnd;
            Build(description.SectionType, d);
        }

        /// <summary>The outline of a database section, from its dimensions and shape name ("I", "T", "L", "RHS", "Phi").</summary>
        public Contour_Section(REXSectionParamDimensions dimensions, string shapeType)
        {
            if (dimensions == null) return;
            Build(ContentDatabase.ParseShape(shapeType), dimensions);
        }

        /// <summary>The outline of a database section, from its database dimensions and shape name.</summary>
        public Contour_Section(REXSectionDBDimensions dimensions, string shapeType)
            : this(dimensions == null ? null : dimensions.ToParam(), shapeType)
        {
        }

        private void Build(ESectionType type, REXSectionParamDimensions d)
        {
            REXSectionParamDimensions c = new REXSectionParamDimensions { b = d.b, h = d.h, d = d.d, tw = d.tw, tf = d.tf, t = d.t };
            SectionProperties.SetCentroidDistances(type == ESectionType.Undefined ? ESectionType.RHS : type, c);
            double y0 = -c.vpy, z0 = -c.vpz;
            Func<double, double, REXxyz> P = (y, z) => new REXxyz(y0 + y, z0 + z, 0);
            List<REXxyz> outer = new List<REXxyz>();
            switch (type)
            {
                case ESectionType.Phi:
                case ESectionType.CableRound:
                case ESectionType.Tube:
                {
                    ContourCont circle = new ContourCont();
                    circle.ElemList.Add(new ContourCircle(new REXxyz(0, 0, 0), d.d / 2));
                    Shape.Add(circle);
                    if (d.t > 0 && d.t < d.d / 2)
                    {
                        ContourCont hole = new ContourCont();
                        hole.ElemList.Add(new ContourCircle(new REXxyz(0, 0, 0), d.d / 2 - d.t));
                        Shape.Add(hole);
                    }
                    return;
                }
                case ESectionType.I:
                {
                    double w = (d.b - d.tw) / 2;
                    outer.AddRange(new[] { P(0, 0), P(d.b, 0), P(d.b, d.tf), P(w + d.tw, d.tf), P(w + d.tw, d.h - d.tf), P(d.b, d.h - d.tf),
                                           P(d.b, d.h), P(0, d.h), P(0, d.h - d.tf), P(w, d.h - d.tf), P(w, d.tf), P(0, d.tf) });
                    break;
                }
                case ESectionType.T:
                {
                    double w = (d.b - d.tw) / 2;
                    outer.AddRange(new[] { P(w, 0), P(w + d.tw, 0), P(w + d.tw, d.h), P(d.b, d.h), P(d.b, d.h + d.tf), P(0, d.h + d.tf), P(0, d.h), P(w, d.h) });
                    break;
                }
                case ESectionType.L:
                    outer.AddRange(new[] { P(0, 0), P(d.b, 0), P(d.b, d.tf), P(d.tw, d.tf), P(d.tw, d.h), P(0, d.h) });
                    break;
                default:
                    outer.AddRange(new[] { P(0, 0), P(d.b, 0), P(d.b, d.h), P(0, d.h) });
                    if (d.t > 0 && 2 * d.t < d.b && 2 * d.t < d.h)
                    {
                        Shape.Add(ContourCont.Polygon(outer));
                        Shape.Add(ContourCont.Polygon(new[] { P(d.t, d.t), P(d.b - d.t, d.t), P(d.b - d.t, d.h - d.t), P(d.t, d.h - d.t) }));
                        return;
                    }
                    break;
            }
            Shape.Add(ContourCont.Polygon(outer));
        }
    }

    /// <summary>
    /// The centre line of a bar in space: a chain of lines (and arcs) from the bar's start, itself one
    /// element of a contour running from the chain's start to its end.
    /// </summary>
    [Serializable]
    public class Contour_3D : ContourElem
    {
        public List<ContourElem> ElemList = new List<ContourElem>();

        /// <summary>Appends an element to the chain.</summary>
        public void Add(ContourElem element)
        {
            if (element == null) return;
            ElemList.Add(element);
            if (Start == null) Start = element.Start;
            End = element.End;
        }

        public override List<REXxyz> GetPointList(bool WithEnd)
        {
            List<REXxyz> points = new List<REXxyz>();
            for (int i = 0; i < ElemList.Count; i++)
                points.AddRange(ElemList[i].GetPointList(WithEnd && i == ElemList.Count - 1));
            return points;
        }
    }
}
