using SOLRADEX.GardeTro.RBCSGeometry;
using SOLRADEX.GardeTro.RBCSMachinings;

namespace SOLRADEX.GardeTro
{
    namespace RBCSParts
    {
		/// <summary>
		/// Класс детали
		/// </summary>
        public abstract class RbcsPart : RbcsBasePart
        {
            #region Поля класса
            // Признак подетали комплексного компонента
            internal int subPartFlag;
            // Семейство детали
            internal string family;
            // Количество сегментов сечения
            internal long numOfSegments;
            // Признак базовой детали
            internal bool isBasePart;
            // Обработки детали
            internal RbcsCollection<RbcsMachining> machinings = new RbcsCollection<RbcsMachining>();
            // Минимальный и максимальный габарит детали (читаются из базы)
            internal Point3d m_minB_Point;
            internal Point3d m_maxB_Point;
            #endregion

            #region Инициализация детали

		    /// <summary>
		    /// Конструктор 
		    /// </summary>
            public RbcsPart()
            {
            }

		    /// <summary>
		    /// Конструктор по индексу детали
		    /// </summary>
		    /// <param name="PartID">Индекс детали.</param>
            public RbcsPart(int PartID) : base(PartID)
            {

            }

		    // Деструктор
            ~RbcsPart()
            {
            }

        #endregion
        #region Публичные свойства

            /// <summary>
            /// Является ли деталь подетали комплекного компонента.
            /// </summary>
            public int isSubPart { get { return subPartFlag; } set { subPartFlag = value; } }

            /// <summary>
            /// Семейство детали
            /// </summary>
            public string Family { get { return family; } set { family = value; } }

            /// <summary>
            /// Свойтво, предоставляющее минимальный габарит детали
            /// </summary>
            public Point3d MinBPoint { get { return m_minB_Point; } }


            /// <summary>
            /// Свойство, предоставляющее максимальный габарит детали
            /// </summary>
            public Point3d MaxBPoint { get { return m_maxB_Point; } }

            /// <summary>
            /// Количество сегментов из которых состоит сечение.
            /// </summary>
            public long NumOfSegments { get { return numOfSegments; } set { numOfSegments = value; } }

            /// <summary>
            /// Коллекция обработок примененных к детали
            /// </summary>
            public RbcsCollection<RbcsMachining> Machinings { get { return machinings; } }

            /// <summary>
            /// Является ли деталь базовой
            /// </summary>
            public bool IsBasePart {get{ return isBasePart;} set{ isBasePart = value;}}

        #endregion
        }
    }
}
