/*
 * Creates reinforcement parameter elements through a COM edit service taken from the host project,
 * fills them with beam or column table rows, and attaches them to members and groups. Editing
 * follows one pattern: ask the service for a fresh element or group editor, set an id or create a
 * new element, open it, write named attributes through the data and attribute interfaces, then
 * close it and let ReleaseEditors drop every COM reference. The editor, data and attribute fields
 * are scratch state that each call overwrites, so calls must not interleave. WriteTableData opens
 * the editor, and WriteBeamTable or WriteColumnTable fill and close it. Name lookups walk the
 * elements with an iterator, and the unique-name helpers repeat that scan for each candidate name.
 */
using Rcad.Common;
using Rcad.Common.Reinforcement;
using RBCTCOMSERVERLib;
using System;
using System.Runtime.InteropServices;
using System.Collections;

namespace ReinforcementTables
{
    /// <summary>
    /// Wraps the IRbcrElEditService to create and edit reinforcement parameter elements and their groups.
    /// </summary>
    internal class ReinforcementElementManager
    {
        /// <summary>
        /// - Fields
        /// </summary>
        private RCADSystem system;
        /// <summary>
        /// Obtained once in the constructor and reused by every operation; the methods that use it
        /// throw the localized element-edit error when it is null.
        /// </summary>
        private IRbcrElEditService editService;
        /// <summary>
        /// Holds the element editor only between its creation and the next ReleaseEditors call,
        /// which nulls it again.
        /// </summary>
        private IRbcrElEditor elementEditor;
        private IRbcrElGroupEditor groupEditor;
        /// <summary>
        /// data and attribute are handed out by whichever editor is open; ReleaseEditors drops them
        /// before closing the editors themselves.
        /// </summary>
        private IRbcrData data;
        private IRbcrAttribute attribute;

        /// <summary>
        /// - Constructors
        /// </summary>
        internal ReinforcementElementManager(RCADSystem sys)
        {
            // The edit service is reached by casting the host's RCAD object to IRbctRcad, so the
            // constructor throws if that object does not expose the interface.
            system = sys;

            // get the object which manages all the Reinforcement elements in the current project
            editService = ((IRbctRcad)system.ObjRcad).GetReinforcementElEditService();
        }

        /// <summary>
        /// - Private methods
        /// </summary>
        private void ReleaseEditors()
        {
            // Clears all four editing fields so the next operation starts from nothing; with no
            // editor open it only nulls the fields.
            attribute = null;
            data = null;

            // close the group editor
            if (groupEditor != null)
            {
                groupEditor.Close();
                // ReleaseComObject lowers the wrapper's reference count so the COM editor is freed
                // now rather than at garbage collection.
                Marshal.ReleaseComObject(groupEditor);
            }
            groupEditor = null;

            // close the items editor
            if (elementEditor != null)
            {
                elementEditor.Close();
                Marshal.ReleaseComObject(elementEditor);
            }
            elementEditor = null;
        }

