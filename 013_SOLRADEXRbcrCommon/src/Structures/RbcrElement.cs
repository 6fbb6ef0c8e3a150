/*
 * Keeps an element's name and copy count locally and mirrors them into the host's element service
 * through silent editors. Create opens a new element, writes its trimmed name and copy count, then
 * adds the new element's id as a reference object in the active group through a group editor.
 * Public AddObjects and AddTableData call Create first when Id is 0, then open an element editor
 * on Id to add members or table attributes. The open editors live in GroupEdt and ElementEdt, and
 * the success, failure and catch paths of the writing methods end in FinalizeEditors. Errors are
 * reported by returning false and setting the shared RbcrError.Code; only the constructors throw.
 */
using System;
using Autodesk.SOLRADEX.Reinforcement;
using SOLRADEX.RbcrCommon.Main;
using System.Reflection;
using SOLRADEX.RbcrCommon.Structures;
using Autodesk.SOLRADEX.Common;
using Autodesk.SOLRADEX.Steel;
using System.Xml.Serialization;
using System.IO;
using Autodesk.SOLRADEX.Root;

namespace SOLRADEX.RbcrCommon.Structures
{
    /// <summary>
    /// RCAD element
    /// </summary>
    public class RbcrElement : RbcrBaseEntity
    {
        #region private members
        /// <summary>
        /// Backing field for Name, set by Initialize and by the Name setter; it keeps any
        /// surrounding spaces, which are trimmed only when Create writes the name to the host.
        /// </summary>
        private string NameObj;
        /// <summary>
        /// Backing field for Count, written to the host as ELEMENTCOPIES; Initialize requires at
        /// least 1, but the setter accepts any value, so Create checks it again.
        /// </summary>
        private int CountObj;
        /// <summary>
        /// Group editor that is open only while the private AddObjects runs; FinalizeEditors closes
        /// it and sets it back to null.
        /// </summary>
        private IRbcrDotElGroupEditor GroupEdt;
        /// <summary>
        /// Element editor shared by Create, InitializeEditor, both table writers and the public
        /// AddObjects; a nested call would overwrite it, so each method closes it before handing
        /// over to the next.
        /// </summary>
        private IRbcrDotElEditor ElementEdt;
        #endregion
        /// <summary>
        /// Constructor for a new element.
        /// </summary>
        /// <param name="name"></param>
        /// <param name="count"></param>
        public RbcrElement(string name, int count)
        {
            // Initialize signals bad input through RbcrError.Code, and the constructor turns that
            // into an RbcrException; nothing is written to the host until Create runs.
            if (false == Initialize(name, count))
                throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrError.Code.ToString(), RbcrError.Code);
        }
        /// <summary>
        /// Constructor for an new element.
        /// </summary>
        /// <param name="name"></param>
        public RbcrElement(string name) : this(name, 1) { }
        
