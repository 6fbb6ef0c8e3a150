using System;
using System.Reflection;
using Autodesk.SOLRADEX.Reinforcement;

namespace SOLRADEX.RbcrCommon.Structures
{
    /// <summary>
    /// Классе для чтения данных распределенной арматуры.
    /// </summary>
    public class RbcrRnfDistributionLinearData : RbcrRnfDistribution
    {
        #region Member Variables
        /// <summary>
        /// Хранит прямую направляющюю распределения.
        /// </summary>
        protected Types.RbcrPointArray ObjDistributionLine;

        /// <summary>
        /// Хранит защитные слои зон распределения.
        /// </summary>
        protected double[] ObjCover;

        /// <summary>
        /// Хранит границы зон распределния.
        /// </summary>
        protected Types.RbcrPointArray ObjDistributionBorder;
        #endregion

        #region Constructor
        /// <summary>
        /// Создает экземпляр класса.
        /// </summary>
        public RbcrRnfDistributionLinearData()
        {
        }

        /// <summary>
        /// Создает новый экземпляр класса.
        /// </summary>
        /// <param name="idval">Идентификатор AutoCAD.</param>
        /// <exception cref="Main.RbcrException">Выбрасывает исключение при ошибке работы метода.</exception>
        public RbcrRnfDistributionLinearData(int idval)
        {
            // Read fails on a zero id or a failed database read; the error code set there goes
            // into the exception.
            if (!Read(idval))
            {
                throw new Main.RbcrException(MethodInfo.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), Main.RbcrError.Code);
            }
        }
        #endregion

