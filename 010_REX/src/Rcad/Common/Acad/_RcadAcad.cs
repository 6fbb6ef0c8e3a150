/*
 * Builds drawing entities in a model space reached through the RBCTCOMSERVERLib AutoCAD
 * interfaces. RCADAcadDraw is a factory: each overload stores its geometry in a new entity object
 * and fills in the area name from rcSys.Trash when none is given. Nothing reaches the drawing
 * until that entity's Draw runs. RCADAcadEntity and RCADAcadEntityMultiple share the system
 * reference, model space, area name, drawn flag and a lazily cached boundary, for one object ID or
 * a list of IDs. RCADCircle.Draw adds the circle, styles it, records its ID, caches its boundary
 * and registers the ID with rcSys.Trash under its area.
 */
using System;
using System.Text;
using System.Collections;
using RBCTCOMSERVERLib;

namespace Rcad.Common.Acad
{
    public class RCADAcadDraw
    {
        private RCADSystem rcSys;
        private IRbctAcadModelSpace Model;

        //------------
        //CONSTRUCTOR
        //------------
        public RCADAcadDraw(RCADSystem _sys)
        {
            rcSys = _sys;
            Model = ((IRbctAutoCAD)rcSys.ObjAcad).ActiveDocument.ModelSpace;

            // Each of the two ISO line types is loaded from acad.lin only when the drawing lacks
            // it. Any exception from the check or the load is caught and ignored, so construction
            // never fails here.
            try
            {
                if (!IsLineTypeLoaded(ELineType.ACAD_ISO10W100))
                    rcSys.ThisDrawing.LineTypes.Load(ELineType.ACAD_ISO10W100.ToString(), "acad.lin");

                if (!IsLineTypeLoaded(ELineType.ACAD_ISO03W100))
                    rcSys.ThisDrawing.LineTypes.Load(ELineType.ACAD_ISO03W100.ToString(), "acad.lin");
            }
            catch { }
            finally { }
        }

        //-------
        //PRIVATE
        //-------
        private bool IsLineTypeLoaded(ELineType _line)
        {
            // LineTypes is indexed from 1 to Count inclusive. The name must equal the enum
            // member's text exactly, with case counting.
            for (int i = 1; i <= rcSys.ThisDrawing.LineTypes.Count; i++)
                if (rcSys.ThisDrawing.LineTypes[i].name ==
                    _line.ToString()) return true;

            return false;
        }

        //------
        //PUBLIC
        //------
        public RCADPolyline Polyline(RCADPointArray _points)
        {
            // Overloads without an area use the area name from rcSys.Trash.GetDefaultAreaName(). The entity
            // is only built here; it is drawn by a separate call to Draw.
            return Polyline(_points, rcSys.Trash.GetDefaultAreaName());
        }
        public RCADPolyline Polyline(RCADPointArray _points, string _area)
        {
            return new RCADPolyline(rcSys, _area, _points);
        }

        public RCADPolyline Polyline(RCADPointArray _points, ELineType _line)
        {
            return Polyline(_points, _line, rcSys.Trash.GetDefaultAreaName());
        }
        public RCADPolyline Polyline(RCADPointArray _points, ELineType _line, string _area)
        {
            return new RCADPolyline(rcSys, _area, _points, _line);
        }

        public RCADCircle Circle(RCADPoint _center, double _radius)
        {
            return Circle(_center, _radius, rcSys.Trash.GetDefaultAreaName());
        }
        public RCADCircle Circle(RCADPoint _center, double _radius, string _area)
        {
            return new RCADCircle(rcSys, _area, _center, _radius);
        }

        public RCADDimension Dimension(SortedList param)
        {
            return Dimension(param, rcSys.Trash.GetDefaultAreaName());
        }
        public RCADDimension Dimension(SortedList param, string _area)
        {
            return new RCADDimension(rcSys, _area, param);
        }

        public RCADText Text(SortedList param)
        {
            return Text(param, rcSys.Trash.GetDefaultAreaName());
        }
        public RCADText Text(SortedList param, string _area)
        {
            return new RCADText(rcSys, _area, param);
        }

        public RCADHatch Hatch(RCADPointArray points)
        {
            return Hatch(points, rcSys.Trash.GetDefaultAreaName());
        }
        public RCADHatch Hatch(RCADPointArray points, string area)
        {
            // Without a scale argument, this overload passes 0 as the scale to RCADHatch.
            return new RCADHatch(rcSys, area, points, 0);
        }

        public RCADHatch Hatch(RCADPointArray points, double scale)
        {
            return Hatch(points, scale, rcSys.Trash.GetDefaultAreaName());
        }
        public RCADHatch Hatch(RCADPointArray points, double scale, string area)
        {
            return new RCADHatch(rcSys, area, points, scale);
        }

        public RCADZigZag ZigZag(RCADPointArray points, double ziglen)
        {
            return ZigZag(points, ziglen, rcSys.Trash.GetDefaultAreaName());
        }
        public RCADZigZag ZigZag(RCADPointArray points, double ziglen, string area)
        {
            return new RCADZigZag(rcSys, area, points, ziglen);
        }

        public RCADLeanConcrete LeanConcrete(RCADPointArray points, double thick)
        {
            return LeanConcrete(points, thick, rcSys.Trash.GetDefaultAreaName());
        }
        public RCADLeanConcrete LeanConcrete(RCADPointArray points, double thick, string area)
        {
            return new RCADLeanConcrete(rcSys, area, points, thick);
        }
    }

    /// <summary>
    /// Base for entities backed by one drawing object. objID stays 0 until a subclass's Draw stores
    /// the new object's ID, and the boundary methods depend on that.
    /// </summary>
    public abstract class RCADAcadEntity
    {
        protected RCADSystem rcSys;
        protected IRbctAcadModelSpace Model;

