/*
 * Builds a wall's elevation profile in a wall-local frame: the outline of one vertical side face
 * plus its doors, windows and openings as polygons. The constructor runs Initialize, and its order
 * matters. SetFace picks the face that fixes TransObj, every later step converts points through
 * TransObj, SetShapeParts must fill ShapeParts before CombineShapeParts merges them into Shape,
 * and AddDoorOpenings reads Shape before CombineOpenings merges overlapping openings.
 * TransformToGCS and TransformToLCS then move the whole profile between frames in place, so calls
 * to them should alternate. Revit elements are read from the active document of the
 * ExternalCommandData passed in.
 */
using System;
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Autodesk.Revit.Exceptions;
using Autodesk.Revit.UI;
using REX.Common.Geometry;
using REX.Common.Math;

namespace REX.Common.Revit.Geometry
{
    public class REXWallAdvanced
    {
        public Wall Wall { get; private set; }
        public PlanarFace Face { get; private set; }
        /// <summary>
        /// The local frame has X along the location line and Z up. Both transform methods use
        /// whatever TransObj holds at call time.
        /// </summary>
        public TransformRvt TransObj { get; set; }
        public REXWallAdvancedAlignment Alignment { get; private set; }
        public REXShapeAdvanced Shape { get; private set; }
        public List<REXShapeAdvanced> ShapeParts { get; private set; }
        public List<REXOpeningAdvanced> Openings { get; private set; }
        /// <summary>
        /// These are the endpoints of the location curve, and they give the wall direction to
        /// SetFace and SetTransObj.
        /// </summary>
        private XYZ end0;
        private XYZ end1;

        private ExternalCommandData m_commandData;
        public REXWallAdvanced(ExternalCommandData command, Wall wall):this(command, wall, REXWallAdvancedAlignment.FRONT) { }
        /// <summary>
        /// All Revit queries run here, so a REXException thrown by SetFace comes out of the
        /// constructor.
        /// </summary>
        public REXWallAdvanced(ExternalCommandData command, Wall wall, REXWallAdvancedAlignment alignment)
        {
            m_commandData = command;
            Wall = wall;
            Alignment = alignment;
            Shape = null;
            ShapeParts = new List<REXShapeAdvanced>();
            Openings = new List<REXOpeningAdvanced>();
            Initialize();
        }


        /// <summary>
        /// Converts Shape, each part and each opening's shape with the same TransObj.
        /// </summary>
        public void TransformToGCS()
        {
            Shape.TransformToGCS(TransObj);
            for (int i = 0; i < ShapeParts.Count; i++)
            {
                ShapeParts[i].TransformToGCS(TransObj);
            }
            for (int i = 0; i < Openings.Count; i++)
            {
                Openings[i].Shape.TransformToGCS(TransObj);
            }
        }
        public void TransformToLCS()
        {
            Shape.TransformToLCS(TransObj);
            for (int i = 0; i < ShapeParts.Count; i++)
            {
                ShapeParts[i].TransformToLCS(TransObj);
            }
            for (int i = 0; i < Openings.Count; i++)
            {
                Openings[i].Shape.TransformToLCS(TransObj);
            }
        }


