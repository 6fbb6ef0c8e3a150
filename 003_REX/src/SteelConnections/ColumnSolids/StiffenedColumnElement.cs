/*
 * Builds the stiffener geometry for a steel column connection. The part that supplies the geometry
 * depends on the stiffener type and the section shape. GetSolid returns null when
 * IncludeStiffeners is false or the stiffener type matches no case. Otherwise it takes the solid
 * from one connection part, applies that part's default material, and adds it to a compound solid.
 * It then adds the Checks part's solid when GetIsUpperPlate is true. IncludeStiffeners defaults to
 * false, so it must be set before GetSolid produces anything.
 */
using REX.Common;
using REX.Common.Revit.Steel.Connections;
using REX.Common.Revit.Geometry;
using REX.Common.Geometry;
using static REX.DSteelConnColumnB.Data;

namespace SteelConnections.ColumnSolids
{
    class StiffenedColumnElement : ConnectionBase.ConnectElementBase, IConnectElement
    {
        // Конструируются ли ребра
        public bool IncludeStiffeners = false;

        public StiffenedColumnElement(SteelConnections.SteelColumnConnection conn)
            : base(conn)
        {
        }

        /// <summary>
        /// Shortcut to the column data's stiffener parameters. GetSolid does not read it and
        /// branches on BaseStiffTypes instead.
        /// </summary>
        public StiffenersParams StiffenersBase
        {
            get
            {
                return connection.ColumnData.Stiffeners;
            }
        }

        public REXSolid GetSolid()
        {
            // Returns null rather than an empty compound, so callers must handle null here.
            if (!IncludeStiffeners)
                return null;

            REXSolid solid = null;
            // Can be returned empty but non-null when both the chosen part and Checks yield no
            // solid.
            REXCompoundSolid solidRes = new REXCompoundSolid();

            // The simple type uses Coatings for shape O, Materials for R and Ribs otherwise. The
            // trapezoid type uses Tolerances for R and Dimensions otherwise. The complex type uses
            // Ribs whatever the shape.
            switch (connection.ColumnData.BaseStiffTypes.stiffType)
            {
                case BaseStiffTypesParams.StiffTypes.simple:
                    if (connection.ColumnData.SectionShapeType.sectionShapeType == SectionShapeTypeParams.SectionShapeType.O)
                    {
                        solid = connection.Coatings.GetSolid();
                        if (null != solid)
                            solid.SetMaterial(connection.Coatings.GetMaterial(true));
                    }
                    else if (connection.ColumnData.SectionShapeType.sectionShapeType == SectionShapeTypeParams.SectionShapeType.R)
                    {
                        solid = connection.Materials.GetSolid();
                        if (null != solid)
                            solid.SetMaterial(connection.Materials.GetMaterial(true));
                    }
                    else
                    {
                        solid = connection.Ribs.GetSolid();
                        if (null != solid)
                            solid.SetMaterial(connection.Ribs.GetMaterial(true));
                    }

                    break;
                case BaseStiffTypesParams.StiffTypes.trapezoid:
                    if (connection.ColumnData.SectionShapeType.sectionShapeType == SectionShapeTypeParams.SectionShapeType.R)
                    {
                        solid = connection.Tolerances.GetSolid();
                        if (null != solid)
                            solid.SetMaterial(connection.Tolerances.GetMaterial(true));
                    }
                    else
                    {
                        solid = connection.Dimensions.GetSolid();
                        if (null != solid)
                            solid.SetMaterial(connection.Dimensions.GetMaterial(true));
                    }

                    break;
                case BaseStiffTypesParams.StiffTypes.complex:

                    solid = connection.Ribs.GetSolid();
                    if (null != solid)
                        solid.SetMaterial(connection.Ribs.GetMaterial(true));

                    break;
                default:
                    // Any other stiffener type exits here, so the Checks solid is skipped as well.
                    return null;
            }

            // A null solid from the chosen part is skipped, not added.
            if (null != solid)
                solidRes.AddSolid(solid);

            // The Checks solid is added after the stiffener solid, whichever branch above ran.
            if (connection.Checks.GetIsUpperPlate())
            {
                solid = connection.Checks.GetSolid();
                if (null != solid)
                {
                    solid.SetMaterial(connection.Checks.GetMaterial(true));
                    solidRes.AddSolid(solid);
                }
            }

            return solidRes;
        }
    }
}
