using System.Collections;

using SOLRADEX.GardeTro.RBCSGeometry;
using SOLRADEX.GardeTro.RBCSMachinings;
namespace SOLRADEX.GardeTro
{
    namespace RBCSParts
    {
        /// <summary>
        /// Класс профильной детали.
        /// </summary>
        public class RbcsProfile : RbcsPart
        {
            #region Поля класса
            // параметры сечения
            internal double flangeWidth;
            /// <summary>
            /// Section sizes below are read-only to outside callers; only GetDimensionByPoint in
            /// this class writes depth, centroidZ, shearCenterZ and flangeThickness.
            /// </summary>
            internal double depth;
            internal double rootRadius;
            internal double toeRadius;
            internal double flangeThickness;
            internal double webThickness;
            internal double shearCenterY;
            internal double shearCenterZ;
            internal double centroidY;
            internal double centroidZ;
            internal double alfa;
            internal double bodyLength;
            internal double length;
            internal double rotateAngle;
            internal double pathAngle;
            internal double gap;
            internal double massCentr;
            internal double surface;
            internal double secArea;
            internal double secPerimeter;
            internal double paramByPoint;
            internal string secType;
            internal long secSymm;
            internal long interPoly;
            internal long interBody;
            internal long partType;
            internal int secId;
            internal int divSeg;
            internal int refPart;
            internal string pathType;
            internal string dxExt;
            internal string dyExt;
            internal string extraText;
            internal string profDescript;
            // точки и векторы пути сечения
            internal Point3d sPoint;
            internal Point3d ePoint;
            internal Point3d sPathPoint;
            internal Point3d ePathPoint;
            internal Point3d middlePoint;
            internal Point3d refPoint;
            internal Vector3d fullPath;
            internal Vector3d full3DPath;
            internal Vector3d spiralPath;
            internal Vector3d bentNormal;
            internal string finishSurface;
            // Set by the processor when it reads built-up and segmented sections from the
            // drawing: path end points in the first plate's frame, the plate thickness and
            // outer radius, the second size, the weight and the angle.
            internal Point3d Centroid;
            internal Point3d pathEndPoint;
            internal Point3d FirstPoint;
            internal Point3d SecondPoint;
            internal double thick;
            internal double out_radius;
            internal long size2;
            internal double weight;
            internal double Angle;
            // массивы сечений
            /// <summary>
            /// Контур профильной детали
            /// </summary>
            private RbcsCollection<RbcsBasePart> m_arraySecRbcs;
            /// <summary>
            /// Вспомагательный массив поверхностей сечения по первому набору точек.
            /// </summary>
            private ArrayList m_arraySurfZero;
            /// <summary>
            /// Вспомагательный массив поверхностей сечения по второму набору точек.
            /// </summary>
            private ArrayList m_arraySurfOne;
            // коллекции детали
            internal RbcsCollection<double> pathBulges = new RbcsCollection<double>();
            /// <summary>
            /// Collections are created here and never replaced, so the property getters never
            /// return null and callers add to them in place.
            /// </summary>
            internal RbcsCollection<double> resDoubles = new RbcsCollection<double>();
            internal RbcsCollection<int> connIds = new RbcsCollection<int>();
            internal RbcsCollection<Plane> hPlanes = new RbcsCollection<Plane>();
            internal RbcsCollection<Plane> vPlanes = new RbcsCollection<Plane>();
            internal RbcsCollection<Plane> ePlanes = new RbcsCollection<Plane>();
            internal RbcsCollection<Point3d> resPoint = new RbcsCollection<Point3d>();
            internal RbcsCollection<Point3d> pathPoints = new RbcsCollection<Point3d>();
            internal RbcsCollection<Vector3d> pathNormals = new RbcsCollection<Vector3d>();
            internal RbcsCollection<Vector3d> resVector = new RbcsCollection<Vector3d>();
            #endregion

