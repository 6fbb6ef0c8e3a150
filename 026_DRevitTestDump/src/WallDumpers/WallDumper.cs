/*
 * Handles allWalls: each Wall from GetElements is written as Wall_ plus its label. In
 * unstable-values mode only the ignored parameters are written; otherwise the code writes element
 * info, type and geometry fields, and user parameters.
 */
using System.Collections.Generic;
using Autodesk.Revit.DB;
using ElementDumping;

namespace WallDumpers
{
  class WallDumper : ElementDumper
  {
    internal override void Dump()
    {
      List<Element> elements = GetElements();
      foreach( Element element in elements )
      {
        if( element is Wall )
        {
          Wall wall = element as Wall;
          XmlOutput.WriteStartElement( "Wall_" + GetElementLabel( element ) );
          try
          {
            if( Query.UnstableValues )
              WriteIgnoredParameters( element );
            else
            {
              WriteElementInfo( element );
              DumpCurve( wall );
              WriteUserParameters( element );
            }
          }
          finally { XmlOutput.WriteEndElement(); }
        }
      }
    }

    /// <summary>
    /// Writes no curve despite its name: it writes the wall type name, the width, the orientation
    /// vector and the structural usage.
    /// </summary>
    private void DumpCurve( Wall wall )
    {
      XmlOutput.WriteElementString( "WallType.Name", wall.WallType.Name );
      XmlOutput.WriteElementString( "Width", wall.Width.ToString() );
      WritePoint( "Orientation", wall.Orientation );
      XmlOutput.WriteElementString( "StructuralUsage", wall.StructuralUsage.ToString() );
    }
  }
}
