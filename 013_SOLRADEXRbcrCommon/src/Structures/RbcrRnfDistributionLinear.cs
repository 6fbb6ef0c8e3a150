using System;
using System.Collections.Generic;
using System.Reflection;

namespace SOLRADEX.RbcrCommon.Structures
{
    /// <summary>
    /// Класс для создания распределенной арматуры, точки вставки которой распределены по прямой.
    /// </summary>
    public class RbcrRnfDistributionLinear : RbcrRnfDistributionLinearData
    {
        #region Member Variables

        /// <summary>
        /// Хранит вид при расчете точек вставки стержней.
        /// </summary>
        protected ERbcrDistributionView ObjViewType;

        /// <summary>
        /// Хранит 3D вектор вида при расчете точек вставки стержней.
        /// </summary>
        protected Types.RbcrVector ObjViewVector;

        /// <summary>
        /// Параметры распределения для каждой зоны распределенной арматуры.
        /// </summary>
        protected RbcrDistributionZone[] ObjZone;

        #endregion

        #region Constructor
        /// <summary>
        /// Создает экземпляр класса.
        /// </summary>
        /// <param name="barid">ИД отрисованного стержня.</param>
        /// <param name="line">Вектор прямой направляющей для точек распределения.</param>
        /// <param name="zones">Параметры распределения для каждой зоны распределенной арматуры.</param>
        /// <exception cref="Main.RbcrException">Выбрасывает исключение при ошибке работы метода.</exception>
        public RbcrRnfDistributionLinear(int barid, Types.RbcrPointArray line, RbcrDistributionZone[] zones)
        {
            // Create reports failure through Main.RbcrError.Code, which is passed on in the
            // exception so the cause survives.
            if (!this.Create(barid, line, zones))
            {
                throw new Main.RbcrException(MethodInfo.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), Main.RbcrError.Code);
            }
        }
        #endregion

        #region Properties
        /// <summary>
        /// Получает или устанавливает защитный слой для распределения.
        /// Используется также при получении зон.
        /// </summary>
        public double Cover
        {
            get
            {
                // Only the first cover entry is used here; Create sizes ObjCover to exactly one
                // element.
                return this.ObjCover[0];
            }
            set
            {
                this.ObjCover[0] = value;
            }
        }

        /// <summary>
        /// Получает или устанавливает вид для расчета точек распределения.
        /// При получении возвращает общий вид или пользовательский,
        /// если он установлен свойством ViewVector.
        /// При установлении типа для расчета точек распределения
        /// устанавливает пользовательский вектор вида.
        /// </summary>
        public ERbcrDistributionView ViewType
        {
            get
            {
                return this.ObjViewType;
            }
            set
            {
                this.ObjViewType = value;
                // Evaluate vector.
                if (ERbcrDistributionView.I_VIEW_X == this.ObjViewType)
                {
                    // Only I_VIEW and I_VIEW_Y set a fixed vector; for any other type the previous
                    // ObjViewVector is kept.
                    this.ObjViewVector = new Types.RbcrVector(1.0,0,0);
                }
                else if (ERbcrDistributionView.I_VIEW_Y == this.ObjViewType)
                {
                    this.ObjViewVector = new Types.RbcrVector(0, -1.0, 0);
                }
            }
        }

        /// <summary>
        /// Получает или устанавливает 3D вектор вида - пользовательский для точек распределения.
        /// </summary>
        public Types.RbcrVector ViewVector
        {
            get
            {
                return this.ObjViewVector;
            }
            set
            {
                if (null != value)
                {
                    // A copy is stored so later changes to the caller's vector do not affect the
                    // distribution.
                    this.ObjViewVector = new Types.RbcrVector(value);
                    // Setting a custom vector always switches the view type to I_VIEW_FREE,
                    // overriding an earlier ViewType.
                    this.ObjViewType = ERbcrDistributionView.I_VIEW_FREE;
                }
            }
        }
        #endregion

