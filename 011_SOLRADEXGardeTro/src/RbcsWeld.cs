using SOLRADEX.GardeTro.RBCSGeometry;

namespace SOLRADEX.GardeTro
{
    namespace RBCSParts
    {
        /// <summary>
        /// Класс сварного шва.
        /// </summary>
        public class RbcsWeld : RbcsConnector
        {
            #region Конструкторы
			/// <summary>
            /// Конструктор 
            /// </summary>
            public RbcsWeld() : base ()
            {
            }

            /// <summary>
            /// Конструктор по индексу шва.
            /// </summary>
            /// <param name="WeldID">Индекс шва</param>
            public RbcsWeld(int WeldID) : base(WeldID)
            {
            }

            /// <summary>
            /// Деструктор
            /// </summary>
            ~RbcsWeld()
            {
            }
            #endregion

            #region Поля класса
            //Размер шва A
            internal double weldSizeA;
            //Размер шва B
            internal double weldSizeB;
            //Угол шва
            internal double weldAngle;
            //Корень шва
            internal double weldRoot;
            //Зазор A
            internal double weldGapA;
            //Зазор B
            internal double weldGapB;
            //Толщина шва
            internal double weldThick;
            //Тип сварного шва
            internal int weldType;
            //Метка сварки
            internal int weldMarking;
            //Состояние сварного шва
            internal int status;
            //Катет шва A
            internal int weldLegA;
            //Катет шва B
            internal int weldLegB;
            //Прерывистый шов
            internal bool isWeldIntermittent;
            //Шахматный шов
            internal bool isWeldStaggered;
            //Направление шва A
            internal Vector3d weldDirA;
            //Направление шва B
            internal Vector3d weldDirB;
            //Идентификатор мастер детали
            internal int masterPart;
            //Идентификатор слейв детали
            internal int slavePart;
            //Выпуклости сегментов шва
            internal RbcsCollection<double> weldBulges = new RbcsCollection<double>();
            //Точки шва
            internal RbcsCollection<Point3d> weldPoints = new RbcsCollection<Point3d>();
            //Вектор оси проката к сварному шву стыка мастера
            internal RbcsCollection<Vector3d> wayMasterVector = new RbcsCollection<Vector3d>();
            //Вектор оси проката к сварному шву стыка слейва
            internal RbcsCollection<Vector3d> waySlaveVector = new RbcsCollection<Vector3d>();
            #endregion

            #region Публичные свойства
            /// <summary>
            /// Свойство детали WeldType - задает тип стыка. 
            /// </summary>
            public int WeldType
            {
                // Weld fields are plain storage with no range checks.
                get { return weldType; }
                set { weldType = value; }
            }

            /// <summary>
            /// Свойство детали MarkWeld - задает метку сварного шва. 
            /// </summary>
            public int WeldMarking
            {
                get { return weldMarking; }
                set { weldMarking = value; }
            }

            /// <summary>
            /// Свойство детали WeldThick - задает размер сварного шва. 
            /// </summary>
            public double WeldThick
            {
                get { return weldThick; }
                set { weldThick = value; }
            }

            /// <summary>
            /// Состояние сварного шва.
            /// </summary>
            public int Status
            {
                // Status has no public setter; it is written only inside the assembly through the
                // internal field.
                get { return status; }
            }

            /// <summary>
            /// Этот флаг позволяет задать состояние стыка как прерывистый. 
            /// </summary>
            public bool IsWeldIntermittent
            {
                get { return isWeldIntermittent; }
                set { isWeldIntermittent = value; }
            }

            /// <summary>
            /// Этот флаг позволяет задать состояние стыка как шахматный. 
            /// </summary>
            public bool IsWeldStaggered
            {
                get { return isWeldStaggered; }
                set { isWeldStaggered = value; }
            }

            /// <summary>
            /// Задается тезирование мастер детали.
            /// </summary>
            public int MasterPart
            {
                // Master and slave are stored as part indices, not object references.
                get { return masterPart; }
                set { masterPart = value; }
            }

            /// <summary>
            /// Задается тезирование слейв детали.
            /// </summary>
            public int SlavePart
            {
                get { return slavePart; }
                set { slavePart = value; }
            }

            /// <summary>
            /// Вектор оси проката к сварному шву стыка мастера
            /// </summary>
            public RbcsCollection<Vector3d> WayMasterVector { get { return wayMasterVector; } }