            #region Инициализация профильной детали
            /// <summary>
            /// Конструктор 
            /// </summary>
            public RbcsProfile() : base()
            {
                // Both constructors must create these three containers; Get, Count and the
                // plane-set methods assume they exist.
                m_arraySecRbcs = new RbcsCollection<RbcsBasePart>();
                m_arraySurfZero = new ArrayList();
                m_arraySurfOne = new ArrayList();
            }

            /// <summary>
            /// Конструктор по индексу детали
            /// </summary>
            /// <param name="ProfileID">Индекс детали.</param>
            public RbcsProfile(int ProfileID) : base(ProfileID)
            {
                m_arraySecRbcs = new RbcsCollection<RbcsBasePart>();
                m_arraySurfZero = new ArrayList();
                m_arraySurfOne = new ArrayList();
            }

            /// <summary>
            /// Деструктор
            /// </summary>
            ~RbcsProfile()
            {
            }
            #endregion
            
            #region Свойства параметрических сечений
            /// <summary>
            /// Ширина полки профиля
            /// </summary>
            public double FlangeWidth
            {
                get { return flangeWidth; }
            }

            /// <summary>
            /// Высота профиля
            /// </summary>
            public double Depth
            {
                get { return depth; }
            }

            /// <summary>
            /// Фаски внутренней кромки профиля по x.
            /// </summary>
            public double RootRadius
            {
                get { return rootRadius; }
            }

            /// <summary>
            /// Фаски внутренней кромки профиля по y.
            /// </summary>
            public double ToeRadius
            {
                get { return toeRadius; }
            }

            /// <summary>
            /// Толщина полки профиля
            /// </summary>
            public double FlangeThickness
            {
                get { return flangeThickness; }
            }

            /// <summary>
            /// Толщина стенки профиля
            /// </summary>
            public double WebThickness
            {
                get { return webThickness; }
            }

            /// <summary>
            /// Смещение от начала координат детали по оси У
            /// где, У совпадает с осью сечения X.
            /// </summary>
            public double ShearCenterY
            {
                get { return shearCenterY; }
            }

            /// <summary>
            /// Смещение начала координат детали сечения по Z.
            /// При четырех набором значений, перпендикуляр проводимый к 
            /// этой оси из начала координат является осью симметрии.
            /// </summary>
            public double ShearCenterZ
            {
                get { return shearCenterZ; }
            }

            /// <summary>
            /// Смещение центра масс от начала координат детали по У.
            /// </summary>
            public double CentroidY
            {
                get { return centroidY; }
            }

            /// <summary>
            /// Смещение центра масс от начала координат детали по Z.
            /// </summary>
            public double CentroidZ
            {
                get { return centroidZ; }
            }

            /// <summary>
            /// Угол-смещения начал координат сечения относительно сегмента.
            /// </summary>
            public double Alfa
            {
                get { return alfa; }
            }

            /// <summary>
            /// Расстояние между внутренними полками профиля (расстояние в свету).
            /// </summary>
            public double Gap
            {
                get { return gap; }
            }

            /// <summary>
            /// Масса единицы длины профиля.
            /// </summary>
            public double MassCentr
            {
                get { return massCentr; }
            }

            /// <summary>
            /// Площадь накрытия профиля на единицу длины.
            /// </summary>
            public double Surface
            {
                get { return surface; }
            }

            /// <summary>
            /// Площадь поперечного сечения.
            /// </summary>
            public double SecArea
            {
                get { return secArea; }
            }

            /// <summary>
            /// Длина периметра поперечного сечения.
            /// </summary>
            public double SecPerimeter
            {
                get { return secPerimeter; }
            }
            #endregion

            #region Публичные свойства детали
            /// <summary>
            /// Длина тела профиля или эквивалент этой меры, 
            /// которую использует "Интерфейсный класс" для 
            /// проектирования JointCut и определения параметров деталей
            /// для расчета НДС.
            /// </summary>
            public double BodyLength
            {
                get { return bodyLength; }
                set { bodyLength = value; }
            }

