/*
 * Builds bolt geometry for a stiffened steel connection from the dialog's bolt parameters.
 * GetDimensions looks up the selected bolt type by its symbol in the connection's Revit bolt list,
 * and BoltsDistG lays out hole centres row by row, mirrored about y = 0, with rows starting at x =
 * dist_h1 plus the connector's bolt position. CreateBolts turns those centres into hole cylinders
 * through the front plate, and GetSolid turns them into full bolts whose lengths add the front
 * plate, the column flange and any lower or upper plate thickness. GetTotalHeight and
 * GetEdgeDistance measure vertical and horizontal extents of the same layout. Nothing is cached,
 * so each call recomputes from the current Connection data.
 */
using System.Collections.Generic;

using Autodesk.Revit.DB;

using REX.ContentGenerator.Families;
using REX.Common.Geometry;
using REX.Common.Revit.Steel.Connections;

using ComponentModels;
using ConnectionContracts;

namespace BoltConnection
{
    /// <summary>
    /// Реализует вычисления и отрисовку для болтового соединения
    /// </summary>
    class BoltComponent : RevitSteelConnectionElement
    {
// ------------------------ Свойства класса ---------------------
        private const string SymbolDiameter = "Diameter";
        private const string SymbolHeadDiag = "HeadDiag";
        private const string SymbolHeadHeight = "HeadHeight";
        public REXSolid Solid = null;
        private List<REXFamilyType_Bolt> ListOfBolts;
// --------------------------------------------------------------

// ---------------- Параметры болтового соединения --------------

        /// <summary>
        /// Параметры болтов
        /// </summary>
        public REX.DSteelConnB2CEP.Data.BoltsParams BoltParameters { get => Connection.Data.Bolts; }

// ---------------------------------------------------------------

// ------------------------- Конструктор -------------------------

        /// <summary>
        /// Создание класса
        /// </summary>
        public BoltComponent(StiffenedConnection conn) : base(conn) { }

// ---------------------------------------------------------------

// -------- Поиск параметров конкретного болта в семействе -------

        /// <summary>
        /// Возвращает тип экземпляра болта выбранный в диалоге
        /// </summary>
        /// <param name="TypeSymbol">Тип в выпадающем списке</param>
        /// <returns>Тип болта</returns>
        private REXFamilyType_Bolt GetFamilyBolt(string TypeSymbol)
        {
            // Linear search; if several types share a symbol, the first one in the list is
            // returned.
            foreach (REXFamilyType_Bolt d in this.Connection.RevitData.bolts)
            {
                if (d.Parameters.Symbol == TypeSymbol)
                    return d;
            }
            return null;
        }

// ---------------------------------------------------------------

// -------- Запрос параметров размеров болта -------

        /// <summary>
        /// Возвращает параметры размеров болта
        /// </summary>
        /// <param name="Diameter">диаметр болта</param>
        /// <param name="HeadDiag">Диаметр описанной окружности головки болта и гайки</param>
        /// <param name="HeadHeight">Высота головки болта</param>
        public void GetDimensions(out double Diameter, out double HeadDiag, out double HeadHeight)
        {
            // The symbol comes from the dialog list at diam_idx, so that index must be valid for
            // diam.
            REXFamilyType_Bolt a = GetFamilyBolt(BoltParameters.diam[BoltParameters.diam_idx]);
            // All three outputs stay 0 when no bolt type matches, so callers get zero-sized holes
            // and bolts rather than an error.
            Diameter = 0;
            HeadDiag = 0;
            HeadHeight = 0;
            if (a != null)
            {
                Diameter = a.Parameters.Diameter;
                HeadDiag = a.Parameters.HeadDiag;
                HeadHeight = a.Parameters.HeadHeight;
            }
        }

// -------- Вычисление координат болтов -------------

