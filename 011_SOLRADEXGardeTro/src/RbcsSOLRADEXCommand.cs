using System;
using System.Collections.Generic;
using System.Text;
using Autodesk.SOLRADEX.Root;
using Autodesk.SOLRADEX.Steel;
using SOLRADEX.GardeTro.RBCSParts;

namespace SOLRADEX.GardeTro
{
    
    /// <summary>
    /// Class for creating r-autodesk command.
    /// </summary>
    public class RbcsSOLRADEXCommand
    {
        #region Variables
        /// <summary>
        /// Model processor, AutoCAD application and steel detailing host application taken from GardeTro
        /// when the command is constructed; later changes there are not seen by this instance.
        /// </summary>
        private RbcsSOLRADEXProcessor SOLRADEXProcessor;
        private IRbctDotAutoCAD iacadpApp;
        private IRbctDotRcad iArtpApp;

        #endregion

        //Import functions for keyboard control
        [System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint = "GetAsyncKeyState")]
        private static extern int GetAsyncKeyStateOfUser32(int vKey);

        /// <summary>
        /// The key's state from user32. Where the system has no user32 (Mono off Windows) there is no key
        /// state to read: a pick or keyword that failed is taken as ended by Esc (0x8000, the key down).
        /// </summary>
        private static int GetAsyncKeyState(int vKey)
        {
            try
            {
                return GetAsyncKeyStateOfUser32(vKey);
            }
            catch (DllNotFoundException)
            {
                return 0x8000;
            }
            catch (EntryPointNotFoundException)
            {
                return 0x8000;
            }
        }

        //Variables for keyboardcontrol GetAsyncKeyState()
        private const int VK_ESC = 0x1B;
        #region Class constructor
        /// <summary>
        /// Constructor for RbcsSOLRADEXCommand
        /// </summary>
        public RbcsSOLRADEXCommand()
        {
            SOLRADEXProcessor = GardeTro.SOLRADEXProcessor;
            iacadpApp = GardeTro.Acad;
            iArtpApp = GardeTro.Rcad;
        }

        #endregion


        /// <summary>
        /// Method that launch an entity selection at the <see cref="cmdstr">cmdstr</see> parameters. And returns the proper part for the selected entity
        /// </summary>
        /// <param name="cmdStr">the attribute type of the RbCSMdlProfile selected entity</param>
        /// <returns>the profile child class of the selected entity</returns>
        public RbcsPart GetPart(string cmdStr)
        {
            object oId = default( object), pt = default (object);
            
            try
            {
                // GetEntity throws when the user cancels or picks nothing; the catch below tells
                // Esc apart from other failures.
                iacadpApp.ActiveDocument.Utility.GetEntity(ref oId, ref pt, cmdStr);
                IRbctDotAcadEntity oAcadEntity = (IRbctDotAcadEntity)oId;

                switch (oAcadEntity.ObjectName)
                {
                    // Profiles and connections are both read through GetProfile; plates go through
                    // GetPlate.
                    case "RbCSMdlProfile":
                        {
                            //Return the loaded profile because is a standard profile. IMPORTANT!!! just loaded...
                            return SOLRADEXProcessor.GetProfile(oAcadEntity.ObjectID);                            
                        }
                    case "RbCSMdlPlate":                        
                        {
                            //Return the loaded plate because is a standard plate. IMPORTANT!!! just loaded...
                            return SOLRADEXProcessor.GetPlate(oAcadEntity.ObjectID);
                           
                        }                    
                    case "RbCSMdlConnection":
                        {
                            //Return the loaded profile because can be a profile connection
                            return SOLRADEXProcessor.GetProfile(oAcadEntity.ObjectID);
                           
                        }
                }

                //If not contains correct objects forze to user to select again
               return GetPart(cmdStr);
            }
            catch
            {
                // A non-zero key state means Esc is down or was pressed since the last poll; the
                // selection is then abandoned and null returned. Any other failure prompts again.
                long vKeyState = GetAsyncKeyState(VK_ESC);

                if (vKeyState != 0)
                    return null;
                     
                // Every retry adds a stack frame, so a user who keeps picking wrong objects makes
                // the call stack deeper.
                return GetPart(cmdStr);
            }
        }

