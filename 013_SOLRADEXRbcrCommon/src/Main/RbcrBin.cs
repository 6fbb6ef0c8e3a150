using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using ADSK = Autodesk;
using ADSK_PREF = SOLRADEX.RbcrCommon.Main.RbcrPref;
using ADSK_COMM = Autodesk.SOLRADEX.Common;
using ADSK_ROOT = Autodesk.SOLRADEX.Root;
using SOLRADEX_REINF = Autodesk.SOLRADEX.Reinforcement;
using ADSK_STEEL = Autodesk.SOLRADEX.Steel;
using SOLRADEX_BOUND = SOLRADEX.RbcrCommon.Types.RbcrBoundary;
using SOLRADEX_PRTAR = SOLRADEX.RbcrCommon.Types.RbcrPointArray;
using SOLRADEX_PRT = SOLRADEX.RbcrCommon.Types.RbcrPoint;
using SOLRADEX_QLAY = SOLRADEX.RbcrCommon.Types.RbcrLayer;
using SOLRADEX_2DCURVE = SOLRADEX.RbcrCommon.Structures.Rbcr2DCurve;


namespace SOLRADEX.RbcrCommon.Main
{
    /// <summary>
    /// Manages rebar core entities deletion to improve speed performance.
    /// I.e. creates a bins for each entity type in order to speed up entity removal process.
    /// </summary>
    public static class RbcrBin
    {
        #region Private fields 

        /// <summary>
        /// Name of the drawing area.
        /// </summary>
        private const string DrawingAreaName = "Drawing area";

        /// <summary>
        /// Bin for reinforcement objects. Keep RBCR object tipes as key.
        /// </summary>
        private static KeyedBin SolradexReinfBin;

        /// <summary>
        /// Bin for reinforcement objects. Keep RBCS object tipes as key.
        /// </summary>
        private static KeyedBin SolradexSteelBin;

        /// <summary>
        /// Bin for reinforcement objects. Keep Acad object tipes as key.
        /// </summary>
        private static KeyedBin AcadBin;

        /// <summary>
        /// Keeps all acad ids. Every acad id has a associated string corresponding to its area.
        /// </summary>
        private static SortedList<int, string> idBin;

        /// <summary>
        /// Name of the RbcrDrawingArea that contains the boundary, exposed through the
        /// <seealso cref="DefaultArea"> </seealso> property.
        /// </summary>
        private static string DefaultAreaValue;

        /// <summary>
        /// Is the RbcrBin.isEnabled property that indicated if the bin has been initialized or not.
        /// If this property is not true all the Add and Remove methods will NOT work.
        /// </summary>
        private static bool isEnabledValue = false;
        #endregion

        /// <summary>
        /// Returns true if the bin mechanism was initialized correctly in memory,
        /// false otherwise.
        /// </summary>
        public static bool isEnabled { get { return isEnabledValue; } }

        /// <summary>
        /// Name of RbcrDrawingArea that borders all the entities creates via .NET framework classes.
        /// <seealso cref="RbcrDrawingArea"> RbcrDrawingArea section describes the region that contains all AutoCadObject</seealso>
        /// </summary>
        public static string DefaultArea { get { return DefaultAreaValue; } set { if (value == null) return; DefaultAreaValue = value; } }

