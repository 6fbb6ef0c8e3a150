using SOLRADEX.GardeTro.RBCSGeometry;

namespace SOLRADEX.GardeTro
{
    namespace RBCSParts
    {
        /// <summary>
        /// Класс для создания пользовательского шва
        /// Как для стыковых и нестыковых типов пользовательских сварных швов
        /// </summary>
        public class WeldUserWay
        {
            #region
            /// <summary>
            /// База для всех шагов для определения точной траектории
            /// пользовательских сварных швов.
            /// </summary>
            internal RbcsCollection<WeldUserSegment> segments = new RbcsCollection<WeldUserSegment>();
            #endregion

            #region Конструктор
            /// <summary>
            /// Конструктор 
            /// </summary>
            public WeldUserWay()
            {
            }
            #endregion

            #region Публичные свойства
            /// <summary>
            /// Индексатор, предоставляющий доступ к сегменту пользовательского сварного шва для просмотра или изменения.
            /// Если index сегмент пограничного сварного шва PolyPath, то index начало с первого сегмента. 
            /// </summary>
            public WeldUserSegment this[int index]
            {
                get
                {
                    // An index equal to Count returns the last segment; with no segments, any
                    // index throws.
                    if (segments.Count > index)
                    {
                        return segments[index];
                    }
                    else
                    {
                        return segments[index - 1];
                    }
                }
            }
            #endregion

            #region Публичные методы
            /// <summary>
            /// Метод Add используется для сегментов, содержащих Массив точек обозначающий начало, 
            /// середину и конец сегмента пользовательского сварного шва.
            /// </summary>
            /// <param name="segment">Сегмент для добавления.</param>
            public void Add(WeldUserSegment segment)
            {
                // Segments are appended in order of the path; nothing checks for duplicates or
                // null.
                segments.Add(segment);
            }

            /// <summary>
            /// Количество сегментов сварного шва
            /// </summary>
            /// <returns>Количество сегментов сварного шва</returns>
            public int Count()
            {
                return segments.Count;
            }
            #endregion
        }



        /// <summary>
        /// Подкласс, который позволяет хранить, сегменты,  содержащие массив точек, описать
        /// точки линии траектории сварки. Будет описан начало, середина и конец пути сварки,.
        /// </summary>
        public class WeldUserSegment
        {
            // массив точек сегментов
            /// <summary>
            /// Коллекция точек сегментов.
            /// </summary>
            public RbcsCollection<Point3d> Points = new RbcsCollection<Point3d>();

            // массив векторов сегментов
            /// <summary>
            /// Коллекция векторов сегментов
            /// </summary>
            public RbcsCollection<Vector3d> Normals = new RbcsCollection<Vector3d>();

            // массив выпуклостей сегментов
            /// <summary>
            /// Коллекция выпуклостей сегментов.
            /// </summary>
            public RbcsCollection<double> Bulges = new RbcsCollection<double>();
        }
    }
}