            /// <summary>
            /// Вектор оси проката к сварному шву стыка слейва
            /// </summary>
            public RbcsCollection<Vector3d> WaySlaveVector { get { return waySlaveVector; } }
            #endregion
        }

        /// <summary>
        /// Подкласс - сегмент для описания пользовательского сварного шва
        /// </summary>
        public class WeldSegment
        {
            #region Конструктор
            /// <summary>
            /// Конструктор 
            /// </summary>
            public WeldSegment()
            {
            }
            #endregion

            #region Поля класса
            /// <summary>
            /// массив точек в мастере для обработки
            /// </summary>
            internal RbcsCollection<Point3d> points = new RbcsCollection<Point3d>();
            /// <summary>
            /// Коллекция диапазонов и длин сегментов
            /// </summary>
            internal RbcsCollection<WeldFrag> frags = new RbcsCollection<WeldFrag>();
            #endregion

            #region Свойства
            /// <summary>
            /// Количество точек сегментов
            /// </summary>
            public int Count
            {
                // Count is the number of points only; fragments are counted separately.
                get { return points.Count; }
            }
            #endregion

            #region Публичные методы
            /// <summary>
            /// Метод GetPoint API возвращает массив класса Point3d, 
            /// который является указателем для заданного индекса.
            /// </summary>
            /// <param name="index">Координаты точки индекса.</param>
            /// <returns>Возврат точки по индексу</returns>
            public Point3d GetPoint(int index)
            {
                // An index equal to Count falls back to the last point; larger or negative indices
                // still throw, and an empty list always throws.
                if (points.Count > index)
                {
                    return points[index];
                }
                else
                {
                    return points[index - 1];
                }
            }

            /// <summary>
            /// Метод SetFrag API устанавливает диапазоны и длины пользовательских сварных швов.
            /// </summary>
            /// <param name="frag">Фрагмент для установки.</param>
            public void SetFrag(WeldFrag frag)
            {
                // Fragments are appended and never merged, so the same range can be added twice.
                frags.Add(frag);
            }

            /// <summary>
            /// Метод ClearFrags API, который очищает массив диапазонов.
            /// </summary>
            public void ClearFrags()
            {
                frags.Clear();
            }
            #endregion
        }

        /// <summary>
        /// Класс - фрагмент траектории сварного шва.
        /// Может быть построена для пользователя автоматически или вручную. 
        /// </summary>
        public class WeldFrag
        {
            #region Конструкторы
            /// <summary>
            /// Конструктор по умолчанию
            /// </summary>
            public WeldFrag()
            { 
            }

            /// <summary>
            /// Конструктор с вызчисленними значениями спаймов и окончаний
            /// </summary>
            /// <param name="spoint">Начало среза сварки, представленная в процентах от длины сегмента (значение между 0 и 1).</param>
            /// <param name="epoint">Конец среза сварки, представленная в процентах относительно длины сегмента (значение между 0 и 1)</param>
            public WeldFrag(double spoint, double epoint)
            {
                // Nothing checks that the start and end lie between 0 and 1 or that the start is
                // before the end.
                SPoint = spoint;
                EPoint = epoint;
            }

            /// <summary>
            /// Конструктор с значениями спайма окончания и направления 
            /// </summary>
            /// <param name="spoint">Начало среза сварки, представленная в процентах от длины сегмента (значение между 0 и 1).</param>
            /// <param name="epoint">Конец среза сварки, представленная в процентах относительно длины сегмента (значение между 0 и 1).</param>
            /// <param name="direct">Направление сегмента относительно обычного пользовательского сварного шва по умолчанию( значение между 0 до 7).
            /// </param>
            public WeldFrag(double spoint, double epoint, int direct)
            {
                SPoint = spoint;
                EPoint = epoint;
                Direct = direct;
            }
            #endregion

            #region Публичные поля
            /// <summary>
            /// Начало среза сварки, представленная в процентах от длины сегмента (значение между 0 и 1).
            /// </summary>
            public double SPoint;

            /// <summary>
            /// Конец среза сварки, представленная в процентах относительно длины сегмента (значение между 0 и 1)
            /// </summary>
            public double EPoint = 1d;

            /// <summary>
            /// Направление сегмента относительно обычного пользовательского сварного шва по умолчанию( значение между 0 до 7)
            /// </summary>
            public int Direct;
            #endregion
        }
    }
}