        #region Methods called by constructor
        /// <summary>
        /// SetFace must come before SetTransObj because the frame origin starts at the chosen face.
        /// The opening and shape steps need the finished frame.
        /// </summary>
        protected void Initialize()
        {
            SetFace();
            SetTransObj();
            AddOSTOpenings();
            SetShapeParts();
            CombineShapeParts();
            AddDoorOpenings();
            CombineOpenings();
        }
        /// <summary>
        /// Keeps planar faces whose normal is horizontal and perpendicular to the wall direction,
        /// which are the wall's side faces. Among them it picks the face whose origin projects
        /// least onto getFaceDir. It throws when the location is not a curve or no such face
        /// exists.
        /// </summary>
        protected void SetFace()
        {
            LocationCurve wallLocation = Wall.Location as LocationCurve;
            if (wallLocation == null)
            {
                throw new REXException("Cannot find Location Curve");
            }
            end0 = wallLocation.Curve.get_EndPoint(0);
            end1 = wallLocation.Curve.get_EndPoint(1);
            XYZ getLineDir = (end1 - end0).Normalize();
            // Z crossed with the line direction gives the horizontal perpendicular to its left; a
            // direction of (1,0,0) gives (0,1,0). BACK uses the opposite side.
            XYZ getFaceDir = XYZ.BasisZ.CrossProduct(getLineDir).Normalize();
            if (Alignment == REXWallAdvancedAlignment.BACK) getFaceDir = -getFaceDir;//进面
            double z_val = double.MaxValue;//寻找沿进面方向有无最小高程面
            Options geomOptions = new Options();
            geomOptions.DetailLevel = DetailLevels.Fine;
            geomOptions.ComputeReferences = true;
            var geomElem = Wall.get_Geometry(geomOptions);
            bool exist = false;
            foreach (GeometryObject geomObj in geomElem.Objects)
            {
                Solid solid = geomObj as Solid;
                if (solid != null)
                {
                    foreach (Face geomFace in solid.Faces)
                    {
                        PlanarFace geomPlaneFace = geomFace as PlanarFace;
                        if (geomPlaneFace != null && geomPlaneFace.Normal.Z.IsZero())//找到法向与z轴垂直的面
                        {
                            double proj = REXGeomUtility.DotProduct(geomPlaneFace.Normal, getLineDir);
                            if (proj.IsZero())//若面法向与线方向垂直
                            {
                                double dotpd = REXGeomUtility.DotProduct(geomPlaneFace.Origin, getFaceDir);
                                // With getFaceDir (0,1,0) and side faces at y = 0 and y = 0.5, the
                                // face at y = 0 is kept.
                                if (!exist || z_val > dotpd)
                                {
                                    exist = true;
                                    Face = geomPlaneFace;
                                    z_val = dotpd;
                                }
                            }
                        }
                    }
                    // Solids after the first one that yields a matching face are not examined.
                    if (exist) break;
                }
            }
            if (Face == null)
            {
                throw new REXException("Cannot find Planar Face orthogonal to Location Line");
            }
        }
        /// <summary>
        /// The origin is first placed at the face origin. All tessellated face points are then
        /// converted to local coordinates, and the origin is moved to (min X, 0, min Z). For
        /// example, a face spanning local X -2..8 and Z 1..4 ends up spanning X 0..10 and Z 0..3,
        /// so the face bottom sits at Z = 0, which AddDoorOpenings depends on.
        /// </summary>
        protected void SetTransObj()
        {
            TransObj = new TransformRvt();//GCS=>LCS
            TransObj.Origin = new XYZ(Face.Origin.X, Face.Origin.Y, Face.Origin.Z);
            TransObj.BasisZ = XYZ.BasisZ;
            TransObj.BasisX = (end1 - end0).Normalize();
            // BasisY is Z crossed with the wall direction, which is parallel to the chosen face
            // normal, so the face's points have local Y near 0.
            TransObj.BasisY = XYZ.BasisZ.CrossProduct(TransObj.BasisX).Normalize();
            double[] min_val = { double.MaxValue, 0, double.MaxValue };
            foreach (EdgeArray ea in Face.EdgeLoops)
            {
                foreach (Edge ele in ea)
                {
                    var pts = REXGeomUtility.TransformManyPt2Local(ele.Tessellate(), TransObj);
                    foreach (XYZ ptLocal in pts)
                    {
                        if (ptLocal.Z < min_val[2]) min_val[2] = ptLocal.Z;
                        if (ptLocal.X < min_val[0]) min_val[0] = ptLocal.X;
                    }
                }
            }
            TransObj.Origin = REXRevitClassExtensions.getXYZ(min_val).TransformSinglePt2Global(TransObj);
        }
        /// <summary>
        /// Collects door and window FamilyInstances and Opening elements from the whole document,
        /// then keeps only those hosted by this wall. Each one becomes a four-point rectangle in
        /// the local XZ plane with Y set to 0.
        /// </summary>
        protected void AddOSTOpenings()//加入建筑构件+结构构件+墙体开洞
        {
            UIApplication uiApp = m_commandData.Application;
            Document doc = uiApp.ActiveUIDocument.Document;
            // 定义构件类别过滤器
            ElementCategoryFilter categoryFilter1 = new ElementCategoryFilter(BuiltInCategory.OST_Doors);
            ElementCategoryFilter categoryFilter2 = new ElementCategoryFilter(BuiltInCategory.OST_Windows);
            LogicalOrFilter categoryFilter = new LogicalOrFilter(categoryFilter1, categoryFilter2);
            // 定义构件类型过滤器
            ElementClassFilter familyInstFilter = new ElementClassFilter(typeof(FamilyInstance));
            LogicalAndFilter familyInstCategoryFilter = new LogicalAndFilter(familyInstFilter, categoryFilter);
            ElementClassFilter wallHostFilter = new ElementClassFilter(typeof(Opening));
            // 定义过滤器：结合构件类别过滤器和类型过滤器
            FilteredElementCollector collector = new FilteredElementCollector(doc);
            collector.WherePasses(new LogicalOrFilter(familyInstCategoryFilter, wallHostFilter));//WallHosts and FamilyInstanceCategory
            IList<Element> elements = collector.ToElements();
            foreach (Element ele in elements)
            {
                XYZArray localRect = new XYZArray();
                //自构件类型
                REXOpeningAdvancedType type = REXOpeningAdvancedType.HOLE;
                //自FamilyInstance
                FamilyInstance fi = ele as FamilyInstance;
                if (fi == null)
                {
                    //自Opening
                    Opening op = ele as Opening;
                    if (op == null) continue;
                    // Hosts are matched by comparing element id integers.
                    if (op.Host == null || op.Host.Id.IntegerValue != Wall.Id.IntegerValue || op.BoundaryRect == null) continue;
                    type = REXOpeningAdvancedType.OPENING;
                    localRect = op.BoundaryRect.TransformManyPt2Local(TransObj);
                }
                else
                {
                    if (fi.Host == null || fi.Host.Id.IntegerValue != Wall.Id.IntegerValue) continue;
                    LocationPoint pt = fi.Location as LocationPoint;
                    if (pt == null) continue;
                    FamilySymbol symbol = fi.Symbol;
                    double width = 0, height = 0;
                    // Categories other than windows and doors reach default, whose continue moves
                    // on to the next element.
                    switch ((BuiltInCategory)symbol.Category.Id.IntegerValue)
                    {
                        case BuiltInCategory.OST_Windows:
                            type = REXOpeningAdvancedType.WINDOW;
                            width = symbol.get_Parameter(BuiltInParameter.WINDOW_WIDTH).AsDouble();
                            height = symbol.get_Parameter(BuiltInParameter.WINDOW_HEIGHT).AsDouble();
                            //构件LCS转墙体LCS
                            XYZ pt_localtrans = pt.Point.TransformSinglePt2Local(TransObj);
                            // The width is centred on the location point's X and the height starts
                            // at its Z. For width 3 and height 4 at local (10, y, 2), the corners
                            // are (8.5,0,2) and (11.5,0,6).
                            XYZ lt = new XYZ(pt_localtrans.X - 0.5 * width, 0, pt_localtrans.Z);
                            XYZ rb = new XYZ(pt_localtrans.X + 0.5 * width, 0, pt_localtrans.Z + height);
                            localRect.Append(lt);
                            localRect.Append(rb);
                            break;
                        case BuiltInCategory.OST_Doors:
                            type = REXOpeningAdvancedType.DOOR;
                            width = symbol.get_Parameter(BuiltInParameter.WINDOW_WIDTH).AsDouble();
                            height = symbol.get_Parameter(BuiltInParameter.WINDOW_HEIGHT).AsDouble();
                            //构件LCS转墙体LCS
                            XYZ pt_localtrans1 = pt.Point.TransformSinglePt2Local(TransObj);
                            XYZ lb = new XYZ(pt_localtrans1.X - 0.5 * width, 0, pt_localtrans1.Z);
                            XYZ rt = new XYZ(pt_localtrans1.X + 0.5 * width, 0, pt_localtrans1.Z + height);
                            localRect.Append(lb);
                            localRect.Append(rt);
                            break;
                        default:
                            continue;
                    }
                }
                // The corners are expanded in the order (x0,z0), (x1,z0), (x1,z1), (x0,z1). The
                // example above gives (8.5,2), (11.5,2), (11.5,6), (8.5,6).
                List<XYZ> rpLocal = new List<XYZ>();
                rpLocal.Add(new XYZ(localRect[0].X, 0, localRect[0].Z));
                rpLocal.Add(new XYZ(localRect[1].X, 0, localRect[0].Z));
                rpLocal.Add(new XYZ(localRect[1].X, 0, localRect[1].Z));
                rpLocal.Add(new XYZ(localRect[0].X, 0, localRect[1].Z));
                REXOpeningAdvanced opening = new REXOpeningAdvanced(rpLocal, type);
                Openings.Add(opening);
            }
        }
        /// <summary>
        /// Appends a HOLE opening unless Openings.Exists(opening) returns true.
        /// </summary>
        protected void AddHoleOpening(List<XYZ> hole)
        {
            REXOpeningAdvanced opening = new REXOpeningAdvanced(hole, REXOpeningAdvancedType.HOLE);
            if (!Openings.Exists(opening))
                Openings.Add(opening);

        }
        /// <summary>
        /// shapeLocal collects the raw Revit points for the duplicate test, and shapeWorld collects
        /// the same points converted to the local frame. Loops contained in another loop become
        /// holes, and the rest become ShapeParts.
        /// </summary>
        protected void SetShapeParts()//设置墙面所含Shapes天空地墙门洞=>ShapesParts洞中洞
        {
            List<List<XYZ>> shapesWorld = new List<List<XYZ>>();
            foreach (EdgeArray ea in Face.EdgeLoops)
            {
                List<XYZ> shapeLocal = new List<XYZ>(), shapeWorld = new List<XYZ>();
                foreach (Edge ge in ea)
                {
                    var ptWorlds = ge.Tessellate();
                    // Only even-indexed tessellation points are taken. Revit tessellates a
                    // straight line into its two endpoints, so only the start point is taken from
                    // such an edge.
                    for (int i = 0; i < ptWorlds.Count; i += 2)
                    {
                        XYZ ptWorld = ptWorlds[i];
                        // A point is skipped in both lists together, so the two lists stay
                        // index-aligned.
                        if(!shapeLocal.IsHeadOrTail(ptWorld)) {
                            shapeLocal.Add(ptWorld);
                            shapeWorld.Add(ptWorld.TransformSinglePt2Local(TransObj));
                        }
                    }
                }
                shapesWorld.Add(shapeWorld);
            }
            int num = shapesWorld.Count;
            bool[] hasContainParentMark = new bool[num];//某Ring是否包含在父Ring内，如是，该Ring不应添加（Shape中为空）
                                                              //首先，进行Ring的包含关系判断
            for (int i = 0; i < num; i++)
            {
                var parentList = shapesWorld[i];
                for (int j = i + 1; j < num; j++)
                {
                    var childList = shapesWorld[j];
                    //一般来说，无包含关系
                    if (!hasContainParentMark[j] && parentList.Contains(childList))
                    {
                        hasContainParentMark[j] = true;
                        continue;
                    }
                    if (!hasContainParentMark[i] && childList.Contains(parentList))
                    {
                        hasContainParentMark[i] = true;
                    }
                }
            }
            //添加
            for (int i = 0; i < num; i++)
            {
                if (hasContainParentMark[i])
                {//hole
                    AddHoleOpening(shapesWorld[i]);
                }
                else
                {//shape
                    ShapeParts.Add(new REXShapeAdvanced(shapesWorld[i]));
                }
            }
        }
        protected void SortShapeParts()
        {
            ShapeParts.Sort(REXShapeAdvanced.CompareByBBox2D());//轮廓包围框升序
        }
        /// <summary>
        /// After sorting left to right, the first two parts are stitched into one loop again and
        /// again until a single loop remains, which is copied into Shape. A single part is copied
        /// as it is, and with no parts Shape stays null.
        /// </summary>
        protected void CombineShapeParts()//天空地
        {
            int cnt = ShapeParts.Count;
            if (cnt == 0) return;//若无Shape，即无墙面位图，无法创建墙面！
            //排序为左-右，左-右
            SortShapeParts();
            // The work happens on a copy, so ShapeParts keeps the separate parts in sorted order.
            List<REXShapeAdvanced> tmpShapeParts = new List<REXShapeAdvanced>(ShapeParts);
            List<XYZ> combine = new List<XYZ>();
            for (; cnt > 1; cnt--)
            {
                combine.Clear();
                REXShapeAdvanced left = tmpShapeParts[0];
                REXShapeAdvanced right = tmpShapeParts[1];
                // For an anticlockwise left part, the merged loop takes left's vertices up to its
                // right-top corner, then walks right from its left-top corner to its left-bottom
                // corner in a direction set by right's winding, then takes left's remaining
                // vertices from its right-bottom corner. The clockwise branch swaps top and
                // bottom.
                if (left.Orientation == REXShapeAdvancedOrientationType.ANTICLOCKWISE)
                {
                    for (int i = 0; i <= left.RightTopConnPntIdx; i++) combine.Add(left.EdgeLoop[i]);
                    int step = right.Orientation == REXShapeAdvancedOrientationType.ANTICLOCKWISE ? +1 : -1;
                    int idx = right.LeftTopConnPntIdx;
                    for (; ; )
                    {
                        combine.Add(right.EdgeLoop[idx]);
                        if (idx == right.LeftBottomConnPntIdx) break;
                        idx += step;
                        // The index wraps at both ends, so the walk can cross the loop's start.
                        if (idx < 0) idx = right.EdgeLoop.Count - 1;
                        else if (idx >= right.EdgeLoop.Count) idx = 0;
                    }
                    // Appends from the right-bottom index to the last vertex; the break on i + 1
                    // >= Count ends it, and an index of 0 appends nothing.
                    for (int i = left.RightBottomConnPntIdx; i > 0; i++)
                    {
                        combine.Add(left.EdgeLoop[i]);
                        if (i + 1 >= left.EdgeLoop.Count) break;
                    }
                }
                else
                {
                    for (int i = 0; i <= left.RightBottomConnPntIdx; i++) combine.Add(left.EdgeLoop[i]);
                    int step = right.Orientation == REXShapeAdvancedOrientationType.ANTICLOCKWISE ? -1 : +1;
                    int idx = right.LeftBottomConnPntIdx;
                    for (; ; )
                    {
                        combine.Add(right.EdgeLoop[idx]);
                        if (idx == right.LeftTopConnPntIdx) break;
                        idx += step;
                        if (idx < 0) idx = right.EdgeLoop.Count - 1;
                        else if (idx >= right.EdgeLoop.Count) idx = 0;
                    }
                    for (int i = left.RightTopConnPntIdx; i > 0; i++)
                    {
                        combine.Add(left.EdgeLoop[i]);
                        if (i + 1 >= left.EdgeLoop.Count) break;
                    }
                }
                tmpShapeParts.RemoveRange(0, 2);
                // The merged loop is rebuilt as a new shape, so its box, corners and winding are
                // recomputed before the next merge. The loop runs cnt - 1 times.
                tmpShapeParts.Insert(0, new REXShapeAdvanced(combine));
            }
            Shape = new REXShapeAdvanced(tmpShapeParts[0].EdgeLoop);
        }
        /// <summary>
        /// Walks Shape's loop forward with wrap-around from one bottom corner to the other,
        /// excluding the last corner. Each run of vertices with Z above 0, framed by vertices at Z
        /// = 0, becomes a DOOR opening. For ...(2,0),(2,2),(4,2),(4,0)... this adds the door
        /// (2,0),(2,2),(4,2),(4,0).
        /// </summary>
        protected void AddDoorOpenings()//门洞洞口避免被墙体布尔运算影响（假设单扇门）
        {
            int doorLT = Shape.LeftBottomConnPntIdx;
            int doorRB = Shape.RightBottomConnPntIdx;
            // The winding decides which bottom corner the walk starts from.
            if (Shape.Orientation == REXShapeAdvancedOrientationType.ANTICLOCKWISE)
            {
                int tmp = doorLT;
                doorLT = doorRB;
                doorRB = tmp;
            }
            List<XYZ> door = new List<XYZ>();
            XYZ start = Shape.EdgeLoop[doorLT];
            bool isStart = true;
            int num = Shape.EdgeLoop.Count;
            for(int i = doorLT;i != doorRB;i = (i + 1) % num)
            {
                XYZ end = Shape.EdgeLoop[i];
                if (!end.Z.IsZero())
                {
                    door.Add(start);
                    isStart = false;
                }
                else
                {
                    if (!isStart)
                    {
                        door.Add(start);
                        door.Add(end);
                        Openings.Add(new REXOpeningAdvanced(door, REXOpeningAdvancedType.DOOR));
                        isStart = true;
                        // Clearing is possible because REXShapeAdvanced copies the list it
                        // receives.
                        door.Clear();
                    }
                }
                start = end;
            }
        }
        /// <summary>
        /// Links openings i and j when REXGeomShape.AddShapes returns one shape for them. Each
        /// connected group, found by DFS, is merged into one opening.
        /// </summary>
        protected void CombineOpenings()//洞口合并，由Opening List形成新的纵截面Shape
        {
            //添加关系
            int size = Openings.Count;
            if (size < 2) return;//无需布尔运算
            List<int>[] relation = new List<int>[size];
            for(int i = 0;i < size;i++)
            {
                REXGeomShape shape = Openings[i].Shape.EdgeLoop.ToREXGeomShape();
                // The list may already exist, because an earlier i creates relation[j] when it
                // links to j.
                if (relation[i] == null) relation[i] = new List<int>();
                for (int j = i + 1; j < size; j++)
                {
                    REXGeomShape nextShape = Openings[j].Shape.EdgeLoop.ToREXGeomShape();
                    List<REXGeomShape> combine = null;
                    REXGeomShape.AddShapes(shape, nextShape, out combine);
                    if(combine.Count == 1)
                    {
                        relation[i].Add(j);
                        if (relation[j] == null) relation[j] = new List<int>();
                        relation[j].Add(i);
                    }
                }
            }
            //重新生成
            List<REXOpeningAdvanced> newOpenings = new List<REXOpeningAdvanced>();
            List<int> combine1 = new List<int>();
            bool[] visited = new bool[size];
            for(int i = 0;i < size;i++)
            {
                if (!visited[i])
                {
                    combine1.Clear();
                    combine1.Add(i);
                    DFS(relation, visited, combine1, i);
                    // The group's type bytes are ORed together and then tested as bits with
                    // priority DOOR, WINDOW, OPENING, then HOLE. A window linked to a door
                    // therefore yields DOOR.
                    byte type = (byte)Openings[i].Type;
                    List<REXGeomShape> shapes = new List<REXGeomShape>(1);
                    shapes.Add(Openings[i].Shape.EdgeLoop.ToREXGeomShape());
                    for(int j = 1;j < combine1.Count;j++)
                    {
                        type |= (byte)Openings[combine1[j]].Type;
                        REXGeomShape shape = Openings[combine1[j]].Shape.EdgeLoop.ToREXGeomShape();
                        // AddShapes replaces shapes with its result, and only shapes[0] is carried
                        // into the next merge and the new opening.
                        REXGeomShape.AddShapes(shapes[0], shape, out shapes);
                    }
                    REXOpeningAdvancedType newType = REXOpeningAdvancedType.HOLE;
                    if ((type & (byte)REXOpeningAdvancedType.DOOR) == (byte)REXOpeningAdvancedType.DOOR)
                        newType = REXOpeningAdvancedType.DOOR;
                    else if ((type & (byte)REXOpeningAdvancedType.WINDOW) == (byte)REXOpeningAdvancedType.WINDOW)
                        newType = REXOpeningAdvancedType.WINDOW;
                    else if ((type & (byte)REXOpeningAdvancedType.OPENING) == (byte)REXOpeningAdvancedType.OPENING)
                        newType = REXOpeningAdvancedType.OPENING;
                    REXOpeningAdvanced newOpening = new REXOpeningAdvanced(shapes[0].ToEdgeLoop(), newType);
                    newOpenings.Add(newOpening);
                }
            }
            
            // The list is replaced with one opening per connected group.
            Openings = newOpenings;
        }
        /// <summary>
        /// Recursive depth-first walk that marks each reached index and appends each newly found
        /// neighbour to path. The caller adds the start index, so path ends up holding the whole
        /// group in discovery order.
        /// </summary>
        private void DFS(List<int>[] graph, bool[] visited, List<int> path, int idx)//洞口DFS寻找+合并（假设门窗洞相连全部纳入，不影响效果）
        {
            if (visited[idx]) return;
            visited[idx] = true;
            foreach(int k in graph[idx])
            {
                if (!visited[k])
                {
                    path.Add(k);
                    DFS(graph, visited, path, k);
                }
            }
        }
        #endregion
    }
}
