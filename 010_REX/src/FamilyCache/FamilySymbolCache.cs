using System.Collections.Generic;

using RDB = Autodesk.Revit.DB;

namespace FamilyCache
{
    /// <summary>
    /// Repository of family and family symbol.
    /// (Repository with list/dictionary)
    /// </summary>
    class FamilySymbolCache
    {
        #region Local Variables
        /// <summary>
        /// typeNames and symbols share their keys and keep parallel lists for each family, filled
        /// together by AddSymbol.
        /// </summary>
        private Dictionary<string, List<string>>
                                    typeNames;
        /// <summary>
        /// familyNames keeps the family order for display; the dictionaries give lookup by key.
        /// </summary>
        private List<string> familyNames;
        private Dictionary<string, List<RDB.FamilySymbol>> symbols;
        #endregion

        #region Constructor/Destructor
        /// <summary>
        /// Constructor
        /// </summary>
        public FamilySymbolCache()
        {
            typeNames =
                    new Dictionary<string, List<string>>();
            symbols =
                    new Dictionary<string, List<RDB.FamilySymbol>>();
            familyNames = new List<string>();
        }
        #endregion

        #region Local Methods
        /// <summary>
        /// Framework to register a family.
        /// </summary>
        /// <param name="familyName">Family name</param>
        public void AddFamily(string familyName)
        {
            List<string> names;
            // Adding a family twice does nothing, so all three collections keep one entry per
            // family.
            bool found = typeNames.TryGetValue(familyName, out names);
            if (false == found)
            {
                typeNames.Add(familyName, new List<string>());
                symbols.Add(familyName, new List<RDB.FamilySymbol>());
                familyNames.Add(familyName);
            }
        }
        /// <summary>
        /// Framework to register a family symbol.
        /// </summary>
        /// <param name="symbol">Family symbol</param>
        /// <param name="familyName">The name of the family of the symbol</param>
        public void AddSymbol(RDB.FamilySymbol symbol, string familyName)
        {
            List<string> names;
            List<RDB.FamilySymbol> list;
            bool hasNames = typeNames.TryGetValue(familyName, out names);
            bool hasSymbols = symbols.TryGetValue(familyName, out list);
            // A symbol whose family was never added is dropped without any error.
            if (hasNames && hasSymbols)
            {
                list.Add(symbol);
                names.Add(symbol.Name);
            }
        }
        /// <summary>
        /// Adds the family if it is missing, then the symbol; registering the same symbol twice
        /// stores it twice.
        /// </summary>
        public void RegisterSymbol(RDB.FamilySymbol symbol, string familyName)
        {
            AddFamily(familyName);
            AddSymbol(symbol, familyName);
        }
        public List<string> GetFamilyNames()
        {
            // Returns the live list, not a copy, so a caller's changes reach the cache.
            return familyNames;
        }
        /// <summary>
        /// Framework to get list names of family symbol on a same family.
        /// </summary>
        /// <param name="familyName">Family name</param>
        /// <returns>List of the type names of the family</returns>
        public List<string> GetTypeNames(string familyName)
        {
            List<string> names;
            bool found = typeNames.TryGetValue(familyName, out names);
            if (found)
            {
                return names;
            }
            return null;
        }
        /// <summary>
        /// Framework to get family symbol on a same family.
        /// </summary>
        /// <param name="familyName">Family name</param>
        /// <param name="typeName">Family symbol name</param>
        /// <returns>Corresponding family symbol</returns>
        public RDB.FamilySymbol FindSymbol(string familyName, string typeName)
        {
            List<RDB.FamilySymbol> list;
            bool found = symbols.TryGetValue(familyName, out list);
            if (found)
            {
                return FindSymbolByName(typeName, list);
            }
            return null;
        }
        public RDB.FamilySymbol TryFindSymbol(string familyName, string typeName, out bool found)
        {
            List<RDB.FamilySymbol> list;
            found = symbols.TryGetValue(familyName, out list);
            if (found)
            {
                return FindSymbolByName(typeName, list);
            }
            return null;
        }
        private RDB.FamilySymbol FindSymbolByName(string typeName,
                                           List<RDB.FamilySymbol> list)
        {
            // Linear search; the first symbol whose name matches wins.
            for (int i = 0 ; i <= (list.Count - 1) ; i++)
            {
                if (list[i].Name == typeName)
                {
                    return list[i];
                }
            }
            return null;
        }
        /// <summary>
        /// Framework to cooperate a family and family symbol on 
        /// the delete key process.
        /// </summary>
        /// <param name="familyName">Item that select from the user</param>
        /// <returns>Judgement, if it does not tie up it becomes false</returns>
        public bool HasFamily(string familyName)
        {
            // Linear scan of the list; this gives the same answer as a key check on the
            // dictionaries.
            for (int i = 0 ; i <= (familyNames.Count - 1) ; i++)
            {
                if (familyNames[i] == familyName)
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Information sorting
        /// </summary>
        public void SortAll()
        {
            foreach (List<string> names in
                                        typeNames.Values)
            {
                // Sorting the name lists does not reorder the symbol lists, so the same index no
                // longer refers to the same type.
                names.Sort();
            }
            familyNames.Sort();
        }
        /// <summary>
        /// Information deletion
        /// </summary>
        public void Clear()
        {
            familyNames.Clear();
            symbols.Clear();
            typeNames.Clear();
        }
        #endregion
    }
}