        /// <summary>
        /// Method that launch a multiple entity selection. And returns a collection for the selected entities
        /// </summary>
        /// <param name="cmdStr">the attribute type of the RbCSMdlProfile selected entities</param>
        /// <returns>the profile child class of the selected entity</returns>
        public RbcsCollection<RbcsPart> GetParts(string cmdStr)
        {
            RbcsCollection<RbcsPart> rProfileCol = new RbcsCollection<RbcsPart>();

            IRbctDotAcadSelectionSet oAcadSelSet = iacadpApp.ActiveDocument.ActiveSelectionSet;
            // Reads the current selection set without prompting; every entity, whatever its type,
            // is loaded as a profile.
            for (int iSel = 0; iSel < oAcadSelSet.Count; iSel++)
            {
                IRbctDotAcadEntity oAcadEntity = oAcadSelSet.Item(iSel);
                // Get the proper model for selected objects
                rProfileCol.Add(SOLRADEXProcessor.GetProfile(oAcadEntity.ObjectID));                                
            }
            return rProfileCol;
        }

        /// <summary>
        /// Method to force the insert of specified string command (Very useful for Geometric Lib commands)
        /// </summary>
        /// <param name="CmdStr">string command for raise event insert</param>
        public void SendString(string CmdStr)
        {
            // The string goes to the steel detailing host tools printString, as if typed, so a waiting
            // command receives it.
            IRbcsDotTools iArtpMDSteelTools = iArtpApp.GetSteelTools();
            iArtpMDSteelTools.printString(CmdStr);
        }

        /// <summary>
        /// Method that launch a entity selection for modify. And returns the collection of identifier modified objects
        /// </summary>
        /// <param name="Name">the connection name</param>
        /// <returns>a collection of identifiers modified objects</returns>
        public RbcsCollection<int> GetModify(string Name)
        {

            RbcsCollection<int> rcsColl = new RbcsCollection<int>();

            IRbctDotAcadSelectionSet oAcadSelSet = iacadpApp.ActiveDocument.ActiveSelectionSet;

            IRbctDotDbEditService oDBEditServ = iArtpApp.GetDbEditService();
            // One profile model editor serves the whole loop; it is pointed at each entity in turn
            // and closed after each read.
            IRbCSDotDbEditor oEditor = oDBEditServ.CreateSteelEditor(eRBCS_OBJ.ERBCS_OBJ_PROFILE, eRBCS_EDITOR.ERBCS_EDITOR_MDL);
            IRbCSDotData oData;
            IRbCSDotAttribute oATT;

            for (int iSel = 0; iSel < oAcadSelSet.Count; iSel++)
            {
                IRbctDotAcadEntity oAcadEntity = oAcadSelSet.Item(iSel);
                oEditor.SetId(oAcadEntity.ObjectID);
                oData = oEditor.GetData();
                
                // Only connection objects are checked; other selected entities are skipped
                // silently.
                if (oData.GetName() == "RBCS_CONNECTION_OBJ")
                {
                    oATT = oData.GetAttribute("RBCS_CONNECTION_A_GENERAL");
                        
                    string tName = oATT.GetStringValue("RBCS_CONNECTION_P_TYPE");
                    
                    // The stored type carries one leading character before the connection name, so
                    // it is dropped before comparing. An empty type string would make Remove
                    // throw.
                    tName = tName.Remove(0, 1);
                    if (tName == Name)
                    {
                        // Unlike GetUpdate, this collects the steel detailing host DO id of the entity,
                        // not its AutoCAD ObjectID.
                        rcsColl.Add(GardeTro.Rcad.GetSteelTools().getDOId(oAcadEntity.ObjectID));
                    }
                }
                
                oEditor.Close();
            }

            return rcsColl;
        }

