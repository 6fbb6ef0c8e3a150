using SOLRADEX.GardeTro.RBCSGeometry;

namespace SOLRADEX.GardeTro
{
    namespace RBCSParts
    {
		/// <summary>
		/// Класс пользовательского сварного шва
		/// </summary>
        public class RbcsUserWeld : RbcsWeld
        {
            #region Инициализация пользовательского сварного шва

            /// <summary>
            /// Конструктор 
            /// </summary>
            public RbcsUserWeld() : base ()
            {
            }

            /// <summary>
            /// Конструктор по индексу шва
            /// </summary>
            /// <param name="WeldID">Индекс шва.</param>
            public RbcsUserWeld(int WeldID) : base(WeldID)
            {
            }

            /// <summary>
            /// Деструктор
            /// </summary>
            ~RbcsUserWeld()
            {
            }
            #endregion

            #region Поля класса
            /// <summary>
            /// Вертеж пользовательского сварного шва
            /// </summary>
            internal WeldUserWay way;
            #endregion
            #region Публичные методы
            /// <summary>
            /// Задание траектории пользовательского сварного шва.
            /// </summary>
            /// <param name="way">Вертеж шва</param>
            public void SetWay(WeldUserWay way)
            {
                // The way object is kept by reference, not copied, so later changes to it are seen
                // by this weld.
                this.way = way;
            }

            #endregion
        }
    }
}