        /// <summary>
        /// This method initializes the bins used by the add and remove methods.
        /// </summary>
        /// <returns>true is all the sub bins have been initialized correctly</returns>
        internal static bool Init(string DefaultArea)
        {
            #region Try to create objects that keeps ids in memory bin
            // Any exception while building the bins is rethrown as an RbcrException, so callers
            // never see a half-built bin reported as a false return.
            try
            {
                // Calling Init again replaces every bin with an empty one, so ids tracked before
                // that call are forgotten and can no longer be erased through RemoveAll.
                DefaultAreaValue = DefaultArea;
                SolradexReinfBin = new KeyedBin();
                SolradexSteelBin = new KeyedBin();
                AcadBin = new KeyedBin();
                idBin = new SortedList<int, string>();
                // Set last, after all four collections exist, so the isEnabled guards in the other
                // methods never let a call reach a null bin.
                isEnabledValue = true;
                return true;
            }
            catch (Exception e)
            {
                throw new RbcrException(MethodInfo.GetCurrentMethod(), e, ERbcrErrorCode.CanNotCreateObject);
            }
            #endregion
            
        }
        #region Private add methods used by each object to insert its id keyed with its type
        /// <summary>
        /// Adds a new acad id to its coresponding byn depending on its pair reinforcement object type;
        /// </summary>
        /// <param name="pAcadId">Reference id</param>
        /// <param name="rbcrAcadObj">Reference entity type</param>
        /// <param name="pArea">The area asociated to the id value</param>
        /// <returns>true if no error occurs false otherwise </returns>
        internal static bool addId(int pAcadId, SOLRADEX.RbcrCommon.Structures.ERbcrAcadObject rbcrAcadObj, string pArea)
        {
            // Each id is kept in two places: its type bin, which says how to erase it, and idBin,
            // which holds its area. Both must stay in step for remove to find it.
            try
            {
                // Before Init this returns false without setting RbcrError.Code, so a caller
                // cannot tell "not initialised" from a recorded failure.
                if (!isEnabled)
                    return false;

                //Add or update area id
                if (!AcadBin.Add(pAcadId, rbcrAcadObj))
                    return false;

                //Add id to area list
                idBin.Add(pAcadId, pArea);

                // SortedList.Add throws on a duplicate key, so adding the same id twice lands in
                // the catch below and returns false. KeyedBin.Add has already accepted the id by
                // then, because it ignores repeats.
                return true;
            }
            catch
            {
                RbcrError.Code = ERbcrErrorCode.CanNotAddToBin;
                return false;
            }
        }

        /// <summary>
        /// Adds a new acad id to its coresponding byn depending on its pair reinforcement object type;
        /// </summary>
        /// <param name="pAcadId">Reference id</param>
        /// <param name="rbctAcadObj">Reference entity type</param>
        /// <param name="pArea">The area asociated to the id value</param>
        /// <returns>true if no error occurs false otherwise </returns>
        internal static bool addId(int pAcadId, ADSK_ROOT.eRBCT_OBJ rbctAcadObj, string pArea)
        {
            // Same rule as the ERbcrAcadObject overload: eRBCT_OBJ types also go to AcadBin, so
            // that bin can hold keys of two enum types.
            try
            {
                if (!isEnabled)
                    return false;

                //Add or update area id
                if (!AcadBin.Add(pAcadId, rbctAcadObj))
                    return false;

                //Add id to area list
                idBin.Add(pAcadId, pArea);

                return true;
            }
            catch
            {
                RbcrError.Code = ERbcrErrorCode.CanNotAddToBin;
                return false;
            }
        }

        /// <summary>
        /// Adds a new acad id to its coresponding byn depending on its pair reinforcement object type;
        /// </summary>
        /// <param name="pAcadId">Reference id</param>
        /// <param name="solradexSteelObj">Reference entity type</param>
        /// <param name="pArea">The area asociated to the id value</param>
        /// <returns>true if no error occurs false otherwise </returns>
        internal static bool addId(int pAcadId, ADSK_STEEL.eRBCS_OBJ solradexSteelObj, string pArea)
        {
            // Steel object types go to their own bin, so remove erases them through the steel
            // editor rather than through the document.
            try
            {
                if (!isEnabled)
                    return false;

                //Add or update area id
                if (!SolradexSteelBin.Add(pAcadId, solradexSteelObj))
                    return false;

                //Add id to area list
                idBin.Add(pAcadId, pArea);

                return true;
            }
            catch
            {
                RbcrError.Code = ERbcrErrorCode.CanNotAddToBin;
                return false;
            }
        }

