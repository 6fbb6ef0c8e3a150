/*
 * Handles allElements: writes every FamilyInstance and BoundaryConditions element returned by
 * GetElements, each with its name, category, runtime type and location. Family instances also get
 * their structural material type and user parameters. Unlike the other dumpers, it does not check
 * UnstableValues.
 */
using System;
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;

namespace ElementDumpers
{
  /// <summary>
  /// Shares its short name with the base class, so the base is written with its namespace.
  /// </summary>
  class ElementDumper : ElementDumping.ElementDumper
  {
    internal override void Dump()
    {
      List<Element> elements = GetElements();
      foreach( Element element in elements )
      {
        if( element is FamilyInstance )
        {
          FamilyInstance instance = element as FamilyInstance;
          // Family instances are labelled by GetRobotUserNumber; boundary conditions are labelled
          // by their element id.
          XmlOutput.WriteStartElement( "FamilyInstance_" + GetRobotUserNumber( element ) );
          try
          {
            XmlOutput.WriteElementString( "Name", element.Name );
            // An element with no category gets an empty Category string.
            XmlOutput.WriteElementString( "Category", element.Category == null ?
              "" : element.Category.Name );
            XmlOutput.WriteElementString( "Type", element.GetType().ToString() );

            XmlOutput.WriteElementString( "StructuralMaterialType", 
              instance.StructuralMaterialType.ToString() );

            WriteLocation( "Location", instance.Location );

            WriteUserParameters( element );
          }
          finally { XmlOutput.WriteEndElement(); }
          // Skips the BoundaryConditions test once a family instance has been written.
          continue;
        }
        
        if( element is BoundaryConditions )
        {
          BoundaryConditions conditions = element as BoundaryConditions;
          XmlOutput.WriteStartElement( "BoundaryConditions_" + element.Id.IntegerValue.ToString() );
          try
          {
            XmlOutput.WriteElementString( "Name", element.Name );
            XmlOutput.WriteElementString( "Category", element.Category == null ?
              "" : element.Category.Name );
            XmlOutput.WriteElementString( "Type", element.GetType().ToString() );

            WriteLocation( "Location", conditions.Location );
          }
          finally { XmlOutput.WriteEndElement(); }
        }
      }
    }
  }
}
