/*
 * Handles allLoads: every LoadBase from GetElements gets an XML element named from its label. In
 * unstable-values mode only the ignored parameters are written. Otherwise the code writes element
 * info, the fields shared by all loads, the fields of the point, line or area subtype, and user
 * parameters, in that order.
 */
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using ElementDumping;

namespace LoadDumpers
{
  class LoadDumper : ElementDumper
  {
    internal override void Dump()
    {
      List<Element> elements = GetElements();
      foreach( Element element in elements )
      {
        if( element is LoadBase )
        {
          LoadBase load = element as LoadBase;
          XmlOutput.WriteStartElement( "Level_" + GetElementLabel( element ) );
          try
          {
            if( Query.UnstableValues )
              WriteIgnoredParameters( element );
            else
            {
              WriteElementInfo( element );
              DumpLoad( load );

              // Three separate type tests rather than else-if; a load that matches none of them
              // gets only the shared fields.
              if( load is PointLoad )
                DumpPointLoad( load as PointLoad );
              if( load is LineLoad )
                DumpLineLoad( load as LineLoad );
              if( load is AreaLoad )
                DumpAreaLoad( load as AreaLoad );
              WriteUserParameters( element );
            }
          }
          finally { XmlOutput.WriteEndElement(); }
        }
      }
    }

    private void DumpLoad( LoadBase load )
    {
      // Refers to the host through its robot user number rather than its element id.
      XmlOutput.WriteElementString( "HostElement_RobotUserNumber",
        GetRobotUserNumber( load.HostElement ).ToString() );
      XmlOutput.WriteElementString( "LoadCaseName", load.LoadCaseName );
      XmlOutput.WriteElementString( "LoadCategoryName", load.LoadCategoryName );
      XmlOutput.WriteElementString( "LoadNatureName", load.LoadNatureName );

    }

    private void DumpAreaLoad( AreaLoad areaLoad )
    {
      // Force vectors are written with WritePoint, the same writer that is used for coordinates.
      WritePoint( "Force1", areaLoad.Force1 );
      WritePoint( "Force2", areaLoad.Force2 );
      WritePoint( "Force3", areaLoad.Force3 );
      XmlOutput.WriteElementString( "NumLoops", areaLoad.NumLoops.ToString() );
      XmlOutput.WriteElementString( "NumRefPoints", areaLoad.NumRefPoints.ToString() );
    }

    /// <summary>
    /// Writes the line's end points, the force and moment at each end, and the two load flags.
    /// </summary>
    private void DumpLineLoad( LineLoad lineLoad )
    {
      WritePoint( "EndPoint", lineLoad.EndPoint );
      WritePoint( "Force1", lineLoad.Force1 );
      WritePoint( "Force2", lineLoad.Force2 );
      WritePoint( "Moment1", lineLoad.Moment1 );
      WritePoint( "Moment2", lineLoad.Moment2 );
      XmlOutput.WriteElementString( "ProjectedLoad", lineLoad.ProjectedLoad.ToString() );
      WritePoint( "StartPoint", lineLoad.StartPoint );
      XmlOutput.WriteElementString( "UniformLoad", lineLoad.UniformLoad.ToString() );
    }

    private void DumpPointLoad( PointLoad pointLoad )
    {
      WritePoint( "Force", pointLoad.Force );
      WritePoint( "Moment", pointLoad.Moment );
      WritePoint( "Point", pointLoad.Point );
    }
  }
}