            /// <summary>
            /// Длина профиля.
            /// </summary>
            public double Length
            {
                get { return length; }
                set { length = value; }
            }

            /// <summary>
            /// Угол поворота сечения профиля вокруг продольной оси в плоскости YZ  местной системы координат сечения.
            /// </summary>
            public double RotateAngle
            {
                get { return rotateAngle; }
                set { rotateAngle = value; }
            }

            /// <summary>
            /// Угол направления четвертого участка сечения прямоугольной полости.
            /// </summary>
            public double PathAngle
            {
                get { return pathAngle; }
            }

            /// <summary>
            /// Параметр определения положения точки у оси детали.
            /// </summary>
            public double ParamByPoint
            {
                get { return paramByPoint; }
            }

            /// <summary>
            /// Коллекция выпуклости сегментов
            /// </summary>
            public RbcsCollection<double> PathBulges
            { 
                get{ return pathBulges;}
            }

            /// <summary>
            /// Коллекция результатов преобразований 
            /// </summary>
            public RbcsCollection<double> ResDoubes
            {
                get{ return resDoubles;}
            }

            /// <summary>
            /// Метод обработки поверхностей детали:
            /// HU_NON - Отсутствует обработка.;
            /// HU_GN - Шлифование деталей;
            /// HU_TR - Обработка деталей протиркой без использования щеток;
            /// HU_TRB -Обработка деталей протиркой с использованием щеток;
            /// HU_VB - Пескоструйная очистка с использованием подачи сухого
            /// абразива в направленной струе сжатого воздуха. Обработка в специальных камерах;
            /// HU_RVB - Пескоструйная очистка в специальной камере. Абразив подается в вакуумируемую
            /// камеру и с заданным давлением вдавливается во внутренние углы поверхностей
            /// соответствующей детали. В результате оголяется металл и оксидный слой удаляется, 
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
            /// Тип класификации сечения по которой предоставляется информация:
            /// 1 - по параметрам сечения и его типу;
            /// 2 - по параметрам сечения в виде кода и констатнта, которые относятся к понятию группа;
            /// 3 - по возможному исполнению сечения по ISO 
            /// </summary>
            public long PartType
            {
                get { return partType; }
                set { partType = value; }
            }

            /// <summary>
            /// Симметричность сечения.
            /// 0 - нессиметричное;
            /// 1 - симметричное при угле поворота 90 и 0 градусов;
            /// 2 - симметричное при всех углах поворота;
            /// </summary>
            public long SecSymm
            {
                get { return secSymm; }
            }

            /// <summary>
            /// Пересечения детали между сегментами.
            /// </summary>
            public long InterBody
            {
                get { return interBody; }
            }

            /// <summary>
            /// Самопересечения детали вдоль сегментов.
            /// </summary>
            public long InterPoly
            {
                get { return interPoly; }
            }

            /// <summary>
            /// Id сечения
            /// </summary>
            public int SecID
            {
                get { return secId; }
            }

            /// <summary>
            /// Тип развертки действия сечения вдоль профиля.
            /// </summary>
            public int DivSeg {
                get {return divSeg; }
                set {divSeg = value; }
            }

            /// <summary>
            /// Тип, обозначающий линейный(0) или нелинейный(1) сегменты.
            /// </summary>
            public int RefPart 
            { 
                get { return refPart; }
                set { refPart = value; }
            }

            /// <summary>
            /// Идентификаторы соединений к детали сегментов
            /// </summary>
            public RbcsCollection<int> ConnID
            {
                get { return connIds; }
            }

            /// <summary>
            /// Тип сечения стандарта ISO, который
            /// используется для определения параметрического,
            /// профильного или регулярного сечения
            /// детали.
            /// 
            /// для типов сечений профильными длинномерными деталями,
            /// с начала пишется тип профиля, затем его АНГЛИЙСКАЯ аббревиатура, размер.
            /// </summary>
            public string SecType
            {
                get { return secType; }
                set { secType = value; }
            }

