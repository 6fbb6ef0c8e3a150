/*
 * Writes the family instances whose StructuralType matches the one given to the constructor;
 * Dumper uses it for beams, braces, columns and footings. Each instance gets an element named
 * FamilyInstance_ plus its label. In unstable-values mode only the ignored parameters are written;
 * otherwise the code writes element info, the structural fields and user parameters.
 */
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using ElementDumping;

namespace StructuralDumpers
{
  class StructuralFamilyDumper : ElementDumper
  {
    /// <summary>
    /// Fixed at construction, so one dumper writes only one structural type.
    /// </summary>
    private StructuralType _structuralType;

    public StructuralFamilyDumper( StructuralType type )
    {
      _structuralType = type;
    }

    internal override void Dump()
    {
      List<Element> elements = GetElements();
      foreach( Element element in elements )
      {
        if( element is FamilyInstance &&
            ( element as FamilyInstance ).StructuralType == _structuralType )
        {
          FamilyInstance instance = element as FamilyInstance;
          XmlOutput.WriteStartElement( "FamilyInstance_" + GetElementLabel( element ) );
          try
          {
            if( Query.UnstableValues )
              WriteIgnoredParameters( element );
            else
            {
              WriteElementInfo( instance );
              DumpFamilyInstance( instance );
              WriteUserParameters( element );
            }
          }
          finally { XmlOutput.WriteEndElement(); }
        }
      }
    }

    private void DumpFamilyInstance( FamilyInstance instance )
    {
      XmlOutput.WriteElementString( "StructuralMaterialType",
        instance.StructuralMaterialType.ToString() );
      // The category and family symbol are written by name. IsSlantedColumn is written for every
      // structural type, not only for columns.
      XmlOutput.WriteElementString( "Category.Name", instance.Category.Name );
      XmlOutput.WriteElementString( "IsSlantedColumn", instance.IsSlantedColumn.ToString() );
      XmlOutput.WriteElementString( "StructuralType", instance.StructuralType.ToString() );
      XmlOutput.WriteElementString( "StructuralUsage", instance.StructuralUsage.ToString() );
      XmlOutput.WriteElementString( "Symbol.Name", instance.Symbol.Name );
    }
  }
}
