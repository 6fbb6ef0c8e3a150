using SOLRADEX.GardeTro.RBCSGeometry;
using SOLRADEX.GardeTro.RBCSMachinings;

namespace SOLRADEX.GardeTro
{
    namespace RBCSParts
    {
  		/// <summary>
		/// Класс листовой детали
		/// </summary>
        public class RbcsPlate : RbcsPart
        {
            #region Поля класса
            // Длина листовой детали
            internal double length;
            // Толщина листовой детали
            internal double thick;
            // Ширина листовой детали
            internal double width;
            // Радиус листовой детали
            internal double plateRadius;
            // Смещение от поверхности
            internal double offset;
            // Смещение по X
            internal double dx;
            // Смещение по Y
            internal double dy;
            // Смещение по Z
            internal double dr;
            // Тип листовой детали
            internal int plateType;
            // Сторона установки листовой детали
            internal int insertSurf;
            // Метод обработки поверхностей
            internal string finishSurface;
            // Расстояния от вершин до точек фаски
            internal RbcsCollection<double> chamfDist1 = new RbcsCollection<double>();
            // Вторые расстояния от вершин до точек фаски
            internal RbcsCollection<double> chamfDist2 = new RbcsCollection<double>();
            // Радиусы фасок
            internal RbcsCollection<double> chamfRadius = new RbcsCollection<double>();
            // Типы скосов на вершинах
            internal RbcsCollection<int> chamfType = new RbcsCollection<int>();
            // Выпуклости сегментов
            internal RbcsCollection<double> bulge = new RbcsCollection<double>();
            // Начальные точки сегментов
            internal RbcsCollection<Point3d> startSegPoints = new RbcsCollection<Point3d>();
            #endregion

            #region Инициализация листовой детали

            /// <summary>
            /// Конструктор 
            /// </summary>
            public RbcsPlate() : base()
            {
            }

            /// <summary>
            /// Конструктор по индексу листовой детали.
            /// </summary>
            /// <param name="PlateID">Индекс листовой детали.</param>
            public RbcsPlate(int PlateID) : base(PlateID)
            {
            }

            /// <summary>
            /// Деструктор
            /// </summary>
            ~RbcsPlate()
            {
            }

        #endregion
        #region Публичные свойства

            /// <summary>
            /// Тип листовой детали.(регулярная или нет)
            /// </summary>
            public int PlateType {
                // Setting the type to 2 discards any start points and bulges already stored, so
                // the free contour has to be filled again after the type is set, not before.
                get { return plateType; }
                set 
                {
                    plateType = value;
                    // Only the value 2 triggers the clearing; every other value leaves
                    // startSegPoints and bulge as they were.
                    if (plateType == 2)
                    {
                        startSegPoints.Clear();
                        bulge.Clear();
                    }
                }
            }

            /// <summary>
            /// Сторона установки листовой детали.
            /// </summary>
            public int InsertSurf
            {
                get { return insertSurf; }
                set
                {
                    insertSurf = value;
                    // Values 0, 1 and 2 recompute offset from the current thickness; any other
                    // value, including 3, keeps the previous offset, and only 3 unlocks the Offset
                    // setter.
                    switch (insertSurf)
                    {
                        case 0:
                            offset = 0;
                            break;
                        case 1:
                            // Example: with thick = 20, side 1 gives offset = -10 and side 2 gives
                            // offset = 10.
                            offset = -0.5 * thick;
                            break;
                        case 2:
                            offset = 0.5 * thick;
                            break;
                    }
                }
            }

            /// <summary>
            /// Типы скосов на вершинах листовой детали.
            /// Каждый элемент коллекции описывает вершину листовой детали,
            /// в той же координатной системе, что и вершины описывающие 
            /// контур детали. В зависимости от значения элемента коллекции,
            /// соответствующего конкретной вершине, на поверхности детали будет
            /// создан соответствующий скос.
            /// </summary>
            public RbcsCollection<int> ChamfType { get { return chamfType; } }

            /// <summary>
            /// Длина листовой детали
            /// </summary>
            public double Length { get { return length;}set { length = value;}}

            /// <summary>
            /// Толщина листовой детали
            /// </summary>
            public double Thick 
			{ 
                // Thickness and insert side both drive offset, so either one may be set first and
                // the result is the same.
                get { return thick; } 
                set 
                { 
                    thick = value;
                    // This switch repeats the one in InsertSurf; a change to the offset rule has
                    // to be made in both places or the two setters will disagree.
                    switch (insertSurf)
                    {
                        case 0:
                            offset = 0;
                            break;
                        case 1:
                            offset = -0.5 * thick;
                            break;
                        case 2:
                            offset = 0.5 * thick;
                            break;
                    }
                } 
            }//Толщина листовой детали


            /// <summary>
            /// Ширина листовой детали
            /// </summary>
            public double With { get { return width;} set { width = value;}}//Ширина листовой детали

