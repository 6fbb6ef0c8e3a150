using SOLRADEX.GardeTro.RBCSGeometry;
using SOLRADEX.GardeTro.RBCSParts;
using SOLRADEX.GardeTro.RBCSMachinings;

namespace SOLRADEX.GardeTro
{
    namespace RBCSParts
    {
        /// <summary>
        /// Класс, определяющий полную траекторию автоматического сварного шва,. 
        /// Не будет действовать на детали, которые не имеют поверхность.
        /// Содержит коллекции, которые описывают детали.
        /// </summary>
        public class WeldAutoWay
        {


            #region Конструктор
            /// <summary>
            /// Конструктор 
            /// </summary>
            public WeldAutoWay()
            {
            }
            #endregion

            #region Поля класса
            /// <summary>
            /// Траектория для автоматической плавки
            /// </summary>
            internal RbcsCollection<WeldSegment> segments = new RbcsCollection<WeldSegment>();
            #endregion

            #region Публичные свойства
            /// <summary>
            /// Количество фрагментов вдоль траектории плавки.
            /// </summary>
            public short NumberFrags
            {
                get
                {
                    // Sums fragments over all segments, e.g. segments with 3 and 2 fragments give
                    // 5.
                    int Number = 0;
                    for (int i = 0; i < segments.Count; i++)
                    {
                        Number += segments[i].frags.Count;
                    }
                    // The cast to short wraps past 32767 fragments.
                    return (short)Number;
                }
            }

            /// <summary>
            /// Индексатор, предоставляющий доступ к сегменту пользовательского сварного шва для просмотра или изменения.
            /// Если index сегмент пограничного сварного шва PolyPath, то index начало с первого сегмента. 
            /// </summary>
            public WeldSegment this[int index]
            {
                get
                {
                    // An index equal to Count returns the last segment; other out-of-range indices
                    // throw.
                    if (segments.Count > index)
                    {
                        return segments[index];
                    }
                    {
                        return segments[index - 1];

                    }
                }
            }

            /// <summary>
            /// колличество сегментов
            /// </summary>
            public int Count
            {
                get{ return segments.Count;}
            }
            #endregion

            #region Публичные методы
            /// <summary>
            /// Метод ClearFrags API - доступ к объекту очистке всего набора фрагментов.
            /// </summary>
            public void ClearFrags()
            {
                for (int i = 0; i < segments.Count; i++)
                {
                    // Only the fragments are cleared; segments and their points remain.
                    segments[i].frags.Clear();
                }
            }
            #endregion
        }
    }
}
