/*
 * Handles allFloorTypes by passing DumpFilteredElements a FloorType test, the FloorType tag, a
 * writer for the IsFoundationSlab flag and a sanitized element name as label.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Analysis;
using Autodesk.Revit.DB.Structure;
using ElementDumping;

namespace FloorTypeDumpers
{
  class FloorTypeDumper : ElementDumper
  {
    /// <summary>
    /// Static, so a single delegate to IsToBeDumped is shared by every instance.
    /// </summary>
    private static ElementDumper.ElementFilter _elementSelector =
      FloorTypeDumper.IsToBeDumped;
    internal override void Dump()
    {
      DumpFilteredElements( _elementSelector, "FloorType",
        ( Element element ) => { DumpElement( ( FloorType )element ); },
        ( Element element ) => { return SanitizeName( element.Name ); } );
    }

    private static bool IsToBeDumped( Element element )
    {
      return element as FloorType != null;
    }

    private void DumpElement( FloorType floor )
    {
      XmlOutput.WriteElementString( "IsFoundationSlab", floor.IsFoundationSlab.ToString() );
    }

  }
}
