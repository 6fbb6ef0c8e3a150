/*
 * Moves a structural model from an Inventor document into Robot through their COM object models,
 * in one of three ways chosen by extMode: export straight from Inventor through a temporary .rtd
 * file, save an .rtd file from Inventor, or load a chosen .rtd file into Robot. A caller sets the
 * context, modes, form, interface type and window handle, then calls execute, which dispatches to
 * saveRTD, loadRTD or importFromIFA, draws the result with setView, logs the outcome and finally
 * calls reset. The Inventor add-in object (theIFA) and the Robot application (theRobot) are cached
 * in fields; the flags IFASet and robotOMSet let each be acquired once until resetReferences or
 * reset re-arms them. Every message passes through Add2Log, which drops repeats and forwards the
 * rest to the REX error list that ShowLog displays.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Reflection;

using System.Globalization;

using Autodesk.REX.Common;
using Autodesk.REX.Controls;


using System.IO;

using RobotOM;

using System.Diagnostics;

using inv = Inventor;
namespace REX.DInventor2Robot
{
    /// <summary>
    /// Holds the per-run settings and cached COM objects; an instance is reused across runs because
    /// execute ends by calling reset.
    /// </summary>
    public class inv2robot
    {
        /// <summary>
        /// Name of the parameter schema in a Robot structure's ExtParams that carries export
        /// attributes; IFASchemaExist, updateSections, getLogFile, getUpdatedSectionsCount and
        /// chkIFARtd look it up, and UPDATE imports name it as the merge source schema.
        /// </summary>
        const string IFASchemaName = "Inventor2RobotSchema";
        const string attrIFAVersionName = "IFAVersion";

        /// <summary>
        /// Parameter names inside that schema: updateSections writes attrUpdateNeeded and
        /// getUpdatedSectionsCount parses attrUpdatedCount.
        /// </summary>
        const string attrUpdateNeeded = "SectUpdateNeeded";
        const string attrUpdatedCount = "SectUpdatedCount";
        const string attrModelCorrectNeeded = "ModelCorrectionNeeded";
        const string attrZAxeCorrectionNeeded = "ZAxeCorrectionNeeded";

        /// <summary>
        /// Keys of the "key=TRUE" entries placed in the RobotNamesArray passed to Structure.Merge;
        /// the two correction keys are added only when the user ticks the matching box in
        /// setParams.
        /// </summary>
        const string attrUseCopyMethod = "UseCopyMethod";
        const string attrCorrectModel = "CorrectModel";
        const string attrCorrectZAxis = "CorrectZAxis";
        
        /// <summary>
        /// Forms the first UPDATE merge option, "MergeFromSchemaId=" followed by IFASchemaName.
        /// </summary>
        const string attrMergeFromSchemaId = "MergeFromSchemaId";

        const string attrObjectName = "Object";
        const string attrSectionName = "Section";
        const string attrRec = "Rec";
        const string attrCase = "Case";
        const string attrNodSup = "NodSup";
        /// <summary>
        /// attrLogFile names the schema parameter holding the path of a text log that Add2Log(ref
        /// RobotStructure, int) replays; attrSect also serves as a line tag in that log.
        /// </summary>
        const string attrLogFile = "LogFile";
        const string attrSect = "SECT";

        /// <summary>
        /// Tags that begin lines of that log file, before LogSeparator; Add2Log maps each tag to a
        /// message level or to a localized text.
        /// </summary>
        const string logWarning = "WARN";
        const string logInfo = "INFO";
        const string logErr = "ERR";
        const string logInfoModCorr = "INFO_MODEL_CORR";
        const string logInfoAxeCorr = "INFO_AXE_CORR";
        const string logInfoModDiff = "INFO_MODEL_DIFF";

        /// <summary>
        /// Only the first ':' splits a log line, so "WARN:bar 3: skipped" gives tag "WARN" and
        /// value "bar 3: skipped".
        /// </summary>
        const char LogSeparator = ':';

        /// <summary>
        /// eMode picks which of saveRTD, loadRTD or importFromIFA execute runs; iMode picks between
        /// building a new Robot project and merging into the open one.
        /// </summary>
        protected extMode eMode;
        protected impMode iMode;
        protected REXInterfaceType type;
        protected IWin32Window wndHandle;
        /// <summary>
        /// Hidden while execute runs and shown again afterwards; setParams also copies its title,
        /// extension and icon into the options dialog.
        /// </summary>
        protected REX.DInventor2Robot.Resources.Dialogs.MainForm mainFormRef;

        /// <summary>
        /// While true, RobotCOMGet may try to create the Robot application object; the first
        /// attempt clears it, and only reset or a failed probe in resetReferences sets it again.
        /// </summary>
        protected bool robotOMSet = true;

        protected IREXSystemErrors REXErrors;
        protected IREXProgress REXPRogress;

        /// <summary>
        /// Messages already forwarded; Add2Log compares against this list so each text reaches the
        /// error list once per run.
        /// </summary>
        protected List<string> REXErrorsLst;

        /// <summary>
        /// Automation object of the Inventor add-in, driven by late binding (InvokeMember) for
        /// CanExportData and ExportData; IFASet plays the same role for it as robotOMSet does for
        /// theRobot.
        /// </summary>
        protected object theIFA = null;
        protected bool IFASet = true;

        /// <summary>
        /// m_inventorApp is assigned only by IFACOMExist, and getInventorApp returns it, so
        /// Inventor calls made through getInventorApp depend on that method having attached first.
        /// </summary>
        protected object m_inventorApp = null;
        protected object m_robotApp = null;

        /// <summary>
        /// Robot application object created by RobotCOMGet and read through getRobot; null means no
        /// usable connection.
        /// </summary>
        protected object theRobot = null;

        /// <summary>
        /// Cleared by RobotVerOK when the Robot version check fails, so callers can report why an
        /// import was refused.
        /// </summary>
        public bool RSAVersionOK = true;

        /// <summary>
        /// Calling reset here gives a fresh instance the same defaults it gets after each run.
        /// </summary>
        public inv2robot()
        {
            reset();
        }

        static inv2robot()
        {
           
        }

        /// <summary>
        /// Restores defaults: import from Inventor, new project, no COM objects, both acquisition
        /// flags armed, no context, and an empty message list so duplicate suppression starts over;
        /// every setter must be called again before the next execute.
        /// </summary>
        public void reset()
        {
            RSAVersionOK = true;
            eMode = extMode.IMPORT_FROM_IFA;
            iMode = impMode.CREATE_NEW;
            theRobot = null;
            robotOMSet = true;
            theIFA = null;
            IFASet = true;
            m_inventorApp = null;
            m_robotApp = null;
            REXErrors = null;
            REXPRogress = null;
            REXErrorsLst = new List<string>();
            wndHandle = null;
            type = REXInterfaceType.REX_IFACE_NONE;
            mainFormRef = null;
        }

        /// <summary>
        /// Must run before anything is logged, because Add2Log discards messages while REXErrors is
        /// null; where the error service supports it, a single error is kept in the list instead of
        /// popping up as a message box.
        /// </summary>
        public void setRexContext(REXContext context)
        {
            REXErrors = context.Engine.System.Errors;
            if (REXErrors is IREXSystemErrors2)
            {
                ((IREXSystemErrors2)REXErrors).OneErrorAsMessageBox = false;
            }

            REXPRogress = context.Engine.System.Tools.Progress;
        }

        public void setExtMode(extMode md)
        {
            eMode = md;
        }

        public void setImpMode(impMode md)
        {
            iMode = md;
        }

        /// <summary>
        /// execute calls Hide and Show on the stored form without a null check, so a form must be
        /// set before execute.
        /// </summary>
        public void setForm(ref REX.DInventor2Robot.Resources.Dialogs.MainForm FormRef)
        {
            mainFormRef = FormRef;
        }

        public void setInterfaceType(REXInterfaceType tp)
        {
            type = tp;
        }

        public void setHandle(IWin32Window hndl)
        {
            wndHandle = hndl;
        }

        /// <summary>
        /// Chooses between the localized texts and the invariant variants in the messages built
        /// below.
        /// </summary>
        public bool isRobotMode()
        {
            return type == REXInterfaceType.REX_IFACE_ROBOT;
        }

        /// <summary>
        /// Checks whether a Robot COM class is registered under the ProgId without connecting, and
        /// reports merge support when it is; only when theRobot is already held does it go on to
        /// RobotCOMGet, which also runs the version check.
        /// </summary>
        public bool robotCOMExist(ref bool mergeExist, bool add2log)
        {
            bool ret = false;
            m_robotApp = null;
            try
            {
                if (m_robotApp == null)
                {
                    // On platforms without a ProgId registry the helper throws rather than
                    // returning null when nothing is registered; the catch below treats that the
                    // same as "not installed".
                    Type robotapp = GetTypeFromProgID("Robot.Application");
                    if (robotapp != null)
                    {
                        ret = true;
                        mergeExist = true;
                        if (theRobot != null)
                        {
                            ret = RobotCOMGet(ref mergeExist, add2log);
                        }
                    }
                    else
                    {
                        if (add2log)
                        {
                            Add2Log(REX.DInventor2Robot.Resources.Strings.Texts.RsaNotInstalledInfo(), REXErrorLevel.REX_MESSAGE_INFO);
                        }

                        ret = false;
                        mergeExist = false;
                    }
                    return ret;
                }
            }
            catch
            {
                {
                    ret = false;
                    if (add2log)
                    {
                        Add2Log(REX.DInventor2Robot.Resources.Strings.Texts.RsaNotInstalledInfo(), REXErrorLevel.REX_MESSAGE_INFO);
                    }
                }
            }

            return ret;
        }

        /// <summary>
        /// Returns true when no Robot is connected, because the version is read only from theRobot;
        /// Connect2RobotIfOpened first attaches if a Robot process is running.
        /// </summary>
        public bool RobotVerOK(ref bool mergeExist, bool add2log)
        {
            bool ret = true;
            try
            {
                Connect2RobotIfOpened(add2log);
                

                if (theRobot != null)
                {
                    // The version becomes major plus minor/10: "23.4.1" gives 23 from the text
                    // before the first dot and 0.4 from "4" between the dots, so R is 23.4.
                    string s = getRobot().ProgramVersion;
                    int p = s.IndexOf('.');
                    double R  = 0.0;
                    // With no dot, or a dot in first position, R stays 0.0 and the check below
                    // fails; a part that does not parse is left out of R.
                    if (p > 0)
                    {
                        s = s.Substring(0, p);
                        try
                        {
                            R = Double.Parse(s, NumberStyles.Any);
                        }
                        catch
                        {
                        }

                        int p2 = getRobot().ProgramVersion.IndexOf('.',p+1);
                        if (p2 > (p+1))
                        {
                            s = getRobot().ProgramVersion.Substring(p+1,p2-p-1);
                            double S2 = 0.0;
                            try
                            {
                                S2 = Double.Parse(s, NumberStyles.Any);
                                R += S2 / 10.0;
                            }
                            catch
                            {
                            }

                        }
                    }

                    // The tolerance absorbs floating error in the sum, so 23.3 itself passes: 23.4
                    // exceeds 23.2999 and sets mergeExist, while 22.0 reaches the next branch,
                    // which logs an error and returns false.
                    const double fHelp = 0.0001;
                    if (R > (23.3 - fHelp))
                    {
                        mergeExist = true;
                    }
                    else if (R < (24.0 - fHelp))
                    {
                        if (add2log)
                        {
                            Add2Log(REX.DInventor2Robot.Resources.Strings.Texts.RsaVersionInfo(), REXErrorLevel.REX_MESSAGE_ERROR);
                        }
                        ret = false;
                        RSAVersionOK = false;
                    }
                    else
                    {
                        if (add2log)
                        {
                            Add2Log(REX.DInventor2Robot.Resources.Strings.Texts.RsaVersionInfo(), REXErrorLevel.REX_MESSAGE_WARNING);
                        }
                    }
                }
                
            }
            catch
            { 
                // Any COM failure while reading the version counts as a failed check.
                ret = false; 
            }
            return ret;
        }

        /// <summary>
        /// Creates the Robot application object only while robotOMSet is armed; later calls reuse
        /// theRobot. mergeExist starts false and is set only by RobotVerOK.
        /// </summary>
        public bool RobotCOMGet(ref bool mergeExist, bool add2log)
        {
            bool ret = false;
            mergeExist = false;
            if (robotOMSet == true)
            {
                robotOMSet = false;
                try
                {
                    theRobot = new RobotApplicationClass();
                    
                }
                catch
                {
                    theRobot = null;
                    if (add2log)
                    {
                        Add2Log(REX.DInventor2Robot.Resources.Strings.Texts.RsaNotInstalledInfo(), REXErrorLevel.REX_MESSAGE_INFO);
                    }
                }
            }
            
            if (theRobot != null)
            {
                ret = true;
                mergeExist = false;
                // RobotVerOK calls Connect2RobotIfOpened, which calls back here only when theRobot
                // is null; theRobot is already set at this point, so there is no recursion.
                if (!RobotVerOK(ref mergeExist, add2log))
                {
                    // The object is dropped but robotOMSet stays cleared, so later calls fail at
                    // once until reset re-arms the flag.
                    theRobot = null;
                    ret = false;
                }
            }
            else
            {
                if (add2log)
                {
                    Add2Log(REX.DInventor2Robot.Resources.Strings.Texts.RsaNotInstalledInfo(), REXErrorLevel.REX_MESSAGE_INFO);
                }
            }

            return ret;
        }

        /// <summary>
        /// Tries RobotCOMGet only when a process named "Robot" is running and no object is held
        /// yet, so a version check does not create a Robot instance when none is running.
        /// </summary>
        public void Connect2RobotIfOpened(bool add2log)
        {
            Process[] processes = Process.GetProcessesByName("Robot");
            if (processes.Length > 0)
            {
                if (theRobot == null)
                {
                    bool bMerge = false;
                    RobotCOMGet(ref bMerge, add2log);

                }
            }
        }

        /// <summary>
        /// Returns true unless a Robot process is running, the application is visible and
        /// interactive, and its structure holds at least one bar, node or object.
        /// </summary>
        public bool RobotProjEmpty(bool add2log)
        {
            bool ret = true;
            Process[] processes = Process.GetProcessesByName("Robot");
            if (processes.Length > 0)
            {
                if (theRobot == null)
                {
                    bool bMerge = false;
                    RobotCOMGet(ref bMerge, add2log);

                }
                RobotApplication ra = getRobot();
                if ((ra != null) && (ra.Visible != 0) && (ra.Interactive != 0))
                {
                    if (ra.Kernel != null && ra.Kernel.Structure != null)
                    {
                        ret = (ra.Kernel.Structure.Bars.GetAll().Count == 0) &&
                        (ra.Kernel.Structure.Nodes.GetAll().Count == 0) &&
                        (ra.Kernel.Structure.Objects.GetAll().Count == 0);
                    }
                }
                   
            }
            return ret;
        }

        /// <summary>
        /// Needs m_inventorApp, so only IFACOMExist calls it after attaching. It requires the full
        /// or advanced Inventor edition and the activated add-in under the fixed id, then asks
        /// IFACanExport whether the active document has data to export.
        /// </summary>
        protected bool _IFACOMExist(bool add2log, out bool symulationExist)
        {
            bool ret = true;
            symulationExist = false;

            if (((inv.ApplicationEditionEnum)getInventorApp().SoftwareVersion.ProductEdition != inv.ApplicationEditionEnum.kFullInventorApplicationEdition) &&
                ((inv.ApplicationEditionEnum)getInventorApp().SoftwareVersion.ProductEdition != inv.ApplicationEditionEnum.kAdvancedInventorApplicationEdition))
            {
                if (add2log)
                {
                    Add2Log(REX.DInventor2Robot.Resources.Strings.Texts.NoIfaInfo(), REXErrorLevel.REX_MESSAGE_INFO);
                }

                ret = false;

                return ret;
            }

            Inventor.ApplicationAddIn addIn =
                getInventorApp().ApplicationAddIns.get_ItemById("{4E7C0152-6140-419F-B677-0466F03F013D}");
            if (!addIn.Activated)
            {
                if (add2log)
                {
                    Add2Log(
                    REX.DInventor2Robot.Resources.Strings.Texts.NoIfaInfo(),
                    REXErrorLevel.REX_MESSAGE_INFO);
                }
                ret = false;
               
            }
            else
            {
                ret = true;
            }

            if (ret)
            {
                symulationExist = IFACanExport(add2log);
            }

            return ret;
        }


        /// <summary>
        /// Attaches only to an Inventor that is already running and never starts one; on success it
        /// also sets m_inventorApp, which getInventorApp and the path helpers rely on, and through
        /// IFACanExport it may cache theIFA.
        /// </summary>
        public bool IFACOMExist(bool add2log, out bool symulationExist)
        {
            bool ret = false;
            m_inventorApp = null;
            symulationExist = false;

            try
            {
                try
                {
                    m_inventorApp = GetActiveObject("Inventor.Application");
                }
                catch
                { }
                if (m_inventorApp == null) 
                {
                    if (add2log)
                    {
                        Add2Log(
                        REX.DInventor2Robot.Resources.Strings.Texts.InventorNotRunInfo(),
                        REXErrorLevel.REX_MESSAGE_INFO);
                    }

                    // Probing registration only chooses an extra "not installed" message; the
                    // result is false either way.
                    if (GetTypeFromProgID("Inventor.Application") == null)
                    {
                        if (add2log)
                        {
                            Add2Log(
                            REX.DInventor2Robot.Resources.Strings.Texts.InventorNotInstalledInfo(),
                            REXErrorLevel.REX_MESSAGE_INFO);
                        }
                    }

                    ret = false;
                    return ret;
                }

                ret = _IFACOMExist(add2log,out symulationExist);
            }
            catch
            {
                if (add2log)
                {
                    Add2Log(
                    REX.DInventor2Robot.Resources.Strings.Texts.InventorNotRunInfo(),
                    REXErrorLevel.REX_MESSAGE_ERROR);
                }
                ret = false;
            }

            return ret;
        }

        /// <summary>
        /// Does nothing before setRexContext; the message text serves as both id and text, and a
        /// repeat is dropped even when logged at a different level.
        /// </summary>
        public void Add2Log(string msg, REXErrorLevel level)
        {
            if ((REXErrors != null) && (REXErrorsLst != null))
            {
                if (REXErrorsLst.IndexOf(msg) < 0)
                {
                    REXErrorsLst.Add(msg);
                    REXErrors.AddError(msg, msg, null, level);
                }
            }
        }

        /// <summary>
        /// Logs a summary of a structure: the bar count, the count of updated sections, then each
        /// line of the log file named in its schema. A negative expPiecNo means count the bars now,
        /// so -1 with 12 bars reports 12; with zero bars nothing at all is logged, the file
        /// included.
        /// </summary>
        public void Add2Log(ref RobotStructure str, int expPiecNo)
        {
            string LogMsg;

            int pNo = expPiecNo;

            if (pNo < 0)
            {
                pNo = str.Bars.GetAll().Count;
            }

            if (pNo > 0)
            {
                LogMsg = String.Format(isRobotMode() ?
                    REX.DInventor2Robot.Resources.Strings.Texts.StatBarInfo() :
                    REX.DInventor2Robot.Resources.Strings.Texts.StatBarInfoInvariant(),
                    pNo.ToString());

                Add2Log(LogMsg, REXErrorLevel.REX_MESSAGE_INFO);

                // Zero, also when the schema or its value is missing or does not parse, logs no
                // section line.
                int UpdatedSectNo = getUpdatedSectionsCount(ref str);
                if (UpdatedSectNo > 0)
                {
                    LogMsg = String.Format(isRobotMode() ?
                    REX.DInventor2Robot.Resources.Strings.Texts.StatSectInfo() :
                    REX.DInventor2Robot.Resources.Strings.Texts.StatSectInfoInvariant(), 
                    UpdatedSectNo.ToString());

                    Add2Log(LogMsg, REXErrorLevel.REX_MESSAGE_INFO);
                }

                // Empty when the structure has no IFASchemaName schema, which skips the file
                // replay.
                string LogFileTmp = getLogFile(ref str);
                if (LogFileTmp.Length>0)
                {
                    try
                    {
                        // A missing or unreadable file throws into the empty catch below, so the
                        // replay just stops without a message.
                        string[] lines = System.IO.File.ReadAllLines(LogFileTmp);


                        int sep;
                        string l_nam,l_val,l_msg,l_msgVal1,l_msgVal2;

                        foreach(string l in lines)
                        {
                            l.Trim();

                            sep = l.IndexOf(LogSeparator);
                            // A line with no ':' or with ':' in first position is skipped; an
                            // unknown tag falls to the default case and is ignored.
                            if (sep > 0)
                            {
                                l_nam = l.Substring(0, sep);
                                l_val = l.Substring(sep + 1);

                                switch (l_nam)
                                {
                                    case logWarning:
                                        Add2Log(l_val, REXErrorLevel.REX_MESSAGE_WARNING);
                                        break;

                                    case logInfo:
                                        Add2Log(l_val , REXErrorLevel.REX_MESSAGE_INFO);
                                        break;

                                    case logErr:
                                        Add2Log(l_val, REXErrorLevel.REX_MESSAGE_ERROR);
                                        break;

                                    case logInfoModCorr:
                                        l_msg = REX.DInventor2Robot.Resources.Strings.Texts.ModelCorrectedInfo();
                                        Add2Log(l_msg, REXErrorLevel.REX_MESSAGE_INFO);
                                        break;

                                    case logInfoAxeCorr:
                                        // The value must have at least four characters: "abcd"
                                        // gives "ab" and "cd" as the two format arguments, while a
                                        // shorter value throws and the outer catch ends the replay
                                        // of the remaining lines.
                                        l_msgVal1 = l_val.Substring(0, 2);
                                        l_msgVal2 = l_val.Substring(2, 2);

                                        l_msg = String.Format(REX.DInventor2Robot.Resources.Strings.Texts.ZAxisRotatedInfo(), l_msgVal1, l_msgVal2);
                                        Add2Log(l_msg, REXErrorLevel.REX_MESSAGE_INFO);
                                        break;


                                    // One tag produces two separate warnings, both subject to
                                    // duplicate suppression.
                                    case logInfoModDiff:
                                        l_msg = REX.DInventor2Robot.Resources.Strings.Texts.VersionDiffWarning();
                                        Add2Log(l_msg, REXErrorLevel.REX_MESSAGE_WARNING);
                                        l_msg = REX.DInventor2Robot.Resources.Strings.Texts.VersionDiffWarning1();
                                        Add2Log(l_msg, REXErrorLevel.REX_MESSAGE_WARNING);
                                        break;

                                    // The value is a section name, placed into the not-found
                                    // warning.
                                    case attrSect:
                                        l_msg = String.Format(REX.DInventor2Robot.Resources.Strings.Texts.SectionNotFoundWarning(), l_val);
                                        Add2Log(l_msg, REXErrorLevel.REX_MESSAGE_WARNING);
                                        break;
                               
                                    default:
                                       break;
                                }


                            }
                        }
                    }

                    catch
                    {
                    }
                }
            }

        }

        /// <summary>
        /// Turns Inventor's Locale, a Windows locale id, into a culture name, for example 1033 into
        /// "en-US"; m_inventorApp must already be set.
        /// </summary>
        private string getInventorCultureName()
        {
            CultureInfo cultureInfo = new CultureInfo(getInventorApp().Locale);
            return cultureInfo.Name;
        }
      
        /// <summary>
        /// Returns null when Inventor cannot be reached; passing false keeps the check silent, but
        /// it still sets m_inventorApp and may cache theIFA as a side effect.
        /// </summary>
        public string GetCultureInfoName()
        {
            bool bSym = false;
            string tmp = null;
            if (IFACOMExist(false, out bSym))
            {
                tmp = getInventorCultureName();

            }
            
            return tmp;
        }



        /// <summary>
        /// Acquires the add-in automation object once while IFASet is armed, attaching to a running
        /// Inventor or else creating one from its ProgId; on later calls it only reports whether
        /// theIFA is held from an earlier attempt.
        /// </summary>
        public bool IFACOMGet(bool add2log)
        {
            bool ret = false;
            if (IFASet == true)
            {
                IFASet = false;
                try
                {

                    // This application object stays local; getInventorApp keeps reading
                    // m_inventorApp, which only IFACOMExist assigns.
                    Inventor.Application Inventorapp = null;

                    try
                    {
                        Inventorapp = (Inventor.Application) GetActiveObject("Inventor.Application");
                    }
                    catch
                    {
                        Inventorapp = null;
                    }

                    if (Inventorapp == null)
                    {
                        Type inventorapp = GetTypeFromProgID("Inventor.Application");
                        // When no class is registered, GetTypeFromProgID yields null or throws and
                        // CreateInstance then throws; the outer catch clears theIFA and logs the
                        // "not installed" text.
                        Inventorapp = (Inventor.Application) Activator.CreateInstance(inventorapp);

                        if (add2log)
                        {
                            Add2Log(
                            REX.DInventor2Robot.Resources.Strings.Texts.InventorNotInstalledInfo(),
                            REXErrorLevel.REX_MESSAGE_INFO);
                        }

                    }

                    if (Inventorapp != null)
                    {
                        Inventor.ApplicationAddIn addIn =
                        Inventorapp.ApplicationAddIns.get_ItemById("{4E7C0152-6140-419F-B677-0466F03F013D}");
                        if (addIn == null)
                        {
                            if (add2log)
                            {
                                Add2Log(
                                REX.DInventor2Robot.Resources.Strings.Texts.NoIfaInfo(),
                                REXErrorLevel.REX_MESSAGE_INFO);
                            }
                            theIFA = null;
                        }
                        else
                        {
                            bool bAct = addIn.Activated;
                            if (bAct)
                            {
                                // The add-in exposes its automation object only while activated;
                                // otherwise theIFA keeps its earlier value and a warning is
                                // logged.
                                theIFA = (object)addIn.Automation;
                            }
                            else
                            {
                                if (add2log)
                                {
                                    Add2Log(
                                    REX.DInventor2Robot.Resources.Strings.Texts.InventorIfaNotActivatedWarning(),
                                    REXErrorLevel.REX_MESSAGE_WARNING);
                                }
                            }
                        }
                    }

                    
                }
                catch
                {
                    theIFA = null;

                    if (add2log)
                    {
                        Add2Log(
                        REX.DInventor2Robot.Resources.Strings.Texts.InventorNotInstalledInfo(),
                        REXErrorLevel.REX_MESSAGE_INFO);
                    }
                }
            }

            if (theIFA != null)
            {
                ret = true;
            }

            return ret;
        }

        /// <summary>
        /// Asks the add-in through late binding whether the active document can be exported; any
        /// failure, including no cached add-in object, counts as false and logs the "no simulation"
        /// warning.
        /// </summary>
        public bool IFACanExport(bool add2log)
        {
            bool ret = IFACOMGet(add2log);
            if (ret)
            { 
                    
                    
                    try
                    {
                    Inventor.Document oDoc = getInventorApp().ActiveDocument;

                    System.Object[] param = new System.Object[]
                    {
                        oDoc,
                        ret
                    };
                        // CanExportData takes its second argument by reference; the modifier marks
                        // it so, which lets InvokeMember write the answer back into param[1] over
                        // the initial true.
                        ParameterModifier Mod = new ParameterModifier(2);
                        Mod[1] = true;

                    ParameterModifier[] mods = { Mod };

                    theIFA.GetType().InvokeMember(
                        "CanExportData", BindingFlags.InvokeMethod,
                        null, theIFA, param, mods, null, null);

                    ret = (bool)param[1];
                    }
                    catch
                    {
                        ret = false;
                    }

                    if (!ret)
                    {
                        if (add2log)
                        {
                            Add2Log(
                            REX.DInventor2Robot.Resources.Strings.Texts.NoSimulationInfo(),
                            REXErrorLevel.REX_MESSAGE_WARNING);
                        }
                    }

            }

            return ret;
        }

        /// <summary>
        /// Loads an .rtd file into merge data, lets the user choose the corrections in setParams,
        /// merges into the current Robot structure, then recreates each named schema of the loaded
        /// structure in the project's ExtParams. Returns false only when the dialog is cancelled;
        /// COM errors propagate to the caller's catch.
        /// </summary>
        protected bool addStrUsingMerge(string path, ref REX.DInventor2Robot.Resources.Dialogs.MainForm mf, ref progress prg, ref ParamsInfo pi, bool showDialogIfIFAFileOnly)
        {
            bool ret = true;
            RobotStructureMergeData rstrMerge = new RobotStructureMergeDataClass();
            rstrMerge.LoadStructure(path);

            RobotStructure rstr = rstrMerge.Structure;

            if (setParams(ref pi, ref mf, ref rstr, ref prg, showDialogIfIFAFileOnly))
            {
                RobotStructure rstre = getRobot().Kernel.Structure;
                RobotNamesArray names = new RobotNamesArrayClass();
                // The array is 1-based; a slot stays unset when its option is off, so three slots
                // hold only the copy method and the chosen corrections.
                names.SetSize(3);

            
                string helpu = attrUseCopyMethod + "=TRUE";
                names.Set(1, helpu);

                if (pi.modelCorrect)
                {
                    helpu = attrCorrectModel + "=TRUE";
                    names.Set(2, helpu);
                }

                if (pi.modelZAxisCorrect)
                {
                    helpu = attrCorrectZAxis + "=TRUE";
                    names.Set(3, helpu);
                }

                rstre.Merge(rstrMerge, names);

                RobotParamServer str = rstrMerge.Structure.ExtParams;
                RobotParamServer sprojekt = getRobot().Project.Structure.ExtParams;
                int i, q;
                int rScCount = str.Schemas.SchemaCount;
                // Schemas and their parameters are numbered from 1; only the definitions (name,
                // value type, GUI flags) are copied, and schemas without a name are skipped.
                for (i = 1; i <= rScCount; i++)
                {
                    RobotParamSchema rParamSchema = str.Schemas.Get(i);
                    if (rParamSchema.Def.Name.Length > 0)
                    {
                        RobotParamSchema r = sprojekt.Schemas.Create(rParamSchema.Def.Name);
                        for (q = 1; q <= rParamSchema.Def.ParamCount; q++)
                        {
                            RobotParamDef rp = rParamSchema.Def.GetParam(q);
                            // Each parameter definition is a new component from Robot's factory,
                            // filled in field by field from the loaded definition.
                            RobotParamDef prp = (RobotParamDef)getRobot().CmpntFactory.Create(IRobotComponentType.I_CT_PARAM_DEF);
                            prp.GuiReadOnly = rp.GuiReadOnly;
                            prp.GuiVisible = rp.GuiVisible;
                            prp.Name = rp.Name;
                            prp.ValueType = rp.ValueType;
                            r.Def.AddParam(prp);
                        }
                    }
                }

            }
            else
            {
                ret = false;
            }

            return ret;
        }

        /// <summary>
        /// resetReferences relies only on whether these calls on theRobot throw: an exception there
        /// means the Robot connection is gone.
        /// </summary>
        protected void checkRobot()
        {
            if (getRobot().Project != null)
            {
                if (getRobot().Project.Structure != null)
                {
                    int i = getRobot().Project.Structure.Bars.GetAll().Count;
                    if (i > 0)
                    {
                        i = 0;
                    }
                }
            }
        }

        /// <summary>
        /// Checks whether the cached COM objects still respond; when a call on one throws, the
        /// reference is dropped and its flag re-armed so the next acquisition tries again. A live
        /// object is kept.
        /// </summary>
        public void resetReferences()
        {

            try
            {
                if (theIFA != null)
                {
                    theIFA.ToString();
                }
            }
            catch
            {
                IFASet = true;
                theIFA = null;
            }

            try
            {
                if (theRobot != null)
                {
                    checkRobot();
                }
            }
            catch
            {
                robotOMSet = true;
                theRobot = null;
            }

            return ;
        }

        /// <summary>
        /// Displays the collected messages with wndHandle passed as the owner window; nothing
        /// happens before setRexContext.
        /// </summary>
        public void ShowLog()
        {
            if (REXErrors != null)
            {
                REXErrors.Show(true, wndHandle);
            }
        }



        /// <summary>
        /// Returns true when no structure is given or a schema named IFASchemaName is found;
        /// otherwise, when no such schema exists, it accepts the structure only if some schema
        /// holds an attrIFAVersionName parameter.
        /// </summary>
        protected bool chkIFARtd(ref RobotStructure str)
        {
            bool bRet = true;
            if (str != null)
            {
                RobotParamServer paramServer = str.ExtParams;
                int i;
                for (i = 1; i <= paramServer.Schemas.SchemaCount; i++)
                {
                    RobotParamSchema param1Schema = paramServer.Schemas.Get(i);
                    if (param1Schema.Def.Name == IFASchemaName)
                    {
                        return bRet;
                    }
                }

                if (!paramServer.Schemas.Exist(IFASchemaName))
                {
                    if (paramServer.Schemas.GetByName(IFASchemaName) == null)
                    {
                        bRet = false;

                        for (i = 0; i < str.ExtParams.Schemas.SchemaCount; i++)
                        {
                            RobotParamSchema param1Schema = paramServer.Schemas.Get(i);
                            string paramVal = "";
                            if (param1Schema.GetParam(0, attrIFAVersionName, out paramVal))
                            {
                                bRet = true;
                                break;
                            }
                        }
                    }
                }
            }

            return bRet;
        }

        /// <summary>
        /// Hides the progress display while the modal options dialog is open, prefilled from pi; OK
        /// writes the ticks back into pi and returns true, while Cancel leaves pi unchanged and
        /// returns false so callers mark the run as cancelled by the user.
        /// </summary>
        protected bool setParams(ref ParamsInfo pi,ref REX.DInventor2Robot.Resources.Dialogs.MainForm mf,ref RobotStructure str, ref progress prg,bool showDialogIfIFAFileOnly)
        {
            bool ret = true;

            CultureResources.CultureContext.GetCultureManagerByName(mf.ThisContext.Control.CultureInfoName);

            prg.hide();
            REX.DInventor2Robot.Resources.Dialogs.ParamsForm f = new REX.DInventor2Robot.Resources.Dialogs.ParamsForm();
            if (mf != null)
            {
                f.Text = mf.Text;
                f.ThisExtension = mf.ThisExtension;
                f.Icon = mf.Icon;
            }

            f.Check1(pi.modelCorrect);
            f.Check2(pi.modelZAxisCorrect);

            bool bShowDialog = true; ;
            if (bShowDialog)
            {
                f.ShowDialog();
                prg.show();
                ret = (f.DialogResult == DialogResult.OK);
                if (ret)
                {
                    pi.modelCorrect = f.Check1();
                    pi.modelZAxisCorrect = f.Check2();
                }
            }
            else
            {
                pi.modelCorrect = false;
                pi.modelZAxisCorrect = false;
            }

            return ret;
        }


        /// <summary>
        /// Suggests a folder and file name from the active Inventor document: "C:\w\frame.iam"
        /// gives "C:\w" and sets FName to "frame.rtd". An empty folder falls back to Inventor's
        /// projects path; any failure returns "".
        /// </summary>
        protected string _getInventorProjectsPath(ref string FName)
        {
            string PName = "";
            FName = "";

            Inventor.Application Inventorapp = null;
            try
            {
                Inventorapp = (Inventor.Application)GetActiveObject("Inventor.Application");
                if (Inventorapp != null)
                {
                    PName = System.IO.Path.GetDirectoryName(Inventorapp.ActiveDocument.FullFileName);
                    if (PName.Length == 0)
                    {
                        PName = Inventorapp.FileOptions.ProjectsPath;
                    }

                    FName = System.IO.Path.GetFileNameWithoutExtension(Inventorapp.ActiveDocument.FullFileName);
                    if (FName.Length > 0)
                    {
                        FName = FName + ".rtd";
                    }
                }

            }
            catch
            {
                PName = "";              
            }

            return PName;
        }

        /// <summary>
        /// Falls back to the drive root so the dialog always receives a folder.
        /// </summary>
        protected string getInventorProjectsPath(ref string FName)
        {
            string PName = _getInventorProjectsPath(ref FName);

            if (PName.Length == 0)
            {
                PName = @"c:\";
            }

            return PName;
        }

        /// <summary>
        /// Prefers the active Inventor document's folder, then Robot's projects directory if Robot
        /// is connected, then the drive root; the suggested file name is discarded.
        /// </summary>
        protected string getRobotProjectsPath()
        {
            string PName = "";
            string FName = "";

            bool bSym;
            if (IFACOMExist(false, out bSym))
            {
                PName = _getInventorProjectsPath(ref FName);
            }

            if ((PName.Length == 0) && (theRobot != null))
            {
                try
                {
                    PName = getRobot().Preferences.
                        GetDirectory(IRobotDirectory.I_DIR_PROJECTS);
                }
                catch
                {
                    PName = "";
                }
            }
            if (PName.Length == 0)
            {
                PName = @"c:\";
            }
            return PName;
        }

        /// <summary>
        /// Saves the active document's export as an .rtd file the user picks in Inventor's own save
        /// dialog; needs the add-in object from IFACOMGet, and getInventorApp must already be
        /// attached.
        /// </summary>
        protected bool saveRTD(ref progress prg, ref bool canceled)
        {
            bool ret = false;
            if (IFACOMGet(true))
            {  
                Inventor.FileDialog fileDialog; 
                getInventorApp().CreateFileDialog(out fileDialog);
                string helpFName = "";
                fileDialog.Filter = "RTD files (*.rtd)|*.rtd|All files (*.*)|*.*";
                fileDialog.FilterIndex = 1;
                fileDialog.InitialDirectory = getInventorProjectsPath(ref helpFName);
                fileDialog.FileName = helpFName;
                // With CancelError set, Cancel throws out of ShowSave; the outer catch turns that
                // into canceled, so execute skips the log window. An export failure is logged
                // instead and does not count as cancelled.
                fileDialog.CancelError = true;

                try
                {
                    fileDialog.ShowSave();

                    prg.show(wndHandle);
                    prg.step(REX.DInventor2Robot.Resources.Strings.Texts.ProgressSave());

                    string helpPath = fileDialog.FileName;
                    Inventor.Document activeDoc = getInventorApp().ActiveDocument;

                    try
                    {
                        System.Object[] param = new System.Object[]
                        {
                            activeDoc,
                            helpPath
                        };

                        theIFA.GetType().InvokeMember(
                            "ExportData", BindingFlags.InvokeMethod,
                            null, theIFA, param);
                        ret = true;
                    }
                    catch
                    {
                        Add2Log(isRobotMode() ?
                            REX.DInventor2Robot.Resources.Strings.Texts.IfaSaveError() :
                            REX.DInventor2Robot.Resources.Strings.Texts.IfaSaveErrorInvariant(),
                        REXErrorLevel.REX_MESSAGE_ERROR);
                    }
                }
                catch
                {
                    canceled = true;
                }
            }
            return ret;
        }

        /// <summary>
        /// Requires a Robot connection before the file dialog opens; without one it returns false
        /// with canceled unset. CREATE_NEW builds a new 3D frame project and merges or opens the
        /// file, while UPDATE merges it into the current structure.
        /// </summary>
        protected bool loadRTD(ref progress prg, ref bool canceled, ref bool canceledParams, ref bool useMergeOnOpen, ref ParamsInfo pi, ref int piecNo)
        {
            bool ret = false;
            

            System.Windows.Forms.OpenFileDialog fileDialog = new System.Windows.Forms.OpenFileDialog();
            fileDialog.Filter = "RTD files (*.rtd)|*.rtd|All files (*.*)|*.*";
            fileDialog.FilterIndex = 1;
            fileDialog.RestoreDirectory = true;

            fileDialog.InitialDirectory = getRobotProjectsPath();

            bool bMerge = false;

            if (RobotCOMGet(ref bMerge, true))
            {

                if (fileDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    
                    prg.show(wndHandle);

                    if (fileDialog.FileName != null)
                    {
                        if (iMode == impMode.CREATE_NEW)
                        {
                            prg.step(REX.DInventor2Robot.Resources.Strings.Texts.ProgressRsaOpen());
                            // Robot is switched to non-interactive during the import; setView
                            // switches it back afterwards.
                            getRobot().Interactive = 0;

                            getRobot().Project.New(IRobotProjectType.I_PT_FRAME_3D);
                            if (useMergeOnOpen)
                            {
                                try
                                {
                                    ret = addStrUsingMerge(fileDialog.FileName, ref mainFormRef, ref prg, ref pi,true);
                                    // A false result here means the options dialog was cancelled,
                                    // reported by execute as a cancellation rather than an error.
                                    if (!ret) { canceledParams = true; }
                                }
                                catch
                                {
                                    ret = false;
                                    Add2Log(
                                    REX.DInventor2Robot.Resources.Strings.Texts.ErrorMessage(),
                                    REXErrorLevel.REX_MESSAGE_ERROR);
                                }
                            }
                            else
                            {
                                getRobot().Project.Open(fileDialog.FileName);
                                ret = true;
                            }
                        }

                        if (iMode == impMode.UPDATE)
                        {
                            getRobot().Interactive = 0;
                            
                            RobotNamesArray names = new RobotNamesArrayClass();
                            // Five slots: schema id, section mapping, copy method, then the two
                            // optional corrections in slots 4 and 5.
                            names.SetSize(5);

                            string helpS = attrMergeFromSchemaId + "=" + IFASchemaName;
                            names.Set(1, helpS);

                            helpS = attrSectionName + "=" + attrSectionName;
                            names.Set(2, helpS);

                            helpS = attrUseCopyMethod + "=TRUE";
                            names.Set(3, helpS);


                            RobotStructure rstr = getRobot().Kernel.Structure;
                            RobotStructureMergeData rstrMerge = new RobotStructureMergeDataClass();

                            try
                            {
                              
                                prg.step(REX.DInventor2Robot.Resources.Strings.Texts.ProgressRsaOpen());
                                rstrMerge.LoadStructure(fileDialog.FileName);
                                RobotStructure rstrHelp = rstrMerge.Structure;

                                if (setParams(ref pi, ref mainFormRef, ref rstrHelp, ref prg,true))
                                {
                                    
                                    if (pi.modelCorrect)
                                    {
                                        helpS = attrCorrectModel + "=TRUE";
                                        names.Set(4, helpS);
                                    }

                                    if (pi.modelZAxisCorrect)
                                    {
                                        helpS = attrCorrectZAxis + "=TRUE";
                                        names.Set(5, helpS);
                                    }

                                    // Counted from the loaded data before the merge, so the
                                    // summary reports the imported bars rather than every bar in
                                    // the project.
                                    piecNo = rstrMerge.Structure.Bars.GetAll().Count;
                                    prg.step(REX.DInventor2Robot.Resources.Strings.Texts.ProgressSectionsConversion());
                                    rstr.Merge(rstrMerge, names);
                                    Add2Log(
                                    isRobotMode() ?
                                    REX.DInventor2Robot.Resources.Strings.Texts.OkInfo():
                                    REX.DInventor2Robot.Resources.Strings.Texts.OkInfoInvariant(),
                                    REXErrorLevel.REX_MESSAGE_INFO);
                                    ret = true;
                                }
                                else
                                {
                                    
                                    canceledParams = true;
                                }
                            }
                            catch
                            {
                                Add2Log(
                                REX.DInventor2Robot.Resources.Strings.Texts.ErrorMessage(),
                                REXErrorLevel.REX_MESSAGE_ERROR);
                            }
                            // Robot is made visible even after a failed merge; setView later
                            // restores interactivity too.
                            getRobot().Visible = 1;

                        }
                    }
                }
                else
                {
                    canceled = true;
                }

            }
            return ret;
        }

        /// <summary>
        /// Needs both the Inventor add-in and Robot; if the document can be exported, it writes a
        /// temporary .rtd file and either builds a new project from it or merges it into the open
        /// one, then deletes the file.
        /// </summary>
        protected bool importFromIFA(ref progress prg, ref bool canceled, ref bool canceledParams, ref bool useMergeOnOpen, ref ParamsInfo pi,ref int piecNo)
        {


            bool ret = false;

            prg.show(wndHandle);
            bool bMerge = false;
            if (IFACOMGet(true) && RobotCOMGet(ref bMerge, true))
            {
                Inventor.Document activeDoc = getInventorApp().ActiveDocument;
                
              
                bool bExp = IFACanExport(true);
                if (bExp)
                {
                    prg.step(REX.DInventor2Robot.Resources.Strings.Texts.ProgressSave());

                    // A GUID in the name keeps runs from colliding in the temp folder.
                    string helpPath = System.IO.Path.GetTempPath()
                    + System.Guid.NewGuid().ToString() +
                    ".rtd";

                    try
                    {
                        System.Object[] param = new System.Object[]
                        {
                            activeDoc,
                            helpPath
                        };

                        theIFA.GetType().InvokeMember(
                            "ExportData", BindingFlags.InvokeMethod,
                            null, theIFA, param);
                        ret = true;
                    }
                    catch
                    {
                        Add2Log(isRobotMode() ?
                            REX.DInventor2Robot.Resources.Strings.Texts.IfaSaveError() :
                            REX.DInventor2Robot.Resources.Strings.Texts.IfaSaveErrorInvariant(),
                        REXErrorLevel.REX_MESSAGE_ERROR);

                    }


                    if (ret)
                    {
                        // A new project is built when CREATE_NEW is set or when the version check
                        // did not report merge support.
                        if ((iMode == impMode.CREATE_NEW)||(!bMerge))
                        {
                            getRobot().Interactive = 0; 
                            prg.step(REX.DInventor2Robot.Resources.Strings.Texts.ProgressRsaOpen());
                            getRobot().Project.New(IRobotProjectType.I_PT_FRAME_3D);
                            prg.step(REX.DInventor2Robot.Resources.Strings.Texts.ProgressSectionsConversion());
                            try
                            {
                                if (useMergeOnOpen)
                                {
                                    // Passing false here, unlike loadRTD, marks the file as
                                    // produced by this export.
                                    if (!addStrUsingMerge(helpPath, ref mainFormRef, ref prg, ref pi, false))
                                    {
                                        canceledParams = true;
                                        ret = false;
                                    }
                                }
                                else
                                {
                                    getRobot().Project.Open(helpPath);
                                }
                            }
                            catch
                            {
                                ret = false;
                                Add2Log(
                                REX.DInventor2Robot.Resources.Strings.Texts.ErrorMessage(),
                                REXErrorLevel.REX_MESSAGE_ERROR);
                            }
                        }                 
                    }


                    if (iMode == impMode.UPDATE)
                    {
                        RobotNamesArray names = new RobotNamesArrayClass();
                        names.SetSize(5);
                        string helpS = attrMergeFromSchemaId + "=" + IFASchemaName;
                        names.Set(1, helpS);

                        helpS = attrSectionName + "=" + attrSectionName;
                        names.Set(2, helpS);

                        helpS = attrUseCopyMethod + "=TRUE";
                        names.Set(3, helpS);

                        RobotStructure rstr = getRobot().Kernel.Structure;
                        RobotStructureMergeData rstrMerge = new RobotStructureMergeDataClass();
                        try
                        {
                            getRobot().Interactive = 0;
                            prg.step(REX.DInventor2Robot.Resources.Strings.Texts.ProgressRsaOpen());
                            rstrMerge.LoadStructure(helpPath);
                            RobotStructure rstrHelp = rstrMerge.Structure;

                            if (setParams(ref pi, ref mainFormRef, ref rstrHelp, ref prg,false))
                            {

                                if (pi.modelCorrect)
                                {
                                    helpS = attrCorrectModel + "=TRUE";
                                    names.Set(4, helpS);
                                }

                                if (pi.modelZAxisCorrect)
                                {
                                    helpS = attrCorrectZAxis + "=TRUE";
                                    names.Set(5, helpS);
                                }


                                piecNo = rstrMerge.Structure.Bars.GetAll().Count;
                                prg.step(REX.DInventor2Robot.Resources.Strings.Texts.ProgressSectionsConversion());
                                rstr.Merge(rstrMerge, names);

                                RobotStructure rstrHelp2 = rstrMerge.Structure;
                                // Summarises from the merge data, whose schema carries the
                                // export's counts and log path, before Clear discards it; the
                                // later summary in setView is mostly absorbed by duplicate
                                // suppression.
                                Add2Log(ref rstrHelp2 ,piecNo);

                                rstrMerge.Structure.Clear();
                                ret = true;
                            }
                            else
                            {
                                canceledParams = true;
                            }
                        }
                        catch
                        {
                            Add2Log(
                            REX.DInventor2Robot.Resources.Strings.Texts.ErrorMessage(),
                            REXErrorLevel.REX_MESSAGE_ERROR);

                        }
                    }


                    // The temporary file is removed whatever happened above; failure to delete it
                    // is ignored.
                    try
                    {
                        File.Delete(helpPath);
                    }
                    catch
                    {
                    }
                }
            }

            return ret;
        }

        /// <summary>
        /// Hands Robot back to the user, logs the project summary (counting bars when piecNo is -1)
        /// and, if Robot reports itself interactive, shows view 1 rendered with axes and a reset
        /// zoom.
        /// </summary>
        protected bool setView(ref progress prg, ref int piecNo)
        {
            bool ret = true;
            
            getRobot().Interactive = 1;
            getRobot().Visible = 1;
            getRobot().UserControl = true;
            try
            {
                RobotStructure rstrHelp = getRobot().Project.Structure;
                // Errors while building the summary are swallowed so drawing still happens.
                Add2Log(ref rstrHelp, piecNo);
            }
            catch
            {
            }
            if (ret && (getRobot().Interactive!=0))
            {
                try
                {               
                    
                    prg.step(REX.DInventor2Robot.Resources.Strings.Texts.ProgressRsaDraw());
                    RobotView view = getRobot().
                        Project.ViewMngr.GetView(1);
                    if (view != null)
                    {
                        view.Projection = IRobotViewProjection.I_VP_RENDERED;
                        view.ParamsDisplay.Set(IRobotViewDisplayAttributes.I_VDA_AXES, true);

                        view.Redraw((int)IRobotRedrawFlags.I_RF_REINITZOOM);
                    }
                }
                catch
                {
                    Add2Log(
                                REX.DInventor2Robot.Resources.Strings.Texts.ErrorMessage(),
                                REXErrorLevel.REX_MESSAGE_ERROR);
                }
            }

            return ret;
        }

        /// <summary>
        /// Runs one transfer: hides the main form, drops stale COM objects, runs the mode's routine
        /// (SAVE_RTD skips the Robot version check), draws the result in Robot, logs success,
        /// cancellation or error, restores the form, shows the log unless a file dialog was
        /// cancelled, and resets all state. The result is !canceled, so a failed import still
        /// returns true.
        /// </summary>
        public bool execute()
        {
            bool ret = false;
            bool canceled = false;
            bool canceledParams = false;
            // Set true, so both importing routines take the merge path through addStrUsingMerge
            // rather than Project.Open when building a new project.
            bool useMergeOnOpen = true;
            ParamsInfo pi = new ParamsInfo();
            // -1 means "count the bars when summarising"; only UPDATE imports set an exact number.
            int piecNo = -1;

            mainFormRef.Hide();

            progress prg = new progress(REXPRogress,isRobotMode(),eMode);

            // Objects cached by earlier checks such as robotCOMExist or GetCultureInfoName may
            // point at programs that have since closed.
            resetReferences();
            
            if (eMode == extMode.SAVE_RTD)
            {
                ret = saveRTD(ref prg, ref canceled);
            }

            else
            {

                bool bMerge = false;

                // With no Robot process running and nothing connected, this check passes and the
                // import routine then tries to create Robot itself.
                if (RobotVerOK(ref bMerge, true))
                {

                    if (eMode == extMode.LOAD_RTD)
                    {
                        ret = loadRTD(ref prg, ref canceled, ref canceledParams, ref useMergeOnOpen, ref pi, ref piecNo);
                    }

                    else if (eMode == extMode.IMPORT_FROM_IFA)
                    {
                        ret = importFromIFA(ref prg, ref canceled, ref canceledParams, ref useMergeOnOpen, ref pi, ref piecNo);
                    }
                }
                else 
                {
                    ret = false;
                }
                
                

            }

            // Drawing is attempted whenever a Robot object is still held, even after a failure, so
            // partly imported data stays visible.
            if ((eMode != extMode.SAVE_RTD) && (theRobot != null))
            {
                setView(ref prg ,ref piecNo);
            }

            if (ret)
            {
                Add2Log(isRobotMode()?
                    REX.DInventor2Robot.Resources.Strings.Texts.OkInfo() :
                    REX.DInventor2Robot.Resources.Strings.Texts.OkInfoInvariant(),
                    REXErrorLevel.REX_MESSAGE_INFO);                    
            }
            else
            {
                // A cancelled options dialog gives the cancellation text; every other failure
                // gives the generic error, both logged at error level.
                Add2Log(  
                            canceledParams ?
                            (isRobotMode() ?
                                REX.DInventor2Robot.Resources.Strings.Texts.ExportCanceled() :
                                REX.DInventor2Robot.Resources.Strings.Texts.ExportCanceledInvariant()) :
                            REX.DInventor2Robot.Resources.Strings.Texts.ErrorMessage()
                            ,
                REXErrorLevel.REX_MESSAGE_ERROR);
            }

            prg.hide();
            prg = null;

            mainFormRef.Show();

            if (!canceled)
            {
                ShowLog();
            }

            // Clears the context too, so setRexContext and the other setters are needed again
            // before the next run.
            reset();

            ret = !canceled;

            return ret;
        }

        
        
        
        
        protected bool IFASchemaExist(ref RobotStructure str)
        {
            RobotParamServer infstr = str.ExtParams;

            RobotParamSchema infIFA = infstr.Schemas.GetByName(IFASchemaName);
            return (infIFA != null);
        }

        /// <summary>
        /// Creates the schema when missing, then sets attrUpdateNeeded to "true" in parameter slot
        /// 0; it returns true on every path.
        /// </summary>
        protected bool updateSections(ref RobotStructure str)
        {
            bool updated = true;
            RobotParamServer infstr = str.ExtParams;
            RobotParamSchema infIFA = infstr.Schemas.GetByName(IFASchemaName);
            if (infIFA == null)
            {
                infIFA = infstr.Schemas.Create(IFASchemaName);
            }


            if (infIFA != null)
            {
                infIFA.SetParam(0, attrUpdateNeeded, "true");
            }
            return updated;
        }

        /// <summary>
        /// Returns "" when the structure has no IFASchemaName schema.
        /// </summary>
        protected string getLogFile(ref RobotStructure str)
        {
            string LogFileTmp = "";

            RobotParamServer infstr = str.ExtParams;
            RobotParamSchema infIFA = infstr.Schemas.GetByName(IFASchemaName);
            if (infIFA != null)
            {
                string helpVal = "";
                infIFA.GetParam(0, attrLogFile, out helpVal);

                LogFileTmp = helpVal;
            }

            return LogFileTmp;
        }

        /// <summary>
        /// Parses the count stored by the export: "7" gives 7, while a missing schema, an empty
        /// value or text such as "x" gives 0.
        /// </summary>
        protected int getUpdatedSectionsCount(ref RobotStructure str)
        {
            int ret = 0;

            RobotParamServer infstr = str.ExtParams;
            RobotParamSchema infIFA = infstr.Schemas.GetByName(IFASchemaName);
            if (infIFA != null)
            {
                string helpVal = "";
                infIFA.GetParam(0, attrUpdatedCount, out helpVal);

                if (helpVal.Length > 0)
                {
                    bool worked = int.TryParse(helpVal, out ret);
                    if (!worked)
                    {
                        ret = 0;
                    }
                }
            }

            return ret;
        }

        protected bool update(RobotApplication str)
        {
            return true;
        }

        /// <summary>
        /// Marshal.GetActiveObject; where the platform has no table of running programs
        /// (NotImplementedException), the class registered under the ProgId, which attaches to the
        /// running program.
        /// </summary>
        private static object GetActiveObject(string progId)
        {
            try { return Marshal.GetActiveObject(progId); }
            catch (NotImplementedException) { return Microsoft.VisualBasic.Interaction.CreateObject(progId); }
        }

        /// <summary>
        /// Type.GetTypeFromProgID; where the platform has no registry of ProgIds
        /// (NotImplementedException), the type of the class registered under the ProgId (throws when none is).
        /// </summary>
        private static Type GetTypeFromProgID(string progId)
        {
            try { return Type.GetTypeFromProgID(progId); }
            catch (NotImplementedException) { return Microsoft.VisualBasic.Interaction.CreateObject(progId).GetType(); }
        }

        /// <summary>
        /// The "as" casts return null while the field is unset, so callers get null rather than an
        /// exception until IFACOMExist or RobotCOMGet has succeeded.
        /// </summary>
        public inv.Application getInventorApp() { return m_inventorApp as Inventor.Application; }
        public RobotApplication getRobotApp() { return m_robotApp as RobotApplication; }
        public RobotApplication getRobot() { return theRobot as RobotApplication; }

    }
}
