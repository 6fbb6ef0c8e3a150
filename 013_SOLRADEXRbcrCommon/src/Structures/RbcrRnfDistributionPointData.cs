using System;
using System.Reflection;
using Autodesk.SOLRADEX.Reinforcement;

namespace SOLRADEX.RbcrCommon.Structures
{
    /// <summary>
    /// Класс, представляющий свободное распределение (произвольное расположение стержней).
    /// Используется для чтения элементов распределения.
    /// </summary>
    public class RbcrRnfDistributionPointData : RbcrRnfDistributionPointEntity
    {
        /// <summary>
        /// Создает экземпляр класса.
        /// </summary>
        public RbcrRnfDistributionPointData()
        {
        }
        /// <summary>
        /// Создает экземпляр класса.
        /// </summary>
        /// <param name="distrid">Описывает идентификатор распределения арматуры.</param>
        /// <exception cref="Main.RbcrException">Выбрасывает исключения при ошибке работы метода RbcrEd.ObjectEditorOpen или Main.RbcrException.</exception>
        public RbcrRnfDistributionPointData(int distrid)
        {
            if (!this.Read(distrid))
            {
                throw new Main.RbcrException(MethodInfo.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), Main.RbcrError.Code);
            }
        }

        /// <summary>
        /// Читает распределенную арматуру.
        /// </summary>
        /// <param name="distrid">Описывает идентификатор распределения арматуры.</param>
        /// <returns>True - если все нормально, иначе - false.</returns>
        private bool Read(int distrid)
        {
            // Zero is rejected as ParameterZero, unlike the linear reader which reports
            // ParameterNull.
            if (distrid == 0)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterZero;
                return false;
            }
            IRbcrDotDbEditor editor = null;
            try
            {
                // Get object type for current object.
                if (!this.GetTypeFromObjId(distrid, out this.ObjRnfType))
                {
                    // Any failure to resolve the type is reported as WrongTypeOfObject,
                    // overwriting the helper's code.
                    Main.RbcrError.Code = Main.ERbcrErrorCode.WrongTypeOfObject;
                    return false;
                }
                // Open Object in editor
                if (this.OpenInRbcrEd(out editor, this.ObjRnfType, distrid, false))
                {
                    // Attributes for object.
                    IRbcrDotData data = (IRbcrDotData)editor.GetData();
                    // Reset return value.
                    bool retval = true;
                    // Get bar id.
                    retval &= this.ED_GetHardPointer(data, eRBCR_ATT.RBCRBARASSEMDATA_BARSHAPE, out this.ObjShapeId);
                    // Get bar positions.
                    retval &= this.ED_GetDistributionPoints(data, out this.ObjPoints);
                    // Close current editor.
                    editor.Close();
                    // Set common data.
                    this.ObjId = distrid;
                    this.ObjIsDrawn = true;
                    // Evaluate boundary.
                    retval &= this.SetBoundary();
                    return retval;
                }
                else // Evaluate status.
                {
                    Main.RbcrError.Code = Main.ERbcrErrorCode.CanNotReadObjectData;
                    return false;
                }
            }
            catch
            {
                // Any exception is turned into a false result with CanNotReadObjectData.
                if (null != editor) editor.Close();
                Main.RbcrError.Code = Main.ERbcrErrorCode.CanNotReadObjectData;
                return false;
            }
        }
        #region Methods
        /// <summary>
        /// Метод не поддерживается предком.
        /// </summary>
        /// <returns>False.</returns>
        public override bool Draw()
        {
            // This class only reads data; drawing is done by derived classes.
            return false;
        }
        #endregion
    }
}
