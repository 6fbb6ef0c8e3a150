/*
 * Handles allGrids through DumpFilteredElements: elements that are a Grid are written under the
 * Grid tag with their curve and grid type name, labelled by the sanitized element name.
 */
using Autodesk.Revit.DB;
using ElementDumping;

namespace GridDumpers
{
  class GridDumper : ElementDumper
  {
    private static ElementDumper.ElementFilter _elementSelector =
      GridDumper.IsToBeDumped;
    internal override void Dump()
    {
      DumpFilteredElements( _elementSelector, "Grid",
        ( Element element ) => { DumpElement( ( Grid )element ); },
        ( Element element ) => { return SanitizeName( element.Name ); } );
    }

    private static bool IsToBeDumped( Element element )
    {
      return element as Grid != null;
    }

    private void DumpElement( Grid grid )
    {
      WriteCurve( "Curve", grid.Curve );
      XmlOutput.WriteElementString( "GridType.Name", grid.GridType.Name );
    }

  }
}
