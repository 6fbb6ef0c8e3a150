namespace SOLRADEX.RbcrCommon.Structures
{
    /// <summary>
    /// Представляет общее расположение стержней (распределенная арматура).
    /// </summary>
    public abstract class RbcrRnfDistribution : RbcrRnfEntity
    {
        #region Member Variables
        /// <summary>
        /// Хранит дополнительный идентификатор обекта.
        /// Идентификатор стержня, который содержит данные.
        /// </summary>
        protected int ObjShapeId;

        /// <summary>
        /// Точки вставки стержней.
        /// </summary>
        protected Types.RbcrPointArray ObjPoints;
        #endregion

        #region Constructor
        /// <summary>
        /// Создает экземпляр класса.
        /// </summary>
        public RbcrRnfDistribution()
		{
			// The array is created empty here so Points is never null even before a read or draw
			// fills it.
			ObjPoints = new Types.RbcrPointArray();
        }
        #endregion

        #region Properties
        /// <summary>
        /// Получает или устанавливает точки вставки стержней арматурного ряда.
        /// При чтении класса возвращает только точки вставки стержней, объявленных в каталоге.
        /// При создании перерасчитывает точки вставки согласно объявленным параметрам.
        /// </summary>
        public virtual Types.RbcrPointArray Points
        {
            get
            {
                // Returns the live array, not a copy, so callers that change it change the stored
                // insertion points.
                return this.ObjPoints;
            }
        }
        #endregion
    }
}