        /// <summary>
        /// Adds a new acad id to its coresponding byn depending on its pair reinforcement object type;
        /// </summary>
        /// <param name="pAcadId">Reference id</param>
        /// <param name="solradexReinforObj">Reference entity type</param>
        /// <param name="pArea">The area asociated to the id value</param>
        /// <returns>true if no error occurs false otherwise </returns>
        internal static bool addId(int pAcadId, SOLRADEX_REINF.eRBCR_OBJ solradexReinforObj, string pArea)
        {
            // Reinforcement object types go to their own bin, so remove erases them through the
            // reinforcement editor.
            try
            {
                if (!isEnabled)
                    return false;

                //Add or update area id
                if (!SolradexReinfBin.Add(pAcadId, solradexReinforObj))
                    return false;

                //Add id to area list
                idBin.Add(pAcadId, pArea);

                return true;
            }
            catch
            {
                RbcrError.Code = ERbcrErrorCode.CanNotAddToBin;
                return false;
            }
        }
        #endregion

        /// <summary>
        /// Removed a list acad ids from Autocad document.
        /// </summary>
        /// <param name="pAcadIds">List of ids to remove from the document.</param>
        /// <returns>true if no error occurs false otherwise.</returns>
        internal static bool removeIds(int[] pAcadIds)
        {
            // Before Init this returns false without setting an error code.
            if (!isEnabled)
                return false;

            // A null array is an error, but an empty array returns true because the loop does
            // nothing.
            if (pAcadIds == null)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }

            // The result starts true and is only ever ANDed, so any single failure makes the whole
            // call false.
            bool ok = true;

            // "&=" keeps going after a failure, so every id gets its chance to be erased. The
            // result only says whether all of them succeeded.
            for (int i = 0; i < pAcadIds.Length; i++)
                ok &= removeId(pAcadIds[i]);

            return ok;
        } 

        /// <summary>
        /// Removes an acad id from Autocad document.
        /// </summary>
        /// <param name="pAcadId">Id to remove from the document.</param>
        /// <returns>true if no error occurs false otherwise.</returns>
        internal static bool removeId(int pAcadId)
        {
            if (!isEnabled)
                return false;

            // remove assumes the bins exist; the isEnabled check above is what guarantees that.
            return remove(pAcadId);
        } 

        #region Private methods using explicitly internal methods
        
        /// <summary>
        /// Removed all parametrized acad ids given to this method assuming, that all the
        /// parameter are valid.
        /// </summary>
        /// <param name="pAcadId">acad id to remove from document</param>
        /// <returns>true if no error occurs false otherwise. </returns>
       private static bool remove(int pAcadId)
        {
            
            // One id is looked up in all three bins, and each bin that holds it is both erased
            // from and updated.
            try
            {
                bool ok = true;

                //Remove from bin only if the bin keeps, this id.

                if (AcadBin.Contains(pAcadId))
                {
                    // The drawing entity is erased before the id is dropped from the bin. The bin
                    // entry is removed even if the erase failed; only ok records that failure.
                    ok &= removeFromAutocad(pAcadId);
                    ok &= AcadBin.Remove(pAcadId);
                }

                if (SolradexReinfBin.Contains(pAcadId))
                {
                    // Reinforcement entities are erased through the reinforcement editor, keyed by
                    // the type stored for this id.
                    ok &= removeFromReinfBin(pAcadId);
                    ok &= SolradexReinfBin.Remove(pAcadId);
                }

                if (SolradexSteelBin.Contains(pAcadId))
                {
                    // Steel entities are erased through the steel editor, keyed by the type stored
                    // for this id.
                    ok&= removeFromSteelBin(pAcadId);
                    ok &= SolradexSteelBin.Remove(pAcadId);
                }

                //Remove safely from bin.

                return ok && idBin.Remove(pAcadId);
            }
            catch
            {
                // Any exception, including a missing idBin key, is reported as CanNotRemoveFromBin
                // and returns false.
                RbcrError.Code = ERbcrErrorCode.CanNotRemoveFromBin;
                return false;
            }
        }

