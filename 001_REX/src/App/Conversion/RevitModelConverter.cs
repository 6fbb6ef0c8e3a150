/*
 * Converts between a Revit document and the REX.ModelSynch data model: it reads parameters of
 * elements, finds elements and types by unique id or by layer layout, reshapes location curves,
 * derives a slope arrow for a floor, and reads or rebuilds floor and wall types as lists of
 * layers. Every lookup goes through the document captured in the constructor, so an instance is
 * tied to the document that was active when it was built. Lengths pass through rvtUnit,
 * ConvertFromApi when reading Revit values and ConvertToApi when writing them. Materials pass
 * through RVTFC, GetFamily when reading and GetElement when writing. The methods that change the
 * model, such as the location setters and the find-or-create type methods, edit the document and
 * so need an open Revit transaction from the caller.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;
using System.Collections;
using REX.ModelSynch.Data;
using System.Windows;
using REX.Common;
using REX.Common.Geometry;
using Autodesk.Revit.UI;
using REX.Common.Revit.Geometry;
using REX.ModelSynch.Model;
using REX.ModelSynch.Rvt;

namespace App.Conversion
{
    class RevitModelConverter
    {
        /// <summary>
        /// Revit application; its Create factory builds the lines and arcs that the curve methods
        /// assign or return.
        /// </summary>
        Autodesk.Revit.ApplicationServices.Application app;
        /// <summary>
        /// Supplies the geometry options used by IsSlopedFloor and the active document read in the
        /// constructor.
        /// </summary>
        Autodesk.Revit.UI.ExternalCommandData commandData;
        /// <summary>
        /// Converts lengths between Revit API units and the data model's units: ConvertFromApi when
        /// reading layers, ConvertToApi when comparing or writing thicknesses.
        /// </summary>
        SynRevitUnitConverter rvtUnit;
        /// <summary>
        /// Maps Revit materials to REX material family types and back; it is shared with the caller
        /// through the constructor's ref argument.
        /// </summary>
        REX.ContentGenerator.Converters.RVTFamilyConverter RVTFC;
        /// <summary>
        /// Document that every element lookup and type search works on; it is fixed when the object
        /// is constructed.
        /// </summary>
        Document doc;

        /// <summary>
        /// Copies the application, the command data and the family converter into fields, builds
        /// the unit converter from the application, and takes the active UI document at this
        /// moment, so later changes of the active document are not followed.
        /// </summary>
        public RevitModelConverter(Autodesk.Revit.ApplicationServices.Application Rvt, ref ExternalCommandData commandData, ref REX.ContentGenerator.Converters.RVTFamilyConverter rvtFC)
        {
            this.app = Rvt;
            this.commandData = commandData;
            rvtUnit = new SynRevitUnitConverter(this.app);
            RVTFC = rvtFC;
            doc = commandData.Application.ActiveUIDocument.Document;
        }

        #region [Element 속성 용도] 리턴값 Element
        
        /// <summary>
        /// Tries the built-in parameter first and falls back to an exact, case-sensitive match on
        /// the definition name over all parameters, so a parameter can be found by its localized or
        /// shared name when the id lookup yields nothing; any exception in either stage is
        /// swallowed and the result is null.
        /// </summary>
        public Parameter FindParameter(Element e, BuiltInParameter id, string name)
        {
            Parameter var = null;
            try
            {                
                var = e.get_Parameter(id);
                if (var != null) return var;                
            }
            catch (Exception)
            {

            }

            // Reached when the built-in lookup returned null or threw; the first parameter whose
            // name matches wins.
            try
            {
                foreach (Parameter p in e.Parameters)
                {
                    string nm = p.Definition.Name;
                    if (nm == name)
                    {
                        return p;
                    }
                }
            }
            catch (Exception)
            {

            }
            return null;
        }

        /// <summary>
        /// Same name scan as the fallback in FindParameter, without the built-in id stage; returns
        /// null when no name matches or when enumeration throws.
        /// </summary>
        public Parameter FindParameterByName(Element e, string name)
        {
            try
            {
                foreach (Parameter p in e.Parameters)
                {
                    string nm = p.Definition.Name;
                    if (nm == name)
                    {
                        return p;
                    }
                }
            }
            catch (Exception)
            {

            }
            return null;
        }
        /// <summary>
        /// Returns the first parameter in the element's enumeration order whose definition has the
        /// given ParameterType, so with several parameters of one type only the first is ever seen.
        /// </summary>
        public Parameter FindParameterByType(Element e, ParameterType name)
        {
            try
            {
                foreach (Parameter p in e.Parameters)
                {
                    ParameterType pt = p.Definition.ParameterType;
                    if (pt == name)
                    {
                        return p;
                    }
                }
            }
            catch (Exception)
            {

            }
            return null;
        }
        /// <summary>
        /// Resolves a parameter that stores an element id into the element it points to, via
        /// FindParameter and then doc.get_Element; null if the parameter is missing, the id
        /// resolves to nothing, or any step throws.
        /// </summary>
        public Element GetParameterElement(Element e, BuiltInParameter id, string name)
        {
            try
            {
                Parameter p = FindParameter(e, id, name);
                if (p == null) return null;
                ElementId eid = p.AsElementId();
                Element result = doc.get_Element(eid);
                if (result != null) return result;
            }
            catch (Exception)
            {

            }
            return null;
        }
        /// <summary>
        /// Like GetParameterElement but finds the parameter by name only; whatever doc.get_Element
        /// yields is returned as is.
        /// </summary>
        public Element GetElementByParameterName(Element e, string name)
        {
            try
            {
                Parameter p = FindParameterByName(e, name);
                if (p == null) return null;
                ElementId eid = p.AsElementId();
                Element result = doc.get_Element(eid);
                return result;
            }
            catch (Exception)
            {

            }
            return null;
        }

        /// <summary>
        /// Follows the first parameter of the given ParameterType to the element its id names; null
        /// when no parameter matches or a step throws.
        /// </summary>
        public Element GetElementByParameterType(Element e, ParameterType name)
        {
            try
            {
                Parameter p = FindParameterByType(e, name);
                if (p == null) return null;
                ElementId eid = p.AsElementId();
                Element result = doc.get_Element(eid);
                return result;
            }
            catch (Exception)
            {

            }
            return null;
        }


        #endregion

        #region [갑싱얻기] 리턴값 double/int if fail return 0

        /// <summary>
        /// Returns the raw API value of a Double parameter, with no unit conversion; 0 is returned
        /// alike for a missing parameter, a parameter stored as another type, and a failure, so
        /// callers cannot tell those cases from a true zero.
        /// </summary>
        public double GetParameterDouble(Element e, BuiltInParameter id, string name)
        {
            try
            {
                Parameter p = FindParameter(e, id, name);
                if (p == null) return 0;
                // The storage type is checked first, so an Integer or ElementId parameter gives 0
                // and is not converted.
                if (p.StorageType == StorageType.Double)
                {
                    double var = p.AsDouble(); // Double 형식
                    return var;
                }
            }
            catch (Exception)
            {

            }
            return 0;
        }

        /// <summary>
        /// Integer counterpart of GetParameterDouble: the value comes only from a parameter stored
        /// as Integer, and 0 stands for missing, wrongly typed or failed.
        /// </summary>
        public int GetParameterInt(Element e, BuiltInParameter id, string name)
        {
            try
            {
                Parameter p = FindParameter(e, id, name);
                if (p == null) return 0;
                if (p.StorageType == StorageType.Integer)
                {
                    int var = p.AsInteger(); // Int 형식
                    return var;
                }
            }
            catch (Exception)
            {

            }
            return 0;                
        }

        /// <summary>
        /// With no null check, a missing parameter makes the AsElementId call throw; the catch then
        /// turns that into a null result.
        /// </summary>
        public ElementId GetParameterElementId(Element e, BuiltInParameter id, string name)
        {
            try
            {
                Parameter p = FindParameter(e, id, name);                
                ElementId eid = p.AsElementId();                                
                return eid;
            }
            catch (Exception)
            {

            }
            return null;
        }

        /// <summary>
        /// Integer value of the parameter found by exact name; 0 when absent, stored as another
        /// type, or on failure.
        /// </summary>
        public int GetIntParameterByName(Element e, string name)
        {
            try
            {
                Parameter p = FindParameterByName(e, name);
                if (p == null) return 0;
                if (p.StorageType == StorageType.Integer)
                {
                    int var = p.AsInteger(); // Int 형식
                    return var;
                }
            }
            catch (Exception)
            {

            }
            return 0;
        }

        /// <summary>
        /// Double value, in API units, of the parameter found by exact name; 0 when absent, stored
        /// as another type, or on failure.
        /// </summary>
        public double GetDoubleParameterByName(Element e, string name)
        {
            try
            {
                Parameter p = FindParameterByName(e, name);
                if (p == null) return 0;
                if (p.StorageType == StorageType.Double)
                {
                    double var = p.AsDouble(); // Double 형식
                    return var;
                }
            }
            catch (Exception)
            {

            }
            return 0;
        }
        #endregion

        #region [Guid 리턴] UniqueId string
        /// <summary>
        /// Unlike the parameter helpers this has no try block, so an id that resolves to no element
        /// makes the property access throw to the caller.
        /// </summary>
        public string GetUniqueId(ElementId e)
        {
            return doc.get_Element(e).UniqueId;
        }
        #endregion

        /// <summary>
        /// Scans every FamilyInstance that REXGeomUtility.FilterElements returns and gives back the
        /// first whose UniqueId equals the string form of e, or null; the search is linear over all
        /// instances on each call.
        /// </summary>
        public FamilyInstance FindFamilyInstance(REX.ModelSynch.UniqueId e)
        {
            // The loop body returns on its first pass, so the foreach only takes the first match
            // of the query.
            foreach (FamilyInstance e1 in (from elem in REXGeomUtility.FilterElements(doc, new Type[] { typeof(FamilyInstance) })
                                    where elem.UniqueId == e.AsString()
                                    select elem as FamilyInstance))
            {
                return e1;
            };
            return null;
        }

        /// <summary>
        /// Same linear scan as FindFamilyInstance, over Level elements.
        /// </summary>
        public Level FindLevel(REX.ModelSynch.UniqueId e)
        {
            foreach (Level e1 in (from elem in REXGeomUtility.FilterElements(doc, new Type[] { typeof(Level) })
                                    where elem.UniqueId == e.AsString()
                                    select elem as Level))
            {
                return e1;
            };
            return null;
        }

        /// <summary>
        /// Same linear scan as FindFamilyInstance, over Floor elements.
        /// </summary>
        public Floor FindFloor(REX.ModelSynch.UniqueId e)
        {
            foreach (Floor e1 in (from elem in REXGeomUtility.FilterElements(doc, new Type[] { typeof(Floor) })
                                    where elem.UniqueId == e.AsString()
                                    select elem as Floor))
            {
                return e1;
            };
            return null;
        }

        /// <summary>
        /// Same linear scan as FindFamilyInstance, over Wall elements.
        /// </summary>
        public Wall FindWall(REX.ModelSynch.UniqueId e)
        {
            foreach (Wall e1 in (from elem in REXGeomUtility.FilterElements(doc, new Type[] { typeof(Wall) })
                                    where elem.UniqueId == e.AsString()
                                    select elem as Wall))
            {
                return e1;
            };
            return null;
        }

        /// <summary>
        /// Tries family instances, then floors, then walls, and returns the first hit; levels and
        /// other categories are not searched, so their ids give null. Each try scans its whole type
        /// again, so a wall costs three full scans.
        /// </summary>
        public Element FindElementByUniqueId(REX.ModelSynch.UniqueId e)
        {
            Element obj;
            obj = FindFamilyInstance(e);
            if (obj != null) return obj;
            obj = FindFloor(e);
            if (obj != null) return obj;
            obj = FindWall(e);
            if (obj != null) return obj;
            return null;
        }

        #region XYZ & Line/Curve
        /// <summary>
        /// Finds the point of the arc halfway along it, by picking the point on the full circle
        /// that lies in the direction of the chord's perpendicular bisector. For a half circle from
        /// (1,0,0) to (-1,0,0) with center at the origin and normal +Z, the chord midpoint is the
        /// center, so the cross product (-2,0,0)x(0,0,1)=(0,2,0) gives the direction, and the
        /// candidates are (0,1,0) and (0,-1,0).
        /// </summary>
        public static XYZ GetArcApex(Arc arc)
        {
            XYZ center = arc.Center;
            XYZ arcStart = arc.get_EndPoint(0);
            XYZ arcEnd = arc.get_EndPoint(1);
            XYZ axis = arc.Normal;
            XYZ t = (arcStart + arcEnd) / 2;
            XYZ midPoint = new XYZ(t.X, t.Y, t.Z);
            XYZ XDir = new XYZ();
            // When the chord midpoint lies within 10% of the radius of the center, as for arcs
            // near a half circle, the direction from center to midpoint is too short to trust, so
            // the chord crossed with the normal gives the bisector direction instead.
            if (midPoint.DistanceTo(center) < (arc.Radius * 0.1))
            {
                XYZ dif = new XYZ(arcEnd.X - arcStart.X, arcEnd.Y - arcStart.Y, arcEnd.Z - arcStart.Z);
                XDir = dif.CrossProduct(axis);
            }
            else
            {
                XDir = new XYZ(midPoint.X - center.X, midPoint.Y - center.Y, midPoint.Z - center.Z);
            }
            XDir = XDir.Normalize();
            
            t = center + XDir * arc.Radius;
            XYZ end1 = new XYZ(t.X, t.Y, t.Z);

            t = center - XDir * arc.Radius;
            XYZ end2 = new XYZ(t.X, t.Y, t.Z);

            // The two candidates sit on opposite ends of the diameter along XDir; the one nearer
            // the bounded arc, ideally at distance 0, is the one the arc passes through.
            if (arc.Distance(end1) < arc.Distance(end2))
            {
                return end1;
            }
            return end2;
        }

        /// <summary>
        /// Replaces the element's location curve with a bound line from p1 to p2. It returns false
        /// without changes when the element is not located by a curve or its location is read-only,
        /// and false when building or assigning the line throws, for example for points too close
        /// together.
        /// </summary>
        public bool TrySetLocationLine(Element element, XYZ p1, XYZ p2)
        {
            LocationCurve lc = element.Location as LocationCurve;
            if (lc != null && !lc.IsReadOnly)
            {
                try
                {
                    Autodesk.Revit.DB.Line l = app.Create.NewLineBound(p1, p2);
                    lc.Curve = l;
                    return true;
                }
                catch (Exception)
                { }
            }
            return false;
        }


        /// <summary>
        /// Returns a bound line between the points, or null when the application refuses to build
        /// it.
        /// </summary>
        public Curve CreateLine(XYZ p1, XYZ p2)
        {
            try
            {
                Autodesk.Revit.DB.Line l = app.Create.NewLineBound(p1, p2);
                return l;
            }
            catch (Exception)
            { }

            return null;
        }
        public Curve GetNullCurve()
        {
            return null;
        }
        /// <summary>
        /// Replaces the element's location curve with an arc through the three points as given to
        /// NewArc. It returns false when the location is not an editable LocationCurve or when
        /// building or assigning the arc throws.
        /// </summary>
        public bool TrySetLocationArc(Element element, XYZ p1, XYZ p2, XYZ p3)
        {
            LocationCurve locationCurve = element.Location as LocationCurve;
            if (locationCurve != null && !locationCurve.IsReadOnly)
            {
                try
                {
                    Arc acr = app.Create.NewArc(p1, p2, p3);
                    locationCurve.Curve = acr;
                    return true;
                }
                catch (Exception)
                { }
            }
            return false;
        }
        #endregion
        #region Floor/Wall Type 생성

        /// <summary>
        /// Only Structure and StructuralDeck layers count as structural; every other function,
        /// including any not listed here, counts as non-structural. This flag is the key that the
        /// type matching below compares layer by layer.
        /// </summary>
        public bool IsStructured(CompoundStructureLayer layer)
        {
            switch (layer.Function)
            {
                case CompoundStructureLayerFunction.Insulation: return false;
                case CompoundStructureLayerFunction.AirInsulation: return false;
                case CompoundStructureLayerFunction.Membrane: return false;
                case CompoundStructureLayerFunction.Finish1: return false;
                case CompoundStructureLayerFunction.Finish2: return false;  //외장마감
                case CompoundStructureLayerFunction.Structure: return true; //구조체
                case CompoundStructureLayerFunction.Substrate: return false;
                case CompoundStructureLayerFunction.StructuralDeck: return true;
            }
            return false;
        }

        /// <summary>
        /// Tessellates every edge of every solid in the floor geometry and reports the floor as
        /// sloped when some segment rises more than 1e-5 while also moving more than 1e-5 in X or
        /// Y. Purely vertical segments, such as the side edges of a flat slab, rise with no plan
        /// movement and so do not count.
        /// </summary>
        public bool IsSlopedFloor(Floor floor)
        {
            Options op = commandData.Application.Application.Create.NewGeometryOptions();
            op.ComputeReferences = true;

            GeometryElement floorGeom = floor.get_Geometry(op);
            List<List<XYZ>> pointLists = new List<List<XYZ>>();

            foreach (GeometryObject obj in floorGeom.Objects)
            {
                if (obj is Solid)
                {
                    Solid s = obj as Solid;
                    foreach (Edge edge in s.Edges)
                    {
                        IList<XYZ> pnts = edge.Tessellate();
                        List<XYZ> pnts2 = new List<XYZ>(pnts);
                        pointLists.Add(pnts2);
                    }
                }
            }

            int n1 = pointLists.Count;
            // ret stays true while every segment is either level or vertical; it is cleared by the
            // first inclined segment and the result is its negation.
            bool ret = true;
            double dx_lim = 0.000010;
            for (int i = 0; i < n1; i++)
            {
                List<XYZ> pnts = pointLists[i];
                int n2 = pnts.Count;
                for (int j = 0; j < n2 - 1; j++)
                {
                    XYZ p1 = pnts[j];
                    XYZ p2 = pnts[j + 1];
                    double z1 = p1.Z;
                    double z2 = p2.Z;

                    if (Math.Abs( (z2 - z1)) > dx_lim)
                    {
                        double x1 = p1.X;
                        double x2 = p2.X;

                        double y1 = p1.Y;
                        double y2 = p2.Y;

                        if (Math.Abs(x2 - x1) > dx_lim || Math.Abs(y2 - y1) > dx_lim)
                        {
                            ret = false;
                        }
                    }

                }
            }
            return !ret;
        }

        /// <summary>
        /// Builds a slope arrow for the floor from the first solid of its analytical model, whose
        /// boundary needs at least two segments. It picks three boundary points that span the
        /// plane, derives the plane's uphill or downhill direction, and then slides the arrow onto
        /// the base level. It sets slopeArrow to null when the arrow comes out horizontal.
        /// </summary>
        public void ComputeSlopeArrow(ref RefFloor rf)
        {
            rf.slopeArrow = new DataSlopeArrow();

            DataAnalyticalModelFloor amf = rf.analyticalModel;
            SingleSolid singleFloor = amf.singleFloorArrayList[0];

            // The first corner is the start of segment 0. The second is the segment end farthest
            // from it, seeded with the start of segment 1, so these two points span the longest
            // reach from the first corner.
            SynCurve crv = singleFloor.curveArray.GetSegment(0);
            XYZ pCurveEnd0 = new XYZ(crv.GetEndPoint(0).x, crv.GetEndPoint(0).y, crv.GetEndPoint(0).z);
            
            crv = singleFloor.curveArray.GetSegment(1);
            XYZ pStart = new XYZ(crv.GetEndPoint(0).x, crv.GetEndPoint(0).y, crv.GetEndPoint(0).z);

            double length = pStart.DistanceTo(pCurveEnd0);
            
            for (int i = 1; i < singleFloor.curveArray.Size(); i++)
            {            
                crv = singleFloor.curveArray.GetSegment(i);
                XYZ pCurveEnd = new XYZ(crv.GetEndPoint(1).x, crv.GetEndPoint(1).y, crv.GetEndPoint(1).z);
                double l2 = pCurveEnd.DistanceTo(pCurveEnd0);
                if (l2 > length)
                {
                    pStart = pCurveEnd;
                    length = l2;
                }
            }


            // The third point is the boundary point farthest from the line through the first two,
            // which keeps the three points well apart so the plane normal is stable.
            Autodesk.Revit.DB.Line l = app.Create.NewLine(pCurveEnd0, pStart, true);            
            
            crv = singleFloor.curveArray.GetSegment(0);
            XYZ eCurveEnd0 = new XYZ(crv.GetEndPoint(0).x, crv.GetEndPoint(0).y, crv.GetEndPoint(0).z);
            
            length = l.Distance(eCurveEnd0);

            for (int i = 1; i < singleFloor.curveArray.Size(); i++)
            {
                crv = singleFloor.curveArray.GetSegment(i);
                XYZ eCurveEnd = new XYZ(crv.GetEndPoint(1).x, crv.GetEndPoint(1).y, crv.GetEndPoint(1).z);
                double l2 = l.Distance(eCurveEnd);
                if (l2 > length)
                {
                    eCurveEnd0 = eCurveEnd;
                    length = l2;
                }
            }            
            
            XYZ vec1 = new XYZ(pStart.X - pCurveEnd0.X, pStart.Y - pCurveEnd0.Y, pStart.Z - pCurveEnd0.Z);
            XYZ vec2 = new XYZ(eCurveEnd0.X - pCurveEnd0.X, eCurveEnd0.Y - pCurveEnd0.Y, eCurveEnd0.Z - pCurveEnd0.Z);

            // Normal of the plane through the three points, flipped when needed so it always
            // points up (Z >= 0).
            XYZ normal = vec1.CrossProduct(vec2).Normalize();
            if (normal.Z < 0) normal = normal.Negate();

            XYZ zero = new XYZ(pCurveEnd0.X, pCurveEnd0.Y, pCurveEnd0.Z);

            XYZ planeX;
            XYZ planeY;

            // Two helper points are chosen at the height of the first corner: the plan positions
            // of the second and third points when those differ in height by more than 0.001,
            // otherwise a pair built from the first corner and mixed coordinates. Together with
            // the three plane points they feed REXGeomUtility.PointCrossFlat.
            if (Math.Abs(pStart.Z - eCurveEnd0.Z) > 0.001)
            {
                planeX = new XYZ(pStart.X, pStart.Y, zero.Z);
                planeY = new XYZ(eCurveEnd0.X, eCurveEnd0.Y, zero.Z);
            }
            else
            {
                planeX = new XYZ(pCurveEnd0.X, pCurveEnd0.Y, zero.Z);
                planeY = new XYZ(eCurveEnd0.X, pStart.Y, zero.Z);
            }

            XYZ crosspt = REX.Common.Revit.Geometry.REXGeomUtility.PointCrossFlat(pCurveEnd0, pStart, eCurveEnd0, planeX, planeY);
            XYZ dir = new XYZ(crosspt.X - zero.X, crosspt.Y - zero.Y, crosspt.Z - zero.Z).Normalize();
            // The normal crossed with the direction toward crosspt gives the arrow vector. Its
            // length is the sine of the angle between two unit vectors, so at most 1.
            XYZ vec = normal.CrossProduct(dir);            
            
            rf.slopeArrow = new DataSlopeArrow();
            
            rf.slopeArrow.startPoint = new REXxyz(pCurveEnd0.X, pCurveEnd0.Y, pCurveEnd0.Z);

            pCurveEnd0 = pCurveEnd0 + vec;

            rf.slopeArrow.endPoint = new REXxyz(pCurveEnd0.X, pCurveEnd0.Y, pCurveEnd0.Z);

            // Equal heights at both ends mean the arrow has no slope, and the arrow is discarded.
            if (rf.slopeArrow.startPoint.z == rf.slopeArrow.endPoint.z)
            {
                rf.slopeArrow = null;
                return;
            }

            double el = rf.baseLevel.LevelRef.m_elevation;
            double off = rf.baseLevel.Offset;

            // Three points spanning the horizontal plane at base level elevation plus offset,
            // passed to PointCrossFlat with the two arrow ends. Both ends are then moved by the
            // same vector from the start point to its result, so the arrow keeps its length and
            // direction.
            XYZ x1 = new XYZ(0, 0, el + off);
            XYZ x2 = new XYZ(10, 0, el + off);
            XYZ x3 = new XYZ(0, 10, el + off);
            XYZ v1 = new XYZ(rf.slopeArrow.startPoint.x, rf.slopeArrow.startPoint.y, rf.slopeArrow.startPoint.z);
            XYZ v2 = new XYZ(rf.slopeArrow.endPoint.x, rf.slopeArrow.endPoint.y, rf.slopeArrow.endPoint.z);
            
            XYZ p = REX.Common.Revit.Geometry.REXGeomUtility.PointCrossFlat(x1, x2, x3, v1, v2);
            XYZ v = new XYZ(p.X - rf.slopeArrow.startPoint.x, p.Y - rf.slopeArrow.startPoint.y, p.Z - rf.slopeArrow.startPoint.z);
            REXxyz v0 = new REXxyz(v.X, v.Y, v.Z);
            rf.slopeArrow.startPoint = rf.slopeArrow.startPoint + v0;
            rf.slopeArrow.endPoint = rf.slopeArrow.endPoint + v0;
        }



        #region Floor/Wall 생성
        /// <summary>
        /// Fills ft from the floor's type: its name, its foundation flag, and one DataLayer per
        /// compound layer in Revit's order, holding the thickness converted from API units, the
        /// structural flag, and the material mapped through RVTFC. FindHostObjAttributes later
        /// compares layers by this same index order.
        /// </summary>
        public void ReadFloorType(ref Floor floor, ref DataFloorType ft)
        {
            ft.name = floor.FloorType.Name;
            ft.IsFundation = floor.FloorType.IsFoundationSlab;
            foreach (CompoundStructureLayer sl1 in floor.FloorType.CompoundStructure.Layers)
            {
                bool isStruct = IsStructured(sl1);
                double thickness = rvtUnit.ConvertFromApi(sl1.Thickness);
                DataLayer ddr1 = new DataLayer(thickness, isStruct);

                // A layer without its own material takes the material of the floor's category
                // before mapping.
                Element materialElement = sl1.Material;
                if (materialElement == null)
                    materialElement = floor.Category.Material;
                ddr1.MaterialFT.ft = (REX.ContentGenerator.Families.REXFamilyType_Material)RVTFC.GetFamily(materialElement, REX.ContentGenerator.Families.ECategoryType.Material);

                ft.layerArr.AddLayer(ddr1);
            }


        }
        /// <summary>
        /// Wall counterpart of ReadFloorType without a foundation flag; it reads each layer's
        /// converted thickness, structural flag and material, falling back to the wall category's
        /// material.
        /// </summary>
        public void ReadWallType(ref Wall wall, ref DataWallType wt)
        {
            wt.name = wall.WallType.Name;
            foreach (CompoundStructureLayer sl1 in wall.WallType.CompoundStructure.Layers)
            {
                bool isStruct = IsStructured(sl1);
                double thickness = rvtUnit.ConvertFromApi(sl1.Thickness);
                DataLayer ddr1 = new DataLayer(thickness, isStruct);

                Element materialElement = sl1.Material;
                if (materialElement == null)
                    materialElement = wall.Category.Material;


                ddr1.MaterialFT.ft = (REX.ContentGenerator.Families.REXFamilyType_Material)RVTFC.GetFamily(materialElement, REX.ContentGenerator.Families.ECategoryType.Material);

                wt.layerArr.AddLayer(ddr1);
            }
        }
        #endregion

        #region Floor/Wall 타입생성
        

        /// <summary>
        /// Looks for an existing Revit type equal to ft in name, layer count, thicknesses,
        /// structural flags and materials. Floor types must also match the foundation flag. The
        /// exact runtime type of ft chooses floor or wall types, so any other type of
        /// DataHostObjAttributes, subclasses included, gives null.
        /// </summary>
        public HostObjAttributes FindHostObjAttributes(DataHostObjAttributes ft)
        {
            if (ft.GetType().Equals(typeof(DataFloorType)))
            {
                foreach (HostObjAttributes hoa in (from elem in REXGeomUtility.FilterElements(doc, new Type[] { typeof(FloorType) })
                                                   select elem as HostObjAttributes))
                {
                    if (findHostObjAtutibute(hoa, ft))
                    {                        
                        DataFloorType d1 = ft as DataFloorType;
                        FloorType d2 = hoa as FloorType;

                        if (d1.IsFundation == d2.IsFoundationSlab)
                            return hoa;
                    }                    
                }
            }
            else if (ft.GetType().Equals(typeof(DataWallType)))
            {                
                foreach (HostObjAttributes hoa in (from elem in REXGeomUtility.FilterElements(doc, new Type[] { typeof(WallType) })
                                                   select elem as HostObjAttributes))
                {
                    if (findHostObjAtutibute(hoa, ft))
                    {
                        return hoa;
                    }
                }
            }
            else
                return null;

            return null;
        }

        /// <summary>
        /// Compares layers by index: the names must be equal, the counts equal, each thickness
        /// within 0.001 API units after converting the data value, and the structural flags equal.
        /// When the Revit layer has a material, the data layer's material must map through RVTFC to
        /// a Material of the same name. For example, 0.2 and 0.2005 in API units still match.
        /// </summary>
        private bool findHostObjAtutibute(HostObjAttributes ft, DataHostObjAttributes ft2)
        {
            //이름이 다르면 X
            if (ft.Name != ft2.name) return false;
            //레이어 사이즈가 다르면 X
            if (ft.CompoundStructure.Layers.Size != ft2.layerArr.Size()) return false;

            for (int loop = 0; loop < ft2.layerArr.Size(); loop++)
            {
                DataLayer l1 = ft2.layerArr.GetLayer(loop);
                CompoundStructureLayer l2 = ft.CompoundStructure.Layers[loop];
                
                //Layer 두께 차가 0.001 이상이면 X
                if (Math.Abs(rvtUnit.ConvertToApi(l1.thickness) - l2.Thickness) > 0.001)
                    return false;
                //Layer 구조 함수가 다르면 X
                if (l1.IsStructural != IsStructured(l2)) return false;

                // A Revit layer with no material is not checked for material, so it matches any
                // data material.
                if (l2.Material != null)
                {
                    Element eleMater = RVTFC.GetElement(l1.MaterialFT.ft, REX.ContentGenerator.Families.ECategoryType.Material);
                    Autodesk.Revit.DB.Material mater = eleMater as Material;
                    if (mater == null || l2.Material.Name != mater.Name)
                        return false;
                }
            }
            
            return true;
        }
        /// <summary>
        /// 레이어 구성이 같은 FloorType을 찾아 복제하고 재료와 두께를 적용한다.
        /// </summary>
        public FloorType FindOrCreateFloorType(ref DataFloorType ft2)
        {
            // Uses the first floor type with the same foundation flag, a compound structure, the
            // same layer count and the same structural pattern as a template. It duplicates that
            // type under the cleaned data name, then writes each data layer's material and
            // converted thickness onto the copy's layers. It returns null when no floor type fits.
            bool isFind;
            foreach (FloorType ft1 in (from elem in REXGeomUtility.FilterElements(doc, new Type[] { typeof(FloorType) })
                                       select elem as FloorType))
            {
                isFind = true;
                if (ft1.IsFoundationSlab == ft2.IsFundation)
                {
                    if (ft1.CompoundStructure == null)
                    {
                        continue;
                    }
                    // Only structural flags decide the template; names, thicknesses and materials
                    // of the template do not matter because they are overwritten on the copy.
                    if (ft1.CompoundStructure.Layers.Size == ft2.layerArr.Size())
                    {
                        for (int loop = 0; loop < ft2.layerArr.Size(); loop++)
                        {
                            CompoundStructureLayer csl = ft1.CompoundStructure.Layers[loop];
                            if (IsStructured(csl) != ft2.layerArr.GetLayer(loop).IsStructural)
                                isFind = false;
                        }
                    }
                    else
                    {
                        isFind = false;
                    }
                    if (isFind && ft1 != null)
                    {
                        FloorType newType = null;
                        // The name is made unique against existing floor types before duplicating.
                        if (ft2.name != null)
                            cleanFloorName(ref ft2.name);
                        int loop = 0;

                        // Duplicate is retried at most 100 times; each failure raises loop, and
                        // from the second try on "_" plus the count is appended to ft2.name.
                        while (newType == null & loop < 100)
                        {
                            try
                            {
                                string a1 = ft2.name;
                                if (loop > 0)
                                    ft2.name = ft2.name + "_" + loop.ToString();
                                newType = ft1.Duplicate(a1) as FloorType;
                            }
                            catch
                            {
                                loop++;
                            }

                        }

                        //재료/두께 변경
                        for (int i = 0; i < ft2.layerArr.Size(); i++)
                        {
                            DataLayer layer = ft2.layerArr.GetLayer(i);
                            CompoundStructureLayer csl = newType.CompoundStructure.Layers[i];
                            // A data layer without a material type clears the copy's layer
                            // material instead of keeping the template's.
                            if (layer.MaterialFT.ft != null)
                            {
                                Element eleMater = RVTFC.GetElement(layer.MaterialFT.ft, REX.ContentGenerator.Families.ECategoryType.Material);
                                csl.Material = eleMater as Material;
                            }
                            else
                            {
                                csl.Material = null;
                            }
                            csl.Thickness = rvtUnit.ConvertToApi(layer.thickness);
                        }
                        return newType;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Cleans the name with rvtUnit.CleanRvtName and, while a floor type with that name exists,
        /// appends the digit 1, since loop is never increased: "Slab" becomes "Slab1", then
        /// "Slab11". It always returns true.
        /// </summary>
        private bool cleanFloorName(ref string txt)
        {
            txt = rvtUnit.CleanRvtName(txt);
            int loop = 1;
            while (true)
            {
                if (isFoundFloorType(txt)) txt = txt + loop;
                else return true;
            }
        }
        /// <summary>
        /// True when any floor type in the document has exactly this name, checked by a full scan
        /// of floor types.
        /// </summary>
        private bool isFoundFloorType(string txt)
        {
            foreach (FloorType ft1 in (from elem in REXGeomUtility.FilterElements(doc, new Type[] { typeof(FloorType) })
                                       select elem as FloorType))
            {
                if (txt == ft1.Name) return true;
            }
            return false;
        }


        /// <summary>
        /// 레이어 구성이 같은 WallType을 찾아 복제하고 재료와 두께를 적용한다.
        /// </summary>
        public WallType FindOrCreateWallType(ref DataWallType ft2)
        {
            // Wall counterpart of FindOrCreateFloorType: the template is the first wall type with
            // a compound structure whose layer count and structural flags match. It is duplicated
            // under a unique name and its layers get the data materials and converted thicknesses;
            // the result is null when no wall type fits.
            bool isFind;
            foreach (WallType ft1 in (from elem in REXGeomUtility.FilterElements(doc, new Type[] { typeof(WallType) })
                                      select elem as WallType))
            {
                isFind = true;                
                if (ft1.CompoundStructure == null) {  continue; }
                if (ft1.CompoundStructure.Layers.Size == ft2.layerArr.Size())
                {
                    for (int loop = 0; loop < ft2.layerArr.Size(); loop++)
                    {
                        CompoundStructureLayer csl = ft1.CompoundStructure.Layers[loop];
                        if (IsStructured(csl) != ft2.layerArr.GetLayer(loop).IsStructural)
                            isFind = false;
                    }
                }
                else
                {
                    isFind = false;
                }
                if (isFind && ft1 != null)
                {
                    WallType newType = null;
                    if (ft2.name != null)
                        cleanWalltName(ref ft2.name);
                    int loop = 0;

                    // Retries Duplicate at most 100 times, suffixing ft2.name with "_" and the
                    // retry count after each failure.
                    while (newType == null & loop < 100)
                    {
                        try
                        {
                            if (loop > 0)
                                ft2.name = ft2.name + "_" + loop.ToString();

                            newType = ft1.Duplicate(ft2.name) as WallType;
                        }
                        catch
                        {
                            loop++;
                        }

                    }

                    //재료/두께 변경
                    for (int i = 0; i < ft2.layerArr.Size(); i++)
                    {
                        DataLayer layer = ft2.layerArr.GetLayer(i);
                        CompoundStructureLayer csl = newType.CompoundStructure.Layers[i];
                        // A null material type clears the layer's material on the copy rather than
                        // keeping the template's.
                        if (layer.MaterialFT.ft != null)
                        {
                            Element eleMater = RVTFC.GetElement(layer.MaterialFT.ft, REX.ContentGenerator.Families.ECategoryType.Material);
                            csl.Material = eleMater as Material;
                        }
                        else
                        {
                            csl.Material = null;
                        }
                        csl.Thickness = rvtUnit.ConvertToApi(layer.thickness);
                    }
                    return newType;

                }
            }
            return null;
        }

        #region 타입생성 보조함수
        /// <summary>
        /// Cleans the name and appends the digit 1 while a wall type with that name exists, for
        /// example "Wall" to "Wall1" to "Wall11". It always returns true.
        /// </summary>
        private bool cleanWalltName(ref string txt)
        {
            txt = rvtUnit.CleanRvtName(txt);
            int loop = 1;
            while (true)
            {
                if (isFoundWalltType(txt)) txt = txt + loop;
                else return true;
            }
        }
        /// <summary>
        /// True when any wall type in the document has exactly this name.
        /// </summary>
        private bool isFoundWalltType(string txt)
        {
            foreach (WallType ft1 in (from elem in REXGeomUtility.FilterElements(doc, new Type[] { typeof(WallType) })
                                      select elem as WallType))
            {
                if (txt == ft1.Name) return true;
            }
            return false;
        }
        #endregion

        #endregion

        public void SetInstancePlacement(ref FamilyInstance fi, REX.Common.Geometry.REXxyz transform)
        {
        }

        #endregion        
    }
}