            /// <summary>
            /// Тип расширения сечения:
            /// EXT_NONE;НЕТ;отсутствует расширение
            /// EXT_TR;ТО;дополнительное расширение "Т"
            /// EXT_NR;НР;дополнительное расширение "H"
            /// EXT_PO;ПВ;дополнительное расширение "ПВ"
            /// EXT_RAD;РАД;угловое расширение "8-7-4"
            /// EXT_RSS;РСС;плоское угловое расширение "СС"
            /// EXT_R13;Р13;плоское угловое"D13"
            /// EXT_R30;Р30;плоское угловое"D30"
            /// EXT_BUSH;ПР;переоборудованное в выдавленное расширение
            /// EXT_C_L;У_Л;угловое равнобокое левое
            /// EXT_C_R;У_П;угловом неравнобоком расширении
            /// EXT_C_1;У_1;угловое неравнобокое 1
            /// EXT_C;У;угловое внутренние
            /// EXT_R;Р;плоское угловое расширение
            /// EXT_R13;Р13;плоское угловое расширение "Д13Пс"
            /// EXT_R30;Р30;плоское угловое расширение "Д30П"
            /// EXT_SU1;МУ1;внешнее Z-образное расширение
            /// EXT_SU2;МУ2;внешнее Z-образное расширение
            /// EXT_SU3;МУ3;внутернее Z-образных расширение
            /// EXT_SU4;МУ4;внутренние Z-образное расширение
            /// EXT_Coned ;Кон;коническая форма расширения
            /// EXT_ConedSu1;Кон_МУ1;коническая форма расширения, Z-образная внешняя МУ1
            /// EXT_ConedSu2;Кон_МУ2;коническая форма расширения, Z-образная внешняя МУ2
            /// EXT_ConedSu3;Кон_МУ3;коническая форма расширения, Z-образная внутернее МУ3
            /// EXT_ConedSu4;Кон_МУ4;коническая форма расширения, Z-образная внутренние МУ4
            /// EXT_Conedbush1;Кон_ПР1;коническая форма расширения, переоборудованное в выдавленное расширение
            /// EXT_Conedbush2;Кон_ПР2;коническая форма расширения,  переоборудованное в выдавленное расширение
            /// EXT_Su1Su3;МУ1МУ3;угловая форма внешняя Z-образная расширения МУ1 и внутренняя Z-образная расширения МУ3
            /// EXT_Su2Su4;МУ2МУ4;угловая форма внешняя Z-образная расширения МУ2 и внутренняя Z-образная расширения МУ4
            /// EXT_OPENED;КСВ;специальное
            /// </summary>
            public string DxExt
            {
                get { return dxExt; }
                set { dxExt = value; }
            }