        /// <summary>
        /// Removes RBCS object associated to the acad id parameter. Acad id must be
        /// contained in the steel class <b>KeyedBin</b>
        /// <seealso cref="KeyedBin"> KeyedBin </seealso>
        /// </summary>
        /// <param name="pAcadId">Acad reference object.</param>
        /// <returns>true if no error occurs.</returns>
        private static bool removeFromSteelBin(int pAcadId)
        {
            // Declared outside the try so the catch can still close an editor that was opened
            // before the failure.
            ADSK.SOLRADEX.Steel.IRbCSDotDbEditor solradexSteelEditor = null;

            try
            {
                object solradexRbcsObj;

                // The stored object type chooses which editor is opened; with no type the entity
                // cannot be erased.
                if (!SolradexSteelBin.GetKey(pAcadId, out solradexRbcsObj))
                    return false;

                if (!RbcrSys.Editor.SetSteelEditor((ADSK.SOLRADEX.Steel.eRBCS_OBJ)solradexRbcsObj, ADSK.SOLRADEX.Steel.eRBCS_EDITOR.eRBCS_EDITOR_ENTITY, out solradexSteelEditor))
                    return false;

                // The editor has to point at this id before Erase acts on it.
                solradexSteelEditor.SetId(pAcadId);
                // The editor is closed whether or not Erase succeeded, and Erase's result is what
                // gets returned.
                bool ok = solradexSteelEditor.Erase();
                solradexSteelEditor.Close();

                return ok;
            }
            catch
            {
                // Close only runs if SetSteelEditor handed back an editor.
                if (solradexSteelEditor != null)
                    solradexSteelEditor.Close();

                RbcrError.Code = ERbcrErrorCode.CanNotErase;
                return false;
            }
        }

        /// <summary>
        /// Removes RBCR object associated to the acad id parameter. Acad id must be
        /// contained in the reinforcement class <b>KeyedBin</b>
        /// <seealso cref="KeyedBin"> KeyedBin </seealso>
        /// </summary>
        /// <param name="pAcadId">Acad reference object.</param>
        /// <returns>true if no error occurs.</returns>
        private static bool removeFromReinfBin(int pAcadId)
        {
            // Declared outside the try so the catch can still close an editor that was opened
            // before the failure.
            ADSK.SOLRADEX.Reinforcement.IRbcrDotDbEditor solradexReinfEditor = null;

            try
            {
                object solradexRbcrObj;

                // The stored reinforcement type chooses which editor is opened.
                if (!SolradexReinfBin.GetKey(pAcadId, out solradexRbcrObj))
                    return false;

                if (!RbcrSys.Editor.SetReinforcementEditor((ADSK.SOLRADEX.Reinforcement.eRBCR_OBJ)solradexRbcrObj, ADSK.SOLRADEX.Reinforcement.eRBCR_EDITOR.eRBCR_EDITOR_ENTITY, out solradexReinfEditor))
                    return false;

                // The editor has to point at this id before Erase acts on it.
                solradexReinfEditor.SetId(pAcadId);
                bool ok = solradexReinfEditor.Erase();
                // The editor is closed after Erase even when Erase returned false.
                solradexReinfEditor.Close();

                return ok;
            }
            catch
            {
                // Close only runs if SetReinforcementEditor handed back an editor.
                if (solradexReinfEditor != null)
                    solradexReinfEditor.Close();

                RbcrError.Code = ERbcrErrorCode.CanNotErase;
                return false;
            }
        }