        /// <summary>
        /// По вертикали рассчитывает место расположения первого ряда болтов
        /// </summary>
        /// <param name="bGor">true - для горизонтальной оболочки, false - для вертикальной</param>
        /// <param name="tt">true - только первый ряд</param>
        public double GetTotalHeight(bool bGor, bool tt)
        {
            // The result starts with the first-row offset; the bolt position is added only for the
            // horizontal plate case.
            double result_ = BoltParameters.dist_h1;

            #region Если горизонтальная накладка
            if (bGor)
                result_ += Connection.ConnectorBuilder.GetBoltPosition(true);

            if (tt)
                return result_;
            #endregion

            #region Остальные накладки
            // Adds one vertical spacing per row while spacings exist; with dist_h1 = 40, verSpac =
            // {70, 70} and rows = 3, the result is 40 + 70 + 70 = 180.
            for (int i = 0; i < BoltParameters.rows; i++)
            {
                if (i < BoltParameters.verSpac.Count)
                    result_ += BoltParameters.verSpac[i];
            }

            return result_;
            #endregion
        }

        /// <summary>
        /// По горизонтали рассчитывает место расположения первого ряда болтов
        /// </summary>
        private List<REX.Common.Geometry.REXxyz> BoltsDistG()
        {
            List<REXxyz> result_ = new List<REXxyz>();

            double center = 0;

            // x runs along the rows; the first row sits at dist_h1 plus the connector's bolt
            // position.
            double dVerSpac = BoltParameters.dist_h1 + Connection.ConnectorBuilder.GetBoltPosition(true);

            for (int i = 0; i < BoltParameters.rows; i++)
            {
                // Each row is split into mirrored pairs, so an odd bolt count loses one bolt to
                // integer division.
                int CountAtRow = System.Convert.ToInt32(BoltParameters.quantityH[i]) / 2;

                double dHorSpac = 0;

                for (int j = 0; j < CountAtRow; j++)
                {
                    // The first pair sits half a spacing from the axis and later pairs add full
                    // spacings: with horSpac = {100, 60} and 4 bolts, y = ±50 and ±110.
                    double d = (0==j) ? BoltParameters.horSpac[0] / 2 : BoltParameters.horSpac[j];

                    dHorSpac += d;

                    // center is always 0, so each pair is symmetric about y = 0; z stays 0 and is
                    // placed later by the callers.
                    result_.Add(new REXxyz(dVerSpac, +center + dHorSpac, 0));
                    result_.Add(new REXxyz(dVerSpac, -center - dHorSpac,0));
                }

                // Rows past the end of verSpac reuse the previous x, so their holes would coincide
                // with the earlier row.
                if (i < BoltParameters.verSpac.Count)
                    dVerSpac += BoltParameters.verSpac[i];
            }

            return result_;
        }

        /// <summary>
        /// Возвращает размер по горизонтали между первым рядом и горизонтальной накладкой
        /// </summary>
        /// <param name="dheight">размер по вертикали между болтами и горизонтальной накладкой</param>
        /// <param name="bInv">true - начиная сверху, false - с низу</param>
        public double GetEdgeDistance(double dheight, bool bInv)
        {
            List<REXxyz> listOfBoltsHole = BoltsDistG();

            // With no holes there is no extent to measure, so 0 is returned before horSpac[0] is
            // read.
            if (listOfBoltsHole.Count == 0)
                return 0;

            double sum = 0;
            double count = 0;

            // Rows are walked from the first row when bInv is true and from the last row
            // otherwise.
            for (int j = 0; j<BoltParameters.rows; j++)
            {
                // The check runs before a row is processed, so every row up to and including the
                // one whose spacing first pushes sum past dheight is counted.
                if (sum > dheight)
                    return BoltParameters.horSpac[0] / 2 + count / 2;

                int i = bInv ? j : BoltParameters.rows - j - 1;

                int iCountAtRow = System.Convert.ToInt32(BoltParameters.quantityH[i]) / 2;

                double dHorSpac = 0;

                // Sums the spacings beyond the first half-spacing, giving the widest offset to the
                // outer bolt of the row.
                for (int k = 1; k < iCountAtRow; k++)
                    dHorSpac += BoltParameters.horSpac[k];

                // The first row always sets the width, even when it is 0, and later rows only
                // widen it.
                if (dHorSpac > count || 0==j)
                    count = dHorSpac;

                if (i < BoltParameters.verSpac.Count)
                    sum += BoltParameters.verSpac[i];
            }                  

            // Example: horSpac = {100, 60} with 4 bolts per row gives count = 60 and a result of
            // 50 + 60 / 2 = 80.
            return BoltParameters.horSpac[0] / 2 + count / 2;
        }

// -------- Геометрия отверстий под болты -----------

