using System.Collections.Generic;

namespace REX.Common.Geometry
{
    public class REXSectionDimens
    {
        // Параметры геометрии профиля
        public double b = 0;    // ширина по наружным граням полки (отсылка к чертежам профиля)
        public double h = 0;    // высота (отсылка к чертежам профиля)

        public double bf = 0;   // ширина по внутренним граням верхней полки (отсылка к чертежам профиля)
        public double bf2 = 0;  // ширина по внутренним граням нижней полки (отсылка к чертежам профиля)
        public double tf = 0;   // толщина верхней полки (отсылка к чертежам профиля)
        public double tf2 = 0;  // толщина нижней полки (отсылка к чертежам профиля)
        public double tw = 0;   // толщина стенки (отсылка к чертежам профиля)

        public double rad = 0;  // радиус округления углов между стенкой и полками (отсылка к чертежам профиля)

        // Параметры для швеллера, двойного швеллера
        public double b2 = 0;   // ширина нижней полки (отсылка к чертежам профиля)

        // Параметры для двойного швеллера
        public double w = 0;   // параметр для двойного швеллера (отсылка к чертежам профиля)
        public double w2 = 0;   // параметр для двойного швеллера (отсылка к чертежам профиля)
        public double hadd = 0;  // параметр для двойного швеллера (отсылка к чертежам профиля)
        public double hadd2 = 0;  // параметр для двойного швеллера (отсылка к чертежам профиля)

        // Параметры для профиля из трубы, круглой трубы, трубы из гнутых профилей
        public double r = 0;      // радиус внешней окружности
        public double r2 = 0;     // радиус внутренней окружности

        public REXSectionDimens()
        { Clear(); }

        /// <summary>
        /// Clears this instance.
        /// </summary>
        public void Clear()
        {
            b = 0;
            h = 0;
            bf = 0;
            bf2 = 0;
            tf = 0;
            tf2 = 0;
            tw = 0;
            rad = 0;

            b2 = 0;

            w = 0;
            w2 = 0;
            hadd = 0;
            hadd2 = 0;

            r = 0;
            r2 = 0;
        }

    }

    /// <summary>
    /// Type, rotation, sizes and contour of a section; Clear keeps the same Dimens and Contour
    /// objects, so references held elsewhere see the reset.
    /// </summary>
    public class REXSectionParams
    {
        public REXSectionType type;                     // Тип сечения
        public bool turned = false;                     // Признак поворота сечения
        public double angle = 0;                        // Угол поворота сечения
        public REXSectionDimens Dimens;                 // Габаритные размеры сечения
        public List<REXxyz> Contour;                    // Контур сечения, определенный координатами и направлением

        /// <summary>
        /// Initializes a new instance of the <see cref="REXSectionParams"/> class.
        /// </summary>
        public REXSectionParams()
        {
            type = REXSectionType.NULL;
            turned = false;
            angle = 0;
            Dimens = new REXSectionDimens();
            Contour = new List<REXxyz>();
        }


        /// <summary>
        /// Clears this instance.
        /// </summary>
        public void Clear()
        {
            type = REXSectionType.NULL;
            turned = false;
            angle = 0;
            Dimens.Clear();
            Contour.Clear();
        }

    }

}
