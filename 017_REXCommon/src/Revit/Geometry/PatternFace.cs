/*
 * Holds one face together with its origin, normal, face type, transform and contour loops, plus a
 * bounding box of every contour point. The constructor first resets all properties through Clear
 * and then fills them from its arguments. ChangeOrgin is derived from the face type, and
 * BoundaryBox is derived from the contour.
 */
using Autodesk.Revit.DB;
using System.Collections.Generic;

namespace REX.Common.Revit.Geometry
{
    public class PatternFace
    {
        #region Свойства
        public XYZ Orgin { get; set; }
        public XYZ Normal { get; set; }
        public Face Face { get; set; }
        public REXFaceType FaceType { get; set; }
        public bool ChangeOrgin { get; set; }
        public TransformRvt Transform { get; set; }
        public List<XYZArray> Contour { get; set; }
        public XYZArray BoundaryBox { get; set; }
        #endregion

        #region Конструкторы
        public PatternFace( XYZ orgin
                          , XYZ normal
                          , Face face
                          , REXFaceType type
                          , TransformRvt transform
                          , List<XYZArray> contour)
        {
            Clear();
            Orgin = orgin;
            Normal = normal;
            Face = face;
            FaceType = type;
            // Stores a new TransformRvt built from the argument, not the caller's object itself.
            Transform = new TransformRvt(transform);
            // Must come after FaceType is assigned, because CheckFaceType reads FaceType.
            ChangeOrgin = CheckFaceType();
            // Keeps the caller's list reference. The contour must not be null, because
            // GetBoundaryBox enumerates it.
            Contour = contour;
            BoundaryBox = GetBoundaryBox(contour);
        }
        #endregion

        #region Внутренние методы
        /// <summary>
        /// Очистка переменных
        /// </summary>
        public void Clear()
        {
            Orgin = new XYZ();
            Normal = new XYZ();
            Face = null;
            FaceType = REXFaceType.NONE;
            ChangeOrgin = false;
            Transform = new TransformRvt();
            Contour = new System.Collections.Generic.List<Autodesk.Revit.DB.XYZArray>();
        }

        /// <summary>
        /// Ограничивающий контур
        /// </summary>
        private XYZArray GetBoundaryBox(List<XYZArray> contour)
        {
            var res = new XYZArray();
            // Flattens every loop into one array, so the box covers all loops and not only the
            // first.
            foreach (XYZArray item in contour)
            {
                foreach (XYZ pt in item)
                {
                    res.Add(pt);
                }
            }
            return REXGeomUtility.GetBoundaryBox(res);
        }

        /// <summary>
        /// True only for BOTTOM, BACK_1, BACK_2, LEFT_1 and LEFT_2. For example, BOTTOM gives true
        /// and NONE gives false.
        /// </summary>
        private bool CheckFaceType()
        {
            var res = false;
            var arr = new REXFaceType[] { REXFaceType.BOTTOM
                                        , REXFaceType.BACK_1, REXFaceType.BACK_2
                                        , REXFaceType.LEFT_1, REXFaceType.LEFT_2 };
            foreach (var item in arr)
                if (item == FaceType)
                {
                    res = true;
                    break;
                }
            return res;
        }
        #endregion
    }
}
