using System;
using System.Collections.Generic;

using Autodesk.Revit.DB;

using REX.ContentGenerator.Families;
using REX.Common.Geometry;
using REX.Common.Robot.Tools;
using REX.Common;

using ComponentModels;
using ConnectionContracts;

namespace ColumnConnection
{
    /// <summary>
    /// Реализует вычисления для накладок (пластин)
    /// </summary>
    class FrontPlateComponent : RevitSteelConnectionElement
    {
        public FamilyInstance ColumnInstance;        // экземпляр семейства
        public List<REXxyz> Outline;                 // точки контура
        public double OffsetX;                       // смещение для правой стороны
        public double OffsetY;                       // смещение для левой стороны

//---------------------- Конструктор ---------------------------------------------

        /// <summary>
        /// Инициализация
        /// </summary>
        public FrontPlateComponent(StiffenedConnection conn) : base(conn)
        {
        }

//-------------------- Параметры сечения --------------------------------------

        /// <summary>
        /// Параметры сечения колонны
        /// </summary>
        public SectionParams ColumnSection
        {
            get { return Connection.Data.Column; }
        }

        /// <summary>
        /// Возвращает базовое смещение
        /// </summary>
        public double GetBaseOffset()
        {
            // Always 0.
            return 0;
        }

//-------------------- Заполнения данных по вертикальным накладкам --------------

        /// <summary>
        /// Возвращает материал
        /// </summary>
        /// <param name="bHor">true - материал колонны из соединения, false - материал сечения</param>
        public override string GetMaterial(bool bHor)
        {
            if (bHor)
            {
                return Connection.ColumnMaterial;
            }
            else
            {
                return ColumnSection.materialName;
            }
        }

//-------------------- Расчет смещения вертикальной накладки --------------------------

        /// <summary>
        /// Возвращает смещение для вертикальных накладок
        /// </summary>
        /// <param name="bRight">true - справа, false - слева</param>
        public double GetClearance(bool bRight)
        {
            // Both sides use the size of the first-row offset, whatever its sign.
            double iR = System.Math.Abs(Connection.ConnectorBuilder.GetBoltPosition(true));
            double iL = System.Math.Abs(Connection.ConnectorBuilder.GetBoltPosition(false));

            if (bRight)
                return iR - OffsetX;
            else
                return iL - OffsetY;
        }

//-------------------------- Получения вида накладки 3D ---------------------------

        /// <summary>
        /// Возвращает тело накладки
        /// </summary>
        public override REXSolid GetSolid()
        {
            double iR = Connection.ConnectorBuilder.GetBoltPosition(true);
            double iL = Connection.ConnectorBuilder.GetBoltPosition(false);

            // The length along the right side. Only a clearly negative value builds a plate. A
            // positive value or one within Epsilon of zero returns an empty extrusion.
            double dLen = iR + OffsetX;
            // The extrusion depth is the absolute value, since dLen is negative whenever the
            // contour is built.
            REXExtrusion myRex = new REXExtrusion(Math.Abs(dLen), false);

            if (dLen > REXGeomUtilityBase.Epsilon || Math.Abs(dLen) < REXGeomUtilityBase.Epsilon)
                return myRex;

            // Outline needs at least one point here. The contour starts at x = iR, centred on the
            // column depth (z = -h/2).
            myRex.StartContour(new REXxyz(iR,0,-ColumnSection.Dimens.h/2), Outline[0],
                new REXxyz(0, 1, 0), new REXxyz(0, 0, 1),
                new REXxyz(1, 0, 0));

            for (int i = 1; i < Outline.Count; i++)
                myRex.LineTo(Outline[i]);

            // Closes the contour back to its first point.
            myRex.LineTo(Outline[0]);

            // Uses the connection's column material, not the section's.
            myRex.Material = GetMaterial(true);

            return myRex;
        }
    }
}