            /// <summary>
            /// Смещение от поверхности
            /// </summary>
            public double Offset 
            { 
                get { return offset; }
                // Writes are silently dropped unless insertSurf is 3, so InsertSurf must be set to
                // 3 before a custom offset is assigned.
                set { if (insertSurf == 3) offset = value; }
            }

            /// <summary>
            /// Радиус листовой детали.
            /// Применим в случае, если деталь регулярная и имеет форму окружности.
            /// </summary>
            public double PlateRadius {get{return plateRadius;}set{plateRadius = value;}}//Радиус листовой детали

            /// <summary>
            /// Смещение листовой детали в системе координат WCS по X.
            /// При сгибании листовой детали, этот сдвиг можно трактовать как 
            /// плечо. 
            /// </summary>
            public double Dx{get{return dx;}set{dx = value;}}

            /// <summary>
            /// Смещение листовой детали в системе координат WCS по Y.
            /// При сгибании листовой детали, этот сдвиг можно трактовать как 
            /// плечо. 
            /// </summary>
            public double Dy{get{return dy;}set{dy = value;}}

            /// <summary>
            /// Смещение листовой детали в системе координат WCS по Z.
            /// При сгибании листовой детали, этот сдвиг можно трактовать как 
            /// плечо. 
            /// </summary>
            public double Dr {get{return dr;}set{dr = value;}}

            /// <summary>
            /// Расстояния от вершин до точек определяющих фаску. 
            /// </summary>
            public RbcsCollection<double> ChamfDist1 { get { return chamfDist1; } }

            /// <summary>
            /// Расстояния от вершин до точек определяющих фаску, и используемые для определения
            /// формы элементов скоса (если в качестве элемента придать чему-то скругление
            /// или его увести в сторону). 
            /// </summary>
            public RbcsCollection<double> ChamfDist2 { get { return chamfDist2; } }

            /// <summary>
            /// Радиусы фасок на кромке листовой детали.
            /// Каждый элемент коллекции описывает радиус фаски листовой детали,
            /// соответствующей конкретной вершине, в той же координатной системе,
            /// что и вершины примонтипованные к плоскости детали.
            /// </summary>
            public RbcsCollection<double> ChamfRadius { get { return chamfRadius; } }


            /// <summary>
            /// Выпуклости сегментов листовой детали.
            /// При положительном bulge лист остается выпуклым.
            /// </summary>
            public RbcsCollection<double> Bulge { get { return bulge; } }


            /// <summary>
            /// Метод обработки поверхностей детали:
            /// HU_NON - Отсутствует обработка.;
            /// HU_GN - Шлифование деталей;
            /// HU_TR - Обработка деталей протиркой без использования щеток;
            /// HU_TRB - Обработка деталей протиркой с использованием щеток;
            /// HU_VB - Пескоструйная очистка с использованием подачи сухого
            /// абразива в направленной струе сжатого воздуха. Обработка в специальных камерах;
            /// HU_RVB - Пескоструйная очистка в специальной камере. Абразив подается в вакуумируемую
            /// камеру и с заданным давлением вдавливается во внутренние углы поверхностей
            /// соответствующей детали. В результате оголяется металл и оксидный слой удаляется.
            /// Этот метод позволяет обрабатывать не только внешние поверхности, но и внутренние, не открытые;
            /// HU_HB - Жидкостная очистка с использованием направленной струи воды (высоково обработка);
            /// HU_WTB - Жидкостная очистка деталей струей воды без абразиваы;
            /// HU_WRB - }Жидкостная очистка с использованием щетки;
            /// HU_WB - Жидкостная очистка с применением абразивной смеси (пульпированный абразив);
            /// HU_WSB - Очистка с использованием спецраствора, т.е. амиачно-содовый раствор;
            /// HU_RB - Очистка роторным способом (отливка методом литья под сжатием с высокой скоростью);
            /// HU_FB - Очистка с помощью свободного преобразователя частот;
            /// HU_TB - Фрикционная очистка с помощью высоковращающихся металлических щеток;
            /// Возможные комбинации:
            /// -роторный метод +протираня+[щетка]+фрикционная очистка+шлифование;
            /// -роторный метод +жидкостная [щетка] +фрикционная очистка+шлифование;
            /// -роторный метод +фрикционная очистка+шлифование;
            /// -протираня+[щетка]+ фрикционная очистка +шлифование;
            /// -[щетка]+ фрикционная очистка +шлифование;
            /// -фрикционная очистка +шлифование;
            /// </summary>
            public string FinishSurface
            {
                get { return finishSurface; }
                set { finishSurface = value; }
            }

            /// <summary>
            /// Найти коллекцию отрезков сегментов 
            /// </summary>
            public RbcsCollection<Point3d> StartSegPoint
            {
                // The collection is returned by reference and callers fill it directly; setting
                // PlateType to 2 clears it.
                get { return startSegPoints; }
            }
            #endregion
        }
    }
}