        #region Methods
        /// <summary>
        /// Создает класс для опалубки и заполняет переменные
        /// </summary>
        /// <returns>True - если все нормально, в противном случае - false.</returns>
        private bool Create(int barid, Types.RbcrPointArray line, RbcrDistributionZone[] zones)
        {
		    // The check fails only when all three arguments are empty; a single null line or zones
		    // array reaches the try block and is reported as CanNotCreateObject.
		    if (barid == 0 && line == null && zones == null)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
                return false;
            }
            try
            {
				this.ObjShapeId = barid;
                // The guide line and zones are copied, so the caller may reuse its arrays
                // afterwards.
                this.ObjDistributionLine = new Types.RbcrPointArray(line);
                this.ObjZone = new RbcrDistributionZone[zones.Length];
                zones.CopyTo(this.ObjZone, 0);
                this.ObjCover = new double[1];
                Types.RbcrVector vec;
                // The default view vector is the guide line direction, from the first to the last
                // point; assigning through ViewVector also sets I_VIEW_FREE.
                if (this.GetVector(out vec))
                {
                    this.ViewVector = vec;
                }
                this.ObjRnfType = Autodesk.SOLRADEX.Reinforcement.eRBCR_OBJ.RBCROBJ_DISTRIBUTION;
                return true;
            }
            catch
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.CanNotCreateObject;
                return false;
            }
        }
        /// <summary>
        /// Рисует распределение в RBCR.
        /// </summary>
        /// <returns>True - если все хорошо, в противном случае - false.</returns>
        /// <exception cref="Main.RbcrException">Выбрасывает исключение при ошибке работы метода.</exception>
        public override bool Draw()
        {
            Autodesk.SOLRADEX.Reinforcement.IRbcrDotDbEditor editor = null;
            try
            {
                // Create instance.
                if (!this.CreateNewInRbcrEd(out editor, out this.ObjId))
                {
                    Main.RbcrError.Code = Main.ERbcrErrorCode.CanNotCreateObject;
                    return false;
                }
                // Attributes for object.
                Autodesk.SOLRADEX.Reinforcement.IRbcrDotData data = (Autodesk.SOLRADEX.Reinforcement.IRbcrDotData)editor.GetData();
                // Reset return value.
                bool retval = true;
                // Get current bar diameter.
                RbcrRnfBarData shapedata = new RbcrRnfBarData(this.ObjShapeId);
                // A constructor never returns null, so this check adds nothing to retval; a
                // failing read throws instead.
                retval &= (null != shapedata);
                // Set distribution normal vector.
                Types.RbcrVector vectorn;
                if (this.GetVector(out vectorn))
                {
                    // The normal is taken in the XY plane from the guide line direction.
                    retval &= ED_SetDistributionVector(data, vectorn.NormalOnPlane(Types.RbcrPlane.XY));
                }
                // Set distribution border.
                retval &= this.DrawDistributionBorder(data);
                // Set distribution core.
                retval &= ED_SetDistributionLine(data, this.ObjDistributionLine);
                // Set distribution zones.
                retval &= ED_SetDistributionZones(data, vectorn, this.ObjZone, this.ObjDistributionLine[0], shapedata.DiameterReal, out this.ObjPoints);
                // Set hard pointer to bar shape.
                retval &= this.ED_SetHardPointer(data, Autodesk.SOLRADEX.Reinforcement.eRBCR_ATT.RBCRBARASSEMDATA_BARSHAPE, this.ObjShapeId);
                // Set distribution view vector.
                retval &= this.ED_SetDistributionViewVector(data, this.ObjViewVector);
           
                // Set fictive bars.
                data = (Autodesk.SOLRADEX.Reinforcement.IRbcrDotData)editor.GetEntityData();
                // The entity data is a separate record from the object data fetched above, so
                // display and visible bar settings go there.
                retval &= ED_SetEntityDisplay(data);
                // Uses the point count just produced by the zone step, so it must stay after
                // ED_SetDistributionZones.
                retval &= ED_SetDistributionBarsVisibleAll(data, this.Points.Count);
            
                // Refresh changed data.
                retval &= editor.RefreshObject();
                retval &= editor.RefreshEntity();
                // The editor is closed before Finalize; on an exception it is closed in the catch
                // before rethrowing.
                editor.Close();
                retval &= this.Finalize();
                return retval;
            }
            catch (Exception ex)
            {
                if (null != editor) editor.Close();
                throw new Main.RbcrException(MethodInfo.GetCurrentMethod(), ex, Main.RbcrError.Code);
            }
        }

        /// <summary>
        /// Устанавливает параметры границы распределения.
        /// </summary>
        /// <param name="data">Объект RBCR, содержащий данные для отрисовки.</param>
        /// <returns>True - если все нормально, иначе - false.</returns>
        protected virtual bool DrawDistributionBorder(Autodesk.SOLRADEX.Reinforcement.IRbcrDotData data)
        {
            if (null == data)
            {
                // A null data object is reported as ParameterNull rather than thrown.
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
                return false;
            }
            // Set cover.
            return ED_SetDistributionCover(data, this.Cover);
        }

        
        #endregion
    }
}
