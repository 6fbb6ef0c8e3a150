// Stand-in for the BIM host's API: the Autodesk.Revit.Creation.Document factories that the model exchange with
// the analysis program (016) calls to make the elements an update brings back: plan views, grids, point
// supports and walls of a type, height and offset. Each adds the new element to its in-memory document.
using System.Linq;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.Creation
{
    public partial class Document
    {
        /// <summary>A plan view of a level, named after the level where no name is given; a name taken already throws.</summary>
        public ViewPlan NewViewPlan(string name, Level level, ViewType viewType)
        {
            if (level == null) throw new Autodesk.Revit.Exceptions.ArgumentException("A plan view needs a level.");
            if (string.IsNullOrEmpty(name)) name = level.Name;
            if (Document.AllElements.OfType<ViewPlan>().Any(v => v.ViewType == viewType && v.Name == name))
                throw new Autodesk.Revit.Exceptions.ArgumentException("A plan view of that name exists already.");
            return Document.AddElement(new ViewPlan { Name = name, GenLevel = level, ViewType = viewType, Level = level });
        }

        /// <summary>A grid along a line, of the document's first grid type, named by the count of grids.</summary>
        public Grid NewGrid(Line line)
        {
            int n = Document.AllElements.OfType<Grid>().Count() + 1;
            return Document.AddElement(new Grid { Curve = line, GridType = Document.AllElements.OfType<GridType>().FirstOrDefault(), Name = n.ToString() });
        }

        /// <summary>
        /// A point support at the referenced end of a member; each of the six directions (X, Y, Z translations,
        /// then rotations) is given a release state and a spring value, kept as the support's parameters.
        /// </summary>
        public BoundaryConditions NewPointBoundaryConditions(Reference reference,
            int xTranslation, double xSpring, int yTranslation, double ySpring, int zTranslation, double zSpring,
            int xRotation, double xRotationSpring, int yRotation, double yRotationSpring, int zRotation, double zRotationSpring)
        {
            if (reference == null || reference.Element == null) throw new Autodesk.Revit.Exceptions.ArgumentException("A point support needs a reference to a member.");
            BoundaryConditions support = Document.AddElement(new BoundaryConditions { HostElement = reference.Element, Point = reference.Point, Level = reference.Element.Level });
            support.AddParameter(BuiltInParameter.BOUNDARY_DIRECTION_X, xTranslation);
            support.AddParameter(BuiltInParameter.BOUNDARY_DIRECTION_Y, yTranslation);
            support.AddParameter(BuiltInParameter.BOUNDARY_DIRECTION_Z, zTranslation);
            support.AddParameter(BuiltInParameter.BOUNDARY_DIRECTION_ROT_X, xRotation);
            support.AddParameter(BuiltInParameter.BOUNDARY_DIRECTION_ROT_Y, yRotation);
            support.AddParameter(BuiltInParameter.BOUNDARY_DIRECTION_ROT_Z, zRotation);
            support.AddParameter(BuiltInParameter.BOUNDARY_RESTRAINT_X, xSpring);
            support.AddParameter(BuiltInParameter.BOUNDARY_RESTRAINT_Y, ySpring);
            support.AddParameter(BuiltInParameter.BOUNDARY_RESTRAINT_Z, zSpring);
            support.AddParameter(BuiltInParameter.BOUNDARY_RESTRAINT_ROT_X, xRotationSpring);
            support.AddParameter(BuiltInParameter.BOUNDARY_RESTRAINT_ROT_Y, yRotationSpring);
            support.AddParameter(BuiltInParameter.BOUNDARY_RESTRAINT_ROT_Z, zRotationSpring);
            return support;
        }

        /// <summary>A wall of a type on a curve, of a height over its level and an offset from it (its sides are not kept: flip is not used).</summary>
        public Wall NewWall(Curve curve, WallType wallType, Level level, double height, double offset, bool flip, bool structural)
        {
            Wall wall = NewWall(curve, level, structural);
            wall.WallType = wallType;
            wall.AddParameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM, height);
            wall.AddParameter(BuiltInParameter.WALL_BASE_OFFSET, offset);
            return wall;
        }
    }
}
