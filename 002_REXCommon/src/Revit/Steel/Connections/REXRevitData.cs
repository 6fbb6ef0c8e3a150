/*
 * Gathers the families and the steel and concrete materials of the active Revit document into
 * name-sorted lists, and looks up catalogue databases for content categories through the regional
 * settings. The constructor only creates the family converter and the loaded-database map;
 * Initialize creates and fills the lists, so the name getters, GetMaterial and ClearAll need it to
 * have run. Subclasses supply database loading, clearing and the reaction to regional settings,
 * which Initialize calls last. DBLoaded records per content type which database names were noted
 * as loaded, and it outlives ClearAll.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.Attributes;
using REX.Common.Revit.Geometry;
using Autodesk.REX.Common;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using REX.ContentGenerator.Families;
using REX.ContentGenerator.Converters;
using REX.API.Steel;

namespace REX.Common.Revit.Steel.Connections
{
    /// <summary>
    /// Provides Revit data information for steelconnection application
    /// </summary>
    public abstract class REXRevitData : REXExtensionObject
    {
        /// <summary>
        /// Null until Initialize creates it; afterwards it holds only MaterialSteel instances,
        /// sorted by name.
        /// </summary>
        protected List<MaterialSteel> materialSteelList;
        /// <summary>
        /// Sorted on its own with the default string comparer, separately from materialSteelList.
        /// </summary>
        protected List<String> materialSteelNames;

        protected List<MaterialConcrete> materialConcreteList;
        protected List<String> materialConcreteNames;

        /// <summary>
        /// Keyed by family name; when names repeat, the first family met is kept.
        /// </summary>
        protected Dictionary<string, Family> familyList;

        #region ContentGenerator
        protected REXFamilyConverter rexConverter;
        #endregion

        #region GettersAndSetters
        public ExternalCommandData CommandData
        {
            get
            {
                // Resolved through the extension on every read, not cached.
                return ThisExtension.Revit.CommandData();
            }
        }

        /// <summary>
        /// Gets the material names.
        /// </summary>
        /// <value>
        /// The material names.
        /// </value>
        public List<String> MaterialSteelNames
        {
            get
            {
                return materialSteelNames;
            }
        }

        /// <summary>
        /// Gets the material concrete names.
        /// </summary>
        /// <value>
        /// The material concrete names.
        /// </value>
        public List<String> MaterialConcreteNames
        {
            get
            {
                return materialConcreteNames;
            }
        }
        public Dictionary<string, Autodesk.Revit.DB.Family> Families
        {
            get
            {
                return familyList;
            }
        }
        #endregion

        public REXRevitData(REXExtension Extension)
            : base(Extension)
        {
            // The material and family collections are not created here.
            rexConverter = new REXFamilyConverter();
            DBLoaded = new Dictionary<EContentType, List<string>>();
        }

        public abstract bool OnRegionalSettingsChanged();

        /// <summary>
        /// Initializes this instance.
        /// </summary>
        public virtual void Initialize()
        {
            List<string> categoryNames = new List<string>();

            // Every collection is replaced with a new one, so a repeated call rebuilds the data
            // rather than appending to it.
            familyList = new Dictionary<string, Family>();
            materialSteelList = new List<MaterialSteel>();
            materialSteelNames = new List<string>();

            materialConcreteNames = new List<string>();
            materialConcreteList = new List<MaterialConcrete>();

            Categories or = CommandData.Application.ActiveUIDocument.Document.Settings.Categories;

            Document doc = CommandData.Application.ActiveUIDocument.Document;

            IList<Element> materials = REXGeomUtility.FilterElements(doc, typeof(Family), typeof(Material));

            // Each element is tried as a Family first, then as a Material; anything else is
            // skipped.
            foreach (Element material in materials)
            {
                Family f = material as Family;
                if (f != null)
                {
                    if (!familyList.ContainsKey(f.Name))
                    {
                        familyList.Add(f.Name, f);
                    }
                    continue;
                }

                Material m = material as Material;
                if (m != null)
                {
                    // Only steel and concrete materials are kept; other Material kinds fall
                    // through and are dropped.
                    MaterialSteel mSteel = m as MaterialSteel;
                    if (mSteel != null)
                    {
                        this.materialSteelList.Add(mSteel);
                        this.materialSteelNames.Add(m.Name);
                        continue;
                    }
                    MaterialConcrete mConcrete = m as MaterialConcrete;
                    if (mConcrete != null)
                    {
                        this.materialConcreteList.Add(mConcrete);
                        this.materialConcreteNames.Add(m.Name);
                        continue;
                    }
                }
            }
            // Sorting runs once, after all elements are read, so the lists are in name order
            // before the subclass hook below runs.
            this.materialSteelList.Sort(CompareMaterialByName);
            this.materialSteelNames.Sort();
            this.materialConcreteList.Sort(CompareMaterialByName);
            this.materialConcreteNames.Sort();

            // Called last so the override sees filled, sorted lists; its return value is ignored.
            OnRegionalSettingsChanged();
        }

        public abstract void SetDatabasesToData(bool RegionalSettings);
        /// <summary>
        /// Runs the non-regional pass before the regional one.
        /// </summary>
        public void SetDatabasesToData()
        {
            SetDatabasesToData(false);
            SetDatabasesToData(true);
        }
        public abstract void LoadDB(EContentType type, string dbName);
        public abstract void ClearDB(EContentType type);

        private static int CompareMaterialByName(Material arg1, Material arg2)
        {
            // Orders by Name with string.CompareTo, a culture-sensitive comparison.
            return arg1.Name.CompareTo(arg2.Name);
        }

        /// <summary>
        /// Searches only the steel list for an exact, case-sensitive name; a concrete material name
        /// or an unknown name returns null.
        /// </summary>
        public Material GetMaterial(String name)
        {
            for (int i = 0; i <= this.materialSteelList.Count - 1; i++)
            {
                if (this.materialSteelList[i].Name == name)
                {
                    return this.materialSteelList[i];
                }
            }
            return null;
        }

        /// <summary>
        /// Removes all Autodesk Revit data from list and dictionay
        /// </summary>
        public virtual void ClearAll()
        {
            // Empties the collections but keeps the same instances, and leaves DBLoaded untouched.
            materialSteelList.Clear();
            materialSteelNames.Clear();
            materialConcreteList.Clear();
            materialConcreteNames.Clear();
            familyList.Clear();
        }

        #region ContentGenerator Stuff
        public List<REXFamilyType> GetFamilyList(ECategoryType ContentCategory)
        {
            // When no database is selected for the region the path is an empty string, and it is
            // handed to the converter as is.
            string databasePath = GetDBPath(ContentCategory);
            var fs = rexConverter.GetFamilies(databasePath, ContentCategory);

            return fs;
        }

        /// <summary>
        /// Looks the database up by name in the category's catalogue instead of taking the region's
        /// selection; a missing catalogue or database yields a new empty list.
        /// </summary>
        public List<REXFamilyType> GetFamilyList(ECategoryType ContentCategory, string dbName)
        {
            REXCatalogue cat = ThisExtension.Preferences.PreferencesBase2.RegionalSettings.Catalogues.GetOne(GetRegionalCategory(ContentCategory));
            if (cat != null)
            {
                REXDatabase db = cat.Databases.GetByNameOne(dbName);
                if (db != null)
                {
                    var fs = rexConverter.GetFamilies(db.FullPath, ContentCategory);
                    return fs;
                }
            }
            return new List<REXFamilyType>();
        }

        /// <summary>
        /// Maps a content category to the catalogue that holds its databases; categories not
        /// listed, such as Bolts or Sections, fall back to SteelGeneral.
        /// </summary>
        private Autodesk.REX.Common.REXCatalogues.KnownNames GetRegionalCategory(ECategoryType ContentCategory)
        {
            switch (ContentCategory)
            {
                case ECategoryType.ConnectionRods:
                case ECategoryType.ConnectionTemplates:
                    return REXCatalogues.KnownNames.SteelConnections;
                case ECategoryType.HolesParametricSections:
                    return REXCatalogues.KnownNames.HolesParametricSection;
                case ECategoryType.PlateSystem:
                case ECategoryType.NonParametricBoltedConnection:
                    return REXCatalogues.KnownNames.NonParsBoltedConnection;
                case ECategoryType.TransomConnectionSystem:
                    return REXCatalogues.KnownNames.TransomConnectionSystem;
                default:
                    return REXCatalogues.KnownNames.SteelGeneral;
            }
        }

        /// <summary>
        /// Maps a content type to a category; types other than the four listed become Sections, and
        /// Bolts maps to the Bolts category and so to the SteelGeneral catalogue.
        /// </summary>
        private ECategoryType GetCategory(EContentType ContentCategory)
        {
            switch (ContentCategory)
            {
                case EContentType.Connections:
                    return ECategoryType.ConnectionTemplates;
                case EContentType.Rods:
                    return ECategoryType.ConnectionRods;
                case EContentType.Holes:
                    return ECategoryType.HolesParametricSections;
                case EContentType.Bolts:
                    return ECategoryType.Bolts;
                default:
                    return ECategoryType.Sections;
            }
        }

        private string GetDBPath(ECategoryType type)
        {
            // A missing catalogue is treated like a missing database; an
            // empty string means no database is selected for the region.
            REXCatalogue cat = ThisExtension.Preferences.PreferencesBase2.RegionalSettings.Catalogues.GetOne(GetRegionalCategory(type));
            Autodesk.REX.Common.REXDatabase db = cat == null ? null : cat.Databases.GetSelectedByRegionOne(ThisExtension.Preferences.PreferencesBase2.RegionalSettings.Selected);

            if (db == null)
            {
                return "";
            }
            return db.FullPath;
        }

        private string GetDBName(ECategoryType type)
        {
            // Same lookup as GetDBPath, but returns the database name, or an empty string when the
            // catalogue or the selection is missing.
            REXCatalogue cat = ThisExtension.Preferences.PreferencesBase2.RegionalSettings.Catalogues.GetOne(GetRegionalCategory(type));
            Autodesk.REX.Common.REXDatabase db = cat == null ? null : cat.Databases.GetSelectedByRegionOne(ThisExtension.Preferences.PreferencesBase2.RegionalSettings.Selected);

            if (db == null)
            {
                return "";
            }
            return db.Name;
        }

        /// <summary>
        /// Content type mapped to the database names recorded as loaded; created in the
        /// constructor.
        /// </summary>
        protected Dictionary<EContentType, List<string>> DBLoaded;

        protected bool IfDbMapContains(EContentType category, string dbname)
        {
            // The key check runs first, so an unseen content type returns false instead of
            // throwing KeyNotFoundException.
            return DBLoaded.ContainsKey(category) && DBLoaded[category].Contains(dbname);
        }

        /// <summary>
        /// Creates the list on first use; names are not checked for duplicates, so recording one
        /// twice stores it twice.
        /// </summary>
        protected void AddDb2Map(EContentType category, string dbname)
        {
            if (!DBLoaded.ContainsKey(category))
            {
                DBLoaded.Add(category, new List<string>());
            }
            DBLoaded[category].Add(dbname);
        }

        protected void AddDb2Map(EContentType category)
        {
            // Records the database currently selected for the region, converting the content type
            // to a category first; an empty name is recorded when none is selected.
            AddDb2Map(category, GetDBName(GetCategory(category)));
        }

        protected void ClearDbMap(EContentType category)
        {
            // Clears the list but keeps the key, so afterwards IfDbMapContains returns false for
            // every name of that type.
            if (DBLoaded.ContainsKey(category))
            {
                DBLoaded[category].Clear();
            }
        }
        #endregion
    }
}