        /// <summary>
        /// - Internal methods
        /// </summary>
        internal bool ElementNameExists(string name)
        {
            // A missing service throws, but an iterator that cannot be created gives false, so a
            // failed scan reads as "name not taken".
            if (editService == null)
            {
                throw new Exception(RCADTXT.ErrorPrefix() + RCADTXT.ElementEditError());
            }

            // loop all the elements
            IRbctIterator iterator;
            try
            {
                iterator = editService.CreateElementIterator();
            } catch
            {
                return false;
            }

            if (iterator == null)
            {
                return false;
            }

            iterator.Reset();
            bool ret = false;
            // IsEnd returns 1 at the end of the sequence; any other value keeps the loop going.
            while (iterator.IsEnd() != 1)
            {
                int id = iterator.Get();

                // item editor
                elementEditor = editService.CreateElementEditor(ERbcrElEditorType.RBCR_REBAR_PARAMETER);
                // A new editor is made for each element id and opened with no edit mode, only to
                // read the element's name.
                elementEditor.SetId(id);
                elementEditor.Open((int)RBCR_EDIT_OPEN_MODE.RBCR_EDIT_OPEN_MODE_NONE);

                data = elementEditor.GetData();
                attribute = data.GetAttribute("RBCR_GENERAL", -1);
                // The stored name is trimmed and both sides are upper-cased, so a stored "Beam 1 "
                // matches "BEAM 1"; the search name itself is not trimmed.
                string elementName = attribute.GetStringValue("RBCR_PAR_NAME", -1).Trim();
                ret = elementName.ToUpper() == name.ToUpper();
                elementEditor.Close();
                // The editor is released before the loop either stops or advances, so none is held
                // from one element to the next.
                ReleaseEditors();

                if (ret)
                {
                    break;
                }

                iterator.Next();
            }

            Marshal.ReleaseComObject(iterator);
            iterator = null;
            return ret;
        }
        /// <summary>
        /// Creates an element with a multiplier of 1.
        /// </summary>
        internal int CreateNamedElement(string name)
        {
            return CreateElementWithMultiplier(name, 1);
        }
        /// <summary>
        /// Returns the id that Create reports, then writes the trimmed name and the multiplier into
        /// the RBCR_GENERAL attribute in insert mode. Any failure, the missing-service check
        /// included, is rethrown as the element-edit error with the original exception inside.
        /// </summary>
        internal int CreateElementWithMultiplier(string name, int multiplier)
        {
            try
            {
                if (editService == null)
                {
                    throw new Exception(RCADTXT.ErrorPrefix() + RCADTXT.ElementEditError());
                }

                // create a new parameter element
                elementEditor = editService.CreateElementEditor(ERbcrElEditorType.RBCR_REBAR_PARAMETER);
                // The id is taken from Create before the element is opened and filled.
                int ret = elementEditor.Create();

                // open it
                elementEditor.Open((int)RBCR_EDIT_OPEN_MODE.RBCR_EDIT_OPEN_MODE_INSERT_MODE);

                // set the attributes
                data = elementEditor.GetData();
                attribute = data.GetAttribute("RBCR_GENERAL", -1);
                // Index -1 is passed for single-valued parameters throughout this class; list
                // parameters use 0-based positions.
                attribute.SetStringValue("RBCR_PAR_NAME", name.Trim(), -1);
                attribute.SetLongValue("RBCR_PAR_MULTIPLIER", multiplier, -1);

                // close the items editor
                elementEditor.Close();
                ReleaseEditors();

                return ret;
            }
            catch (Exception ex)
            {
                throw new Exception(RCADTXT.ErrorPrefix() + RCADTXT.ElementEditError(), ex);
            }
        }
        /// <summary>
        /// Expects a SortedList whose "TYPE" key holds an ERnfTable and whose "ADD_DATA" key holds
        /// the matching row array. A null list or a missing key throws before any editor is
        /// created. The element is opened in insert mode here, and the table writer closes it.
        /// </summary>
        internal void WriteTableData(int elementId, SortedList tableData)
        {
            if (tableData == null)
            {
                throw new Exception(RCADTXT.ErrorPrefix() + RCADTXT.ElementEditError());
            }
            if (!tableData.ContainsKey("TYPE"))
            {
                throw new Exception(RCADTXT.ErrorPrefix() + RCADTXT.ElementEditError());
            }
            if (!tableData.ContainsKey("ADD_DATA"))
            {
                throw new Exception(RCADTXT.ErrorPrefix() + RCADTXT.ElementEditError());
            }

            if (editService == null)
            {
                throw new Exception(RCADTXT.ErrorPrefix() + RCADTXT.ElementEditError());
            }

            elementEditor = editService.CreateElementEditor(ERbcrElEditorType.RBCR_REBAR_PARAMETER);
            elementEditor.SetId(elementId);

            // open the object
            elementEditor.Open((int)RBCR_EDIT_OPEN_MODE.RBCR_EDIT_OPEN_MODE_INSERT_MODE);

            // The ADD_DATA cast must fit the TYPE: beam rows for BEAM, column rows for COLUMN.
            // Only those two table types are written.
            ERnfTable type = (ERnfTable)tableData["TYPE"];
            switch (type)
            {
                case ERnfTable.BEAM:
                    WriteBeamTable((sRnfTableBeamPar[])tableData["ADD_DATA"]);
                    break;
                case ERnfTable.COLUMN:
                    WriteColumnTable((sRnfTableColumnPar[])tableData["ADD_DATA"]);
                    break;
                default:
                    break;
            }
        }
        private void WriteBeamTable(sRnfTableBeamPar[] rows)
        {
            if (rows == null)
            {
                return;
            }

            data = elementEditor.GetData();
            // The beam attribute count is set to the row count first, and each row then fills the
            // instance at its 0-based index.
            data.SetAttributeNumber("RBCR_ATT_BEAM", (short)rows.Length);

            for (int i = 0; i < rows.Length; ++i)
            {
                attribute = data.GetAttribute("RBCR_ATT_BEAM", (short)i);
                attribute.SetStringValue("RBCR_PAR_NAME", rows[i].Name, -1);
                attribute.SetLongValue("RBCR_PAR_MULTIPLIER", rows[i].Quantity, -1);

                // section Height and Width
                if (rows[i].SectionHeight > -1.0d)
                {
                    // A section dimension of -1 or less means "not given" and leaves the parameter
                    // unset. Given values pass through system.Pref.Convert before they are stored.
                    attribute.SetDoubleValue("RBCR_PAR_SECTION_HEIGHT", system.Pref.Convert(rows[i].SectionHeight), -1);
                }
                if (rows[i].SectionWidth > -1.0d)
                {
                    attribute.SetDoubleValue("RBCR_PAR_SECTION_WIDTH", system.Pref.Convert(rows[i].SectionWidth), -1);
                }

                // bars
                int length = 0;
                // Only positive bar ids are counted. That compacted count sizes the id, type and
                // continuity lists together.
                if (rows[i].BarId != null)
                {
                    for (int j = 0; j < rows[i].BarId.Length; ++j)
                    {
                        if (rows[i].BarId[j] > 0)
                        {
                            ++length;
                        }
                    }
                }

                attribute.SetParamNum("RBCR_PAR_BAR_ID", length);
                attribute.SetParamNum("RBCR_PAR_BAR_TYPE", length);
                attribute.SetParamNum("RBCR_PAR_BAR_ISCONTINOUS", length);

                if (length > 0)
                {
                    // j1 walks the source arrays and j2 the compacted lists. For example, BarId
                    // {5, 0, 7} gives length 2: 5 is written at 0 and 7 at 1, with BarType[0] and
                    // BarType[2] beside them. BarType and BarContinuous are read at the source
                    // index, so they must be at least as long as BarId.
                    int j1 = 0;
                    int j2 = 0;
                    for (; j1 < rows[i].BarId.Length; ++j1)
                    {
                        if (rows[i].BarId[j1] > 0)
                        {
                            attribute.SetObjectIdValue("RBCR_PAR_BAR_ID", rows[i].BarId[j1], j2);
                            attribute.SetLongValue("RBCR_PAR_BAR_TYPE", rows[i].BarType[j1], j2);
                            // Continuity is stored as a long: 1 for true, 0 for false.
                            attribute.SetLongValue("RBCR_PAR_BAR_ISCONTINOUS", (rows[i].BarContinuous[j1] ? 1 : 0), j2);
                            ++j2;
                        }
                    }
                }

                // stirrups
                length = 0;
                // Stirrups are compacted the same way. StirType is read at the source index, so it
                // must be at least as long as StirId.
                if (rows[i].StirId != null)
                {
                    for (int j = 0; j < rows[i].StirId.Length; ++j)
                    {
                        if (rows[i].StirId[j] > 0)
                        {
                            ++length;
                        }
                    }
                }

                attribute.SetParamNum("RBCR_PAR_STIRRUP_ID", length);
                attribute.SetParamNum("RBCR_PAR_STIRRUP_TYPE", length);

                if (length > 0)
                {
                    int j1 = 0;
                    int j2 = 0;
                    for (; j1 < rows[i].StirId.Length; ++j1)
                    {
                        if (rows[i].StirId[j1] > 0)
                        {
                            attribute.SetObjectIdValue("RBCR_PAR_STIRRUP_ID", rows[i].StirId[j1], j2);
                            attribute.SetLongValue("RBCR_PAR_STIRRUP_TYPE", rows[i].StirType[j1], j2);
                            ++j2;
                        }
                    }
                }

                // spacing
                if (rows[i].StirSpacing != null)
                {
                    // Every spacing is written, zeros included. Counts are written only when
                    // spacings exist, and each list is sized by its own array length.
                    attribute.SetParamNum("RBCR_PAR_STIRRUP_SPACE", rows[i].StirSpacing.Length);
                    for (int j = 0; j < rows[i].StirSpacing.Length; ++j)
                    {
                        attribute.SetDoubleValue("RBCR_PAR_STIRRUP_SPACE", system.Pref.Convert(rows[i].StirSpacing[j]), j);
                    }

                    if (rows[i].SpacingNum != null)
                    {
                        attribute.SetParamNum("RBCR_PAR_COUNT", rows[i].SpacingNum.Length);
                        for (int j = 0; j < rows[i].SpacingNum.Length; ++j)
                        {
                            attribute.SetLongValue("RBCR_PAR_COUNT", rows[i].SpacingNum[j], j);
                        }
                    }
                }

                // Remarks are written for every row, with no check on their content.
                attribute.SetStringValue("RBCR_PAR_COMMENT", rows[i].Remarks, -1);
            }

            // close the items editor and release the related interfaces, too
            elementEditor.Close();
            ReleaseEditors();
        }
        /// <summary>
        /// Writes one RBCR_ATT_COLUMN instance per row. Unlike the beam writer, it writes bar and
        /// stirrup ids exactly as given with no filtering, and it writes no bar types or
        /// continuity. BarId, StirId and StirType must be non-null.
        /// </summary>
        private void WriteColumnTable(sRnfTableColumnPar[] rows)
        {
            if (rows == null)
            {
                return;
            }

            data = elementEditor.GetData();
            data.SetAttributeNumber("RBCR_ATT_COLUMN", (short)rows.Length);

            for (int i = 0; i < rows.Length; ++i)
            {
                attribute = data.GetAttribute("RBCR_ATT_COLUMN", (short)i);
                attribute.SetStringValue("RBCR_PAR_NAME", rows[i].Name, -1);
                attribute.SetLongValue("RBCR_PAR_MULTIPLIER", rows[i].Quantity, -1);

                // level
                attribute.SetStringValue("RBCR_PAR_LAYER_NAME", rows[i].LayerNameBottom, ((int)RBCR_COLUMN_END_POINTS.RBCR_COLUMN_START_PT));
                // Layer name, level and offset are each two-slot parameters indexed by column end:
                // bottom values go to the start point and top values to the end point. Lengths
                // pass through system.Pref.Convert; layer names do not.
                attribute.SetDoubleValue("RBCR_PAR_LEVEL", system.Pref.Convert(rows[i].LevelBottom), ((int)RBCR_COLUMN_END_POINTS.RBCR_COLUMN_START_PT));
                attribute.SetDoubleValue("RBCR_PAR_OFFSET", system.Pref.Convert(rows[i].LevelBottomOffset), ((int)RBCR_COLUMN_END_POINTS.RBCR_COLUMN_START_PT));
                attribute.SetStringValue("RBCR_PAR_LAYER_NAME", rows[i].LayerNameTop, ((int)RBCR_COLUMN_END_POINTS.RBCR_COLUMN_END_PT));
                attribute.SetDoubleValue("RBCR_PAR_LEVEL", system.Pref.Convert(rows[i].LevelTop), ((int)RBCR_COLUMN_END_POINTS.RBCR_COLUMN_END_PT));
                attribute.SetDoubleValue("RBCR_PAR_OFFSET", system.Pref.Convert(rows[i].LevelTopOffset), ((int)RBCR_COLUMN_END_POINTS.RBCR_COLUMN_END_PT));

                // height
                attribute.SetDoubleValue("RBCR_PAR_LENGTH", system.Pref.Convert(rows[i].ColumnHeight), -1);

                // section Height, Width and Diameter
                if (rows[i].SectionHeight > -1.0d)
                {
                    attribute.SetDoubleValue("RBCR_PAR_SECTION_HEIGHT", system.Pref.Convert(rows[i].SectionHeight), -1);
                }
                if (rows[i].SectionWidth > -1.0d)
                {
                    attribute.SetDoubleValue("RBCR_PAR_SECTION_WIDTH", system.Pref.Convert(rows[i].SectionWidth), -1);
                }
                // The diameter follows the same -1 "not given" rule as height and width.
                if (rows[i].SectionDiameter > -1.0d)
                {
                    attribute.SetDoubleValue("RBCR_PAR_SECTION_DIAM", system.Pref.Convert(rows[i].SectionDiameter), -1);
                }

                // bar id's
                attribute.SetParamNum("RBCR_PAR_BAR_ID", rows[i].BarId.Length);
                // Every id is written at its own index, zeros included.
                for (int j = 0; j < rows[i].BarId.Length; ++j)
                {
                    attribute.SetObjectIdValue("RBCR_PAR_BAR_ID", rows[i].BarId[j], j);
                }

                // stirrup id's
                attribute.SetParamNum("RBCR_PAR_STIRRUP_ID", rows[i].StirId.Length);
                for (int j = 0; j < rows[i].StirId.Length; ++j)
                {
                    attribute.SetObjectIdValue("RBCR_PAR_STIRRUP_ID", rows[i].StirId[j], j);
                }
                
                // stirrup types
                attribute.SetParamNum("RBCR_PAR_STIRRUP_TYPE", rows[i].StirType.Length);
                // The stirrup type list is sized by StirType's own length, independent of StirId.
                for (int j = 0; j < rows[i].StirType.Length; ++j)
                {
                    attribute.SetLongValue("RBCR_PAR_STIRRUP_TYPE", rows[i].StirType[j], j);
                }

                // spacing
                if (rows[i].StirSpacing != null)
                {
                    attribute.SetParamNum("RBCR_PAR_STIRRUP_SPACE", rows[i].StirSpacing.Length);
                    for (int j = 0; j < rows[i].StirSpacing.Length; ++j)
                    {
                        attribute.SetDoubleValue("RBCR_PAR_STIRRUP_SPACE", system.Pref.Convert(rows[i].StirSpacing[j]), j);
                    }
                }

                // spacing counts
                if (rows[i].SpacingNum != null)
                {
                    // Unlike the beam writer, counts are written whenever they are present, even
                    // with no spacings.
                    attribute.SetParamNum("RBCR_PAR_COUNT", rows[i].SpacingNum.Length);
                    for (int j = 0; j < rows[i].SpacingNum.Length; ++j)
                    {
                        attribute.SetLongValue("RBCR_PAR_COUNT", rows[i].SpacingNum[j], j);
                    }
                }
            }

            // close the items editor and release the related interfaces, too
            elementEditor.Close();
            ReleaseEditors();
        }
        /// <summary>
        /// Each member id is narrowed from long to int. Any id the editor rejects is skipped
        /// silently, so the call completes even if nothing is added. memberIds must be non-null.
        /// </summary>
        internal void AddMembers(int elementId, long[] memberIds)
        {
            if (editService == null)
            {
                throw new Exception(RCADTXT.ErrorPrefix() + RCADTXT.ElementEditError());
            }

            elementEditor = editService.CreateElementEditor(ERbcrElEditorType.RBCR_REBAR_PARAMETER);

            // set the element id
            elementEditor.SetId(elementId);

            // open the element
            elementEditor.Open((int)RBCR_EDIT_OPEN_MODE.RBCR_EDIT_OPEN_MODE_INSERT_MODE);

            // add the ids in the object id array
            for (int i = 0; i < memberIds.Length; ++i)
            {
                try
                {
                    elementEditor.AddMember((int)memberIds[i]);
                }
                catch
                {
                }
            }

            // close the item
            elementEditor.Close();

            ReleaseEditors();
        }
        internal int AddElementsToActiveGroup(int[] elementIds)
        {
            return AddElementsToGroup(elementIds, 0);
        }
        /// <summary>
        /// Appends hard-pointer entries for the element ids to a group and returns the group id it
        /// used. A groupId of 0 means the active group, which is how AddElementsToActiveGroup calls
        /// it; the resolved id tells the caller which group that was.
        /// </summary>
        internal int AddElementsToGroup(int[] elementIds, int groupId)
        {
            if (editService == null)
            {
                throw new Exception(RCADTXT.ErrorPrefix() + RCADTXT.ElementEditError());
            }

            groupEditor = editService.CreateGroupEditor(ERbcrElEditorType.RBCR_REBAR_PARAMETER);
            if (groupEditor == null)
            {
                throw new Exception(RCADTXT.ErrorPrefix() + RCADTXT.GroupEditorError());
            }

            if (groupId == 0)
            {
                // get the active group
                groupId = editService.GetActiveGroup();
            }

            groupEditor.SetId(groupId);

            // open the element
            groupEditor.Open((int)RBCR_EDIT_OPEN_MODE.RBCR_EDIT_OPEN_MODE_INSERT_MODE);

            // set the attributes
            data = groupEditor.GetData();

            // incoming ids
            if (elementIds != null)
            {
                // hard pointer attribute
                int num = data.GetAttributeNumber("RBCR_ATT_ELEMENT");
                // Existing entries are kept: the count grows by the number of ids, and the new
                // entries fill the indices from the old count upward. For example, 3 entries plus
                // 2 ids gives 5 entries, written at 3 and 4. A null id array opens and closes the
                // group with no change.
                data.SetAttributeNumber("RBCR_ATT_ELEMENT", (short)(num + elementIds.Length));
                for (int i = 0; i < elementIds.Length; ++i)
                {
                    attribute = data.GetAttribute("RBCR_ATT_ELEMENT", (short)num);
                    attribute.SetObjectIdValue("RBCR_PAR_HARDPOINTER_LONG", elementIds[i], -1);
                    ++num;
                }
            }

            // close the group editor
            groupEditor.Close();

            ReleaseEditors();

            return groupId;
        }
        /// <summary>
        /// Tries the name as given, then " - 1", " - 2" and so on appended, until ElementNameExists
        /// finds no match. With "Wall" and "Wall - 1" taken, it returns "Wall - 2". Each try
        /// rescans every element, and the comparison ignores case.
        /// </summary>
        internal string UniqueElementName(string name)
        {
            string s = name;
            int j = 1;
            while (ElementNameExists(s))
            {
                s = name + " - " + j.ToString();
                ++j;
            }
            return s;
        }
        /// <summary>
        /// Starts with "name (suffix)", then tries "name (suffix.1)", "name (suffix.2)" and so on,
        /// keeping the number inside the parentheses.
        /// </summary>
        internal string UniqueElementNameWithSuffix(string name, string suffix)
        {
            string s = name + " (" + suffix + ")";
            int j = 1;
            while (ElementNameExists(s))
            {
                s = name + " (" + suffix + "." + j.ToString() + ")";
                ++j;
            }
            return s;
        }
    }

}
