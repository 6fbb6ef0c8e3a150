/*
 * Handles allViews through DumpFilteredElements, writing each View under the View tag, labelled by
 * its sanitized name.
 */
using Autodesk.Revit.DB;
using ElementDumping;

namespace ViewDumpers
{
  class ViewDumper : ElementDumper
  {
    private static ElementDumper.ElementFilter _elementSelector =
      ViewDumper.IsToBeDumped;
    internal override void Dump()
    {
      DumpFilteredElements( _elementSelector, "View",
        ( Element element ) => { DumpElement( ( View )element ); },
        ( Element element ) => { return SanitizeName( element.Name ); } );

    }

    private static bool IsToBeDumped( Element element )
    {
      return element as View != null;
    }

    private void DumpElement( View view )
    {
      // Views without an associated level or without a name skip those entries; ViewType is
      // written for every view.
      if( view.Level != null )
        XmlOutput.WriteElementString( "Level.Name", view.Level.Name );
      if( view.ViewName != null )
        XmlOutput.WriteElementString( "ViewName", view.ViewName );

      XmlOutput.WriteElementString( "ViewType", view.ViewType.ToString() );

    }

  }
}