        /// <summary>
        /// Removes RBCT object associated to the acad id parameter. Acad id must be
        /// contained in the acad class <b>KeyedBin</b>
        /// <seealso cref="KeyedBin"> KeyedBin </seealso>
        /// </summary>
        /// <param name="pAcadId">Acad reference object.</param>
        /// <returns>true if no error occurs.</returns>
        private static bool removeFromAutocad(int pAcadId)
        {
            // This erases the entity straight from the active document, with no editor, because
            // AcadBin keeps no editor type.
            try
            {
                // With no AutoCAD session this returns false without setting an error code.
                if (RbcrSys.AutoCAD == null)
                    return false;

                // A failed lookup or cast throws, and the catch reports that as CanNotErase.
                ADSK.SOLRADEX.Root.IRbctDotAcadEntity pRbctAcadEntity = (ADSK.SOLRADEX.Root.IRbctDotAcadEntity)RbcrSys.AutoCAD.ActiveDocument.ObjectIdToObject(pAcadId);

                // A null entity counts as a failure, so remove reports false for this id.
                if (pRbctAcadEntity == null)
                    return false;

                pRbctAcadEntity.Delete();

                return true;
            }
            catch
            {
                RbcrError.Code = ERbcrErrorCode.CanNotErase;
                return false;
            }
        }

        #endregion

        /// <summary>
        /// Removes all keept acad objects from acad document;
        /// </summary>
        /// <returns>true if no error occurs false otherwise</returns>
        internal static bool RemoveAll()
        {
            // Before Init this returns false.
            if (!isEnabled)
                return false;

            // The keys are copied with ToArray first, because removeIds deletes from idBin while
            // it walks the ids.
            return removeIds(idBin.Keys.ToArray());
        }

        /// <summary>
        /// Gets the area that contais a parametrized acad id given ;
        /// </summary>
        /// <param name="pAcadId">acad id to get area name</param>
        /// <returns> aread name or empty if no exists bound to given acad id. </returns>
        internal static string GetAreaFromId(int pAcadId)
        {
            // An empty string means "not tracked" and also "bin not initialised"; the two cannot
            // be told apart.
            if (!isEnabled)
                return "";

            if (idBin.ContainsKey(pAcadId))
                return idBin[pAcadId];
            return "";
        }

        /// <summary>
        /// Gets the AcadObject name that contais a parametrized acad id given ;
        /// </summary>
        /// <param name="pAcadId">acad id to get AcadObject name</param>
        /// <returns> AcadObject name or empty if no exists bound to given acad id. </returns>
        internal static string GetObjFromId(int pAcadId)
        {
            // An empty string is returned for an untracked id, an uninitialised bin, or any
            // exception.
            if (!isEnabled)
                return "";

            // AcadBin is checked first. An id present in more than one bin is therefore named
            // after its AcadBin type.
            try
            {
                object objToGet;
                
                if (AcadBin.Contains(pAcadId))
                {
                    if (!AcadBin.GetKey(pAcadId, out objToGet))
                        return "";

                    // AcadBin holds two enum types, so the stored key is tested against each. A
                    // key of any other type falls through to the empty string.
                    if (objToGet is SOLRADEX.RbcrCommon.Structures.ERbcrAcadObject)
                        return ((SOLRADEX.RbcrCommon.Structures.ERbcrAcadObject)objToGet).ToString();

                    else if (objToGet is ADSK_ROOT.eRBCT_OBJ)
                        return ((ADSK_ROOT.eRBCT_OBJ)objToGet).ToString();
                }
                else if (SolradexReinfBin.Contains(pAcadId))
                {
                    if (!SolradexReinfBin.GetKey(pAcadId, out objToGet))
                        return "";

                    // SolradexReinfBin only ever receives eRBCR_OBJ keys through addId, so the cast
                    // matches.
                    return ((ADSK.SOLRADEX.Reinforcement.eRBCR_OBJ)objToGet).ToString();
                }
                else if (SolradexSteelBin.Contains(pAcadId))
                {
                    if (!SolradexSteelBin.GetKey(pAcadId, out objToGet))
                        return "";

                    // SolradexSteelBin only ever receives eRBCS_OBJ keys through addId, so the cast
                    // matches.
                    return ((ADSK.SOLRADEX.Steel.eRBCS_OBJ)objToGet).ToString();
                }

                return "";
            }
            catch
            {
                // Errors are swallowed here, and no RbcrError code is set.
                return "";
            }
        }

