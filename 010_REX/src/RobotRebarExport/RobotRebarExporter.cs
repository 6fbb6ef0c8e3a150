/*
 * Drives a Robot application through its COM object model to set up a reinforced concrete beam,
 * column or footing project, write geometry and concrete strength into it, load bar layouts into
 * its reinforcement, and check whether an open project still matches given geometry. The
 * Build*Project methods close the current project, open a new one of the matching type, apply the
 * design code and bar database from the settings, find or create the active element, set steel
 * grades and store element IDs as page-setup variables. ReadElementIds and the two presence checks
 * read those variables back to decide whether a project belongs to a set of IDs. Most writing
 * methods switch Interactive off and back on, and most catch exceptions and report failure through
 * a false return, an empty result or a message box.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using RobotOM;
using bbm;
using bcl;
using bsf;
using Autodesk.REX.Common;
using REX.Common.Robot;
using RebarShapeLoad;
using RebarModel;
using App.Labels;
using Materials;


namespace RobotRebarExport
{
    internal class RobotRebarExporter
    {
        public const double UnitScale = 1;
        /// <summary>
        /// The application every member talks to; all project, preference and component calls go
        /// through it, so one exporter works on one Robot session.
        /// </summary>
        private RobotApplication m_RobotApp;
        /// <summary>
        /// Source of the design code name, bar database name, steel grade names, element IDs, the
        /// paired diameter tables and the freeze flag. Only the two-argument constructor assigns
        /// it, so members that read settings need that constructor.
        /// </summary>
        private RobotReinfSettings m_Settings;

        /// <summary>
        /// Design code numbers compared as ints against what the project preferences return from
        /// GetActiveCodeNumber and passed to SetActiveCodeNumber, so each value must equal the
        /// number used there. GetCodeNumber and GetCodeName translate between these values and
        /// display names, and the Get*Code helpers group them.
        /// </summary>
        private enum CodeName
        {
            B91 = 701,
            EC2 = 702,
            A99 = 703,
            BS8110 = 704,
            PN84 = 705,
            NVN_ENV_1992 = 706,
            EC2_NAD = 707,
            NEN6720 = 708,
            P18_711 = 710,
            ENV1992 = 712,
            SFS_1992_1_1 = 716,
            B91m99 = 718,
            D1996 = 719,
            EHE = 720,
            PN2002 = 721,
            A99m = 722,
            SNIP2_03_01_84 = 723,
            CSA_u94 = 725,
            NS3473 = 726,
            A05 = 727,
            A05m = 728,
            A05t = 729,
            A08 = 730,
            A08m = 731,
            A08t = 732,
            CSA_u04 = 733,
            SFS_EN_1992_1_1 = 734,
            UNI_EN_1992_1_1 = 736,
            PN_EN_1992_1_1 = 738,
            STAS10107_90 = 780,
            CP65 = 781,
            A02 = 782,
            A02m = 783,
            A02t = 784,
            GB50010 = 785,
            IS456 = 786,
            CEN_EN_199211_AC_08 = 788
        }

        /// <summary>
        /// Starts its own application instance through the COM class; m_Settings stays unassigned
        /// on this path.
        /// </summary>
        public RobotRebarExporter()
        {
            m_RobotApp = new RobotApplicationClass();
        }

        /// <summary>
        /// Uses an application and settings supplied by the caller, so the exporter works on an
        /// already running session.
        /// </summary>
        public RobotRebarExporter(RobotApplication _RobApplication, RobotReinfSettings _Settings)
        {
            m_RobotApp = _RobApplication;
            m_Settings = _Settings;
        }

        /// <summary>
        /// Replaces whatever project is open with a new reinforced concrete beam project. The order
        /// matters: the project must exist before its preferences accept a code and bar database,
        /// and the beam must exist before its steel grades can be chosen. Any exception returns
        /// false, and in that case the reset of Interactive to 1 is skipped.
        /// </summary>
        public bool BuildBeamProject(string _Name)
        {

            try
            {
                // Interactive is 0 for the whole build and set back to 1 only on the success path.
                m_RobotApp.Interactive = 0;
                m_RobotApp.Project.Close();
                m_RobotApp.Project.New(IRobotProjectType.I_PT_REINFORCEDCONCRETENODE);
                // An unknown code name maps to 0 in GetCodeNumber, and that 0 is passed on
                // unchanged.
                m_RobotApp.Project.Preferences.SetActiveCodeNumber(IRobotCodeType.I_CT_REINFORCED_CONCRETE, GetCodeNumber(m_Settings.ReinfCode));
                // The ".xml" suffix added here is what GetDatabaseName strips again when reading
                // the name back.
                m_RobotApp.Project.Preferences.SetCurrentDatabase(IRobotDatabaseType.I_DBT_BARDATABASE_XML, m_Settings.BarDbName + ".xml");

                // In a freshly opened project this finds an active beam if the new project already
                // has one, otherwise it creates one named _Name.
                RCBeam _RCBeam = GetOrCreateBeam(_Name);
                // The cast exposes set_SelectedName, which takes the steel kind as its first
                // argument.
                butl.RCSteel _RCSteel = (butl.RCSteel)_RCBeam.Steel;
                _RCSteel.set_SelectedName(butl.IRCSteelType.I_ST_TRANSVERSE, m_Settings.TranSteelName);
                _RCSteel.set_SelectedName(butl.IRCSteelType.I_ST_LONGITUDINAL, m_Settings.LongSteelName);


                // Its bool result is not checked, so the build still reports true if the ID
                // variables could not be written.
                SetElementIdVariables();

                m_RobotApp.Interactive = 1;
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Same sequence as BuildBeamProject, but opens a column project and works on the active or
        /// new column.
        /// </summary>
        public bool BuildColumnProject(string _Name)
        {

            try
            {
                m_RobotApp.Interactive = 0;
                m_RobotApp.Project.Close();
                m_RobotApp.Project.New(IRobotProjectType.I_PT_COMPOSITERC_COLUMN_NODE);
                m_RobotApp.Project.Preferences.SetActiveCodeNumber(IRobotCodeType.I_CT_REINFORCED_CONCRETE, GetCodeNumber(m_Settings.ReinfCode));
                m_RobotApp.Project.Preferences.SetCurrentDatabase(IRobotDatabaseType.I_DBT_BARDATABASE_XML, m_Settings.BarDbName + ".xml");

                RCColumn _RCColumn = GetOrCreateColumn(_Name);
                butl.RCSteel _RCSteel = (butl.RCSteel)_RCColumn.Steel;
                _RCSteel.set_SelectedName(butl.IRCSteelType.I_ST_TRANSVERSE, m_Settings.TranSteelName);
                _RCSteel.set_SelectedName(butl.IRCSteelType.I_ST_LONGITUDINAL, m_Settings.LongSteelName);

                SetElementIdVariables();

                m_RobotApp.Interactive = 1;
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Same sequence as BuildBeamProject, but opens a footing project and works on the active
        /// or new footing.
        /// </summary>
        public bool BuildFootProject(string _Name)
        {

            try
            {
                m_RobotApp.Interactive = 0;
                m_RobotApp.Project.Close();
                m_RobotApp.Project.New(IRobotProjectType.I_PT_REINFORCEDCONCRETEBASE);
                m_RobotApp.Project.Preferences.SetActiveCodeNumber(IRobotCodeType.I_CT_REINFORCED_CONCRETE, GetCodeNumber(m_Settings.ReinfCode));
                m_RobotApp.Project.Preferences.SetCurrentDatabase(IRobotDatabaseType.I_DBT_BARDATABASE_XML, m_Settings.BarDbName + ".xml");

                RCFoot _RCFoot = GetOrCreateFoot(_Name);
                butl.RCSteel _RCSteel = (butl.RCSteel)_RCFoot.Steel;
                _RCSteel.set_SelectedName(butl.IRCSteelType.I_ST_TRANSVERSE, m_Settings.TranSteelName);
                _RCSteel.set_SelectedName(butl.IRCSteelType.I_ST_LONGITUDINAL, m_Settings.LongSteelName);

                SetElementIdVariables();

                m_RobotApp.Interactive = 1;
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Stores m_Settings.ElementIDs as page-setup variables: the unsuffixed ID variable gets
        /// the first ID, the count variable gets the number of IDs, and one indexed variable per ID
        /// gets its value. For IDs [12, 40] the writes are ID=12, count=2, ID0=12, ID1=40. With an
        /// empty list the read of element 0 throws before anything is written, and the catch
        /// returns false.
        /// </summary>
        public bool SetElementIdVariables()
        {
            try
            {
                RobotVariableMngr _var = m_RobotApp.Project.PrintEngine.PageSetup.Variables;
                _var.SetValue("RevitObjectID", m_Settings.ElementIDs[0].ToString());
                _var.SetValue("RevitObjectIDsCount", m_Settings.ElementIDs.Count.ToString());
                for (int i = 0; i < m_Settings.ElementIDs.Count; i++)
                {
                    _var.SetValue("RevitObjectID" + i.ToString(), m_Settings.ElementIDs[i].ToString());
                }
            }
            catch (Exception)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Same variables as SetElementIdVariables, but taken from the argument. The count is
        /// written first, so an empty list writes count 0 and nothing else; indexed variables from
        /// an earlier write stay in the project but ReadElementIds stops at the count and ignores
        /// them.
        /// </summary>
        public bool SetElementIdList(List<int> _AssociatedIDs)
        {
            try
            {
                RobotVariableMngr _var = m_RobotApp.Project.PrintEngine.PageSetup.Variables;
                _var.SetValue("RevitObjectIDsCount", _AssociatedIDs.Count.ToString());
                if (_AssociatedIDs.Count > 0)
                {
                    _var.SetValue("RevitObjectID", _AssociatedIDs[0].ToString());

                    for (int i = 0; i < _AssociatedIDs.Count; i++)
                    {
                        _var.SetValue("RevitObjectID" + i.ToString(), _AssociatedIDs[i].ToString());
                    }
                }
            }
            catch (Exception)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// True only if every ID in m_Settings.ElementIDs appears among the IDs read back from the
        /// project; extra project IDs and duplicates do not matter. Either list being empty gives
        /// false, so a project with no stored IDs never matches.
        /// </summary>
        public bool AllElementsPresent()
        {
            List<int> _RobotIDs = ReadElementIds();
            if (_RobotIDs.Count > 0 && m_Settings.ElementIDs.Count > 0)
            {
                // Reset for each settings ID; the first ID with no match ends the check with
                // false.
                bool _Found = false;

                foreach (int _RevitID in m_Settings.ElementIDs)
                {
                    _Found = false;
                    foreach (int _RobotID in _RobotIDs)
                    {
                        if (_RevitID == _RobotID)
                        {
                            _Found = true;
                            break;
                        }
                    }
                    if (!_Found)
                        return false;
                }
                return true;
            }
            else
                return false;
        }

        /// <summary>
        /// Same check as AllElementsPresent, with the caller's list in place of the settings IDs;
        /// an empty list on either side gives false.
        /// </summary>
        public bool AllIdsPresent(List<int> _AssociatedIDs)
        {
            List<int> _RobotIDs = ReadElementIds();
            if (_RobotIDs.Count > 0 && _AssociatedIDs.Count > 0)
            {
                bool _Found = false;

                foreach (int _RevitID in _AssociatedIDs)
                {
                    _Found = false;
                    foreach (int _RobotID in _RobotIDs)
                    {
                        if (_RevitID == _RobotID)
                        {
                            _Found = true;
                            break;
                        }
                    }
                    if (!_Found)
                        return false;
                }
                return true;
            }
            else
                return false;
        }

        /// <summary>
        /// Reads IDs stored by SetElementIdVariables or SetElementIdList. The count variable drives
        /// the loop; if it is missing or not a number TryParse leaves 0 and the list comes back
        /// empty. Each entry that fails to parse is added as 0, since TryParse sets its output to 0
        /// on failure.
        /// </summary>
        public List<int> ReadElementIds()
        {
            List<int> _AssociatedIDs = new List<int>();

            RobotVariableMngr _var = m_RobotApp.Project.PrintEngine.PageSetup.Variables;

            string _IDStr = "";

            int _ElementID = 0;
            int _ElementIDsCount = 0;

            // read the IDs from the REX project or (backward compatibility) the Revit ID
            try
            {
                string _countstr = "";
                _countstr = _var.GetValue("RevitObjectIDsCount");
                int.TryParse(_countstr, out _ElementIDsCount);
                for (int i = 0; i < _ElementIDsCount; i++)
                {
                    _IDStr = _var.GetValue("RevitObjectID" + i.ToString());
                    int.TryParse(_IDStr, out _ElementID);
                    _AssociatedIDs.Add(_ElementID);
                }
            }
            catch (Exception)
            {
                // Fallback used when any read in the indexed loop throws: only the unsuffixed ID
                // variable is read and becomes the single entry.
                try
                {
                    _IDStr = _var.GetValue("RevitObjectID");
                    int.TryParse(_IDStr, out _ElementID);
                    // Clearing here drops IDs the first loop added before it threw, so the result
                    // is not a mix of both forms. If the read above throws too, the clear is not
                    // reached and the list comes back with whatever the first loop had added.
                    _AssociatedIDs.Clear();
                    _AssociatedIDs.Add(_ElementID);
                }
                catch (Exception)
                {
                }

            }
            return _AssociatedIDs;
        }

        /// <summary>
        /// Returns the first active beam on any level; only when none is found is a new beam
        /// created on the standard level. FindActiveBeam shows a message box on error and returns
        /// null, which also leads to creation.
        /// </summary>
        public RCBeam GetOrCreateBeam(string _Name)
        {
            RCBeam _RCBeam = FindActiveBeam();
            if (_RCBeam == null)
            {
                _RCBeam = (RCBeam)m_RobotApp.Project.ComponentMngr.Create(IRobotProjectComponentType.I_PCT_RCBEAM, _Name, m_RobotApp.Project.ComponentMngr.StdLevelName).Data;
                // Activating the new beam means a later FindActiveBeam returns it instead of
                // creating another one.
                _RCBeam.Activate();
            }
            return _RCBeam;
        }

        /// <summary>
        /// Scans every level and every beam on it, both counted from 1, and returns the first beam
        /// whose IsActive is set. Returns null when none is active; an exception shows its message
        /// in a message box and also returns null.
        /// </summary>
        public RCBeam FindActiveBeam()
        {
            try
            {
                IRobotProjectComponentMngr _Mngr = m_RobotApp.Project.ComponentMngr;
                for (int _Lvl = 1; _Lvl <= _Mngr.LevelCount; _Lvl++)
                {
                    string _LevelName = _Mngr.GetLevelName(_Lvl);
                    IRobotCollection _Collection = _Mngr.Get(IRobotProjectComponentType.I_PCT_RCBEAM, _LevelName);
                    for (int i = 1; i <= _Collection.Count; i++)
                    {
                        // Each collection item is a project component whose Data holds the beam
                        // object itself.
                        RCBeam _RcApp = (RCBeam)((IRobotProjectComponent)_Collection.Get(i)).Data;
                        if (_RcApp != null)
                            if (_RcApp.IsActive)
                                return _RcApp;
                    }

                }
            }
            catch (Exception _ex)
            {
                MessageBox.Show(_ex.Message);
            }
            return null;
        }

        /// <summary>
        /// Column counterpart of GetOrCreateBeam, with the same creation and activation rule.
        /// </summary>
        public RCColumn GetOrCreateColumn(string _Name)
        {
            RCColumn _RCColumn = FindActiveColumn();
            if (_RCColumn == null)
            {
                _RCColumn = (RCColumn)m_RobotApp.Project.ComponentMngr.Create(IRobotProjectComponentType.I_PCT_RCCOLUMN, _Name, m_RobotApp.Project.ComponentMngr.StdLevelName).Data;
                _RCColumn.Activate();
            }
            return _RCColumn;
        }

        /// <summary>
        /// Same search as FindActiveColumnWithLevel with the level name discarded.
        /// </summary>
        public RCColumn FindActiveColumn()
        {
            string _name;
            return FindActiveColumnWithLevel(out _name);
        }

        /// <summary>
        /// Footing counterpart of GetOrCreateBeam, with the same creation and activation rule.
        /// </summary>
        public RCFoot GetOrCreateFoot(string _Name)
        {
            RCFoot _RCFoot = FindActiveFoot();
            if (_RCFoot == null)
            {
                _RCFoot = (RCFoot)m_RobotApp.Project.ComponentMngr.Create(IRobotProjectComponentType.I_PCT_RCFOOT, _Name, m_RobotApp.Project.ComponentMngr.StdLevelName).Data;
                _RCFoot.Activate();
            }
            return _RCFoot;
        }

        /// <summary>
        /// Column search that also reports the level name where the active column was found. _Name
        /// is "" whenever null is returned, whether no column is active or an exception was shown
        /// in a message box.
        /// </summary>
        public RCColumn FindActiveColumnWithLevel(out string _Name)
        {
            try
            {
                IRobotProjectComponentMngr _Mngr = m_RobotApp.Project.ComponentMngr;
                for (int _Lvl = 1; _Lvl <= _Mngr.LevelCount; _Lvl++)
                {
                    string _CurName = _Mngr.GetLevelName(_Lvl);

                    IRobotCollection _Collection = _Mngr.Get(IRobotProjectComponentType.I_PCT_RCCOLUMN, _CurName);
                    for (int i = 1; i <= _Collection.Count; i++)
                    {
                        RCColumn _RCColumn = (RCColumn)((IRobotProjectComponent)_Collection.Get(i)).Data;
                        if (_RCColumn != null)
                        {
                            if (_RCColumn.IsActive)
                            {
                                _Name = _CurName;
                                return _RCColumn;
                            }
                        }
                    }

                }
            }
            catch (Exception _ex)
            {
                MessageBox.Show(_ex.Message);
            }
            _Name = "";
            return null;
        }

        /// <summary>
        /// Footing counterpart of FindActiveBeam, scanning levels and items from 1 and returning
        /// the first active footing or null.
        /// </summary>
        public RCFoot FindActiveFoot()
        {
            try
            {
                IRobotProjectComponentMngr _Mngr = m_RobotApp.Project.ComponentMngr;
                for (int _Lvl = 1; _Lvl <= _Mngr.LevelCount; _Lvl++)
                {
                    string _LevelName = _Mngr.GetLevelName(_Lvl);
                    IRobotCollection _Collection = _Mngr.Get(IRobotProjectComponentType.I_PCT_RCFOOT, _LevelName);
                    for (int i = 1; i <= _Collection.Count; i++)
                    {
                        RCFoot _RCFoot = (RCFoot)((IRobotProjectComponent)_Collection.Get(i)).Data;
                        if (_RCFoot != null)
                            if (_RCFoot.IsActive)
                                return _RCFoot;
                    }

                }
            }
            catch (Exception _ex)
            {
                MessageBox.Show(_ex.Message);
            }
            return null;
        }

        /// <summary>
        /// Reads the code of the open project, not the settings. The two BAEL codes give BA, BS
        /// 8110, CP65 and IS 456 give BS, and every other number, including 0, gives PN.
        /// </summary>
        public REX.Common.Robot.Reinforcement.eRobotRnfCode GetReinforcementCode()
        {
            switch (m_RobotApp.Project.Preferences.GetActiveCodeNumber(IRobotCodeType.I_CT_REINFORCED_CONCRETE))
            {
                case (int)CodeName.B91:
                case (int)CodeName.B91m99:
                    return REX.Common.Robot.Reinforcement.eRobotRnfCode.BA;

                case (int)CodeName.BS8110:
                case (int)CodeName.CP65:
                case (int)CodeName.IS456:
                    return REX.Common.Robot.Reinforcement.eRobotRnfCode.BS;

                default:
                    return REX.Common.Robot.Reinforcement.eRobotRnfCode.PN;
            }

        }

        /// <summary>
        /// Maps a design code display name to its CodeName number. The name is upper-cased first,
        /// so "ACI 318-05 metric" becomes "ACI 318-05 METRIC" and returns A05m (728). Two codes
        /// accept two spellings each. An unknown name returns 0; a null name throws.
        /// </summary>
        public int GetCodeNumber(string _Name)
        {
            switch (_Name.ToUpper())
            {
                case "ACI 318-02":
                    return (int)CodeName.A02;
                case "ACI 318-02 METRIC":
                    return (int)CodeName.A02m;
                case "ACI 318-02 THAILAND":
                    return (int)CodeName.A02t;
                case "ACI 318-05":
                    return (int)CodeName.A05;
                case "ACI 318-05 METRIC":
                    return (int)CodeName.A05m;
                case "ACI 318-05 THAILAND":
                    return (int)CodeName.A05t;
                case "ACI 318-08":
                    return (int)CodeName.A08;
                case "ACI 318-08 METRIC":
                    return (int)CodeName.A08m;
                case "ACI 318-08 THAILAND":
                    return (int)CodeName.A08t;
                case "ACI 318/99":
                    return (int)CodeName.A99;
                case "ACI 318/99 METRIC":
                    return (int)CodeName.A99m;
                case "BAEL 91":
                    return (int)CodeName.B91;
                case "BAEL 91 MOD. 99":
                    return (int)CodeName.B91m99;
                case "BS 8110":
                    return (int)CodeName.BS8110;
                case "CP65":
                    return (int)CodeName.CP65;
                case "CSA A23.3-94":
                    return (int)CodeName.CSA_u94;
                case "CSA A23.3-04":
                    return (int)CodeName.CSA_u04;
                case "D.M. 09/01/1996":
                    return (int)CodeName.D1996;
                case "DIN V ENV 1992-1-1:1993":
                    return (int)CodeName.ENV1992;
                case "EHE 99":
                    return (int)CodeName.EHE;
                case "EN 1992-1-1:2004 AC:2008":
                    return (int)CodeName.CEN_EN_199211_AC_08;
                case "EC2 (ENV 1992-1-1:1991)":
                case "ENV 1992-1-1:1991":
                    return (int)CodeName.EC2;
                case "GB 50010-2002":
                    return (int)CodeName.GB50010;
                case "IS 456 : 2000":
                    return (int)CodeName.IS456;
                case "EC2 - BELGIAN NAD":
                case "NBN B 15-002:1995":
                    return (int)CodeName.EC2_NAD;
                case "NEN 6720:1995/A3:2004":
                    return (int)CodeName.NEN6720;
                case "NS 3473:2003":
                    return (int)CodeName.NS3473;
                case "NVN-ENV 1992-1-1:1995":
                    return (int)CodeName.NVN_ENV_1992;
                case "P 18-711-2:1992":
                    return (int)CodeName.P18_711;
                case "PN-84/B-03264":
                    return (int)CodeName.PN84;
                case "PN-B-03264 (2002)":
                    return (int)CodeName.PN2002;
                case "PN-EN 1992-1-1:2008":
                    return (int)CodeName.PN_EN_1992_1_1;
                case "SFS-EN 1992-1-1":
                    return (int)CodeName.SFS_EN_1992_1_1;
                case "SFS-ENV1992-1-1:1991":
                    return (int)CodeName.SFS_1992_1_1;
                case "SNIP 2.03.01-84":
                    return (int)CodeName.SNIP2_03_01_84;
                case "STAS 10107/0-90":
                    return (int)CodeName.STAS10107_90;
                case "UNI-EN1992-1-1":
                    return (int)CodeName.UNI_EN_1992_1_1;
                default:
                    return 0;
            }
        }

        /// <summary>
        /// Reverse of GetCodeNumber, returning mixed-case labels; because GetCodeNumber upper-cases
        /// its input, these labels map back to the same number. For codes with two accepted
        /// spellings the first spelling is returned, and an unknown number returns "".
        /// </summary>
        public string GetCodeName(int _Code)
        {
            switch (_Code)
            {
                case (int)CodeName.A02:
                    return "ACI 318-02";
                case (int)CodeName.A02m:
                    return "ACI 318-02 metric";
                case (int)CodeName.A02t:
                    return "ACI 318-02 Thailand";
                case (int)CodeName.A05:
                    return "ACI 318-05";
                case (int)CodeName.A05m:
                    return "ACI 318-05 metric";
                case (int)CodeName.A05t:
                    return "ACI 318-05 Thailand";
                case (int)CodeName.A08:
                    return "ACI 318-08";
                case (int)CodeName.A08m:
                    return "ACI 318-08 metric";
                case (int)CodeName.A08t:
                    return "ACI 318-08 Thailand";
                case (int)CodeName.A99:
                    return "ACI 318/99";
                case (int)CodeName.A99m:
                    return "ACI 318/99 metric";
                case (int)CodeName.B91:
                    return "BAEL 91";
                case (int)CodeName.B91m99:
                    return "BAEL 91 mod. 99";
                case (int)CodeName.BS8110:
                    return "BS 8110";
                case (int)CodeName.CP65:
                    return "CP65";
                case (int)CodeName.CSA_u94:
                    return "CSA A23.3-94";
                case (int)CodeName.CSA_u04:
                    return "CSA A23.3-04";
                case (int)CodeName.D1996:
                    return "D.M. 09/01/1996";
                case (int)CodeName.ENV1992:
                    return "DIN V ENV 1992-1-1:1993";
                case (int)CodeName.EHE:
                    return "EHE 99";
                case (int)CodeName.CEN_EN_199211_AC_08:
                    return "EN 1992-1-1:2004 AC:2008";
                case (int)CodeName.EC2:
                    return "EC2 (ENV 1992-1-1:1991)";
                case (int)CodeName.GB50010:
                    return "GB 50010-2002";
                case (int)CodeName.IS456:
                    return "IS 456 : 2000";
                case (int)CodeName.EC2_NAD:
                    return "EC2 - Belgian NAD";
                case (int)CodeName.NEN6720:
                    return "NEN 6720:1995/A3:2004";
                case (int)CodeName.NS3473:
                    return "NS 3473:2003";
                case (int)CodeName.NVN_ENV_1992:
                    return "NVN-ENV 1992-1-1:1995";
                case (int)CodeName.P18_711:
                    return "P 18-711-2:1992";
                case (int)CodeName.PN84:
                    return "PN-84/B-03264";
                case (int)CodeName.PN2002:
                    return "PN-B-03264 (2002)";
                case (int)CodeName.PN_EN_1992_1_1:
                    return "PN-EN 1992-1-1:2008";
                case (int)CodeName.SFS_EN_1992_1_1:
                    return "SFS-EN 1992-1-1";
                case (int)CodeName.SFS_1992_1_1:
                    return "SFS-ENV1992-1-1:1991";
                case (int)CodeName.SNIP2_03_01_84:
                    return "SNIP 2.03.01-84";
                case (int)CodeName.STAS10107_90:
                    return "STAS 10107/0-90";
                case (int)CodeName.UNI_EN_1992_1_1:
                    return "UNI-EN1992-1-1";
                default:
                    return "";
            }
        }

        /// <summary>
        /// Chooses the bar shape code family from the active project code: BAEL to NF, the
        /// British-style group to BS, every ACI variant including metric and Thailand to ACI_2009,
        /// STAS to SABS, NS 3473 to NS, everything else to ISO.
        /// </summary>
        public REX.Common.Robot.Reinforcement.eRobotRnfShapeCode GetShapeCode()
        {
            switch (m_RobotApp.Project.Preferences.GetActiveCodeNumber(IRobotCodeType.I_CT_REINFORCED_CONCRETE))
            {
                case (int)CodeName.B91:
                case (int)CodeName.B91m99:
                    return REX.Common.Robot.Reinforcement.eRobotRnfShapeCode.NF;

                case (int)CodeName.BS8110:
                case (int)CodeName.CP65:
                case (int)CodeName.IS456:
                    return REX.Common.Robot.Reinforcement.eRobotRnfShapeCode.BS;

                case (int)CodeName.A99:
                case (int)CodeName.A99m:
                case (int)CodeName.A02:
                case (int)CodeName.A02m:
                case (int)CodeName.A02t:
                case (int)CodeName.A05:
                case (int)CodeName.A05m:
                case (int)CodeName.A05t:
                case (int)CodeName.A08:
                case (int)CodeName.A08m:
                case (int)CodeName.A08t:
                    return REX.Common.Robot.Reinforcement.eRobotRnfShapeCode.ACI_2009;

                case (int)CodeName.STAS10107_90:
                    return REX.Common.Robot.Reinforcement.eRobotRnfShapeCode.SABS;

                case (int)CodeName.NS3473:
                    return REX.Common.Robot.Reinforcement.eRobotRnfShapeCode.NS;

                default:
                    return REX.Common.Robot.Reinforcement.eRobotRnfShapeCode.ISO;
            }

        }

        /// <summary>
        /// Uses the same code grouping as GetShapeCode, so the two switches have to change together
        /// to keep the shape code and library name matched. STAS maps to "barlib7_gb" and NS 3473
        /// to "barlib_ns".
        /// </summary>
        public string GetShapeLibraryName()
        {
            switch (m_RobotApp.Project.Preferences.GetActiveCodeNumber(IRobotCodeType.I_CT_REINFORCED_CONCRETE))
            {
                case (int)CodeName.B91:
                case (int)CodeName.B91m99:
                    return "barlib7_nf";

                case (int)CodeName.BS8110:
                case (int)CodeName.CP65:
                case (int)CodeName.IS456:
                    return "barlib7_bs";

                case (int)CodeName.A99:
                case (int)CodeName.A99m:
                case (int)CodeName.A02:
                case (int)CodeName.A02m:
                case (int)CodeName.A02t:
                case (int)CodeName.A05:
                case (int)CodeName.A05m:
                case (int)CodeName.A05t:
                case (int)CodeName.A08:
                case (int)CodeName.A08m:
                case (int)CodeName.A08t:
                    return "barlib7_aci";

                case (int)CodeName.STAS10107_90:
                    return "barlib7_gb";

                case (int)CodeName.NS3473:
                    return "barlib_ns";

                default:
                    return "barlib7_iso";
            }

        }

        /// <summary>
        /// True for the base and Thailand ACI variants only; the four metric variants return false
        /// here, unlike in GetShapeCode where they join the ACI group.
        /// </summary>
        public bool IsAciCode()
        {
            switch (m_RobotApp.Project.Preferences.GetActiveCodeNumber(IRobotCodeType.I_CT_REINFORCED_CONCRETE))
            {
                case (int)CodeName.A99:
                case (int)CodeName.A02:
                case (int)CodeName.A05:
                case (int)CodeName.A08:
                case (int)CodeName.A02t:
                case (int)CodeName.A05t:
                case (int)CodeName.A08t:
                    return true;

                default:
                    return false;
            }

        }

        /// <summary>
        /// Drops the last four characters of the stored bar database file name, undoing the ".xml"
        /// added by the Build*Project methods: "bars.xml" gives "bars". The suffix itself is not
        /// checked, and a name of four characters or fewer gives "".
        /// </summary>
        public string GetDatabaseName()
        {
            string _path = m_RobotApp.Project.Preferences.GetCurrentDatabase(IRobotDatabaseType.I_DBT_BARDATABASE_XML);
            if( _path.Length > 4 )
                return _path.Substring( 0, _path.Length - 4 );
            else
                return "";
        }

        /// <summary>
        /// Replaces all bars in _Reinforcement with one bar per position of each layout, first the
        /// longitudinal layouts and then the transverse ones. Any exception stops the loop
        /// silently, but the refresh lock is restored and the freeze flag applied in every case.
        /// </summary>
        public void ApplyBarPlacements(ref butl.RCReinforcement _Reinforcement, ref butl.RCSteel _RCSteel, ref List<RebarLayout> _PointsLong, ref List<RebarLayout> _PointsTrans)
        {
            // Holds the value LockRefresh(true) returns, which is passed back to LockRefresh after
            // writing; it stays false if an exception occurs before the lock call.
            bool _Lock = false;

            m_RobotApp.Interactive = 0;
            try
            {
                _RCSteel.set_SelectedName(butl.IRCSteelType.I_ST_TRANSVERSE, m_Settings.TranSteelName);
                _RCSteel.set_SelectedName(butl.IRCSteelType.I_ST_LONGITUDINAL, m_Settings.LongSteelName);

                // Refresh is locked while bars are added one by one and restored afterwards.
                _Lock = _Reinforcement.LockRefresh(true);
                // Existing bars are removed first, so an export replaces the reinforcement instead
                // of adding to it.
                _Reinforcement.RemoveAll();

                butl.RCReinforcingBar _Bar;
                foreach (RebarLayout _P1 in _PointsLong)
                {
                    // Every position in a layout gets its own bar with the same shape, diameter,
                    // attributes, directions and span; only the position differs.
                    for (int i = 0; i < _P1.AsReadOnlyPositions().Count; i++)
                    {
                        // The layout diameter is translated through the REX-to-Robot diameter
                        // table, and a diameter with no table match is passed as 0.0.
                        _Bar = _Reinforcement.Bars.Add((short)_P1.GetShapeCode(), _P1.GetBarType(), _P1.GetBarSubType(), myGet3DiameterForRobot(_P1.GetDiameter()), _P1.GetBendRadius());

                        foreach (LabeledValue keyvalue in _P1.AsReadOnlyAttributes())
                        {
                            _Bar.SetAttribute(keyvalue.GetName(), keyvalue.GetValue());
                        }

                        _Bar.SteelType = butl.IRCSteelType.I_ST_LONGITUDINAL;
                        // The first three arguments are the layout's X direction and the last
                        // three its Y direction.
                        _Bar.SetDirections(_P1.GetDirectionX().GetX(),
                                        _P1.GetDirectionX().GetY(),
                                        _P1.GetDirectionX().GetZ(),
                                         _P1.GetDirectionY().GetX(),
                                         _P1.GetDirectionY().GetY(),
                                         _P1.GetDirectionY().GetZ());

                        _Bar.Position.X = _P1.AsReadOnlyPositions()[i].GetX();
                        _Bar.Position.Y = _P1.AsReadOnlyPositions()[i].GetY();
                        _Bar.Position.Z = _P1.AsReadOnlyPositions()[i].GetZ();

                        _Bar.Span = (short)_P1.GetSpan();

                    }

                }


                // Transverse layouts follow the same steps as the longitudinal ones, differing
                // only in the steel type set on each bar.
                foreach (RebarLayout _P1 in _PointsTrans)
                {
                    for (int i = 0; i < _P1.AsReadOnlyPositions().Count; i++)
                    {
                        _Bar = _Reinforcement.Bars.Add((short)_P1.GetShapeCode(), _P1.GetBarType(), _P1.GetBarSubType(), myGet3DiameterForRobot(_P1.GetDiameter()), _P1.GetBendRadius());

                        foreach (LabeledValue keyvalue in _P1.AsReadOnlyAttributes())
                        {
                            _Bar.SetAttribute(keyvalue.GetName(), keyvalue.GetValue());
                        }

                        _Bar.SteelType = butl.IRCSteelType.I_ST_TRANSVERSE;
                        _Bar.SetDirections(_P1.GetDirectionX().GetX(),
                                        _P1.GetDirectionX().GetY(),
                                        _P1.GetDirectionX().GetZ(),
                                         _P1.GetDirectionY().GetX(),
                                        _P1.GetDirectionY().GetY(),
                                         _P1.GetDirectionY().GetZ());

                        _Bar.Position.X = _P1.AsReadOnlyPositions()[i].GetX();
                        _Bar.Position.Y = _P1.AsReadOnlyPositions()[i].GetY();
                        _Bar.Position.Z = _P1.AsReadOnlyPositions()[i].GetZ();

                        _Bar.Span = (short)_P1.GetSpan();
                    }

                }

            }
            catch (Exception)
            {
            }

            // Runs after the try block on both success and failure.
            _Reinforcement.LockRefresh(_Lock);
            _Reinforcement.Freeze(m_Settings.IsFreezed);

            m_RobotApp.Interactive = 1;

        }

        /// <summary>
        /// Replaces all bars using each shape's own WriteBars. Diameters are not translated here,
        /// unlike in ApplyBarPlacements. Errors are swallowed, and the lock restore and freeze
        /// still run.
        /// </summary>
        public void ApplyBarGroupsBySteel(ref butl.RCReinforcement _Reinforcement, ref butl.RCSteel _RCSteel, ref List<RebarShape2> _PointsLong, ref List<RebarShape2> _PointsTrans)
        {
            bool _Lock = false;

            m_RobotApp.Interactive = 0;
            try
            {
                _RCSteel.set_SelectedName(butl.IRCSteelType.I_ST_TRANSVERSE, m_Settings.TranSteelName);
                _RCSteel.set_SelectedName(butl.IRCSteelType.I_ST_LONGITUDINAL, m_Settings.LongSteelName);

                _Lock = _Reinforcement.LockRefresh(true);
                _Reinforcement.RemoveAll();

                foreach (RebarShape2 _P1 in _PointsLong)
                {
                    // The steel type is set on the shape before WriteBars, so the bars it writes
                    // carry the longitudinal type.
                    _P1.SetSteelType(butl.IRCSteelType.I_ST_LONGITUDINAL);
                    _P1.WriteBars(_Reinforcement.Bars);
                }
                foreach (RebarShape2 _P1 in _PointsTrans)
                {
                    _P1.SetSteelType(butl.IRCSteelType.I_ST_TRANSVERSE);
                    _P1.WriteBars(_Reinforcement.Bars);
                }
            }
            catch (Exception)
            {
            }

            _Reinforcement.LockRefresh(_Lock);
            _Reinforcement.Freeze(m_Settings.IsFreezed);

            m_RobotApp.Interactive = 1;

        }

        /// <summary>
        /// Variant that also fills the steel's diameter lists and reports progress. Interactive is
        /// switched off and on, and errors shown in a message box, only when _Progress is not null,
        /// so a null progress runs silently with Interactive unchanged.
        /// </summary>
        public void ApplyBarPlacementsWithProgress(ref butl.RCReinforcement _Reinforcement, ref butl.RCSteel _RCSteel, ref List<RebarLayout> _PointsLong, ref List<RebarLayout> _PointsTrans, IREXProgress _Progress)
        {
            bool _Lock = false;

            if (_Progress != null)
                m_RobotApp.Interactive = 0;
            try
            {
                _RCSteel.set_SelectedName(butl.IRCSteelType.I_ST_TRANSVERSE, m_Settings.TranSteelName);
                _RCSteel.set_SelectedName(butl.IRCSteelType.I_ST_LONGITUDINAL, m_Settings.LongSteelName);

                // Every ROBOTdiams value is added to both the longitudinal and transverse diameter
                // lists, without checking whether it is already there.
                foreach (double _Diameter in m_Settings.ROBOTdiams)
                {
                    _RCSteel.get_BarDiameters(butl.IRCSteelType.I_ST_LONGITUDINAL).Add(_Diameter);
                    _RCSteel.get_BarDiameters(butl.IRCSteelType.I_ST_TRANSVERSE).Add(_Diameter);
                }

                // One progress step covers the steel setup; the bar steps come from
                // CreateBarWithProgress.
                if (_Progress != null)
                    _Progress.Step();

                _Lock = _Reinforcement.LockRefresh(true);
                _Reinforcement.RemoveAll();

                foreach (RebarShape2 _P1 in _PointsLong)
                {
                    _P1.SetSteelType(butl.IRCSteelType.I_ST_LONGITUDINAL);
                    // The diameter is translated through the REX-to-Robot table before bars are
                    // created, as in ApplyBarPlacements.
                    _P1.CreateBarWithProgress(_Reinforcement.Bars, myGet3DiameterForRobot(_P1.GetDiameter()), _Progress);
                }
                foreach (RebarShape2 _P1 in _PointsTrans)
                {
                    _P1.SetSteelType(butl.IRCSteelType.I_ST_TRANSVERSE);
                    _P1.CreateBarWithProgress(_Reinforcement.Bars, myGet3DiameterForRobot(_P1.GetDiameter()), _Progress);
                }
            }
            catch (Exception _ex)
            {
                if (_Progress != null)
                    MessageBox.Show(_ex.Message);
            }

            _Reinforcement.LockRefresh(_Lock);
            _Reinforcement.Freeze(m_Settings.IsFreezed);

            if (_Progress != null)
                m_RobotApp.Interactive = 1;
        }

        /// <summary>
        /// Adds each shape's diameter to _BarDiameters unless an existing entry lies within 0.00001
        /// of it. With entries [0.012, 0.016] and shapes of 0.016 and 0.020, only 0.020 is added.
        /// The raw shape diameter is compared and added, with no table translation.
        /// </summary>
        internal void AddMissingDiameters(ref butl.IRCBarDiameters _BarDiameters, ref List<RebarShape2> _Points)
        {
            bool _IsDiameter;

            foreach (RebarShape2 _Point in _Points)
            {
                _IsDiameter = false;
                foreach (double _Diameter in _BarDiameters)
                {
                    if (Math.Abs(_Diameter - _Point.GetDiameter()) < 0.00001)
                    {
                        _IsDiameter = true;
                        break;
                    }
                }

                if (!_IsDiameter)
                    _BarDiameters.Add(_Point.GetDiameter());
            }

        }

        /// <summary>
        /// Shortcut for ApplyReinforcementMode in Alternate mode.
        /// </summary>
        public void ApplyReinforcement(ref butl.RCReinforcement _Reinforcement, ref butl.RCSteel _RCSteel, ref List<RebarShape2> _PointsLong, ref List<RebarShape2> _PointsTrans, IREXProgress _Progress)
        {
            ApplyReinforcementMode(ref _Reinforcement, ref _RCSteel, ref _PointsLong, ref _PointsTrans, _Progress, ExportMode.Alternate);
        }

        /// <summary>
        /// Adds bars for all shapes without calling RemoveAll, so bars already in _Reinforcement
        /// stay. Steel grades are changed only when they differ from the settings, missing
        /// diameters are registered before any bar is written, and raw shape diameters are passed
        /// to bar creation. Interactive, message boxes and progress steps apply only when _Progress
        /// is not null.
        /// </summary>
        public void ApplyReinforcementMode(ref butl.RCReinforcement _Reinforcement, ref butl.RCSteel _RCSteel, ref List<RebarShape2> _PointsLong, ref List<RebarShape2> _PointsTrans, IREXProgress _Progress, ExportMode _Mode)
        {
            bool _Lock = false;
            // Passed to BuildBars and CopyBars as their last argument; only Standard gives true.
            bool _IsStandard = _Mode == ExportMode.Standard;

            if (_Progress != null)
                m_RobotApp.Interactive = 0;
            try
            {
                if (_RCSteel.get_SelectedName(butl.IRCSteelType.I_ST_TRANSVERSE) != m_Settings.TranSteelName)
                {
                    _RCSteel.set_SelectedName(butl.IRCSteelType.I_ST_TRANSVERSE, m_Settings.TranSteelName);
                }
                if (_RCSteel.get_SelectedName(butl.IRCSteelType.I_ST_LONGITUDINAL) != m_Settings.LongSteelName)
                {
                    _RCSteel.set_SelectedName(butl.IRCSteelType.I_ST_LONGITUDINAL, m_Settings.LongSteelName);
                }

                butl.IRCBarDiameters _LongDiameters = _RCSteel.get_BarDiameters(butl.IRCSteelType.I_ST_LONGITUDINAL );

                // Diameters are registered before bars are built, so each bar's diameter is
                // already in the steel's list for its type.
                AddMissingDiameters(ref _LongDiameters, ref _PointsLong);

                butl.IRCBarDiameters _TransDiameters = _RCSteel.get_BarDiameters(butl.IRCSteelType.I_ST_TRANSVERSE);
                AddMissingDiameters(ref _TransDiameters, ref _PointsTrans);

                if (_Progress != null)
                    _Progress.Step();


                _Lock = _Reinforcement.LockRefresh(true);

                if (_Progress != null)
                    m_RobotApp.Interactive = 0;

                // Track the previous longitudinal shape and the bar it produced. When
                // IsSameBarSettings reports the current shape matches the previous one, the bars
                // are copied from that bar instead of built from scratch. On the first shape the
                // previous shape passed in is null.
                butl.RCReinforcingBar _LastBar = null;
                RebarShape2 _LastPoint = null;

                foreach (RebarShape2 _P1 in _PointsLong)
                {
                    _P1.SetSteelType(butl.IRCSteelType.I_ST_LONGITUDINAL);

                    if (RebarShape2.IsSameBarSettings(_P1, _LastPoint))
                    {
                        _LastBar = _P1.CopyBars(_LastBar, _Reinforcement.Bars, _P1.GetDiameter(), _Progress, _IsStandard);
                    }
                    else
                    {
                        _LastBar = _P1.BuildBars(_Reinforcement.Bars, _P1.GetDiameter(), _Progress, _IsStandard);
                    }
                    _LastPoint = _P1;
                }

                // Cleared so nothing from the longitudinal pass carries over; transverse shapes
                // are always built with BuildBars.
                _LastPoint = null;
                _LastBar = null;

                foreach (RebarShape2 _P1 in _PointsTrans)
                {
                    _P1.SetSteelType(butl.IRCSteelType.I_ST_TRANSVERSE);
                    _LastBar = _P1.BuildBars(_Reinforcement.Bars, _P1.GetDiameter(), _Progress, _IsStandard);
                    _LastPoint = _P1;
                }

            }
            catch (Exception _ex)
            {
                // Interactive is restored here on error and again after the block; both happen
                // only with a progress object.
                if (_Progress != null)
                {
                    MessageBox.Show(_ex.Message);
                    m_RobotApp.Interactive = 1;
                }

            }

            // Runs after the try block whether or not an exception occurred, as in the other apply
            // methods.
            _Reinforcement.LockRefresh(_Lock);
                _Reinforcement.Freeze( m_Settings.IsFreezed );

            if (_Progress != null)
                m_RobotApp.Interactive = 1;

        }

        /// <summary>
        /// Writes a multi-span rectangular beam. _ClearSpacings holds one support width per
        /// support, so it needs at least _Spans.Count + 1 entries: entry i lies left of span i and
        /// entry i + 1 right of it. _SupportKinds is indexed the same way. Too short a list throws,
        /// which returns false with Interactive left at 0.
        /// </summary>
        public bool SetBeamGeometry(ref RCBeam rcBeam, List<double> _Spans, List<double> _ClearSpacings, List<SupportKind> _SupportKinds, double _Width, double _Height, MaterialData _Material)
        {
            try
            {
                m_RobotApp.Interactive = 0;

                // The material's height field carries fck in Pa (see CreateConcreteMaterial), so
                // only materials with a strength above 1 change the concrete.
                if (_Material != null && _Material.height > 1)
                {
                    butl.RCConcrete _Concrete = (butl.RCConcrete)rcBeam.Concrete;
                    _Concrete.CharacteristicStrength = GetCharacteristicStrength(_Material);
                }
                // Cantilevers are cleared before they are set conditionally below, so one left
                // from an earlier geometry does not survive.
                rcBeam.Geometry.LeftCantilever = false;
                rcBeam.Geometry.RightCantilever = false;
                // The geometry is first reduced to one span, whose two supports get a width of
                // 0.2, before the real span count is set.
                rcBeam.Geometry.SpanNumber = 1;
                RCBeamSpan _Span = rcBeam.Geometry.get_Span(1);
                ( _Span.LeftSupport as IRCBeamSupport ).Width = 0.2;
                ( _Span.RightSupport as IRCBeamSupport ).Width = 0.2;


                short _SpanCount = (short)_Spans.Count;

                // A support width under 0.001 at either end turns that end into a cantilever.
                if (_ClearSpacings[0] < 0.001)
                    rcBeam.Geometry.LeftCantilever = true;
                if (_ClearSpacings[_Spans.Count] < 0.001)
                    rcBeam.Geometry.RightCantilever = true;

                rcBeam.Geometry.SpanNumber = _SpanCount;

                for (short i = 0; i < _Spans.Count; i++)
                {
                    _Span = rcBeam.Geometry.get_Span((short)(i + 1));
                    // Clear span length is the axis length minus half of each adjacent support.
                    // With spans [6.0, 4.0] and clear spacings [0.3, 0.4, 0.0], span 1 is 6.0 -
                    // 0.15 - 0.2 = 5.65 and span 2 is 4.0 - 0.2 - 0 = 3.8, with a right
                    // cantilever.
                    _Span.Length = _Spans[i] - 0.5 * _ClearSpacings[i] - 0.5 * _ClearSpacings[i + 1];
                    // Supports of width 0.001 or less are not touched, so their width and type
                    // stay as they were.
                    if (_ClearSpacings[i] > 0.001)
                    {
                        ( _Span.LeftSupport as IRCBeamSupport ).Width = _ClearSpacings[i];

                        // Fixed maps to I_BST_FREE_FIXED, Pinned to I_BST_FIXED_FREE and Free to
                        // I_BST_FIXED_FIXED; any other value leaves the type unchanged.
                        switch (_SupportKinds[i])
                        {
                            case SupportKind.Fixed:
                                ( _Span.LeftSupport as IRCBeamSupport ).Type = IRCBeamSupportType.I_BST_FREE_FIXED;
                                break;
                            case SupportKind.Pinned:
                                ( _Span.LeftSupport as IRCBeamSupport ).Type = IRCBeamSupportType.I_BST_FIXED_FREE;
                                break;
                            case SupportKind.Free:
                                ( _Span.LeftSupport as IRCBeamSupport ).Type = IRCBeamSupportType.I_BST_FIXED_FIXED;
                                break;
                        }
                    }

                    if (_ClearSpacings[i + 1] > 0.001)
                    {
                        ( _Span.RightSupport as IRCBeamSupport ).Width = _ClearSpacings[i + 1];

                        switch (_SupportKinds[i+1])
                        {
                            case SupportKind.Fixed:
                                ( _Span.RightSupport as IRCBeamSupport ).Type = IRCBeamSupportType.I_BST_FREE_FIXED;
                                break;
                            case SupportKind.Pinned:
                                ( _Span.RightSupport as IRCBeamSupport ).Type = IRCBeamSupportType.I_BST_FIXED_FREE;
                                break;
                            case SupportKind.Free:
                                ( _Span.RightSupport as IRCBeamSupport ).Type = IRCBeamSupportType.I_BST_FIXED_FIXED;
                                break;
                        }
                    }

                    // Only the first segment of each span is given the section, so each span is
                    // treated as having one uniform section.
                    RCBeamSegment _Seg = _Span.get_Segment(1);
                    _Seg.SectionType = IRCBeamSectionType.I_HST_RECTANGLE;
                    // The section dimension named width receives _Height, and both connection
                    // dimensions receive _Width; ValidateBeamGeometry reads them back under the
                    // same pairing.
                    _Seg.set_Dim( IRCBeamSectionDim.I_BSD_WIDTH, _Height );
                    _Seg.set_Dim( IRCBeamSectionDim.I_BSD_CONNECTION_BOT, _Width );
                    _Seg.set_Dim( IRCBeamSectionDim.I_BSD_CONNECTION_TOP, _Width );
                }

                rcBeam.Geometry.UpdateInternalGeometryData(); //Updates geometry
                m_RobotApp.Interactive = 1;

                return true;
            }
            catch (Exception)
            {

                return false;
            }

        }

        /// <summary>
        /// Checks whether the beam already matches the given spans, supports and section, each
        /// within 0.001. It mirrors SetBeamGeometry: the expected clear length subtracts half of
        /// each adjacent support width, except at an end that is a cantilever. The out values hold
        /// the section read from the last span compared, or 0 if it fails before any section is
        /// read.
        /// </summary>
        public bool ValidateBeamGeometry(ref RCBeam rcBeam, List<double> _Spans, List<double> _ClearSpacings, double _Width, double _Height, out double _OutWidth, out double _OutHeight)
        {
            double _Tolerance = 0.001;

            _OutWidth = 0;
            _OutHeight = 0;

            try
            {
                if (rcBeam.Geometry.SpanNumber != _Spans.Count)
                    return false;

                // A cantilever end in the project must have near-zero clear spacing in the input;
                // the reverse case is not checked here.
                if (rcBeam.Geometry.LeftCantilever && _ClearSpacings[0] > 0.001)
                    return false;

                if (rcBeam.Geometry.RightCantilever && _ClearSpacings[_Spans.Count] > 0.001)
                    return false;

                for (short i = 0; i < _Spans.Count; i++)
                {
                    RCBeamSpan _Span = rcBeam.Geometry.get_Span((short)(i + 1));
                    double _Len;
                    _Len = 0.0;
                    _Len = _Spans[i];
                    // At the first span a left cantilever skips both the half-width subtraction
                    // and the left support check; inner supports are always checked.
                    if ( i == 0 )
                    {
                        if( !rcBeam.Geometry.LeftCantilever )
                        {
                            _Len -= 0.5 * _ClearSpacings[i];
                            if ( Math.Abs((_Span.LeftSupport as IRCBeamSupport).Width - _ClearSpacings[i]) > _Tolerance)
                                return false;
                        }
                    }
                    else
                    {
                        _Len -= 0.5 * _ClearSpacings[i];
                        if (Math.Abs((_Span.LeftSupport as IRCBeamSupport).Width - _ClearSpacings[i]) > _Tolerance)
                            return false;
                    }

                    if (i == _Spans.Count-1 )
                    {
                        if (!rcBeam.Geometry.RightCantilever)
                        {
                            _Len -= 0.5 * _ClearSpacings[i+1];
                            if (Math.Abs((_Span.RightSupport as IRCBeamSupport).Width - _ClearSpacings[i + 1]) > _Tolerance)
                                return false;
                        }
                    }
                    else
                    {
                        _Len -= 0.5 * _ClearSpacings[i+1];
                        if (Math.Abs((_Span.RightSupport as IRCBeamSupport).Width - _ClearSpacings[i + 1]) > _Tolerance)
                            return false;
                    }

                    // Example: span 6.0 with supports 0.3 and 0.4 expects a stored length within
                    // 0.001 of 5.65.
                    if( Math.Abs(_Span.Length - _Len) > _Tolerance )
                        return false;

                    // Section dimensions use the same pairing as SetBeamGeometry: the width
                    // dimension holds the height, and both connection dimensions hold the width.
                    RCBeamSegment _Seg = _Span.get_Segment(1);
                    //test sections equal
                    _OutWidth = _Seg.get_Dim( IRCBeamSectionDim.I_BSD_CONNECTION_BOT );
                    _OutHeight = _Seg.get_Dim( IRCBeamSectionDim.I_BSD_WIDTH );
                    if (Math.Abs(_Height - _OutHeight) > _Tolerance)
                        return false;

                    if( Math.Abs(_Width - _OutWidth) > _Tolerance)
                        return false;

                    if (Math.Abs(_Width - _Seg.get_Dim(IRCBeamSectionDim.I_BSD_CONNECTION_TOP)) > _Tolerance)
                        return false;
                }

                return true;
            }
            catch (Exception)
            {
                return false;
            }

        }

        /// <summary>
        /// Writes the common column dimensions and then the section type with its own dimensions.
        /// _h goes to both WIDTH and WIDTH_SEC, _b to DEPTH and _L to HEIGHT. The common dimensions
        /// are written before the switch, so an unsupported section type still changes them before
        /// false is returned.
        /// </summary>
        public bool SetColumnGeometry(ref RCColumn rcColumn, REX.Common.Geometry.REXSectionType _SectionType, double _h, double _b, double _L, double _bb, double _hb, double _D, double _t, double _bt, double _tb, double _ht, MaterialData _Material)
        {

            try
            {
                m_RobotApp.Interactive = 0;

                if (_Material != null && _Material.height > 1)
                {
                    butl.RCConcrete _Concrete = (butl.RCConcrete)rcColumn.Concrete;
                    _Concrete.CharacteristicStrength = GetCharacteristicStrength(_Material);
                }
                rcColumn.Geometry.set_Dim( IRCColumnDimensionType.I_CDT_WIDTH, _h );
                rcColumn.Geometry.set_Dim(IRCColumnDimensionType.I_CDT_WIDTH_SEC, _h);
                rcColumn.Geometry.set_Dim( IRCColumnDimensionType.I_CDT_DEPTH, _b );
                rcColumn.Geometry.set_Dim( IRCColumnDimensionType.I_CDT_HEIGHT, _L );

                switch (_SectionType)
                {
                    // Rectangular uses _bb and _hb, Circular only _D, L-shape _bb, _hb, _t and
                    // _tb, and I-shape adds _bt and _ht; ValidateColumnGeometry compares the same
                    // sets.
                    case REX.Common.Geometry.REXSectionType.Rectangular:
                    {
                        rcColumn.Geometry.Section = IRCColumnSectionType.I_HST_RECTANGLE;
                        rcColumn.Geometry.set_Dim( IRCColumnDimensionType.I_CDT_WIDTH_BOT, _bb );
                        rcColumn.Geometry.set_Dim( IRCColumnDimensionType.I_CDT_HEIGHT_BOT, _hb );
                    }
                    break;
                    case REX.Common.Geometry.REXSectionType.Circular:
                    {
                        rcColumn.Geometry.Section = IRCColumnSectionType.I_HST_CIRC;
                        rcColumn.Geometry.set_Dim( IRCColumnDimensionType.I_CDT_DIAMETER, _D );
                    }
                    break;
                    case REX.Common.Geometry.REXSectionType.LShape:
                    {
                        rcColumn.Geometry.Section = IRCColumnSectionType.I_HST_L;
                        rcColumn.Geometry.set_Dim( IRCColumnDimensionType.I_CDT_WIDTH_BOT, _bb );
                        rcColumn.Geometry.set_Dim( IRCColumnDimensionType.I_CDT_HEIGHT_BOT, _hb );
                        rcColumn.Geometry.set_Dim( IRCColumnDimensionType.I_CDT_THICK_A, _t );
                        rcColumn.Geometry.set_Dim( IRCColumnDimensionType.I_CDT_THICK_B, _tb );
                    }
                    break;
                    case REX.Common.Geometry.REXSectionType.IShape:
                    {
                        rcColumn.Geometry.Section = IRCColumnSectionType.I_HST_I;
                        rcColumn.Geometry.set_Dim( IRCColumnDimensionType.I_CDT_WIDTH_BOT, _bb );
                        rcColumn.Geometry.set_Dim( IRCColumnDimensionType.I_CDT_HEIGHT_BOT, _hb );
                        rcColumn.Geometry.set_Dim( IRCColumnDimensionType.I_CDT_THICK_A, _t );
                        rcColumn.Geometry.set_Dim( IRCColumnDimensionType.I_CDT_THICK_C, _bt );
                        rcColumn.Geometry.set_Dim( IRCColumnDimensionType.I_CDT_THICK_B, _tb );
                        rcColumn.Geometry.set_Dim( IRCColumnDimensionType.I_CDT_HEIGHT_TOP, _ht );
                    }
                    break;
                    default:
                    {
                        m_RobotApp.Interactive = 1;
                        return false;
                    }
                }

                    m_RobotApp.Interactive = 1;
                    return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Returns true only when the stored section type matches _SectionType, that section's own
        /// dimensions match within 0.001, and WIDTH, DEPTH and HEIGHT match _h, _b and _L.
        /// WIDTH_SEC is not compared. Exceptions and unknown section types give false.
        /// </summary>
        public bool ValidateColumnGeometry(ref RCColumn rcColumn, REX.Common.Geometry.REXSectionType _SectionType, double _h, double _b, double _L, double _bb, double _hb, double _D, double _t, double _bt, double _tb, double _ht)
        {
            double _Tolerance = 0.001;

            try
            {

                switch (rcColumn.Geometry.Section)
                {
                    case IRCColumnSectionType.I_HST_RECTANGLE:
                    {
                        if (_SectionType != REX.Common.Geometry.REXSectionType.Rectangular)
                            return false;
                        if (Math.Abs(rcColumn.Geometry.get_Dim(IRCColumnDimensionType.I_CDT_WIDTH_BOT) - _bb) > _Tolerance ||
                            Math.Abs(rcColumn.Geometry.get_Dim(IRCColumnDimensionType.I_CDT_HEIGHT_BOT) - _hb) > _Tolerance)
                                return false;
                    }
                    break;
                    case IRCColumnSectionType.I_HST_CIRC:
                    {
                        if (_SectionType != REX.Common.Geometry.REXSectionType.Circular)
                            return false;
                        if (Math.Abs(rcColumn.Geometry.get_Dim(IRCColumnDimensionType.I_CDT_DIAMETER) - _D) > _Tolerance)
                            return false;
                    }
                    break;
                    case IRCColumnSectionType.I_HST_L:
                    {
                        if (_SectionType != REX.Common.Geometry.REXSectionType.LShape)
                            return false;

                        if (Math.Abs(rcColumn.Geometry.get_Dim(IRCColumnDimensionType.I_CDT_WIDTH_BOT) - _bb) > _Tolerance ||
                            Math.Abs(rcColumn.Geometry.get_Dim(IRCColumnDimensionType.I_CDT_HEIGHT_BOT) - _hb) > _Tolerance ||
                            Math.Abs(rcColumn.Geometry.get_Dim(IRCColumnDimensionType.I_CDT_THICK_A) - _t) > _Tolerance ||
                            Math.Abs(rcColumn.Geometry.get_Dim(IRCColumnDimensionType.I_CDT_THICK_B) - _tb) > _Tolerance)
                                return false;
                    }
                    break;
                    case IRCColumnSectionType.I_HST_I:
                    {
                        if (_SectionType != REX.Common.Geometry.REXSectionType.IShape)
                            return false;

                        if (Math.Abs(rcColumn.Geometry.get_Dim(IRCColumnDimensionType.I_CDT_WIDTH_BOT) - _bb) > _Tolerance ||
                            Math.Abs(rcColumn.Geometry.get_Dim(IRCColumnDimensionType.I_CDT_HEIGHT_BOT) - _hb) > _Tolerance ||
                            Math.Abs(rcColumn.Geometry.get_Dim(IRCColumnDimensionType.I_CDT_THICK_A) - _t) > _Tolerance ||
                            Math.Abs(rcColumn.Geometry.get_Dim(IRCColumnDimensionType.I_CDT_THICK_C) - _bt) > _Tolerance ||
                            Math.Abs(rcColumn.Geometry.get_Dim(IRCColumnDimensionType.I_CDT_THICK_B) - _tb) > _Tolerance ||
                            Math.Abs(rcColumn.Geometry.get_Dim(IRCColumnDimensionType.I_CDT_HEIGHT_TOP) - _ht) > _Tolerance)
                                return false;
                    }
                    break;
                    default:
                    {
                        return false;
                    }
                }

                if (Math.Abs(rcColumn.Geometry.get_Dim(IRCColumnDimensionType.I_CDT_WIDTH) - _h) < _Tolerance &&
                    Math.Abs(rcColumn.Geometry.get_Dim(IRCColumnDimensionType.I_CDT_DEPTH) - _b) < _Tolerance &&
                    Math.Abs(rcColumn.Geometry.get_Dim(IRCColumnDimensionType.I_CDT_HEIGHT) - _L) < _Tolerance)
                        return true;

                    return false;
            }
            catch (Exception)
            {
                return false;
            }

        }

        /// <summary>
        /// Writes a single footing, square or rectangular, with its plinth, strip, rotation,
        /// eccentricity and body dimensions. Interactive is switched off only while the concrete
        /// strength is written; the geometry writes run with Interactive at 1. The rotation about X
        /// takes _AngleLocY and the rotation about Y takes _AngleLocX.
        /// </summary>
        public bool SetFootGeometry(ref RCFoot _Base, bool _Squared, double _Xa, double _Ya, double _a, double _br, double _B, double _tb, double _Xb, double _Yb, double _e1, double _e2, double _AngleLocY, double _AngleLocX, MaterialData _Material)
        {

            try
            {
                m_RobotApp.Interactive = 0;
                if (_Material != null && _Material.height > 1)
                {
                    butl.RCConcrete _Concrete = (butl.RCConcrete)_Base.Concrete;
                    _Concrete.CharacteristicStrength = GetCharacteristicStrength(_Material);
                }
                m_RobotApp.Interactive = 1;

                _Base.Geometry.FoundationType = IRCFootFoundationType.I_FFT_SINGLE;

                if (_Squared)
                    _Base.Geometry.Shape = IRCFootShape.I_FST_SQUARE;
                else
                    _Base.Geometry.Shape = IRCFootShape.I_FST_RECT;

                _Base.Geometry.set_Dim(IRCFootDimensionType.I_FDT_BC_PLINTH_WIDTH, _Xa);
                _Base.Geometry.set_Dim(IRCFootDimensionType.I_FDT_BC_PLINTH_DEPTH, _Ya);
                _Base.Geometry.set_Dim(IRCFootDimensionType.I_FDT_STR_WIDTH, _Xb);
                _Base.Geometry.set_Dim(IRCFootDimensionType.I_FDT_STR_DEPTH, _Yb);
                _Base.Geometry.set_Dim(IRCFootDimensionType.I_FDT_ROTATION_ANGLE_X, _AngleLocY);
                _Base.Geometry.set_Dim(IRCFootDimensionType.I_FDT_ROTATION_ANGLE_Y, _AngleLocX);
                _Base.Geometry.set_Dim(IRCFootDimensionType.I_FDT_BC_RELATED_TO_MIDDLE_X, _e1);
                _Base.Geometry.set_Dim(IRCFootDimensionType.I_FDT_BC_RELATED_TO_MIDDLE_Y, _e2);
                _Base.Geometry.set_Dim(IRCFootDimensionType.I_FDT_DEPTH, _a);
                _Base.Geometry.set_Dim(IRCFootDimensionType.I_FDT_HEIGHT, _br);
                _Base.Geometry.set_Dim(IRCFootDimensionType.I_FDT_WIDTH, _B);
                _Base.Geometry.set_Dim(IRCFootDimensionType.I_FDT_FOOT_THICK_B, _tb);

                return true;
            }
            catch (Exception)
            {
                return false;
            }

        }

        /// <summary>
        /// Shape must match _Squared. A rectangle compares HEIGHT with _br, a square compares WIDTH
        /// with _B, and both then compare the plinth, strip, rotation, eccentricity and DEPTH
        /// values within 0.001. _tb and _Material are accepted but not compared.
        /// </summary>
        public bool ValidateFootGeometry(ref RCFoot _Base, bool _Squared, double _Xa, double _Ya, double _a, double _br, double _B, double _tb, double _Xb, double _Yb, double _e1, double _e2, double _AngleLocY, double _AngleLocX, MaterialData _Material)
        {

            double _Tolerance = 0.001;

            try
            {
                // test if the footing has the same geometry

                switch (_Base.Geometry.Shape)
                {
                    case IRCFootShape.I_FST_RECT:
                    {
                        if (_Squared)
                            return false;

                        if (Math.Abs(_Base.Geometry.get_Dim(IRCFootDimensionType.I_FDT_HEIGHT) - _br) > _Tolerance)
                                return false;
                    }
                    break;
                    case IRCFootShape.I_FST_SQUARE:
                    {
                        if (!_Squared)
                            return false;
                        if (Math.Abs(_Base.Geometry.get_Dim(IRCFootDimensionType.I_FDT_WIDTH) - _B) > _Tolerance )
                                return false;
                    }
                    break;
                    default:
                    {
                        return false;
                    }
                }


                if (Math.Abs(_Base.Geometry.get_Dim(IRCFootDimensionType.I_FDT_BC_PLINTH_WIDTH) - _Xa) < _Tolerance &&
                    Math.Abs(_Base.Geometry.get_Dim(IRCFootDimensionType.I_FDT_BC_PLINTH_DEPTH) - _Ya) < _Tolerance &&
                    Math.Abs(_Base.Geometry.get_Dim(IRCFootDimensionType.I_FDT_STR_WIDTH) - _Xb) < _Tolerance &&
                    Math.Abs(_Base.Geometry.get_Dim(IRCFootDimensionType.I_FDT_STR_DEPTH) - _Yb) < _Tolerance &&
                    Math.Abs(_Base.Geometry.get_Dim(IRCFootDimensionType.I_FDT_ROTATION_ANGLE_X) - _AngleLocY) < _Tolerance &&
                    Math.Abs(_Base.Geometry.get_Dim(IRCFootDimensionType.I_FDT_ROTATION_ANGLE_Y) - _AngleLocX) < _Tolerance &&
                    Math.Abs(_Base.Geometry.get_Dim(IRCFootDimensionType.I_FDT_BC_RELATED_TO_MIDDLE_X) - _e1) < _Tolerance &&
                    Math.Abs(_Base.Geometry.get_Dim(IRCFootDimensionType.I_FDT_BC_RELATED_TO_MIDDLE_Y) - _e2) < _Tolerance &&
                    Math.Abs(_Base.Geometry.get_Dim(IRCFootDimensionType.I_FDT_DEPTH) - _a) < _Tolerance)
                        return true;

                    return false;
            }
            catch (Exception)
            {
                return false;
            }

        }

        /// <summary>
        /// Builds concrete data from fck in Pa. The depth field is reused for Ecm = 11000 *
        /// (fck_MPa + 8)^0.3 MPa, stored in Pa, and height keeps fck so the geometry setters can
        /// read it back. For fck = 30e6, Ecm is about 32760 MPa, the Eurocode name is "Concrete
        /// 4.5" and the non-Eurocode name is "Concrete 35". Always returns true.
        /// </summary>
        public bool CreateConcreteMaterial(double _fck, bool _IsEurocode, out MaterialData _Material)
        {
            bool _Result = true;
            _Material = new MaterialData();

            _Material.depth = _fck / 1000000.0; // fck in MPa
            _Material.depth = 11000.0 * Math.Pow(_Material.depth + 8, 0.3);  // Ecm in MPa
            _Material.depth *= 1000000.0; // Ecm in Pa
            _Material.height = _fck; // fck in Pa
            _Material.cover = 0.15;
            if (_IsEurocode)
            {
                // Rounds fck / 6.75 MPa to the nearest half: 30e6 / 6.75e6 * 2 = 8.89, rounded to
                // 9, halved to 4.5. Math.Round rounds an exact .5 to the even neighbour.
                double _CC = Math.Round(_fck / 6.75e6 * 2.0) / 2.0;
                _Material.SetName("Concrete " + _CC.ToString());
            }
            else
            {
                // 30 / 0.8 - 0.2 = 37.3, truncated to 37, doubled to 74, divided by 10 and rounded
                // to 7, then times 5 gives 35. The "#" format prints 0 as an empty string, so a
                // result of 0 gives the name "Concrete ".
                int _ACI = (int)((_fck / 1000000.0) / 0.8 - 0.2);
                _ACI *= 2;
                _ACI = (int)(Math.Round((double)_ACI / 10));
                _ACI *= 5;
                _Material.SetName("Concrete " + _ACI.ToString("#"));
            }
            _Material.SetPoissonRatio(0.167);
            _Material.SetThermalExpansion(5.5e-06);
            _Material.SetDensity(24470.0);

            return _Result;
        }

        /// <summary>
        /// Fills a steel material with a fixed set of property values and always returns true.
        /// </summary>
        public bool CreateSteelMaterial(double _Elasticity, out SteelData.SteelMaterial _Material)
        {
            _Material = new SteelData.SteelMaterial();

            _Material.Coefficient = 0.06;
            _Material.SetDensity(490.0);
            _Material.SetThermalExpansion(6.5e-06);
            _Material.ElasticModulus = 29000.0;
            _Material.SafetyFactor = 1.66;

            return true;
        }

        /// <summary>
        /// Rounds the stored fck in Pa to the nearest 100000 Pa: 25,340,000 becomes 253.4, rounded
        /// to 253, giving 25,300,000. An exact .5 rounds to the even neighbour.
        /// </summary>
        public double GetCharacteristicStrength(MaterialData _Material)
        {
            return Math.Round(_Material.height / 100000.0, 0) * 100000.0;
        }


        /// <summary>
        /// Looks up the first REXdiams entry within 0.001 of _Diameter and returns the ROBOTdiams
        /// entry at the same index, so the two lists must be parallel and ROBOTdiams at least as
        /// long. With 0.012 at index 1, a request for 0.0121 returns ROBOTdiams[1]. No match
        /// returns 0.0.
        /// </summary>
        private double myGet3DiameterForRobot(double _Diameter)
        {
            for (int i = 0; i < m_Settings.REXdiams.Count; i++)
            {
                if (Math.Abs(m_Settings.REXdiams[i] - _Diameter) < 0.001)
                    return m_Settings.ROBOTdiams[i];
            }
            return 0.0;
        }

        /// <summary>
        /// Compares the running program's version with _Version as System.Version values. Both
        /// strings must parse as two to four dot-separated numbers, or the constructor throws to
        /// the caller. Components left out count as lower, so "23.0" is below "23.0.0".
        /// </summary>
        public bool IsVersionAtLeast(string _Version)
        {
            System.Version _Ver = new Version(m_RobotApp.ProgramVersion);
            System.Version _VerR = new Version(_Version);

            return (_Ver.CompareTo(_VerR) >= 0);
        }

        public string RobotVersion
        {
            get
            {
                return m_RobotApp.ProgramVersion;
            }
        }

        /// <summary>
        /// Returns true at the first bar whose IsParametric is set; a reinforcement with no bars
        /// gives false.
        /// </summary>
        public static bool HasParametricBars(RobotOM.IRConcrReinforcement _rnf)
        {
            foreach (RobotOM.IRConcrReinforcingBar _bar in _rnf.Bars)
            {
                if (_bar.IsParametric)
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Selects the flag passed to BuildBars and CopyBars in ApplyReinforcementMode;
        /// ApplyReinforcement uses Alternate.
        /// </summary>
        public enum ExportMode
        {
            Standard = 0,
            Alternate = 1
        }

        /// <summary>
        /// Support kinds read by SetBeamGeometry, each mapped to a beam support type there.
        /// </summary>
        public enum SupportKind
        {
            Pinned = 1,
            Fixed = 2,
            Free = 3
        }
    }



}