        #region Methods
        /// <summary>
        /// Подготавливает область для расчета границ распределения.
        /// </summary>
        /// <param name="idval">Идентификатор AutoCAD.</param>
        /// <returns>True - если все нормально, в противном случае - false.</returns>
        private bool Read(int idval)
        {
            // Zero is treated as a missing identifier.
            if (idval == 0)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
                return false;
            }
            return ReadData(idval);
        }

        /// <summary>
        /// Подготавливает область для расчета границ распределения.
        /// </summary>
        /// <param name="idval">Идентификатор AutoCAD.</param>
        /// <returns>True - если все нормально, в противном случае - false.</returns>
        private bool ReadData(int idval)
        {
            Autodesk.SOLRADEX.Reinforcement.IRbcrDotDbEditor editor = null;
            try
            {
                // Get object type for current object.
                if (!this.GetTypeFromObjId(idval, out this.ObjRnfType))
                {
                    // Early returns here leave the error code set by the called helper.
                    return false;
                }
                // Open Object in editor
                if (!this.OpenInRbcrEd(out editor, this.ObjRnfType, idval, false))
                {
                    return false;
                }
                // Attributes for object.
                Autodesk.SOLRADEX.Reinforcement.IRbcrDotData data = (Autodesk.SOLRADEX.Reinforcement.IRbcrDotData)editor.GetData();
                // Reset return value.
                bool retval = true;
                // Get shape ID.
                retval &= this.ED_GetHardPointer(data, Autodesk.SOLRADEX.Reinforcement.eRBCR_ATT.RBCRBARASSEMDATA_BARSHAPE, out this.ObjShapeId);
                // Get main line.
                retval &= this.GetDistributionLine(data, out this.ObjDistributionLine);
                // Trying to get border data.
                if (!this.GetDistributionBorder(data, out this.ObjDistributionBorder, out this.ObjCover))
                {
                    // Trying to get cover data.
                    retval &= this.GetCover(data, out this.ObjCover);
                }
                // Get bar positions.
                retval &= this.ED_GetDistributionPoints(data, out this.ObjPoints);
                // Set common properties.
                this.ObjId = idval;
                this.ObjIsDrawn = true;
                
                editor.Close();
                // The editor is closed before SetBoundary; the return value combines retval
                // gathered above with its result.
                return retval & this.SetBoundary();
            }
            catch
            {
                // Any exception, including those rethrown by the Get helpers, is turned into
                // CanNotReadObjectData.
                if (null != editor) editor.Close();
                Main.RbcrError.Code = Main.ERbcrErrorCode.CanNotReadObjectData;
                return false;
            }
        }

        /// <summary>
        /// Получает защитные слои на зоны.
        /// </summary>
        /// <param name="data">Объект RBCR, содержащий данные для отрисовки.</param>
        /// <param name="retval">Значение защитных слоев на зоны.</param>
        /// <returns>True - если все нормально, иначе - false.</returns>
        /// <exception cref="Main.RbcrException">Выбрасывает исключение при ошибке работы метода.</exception>
        private bool GetCover(Autodesk.SOLRADEX.Reinforcement.IRbcrDotData data, out double[] retval)
        {
            retval = null;
            if (null == data)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
                return false;
            }
            try
            {
                // Create matrix
                retval = new double[1];
                // Get dot attribute.
                Autodesk.SOLRADEX.Reinforcement.IRbcrDotAttribute att = data.GetAttribute(eRBCR_ATT.RBCRDISTRIBUTIONDATA_COVER, 0);
                // Get value.
                retval[0] = att.GetDoubleValue(eRBCR_PAR.RBCRDISTRIBUTIONCOVERDATA_COVERVALUE, -1);
                return true;
            }
            catch (Exception ex)
            {
                throw new Main.RbcrException(MethodInfo.GetCurrentMethod(), ex, Main.ERbcrErrorCode.CanNotGetValue);
            }
        }

        /// <summary>
        /// Получает точки границ распределенной арматуры.
        /// Так же получает соответствующие защитные слои границам.
        /// </summary>
        /// <param name="data">Объект RBCR, содержащий данные для отрисовки.</param>
        /// <param name="distribpoints">Точки границ распределенной арматуры.</param>
        /// <param name="covs">Соответствующие только что полученым точкам защитные слои.</param>
        /// <returns>True - если все нормально, иначе - false.</returns>
        /// <exception cref="Main.RbcrException">Выбрасывает исключение при ошибке работы метода.</exception>
        private bool GetDistributionBorder(Autodesk.SOLRADEX.Reinforcement.IRbcrDotData data,
            out Types.RbcrPointArray distribpoints, out double[] covs)
        {
            distribpoints = null;
            covs = null;
            if (null == data)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
                return false;
            }
            try
            {
                // Get number of attributes.
                int attr = data.GetAttributeNumber(eRBCR_ATT.RBCRDISTRIBUTIONDATA_VARIABLOUTLINE);
                // No outline attributes means a plain cover distribution; returning false lets the
                // caller fall back to GetCover.
                if (attr < 1) return false;
                // Create classes.
                this.ObjDistributionBorder = new Types.RbcrPointArray();
                // Covers are indexed like border points: entry i belongs to outline attribute i.
                this.ObjCover = new double[attr];
                for (int i = 0; i < attr; i++)
                {
                    // Get current attribute.
                    Autodesk.SOLRADEX.Reinforcement.IRbcrDotAttribute att = data.GetAttribute(eRBCR_ATT.RBCRDISTRIBUTIONDATA_VARIABLOUTLINE, i);
                    // Get point and add to array.
                    this.ObjDistributionBorder.Add(new Types.RbcrPoint(
                        att.GetPoint3dValue(eRBCR_PAR.RBCRDISTRIBUTIONVARIABLOUTLINEDATA_POINT, -1)));
                    // Get cover value for current border segment.
                    this.ObjCover[i] = att.GetDoubleValue(eRBCR_PAR.RBCRDISTRIBUTIONVARIABLOUTLINEDATA_COVER, -1);
                }
                return true;
            }
            catch (Exception ex)
            {
                throw new Main.RbcrException(MethodInfo.GetCurrentMethod(), ex, Main.ERbcrErrorCode.CanNotGetValue);
            }
        }

        /// <summary>
        /// Получает границы основных линий распределения.
        /// </summary>
        /// <param name="data">Объект RBCR, содержащий данные для отрисовки.</param>
        /// <param name="retval">Массив точек, представляющий позиции на границах распределенной арматуры.</param>
        /// <returns>True - если все нормально, иначе - false.</returns>
        /// <exception cref="Main.RbcrException">Выбрасывает исключение при ошибке работы метода IRbcrDotData.GetAttribute или IRbcrDotAttribute.GetPoint3dValue.</exception>
        private bool GetDistributionLine(Autodesk.SOLRADEX.Reinforcement.IRbcrDotData data, out Types.RbcrPointArray retval)
        {
            retval = null;
            if (null == data)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
                return false;
            }
            try
            {
                // The field is filled directly; the out parameter stays null, so callers rely on
                // the field.
                this.ObjDistributionLine = new Types.RbcrPointArray();
                // Data contains two points.
                for (int i = 0; i < 2; i++)
                {
                    // Get attribute.
                    Autodesk.SOLRADEX.Reinforcement.IRbcrDotAttribute att = data.GetAttribute(eRBCR_ATT.RBCRDISTRIBUTIONDATA_MAIN, i);
                    // Get point from attribute and add it to array.
                    this.ObjDistributionLine.Add(new Types.RbcrPoint(
                        att.GetPoint3dValue(eRBCR_PAR.RBCRDISTRIBUTIONMAINLINEDATA_POINT, -1)));
                }
                return true;
            }
            catch (Exception ex)
            {
                throw new Main.RbcrException(MethodInfo.GetCurrentMethod(), ex, Main.ERbcrErrorCode.CanNotSetValue);
            }
        }
        #endregion



        #region Methods
        /// <summary>
        /// Получает координаты точки в указанной позиции (0..1)
        /// </summary>
        /// <param name="pos">Описывает позицию для получения точки.</param>
        /// <param name="pt">Координаты точки в указанной позиции.</param>
        /// <returns>True - если все нормально, иначе - false.</returns>
        public bool GetOnLinePosition(double pos, out Types.RbcrPoint pt)
        {
            pt = null;
            // At least two guide points are needed to form a direction.
            if (null == this.ObjDistributionLine || this.ObjDistributionLine.Count < 2)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
                return false;
            }
            try
            {
                Types.RbcrVector vec;
                if (this.GetVector(out vec))
                {
                    // pos scales the full start-to-end vector, so 0 gives the first point and 1
                    // the last; for a line from (0,0,0) to (10,0,0), 0.5 gives (5,0,0).
                    pt = this.ObjDistributionLine[0] + pos * vec;
                }
                return (null != pt);
            }
            catch
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.CanNotCalculate;
                return false;
            }
        }

        /// <summary>
        /// Получает вектор направляющей линии распределения.
        /// </summary>
        /// <param name="vec">Вектор направляющей линии распределения.</param>
        /// <returns>True - если все нормально, в противном случае - false.</returns>
        public bool GetVector(out Types.RbcrVector vec)
        {
            vec = null;
            try
            {
                // Uses the first and last point, so interior points of a longer line do not affect
                // the direction.
                vec = new Types.RbcrVector(
                    this.ObjDistributionLine[0],
                    this.ObjDistributionLine[this.ObjDistributionLine.Count - 1]);
                // All OK - return true.
                return (null != vec);
            }
            catch
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.CanNotCalculate;
                return false;
            }
        }
        #endregion
        #region Methods
        /// <summary>
        /// Метод не поддерживается предком.
        /// </summary>
        /// <returns>False.</returns>
        public override bool Draw()
        {
            // This class only reads data; drawing is done by RbcrRnfDistributionLinear.
            return false;
        }
        #endregion
    }
}
