/*
 * Handles allWallTypes through DumpFilteredElements: WallType elements are written under the
 * WallType tag, labelled by sanitized name, with their kind and width.
 */
using Autodesk.Revit.DB;
using ElementDumping;

namespace WallTypeDumpers
{
  class WallTypeDumper : ElementDumper
  {
    /// <summary>
    /// IsToBeDumped accepts an element exactly when it is a WallType.
    /// </summary>
    private static ElementDumper.ElementFilter _elementSelector =
      WallTypeDumper.IsToBeDumped;
    internal override void Dump()
    {
      DumpFilteredElements( _elementSelector, "WallType",
        ( Element element ) => { DumpElement( ( WallType )element ); },
        ( Element element ) => { return SanitizeName( element.Name ); } );
    }

    private static bool IsToBeDumped( Element element )
    {
      return element as WallType != null;
    }

    private void DumpElement( WallType wall )
    {
      XmlOutput.WriteElementString( "Kind", wall.Kind.ToString() );
      XmlOutput.WriteElementString( "Width", wall.Width.ToString() );
    }

  }
}
