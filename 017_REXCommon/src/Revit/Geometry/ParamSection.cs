using Autodesk.Revit.DB;
using REX.Common.Geometry;
using System;

namespace REX.Common.Revit.Geometry
{
    /// <summary>
    /// Section parameters plus two transforms: one into the section's local system and one into the
    /// face's system.
    /// </summary>
    public class ParamSection : REXSectionParams, IDisposable
    {
        #region Внутренние переменные
        /// <summary>
        /// Трансформация в локальную систему координат сечения забора
        /// </summary>
        private TransformRvt m_transformSect;

        /// <summary>
        /// Трансформация в локальную систему координат плоскости забора
        /// </summary>
        private TransformRvt m_transformFace;
        #endregion

        #region Свойства (Double)
        /// <summary>
        /// Трансформация в локальную систему координат сечения забора
        /// </summary>
        public TransformRvt transformSect 
        { 
            get { return m_transformSect; } 
            set { m_transformSect = value; } 
        }

        /// <summary>
        /// Трансформация в локальную систему координат плоскости забора
        /// </summary>
        public TransformRvt transformFace
        {
            get { return m_transformFace; }
            set { m_transformFace = value; }
        }
        #endregion

        #region Конструкторы
        /// <summary>
        /// Параметры сечения
        /// </summary>
        public ParamSection()
        {
            ClearAll();
        }

        /// <summary>
        /// The copied values are kept because ClearAll resets only the two transforms.
        /// </summary>
        public ParamSection(REXSectionParams sectParams)
        {
            angle  = sectParams.angle;
            Contour = sectParams.Contour;
            Dimens = sectParams.Dimens;
            turned = sectParams.turned;
            type = sectParams.type;
            ClearAll();
        }
        #endregion

        #region Внутренние методы
        /// <summary>
        /// Полная очистка параметров
        /// </summary>
        public void ClearAll()
        {
            m_transformSect = new TransformRvt();
            m_transformFace = new TransformRvt();
        }
        #endregion

        #region Свойства
        /// <summary>
        /// Контур в локальной системе координат сечения
        /// (прямоугольной библиотечной формы)
        /// </summary>
        public XYZArray rvtContourLocalCoord
        {
            get
            {
                // Each read converts Contour again and builds a new array, so cache the result
                // when using it repeatedly.
                return REXGeomUtility.TransformManyPt2Local(rvtContour, m_transformSect);
            }
        }

        /// <summary>
        /// Контур в локальной системе координат плоскости забора
        /// </summary>
        public XYZArray rvtContourFaceCoord
        {
            get
            {
                // Uses the face transform in the global direction, unlike the local conversion
                // that uses the section transform.
                return REXGeomUtility.TransformManyPt2Global(rvtContour, m_transformFace);
            }
        }

        /// <summary>
        /// Контур в локальной системе координат сечения забора
        /// </summary>
        public XYZArray rvtContour
        {
            get
            {
                // A null Contour gives an empty array, never null.
                if (Contour != null)return REXGeomUtility.REXxyzArrayConvert(Contour);
                else return new XYZArray();
            }
            set
            {
                Contour = REXGeomUtility.REXxyzArrayConvert(value);
            }
        }

        /// <summary>
        /// Контур в локальной системе координат сечения
        /// (прямоугольной библиотечной формы)
        /// </summary>
        public double[] dblContourLocalCoord
        {
            get
            {
                // Same points as rvtContourLocalCoord, returned as a flat double array.
                return REXGeomUtility.TransformManyPt2Local(rvtContour, m_transformSect).XYZArrayConvert();
            }
        }

        /// <summary>
        /// Контур в локальной системе координат плоскости забора
        /// </summary>
        public double[] dblContourFaceCoord
        {
            get
            {
                return REXGeomUtility.TransformManyPt2Global(rvtContour, m_transformFace).XYZArrayConvert();
            }
        }

        /// <summary>
        /// Контур в локальной системе координат сечения забора
        /// </summary>
        public double[] dblContour
        {
            get
            {
                // rvtContour never returns null, so the else branch is never reached.
                if (rvtContour != null)
                    return rvtContour.XYZArrayConvert();
                else return null;
            }
            set
            {
                // Converts from doubles to XYZArray and then to the stored Contour form.
                Contour = REXGeomUtility.XYZArrayConvert(value).REXxyzArrayConvert();
            }
        }
        #endregion

        #region Методы
        /// <summary>
        /// Контур в локальной системе координат сечения
        /// (прямоугольной библиотечной формы)
        /// </summary>
        public XYZArray rvtConvertLocalCoord(XYZArray contour)
        {
            return REXGeomUtility.TransformManyPt2Local(contour, m_transformSect);
        }

        /// <summary>
        /// Контур в локальной системе координат плоскости забора
        /// </summary>
        public XYZArray rvtConvertFaceCoord(XYZArray contour)
        {
            return REXGeomUtility.TransformManyPt2Global(contour, m_transformFace);
        }

        /// <summary>
        /// Контур в локальной системе координат сечения
        /// (прямоугольной библиотечной формы)
        /// </summary>
        public double[] dblConvertLocalCoord(double[] contour)
        {
            // The transform is converted to doubles on every call.
            var trans = m_transformSect.GetTransformDbl();
            return REXGeomUtilityBase.TransformManyPt2Local(contour, trans);
        }

        /// <summary>
        /// Контур в локальной системе координат плоскости забора
        /// </summary>
        public double[] dblConvertFaceCoord(double[] contour)
        {
            var trans = m_transformFace.GetTransformDbl();
            return REXGeomUtilityBase.TransformManyPt2Global(contour, trans);
        }
        #endregion

        #region IDisposable Members
        /// <summary>
        /// Releases the transforms and data; after this, the contour and conversion members must
        /// not be used, since the transforms are null.
        /// </summary>
        public void Dispose()
        {
            m_transformSect = null;
            m_transformFace = null;
            Clear();
            Contour = null;
            Dimens = null;
        }
        #endregion
    }
}
