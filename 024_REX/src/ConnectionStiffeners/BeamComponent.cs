/*
 * Builds the vertical stiffeners inside the beam section as one compound solid. GetSolid reads
 * anchor points and local axes from the flange and stiffener builders. For each of the lower and
 * upper ends whose bracket type is bracket, it adds a pair of stiffeners, one on each side of the
 * web, through CreateOneSectionStiffener. Each stiffener is an extruded contour sized from the
 * beam section: it fills the clear height between the flanges and the outstand from the web to the
 * flange edge, with its web-side corners cut. When the stiffener does not exist, an empty compound
 * solid is returned.
 */
using System;
using REX.Common.Geometry;
using static REX.DSteelConnB2CEP.Data.StiffenersParams;
using static REX.DSteelConnB2CEP.Data;
using ComponentModels;
using ConnectionContracts;

namespace ConnectionStiffeners
{
    class BeamComponent : RevitSteelConnectionElement
    {
        public BeamComponent(StiffenedConnection conn) : base(conn) { }

        #region Свойства и методы по доступу к данным и вычисляемым свойствам

        public VerticalOnBeam VerticalStiffener
        {
            get { return Connection.Data.Stiffeners.VerBeam; }
        }

        #endregion

        #region Построение геометрии ставованных ребер

        private void CreateOneSectionStiffener(bool isLeft, REXxyz col, REXxyz myXOrt, REXxyz Ort21, REXxyz normal, double h,
            REXCompoundSolid solid)
        {
            REXSectionDimens iBeamDimension = Connection.StiffenerBuilder.Beam.Section.Dimens;
            double offsetStiffHozFlange = (iBeamDimension.bf - iBeamDimension.tw) / 2.0;

            // A side of -1 mirrors every X step, placing the stiffener on the left of the web.
            double side = (isLeft) ? -1 : 1;
            // One quarter of the flange outstand is the leg of each corner cut. With bf 200 and tw
            // 10, the outstand is 95, the leg is 23.75 and trimmedEdge1 is 71.25.
            double trimmedOffsetXDown = offsetStiffHozFlange / 4;
            double trimmedEdge1 = offsetStiffHozFlange - trimmedOffsetXDown;

            // Определяем длину ребра
            double lengthStiff = iBeamDimension.h - iBeamDimension.tf * 2.0;

            // Вершины формируемого контура ребра
            // Определяем начало координат контура
            REXxyz contourCenter = new REXxyz(side * (trimmedOffsetXDown + iBeamDimension.tw / 2.0), -iBeamDimension.tf, 0);

            // Геометрия
            REXExtrusion solidStiff = new REXExtrusion(h, false);

            // Ставим координатную систему начала контура
            solidStiff.StartContour(col, contourCenter, myXOrt, Ort21, normal);

            // Формируем контур
            solidStiff.LineToX(side * trimmedEdge1); // Внешняя нижняя горизонтальная 
            // Runs the full clear height h - 2·tf; for example, h 400 and tf 15 give 370.
            solidStiff.LineToY(-lengthStiff);
            solidStiff.LineToX(-side * trimmedEdge1);

            // With the numbers above, the contour starts at x 28.75. Adding 71.25 reaches 100,
            // half the flange width. Returning 71.25 and then stepping 23.75 back in X and 23.75
            // up in Y reaches x 5, the web face, cutting a 45-degree corner.
            solidStiff.LineTo(new REXxyz(-side * trimmedOffsetXDown, trimmedOffsetXDown, 0), true);
            // The web-side edge is shortened by two corner legs, which leaves room for the closing
            // diagonal back to contourCenter.
            solidStiff.LineToY(lengthStiff - 2 * trimmedOffsetXDown);

            solidStiff.LineTo(contourCenter);

            // Материал и добавление в солид
            solidStiff.Material = GetMaterial(true);
            // Each stiffener is added to the caller's compound solid, so all pairs end up in one
            // solid.
            solid.AddSolid(solidStiff);
        }

        #endregion

        /// <summary>
        /// Создать солид
        /// </summary>
        public override REXSolid GetSolid()
        {
            // Все солиды объединим в один
            REXCompoundSolid myCompSolid = new REXCompoundSolid();

            // If the stiffener does not exist, the compound solid is returned empty.
            if (VerticalStiffener.exist)
            {
                double offsetFPX = Connection.UpperFlangeBuilder.GetAnchorX(false);
                double offsetBPX = Connection.LowerFlangeBuilder.GetAnchorX(false);
                double offsetFPZ = Connection.UpperFlangeBuilder.GetAnchorZ(false);
                double offsetBPZ = Connection.LowerFlangeBuilder.GetAnchorZ(false);
                REXxyz normal = Connection.StiffenerBuilder.LocalYAxis();
                REXxyz myXOrt = new REXxyz(0, 1, 0);
                REXxyz Ort21 = Connection.StiffenerBuilder.LocalXAxis();

                // Each start point is moved back from its flange anchor by that end's stiffener
                // thickness along normal. For example, normal (1,0,0), an anchor x of 500 and
                // upThick 10 give x 490.
                REXxyz colUp = new REXxyz(offsetFPX - normal.x * VerticalStiffener.upThick,
                    0, offsetFPZ - normal.z * VerticalStiffener.upThick);
                REXxyz colDn = new REXxyz(offsetBPX - normal.x * VerticalStiffener.downThick,
                    0, offsetBPZ - normal.z * VerticalStiffener.downThick);

                // The lower pair is built only for a bracket-type lower flange, using colDn and
                // downThick.
                if (Connection.LowerFlangeBuilder.SelectBracket().type == BracketParams.Type.bracket)
                {
                    CreateOneSectionStiffener(true, colDn, myXOrt, Ort21, normal, VerticalStiffener.downThick, myCompSolid);
                    CreateOneSectionStiffener(false, colDn, myXOrt, Ort21, normal, VerticalStiffener.downThick, myCompSolid);
                }

                if (Connection.UpperFlangeBuilder.SelectBracket().type == BracketParams.Type.bracket)
                {
                    // Ort21 is negated for the upper pair. The contour is traced toward negative
                    // Y, so it now runs the opposite way from the upper anchor, mirroring the
                    // lower pair.
                    Ort21 = new REXxyz(Ort21);
                    Ort21.x *= -1;
                    Ort21.y *= -1;
                    Ort21.z *= -1;

                    CreateOneSectionStiffener(true, colUp, myXOrt, Ort21, normal, VerticalStiffener.upThick, myCompSolid);
                    CreateOneSectionStiffener(false, colUp, myXOrt, Ort21, normal, VerticalStiffener.upThick, myCompSolid);
                }
            }
            
            return myCompSolid;
        }

        /// <summary>
        /// Материал
        /// </summary>
        public override string GetMaterial(bool isAssembleProcessing)
        {
            // Assembly processing takes the connection-level stiffener material; otherwise it uses
            // the stiffener's own material name.
            if (isAssembleProcessing)
            {
                return Connection.VerticalStiffenerMaterial;
            }
            else
            {
                return VerticalStiffener.materialName;
            }
        }
    }
}
