using System;
using System.Reflection;

namespace SOLRADEX.RbcrCommon.Structures
{
    /// <summary>
    /// Класс, представляющий свободное распределение (произвольное расположение стержней).
    /// </summary>
    public class RbcrRnfDistributionPointFreeBar : RbcrRnfDistributionPointData
    {
        #region Constructor

        /// <summary>
        /// Создает новый экземпляр класса.
        /// </summary>
        /// <param name="barid">Описывает стержень, содержащий данные.</param>
        /// <param name="pts">Описывает позиции стержней.</param>
        public RbcrRnfDistributionPointFreeBar(int barid, Types.RbcrPointArray pts)
        {
            if (!this.Create(barid, pts))
            {
                throw new Main.RbcrException(MethodInfo.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), Main.RbcrError.Code);
            }
        }

        /// <summary>
        /// Создает новый экземпляр класса.
        /// </summary>
        /// <param name="barid">Помещает во внутреннюю переменную идентификатор стержня.</param>
        /// <param name="pts">Помещает во внутреннюю переменную позиции стержней.</param>
        /// <returns>True - если все нормально, иначе - false.</returns>
        private bool Create(int barid, Types.RbcrPointArray pts)
        {
            // Zero is rejected, but -1 passes, which the virtual-bar subclass relies on.
            if (barid == 0)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterZero;
                return false;
            }
            if (null == pts)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
                return false;
            }
            try
            {
                this.ObjRnfType = Autodesk.SOLRADEX.Reinforcement.eRBCR_OBJ.RBCROBJ_FREEBAR;
			
			    this.ObjShapeId = barid;
                // The points are copied, so the caller's array may be reused.
                this.ObjPoints = new Types.RbcrPointArray(pts);
			    return true;
            }
            catch
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.CanNotCreateObject;
                return false;
            }
        }
        #endregion

        #region Methods
        /// <summary>
        /// Отрисовывает распределение в RBCR.
        /// </summary>
        /// <returns>True - если все хорошо, в противном случае - false.</returns>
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
                // Reset return value.
                bool retval = (0 != this.ObjId);
                // Attributes for object.
                Autodesk.SOLRADEX.Reinforcement.IRbcrDotData data = (Autodesk.SOLRADEX.Reinforcement.IRbcrDotData)editor.GetData();
                // Set hard pointer to bar shape.
                retval &= this.ED_SetHardPointer(data, Autodesk.SOLRADEX.Reinforcement.eRBCR_ATT.RBCRBARASSEMDATA_BARSHAPE, this.ObjShapeId);
                // Set distribution points.
                retval &= ED_SetDistributionPoints(data, this.ObjPoints);
                // Set fictive bars.
                data = (Autodesk.SOLRADEX.Reinforcement.IRbcrDotData)editor.GetEntityData();
                // The active bar count must equal the number of stored points, so it is set after
                // the points.
                retval &= ED_SetDistributionPointsActive(data, this.ObjPoints.Count);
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
        #endregion
    }
}
