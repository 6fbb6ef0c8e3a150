using SOLRADEX.GardeTro.RBCSGeometry;

namespace SOLRADEX.GardeTro
{
    namespace RBCSParts
    {
		/// <summary>
		/// Класс детали из списка стандартных изделий
		/// </summary>
        public class RbcsUOPart : RbcsBasePart
        {
            #region Поля класса
            /// <summary>
            /// Catalogue-part values are plain storage; no setter checks sizes, scales or names.
            /// </summary>
            private double m_SizeX;
            private double m_SizeY;
            private double m_SizeZ;
            /// <summary>
            /// Scales are not given a default here, so they stay 0 until set; a zero scale
            /// collapses that axis if it is applied as a multiplier.
            /// </summary>
            private double m_ScaleX;
            private double m_ScaleY;
            private double m_ScaleZ;
            private double m_weight;
            private double m_boltExt;
            /// <summary>
            /// Symmetry and DBMetric are integer codes whose meanings are kept by the code that
            /// fills them.
            /// </summary>
            private int m_symmetry;
            private int m_dbMetric;
            /// <summary>
            /// The catalogue and element names are stored as given and may be null when nothing has
            /// filled them.
            /// </summary>
            private string m_sDBName;
            private string m_sDBUserElemName;
            private string m_sFamilyName;
            private string m_sCategory;
            private string m_sSymbol3D;
            private string m_sSymbolXY;
            private string m_sSymbolXZ;
            private string m_sSymbolYZ;
            #endregion

            #region Инициализация детали из списка стандартных изделий

            /// <summary>
            /// Конструктор 
            /// </summary>
            public RbcsUOPart() : base()
            {
            }

            /// <summary>
            /// Конструктор по индексу детали эталона.
            /// </summary>
            /// <param name="IDUOPart">Индекс детали эталона.</param>
            public RbcsUOPart(int IDUOPart) : base(IDUOPart)
            {
            }

            /// <summary>
            /// Деструктор
            /// </summary>
            ~RbcsUOPart()
            {
            }


            #endregion

            #region Публичные свойства детали

            /// <summary>
            /// Размер детали эталона по X.
            /// </summary>
            public double SizeX { get { return m_SizeX; } set { m_SizeX = value; } }

            /// <summary>
            /// Размер детали эталона по Y.
            /// </summary>
            public double SizeY { get { return m_SizeY; } set { m_SizeY = value; } }

            /// <summary>
            /// Размер детали эталона по Z.
            /// </summary>
            public double SizeZ { get { return m_SizeZ; } set { m_SizeZ = value; } }

            /// <summary>
            /// Масштаб детали эталона по X.
            /// </summary>
            public double ScaleX { get { return m_ScaleX; } set { m_ScaleX = value; } }

            /// <summary>
            /// Масштаб детали эталона по Y.
            /// </summary>
            public double ScaleY { get { return m_ScaleY; } set { m_ScaleY = value; } }

            /// <summary>
            /// Масштаб детали эталона по Z.
            /// </summary>
            public double ScaleZ { get { return m_ScaleZ; } set { m_ScaleZ = value; } }

            /// <summary>
            /// Вес детали эталона.
            /// </summary>
            public double Weight { get { return m_weight; } set { m_weight = value; } }

            /// <summary>
            /// Расширения под размеры болта детали эталона.
            /// </summary>
            public double BoltExt { get { return m_boltExt; } set { m_boltExt = value; } }

            /// <summary>
            /// Симметричность детали эталона.
            /// </summary>
            public int Symmetry { get { return m_symmetry; } set { m_symmetry = value; } }

            /// <summary>
            /// Тип класификаторной конструкции, по детали которой идет предоставляется информация.
            /// </summary>
            public int DBMetric { get { return m_dbMetric; } set { m_dbMetric = value; } }

            /// <summary>
            /// Имя класса для детали эталона из каталога эталонов, по которому синтезируются все детали.   
            /// </summary>
            public string sDBName { get { return m_sDBName; } set { m_sDBName = value; } }

            /// <summary>
            /// Имя класса детали эталона из каталога эталонов, по которому синтезируется данная деталь.
            /// </summary>
            public string sDBUserElemName { get { return m_sDBUserElemName; } set { m_sDBUserElemName = value; } }

            /// <summary>
            /// Имя, определяющее семейство детали в списке стандартных изделий.
            /// </summary>
            public string sFamilyName { get { return m_sFamilyName; } set { m_sFamilyName = value; } }

            /// <summary>
            /// Имя, определяющее категорию доп. отчетов в списке стандартных изделий.
            /// </summary>
            public string Category { get { return m_sCategory; } set { m_sCategory = value; } }

            /// <summary>
            /// Обобщенное 3D-условное изображение детали.
            /// </summary>
            public string Symbol3D { get { return m_sSymbol3D; } set { m_sSymbol3D = value; } }

            /// <summary>
            /// Обобщенное условное изображение детали по XY.
            /// </summary>
            public string SymbolXY { get { return m_sSymbolXY; } set { m_sSymbolXY = value; } }

            /// <summary>
            /// Обобщенное условное изображение детали по XZ.
            /// </summary>
            public string SymbolXZ { get { return m_sSymbolXZ; } set { m_sSymbolXZ = value; } }

            /// <summary>
            /// Обобщенное условное изображение детали по YZ.
            /// </summary>
            public string SymbolYZ { get { return m_sSymbolYZ; } set { m_sSymbolYZ = value; } }

        #endregion
        }
    }
}