            /// <summary>
            /// Тип расширения сечения:
            /// EXT_NONE;НЕТ;отсутствует расширение
            /// EXT_TR;ТО;дополнительное расширение "Т"
            /// EXT_NR;НР;дополнительное расширение "H"
            /// EXT_PO;ПВ;дополнительное расширение "ПВ"
            /// EXT_RAD;РАД;угловое расширение "8-7-4"
            /// EXT_RSS;РСС;плоское угловое расширение "СС"
            /// EXT_R13;Р13;плоское угловое"D13"
            /// EXT_R30;Р30;плоское угловое"D30"
            /// EXT_BUSH;ПР;переоборудованное в выдавленное расширение
            /// EXT_C_L;У_Л;угловое равнобокое левое
            /// EXT_C_R;У_П;угловом неравнобоком расширении
            /// EXT_C_1;У_1;угловое неравнобокое 1
            /// EXT_C;У;угловое внутренние
            /// EXT_R;Р;плоское угловое расширение
            /// EXT_R13;Р13;плоское угловое расширение "Д13Пс"
            /// EXT_R30;Р30;плоское угловое расширение "Д30П"
            /// EXT_SU1;МУ1;внешнее Z-образное расширение
            /// EXT_SU2;МУ2;внешнее Z-образное расширение
            /// EXT_SU3;МУ3;внутернее Z-образных расширение
            /// EXT_SU4;МУ4;внутренние Z-образное расширение
            /// EXT_Coned;Кон;коническая форма расширения
            /// EXT_ConedSu1;Кон_МУ1;коническая форма расширения, Z-образная внешняя МУ1
            /// EXT_ConedSu2;Кон_МУ2;коническая форма расширения, Z-образная внешняя МУ2
            /// EXT_ConedSu3;Кон_МУ3;коническая форма расширения, Z-образная внутернее МУ3
            /// EXT_ConedSu4;Кон_МУ4;коническая форма расширения, Z-образная внутренние МУ4
            /// EXT_Conedbush1;Кон_ПР1;коническая форма расширения, переоборудованное в выдавленное расширение
            /// EXT_Conedbush2;Кон_ПР2;коническая форма расширения,  переоборудованное в выдавленное расширение
            /// EXT_Su1Su3;МУ1МУ3;угловая форма внешняя Z-образная расширения МУ1 и внутренняя Z-образная расширения МУ3
            /// EXT_Su2Su4;МУ2МУ4;угловая форма внешняя Z-образная расширения МУ2 и внутренняя Z-образная расширения МУ4
            /// EXT_OPENED;КСВ;специальное
            /// </summary>
            public string DyExt
            {
                get { return dyExt; }
                set { dyExt = value; }
            }

            /// <summary>
            /// Тип траектории перемещения сечения вдоль детали:
            /// none;пустой;задать, что нет траектории развертки сечения не задана любым способом
            /// lineDist;линейная;задана линейная траектория развертки сечения вдоль сегмента 
            /// normalNormed;нормализованная;траектория развертки сечения задана нормализованным параметром
            /// spiralDist;спиральная;траектория развертки сечения задана спиралью линии сдвига сечения
            /// polyPathDist;полигональная;траектория развертки сечения задана ломаной линией сдвига сечения 
            /// _3Dvector;вектор3D;траектория развертки сечения задана трехмерным вектором
            /// 
            /// </summary>
            public string PathType
            {
                get { return pathType; }
            }

            /// <summary>
            /// Описание профиля
            /// </summary>
            public string ProfDescript
            {
                get { return profDescript; }
                set { profDescript = value; }
            }

            /// <summary>
            /// Коллекция горизонтальных плоскостей
            /// </summary>
            public RbcsCollection<Plane> HPlanes
            {
                get { return hPlanes; }
            }

            /// <summary>
            /// Коллекция вертикальных плоскостей
            /// </summary>
            public RbcsCollection<Plane> VPlanes
            {
                get { return vPlanes; }
            }

            /// <summary>
            /// Коллекция торцевых плоскостей
            /// </summary>
            public RbcsCollection<Plane> EPlanes
            {
                get { return ePlanes; }
            }

            /// <summary>
            /// Определение точки в системе координат, где локальное начала координат выравнивается по 
            /// развертки по центральной линии сегментов сечений.
            /// </summary>
            public Point3d SPoint
            {
                get { return sPoint; }
                set { sPoint = value; }
            }

            /// <summary>
            /// Определение точки в системе координат, где локальное начала координат выравнивается по 
            /// развертки по центральной линии сегментов сечений. 
            /// </summary>
            public Point3d EPoint
            {
                get { return ePoint; }
                set { ePoint = value; }
            }

            /// <summary>
            /// Начальная точка оси пути сечения 
            /// </summary>
            public Point3d SPathPoint
            {
                get { return sPathPoint; }
                set { sPathPoint = value; }
            }

            /// <summary>
            /// Конечная точка оси пути сечения 
            /// </summary>
            public Point3d EPathPoint
            {
                get { return ePathPoint; }
                set { ePathPoint = value; }
            }

