/*
 * Runs every dump query found next to the dispatcher file and writes one result XML per query.
 * Dump sets up the log, finds the *_query.xml files and hands each to DumpConcreteQuery. That
 * method reads the query's kind and options, skips the query when its runMoment differs, and opens
 * a writer on the matching *_result.xml. DumpContent wraps the output in a TheLog root with a copy
 * of the query and lets the dumper that CreateDumper picked for the kind write the rest. Failures
 * in one query are swallowed so the loop goes on with the next file.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using ElementDumping;
using Logging;
using BarCountDumpers;
using RobotBarDumps;
using WallDumpers;
using FloorDumps;
using StructuralDumpers;
using LoadDumpers;
using LevelDumpers;
using ConnectionDumpers;
using FamilyDumps;
using WallTypeDumpers;
using FloorTypeDumpers;
using MaterialDumps;
using GridDumpers;
using ViewDumpers;

namespace DRevitTestDump
{
  /// <summary>
  /// Holds no state of its own; logging goes through the DumpLogger singleton.
  /// </summary>
  public class Dumper
  {
    /// <summary>
    /// Query and result files share a name and differ only in this suffix, e.g. walls_query.xml
    /// pairs with walls_result.xml.
    /// </summary>
    private const string QueryInfix = "_query.xml";
    private const string ResultInfix = "_result.xml";
    /// <summary>
    /// A search pattern for Directory.GetFiles, not a regular expression: it matches names ending
    /// in _query.xml.
    /// </summary>
    private const string QueryPostDumpRegex = "*" + QueryInfix;

    /// <summary>
    /// dumpMoment names the log file and is also the moment that queries with a runMoment must
    /// match. Any exception here, such as a missing directory, ends the whole run silently.
    /// </summary>
    public void Dump( Document revitDocument, string dumpMoment,
      string pathR2RDumpDispatcher )
    {
      try
      {
        // The queries and the log live in the directory of the dispatcher path; the dispatcher
        // file itself is not read here.
        var queriesParentDir = Path.GetDirectoryName( pathR2RDumpDispatcher );
        // Initialize recreates the log file empty, so a second run with the same dumpMoment
        // replaces the earlier log.
        DumpLogger.GetInstance().Initialize(
          Path.Combine( queriesParentDir, "log_" + dumpMoment + ".txt" ) );

        var queriesFiles = Directory.GetFiles( queriesParentDir, QueryPostDumpRegex );
        foreach( var queryFilePath in queriesFiles )
          DumpConcreteQuery( revitDocument, queryFilePath, dumpMoment );
      }
      catch
      {
      }
    }

    /// <summary>
    /// Any exception here, from parsing the query to writing the result, is swallowed so the caller
    /// can go on with the next query file.
    /// </summary>
    private void DumpConcreteQuery( Document document, string queryFilePath,
      string dumpMoment )
    {
      try
      {
        string serializedQuery;
        var dumpQuery = DeserializeQuery( queryFilePath, out serializedQuery );

        // An empty runMoment means the query runs at every moment; otherwise it runs only when it
        // equals dumpMoment, e.g. runMoment "B" is skipped when dumpMoment is "A".
        if( dumpQuery.RunMoment != "" && dumpQuery.RunMoment != dumpMoment )
          return;

        // Reached only after the runMoment check, so a skipped query keeps its earlier result
        // file.
        var resultFilePath = MakeResultFilePath( queryFilePath );
        var settings = new XmlWriterSettings();
        // Tab indents and "\n" line ends replace the XmlWriterSettings default of "\r\n".
        settings.NewLineChars = "\n";
        settings.Indent = true;
        settings.IndentChars = "\t";
        using( XmlWriter writer = XmlWriter.Create( resultFilePath, settings ) )
        {
          DumpLogger.GetInstance().Log( "dumping to: " +
            Path.GetFileName( resultFilePath ) );

          DumpContent( document, writer, dumpQuery, serializedQuery );

          DumpLogger.GetInstance().Log( "... done" );
        }
      }
      catch
      {
      }
    }

    /// <summary>
    /// Reads the file in two passes: the first parses the root element into a DumpQuery, and the
    /// second captures the whole root as text to be copied into the result.
    /// </summary>
    private static DumpQuery DeserializeQuery( string filePath, out string serializedQuery )
    {
      var dumpQuery = new DumpQuery();
      using( XmlReader reader = XmlReader.Create( filePath ) )
      {
        reader.MoveToContent();
        // The root element's name must be a DumpKind name, matched case-sensitively; e.g.
        // <allWalls ...> gives allWalls. Any other name makes Enum.Parse throw, so no result file
        // is created for that query.
        dumpQuery.Kind = ( DumpQuery.DumpKind )Enum.Parse( typeof( DumpQuery.DumpKind ),
          reader.Name );

        string unstableString = reader.GetAttribute( "unstableValues" );
        // Only the exact value "1" turns unstable values on; any other value sets false, and a
        // missing attribute keeps the default of false.
        if( unstableString != null )
          dumpQuery.UnstableValues = unstableString == "1";

        string runMomentString = reader.GetAttribute( "runMoment" );
        // A missing runMoment keeps the empty default, which DumpConcreteQuery treats as "run at
        // every moment".
        if( runMomentString != null )
          dumpQuery.RunMoment = runMomentString;
      }

      using( XmlReader reader = XmlReader.Create( filePath ) )
      {
        reader.MoveToContent();
        // ReadOuterXml returns the root element with its attributes and children as one string.
        serializedQuery = reader.ReadOuterXml();
      }
      return dumpQuery;
    }

    /// <summary>
    /// Builds the result path in the query's directory by swapping the suffix in the file name, and
    /// deletes any existing file at that path before the writer is opened.
    /// </summary>
    private static string MakeResultFilePath( string queryFilePath )
    {
      string resultFilePath = Path.Combine(
        Path.GetDirectoryName( queryFilePath ),
        Path.GetFileName( queryFilePath ).Replace( QueryInfix, ResultInfix ) );
      if( File.Exists( resultFilePath ) )
        File.Delete( resultFilePath );
      return resultFilePath;
    }

    /// <summary>
    /// Output layout: a TheLog root holding a query element with the verbatim query, followed by
    /// whatever the dumper writes.
    /// </summary>
    private void DumpContent( Document document, XmlWriter writer,
      DumpQuery query, string serializedQuery )
    {
      try
      {
        ElementDumper dumper = CreateDumper( document, writer, query );

        writer.WriteStartDocument();
        writer.WriteStartElement( "TheLog" );

        writer.WriteStartElement( "query" );
        // WriteRaw copies the text unescaped, so the query stays as nested XML inside the result
        // rather than becoming escaped text.
        writer.WriteRaw( serializedQuery );
        writer.WriteEndElement();

        // When CreateDumper returned null for a kind it has no case for, this call throws, and the
        // exception is recorded in the result like any other.
        dumper.Dump();
      }
      catch( Exception e )
      {
        // Records the failure's message, source and stack trace as elements of the result.
        writer.WriteStartElement( "EXCEPTION_THROWN" );
        writer.WriteElementString( "Message", e.Message );
        writer.WriteElementString( "Source", e.Source );
        writer.WriteElementString( "Call_stack", e.StackTrace );
        writer.WriteEndElement();
      }
      finally
      {
        // Closes TheLog and the document whether or not the dump threw.
        writer.WriteEndElement();
        writer.WriteEndDocument();
      }
    }

    /// <summary>
    /// Maps each DumpKind to its dumper; the four structural kinds share StructuralFamilyDumper
    /// with a different StructuralType. Initialize gives the dumper the document, writer and query
    /// before it is returned.
    /// </summary>
    private ElementDumper CreateDumper( Document document, XmlWriter writer,
      DumpQuery query )
    {
      ElementDumper dumper = null;
      switch( query.Kind )
      {
      case DumpQuery.DumpKind.barCount:
        dumper = new BarCountDumper();
        break;

      case DumpQuery.DumpKind.allElements:
        dumper = new ElementDumpers.ElementDumper();
        break;

      case DumpQuery.DumpKind.barReleases:
        dumper = new RobotBarDumper();
        break;

      case DumpQuery.DumpKind.allWalls:
        dumper = new WallDumper();
        break;

      case DumpQuery.DumpKind.allFloors:
        dumper = new FloorDumper();
        break;

      case DumpQuery.DumpKind.allBeams:
        dumper = new StructuralFamilyDumper( StructuralType.Beam );
        break;

      case DumpQuery.DumpKind.allBraces:
        dumper = new StructuralFamilyDumper( StructuralType.Brace );
        break;

      case DumpQuery.DumpKind.allColumns:
        dumper = new StructuralFamilyDumper( StructuralType.Column );
        break;

      case DumpQuery.DumpKind.allFootings:
        dumper = new StructuralFamilyDumper( StructuralType.Footing );
        break;

      case DumpQuery.DumpKind.allLoads:
        dumper = new LoadDumper();
        break;

      case DumpQuery.DumpKind.allLevels:
        dumper = new LevelDumper();
        break;

      case DumpQuery.DumpKind.allConnections:
        dumper = new ConnectionDumper();
        break;

      case DumpQuery.DumpKind.allFamilies:
        dumper = new FamilyDumper();
        break;

      case DumpQuery.DumpKind.allWallTypes:
        dumper = new WallTypeDumper();
        break;

      case DumpQuery.DumpKind.allFloorTypes:
        dumper = new FloorTypeDumper();
        break;

      case DumpQuery.DumpKind.allMaterials:
        dumper = new MaterialDumper();
        break;

      case DumpQuery.DumpKind.allGrids:
        dumper = new GridDumper();
        break;

      case DumpQuery.DumpKind.allViews:
        dumper = new ViewDumper();
        break;
      // none, and any kind without a case, only logs the failure and returns null.
      default:
        DumpLogger.GetInstance().Log( "failed to create dumper for '" +
          query.Kind.ToString() + "'" );
        break;
      }

      if( dumper != null )
        dumper.Initialize( document, writer, query );

      return dumper;
    }
  }

  /// <summary>
  /// Options read from a query file: the dump kind, whether unstable values are wanted, and the
  /// runMoment filter.
  /// </summary>
  public class DumpQuery
  {
    /// <summary>
    /// The names must equal the root element names used in query files, because DeserializeQuery
    /// parses them with Enum.Parse.
    /// </summary>
    public enum DumpKind
    {
      none,
      barCount,
      barReleases,
      allElements,
      allWalls,
      allFloors,
      allBraces,
      allBeams,
      allColumns,
      allFootings,
      allLoads,
      allLevels,
      allConnections,
      allFamilies,
      allWallTypes,
      allFloorTypes,
      allMaterials,
      allGrids,
      allViews,
    }
    private DumpKind _kind; public DumpKind Kind { get { return _kind; } set { _kind = value; } }
    private List<int> _barsNumbers = new List<int>(); public List<int> BarsNumbers { get { return _barsNumbers; } set { _barsNumbers = value; } }
    private bool _unstableValues; public bool UnstableValues { get { return _unstableValues; } set { _unstableValues = value; } }
    private string _runMoment = ""; public string RunMoment { get { return _runMoment; } set { _runMoment = value; } }
  }
}