        /// <summary>
        /// Gets all acad ids that are beyng managed by this class
        /// </summary>
        /// <returns>all ids in a list.</returns>
        public static IList<int> GetAllIds()
        {
            // Returns null, not an empty list, when the bin is not initialised. GetBoundary relies
            // on that to tell the two cases apart.
            if (!isEnabled)
                return null;
            // The result is a new List, so callers can change it without touching idBin.
            // GetBoundary casts it back to List<int>.
            return idBin.Keys.ToList();
        }

        /// <summary>
        /// Gets the acad ids managed by RbcrBin class that belongs an specific area.
        /// </summary>
        /// <param name="area">Name of the area to wanted entities ids</param>
        /// <returns>A list of RBCT Autocad ids.</returns>
        public static IList<int> GetAllIds(string area)
        {
            // Returns null when the bin is not initialised, and an empty list when no id matches
            // the area.
            if (!isEnabled)
                return null;

            // Keys and Values of a SortedList share indexes, so position i pairs an id with its
            // own area.
            List<int> list = new List<int>();
            for (int i = 0; i < idBin.Count; i++)
            {
                // The match is an exact, case-sensitive string comparison. A null area only
                // matches ids that were added with a null area.
                if (idBin.Values[i] == area)
                    list.Add(idBin.Keys[i]);
            }
            return list;
        }

        /// <summary>
        /// Gets the enclosing boundary that contains all the drawing entities wich ids are keet in the class.
        /// </summary>
        /// <param name="bnd">Result boundary.</param>
        /// <returns>true if not error occurs, false otherwise.</returns>
        public static bool GetBoundary(out SOLRADEX_BOUND bnd)
        {
            // bnd stays null whenever false is returned from this method.
            bnd = null;

            // The cast succeeds because GetAllIds builds its result with ToList.
            List<int> lsIds = (List<int>)GetAllIds();
            // Null here means only that the bin is not initialised. An empty id list still goes on
            // to RbcrSys.Boundary.
            if (lsIds == null)
                return false;

            return RbcrSys.Boundary.GetBoundary(lsIds.ToArray(), out bnd);
        }

        /// <summary>
        /// Gets the enclosing boundary that contains all the drawing entities wich ids are keet in the class in
        /// a especific area.
        /// </summary>
        /// <param name="bnd">Result boundary.</param>
        /// <returns>true if not error occurs, false otherwise.</returns>
        public static bool GetBoundary(string area, out SOLRADEX_BOUND bnd)
        {
            // bnd stays null whenever false is returned from this method.
            bnd = null;

            // The cast succeeds because GetAllIds(area) builds a List<int>.
            List<int> lsIds = (List<int>)GetAllIds(area);
            if (lsIds == null)
                return false;

            // An area with no ids still gets a GetBoundary call, with an empty array.
            return RbcrSys.Boundary.GetBoundary(lsIds.ToArray(), out bnd);
        }

        #region Private helper class that wraps a SortedList. Id's are sortes in this bin.
        /// <summary>
        /// Maps an object type (an enum value) to the ids of that type. Lookups by id scan every
        /// list, so they cost time proportional to the number of tracked ids.
        /// </summary>
        private class KeyedBin
        {
            /* Used to keep all RBCT acad objec */
            private SortedList<object, List<int>> KeyedIds;

            /// <summary>
            /// Each KeyedBin owns its own list. Nothing is shared between the three bins.
            /// </summary>
            internal KeyedBin()
            {
                KeyedIds = new SortedList<object, List<int>>(new KeyComparer());
            }

