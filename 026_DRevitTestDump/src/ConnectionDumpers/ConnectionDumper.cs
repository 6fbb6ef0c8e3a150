/*
 * Writes one XML element per element whose category id is -2009030, named Connection_ plus the
 * element label. In unstable-values mode only the ignored parameters are written; otherwise
 * element info and then user parameters follow.
 */
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using ElementDumping;

namespace ConnectionDumpers
{
  class ConnectionDumper : ElementDumper
  {
    public ConnectionDumper()
    {
    }

    internal override void Dump()
    {
      List<Element> elements = GetElements();
      foreach( Element element in elements )
      {
        const int sectionsConnectionId = -2009030;
        // Elements with no category or no category id are skipped by these null checks before the
        // id is compared.
        if( element.Category != null && element.Category.Id != null &&
            element.Category.Id.IntegerValue == sectionsConnectionId )
        {
          XmlOutput.WriteStartElement( "Connection_" + GetElementLabel( element ) );
          try
          {
            if( Query.UnstableValues )
              WriteIgnoredParameters( element );
            else
            {
              WriteElementInfo( element );
              WriteUserParameters( element );
            }
          }
          finally { XmlOutput.WriteEndElement(); }
        }
      }
    }
  }
}
