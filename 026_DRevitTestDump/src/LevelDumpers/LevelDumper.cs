using System;
using System.Collections.Generic;
using System.Xml;
using Autodesk.Revit.DB;
using ElementDumping;


namespace LevelDumpers
{
  /// <summary>
  /// Level element names come from the level name with spaces replaced by underscores. Other
  /// characters not allowed in XML names are encoded.
  /// </summary>
  class LevelDumper : ElementDumper
  {
    internal override void Dump()
    {
      List<Element> elements = GetElements();
      foreach( Element element in elements )
      {
        if( element is Level )
        {
          Level level = element as Level;
          // Two levels whose names differ only by space versus underscore get the same element
          // name.
          XmlOutput.WriteStartElement( XmlConvert.EncodeLocalName( "Level_" + element.Name.Replace( " ", "_" ) ) );
          try
          {
            // Unstable mode writes only the ignored parameters.
            if( Query.UnstableValues )
              WriteIgnoredParameters( element );
            else
            {
              WriteElementInfo( element );
              DumpLevel( level );
              WriteUserParameters( element );
            }
          }
          finally { XmlOutput.WriteEndElement(); }
        }
      }
    }

    private void DumpLevel( Level level )
    {
      XmlOutput.WriteElementString( "Elevation", level.Elevation.ToString() );
      XmlOutput.WriteElementString( "ProjectElevation", level.ProjectElevation.ToString() );
    }
  }
}