            /// <summary>
            /// Orders keys by their type first and then by value, so keys of different enum types can be stored together.
            /// </summary>
            private class KeyComparer : IComparer<object>
            {
                public int Compare(object x, object y)
                {
                    int byType = string.CompareOrdinal(x.GetType().AssemblyQualifiedName, y.GetType().AssemblyQualifiedName);
                    return byType != 0 ? byType : Comparer<object>.Default.Compare(x, y);
                }
            }

            /// <summary>
            /// Adds a new acad element to the correct sorted list in case that the element
            /// is already added there it does nothing.
            /// </summary>
            /// <param name="aAcadEl"> Reference object proxy to acad entity </param>
            /// <param name="aSolradexObj"> Reference solradex object type as sorted list key </param>
            /// <returns> <i>true</i> if no error occurs <i>false</i> otherwise </returns>
            internal bool Add(int aAcadEl, object aSolradexObj)
            {
                // The SortedList orders keys by type and then by value, so keys of different enum
                // types can be stored in the same bin.
                try
                {
                    // The list for a type is created on its first id, so a key never exists with a
                    // null list.
                    if (!KeyedIds.ContainsKey(aSolradexObj))
                        KeyedIds.Add(aSolradexObj, new List<int>());

                    List<int> aSolradexIds = KeyedIds[aSolradexObj];

                    // Adding a repeated id does nothing and still returns true.
                    if (!aSolradexIds.Contains(aAcadEl))
                        aSolradexIds.Add(aAcadEl);

                    return true;
                }
                catch
                {
                    RbcrError.Code = ERbcrErrorCode.CanNotAddToBin;
                    return false;
                }
            }

            /// <summary>
            /// This walks every type list, because ids are stored under their type, not as keys.
            /// </summary>
            internal bool Contains(int aAcadEl)
            {
                foreach (List<int> l in KeyedIds.Values)
                {
                    if (l.Contains(aAcadEl))
                        return true;
                }

                return false;
            }

            /// <summary>
            /// Removes a parametrized acad element reference from all elemenst lists. 
            /// If the list is empty the key is removed too.
            /// </summary>
            /// <param name="aAcadEl">Reference object proxy to acad entity.</param>
            /// <returns>  <i>true</i> if no error occurs <i>false</i> otherwise </returns>
            internal bool Remove(int aAcadEl)
            {
                // An id that is not present counts as a success, so calling Remove twice is
                // harmless.
                try
                {
                    object Key;

                    // GetKey returns the first type holding the id, so only that one list is
                    // changed.
                    if (!GetKey(aAcadEl, out Key))
                        return true;

                    List<int> l = KeyedIds[Key];

                    if (!l.Remove(aAcadEl))
                        return false;

                    // An empty list is dropped together with its key, so Contains and GetKey never
                    // scan empty lists.
                    if (l.Count == 0)
                        return KeyedIds.Remove(Key);

                    return true;
                }
                catch
                {
                    // Exceptions here are reported as success, so remove's ok flag is not affected
                    // by them.
                    return true;
                }
            }

            /// <summary>
            /// Gets the key coresponding to a parametrized acad id, if any it's found,
            /// false otherwise
            /// </summary>
            /// <param name="aAcadEl"> Acad id to look up</param>
            /// <param name="aSolradexKeyReturn"> Key to return if any found.</param>
            /// <returns>true if no error occurs false otherwise</returns>
            internal bool GetKey(int aAcadEl, out object aSolradexKeyReturn)
            {
                // aSolradexKeyReturn is null whenever false is returned.
                aSolradexKeyReturn = null;

                foreach (object key in KeyedIds.Keys)
                {
                    // Keys are visited in sorted order, so an id filed under two types would be
                    // reported under the lower one.
                    if (KeyedIds[key].Contains(aAcadEl))
                    {
                        aSolradexKeyReturn = key;
                        return true;
                    }
                }

                return false;
            }
        }
        #endregion
    }
}