            /// <summary>
            /// Точка срединной деталей.
            /// </summary>
            public Point3d MiddlePoint
            {
                get { return middlePoint; }
                set { middlePoint = value; }
            }

            /// <summary>
            /// определение дополнительной точки эталонной плоскости XOZ в системе координат WCS.
            /// </summary>
            public Point3d RefPoint
            {
                get { return refPoint; }
                set { refPoint = value; }
            }

            /// <summary>
            /// Направление смещения сечения вдоль сегмента в виде вектора.
            /// Задание вектора смещения на его полом протяжении.
            /// </summary>
            public Vector3d FullPath
            {
                get { return fullPath; }
                set 
                {
                    // Assigning one path form clears the other two, so the last setter called
                    // decides which path is in force.
                    fullPath = value;
                    spiralPath = null;
                    full3DPath = null;
                }
            }

            /// <summary>
            /// Вектор смещения сечения, задается в престранстве
            /// при полигонально и нелинейно развертки пути смещения сечения в конце сегментов.
            /// </summary>
            public Vector3d Full3DPath
            {
                get { return full3DPath; }
                set 
                {
                    // Setting the 3D path drops any straight or spiral path set earlier.
                    full3DPath = value;
                    spiralPath = null;
                    fullPath = null;
                }
            }

            /// <summary>
            /// Направление смещения сечения вдоль сегмента в виде спирального вектора.
            /// </summary>
            public Vector3d SpiralPath
            {
                get { return spiralPath; }
                set 
                {
                    // Setting the spiral path drops any straight or 3D path set earlier.
                    spiralPath = value;
                    full3DPath = null;
                    fullPath = null;
                }
            }

            /// <summary>
            /// Сдвигаемая точки по пути сечения, 
            /// являющиеся базовыми при развертке детали вдоль пути. 
            /// </summary>
            public RbcsCollection<Point3d> PathPoints
            {
                get { return pathPoints; }
            }



            /// <summary>
            /// Нормаль сегментов к горизонтальной плоскости сечения.
            /// Этот вектор необходим, для развертки сечения при полигонально и нелинейно задании.
            /// </summary>
            public Vector3d BentNormal
            {
                get { return bentNormal;}
                set { bentNormal = value; }
            }

            /// <summary>
            /// Нормали используемые при смещении линии развертки сечения по пути по нмормали.
            /// </summary>
            public RbcsCollection<Vector3d> PathNormals
            {
                get { return pathNormals;}
            }

            /// <summary>
            /// Колекция результатов отсчетов ссдвинутых точек дуля моментов в процессе моделирования.
            /// </summary>
            public RbcsCollection<Point3d> ResPoint
            {
                get { return resPoint; }
            }

            /// <summary>
            /// колекция результатов смещения детали.
            /// </summary>
            public RbcsCollection<Vector3d> ResVector
            {
                get { return resVector; }
            }

            #endregion
            #region Публичные фукцнии
            /// <summary>
            /// Добавление детали в контур профильной детали
            /// </summary>
            /// <param name="b">Деталь</param>
            internal void AddPart(RbcsBasePart b)
            {
                // Parts are stored in the order they are added; Get reads them back by that
                // position.
                m_arraySecRbcs.Add(b);
            }

            /// <summary>
            /// Получение детали контура по индексу
            /// </summary>
            /// <param name="idx">Индекс детали.</param>
            /// <returns>Деталь контура</returns>
            public RbcsBasePart Get(int idx)
            {
                // No bounds check: an index outside 0..Count()-1 throws from the collection.
                return m_arraySecRbcs[idx];
            }

            /// <summary>
            /// Количество деталей контура
            /// </summary>
            /// <returns>Количество деталей</returns>
            public int Count()
            {
                return m_arraySecRbcs.Count;
            }

            /// <summary>
            /// Сессия интерфейсных поверхностей по первому набору точек
            /// </summary>
            /// <param name="b">Опорная плоскость</param>
            internal void AddHPlaneSet(RbcsCollection<Plane> b)
            {
                // Sets are stored as RbcsCollection<Plane>; Get_HsubPlane copies the requested set
                // into a Plane[] when it is read.
                m_arraySurfZero.Add(b);
            }