        #region private methods
        /// <summary>
        /// Init properties.
        /// </summary>
        /// <param name="name"></param>
        /// <param name="count"></param>
        /// <returns></returns>
        private bool Initialize(string name, int count)
        {
            // A null name gives ParameterNull, while an empty name or a count below 1 gives
            // ParameterZero: ("", 1) and ("A", 0) both fail. A blank name such as " " passes here
            // and is only rejected by the trimmed check in Create.
            if (name == null)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            if (name.Length < 1 || count < 1)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterZero;
                return false;
            }
            try
            {
                NameObj = name;
                CountObj = count;
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
        /// <summary>
        /// Add single object to element in RCAD.
        /// </summary>
        /// <param name="id"></param>
        /// <param name="checkId"></param>
        /// <returns></returns>
        private bool AddObject(int id, ref int checkId)
        {
            // Wraps the single id in a one-element array so it follows the same group-append path;
            // checkId passes through by reference, so the caller learns which group was used.
            int[] ids = new int[1];
            ids[0] = id;
            return AddObjects(ids, ref checkId);
        }
        /// <summary>
        /// Add objects to the group in RCAD.
        /// </summary>
        /// <param name="ids"></param>
        /// <param name="checkId"></param>
        /// <returns></returns>
        private bool AddObjects(int[] ids, ref int checkId)
        {
            if (ids == null)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            try
            {
                if (false == CheckService())
                    return false;
                // The editor is stored in the field rather than a local so that FinalizeEditors
                // can close it on every exit.
                GroupEdt = RbcrSys.RbcrServiceElement.CreateGroupEditor(eRBCR_ELEDITOR.SILENT);
                if (GroupEdt == null)
                {
                    RbcrError.Code = ERbcrErrorCode.CanNotCreateEditor;
                    return false;
                }
                // A checkId of 0 means "use the active group"; the resolved id is written back
                // through the ref parameter.
                if (checkId == 0)
                    checkId = RbcrSys.RbcrServiceElement.GetActiveGroup();
                GroupEdt.SetId(checkId);

                if (false == GroupEdt.Open(true))
                {
                    FinalizeEditors();
                    return false;
                }

                IRbcrDotData edData = GroupEdt.GetData();
                // Appends instead of replacing: it reads the current reference count, grows it by
                // ids.Length, and fills the new slots from index num upward. Example: a group with
                // 3 references and 2 new ids is resized to 5, and the ids go to indexes 3 and 4.
                int num = edData.GetAttributeNumber(eRBCR_ATT.GROUPREFERENCEOBJECT);
                if (false == edData.SetAttributeNumber(eRBCR_ATT.GROUPREFERENCEOBJECT, num + ids.Length))
                {
                    FinalizeEditors();
                    return false;
                }

                bool bres = true;
                IRbcrDotAttribute attr;
                for(int i = 0; i < ids.Length; i++)
                {
                    attr = edData.GetAttribute(eRBCR_ATT.GROUPREFERENCEOBJECT, num++);
                    // Each id is attempted even if an earlier one failed; the combined result is
                    // false if any setter returned false.
                    bres &= attr.SetObjectIdValue(eRBCR_PAR.PARAM_INTEGER, ids[i]);
                }
                FinalizeEditors();
                return bres;
            }
            catch (Exception)
            {
                FinalizeEditors();
                return false;
            }
        }
        /// <summary>
        /// Initialize elemnt editor
        /// </summary>
        /// <param name="draft"></param>
        /// <returns></returns>
        private bool InitializeEditor(bool draft)
        {
            // Opens this element, by Id, in a fresh element editor and returns the result of Open.
            // On failure ElementEdt may still hold an editor, so callers must call FinalizeEditors
            // themselves. A null editor returns false without setting an error code.
            try
            {
                if (false == CheckService())
                    return false;
                ElementEdt = RbcrSys.RbcrServiceElement.CreateElementEditor(eRBCR_ELEDITOR.SILENT);
                if (ElementEdt == null)
                    return false;
                ElementEdt.SetId(Id);
                return ElementEdt.Open(draft);
            }
            catch (Exception)
            {
                RbcrError.Code = ERbcrErrorCode.CanNotOpenObject;
                return false;
            }
        }
        /// <summary>
        /// Tests service.
        /// </summary>
        /// <returns></returns>
        private static bool CheckService()
        {
            // Static so that IsCreated can use it too; every host call in this class is guarded by
            // it or by a caller that checked it.
            if (RbcrSys.RbcrServiceElement == null)
            {
                RbcrError.Code = ERbcrErrorCode.EditorIsNull;
                return false;
            }
            return true;
        }
        /// <summary>
        /// Write beam table data to the element.
        /// </summary>
        /// <param name="tabdata"></param>
        /// <returns></returns>
        private bool AddTableData(RbcrRnfTableDataBeam[] tabdata)
        {
            if (tabdata == null)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            try
            {
                if (false == InitializeEditor(true))
                {
                    FinalizeEditors();
                    return false;
                }
                IRbcrDotData edData = ElementEdt.GetData();
                // The attribute list is sized to the whole array, null entries included, and
                // attribute i corresponds to tabdata[i]; null entries leave their slot unwritten.
                bool bres = edData.SetAttributeNumber(eRBCR_ATT.BARTABLEDATA, tabdata.Length);
                IRbcrDotAttribute attr;
                for (int i = 0; i < tabdata.Length; i++)
                {
                    if (tabdata[i] != null)
                    {
                        attr = edData.GetAttribute(eRBCR_ATT.BARTABLEDATA, i);
                        bres &= attr.SetStringValue(eRBCR_PAR.TABLEDATAMARKNAME, tabdata[i].Name);
                        bres &= attr.SetLongValue(eRBCR_PAR.TABLEDATAQUANTITYNAME, tabdata[i].Quantity);
                        // Values of -1 or below mean "not given" and are skipped, so 0 is still
                        // written; a SectionHeight of -1 leaves the parameter untouched.
                        if(tabdata[i].SectionHeight > -1)
                            bres &= attr.SetDoubleValue(eRBCR_PAR.TABLEDATASECTIONHEIGHT, tabdata[i].SectionHeight);
                        if (tabdata[i].SectionWidth > -1)
                            bres &= attr.SetDoubleValue(eRBCR_PAR.TABLEDATASECTIONWIDTH, tabdata[i].SectionWidth);
                        // Counts only positive bar ids, because zero or negative ids are not
                        // written. Example: BarId {12, 0, 15} gives refcount 2.
                        int refcount = 0;
                        if(tabdata[i].BarId != null)
                        {
                            for (int k = 0; k < tabdata[i].BarId.Length; k++)
                                refcount += (tabdata[i].BarId[k] > 0) ? 1 : 0;
                        }
                        if(refcount > 0)
                        {
                            // The three bar parameters are parallel lists, so all three are sized
                            // to the same count of valid ids.
                            bres &= attr.SetParamNum(eRBCR_PAR.TABLEDATABARREFERENCENUMBER, refcount);
                            bres &= attr.SetParamNum(eRBCR_PAR.TABLEDATABARTYPE, refcount);
                            bres &= attr.SetParamNum(eRBCR_PAR.TABLEDATABARCONTINUOUS, refcount);
                            // k walks the source arrays and t the packed destination slots. With
                            // BarId {12, 0, 15}, k=0 goes to t=0 and k=2 goes to t=1. BarType and
                            // BarContinuous are read at k, so they must be at least as long as
                            // BarId, otherwise the exception ends in the catch and the method
                            // returns false.
                            for (int k = 0, t = 0; k < tabdata[i].BarId.Length; k++)
                            {
                                if (tabdata[i].BarId[k] > 0)
                                {
                                    bres &= attr.SetObjectIdValue(eRBCR_PAR.TABLEDATABARREFERENCENUMBER, tabdata[i].BarId[k], t);
                                    bres &= attr.SetLongValue(eRBCR_PAR.TABLEDATABARTYPE, tabdata[i].BarType[k], t);
                                    bres &= attr.SetLongValue(eRBCR_PAR.TABLEDATABARCONTINUOUS, tabdata[i].BarContinuous[k] ? 1 : 0, t);
                                    ++t;
                                }
                            }
                        }
                        // The counter is reset so that stirrups are counted and packed in the same
                        // way as bars, with StirType read in parallel with StirId.
                        refcount = 0;
                        if(tabdata[i].StirId != null)
                        {
                            for (int k = 0; k < tabdata[i].StirId.Length; k++)
                                refcount += (tabdata[i].StirId[k] > 0) ? 1 : 0;
                        } 
                        if (refcount > 0)
                        {
                            bres &= attr.SetParamNum(eRBCR_PAR.TABLEDATASTIRRUPREFERENCENUMBER, refcount );
                            bres &= attr.SetParamNum(eRBCR_PAR.TABLEDATASTIRRRUPTYPE, refcount);
                            for (int k = 0, t = 0; k < tabdata[i].StirId.Length; k++)
                            {
                                if (tabdata[i].StirId[k] > 0)
                                {
                                    bres &= attr.SetObjectIdValue(eRBCR_PAR.TABLEDATASTIRRUPREFERENCENUMBER, tabdata[i].StirId[k], t);
                                    bres &= attr.SetLongValue(eRBCR_PAR.TABLEDATASTIRRRUPTYPE, tabdata[i].StirType[k], t);
                                    ++t;
                                }
                            }
                        }
                        // A non-null StirSpacing also causes SpacingNum to be read, so SpacingNum
                        // must then be non-null as well; a null value throws and the catch returns
                        // false.
                        if(tabdata[i].StirSpacing != null)
                        {
                            bres &= attr.SetParamNum(eRBCR_PAR.TABLEDATASTIRRRUPDISTANCE, tabdata[i].StirSpacing.Length);
                            for (int k = 0; k < tabdata[i].StirSpacing.Length; k++)
                                attr.SetDoubleValue(eRBCR_PAR.TABLEDATASTIRRRUPDISTANCE, tabdata[i].StirSpacing[k], k);
                            attr.SetParamNum(eRBCR_PAR.TABLEDATAREPEATNUMBER, tabdata[i].SpacingNum.Length);
                            for (int k = 0; k < tabdata[i].SpacingNum.Length; k++)
                                attr.SetLongValue(eRBCR_PAR.TABLEDATAREPEATNUMBER, tabdata[i].SpacingNum[k], k);
                        }
                        attr.SetStringValue(eRBCR_PAR.TABLEDATAREMARKS, tabdata[i].Remarks);
                    }
                }
                FinalizeEditors();
                return true;
            }
            catch (Exception)
            {
                FinalizeEditors();
                return false;
            }
        }
        /// <summary>
        /// Write column table data to the element.
        /// </summary>
        /// <param name="tabdata"></param>
        /// <returns></returns>
        private bool AddTableData(RbcrRnfTableDataColumn[] tabdata)
        {
            if (tabdata == null)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            try
            {
                if (false == InitializeEditor(true))
                {
                    FinalizeEditors();
                    return false;
                }
                IRbcrDotData edData = ElementEdt.GetData();
                // As for beams, the COLUMNTABLEDATA attributes are sized to the array length and
                // index i matches tabdata[i].
                bool bres = edData.SetAttributeNumber(eRBCR_ATT.COLUMNTABLEDATA, tabdata.Length);
                IRbcrDotAttribute attr;
                for (int i = 0; i < tabdata.Length; i++)
                {
                    if (tabdata[i] != null)
                    {
                        attr = edData.GetAttribute(eRBCR_ATT.COLUMNTABLEDATA, i);
                        bres &= attr.SetStringValue(eRBCR_PAR.TABLEDATAMARKNAME, tabdata[i].Name);
                        attr.SetLongValue(eRBCR_PAR.TABLEDATAQUANTITYNAME, tabdata[i].Quantity);
                        attr.SetDoubleValue(eRBCR_PAR.TABLEDATACOLUMNHEIGHT, tabdata[i].ColumnHeight);
                        // The layer name, level and offset parameters hold two entries each: index
                        // 0 for the bottom values and index 1 for the top values.
                        attr.SetStringValue(eRBCR_PAR.TABLEDATALAYERNAME, tabdata[i].LayerNameBottom, 0);
                        attr.SetDoubleValue(eRBCR_PAR.TABLEDATALAYERLEVEL, tabdata[i].LevelBottom, 0);
                        attr.SetDoubleValue(eRBCR_PAR.TABLEDATALAYEROFFSET, tabdata[i].LevelBottomOffset, 0);
                        attr.SetStringValue(eRBCR_PAR.TABLEDATALAYERNAME, tabdata[i].LayerNameTop, 1);
                        attr.SetDoubleValue(eRBCR_PAR.TABLEDATALAYERLEVEL, tabdata[i].LevelTop, 1);
                        attr.SetDoubleValue(eRBCR_PAR.TABLEDATALAYEROFFSET, tabdata[i].LevelTopOffset, 1);
                        // The same "-1 or below means not given" rule as for beams applies, here
                        // also to SectionDiameter.
                        if(tabdata[i].SectionHeight > -1)
                            bres &= attr.SetDoubleValue(eRBCR_PAR.TABLEDATASECTIONHEIGHT, tabdata[i].SectionHeight);
                        if(tabdata[i].SectionWidth > -1)
                            bres &= attr.SetDoubleValue(eRBCR_PAR.TABLEDATASECTIONWIDTH, tabdata[i].SectionWidth);
                        if (tabdata[i].SectionDiameter > -1)
                            bres &= attr.SetDoubleValue(eRBCR_PAR.TABLEDATASECTIONDIAMETER, tabdata[i].SectionDiameter);
                        // Unlike the beam writer, all ids are written at their own index without
                        // dropping non-positive ones. BarId, StirId and StirType must be non-null,
                        // since a null array throws and the method returns false.
                        attr.SetParamNum(eRBCR_PAR.TABLEDATABARREFERENCENUMBER, tabdata[i].BarId.Length);
                        for (int k = 0; k < tabdata[i].BarId.Length; k++)
                            attr.SetObjectIdValue(eRBCR_PAR.TABLEDATABARREFERENCENUMBER, tabdata[i].BarId[k], k);
                        attr.SetParamNum(eRBCR_PAR.TABLEDATASTIRRUPREFERENCENUMBER, tabdata[i].StirId.Length);
                        for (int k = 0; k < tabdata[i].StirId.Length; k++)
                            attr.SetObjectIdValue(eRBCR_PAR.TABLEDATASTIRRUPREFERENCENUMBER, tabdata[i].StirId[k], k);
                        attr.SetParamNum(eRBCR_PAR.TABLEDATASTIRRRUPTYPE, tabdata[i].StirType.Length);
                        for (int k = 0; k < tabdata[i].StirType.Length; k++)
                            attr.SetLongValue(eRBCR_PAR.TABLEDATASTIRRRUPTYPE, tabdata[i].StirType[k], k);
                        // Here StirSpacing and SpacingNum are each optional on their own, whereas
                        // the beam writer ties SpacingNum to StirSpacing.
                        if(tabdata[i].StirSpacing != null)
                        {
                            attr.SetParamNum(eRBCR_PAR.TABLEDATASTIRRRUPDISTANCE, tabdata[i].StirSpacing.Length);
                            for (int k = 0; k < tabdata[i].StirSpacing.Length; k++)
                                attr.SetDoubleValue(eRBCR_PAR.TABLEDATASTIRRRUPDISTANCE, tabdata[i].StirSpacing[k], k);
                        }
                        if(tabdata[i].SpacingNum != null)
                        {
                            attr.SetParamNum(eRBCR_PAR.TABLEDATAREPEATNUMBER, tabdata[i].SpacingNum.Length);
                            for (int k = 0; k < tabdata[i].SpacingNum.Length; k++)
                                attr.SetLongValue(eRBCR_PAR.TABLEDATAREPEATNUMBER, tabdata[i].SpacingNum[k], k);
                        }
                    }
                }
                FinalizeEditors();
                return true;
            }
            catch (Exception)
            {
                FinalizeEditors();
                return false;
            }
        }
        /// <summary>
        /// release resources
        /// </summary>
        private void FinalizeEditors()
        {
            // Closes whichever editors are open and clears both fields; when both are already null
            // it does nothing, so callers can invoke it on any exit without tracking which editor
            // is open.
            if (GroupEdt != null)
                GroupEdt.Close();
            GroupEdt = null;
            if (ElementEdt != null)
                ElementEdt.Close();
            ElementEdt = null;
        }
        #endregion
        #region public methods
        public bool Create()
        {
            if (Name == null)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            // The name check uses the trimmed value, so a name made only of spaces is rejected
            // here with ParameterZeroAll.
            if ("" == Name.Trim() || Count < 1 )
            {
                RbcrError.Code = ERbcrErrorCode.ParameterZeroAll;
                return false;
            }
            // A missing service and an existing element with the same name both end as
            // CanNotCreateObject, which overwrites the EditorIsNull code set by CheckService. If
            // IsCreated returns false because of an error, that does not block creation.
            if (false == CheckService() || IsCreated(Name))
            {
                RbcrError.Code = ERbcrErrorCode.CanNotCreateObject;
                return false;
            }
            try
            {
                ElementEdt = RbcrSys.RbcrServiceElement.CreateElementEditor(eRBCR_ELEDITOR.SILENT);
                // ObjId receives the id returned by the editor's Create before the element is
                // opened for writing.
                ObjId = ElementEdt.Create();
                if (false == ElementEdt.Open(true))
                {
                    FinalizeEditors();
                    return false;
                }
                IRbcrDotData edData = ElementEdt.GetData();
                IRbcrDotAttribute attr = edData.GetAttribute(eRBCR_ATT.ELEMENTATTRIBUTES);
                // The host receives the trimmed name, while the Name property keeps the value as
                // it was given.
                bool bres = attr.SetStringValue(eRBCR_PAR.ELEMENTNAME, Name.Trim());
                bres &= attr.SetLongValue(eRBCR_PAR.ELEMENTCOPIES, Count);
                // The element editor is closed before AddObject runs, because AddObject opens the
                // group editor and FinalizeEditors at its end closes both editors.
                FinalizeEditors();
                // Starting from 0 makes AddObjects add the new element to the active group;
                // rescount afterwards holds that group's id, which is not used further.
                int rescount = 0;
                bres &= AddObject(Id, ref rescount);
                return bres;
            }
            catch (Exception)
            {
                FinalizeEditors();
                RbcrError.Code = ERbcrErrorCode.ObjNotCreated;
                return false;
            }
        }
        /// <summary>
        /// Looks for any element whose trimmed name matches, ignoring case, so " Beam A" matches
        /// "beam a". Elements that fail to open are skipped. A null or blank name, or a missing
        /// service, also returns false, so false does not by itself mean the name is free.
        /// </summary>
        public static bool IsCreated(string name)
        {
            if (name == null)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            name = name.Trim();
            if ("" == name)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterZero;
                return false;
            }
            if (false == CheckService())
                return false;
            IRbctDotIterator iter = RbcrSys.RbcrServiceElement.CreateElementIterator();
            if (iter == null)
                return false;
            iter.Reset();
            while (false == iter.IsEnd())
            {
                // A new editor is created for each element and closed before the comparison, so
                // the early return leaves no editor open; the iterator is disposed on both return
                // paths.
                IRbcrDotElEditor elEd = RbcrSys.RbcrServiceElement.CreateElementEditor(eRBCR_ELEDITOR.SILENT);
                elEd.SetId(iter.Get());
                if (false == elEd.Open(false))
                {
                    if (elEd != null)
                        elEd.Close();
                    iter.Next();
                    continue;
                }
                IRbcrDotData elData = elEd.GetData();
                IRbcrDotAttribute attr = elData.GetAttribute(eRBCR_ATT.ELEMENTATTRIBUTES);
                string elName = attr.GetStringValue(eRBCR_PAR.ELEMENTNAME).Trim();
                if (elEd != null)
                    elEd.Close();
                if (String.Compare(elName, name, true) == 0)
                {
                    ((IDisposable)iter).Dispose();
                    return true;
                }
                iter.Next();
            }
            ((IDisposable)iter).Dispose();
            return false;
        }
        public static string UniqueName(string name)
        {
            // With the default connector, UniqueName("Beam") tries "Beam" first, then "Beam - 1",
            // "Beam - 2" and so on.
            return UniqueName(name, " - ");
        }
        public static string UniqueName(string name, string connector)
        {
            // The connector is passed as subconnector, so the first candidate is the bare name and
            // the connector appears only in front of the counter.
            return UniqueName(name, "", "", "", connector, "");
        }
        public static string UniqueName(string name, string connector, string left, string subname, string subconnector, string right)
        {
            // The first candidate has no counter; the counter starts at 1 and is placed between
            // subconnector and right. If IsCreated returns false because the service is missing,
            // the first candidate is returned unchecked.
            string uname = name + connector + left + subname + right;
            int count = 1;
            while (IsCreated(uname))
            {
                uname = name + connector + left + subname + subconnector + (count++) + right;
            }
            return uname;
        }
        #region objects to the group
        /// <summary>
        /// Adds the ids as members of the element through AddMember, creating the element first if
        /// Id is 0, which also places it in the active group. An exception for a single id is
        /// ignored, so true can be returned even when some ids were not added. A null ids array
        /// throws inside the try and returns false.
        /// </summary>
        public bool AddObjects(int[] ids)
        {
            if (false == CheckService())
                return false;
            // An Id of 0 is treated as "not yet created in the host", so Create runs with the
            // current Name and Count.
            if (Id == 0)
                if (false == Create())
                    return false;
            try
            {
                ElementEdt = RbcrSys.RbcrServiceElement.CreateElementEditor(eRBCR_ELEDITOR.SILENT);
                ElementEdt.SetId(Id);
                if (false == ElementEdt.Open(true))
                {
                    FinalizeEditors();
                    return false;
                }
                for (int i = 0; i < ids.Length; i++)
                {
                    try
                    {
                        ElementEdt.AddMember(ids[i]);
                    }
                    catch (Exception)
                    {
                    }
                }
                FinalizeEditors();
                return true;
            }
            catch (Exception)
            {
                FinalizeEditors();
                return false;
            }
        }
        #endregion
        #region table data
        /// <summary>
        /// Dispatches on the runtime type of the array itself, not on its items. A
        /// RbcrRnfTableData[] that holds beam items matches neither branch and returns false
        /// without an error code, after the element may already have been created.
        /// </summary>
        public bool AddTableData(RbcrRnfTableData[] tabdata)
        {
            if (tabdata == null)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            if (Id == 0)
                if (false == Create())
                    return false;
            if (tabdata is RbcrRnfTableDataBeam[])
                return AddTableData((RbcrRnfTableDataBeam[])tabdata);
            else if (tabdata is RbcrRnfTableDataColumn[])
                return AddTableData((RbcrRnfTableDataColumn[])tabdata);
            return false;
        }
        #endregion 
        #endregion
        #region public properties
        /// <summary>
        /// Element name.
        /// </summary>
        public string Name
        {
            get 
            { 
                return NameObj; 
            }
            // No validation happens here; Create checks the name again before writing it.
            set 
            { 
                NameObj = value;
            }
        }
        /// <summary>
        /// Element pacement count.
        /// </summary>
        public int Count
        {
            get
            {
                return CountObj;
            }
            // Values below 1 are accepted here and rejected later by Create with ParameterZeroAll.
            set
            {
                CountObj = value;
            }
        }
        #endregion
    }
}