        /// <summary>
        /// Method that launch a entity selection for update. And returns the collection of identifier modified objects
        /// </summary>
        /// <param name="Name">the connection name</param>
        /// <returns>a collection of identifiers modified objects</returns>
        public RbcsCollection<int> GetUpdate(string Name)
        {
            RbcsCollection<int> rcsColl = new RbcsCollection<int>();
            IRbctDotAcadSelectionSet oAcadSelSet = iacadpApp.ActiveDocument.ActiveSelectionSet;
            IRbctDotDbEditService oDBEditServ = iArtpApp.GetDbEditService();
            IRbCSDotDbEditor oEditor = oDBEditServ.CreateSteelEditor(eRBCS_OBJ.ERBCS_OBJ_PROFILE, eRBCS_EDITOR.ERBCS_EDITOR_MDL);
            IRbCSDotData oData;
            IRbCSDotAttribute oATT;

            for (int iSel = 0; iSel < oAcadSelSet.Count; iSel++)
            {

                IRbctDotAcadEntity oAcadEntity = oAcadSelSet.Item(iSel);
                oEditor.SetId(oAcadEntity.ObjectID);
                oData = oEditor.GetData();                
                if (oData.GetName() == "RBCS_CONNECTION_OBJ")
                {
                    oATT = oData.GetAttribute("RBCS_CONNECTION_A_GENERAL");

                    string tName = oATT.GetStringValue("RBCS_CONNECTION_P_TYPE");
                    tName = tName.Remove(0, 1);
                    if (tName == Name)
                    {
                        // Collects the AutoCAD ObjectID, while GetModify collects the DO id for
                        // the same filter.
                        rcsColl.Add(oAcadEntity.ObjectID);
                    }
                }

                oEditor.Close();
            }

            return rcsColl;
        }

        /// <summary>
        /// Method that allows to hide the command-window when executing commands in the Autodesk.AutoCAD
        /// </summary>
        public void HideCommand()
        {
            //Return from a blank command to the Autodesk.AutoCAD -- To hide command-window
            int Input = 0;
            // Keeps bringing the steel detailing host window forward and asking for the KWCURRENT
            // keyword; the loop ends only when a prompt fails while Esc is registered.
            while (Input == 0)
            {
                try
                {
                    iArtpApp.GetSynchronizationMngr().SetRcadForegroundWindow();
                    iacadpApp.ActiveDocument.Utility.GetKeyword(GardeTro.GetString("KWCURRENT"));  // keyword for command hide to Autodesk Autodesk.AutoCAD.
                }
                catch (Exception)
                {
                    long iKeyState = GetAsyncKeyState(VK_ESC);
                    if (iKeyState != 0)
                        Input = 1;
                }
            }
            
        }

        /// <summary>
        /// Prompts until the user picks a connection whose type equals Name; returns its ObjectID
        /// as int, or 0 after Esc.
        /// </summary>
        public int MatchPropCommand(string Name)
        {
            object oId = default(object), pt = default(object);
            
            try
            {
                iacadpApp.ActiveDocument.Utility.GetEntity(ref oId, ref pt, GardeTro.GetString("KWCURRENT"));
                IRbctDotAcadEntity oAcadEntity = (IRbctDotAcadEntity)oId;
                if (oAcadEntity.ObjectName == "RbCSMdlConnection")
                {
                    // A connection of another type counts as a miss and prompts again, just like
                    // any other object.
                    if (Name == SOLRADEXProcessor.GetConnectionType(oAcadEntity.ObjectID))
                        return (int)oAcadEntity.ObjectID;
                    else
                        return MatchPropCommand(Name);

                }
                else
                {
                    return MatchPropCommand(Name);
                }
            }
            catch
            {
                // Same Esc check as GetPart: 0 means cancelled, otherwise prompt again.
                long iKeyState = GetAsyncKeyState(VK_ESC);
                if (iKeyState != 0)
                    return 0;
                else
                    return MatchPropCommand(Name);
            }
        }
        

    }

    
}
