using System;
using System.Reflection;

namespace SOLRADEX.RbcrCommon.Structures
{
    /// <summary>
    /// Класс, представляющий свободное распределение (произвольное расположение стержней).
    /// Используется для создания виртуальных стержней.
    /// </summary>
    public class RbcrRnfDistributionPointFree : RbcrRnfDistributionPointFreeBar
    {
        #region Member Variables
        /// <summary>
        /// Хранит диаметр стержня.
        /// </summary>
        protected string ObjDiameter;

        /// <summary>
        /// Хранит длину стержня.
        /// </summary>
        protected double ObjLength;

        /// <summary>
        /// Хранит имя профиля в каталоге.
        /// </summary>
        protected string ObjSteel;

        /// <summary>
        /// Хранит, является ли арматура основной.
        /// True - основная, false - вспомогательная.
        /// </summary>
        protected bool ObjIsPrincipal;
        #endregion

        #region Constructor

        /// <summary>
        /// Создает новый экземпляр класса.
        /// </summary>
        /// <param name="pts">Описывает начальные позиции стержней.</param>
        /// <param name="steel">Описывает профиль арматуры в каталоге.</param>
        /// <param name="diam">Описывает диаметр арматуры.</param>
        /// <param name="len">Описывает длину отдельных стержней.</param>
        public RbcrRnfDistributionPointFree(Types.RbcrPointArray pts, string steel, string diam, double len) : base(-1, pts)
        {
            // The base constructor receives -1 as the bar id; Draw replaces it with the id of the
            // new bar assembly.
            if (!this.Create(steel, diam, len))
            {
                throw new Main.RbcrException(MethodInfo.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), Main.RbcrError.Code);
            }
        }
        #endregion

        #region Methods
        /// <summary>
        /// Создает новый экземпляр класса.
        /// </summary>
        /// <param name="steel">Помещает во внутреннюю переменную профиль арматуры.</param>
        /// <param name="diam">Помещает во внутреннюю переменную диаметр арматуры.</param>
        /// <param name="len">Помещает во внутреннюю переменную длину стержней.</param>
        /// <returns>True - если все нормально, иначе - false.</returns>
        private bool Create(string steel, string diam, double len)
        {
            // Null is reported as ParameterNull and an empty string as ParameterZero; the length
            // is not checked.
            if (steel == null || diam == null)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
                return false;
            }
            if ("" == steel || "" == diam)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterZero;
                return false;
            }
            try
            {
                this.ObjDiameter = diam;
                this.ObjLength = len;
                this.ObjSteel = steel;
                return true;
            }
            catch
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.CanNotCreateObject;
                return false;
            }
        }
        #endregion

        #region Properties
        /// <summary>
        /// Получает или устанавливает, является ли арматура основной.
        /// True - основная, false - вспомогательная.
        /// </summary>
        public bool IsPrincipal
        {
            get
            {
                return this.ObjIsPrincipal;
            }
            set
            {
                this.ObjIsPrincipal = value;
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
                if (!this.CreateNewInRbcrEd(out editor, out this.ObjShapeId, Autodesk.SOLRADEX.Reinforcement.eRBCR_OBJ.RBCROBJ_BARASSEMBLY))
                {
                    Main.RbcrError.Code = Main.ERbcrErrorCode.CanNotCreateObject;
                    return false;
                }
                // Attributes for object.
                Autodesk.SOLRADEX.Reinforcement.IRbcrDotData data = (Autodesk.SOLRADEX.Reinforcement.IRbcrDotData)editor.GetData();
                // Reset return value.
                bool retval = ED_SetDistributionVirtualBar(data, this.ObjSteel, this.ObjDiameter, this.ObjLength, this.IsPrincipal);
                
                // Refresh changed data.
                retval &= editor.RefreshObject();
                editor.Close();
            
                // The base Draw runs only if the virtual bar was set up, and the editor is already
                // closed by then.
                return retval && base.Draw();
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