        /// <summary>
        /// Возвращает тело группы болтов
        /// </summary>
        /// <param name="xyzCentr">Начала координат</param>
        public REXSolid CreateBolts(REXSolid xyzCentr)
        {
            REXCompoundSolid resRExSolid = new REXCompoundSolid();
            // When the connection is not bolted the result is an empty compound solid, not null.
            if (Connection.Data.Global.isBolted)
            {
                List<REXxyz> ListOfBoltsHole = BoltsDistG();

                GetDimensions(out double Diameter, out double HeadDiag, out double HeadHeight);

                foreach (REXxyz p in ListOfBoltsHole)
                {
                    // Each hole is as deep as the front plate thickness.
                    REXExtrusion myRex = new REXExtrusion(Connection.ConnectorBuilder.FrontPlate.Params.Dimens.thick, true);

                    myRex.StartContour(p, xyzCentr, new REXxyz(0, 0, 1));
                    // The hole radius is half the bolt diameter, so an unmatched bolt type gives
                    // zero-radius holes.
                    myRex.Circle(Diameter / 2);

                    resRExSolid.AddSolid(myRex);
                }
            }

            return resRExSolid;
        }

        /// <summary>
        /// Возвращает тела болтов
        /// </summary>
        public override REXSolid GetSolid()
        {
            REXCompoundSolid cBoltSolid = new REXCompoundSolid();

            if (Connection.Data.Global.isBolted)
            {
                List<REXxyz> ListOfBoltsHole = BoltsDistG();

                GetDimensions(out double Diameter, out double HeadDiag, out double HeadHeight);

                foreach (REXxyz p in ListOfBoltsHole)
                {
                    // The head side adds two head heights to the clamped thickness of front plate
                    // plus column flange, while the nut side takes the clamped thickness only.
                    double dLenHead_p = Connection.ConnectorBuilder.FrontPlate.Params.Dimens.thick + Connection.FrontPlateBuilder.ColumnSection.Dimens.tf + 2 * HeadHeight;
                    double dLenNut_p = Connection.ConnectorBuilder.FrontPlate.Params.Dimens.thick + Connection.FrontPlateBuilder.ColumnSection.Dimens.tf;

                    // The lower plate is checked first, so a point inside both ranges only gets
                    // the lower plate thickness. Example: plate 20, flange 15, head 10, lower
                    // plate 12 gives 67 and 47.
                    if (Connection.LowerPlateBuilder.IsPointInPlateRange(p.x))
                    {
                        dLenHead_p += Connection.LowerPlateBuilder.CurrentPlate.Params.Dimens.thick;
                        dLenNut_p += Connection.LowerPlateBuilder.CurrentPlate.Params.Dimens.thick;
                    }
                    else if (Connection.UpperPlateBuilder.IsPointInPlateRange(p.x))
                    {
                        dLenHead_p += Connection.UpperPlateBuilder.CurrentPlate.Params.Dimens.thick;
                        dLenNut_p += Connection.UpperPlateBuilder.CurrentPlate.Params.Dimens.thick;
                    }

                    // Bolts start at the front plate's thickness along z and point along +z with
                    // top alignment.
                    Bolt aBolt = new Bolt(
                            HeadDiag, HeadHeight, Diameter,
                            dLenHead_p, Diameter, HeadHeight,
                            dLenNut_p, new REXxyz(p.x, p.y, Connection.ConnectorBuilder.FrontPlate.Params.Dimens.thick),
                            new REXxyz(0, 0, 1), EBoltAlign.Top);

                    cBoltSolid.AddSolid(aBolt.GetSolid());
                }
            }
            return cBoltSolid;
        }
    }
}