            /// <summary>
            /// Получение поверхностей интерфейса по первому набору точек
            /// </summary>
            /// <param name="idx_segm">Номер сегмента.</param>
            /// <returns>Массив плоскостей</returns>
            public Plane[] Get_HsubPlane(int idx_segm)
            {
                // For part types other than 26 and 27 the requested index is ignored and element 1
                // is always read, so at least two sets must have been added, otherwise indexing
                // fails.
                if ((PartType != 26) && (PartType != 27))
                {
                    //Если сечение простое, то количество сегментов равно 2-точечное.
                    idx_segm = 1;
                }
                // For types 26 and 27 the index is used as given with no bounds check.
                return ToPlaneArray((RbcsCollection<Plane>)m_arraySurfZero[idx_segm]);
            }

            /// <summary>
            /// Сессия интерфейсных поверхностей по второму набору точек
            /// </summary>
            /// <param name="b">Опорная плоскость</param>
            internal void AddVPlaneSet(RbcsCollection<Plane> b)
            {
                m_arraySurfOne.Add(b);
            }

            /// <summary>
            /// Получение поверхностей интерфейса по второму набору точек
            /// </summary>
            /// <param name="idx_segm">Номер сегмента.</param>
            /// <returns>Массив плоскостей</returns>
            public Plane[] Get_VsubPlane(int idx_segm)
            {
                // Same rule as Get_HsubPlane: types other than 26 and 27 always read element 1 of
                // the second set list.
                if ((PartType != 26) && (PartType != 27))
                {
                    //Если сечение простое, то количество сегментов равно 2-точечное.
                    idx_segm = 1;
                }
                // The stored element is a collection of planes and is copied into a Plane[].
                return ToPlaneArray((RbcsCollection<Plane>)m_arraySurfOne[idx_segm]);
            }

            private static Plane[] ToPlaneArray(RbcsCollection<Plane> set)
            {
                Plane[] arr = new Plane[set.Count];
                for (int i = 0; i < set.Count; i++)
                    arr[i] = set[i];
                return arr;
            }

            /// <summary>
            /// Получение значений для определения габарита детали.
            /// </summary>
            /// <param name="pnt">Точка, относительно которой смещается сегмент.</param>
            /// <param name="vctDir">Направление, вдоль которого развертывается сегмент.</param>
            public void GetDimensionByPoint(Point3d pnt, Vector3d vctDir)
            {
            Point3d PointInt;
            Point3d PointInt1;
            Point3d PointInt2;
            // The cutting plane passes through pnt with normal vctDir and is normalised before it
            // is intersected.
            Plane aPlane = new Plane(pnt, vctDir);
                aPlane.unitPlane();
                // Needs at least two vertical planes and four horizontal planes; with fewer,
                // indexing fails.
                PointInt = new Point3d(aPlane.IntersectPlane(VPlanes[1], HPlanes[0]));
                PointInt1 = new Point3d(aPlane.IntersectPlane(VPlanes[1], HPlanes[3]));
                // Depth is the distance between the cuts through horizontal planes 0 and 3, both
                // taken on vertical plane 1.
                depth = PointInt.DistTo(PointInt1);
                // Centroid is put at mid-depth, e.g. depth 300 gives centroidZ = 150; this assumes
                // a section symmetric about its mid-height.
                centroidZ = (Depth/2);

                // Shear centre Z is copied from the centroid just set, so this line must stay
                // after the centroid line.
                shearCenterZ = CentroidZ;

                // Flange thickness is the distance from horizontal plane 0 to horizontal plane 1
                // along the same vertical line.
                PointInt2 = new Point3d(aPlane.IntersectPlane(VPlanes[1], HPlanes[1]));
                flangeThickness = PointInt.DistTo(PointInt2);
            }


            #endregion
        }
    }
}