        protected string sAreaName;
        protected long objID;
        /// <summary>
        /// Cached result of rcSys.Tool.Boundary; it stays null until SetBoundary runs.
        /// </summary>
        protected RCADBoundary objBound;

        protected bool bIsDrawn;

        protected RCADAcadEntity(RCADSystem _sys, string _sAreaName)
        {
            rcSys = _sys;
            Model = ((IRbctAutoCAD)rcSys.ObjAcad).ActiveDocument.ModelSpace;
            sAreaName = _sAreaName;
            bIsDrawn = false;
        }

        //Polymorphism attributes
        internal abstract long Draw();

        //Public attributes
        public long ID { get { return objID; } }
        public bool IsDrawn { get { return bIsDrawn; } }

        //Internal attributes
        protected internal void SetBoundary()
        {
            // An ID of 0 means nothing was drawn, so asking for a boundary before Draw throws
            // instead of querying the tool.
            if (0 == ID) throw new Exception(RCADTXT.ErrorPrefix() +
                RCADTXT.ObjectNotDrawn());
            objBound = rcSys.Tool.Boundary(ID);
        }
        internal RCADBoundary GetBoundary()
        {
            // The first call computes and caches the boundary. Later calls return the cached value
            // without querying again.
            if (null == objBound) SetBoundary();
            return objBound;
        }
        internal double GetWidth()
        {
            // The size getters never compute a boundary themselves: with none cached they return
            // 0. They report a real size only after SetBoundary has run, as it does inside
            // RCADCircle.Draw.
            if (null == objBound) return 0;
            return GetBoundary().LenX;
        }
        internal double GetHeight()
        {
            if (null == objBound) return 0;
            return GetBoundary().LenY;
        }
        internal double GetDepth()
        {
            if (null == objBound) return 0;
            return GetBoundary().LenZ;
        }
    }

    /// <summary>
    /// Same pattern as RCADAcadEntity, for entities made of several drawing objects, with the IDs
    /// kept in an ArrayList of longs.
    /// </summary>
    public abstract class RCADAcadEntityMultiple
    {
        protected RCADSystem rcSys;
        protected IRbctAcadModelSpace Model;

        protected string sAreaName;
        protected ArrayList objID;
        protected RCADBoundary objBound;

        protected bool bIsDrawn;

        protected RCADAcadEntityMultiple(RCADSystem _sys, string _sAreaName)
        {
            rcSys = _sys;
            Model = ((IRbctAutoCAD)rcSys.ObjAcad).ActiveDocument.ModelSpace;
            sAreaName = _sAreaName;
            objID = new ArrayList();
            bIsDrawn = false;
        }

        //Polymorphism attributes
        internal abstract long[] Draw();

        //Public attributes
        public long[] ID { get { return (long[])objID.ToArray(typeof(long)); } }
        public bool IsDrawn { get { return bIsDrawn; } }

        //Internal attributes
        protected internal void SetBoundary()
        {
            // With no IDs stored, this returns without setting objBound, so GetBoundary then
            // returns null instead of throwing as the single-object version does.
            if (0 == objID.Count) return;
            // ID builds a new long[] from the list on each call. ToArray(typeof(long)) needs every
            // stored element to be a long.
            objBound = rcSys.Tool.Boundary(ID);
        }
        internal RCADBoundary GetBoundary()
        {
            if (null == objBound) SetBoundary();
            return objBound;
        }
        internal double GetWidth()
        {
            if (null == objBound) return 0;
            return GetBoundary().LenX;
        }
        internal double GetHeight()
        {
            if (null == objBound) return 0;
            return GetBoundary().LenY;
        }
        internal double GetDepth()
        {
            if (null == objBound) return 0;
            return GetBoundary().LenZ;
        }
    }

    public class RCADCircle : RCADAcadEntity
    {
        private RCADPoint point;
        private double radius;

        //------------
        //CONSTRUCTOR
        //------------
        internal RCADCircle(RCADSystem _sys, string _sAreaName,
            RCADPoint _point, double _radius)
            : base(_sys, _sAreaName)
        {
            point = new RCADPoint(_point);
            radius = _radius;
        }

        internal override long Draw()
        {
            try
            {
                // Center and radius go through rcSys.Pref.Convert before AddCircle. A null result
                // returns 0 with no state changed.
                IRbctAcadCircle objA = Model.AddCircle(rcSys.Pref.Convert(
                    point).ToArray(), rcSys.Pref.Convert(radius));
                if (null == objA) return 0;
                // Colour and line type follow the RCAD shape layer; the line type scale comes from
                // the preferences.
                objA.Layer = rcSys.RBCTService.GetLayerName(ERbctRCADLayerType.ERBCT_LAYER_TYPE_RCADSHAPE);
                objA.Color = ERbctAcadColor.acByLayer;
                objA.Linetype = "ByLayer";
                objA.LinetypeScale = rcSys.Pref.RBCR.LineScale;
                objA.Update();
                // Order matters: objID is set before SetBoundary, which throws while ID is 0. It
                // is also set before the ID is registered with rcSys.Trash under this entity's
                // area.
                objID = objA.ObjectID;
                bIsDrawn = true;
                SetBoundary();
                rcSys.Trash.AddAcadObject(sAreaName, ID, EAcadObjectType.CIRCLE);
                return ID;
            }
            catch
            {
                // Any exception yields 0, the same result as a null circle, so the return value
                // cannot tell the two apart.
                return 0;
            }
        }

        //----------
        //PROPERTIES
        //----------
        public RCADPoint Center
        {
            get
            {
                return point;
            }
        }

        public double Radius
        {
            get
            {
                return radius;
            }
        }
    }
}
