/*
 * Reads and writes the steel model for one processor. It handles id lists and string parameters on
 * connection and component objects, creates and erases objects, and wraps parts and connectors in
 * typed classes. It also fills WinForms combo boxes from family, section, material and
 * plate-thickness sources, and finds the face plane of a part that lies closest to a direction.
 * Every data accessor follows one sequence: create an editor for an object kind, SetId, GetData,
 * fetch an attribute by name or position, then read or write parameters, ending with Close for
 * reads or Accept for writes, then Dispose. The SteelEditor, pData and SteelAttribute fields are
 * shared and overwritten by each call, so these methods must not be nested or interleaved while an
 * editor is open.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml;

using Autodesk.SOLRADEX.Root;
using Autodesk.SOLRADEX.Steel;
using Autodesk.SOLRADEX.Steel.DbObjects;
using SOLRADEX.GardeTro.RBCSGeometry;

namespace SOLRADEX.GardeTro.RBCSParts
{
    /// <summary>
    /// Clase facilitadora para trabajar con las piezas
    /// </summary>
    public partial class RbcsSOLRADEXProcessor
    {
        /// <summary>
        /// Returns the ids stored under the assigned-parts parameter of a connection, in index
        /// order from 0 to GetParamNum minus one; a connection with no entries yields an empty
        /// collection.
        /// </summary>
        internal RbcsCollection<int> GetAssignedParts(int connectionId)
        {
            RbcsCollection<int> parts = new RbcsCollection<int>();
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_CONNECTION, eRBCS_EDITOR.eRBCS_EDIT_STANDARD);
            SteelEditor.SetId(connectionId);
            pData = SteelEditor.GetData();
            SteelAttribute = pData.GetAttribute("RBCS_CONNECTION_A_PARTS", -1);
            int count = SteelAttribute.GetParamNum("RBCS_CONNECTION_P_ASSIGNED");
            for (int i = 0; i < count; i++)
            {
                parts.Add(SteelAttribute.GetObjectIdValue("RBCS_CONNECTION_P_ASSIGNED", i));
            }
            // A read-only pass, so the editor is closed rather than accepted and nothing is
            // written back.
            SteelEditor.Close();
            SteelEditor.Dispose();
            return parts;
        }

        /// <summary>
        /// Writes every id in parts to the assigned-parts parameter of the connection and commits
        /// with Accept. Each id is written with index -1, the same call AssignPart makes for a
        /// single id; an empty collection still opens and accepts the editor without writing.
        /// </summary>
        internal void SetAssignedParts(int connectionId, RbcsCollection<int> parts)
        {
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_CONNECTION, eRBCS_EDITOR.eRBCS_EDIT_STANDARD);
            SteelEditor.SetId(connectionId);
            pData = SteelEditor.GetData();
            SteelAttribute = pData.GetAttribute("RBCS_CONNECTION_A_PARTS", -1);
            for (int i = 0; i < parts.Count; i++)
            {
                SteelAttribute.SetObjectIdValue("RBCS_CONNECTION_P_ASSIGNED", parts[i], -1);
            }
            SteelEditor.Accept();
            SteelEditor.Dispose();
        }

        /// <summary>
        /// Writes one part id to the assigned-parts parameter with index -1 and commits at once, so
        /// each call is a separate open and accept of the connection.
        /// </summary>
        internal void AssignPart(int connectionId, int partId)
        {
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_CONNECTION, eRBCS_EDITOR.eRBCS_EDIT_STANDARD);
            SteelEditor.SetId(connectionId);
            pData = SteelEditor.GetData();
            SteelAttribute = pData.GetAttribute("RBCS_CONNECTION_A_PARTS", -1);
            SteelAttribute.SetObjectIdValue("RBCS_CONNECTION_P_ASSIGNED", partId, -1);
            SteelEditor.Accept();
            SteelEditor.Dispose();
        }

        /// <summary>
        /// Writes an object id at an explicit position of the general attribute's id parameter.
        /// Unlike the part-list writers, it passes the caller's index, so the slot is chosen by the
        /// caller.
        /// </summary>
        internal void SetConnectionId(int connectionId, int id, int index)
        {
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_CONNECTION, eRBCS_EDITOR.eRBCS_EDIT_STANDARD);
            SteelEditor.SetId(connectionId);
            pData = SteelEditor.GetData();  
            SteelAttribute = pData.GetAttribute("RBCS_CONNECTION_A_GENERAL", -1);
            SteelAttribute.SetObjectIdValue("RBCS_CONNECTION_P_ID", id, index);
            SteelEditor.Accept();
            SteelEditor.Dispose();
        }

        /// <summary>
        /// Reads the object id at one index of the general attribute's id parameter. The editor is
        /// finished with Accept here rather than Close.
        /// </summary>
        internal int GetConnectionId(int connectionId, int index)
        {
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_CONNECTION, eRBCS_EDITOR.eRBCS_EDIT_STANDARD);
            SteelEditor.SetId(connectionId);
            pData = SteelEditor.GetData();
            SteelAttribute = pData.GetAttribute("RBCS_CONNECTION_A_GENERAL", -1);
            int id = SteelAttribute.GetObjectIdValue("RBCS_CONNECTION_P_ID", index);
            SteelEditor.Accept();
            SteelEditor.Dispose();
            return id;
        }

        /// <summary>
        /// Same read pattern as GetAssignedParts but over the created-parts parameter, so assigned
        /// and created ids are kept in two separate lists of the same attribute.
        /// </summary>
        internal RbcsCollection<int> GetCreatedParts(int connectionId)
        {
            RbcsCollection<int> parts = new RbcsCollection<int>();
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_CONNECTION, eRBCS_EDITOR.eRBCS_EDIT_STANDARD);
            SteelEditor.SetId(connectionId);
            pData = SteelEditor.GetData();
            SteelAttribute = pData.GetAttribute("RBCS_CONNECTION_A_PARTS", -1);
            int count = SteelAttribute.GetParamNum("RBCS_CONNECTION_P_CREATED");
            for (int i = 0; i < count; i++)
            {
                parts.Add(SteelAttribute.GetObjectIdValue("RBCS_CONNECTION_P_CREATED", i));
            }
            SteelEditor.Close();
            SteelEditor.Dispose();
            return parts;
        }

        /// <summary>
        /// Writes every id in parts to the created-parts parameter with index -1, then commits once
        /// after the loop.
        /// </summary>
        internal void SetCreatedParts(int connectionId, RbcsCollection<int> parts)
        {
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_CONNECTION, eRBCS_EDITOR.eRBCS_EDIT_STANDARD);
            SteelEditor.SetId(connectionId);
            pData = SteelEditor.GetData();
            SteelAttribute = pData.GetAttribute("RBCS_CONNECTION_A_PARTS", -1);
            for (int i = 0; i < parts.Count; i++)
            {
                SteelAttribute.SetObjectIdValue("RBCS_CONNECTION_P_CREATED", parts[i], -1);
            }
            SteelEditor.Accept();
            SteelEditor.Dispose();
        }

        /// <summary>
        /// Single-id counterpart of SetCreatedParts: one id, index -1, committed immediately.
        /// </summary>
        internal void AddCreatedPart(int connectionId, int partId)
        {
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_CONNECTION, eRBCS_EDITOR.eRBCS_EDIT_STANDARD);
            SteelEditor.SetId(connectionId);
            pData = SteelEditor.GetData();
            SteelAttribute = pData.GetAttribute("RBCS_CONNECTION_A_PARTS", -1);
            SteelAttribute.SetObjectIdValue("RBCS_CONNECTION_P_CREATED", partId, -1);
            SteelEditor.Accept();
            SteelEditor.Dispose();
        }

        /// <summary>
        /// Collects connector ids from the general attribute, not the parts attribute; returns an
        /// empty collection when none are stored.
        /// </summary>
        internal RbcsCollection<int> GetConnectors(int connectionId)
        {
            RbcsCollection<int> connectors = new RbcsCollection<int>();
            SteelEditor =  ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_CONNECTION, eRBCS_EDITOR.eRBCS_EDIT_STANDARD);
            SteelEditor.SetId(connectionId);
            pData = SteelEditor.GetData();
            SteelAttribute = pData.GetAttribute("RBCS_CONNECTION_A_GENERAL", -1);
            int count = SteelAttribute.GetParamNum("RBCS_CONNECTION_P_CONNECTOR");
            for (int i = 0; i < count; i++)
            {
                connectors.Add(SteelAttribute.GetObjectIdValue("RBCS_CONNECTION_P_CONNECTOR", i));
            }
            SteelEditor.Close();
            SteelEditor.Dispose();
            return connectors;
        }

        /// <summary>
        /// Writes one connector id to the general attribute with index -1 and commits.
        /// </summary>
        internal void AddConnector(int connectionId, int connectorId)
        {
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_CONNECTION, eRBCS_EDITOR.eRBCS_EDIT_STANDARD);
            SteelEditor.SetId(connectionId);
            pData = SteelEditor.GetData();
            SteelAttribute = pData.GetAttribute("RBCS_CONNECTION_A_GENERAL", -1);
            SteelAttribute.SetObjectIdValue("RBCS_CONNECTION_P_CONNECTOR", connectorId, -1);
            SteelEditor.Accept();
            SteelEditor.Dispose();
        }

        /// <summary>
        /// Only positive ids reach the editor; zero or negative ids return without any call, so
        /// callers may pass an unset id.
        /// </summary>
        internal void EraseSteelObject(int objectId)
        {
            if (objectId > 0)
            {
                SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_CONNECTION, eRBCS_EDITOR.eRBCS_EDIT_STANDARD);
                SteelEditor.SetId(objectId);
                SteelEditor.Erase();
                SteelEditor.Dispose();
            }
        }

        /// <summary>
        /// Creates a new object through a connection-kind editor; the id of the new object is the
        /// value returned by Accept.
        /// </summary>
        internal int CreateSteelObject()
        {
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_CONNECTION, eRBCS_EDITOR.eRBCS_EDIT_STANDARD);
            SteelEditor.Create();
            int objectId = SteelEditor.Accept();
            SteelEditor.Dispose();
            return objectId;
        }

        #region Launch Dialogs

        /// <summary>
        /// Opens the profile cross-section definition dialog of the steel service; no result is
        /// returned.
        /// </summary>
        public void SelectProfileSection()
        {
            IRbCSDotProfileCSStorage csStor;
            csStor = m_rcad.GetSteelProfileCSStorage();
            csStor.LaunchDefinitionDialog();
        }

        /// <summary>
        /// Opens the family definition dialog from the family manager of the steel service.
        /// </summary>
        public void SelectFamily()
        {
            IRbcsDotService iService;
            IRbcsDotFamilyManager iFamMgr;

            iService = GardeTro.Rcad.GetSteelService();
            iFamMgr = iService.GetFamilyManager();
            iFamMgr.LaunchDefinitionDialog();
            iFamMgr = null;
            iService = null;
        }

        /// <summary>
        /// Shows the bolt settings dialog for one bolt and grip length, and returns the dialog's
        /// result to the caller.
        /// </summary>
        public bool BoltSettingDialog(int BoltID, double GripLength)
        {
            IRbcsDotTools iTools;
            iTools = m_rcad.GetSteelTools();
            return iTools.startBoltDialog(BoltID, GripLength);
        }

        /// <summary>
        /// Multi-bolt form of the dialog; BoltID and GripLength are passed as they are, as two
        /// arrays.
        /// </summary>
        public bool BoltSettingDialogMulti(int[] BoltID, double[] GripLength)
        {
            IRbcsDotTools iTools;
            iTools = m_rcad.GetSteelTools();
            return iTools.startBoltDialogMulti(BoltID, GripLength);
        }
        #endregion 
#region Profile Combo Methods

        /// <summary>
        /// Replaces the combo items with the names of all families of one part type, then selects
        /// the first item. The category string maps to a part type; any unmatched string keeps the
        /// profile default. Setting SelectedIndex to 0 requires at least one family to have been
        /// added.
        /// </summary>
        public void FillFamily(ComboBox combo, string cattegory)
        {
            combo.Items.Clear();

            IRbcsDotService iService;
            IRbcsDotFamilyManager iFamMgr;

            iService = GardeTro.Rcad.GetSteelService();
            iFamMgr = iService.GetFamilyManager();

            Family.ePartType famType = Family.ePartType.ePART_TYPE_PROFILE;
           
            switch (cattegory)
            {
                case "Profile":
                    famType = Family.ePartType.ePART_TYPE_PROFILE;
                    break;
                case "Plate":
                    famType = Family.ePartType.ePART_TYPE_PLATE;
                    break;
                case "AdditionalElement":
                    famType = Family.ePartType.ePART_TYPE_FRAMING;
                    break;
                case "SubParts":
                    famType = Family.ePartType.ePART_TYPE_PARAMETRIC;
                    break;
            }

            // Names are added in the order the manager returns the families, so item i matches
            // myFams[i].
            System.Collections.Generic.List<Family> myFams = iFamMgr.GetFamilies(famType);
            int Count = myFams.Count;
            for (int i = 0; i < Count; i++)
            {
                string profileName;

                profileName = myFams[i].Name;
                combo.Items.Add(profileName);
            }
            combo.SelectedIndex = 0;
            iFamMgr = null;
            iService = null;
        }

        /// <summary>
        /// Lists section names from the profile storage. A null or empty filter adds every section;
        /// otherwise a section is added once for each filter entry equal to its type id, so a type
        /// id repeated in the filter adds that section twice. SelectedIndex 0 needs at least one
        /// added item.
        /// </summary>
        public void FillProfileSection(ComboBox combo, int[] SectionFiltr)
        {
            combo.Items.Clear();
            IRbCSDotProfileCSStorage csStor;
            csStor = m_rcad.GetSteelProfileCSStorage();
            int count = csStor.GetCount();
            for (int i = 0; i < count; i++)
            {
                if ((SectionFiltr == null) || (SectionFiltr.Length == 0))
                {
                    string mySection = csStor.GetSection(i);
                    combo.Items.Add(mySection);
                }
                else
                {
                    for (int j = 0; j < SectionFiltr.Length; j++)
                    {
                        if (SectionFiltr[j] == csStor.GetSectionTypeID(i))
                        {
                            string mySection = csStor.GetSection(i);
                            combo.Items.Add(mySection);
                        }
                    }
                }
            }
            combo.SelectedIndex = 0;
        }

        /// <summary>
        /// Returns the family id the family manager reports as the default for the given sub-part
        /// type.
        /// </summary>
        public int GetDefaultSubpartFamilyID(Family.ePartType SubPartType)
        {
            IRbcsDotService iService;
            IRbcsDotFamilyManager iFamMgr;

            iService = GardeTro.Rcad.GetSteelService();
            iFamMgr = iService.GetFamilyManager();

            int iDefault = iFamMgr.GetDefaultFamily(SubPartType);

            iFamMgr = null;
            iService = null;
            return iDefault;
        }
#endregion
#region Sets Combo Methods
        /// <summary>
        /// Replaces the combo items with every material in the material dictionary, in dictionary
        /// order; unlike the other fillers it does not select an item.
        /// </summary>
        public void FillMaterial(ComboBox combo)
        {
            IRbCSDotMaterialDictionary iMatDict;
            iMatDict = m_rcad.GetSteelMaterialDictionary();

            combo.Items.Clear();
            int numMaterias = iMatDict.GetCount();
            for (int i = 0; i < numMaterias; i++)
            {
                combo.Items.Add(iMatDict.GetMaterial(i));
            }
        }

        /// <summary>
        /// Returns the default material name the dictionary reports for the given object type.
        /// </summary>
        public string GetDefaultMaterial(eRBCS_OBJ ObjType)
        {
            IRbCSDotMaterialDictionary iMatDict;
            iMatDict = m_rcad.GetSteelMaterialDictionary();
            return iMatDict.GetDefaultMaterial(ObjType);
        }

        /// <summary>
        /// Appends the integers 0 through 12 as thirteen items without clearing the combo first, so
        /// it expects an empty combo.
        /// </summary>
        public void FillWelding(ComboBox combo)
        {
            combo.Items.Add(0);
            combo.Items.Add(1);
            combo.Items.Add(2);
            combo.Items.Add(3);
            combo.Items.Add(4);
            combo.Items.Add(5);
            combo.Items.Add(6);
            combo.Items.Add(7);
            combo.Items.Add(8);
            combo.Items.Add(9);
            combo.Items.Add(10);
            combo.Items.Add(11);
            combo.Items.Add(12);
        }

        /// <summary>
        /// Loads plate thicknesses from PlateThickList.xml under the data path of the application
        /// settings. The list is chosen by the MEASUREMENT variable of the active document: "0"
        /// reads the list at child index 1, any other value reads the list at child index 0.
        /// </summary>
        public void FillPlateThickness(ComboBox combo)
        {
            combo.Items.Clear();
            IRbctDotAppSet iAppSet;
            iAppSet = m_rcad.GetAppSet(eRBCT_APPLICATION.RBCT_APP_TEKLA);
            string strFilePath;
            // The file name is appended directly, so the returned path must already end with a
            // separator.
            strFilePath = iAppSet.GetAppPath("PATHDATA", 0) + "PlateThickList.xml";
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.Load(strFilePath);
            // Fixed navigation: the root's second child, then that node's second child, whose
            // first child holds one list and whose second child holds the other. A file with fewer
            // nodes makes these lookups return null and the later access fail.
            XmlNodeList tekla = xmlDoc.DocumentElement.ChildNodes;
            XmlNode option = tekla.Item(1);
            XmlNode optionChild = option.ChildNodes.Item(1);
            XmlNode imperialNode = optionChild.ChildNodes.Item(0);
            XmlNode metricNode = optionChild.ChildNodes.Item(1);
            object sysvar;
            sysvar = m_acad.ActiveDocument.GetVariable("MEASUREMENT");
            if ((sysvar.ToString() == "0"))
            {
                for (int i = 0; i < metricNode.ChildNodes.Count; i++)
                {
                    XmlNode metric = metricNode.ChildNodes.Item(i);
                    // The thickness is taken from each entry's second attribute and parsed with
                    // the current culture's number format.
                    XmlNode metricChild = metric.Attributes.Item(1);
                    double dAdd = System.Convert.ToDouble(metricChild.Value);
                    IRbctDotUnitUtil iUnit;
                    iUnit = m_rcad.GetUnitUtil(eRBCT_APPLICATION.RBCT_APP_TEKLA);
                    // In imperial unit mode each value is formatted to a string by the unit
                    // utility and added as text; otherwise the double itself is added.
                    if (iUnit.IsImperialUnitModeOn())
                    {
                        string strAdd = "";
                        iUnit.Numeric2String(dAdd, ref strAdd, eRBCT_UNITS_TYPE.RBCT_UNITS_ENGLISH);
                        combo.Items.Add(strAdd);
                    }
                    else
                    {
                        combo.Items.Add(dAdd);
                    }
                }
            }
            else
            {
                // This branch adds the raw double with no unit formatting.
                for (int i = 0; i < imperialNode.ChildNodes.Count; i++)
                {
                    XmlNode imperial = imperialNode.ChildNodes.Item(i);
                    XmlNode metricChild = imperial.Attributes.Item(1);
                    double dAdd = System.Convert.ToDouble(metricChild.Value);
                    combo.Items.Add(dAdd);
                }
            }
        }

        /// <summary>
        /// Same file, navigation and list choice as the combo overload, but every value is added as
        /// a raw double with no unit formatting; the target collection is cleared first.
        /// </summary>
        public void FillPlateThickness(RbcsCollection<double> PlateThikColl)
        {
            PlateThikColl.Clear();
            IRbctDotAppSet iAppSet;
            iAppSet = m_rcad.GetAppSet(eRBCT_APPLICATION.RBCT_APP_TEKLA);
            string strFilePath;
            strFilePath = iAppSet.GetAppPath("PATHDATA", 0) + "PlateThickList.xml";
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.Load(strFilePath);
            XmlNodeList tekla = xmlDoc.DocumentElement.ChildNodes;
            XmlNode option = tekla.Item(1);
            XmlNode optionChild = option.ChildNodes.Item(1);
            XmlNode imperialNode = optionChild.ChildNodes.Item(0);
            XmlNode metricNode = optionChild.ChildNodes.Item(1);
            object sysvar;
            sysvar = m_acad.ActiveDocument.GetVariable("MEASUREMENT");
            if (sysvar.ToString() == "0")
            {
                for (int i = 0; i < metricNode.ChildNodes.Count; i++)
                {
                    XmlNode metric = metricNode.ChildNodes.Item(i);
                    XmlNode metricChild = metric.Attributes.Item(1);
                    double dAdd = System.Convert.ToDouble(metricChild.Value);
                    PlateThikColl.Add(dAdd);
                }
            }
            else
            {
                for (int i = 0; i < imperialNode.ChildNodes.Count; i++)
                {
                    XmlNode imperial = imperialNode.ChildNodes.Item(i);
                    XmlNode metricChild = imperial.Attributes.Item(1);
                    double dAdd = System.Convert.ToDouble(metricChild.Value);
                    PlateThikColl.Add(dAdd);
                }
            }
        }

        /// <summary>
        /// Returns the entry closest to ThickVal, expecting at least one entry. The strict
        /// less-than keeps the earliest entry on a tie: for {8, 10, 12} and 11, the distances are
        /// 3, 1 and 1, so 10 is returned.
        /// </summary>
        public double GetNearestThickValue(RbcsCollection<double> PlateThickColl, double ThickVal)
        {
            double d;
            double dAct;
            double dThik;
            int i;

            dThik = 0d;
            d = dAct = 0d;

            i = 0;
            dAct = Math.Abs(ThickVal - PlateThickColl[i]);
            dThik = PlateThickColl[i];
            // The do-while also compares index 0 with itself; this only repeats the starting
            // value, so the result is unchanged.
            do
            {

                d = Math.Abs(ThickVal - PlateThickColl[i]);
                if (d < dAct)
                {
                    dAct = d;
                    dThik = PlateThickColl[i];
                }
                i += 1;
            }
            while (i <= PlateThickColl.Count - 1);
            return dThik;
        }

        /// <summary>
        /// Reloads the thickness list from the file on every call, then returns the closest entry.
        /// A later value replaces the current one only when it is strictly closer, so ties keep the
        /// earlier entry: for 8, 10, 12 and 11 the result is 10.
        /// </summary>
        public double GetNearestThickValue(double dThik)
        {
            RbcsCollection<double> PTV;

            PTV = new RbcsCollection<double>();
            FillPlateThickness(PTV);
            double dTemp;

            dTemp = PTV[0];
            foreach (double dAdd in PTV)
            {
                if (Math.Abs(dThik - dTemp) > Math.Abs((dThik - dAdd)))
                {
                    dTemp = dAdd;
                }
            }

            return dTemp;
        }
#endregion
        /// <summary>
        /// Opens the id as an assembly and picks the wrapper class from the data name: profile,
        /// plate or grate. The editor is closed before the wrapper is built, and SetProcess links
        /// the wrapper back to this processor. An unmatched name returns null.
        /// </summary>
        internal RbcsPart GetPart(int partId)
        {
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_ASSEMBLY, eRBCS_EDITOR.eRBCS_EDIT_STANDARD);
            SteelEditor.SetId(partId);
            pData = SteelEditor.GetData();
            if (pData.GetName() == "RBCS_PRF_OBJ")
            {
                SteelEditor.Close();
                SteelEditor.Dispose();
                RbcsProfile RBCSProfile = new RbcsProfile(partId);
                RBCSProfile.SetProcess(this);
                return RBCSProfile;
            }
            else if (pData.GetName() == "RBCS_PLT_OBJ")
            {
                SteelEditor.Close();
                SteelEditor.Dispose();
                RbcsPlate RBCSPlate = new RbcsPlate(partId);
                RBCSPlate.SetProcess(this);
                return RBCSPlate;
            }
            else if (pData.GetName() == "RBCS_GRADE_OBJ")
            {
                SteelEditor.Close();
                SteelEditor.Dispose();
                RbcsGrate RBCSGrate = new RbcsGrate(partId);
                RBCSGrate.SetProcess(this);
                return RBCSGrate;
            }
            return null;
        }

        /// <summary>
        /// Opens the id as a connector and builds a bolt or a weld wrapper from the data name; an
        /// unmatched name returns null.
        /// </summary>
        internal RbcsConnector GetConnector(int connectorId)
        {
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_CONNECTOR, eRBCS_EDITOR.eRBCS_EDIT_STANDARD);
            SteelEditor.SetId(connectorId);
            pData = SteelEditor.GetData();
            if (pData.GetName() == "RBCS_BOLT_OBJ")
            {
                SteelEditor.Close();
                SteelEditor.Dispose();
                RbcsBolt RBCSBolt = new RbcsBolt(connectorId);
                RBCSBolt.SetProcess(this);
                return RBCSBolt;
            }
            else if (pData.GetName() == "RBCS_WELD_OBJ")
            {
                SteelEditor.Close();
                SteelEditor.Dispose();
                RbcsWeld RBCSWeld;
                // IsUserDefined is called after the editor is disposed, so it may reuse the shared
                // editor fields. A true result makes a user weld, otherwise an auto weld; both are
                // handled through the RbcsWeld base.
                if (IsUserDefined(connectorId))
                {
                    RBCSWeld = new RbcsUserWeld(connectorId);
                }
                else
                {
                    RBCSWeld = new RbcsAutoWeld(connectorId);
                }
                RBCSWeld.SetProcess(this);
                return RBCSWeld;
            }
            return null;
        }

        /// <summary>
        /// Writes each parameter's TextValue to the component's attribute at position 1, using the
        /// parameter's own Index as the slot, then commits once.
        /// </summary>
        internal void SetParameters(int componentId, ref RbcsCollection<RbcsParameter> parameters)
        {
            int attributeIndex = 1;
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_COMPONENT, eRBCS_EDITOR.eRBCS_EDIT_STANDARD);
            SteelEditor.SetId(componentId);
            pData = SteelEditor.GetData();
            SteelAttribute = pData.GetAttribute(attributeIndex, -1);
            for (int i = 0; i < parameters.Count; i++)
            {
                SteelAttribute.SetStringValue(parameters[i].Index, parameters[i].TextValue, -1);
            }
            SteelEditor.Accept();
            SteelEditor.Dispose();
        }

        /// <summary>
        /// Fills TextValue for each parameter from the component's attribute at position 1. A read
        /// that throws is swallowed, and that parameter keeps its previous TextValue while the loop
        /// goes on.
        /// </summary>
        internal void GetParameters(int componentId, ref RbcsCollection<RbcsParameter> parameters)
        {
            int attributeIndex = 1;
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_COMPONENT, eRBCS_EDITOR.eRBCS_EDIT_STANDARD);
            SteelEditor.SetId(componentId);
            pData = SteelEditor.GetData();
            SteelAttribute = pData.GetAttribute(attributeIndex, -1);
            for (int i = 0; i < parameters.Count; i++)
            {
                try
                {
                    parameters[i].TextValue = SteelAttribute.GetStringValue(parameters[i].Index, -1);
                }
                catch
                {
                }
            }
            // Accept, not Close, ends this read-only pass as well.
            SteelEditor.Accept();
            SteelEditor.Dispose();
        }

        /// <summary>
        /// Stores a single string in slot 0 of the component's attribute at position 2.
        /// </summary>
        internal void SetText(int componentId, string text)
        {
            int attributeIndex = 2;
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_COMPONENT, eRBCS_EDITOR.eRBCS_EDIT_STANDARD);
            SteelEditor.SetId(componentId);
            pData = SteelEditor.GetData();
            SteelAttribute = pData.GetAttribute(attributeIndex, -1);
            SteelAttribute.SetStringValue(0, text, -1);
            SteelEditor.Accept();
            SteelEditor.Dispose();
        }

        /// <summary>
        /// Reads slot 0 of the attribute at position 2. An exception from the read leaves the
        /// empty-string default as the result.
        /// </summary>
        internal string GetText(int componentId)
        {
            int attributeIndex = 2;
            string text = "";
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_COMPONENT, eRBCS_EDITOR.eRBCS_EDIT_STANDARD);
            SteelEditor.SetId(componentId);
            pData = SteelEditor.GetData();
            SteelAttribute = pData.GetAttribute(attributeIndex, -1);
            try
            {
                text = SteelAttribute.GetStringValue(0, -1);
            }
            catch
            {
            }
            SteelEditor.Accept();
            SteelEditor.Dispose();
            return text;
        }

        /// <summary>
        /// Reads one slot of attribute 1 into value. The whole sequence sits in a try, so any
        /// failure leaves value as the caller passed it and no error reaches the caller.
        /// </summary>
        internal void GetStringAttribute(int componentId, int index, ref string value)
        {
            try
            {
                int attributeIndex = 1;
                SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_COMPONENT, eRBCS_EDITOR.eRBCS_EDIT_STANDARD);
                SteelEditor.SetId(componentId);
                pData = SteelEditor.GetData();
                SteelAttribute = pData.GetAttribute(attributeIndex, -1);
                value = SteelAttribute.GetStringValue(index, -1);
                SteelEditor.Close();
                SteelEditor.Dispose();
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Writes value into one slot of attribute 1 and commits. Any exception is swallowed, so
        /// the caller gets no signal when the write does not happen.
        /// </summary>
        internal void SetStringAttribute(int componentId, int index, ref string value)
        {
            try
            {
                int attributeIndex = 1;
                SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_COMPONENT, eRBCS_EDITOR.eRBCS_EDIT_STANDARD);
                SteelEditor.SetId(componentId);
                pData = SteelEditor.GetData();
                SteelAttribute = pData.GetAttribute(attributeIndex, -1);
                SteelAttribute.SetStringValue(index, value, -1);
                SteelEditor.Accept();
                SteelEditor.Dispose();
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Walks the part's machinings from last to first, selecting each one by writing its index
        /// to the active parameter. It reads the machining type and, for the seven known types, the
        /// owner id from that type's define attribute. Both owner ids are converted with getDOId,
        /// and a match marks the entry through the remove parameter at index i. Changes are
        /// committed once at the end.
        /// </summary>
        internal void RemoveMachining(int objectId, int ownerId)
        {
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_CONNECTION, eRBCS_EDITOR.eRBCS_EDIT_STANDARD);
            SteelEditor.SetId(objectId);
            pData = SteelEditor.GetData();
            SteelAttribute = pData.GetAttribute("RBCS_PART_A_MACH", -1);
            int count = SteelAttribute.GetLongValue("RBCS_MACH_P_COUNT", -1);
            for (int i = count - 1; i >= 0; i--)
            {
                SteelAttribute.SetLongValue("RBCS_MACH_P_ACTIVE", i, -1);
                // Type and owner are read with index -1, so they come from whichever machining the
                // active parameter selected just before.
                string machType = SteelAttribute.GetStringValue("RBCS_MACH_P_TYPE", -1);
                IRbCSDotAttribute machAttribute = null;
                int machOwner = 0;
                switch (machType)
                {
                    case "RBCS_FITLINE_OBJ":
                        machAttribute = pData.GetAttribute("RBCS_FITLINE_A_DEFINE", -1);
                        machOwner = machAttribute.GetObjectIdValue("RBCS_FITLINE_P_OWNER", -1);
                        break;
                    case "RBCS_FITPLINE_OBJ":
                        machAttribute = pData.GetAttribute("RBCS_FITPLINE_A_DEFINE", -1);
                        machOwner = machAttribute.GetObjectIdValue("RBCS_FITPLINE_P_OWNER", -1);
                        break;
                    case "RBCS_FITOBJ_OBJ":
                        machAttribute = pData.GetAttribute("RBCS_FITOBJ_A_DEFINE", -1);
                        machOwner = machAttribute.GetObjectIdValue("RBCS_FITOBJ_P_OWNER", -1);
                        break;
                    case "RBCS_DRILL_OBJ":
                        machAttribute = pData.GetAttribute("RBCS_DRILL_A_DEFINE", -1);
                        machOwner = machAttribute.GetObjectIdValue("RBCS_DRILL_P_OWNER", -1);
                        break;
                    case "RBCS_BENTLINE_OBJ":
                        machAttribute = pData.GetAttribute("RBCS_BENTLINE_A_DEFINE", -1);
                        machOwner = machAttribute.GetObjectIdValue("RBCS_BENTLINE_P_OWNER", -1);
                        break;
                    case "RBCS_LENSHORT_OBJ":
                        machAttribute = pData.GetAttribute("RBCS_LENSHORT_A_DEFINE", -1);
                        machOwner = machAttribute.GetObjectIdValue("RBCS_LENSHORT_P_OWNER", -1);
                        break;
                    case "RBCS_SPLIT_OBJ":
                        machAttribute = pData.GetAttribute("RBCS_SPLIT_A_DEFINE", -1);
                        machOwner = machAttribute.GetObjectIdValue("RBCS_SPLIT_P_OWNER", -1);
                        break;
                    // For an unknown type machOwner stays 0, and that value goes through the same
                    // id conversion and comparison.
                    default:
                        break;
                }
                machOwner = GardeTro.Rcad.GetSteelTools().getDOId(machOwner);
                ownerId = GardeTro.Rcad.GetSteelTools().getDOId(ownerId);
                if (machOwner == ownerId)
                {
                    SteelAttribute.SetObjectIdValue("RBCS_MACH_P_REMOVE", 0, i);
                }
            }
            SteelEditor.Accept();
            SteelEditor.Dispose();
        }

        /// <summary>
        /// Finds the face of a part whose plane makes the smallest angle with direction. It
        /// collects a plane from each face normal and distance, moves every plane into model space
        /// with the part matrix, and returns a copy of the best one. Any exception yields the plane
        /// (0, 0, 0, 0).
        /// </summary>
        private void ComputeNearestFacePlane(int partId, RBCSGeometry.Vector3d direction, out RBCSGeometry.Plane plane)
        {
            try
            {
                IRbCSDotDbEditor iEditor;
                iEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_COMPONENT, eRBCS_EDITOR.eRBCS_EDIT_STANDARD);
                iEditor.SetId(partId);
                IRbCSDotData iData;
                iData = iEditor.GetData();
                IRbCSDotAttribute iBodyInfo;
                iBodyInfo = iData.GetAttribute("RBCS_PART_A_BODYINFO", -1);
                long lngFace;
                lngFace = -1;
                int nextFace;
                nextFace = iBodyInfo.GetParamNum("RBCS_PART_P_FACE_FIRST");
                lngFace = iBodyInfo.GetLongValue("RBCS_PART_P_FACE_FIRST", -1);
                ArrayList myLists = new ArrayList();
                // Follows the face chain: each pass builds a plane from the current normal and
                // distance, then reads the next-face value, and a value of 0 ends the loop. The
                // loop always runs at least once, so the first face is always collected.
                do
                {
                    Autodesk.SOLRADEX.Common.RbctDotPoint3d pVect = new Autodesk.SOLRADEX.Common.RbctDotPoint3d();
                    pVect = iBodyInfo.GetPoint3dValue("RBCS_PART_P_FACE_NORMAL", -1);
                    RBCSGeometry.Vector3d Vector = new RBCSGeometry.Vector3d(pVect.x, pVect.y, pVect.z);
                    pVect = null;
                    double dDist = iBodyInfo.GetDoubleValue("RBCS_PART_P_FACE_DIST", -1);
                    RBCSGeometry.Plane AuxPlane = new RBCSGeometry.Plane(Vector.X, Vector.Y, Vector.Z, dDist);
                    myLists.Add(AuxPlane);
                    AuxPlane = null;
                    lngFace = iBodyInfo.GetLongValue("RBCS_PART_P_FACE_NEXT", -1);
                }
                while (lngFace != 0);
                iBodyInfo = null;
                iEditor.Close();
                iEditor.Dispose();

                double minAngle;
                int nearestIndex;
                ArrayList transformedPlanes = new ArrayList();
                int I;
                for (I = 0; I < myLists.Count; I++)
                {
                    RBCSGeometry.Plane Aplane = new RBCSGeometry.Plane((RBCSGeometry.Plane)myLists[I]);
                    // A new plate wrapper is built for each plane only to read its Matrix; every
                    // plane is transformed by that same matrix.
                    RbcsPlate Part = new RbcsPlate(partId);
                    Aplane.TransformBy(Part.Matrix);
                    transformedPlanes.Add(Aplane);
                    Part = null;
                }
                // The raw planes are dropped and replaced by the transformed ones, so the angle
                // search below sees only model-space planes.
                for (int I2 = myLists.Count - 1; I2 >= 0; I2--)
                {
                    myLists.RemoveAt(I2);
                }
                for (int I4 = 0; I4 < transformedPlanes.Count; I4++)
                {
                    myLists.Add(transformedPlanes[I4]);
                }
                transformedPlanes = null;
                minAngle = direction.AngleBy((RBCSGeometry.Plane)myLists[0]);
                nearestIndex = 0;
                // Only a strictly smaller angle moves the choice, so among equal angles the lowest
                // index wins: angles 1.2, 0.3 and 0.3 select index 1.
                for (int I3 = 0; I3 < myLists.Count; I3++)
                {
                    if (minAngle > direction.AngleBy((RBCSGeometry.Plane)myLists[I3]))
                    {
                        minAngle = direction.AngleBy((RBCSGeometry.Plane)myLists[I3]);
                        nearestIndex = I3;
                    }
                }
                // The result is a new Plane built from the chosen one, so the list can be cleared
                // without affecting it.
                plane = new RBCSGeometry.Plane((RBCSGeometry.Plane )myLists[nearestIndex]);
                myLists.Clear();
                myLists = null;
            }
            catch (Exception)
            {
                plane = new RBCSGeometry.Plane (0d, 0d, 0d, 0d);
            }
        }
    }
}
