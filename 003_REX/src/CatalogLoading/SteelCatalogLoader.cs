/*
 * Reads the catalogues a column base connection needs: steel and concrete materials from the
 * active Revit document, and steel sections, bolts and bolt classes from the regional catalogue
 * databases. LoadCatalogs runs the four loaders in order. Each loader clears its collections
 * first, so a reload replaces entries rather than adding to them. Sections are split by shape code
 * into roll sections (I/H and angle) and tube sections, and entries that share a name keep the
 * last one read. GetBolt, GetBoltClass and FindMaterial read only what the loaders filled, so they
 * must follow LoadCatalogs.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.REX.Common;
using REX.ContentGenerator.Converters;
using REX.ContentGenerator.Families;


namespace CatalogLoading
{
    class SteelCatalogLoader
    {
        /// <summary>
        /// Steel materials and their names are kept in two parallel lists sorted into the same name
        /// order, so an index in one matches the other; the concrete lists work the same way.
        /// </summary>
        private List< MaterialSteel > m_steelMaterials = new List< MaterialSteel >();
        private List< string > m_steelMaterialNames = new List< string >();

        private List< MaterialConcrete > m_concreteMaterials = new List< MaterialConcrete >();
        private List< string > m_concreteMaterialNames = new List< string >();

        private ExternalCommandData m_commandData = null;
        private IREXRegionalSettings m_regionalSettings = null;
        private REXFamilyConverter m_familyConverter = new REXFamilyConverter();

        /// <summary>
        /// Path of the section catalogue, replaced by the selected database's path whenever one is
        /// found; otherwise the last value stays in use.
        /// </summary>
        private string DefaultDatabasePath = "C:\\Program Files\\Common Files\\Autodesk Shared\\Structural\\Common Data\\Data\\Prof\\Rcatpro.xml";
        /// <summary>
        /// Shared by the bolt and bolt class loaders; each one that finds a database overwrites it.
        /// </summary>
        private string BoltsDatabasePath = "C:\\Program Files\\Common Files\\Autodesk Shared\\Structural\\Common Data\\Data\\Conn\\bolts_PN_stand.xml";
        /// <summary>
        /// Roll sections (shape codes 1 and 3), keyed by section name.
        /// </summary>
        public Dictionary< string, REXFamilyType_DBSection > Sections = new Dictionary< string, REXFamilyType_DBSection >();
        /// <summary>
        /// Tube and box sections (shape code 16), keyed by section name.
        /// </summary>
        public Dictionary< string, REXFamilyType_DBSection > TubeSections = new Dictionary< string, REXFamilyType_DBSection >();
        public Dictionary< string, REXFamilyType_Bolt > Bolts = new Dictionary< string, REXFamilyType_Bolt >();
        public Dictionary< string, REXFamilyType_BoltClass > BoltClasses = new Dictionary< string, REXFamilyType_BoltClass >();
        
        #region Public properties

        internal ExternalCommandData CommandData
        {
            get{
                return m_commandData;
            }
            set{
                m_commandData = value;
            }
        }
        internal List< string > SteelNames
        {
            get { return m_steelMaterialNames; }
        }
        internal List< string > ConcreteNames
        {
            get { return m_concreteMaterialNames; }
        }
        internal string FirstSectionName
        {
            // First throws when no sections are loaded, so LoadSections must run first; the entry
            // returned follows the dictionary's enumeration order.
            get { return Sections.First().Key; }
        }
        internal string FirstTubeSectionName
        {
            get { return TubeSections.First().Key; }
        }

        #endregion

        public SteelCatalogLoader( ExternalCommandData arg, IREXRegionalSettings regionalSettings )
        {
            m_commandData = arg;
            m_regionalSettings = regionalSettings;
        }

        /// <summary>
        /// The shape type code of a catalogue section, which names its shape by letters: 1 the
        /// I/H section, 3 the angle, 16 a tube; 0 any other shape.
        /// </summary>
        internal static int ShapeCode( string shape )
        {
            switch( REX.ContentGenerator.ContentDatabase.ParseShape( shape ) )
            {
                case ESectionType.I: return 1;
                case ESectionType.L: return 3;
                case ESectionType.Tube: case ESectionType.Box: return 16;
                default: return 0;
            }
        }

        internal bool IsRollShapeType( int shapeType )
        {
            // True for the two codes ShapeCode gives roll sections, 1 and 3.
            switch( shapeType )
            {
                case 1:
                case 3:
                    return true;
                default:
                    return false;
            }
        }

        internal bool IsTubeShapeType( int shapeType )
        {
            // Accepts codes 16 to 25; of ShapeCode's results, only 16 falls in this range.
            return ( 16 <= shapeType ) && ( 25 >= shapeType );
        }

        internal bool HasSection( string name )
        {
            return Sections.ContainsKey( name );
        }

        internal bool HasTubeSection( string name )
        {
            return TubeSections.ContainsKey( name );
        }

        /// <summary>
        /// Of the two roll shape types, 1 is the I/H section (sized by B and H).
        /// </summary>
        internal bool IsHSection( int shapeType )
        {
            return 1 == shapeType;
        }

        /// <summary>
        /// Of the two roll shape types, 3 is the angle (sized by its two legs).
        /// </summary>
        internal bool IsLSection( int shapeType )
        {
            return 3 == shapeType;
        }

        internal bool IsProfileL( string name )
        {
            REXFamilyType_DBSection section;
            // False both when the name is unknown and when the section is not an angle.
            return Sections.TryGetValue( name, out section ) && IsLSection( ShapeCode( section.Parameters.Description.SHAPE_TYPE ) );
        }

        /// <summary>
        /// The I/H roll sections, sorted by name.
        /// </summary>
        internal SortedDictionary< string, REXFamilyType_DBSection > GetSortedIprofiles()
        {
            return GetSortedSections( IsHSection );
        }

        /// <summary>
        /// The angle roll sections, sorted by name.
        /// </summary>
        internal SortedDictionary< string, REXFamilyType_DBSection > GetSortedLprofiles()
        {
            return GetSortedSections( IsLSection );
        }

        /// <summary>
        /// Copies the roll sections whose shape code passes isShape into a dictionary that orders
        /// its keys by name; TubeSections are not searched.
        /// </summary>
        private SortedDictionary< string, REXFamilyType_DBSection > GetSortedSections( Func< int, bool > isShape )
        {
            SortedDictionary< string, REXFamilyType_DBSection > sorted = new SortedDictionary< string, REXFamilyType_DBSection >();
            foreach( KeyValuePair< string, REXFamilyType_DBSection > pair in Sections )
            {
                if( isShape( ShapeCode( pair.Value.Parameters.Description.SHAPE_TYPE ) ) )
                    sorted.Add( pair.Key, pair.Value );
            }
            return sorted;
        }

        public void LoadCatalogs()
        {
            LoadMaterials();
            LoadSections();
            LoadBolts();
            LoadBoltClasses();
        }

        /// <summary>
        /// Needs CommandData with an active document; materials that are neither steel nor concrete
        /// are skipped.
        /// </summary>
        internal void LoadMaterials()
        {
            m_steelMaterials.Clear();
            m_steelMaterialNames.Clear();

            m_concreteMaterialNames.Clear();
            m_concreteMaterials.Clear();
           
            Document doc = m_commandData.Application.ActiveUIDocument.Document;
      
            System.Type[] typeFilter = { typeof(Material) };
            IList<Element> els = REX.Common.Revit.Geometry.REXGeomUtility.FilterElements( doc, typeFilter );
            foreach( Element elem in els )
            {
                if( elem == null )
                {
                    continue;
                }

                MaterialSteel steelMaterial = elem as MaterialSteel;
                if( steelMaterial != null )
                {
                    this.m_steelMaterials.Add( steelMaterial );
                    this.m_steelMaterialNames.Add( elem.Name );
                }
                else
                {
                    MaterialConcrete concrMaterial = elem as MaterialConcrete;
                    if( concrMaterial != null )
                    {
                        this.m_concreteMaterials.Add( concrMaterial );
                        this.m_concreteMaterialNames.Add( elem.Name );
                    }
                }
            }
            // Both the material list and the name list are sorted, because FindMaterial
            // binary-searches the names and uses the found index in the material list.
            m_steelMaterials.Sort( new Comparison< MaterialSteel >( MaterialNameComparison ) );
            m_steelMaterialNames.Sort();

            m_concreteMaterials.Sort(new Comparison<MaterialConcrete>(MaterialNameComparison));
            m_concreteMaterialNames.Sort();
        }

        internal void LoadSections()
        {
            LoadSectionsFrom( null );
        }

        /// <summary>
        /// A null or empty dbName picks the database selected for the current region; otherwise the
        /// database is looked up by name.
        /// </summary>
        internal void LoadSectionsFrom( string dbName )
        {
            Sections.Clear();
            TubeSections.Clear();
            REXDatabase db = null;
            if( String.IsNullOrEmpty( dbName ) )
                db = m_regionalSettings.Catalogues.GetOne( REXCatalogues.KnownNames.SteelSections ).Databases.GetSelectedByRegionOne( m_regionalSettings.Selected );
            else
                db = m_regionalSettings.Catalogues.GetOne( REXCatalogues.KnownNames.SteelSections ).Databases.GetByNameOne( dbName );

            // If no database is found, the previous path is kept, so the last loaded or default
            // catalogue is read again.
            if( db != null )
                DefaultDatabasePath = db.FullPath;

            List< REXFamilyType > list = m_familyConverter.GetFamilies( DefaultDatabasePath, ECategoryType.ColumnSection );
            foreach( REXFamilyType_DBSection sec in list )
            {
                string secName = sec.Parameters.GetName();
       
                // The shape code decides the dictionary: 1 and 3 go to Sections, 16 goes to
                // TubeSections, and every other shape is dropped. A repeated name replaces the
                // earlier entry.
                if( IsRollShapeType( ShapeCode( sec.Parameters.Description.SHAPE_TYPE ) ) )
                {
                    if( Sections.ContainsKey( secName ) )
                        Sections[ secName ] = sec;
                    else
                        Sections.Add( secName, sec );
                }
                else if( IsTubeShapeType( ShapeCode( sec.Parameters.Description.SHAPE_TYPE ) ) )
                {
                    if( TubeSections.ContainsKey( secName ) )
                        TubeSections[ secName ] = sec;
                    else
                        TubeSections.Add( secName, sec );
                }
            }
        }

        internal void LoadBolts()
        {
            LoadBoltsFrom( null );
        }

        /// <summary>
        /// Chooses the database in the same way as LoadSectionsFrom, but from the steel connection
        /// catalogue; bolts are keyed by their Symbol.
        /// </summary>
        internal void LoadBoltsFrom( string dbName )
        {
            Bolts.Clear();
            REXDatabase db = null;
            if( String.IsNullOrEmpty( dbName ) )
                db = m_regionalSettings.Catalogues.GetOne( REXCatalogues.KnownNames.SteelConnection ).Databases.GetSelectedByRegionOne( m_regionalSettings.Selected );
            else
                db = m_regionalSettings.Catalogues.GetOne( REXCatalogues.KnownNames.SteelConnection ).Databases.GetByNameOne( dbName );

            if( db != null )
                BoltsDatabasePath = db.FullPath;

            List< REXFamilyType > list = m_familyConverter.GetFamilies( BoltsDatabasePath, ECategoryType.Bolts );
            foreach( REXFamilyType_Bolt obj in list )
            {
                string name = obj.Parameters.Symbol;
                if( Bolts.ContainsKey( name ) )
                    Bolts[ name ] = obj;
                else
                    Bolts.Add( name, obj );
            }

        }


        internal void LoadBoltClasses()
        {
            LoadBoltClassesFrom( null );
        }

        /// <summary>
        /// Reads the same steel connection catalogue as LoadBoltsFrom, so after LoadCatalogs both
        /// use the same database path.
        /// </summary>
        internal void LoadBoltClassesFrom( string dbName )
        {
            BoltClasses.Clear();
            REXDatabase db = null;
            if( String.IsNullOrEmpty( dbName ) )
                db = m_regionalSettings.Catalogues.GetOne( REXCatalogues.KnownNames.SteelConnection ).Databases.GetSelectedByRegionOne( m_regionalSettings.Selected );
            else
                db = m_regionalSettings.Catalogues.GetOne( REXCatalogues.KnownNames.SteelConnection ).Databases.GetByNameOne( dbName );

            if( db != null )
                BoltsDatabasePath = db.FullPath;

            List< REXFamilyType > list = m_familyConverter.GetFamilies( BoltsDatabasePath, ECategoryType.BoltClass );
            foreach( REXFamilyType_BoltClass obj in list )
            {
                string name = obj.Parameters.Symbol;
                if( BoltClasses.ContainsKey( name ) )
                    BoltClasses[ name ] = obj;
                else
                    BoltClasses.Add( name, obj );
            }
        }

        #region

        private static int MaterialNameComparison( Autodesk.Revit.DB.Material a, Autodesk.Revit.DB.Material b )
        {
            // Orders materials by Name with the same string comparison that the name lists use in
            // their Sort, which keeps each pair of lists aligned.
            return a.Name.CompareTo( b.Name );
        }

        public Material FindMaterial(string name)
        {
            // BinarySearch returns a negative value when the name is absent. Steel is tried first,
            // so a name found in both lists resolves to the steel material.
            int id = m_steelMaterialNames.BinarySearch( name );
            if( id < 0 || id >= m_steelMaterials.Count )
            {
                id = m_concreteMaterialNames.BinarySearch( name );
                if( id < 0 || id >= m_concreteMaterials.Count )
                {
                    return null;
                }
                return this.m_concreteMaterials[ id ];
            }
            return m_steelMaterials[ id ];
        }

        public bool HasInvalidNameChars( string name ) 
        {
		    // Checks the same thirteen characters that InvalidNameCharacters returns and gives
		    // true on the first one found.
		    if ( name.Contains( "[" ) ) return true;
		    if ( name.Contains( "]" ) ) return true;
		    if ( name.Contains( "}" ) ) return true;
		    if ( name.Contains( "{" ) ) return true;
		    if ( name.Contains( "|" ) ) return true;
		    if ( name.Contains( "?" ) ) return true;
		    if ( name.Contains( "\'" ) ) return true;
		    if ( name.Contains( ":" ) ) return true;
		    if ( name.Contains( "\\" ) ) return true;
		    if ( name.Contains( "~" ) ) return true;
		    if ( name.Contains( ">" ) ) return true;
		    if ( name.Contains( "<" ) ) return true;
		    if ( name.Contains( ";" ) ) return true;
	        return false;
        }
	    
        public string InvalidNameCharacters()
        {
            return "[]}{|?\':\\~><;";
        }

        public REXFamilyType_DBSection GetSection( string name )
        {
            REXFamilyType_DBSection section;
            if( Sections.TryGetValue( name, out section ) )
                return section;
            if( TubeSections.TryGetValue( name, out section ) )
                return section;
            section = m_familyConverter.GetEmptyFamilyOfAlias( EElementType.Element, name, ECategoryType.ColumnSection ) as REXFamilyType_DBSection;
            if( null == section )
                return null;

            // If the aliased section matches one already loaded, the stored one is returned
            // rather than the alias object.
            foreach( REXFamilyType_DBSection sec in TubeSections.Values )
            {
                if( 0 == sec.CompareTo( section ) )
                    return sec;
            }
            foreach( REXFamilyType_DBSection sec in Sections.Values )
            {
                if( 0 == sec.CompareTo( section ) )
                    return sec;
            }

            // An alias that matches no loaded section is read from its own database, found by the
            // DBName the alias carries; the folder of that database's file is searched.
            REXDatabase db = m_regionalSettings.Catalogues.GetOne( REXCatalogues.KnownNames.SteelSections ).Databases.GetByNameOne( section.Parameters.DBName );
            if( null == db )
                return null;

            string path = System.IO.Path.GetDirectoryName( db.FullPath );
            List< REXDBDescription > list = m_familyConverter.GetDBList( section, section.Parameters.DBName, path, ECategoryType.ColumnSection );
            if( null == list || ( 1 > list.Count ) )
                return null;

            // Only the first description in the list is used.
            section = m_familyConverter.GetFamily( list[ 0 ], EElementType.Element, EMaterial.IsNotKnown, ECategoryType.ColumnSection ) as REXFamilyType_DBSection;
            return section;
        }

        public REXFamilyType_Bolt GetBolt( string name )
        {
            REXFamilyType_Bolt bolt;
            // Null for an unknown symbol; only bolts filled in by LoadBolts are found.
            if( Bolts.TryGetValue( name, out bolt ) )
                return bolt;
            return null;
        }

        public REXFamilyType_BoltClass GetBoltClass( string name )
        {
            REXFamilyType_BoltClass bolt;
            if( BoltClasses.TryGetValue( name, out bolt ) )
                return bolt;
            return null;
        }

        #endregion
    }
}
