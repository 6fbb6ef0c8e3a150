using System;
using System.Collections.Generic;
using System.Reflection;

namespace SOLRADEX.RbcrCommon.Structures
{
    /// <summary>
    /// Класс для создания распределенной арматуры с прерывистой границей.
    /// </summary>
    public class RbcrRnfDistributionLinearVariable : RbcrRnfDistributionLinear
    {
        #region Member Variables
        /// <summary>
        /// Хранит флаги отрисовки границ сегментов распределенной арматуры.
        /// Массив ровно соответствует колличесву сегментов.
        /// Если флажек выставлен, стержни на этом участке будут отрисованы.
        /// </summary>
        protected bool[] ObjSegmentVariable;
        #endregion
        #region Constructor
        /// <summary>
        /// Создает новый экземпляр класса.
        /// </summary>
        /// <param name="barid">Описывает осевой стержень арматурного ряда.</param>
        /// <param name="line">Направляющий вектор распределения.</param>
        /// <param name="zones">Параметры распределения для каждой зоны распределенной арматуры.</param>
        public RbcrRnfDistributionLinearVariable(int barid, Types.RbcrPointArray line, RbcrDistributionZone[] zones) : base (barid, line, zones) 
        {
            // Runs after the base constructor, replacing its distribution type with the
            // variable-border type.
            if (!this.Create())
            {
                throw new Main.RbcrException(MethodInfo.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), Main.RbcrError.Code);
            }
        }
        #endregion
        #region Methods
        /// <summary>
        /// Устанавливает перументные параметры.
        /// </summary>
        private bool Create()
        {
            this.ObjRnfType = Autodesk.SOLRADEX.Reinforcement.eRBCR_OBJ.RBCROBJ_DISTRIBUTIONVAR;
            return true;
        }
        #endregion

        #region Properties
        /// <summary>
        /// Получает границы зон распределенной арматуры.
        /// </summary>
        public Types.RbcrPointArray Border
        {
            get
            {
                return this.ObjDistributionBorder;
            }
        }
        /// <summary>
        /// Получает флаги отрисовки границ сегментов распределенной арматуры.
        /// Массив ровно соответствует колличесву сегментов.
        /// Если флажек выставлен, стержни на этом участке будут отрисованы.
        /// </summary>
        public bool[] SegmentVariable
        {
            get
            {
                return this.ObjSegmentVariable;
            }
        }
        /// <summary>
        /// Получает защитные слои зон.
        /// </summary>
        public double[] Cover
        {
            get
            {
                return this.ObjCover;
            }
        }
        #endregion
        #region Methods

        /// <summary>
        /// Устанавливает параметры границ распределения и связанных с ними данных.
        /// </summary>
        /// <param name="brd">Границы распределения.</param>
        /// <param name="cov">Защитные слои зон.</param>
        /// <param name="var">Флаги, определяющие сегменты, в которых нужно строить распределение.</param>
        /// <returns>True - если все нормально, в противном случае - false.</returns>
        public bool SetBorder(Types.RbcrPointArray brd, double[] cov, bool[] var)
        {
            // All three arrays are needed together because the border is drawn as points with
            // matching covers and flags.
            if (null == brd || null == cov || null == var)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
                return false;
            }
            // Check border point count and segments coount.
            if (brd.Count != cov.Length || cov.Length != var.Length)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.IndexOutOfRange;
                return false;
            }
            try
            {
			    // The inputs are copied, so later caller changes do not alter the stored border.
			    this.ObjDistributionBorder = new Types.RbcrPointArray(brd);
                this.ObjCover = new double[cov.Length];
                cov.CopyTo(this.ObjCover, 0);
                this.ObjSegmentVariable = new bool[var.Length];
                var.CopyTo(this.ObjSegmentVariable, 0);
                return true;
            }
            catch
            {
                return false;
            }
        }
        /// <summary>
        /// Устанавливает параметры границы распределения.
        /// </summary>
        /// <param name="data">Объект RBCR, содержащий данные для отрисовки.</param>
        /// <returns>True - если все нормально, иначе - false.</returns>
        protected override bool DrawDistributionBorder(Autodesk.SOLRADEX.Reinforcement.IRbcrDotData data)
        {
            if (null == data)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
                return false;
            }
            // Reset return value.
            bool retval = this.ED_SetDistributionBorder(data, this.ObjDistributionBorder, this.Cover);
            // Create new list.
            List<int> active = new List<int>();
            // Only the indices of flagged segments are passed on, so an all-false array yields an
            // empty list.
            for (int i = 0; i < this.SegmentVariable.Length; i++)
            {
                if (this.SegmentVariable[i])
                {
                    active.Add(i);
                }
            }
            // Add variable segments.
            retval &= ED_SetDistributionVarSegmentIdx(data, active.ToArray());
            return retval;
        }
        #endregion
    }

}
