namespace SOLRADEX.RbcrCommon.Structures
{
    /// <summary>
    /// Класс, представляющий свободное распределение (произвольное расположение стержней).
    /// Используется для создания отдельных стержней.
    /// </summary>
    public abstract class RbcrRnfDistributionPointEntity : RbcrRnfDistribution
    {
        /// <summary>
        /// Создает экземпляр класса.
        /// </summary>
        public RbcrRnfDistributionPointEntity()
        {
        }
    }
}
