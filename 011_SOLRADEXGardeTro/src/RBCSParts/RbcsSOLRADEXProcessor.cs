/*
 * Creates and updates steel model objects through one SOLRADEX database edit service. The
 * constructor takes the service from the rcad handle and opens a connector editor. The Get
 * factories build plate, grate, user object, bolt, weld and profile wrappers and bind each one to
 * this processor with SetProcess. Profiles and welds built without an index get a database ID by
 * opening a steel editor, calling Accept and closing it again. ProcessObject passes an object to
 * ApplyProfileData, which picks a geometry routine for profiles by part type and hands everything
 * else to DispatchByType for a type-specific sync; the editor, data and attribute fields are
 * shared working state that these steps overwrite.
 */
using System;
using System.IO;
using System.Collections;
using System.Windows.Forms;
using System.Xml.Serialization;
using Autodesk.SOLRADEX.Root;
using Autodesk.SOLRADEX.Common;
using Autodesk.SOLRADEX.Steel;

namespace SOLRADEX.GardeTro.RBCSParts
{
    public partial class RbcsSOLRADEXProcessor
    {

        #region properties
        #region public
        /// <summary>
        /// Returns the AutoCAD handle that was given to the constructor.
        /// </summary>
        public IRbctDotAutoCAD Acad
        {
            get
            {
                return m_acad;
            }
        }

        #endregion public
        #endregion properties

        #region methods
        #region public
        #region CreateObj
        #region RbcsSOLRADEXProcessor()
        /// <summary>
        /// rcad must be non-null, because its edit service is fetched at once. That service is
        /// reused by every editor created later in this class, and a connector editor in get mode
        /// becomes the initial SteelEditor.
        /// </summary>
        public RbcsSOLRADEXProcessor(IRbctDotAutoCAD acad, IRbctDotRcad rcad)
        {
            //SOLRADEX services
            m_rcad = rcad;
            m_acad = acad;
            //Init
            ServiceT = rcad.GetDbEditService();
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_CONNECTOR, eRBCS_EDITOR.eRBCS_GET);
        }
        #endregion RbcsSOLRADEXProcessor()
        #region GetPlate()
        public RbcsPlate GetPlate()
        {
            RbcsPlate nPlate = new RbcsPlate();
            nPlate.SetProcess(this);
            return nPlate;
        }
        /// <summary>
        /// The index goes to the plate constructor only; unlike GetGrate, PartId is not set here.
        /// </summary>
        public RbcsPlate GetPlate(int Idx)
        {
            RbcsPlate nPlate = new RbcsPlate(Idx);
            nPlate.SetProcess(this);
            return nPlate;
        }
        #endregion GetPlate()
        #region GetGrate()
        public RbcsGrate GetGrate()
        {
            RbcsGrate nGrate = new RbcsGrate();
            nGrate.SetProcess(this);
            return nGrate;
        }
        public RbcsGrate GetGrate(int Idx)
        {
            RbcsGrate nGrate = new RbcsGrate(Idx);
            // PartId is set explicitly as well as being passed to the constructor.
            nGrate.PartId = Idx;
            nGrate.SetProcess(this);
            return nGrate;
        }
        #endregion GetGrate()
        #region GetUserOBj()
        public RbcsUOPart GetUserOBj()
        {
            RbcsUOPart nUOPart = new RbcsUOPart();
            nUOPart.SetProcess(this);
            return nUOPart;
        }
        public RbcsUOPart GetUserOBj(int Idx)
        {
            RbcsUOPart nUOPart = new RbcsUOPart(Idx);
            nUOPart.SetProcess(this);
            return nUOPart;
        }
        #endregion GetUserOBj()
        #region GetBolt()
        /// <summary>
        /// Retrieve or create a New RbcsBolt, not attached to DB yet
        /// </summary>
        public RbcsBolt GetBolt()
        {
            RbcsBolt newBolt = new RbcsBolt();
            // The bolted-part list is emptied so the bolt starts with no attached parts before it
            // is bound to this processor.
            newBolt.BoltedParts.Clear();
            newBolt.SetProcess(this);
            return newBolt;
        }
        /// <summary>
        /// Retrieve specified Bolt from DB with ID Idx, attach to DB
        /// </summary>
        public RbcsBolt GetBolt(int Idx)
        {
            RbcsBolt newBolt = new RbcsBolt(Idx);
            // ConnectorNumber is taken from the index, so the bolt carries the ID it was requested
            // with.
            newBolt.ConnectorNumber = Idx;
            newBolt.BoltedParts.Clear();
            newBolt.SetProcess(this);
            return newBolt;
        }
        #endregion GetBolt()
        #region GetAutoWeld
        public RbcsAutoWeld GetAutoWeld()
        {
            RbcsAutoWeld nWeld = new RbcsAutoWeld();
            nWeld.SetProcess(this);
            // The weld is bound first, then a weld editor is run and the ID it returns becomes
            // ConnectorNumber. IDConnector is read before the editor runs, and a value of 0 makes
            // RunEditorAccept create a new record.
            nWeld.ConnectorNumber = RunEditorAccept(nWeld.IDConnector);
            return nWeld;
        }
        /// <summary>
        /// Opens a weld editor in get mode and stores it in SteelEditor, replacing the previous
        /// one. Create is called only when ptID is 0; otherwise Accept runs on the editor as
        /// opened. The editor is closed and disposed before returning, so SteelEditor must be
        /// recreated before it is used again.
        /// </summary>
        private int RunEditorAccept(int ptID)
        {
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_WELD, eRBCS_EDITOR.eRBCS_GET);

            if (ptID == 0)
            {
                SteelEditor.Create();
            }
            int nID = SteelEditor.Accept();

            SteelEditor.Close();
            SteelEditor.Dispose();

            return nID;
        }
        /// <summary>
        /// Follows the same sequence as RunEditorAccept with a profile editor, except that Create
        /// is always called. Each call therefore makes a new profile record and returns its ID.
        /// </summary>
        private int AcceptNewEditor()
        {
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_PROFILE, eRBCS_EDITOR.eRBCS_GET);
            SteelEditor.Create();

            int nID = SteelEditor.Accept();

            SteelEditor.Close();
            SteelEditor.Dispose();

            return nID;
        }
        public RbcsAutoWeld GetAutoWeld(int Idx)
        {
            RbcsAutoWeld nWeld = new RbcsAutoWeld(Idx);
            nWeld.ConnectorNumber = Idx;
            nWeld.SetProcess(this);
            return nWeld;
        }
        #endregion GetAutoWeld
        #region GetUserWeld
        public RbcsUserWeld GetUserWeld()
        {
            RbcsUserWeld nWeld = new RbcsUserWeld();
            nWeld.SetProcess(this);
            nWeld.ConnectorNumber = RunEditorAccept(nWeld.IDConnector);
            return nWeld;
        }
        public RbcsUserWeld GetUserWeld(int Idx)
        {
            RbcsUserWeld nWeld = new RbcsUserWeld(Idx);
            nWeld.ConnectorNumber = Idx;
            nWeld.SetProcess(this);
            return nWeld;
        }
        #endregion GetUserWeld
        #region GetProfile()
        public RbcsProfile GetProfile()
        {
            RbcsProfile nProfile = new RbcsProfile();
            // The ID of the newly created profile record is stored before SetProcess binds the
            // profile.
            nProfile.PartId = AcceptNewEditor();
            nProfile.SetProcess(this);
            return nProfile;
        }
        public RbcsProfile GetProfile(int Idx)
        {
            RbcsProfile nProfile = new RbcsProfile(Idx);
            nProfile.PartId = Idx;
            nProfile.SetProcess(this);
            return nProfile;
        }
        #endregion GetProfile()
        #region GetProfileID()
        /// <summary>
        /// Creates a profile record, sets the type string on its section attribute to name, and
        /// returns the new record's ID. Each call makes a new record, even when name repeats. The
        /// -1 index is passed unchanged to both attribute calls.
        /// </summary>
        public int GetProfileID(string name)
        {
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_PROFILE, eRBCS_EDITOR.eRBCS_GET);
            SteelEditor.Create();
            pData = SteelEditor.GetData();
            SteelAttribute = pData.GetAttribute("RBCS_PRF_A_SEC", -1);

            SteelAttribute.SetStringValue("RBCS_PRF_P_SEC_TYPE", name, -1);

            int nID = SteelEditor.Accept();

            SteelEditor.Close();
            SteelEditor.Dispose();

            return nID;
        }
        #endregion GetProfileID()
        #endregion CreateObj
        #region UpdateObj
        #region UpdateObject
        /// <summary>
        /// The ocup flag selects between two branches that differ only in the flag passed to
        /// RecalculateSegments. For a profile, DetectPartType runs first. A PartType above 1 opens
        /// a connector editor on IDPart and reads its data into pData before the routine is chosen:
        /// types 2 to 5 and 24 to 27 recalculate segments, 28 and 29 read a double profile, and the
        /// remaining types build a compound profile. A PartType of 1 or less, and every non-profile
        /// object, goes to DispatchByType.
        /// </summary>
        bool ApplyProfileData(RbcsDataObject obj, bool ocup)
        {
            //Type: profile
            if (obj is RbcsProfile)
            {
                RbcsProfile profile = (RbcsProfile)obj;

                if (ocup == true)
                {
                    DetectPartType(ref obj);
                    //Set the part to update
                    if (profile.PartType > 1)
                    {
                        SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_CONNECTOR, eRBCS_EDITOR.eRBCS_GET);
                        SteelEditor.SetId(profile.IDPart);
                        pData = SteelEditor.GetData();
                        //Type specific
                        if (profile.PartType == 2 || profile.PartType == 3 || profile.PartType == 4 || profile.PartType == 5
                            || profile.PartType == 24 || profile.PartType == 25 || profile.PartType == 26 || profile.PartType == 27)
                        {
                            RecalculateSegments(ref profile, true);
                        }
                        else if (profile.PartType == 28 || profile.PartType == 29)
                        {
                            ReadDoubleProfile(ref profile);
                        }
                        else if (profile.PartType > 5 || profile.PartType < 24)
                        {
                            BuildCompoundProfile(ref profile);
                        }
                    }
                    else
                    {
                        DispatchByType(obj, ocup);
                    }
                }
                else
                {
                    DetectPartType(ref obj);
                    //Set the part to update
                    if (profile.PartType > 1)
                    {
                        SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.eRBCS_CONNECTOR, eRBCS_EDITOR.eRBCS_GET);
                        SteelEditor.SetId(profile.IDPart);
                        pData = SteelEditor.GetData();
                        //Type specific
                        if (profile.PartType == 2 || profile.PartType == 3 || profile.PartType == 4 || profile.PartType == 5
                            || profile.PartType == 24 || profile.PartType == 25 || profile.PartType == 26 || profile.PartType == 27)
                        {
                            RecalculateSegments(ref profile, false);
                        }
                        else if (profile.PartType == 28 || profile.PartType == 29)
                        {
                            ReadDoubleProfile(ref profile);
                        }
                        else if (profile.PartType > 5 || profile.PartType < 24)
                        {
                            BuildCompoundProfile(ref profile);
                        }
                    }
                    else
                    {
                        DispatchByType(obj, ocup);
                    }
                }
            }
            else
            {
                //Update all other objects
                DispatchByType(obj, ocup);
            }

            // Returns true whatever DispatchByType reports.
            return true;
        }
        #endregion UpdateObject

        #region internal
        /// <summary>
        /// Always returns true; the work itself is done by ApplyProfileData.
        /// </summary>
        internal bool ProcessObject(RbcsDataObject obj, bool ocup)
        {
            ApplyProfileData(obj, ocup);
            return true;
        }
        #endregion internal
        #endregion UpdateObj
        #endregion public
        #region internal

        #region UpdateObj
        #region UpdateObject
        /// <summary>
        /// Returns false only when obj matches none of the profile, plate, user object, weld or
        /// bolt tests. Both profile branches make the same call and pass ocup on.
        /// </summary>
        bool DispatchByType(RbcsDataObject obj, bool ocup)
        {
            //Type: profile
            if (obj is RbcsProfile)
            {
                RbcsProfile profile = (RbcsProfile)obj;

                if (ocup == true)
                {
                    #region profile update
                    SyncPartData(profile, ocup);
                    #endregion profile update
                }
                else
                {
                    #region profile update
                    SyncPartData(profile, ocup);
                    #endregion profile update
                }
            }
            //type: plate or grate
            else if (obj is RbcsPlate)
            {
                // The grate test sits inside the plate test, so a grate is recognised only when it
                // also passes the plate check. Grates go to the general part sync, while plain
                // plates go to the plate sync.
                if (obj is RbcsGrate)
                {
                    #region grate update
                    RbcsGrate grate = (RbcsGrate)obj;
                    SyncPartData(grate, ocup);
                    #endregion grate update
                }
                else
                {
                    #region plate update
                    RbcsPlate plate = (RbcsPlate)obj;
                    SyncPlateWithDatabase(plate, ocup);
                    #endregion plate update
                }
            }
            //type: user object
            else if (obj is RbcsUOPart)
            {
                #region user obj update
                RbcsUOPart uo = (RbcsUOPart)obj;
                SyncUserObjectPart(uo, ocup);
                #endregion user obj update
            }
            //type: weld connector
            else if (obj is RbcsWeld)
            {
                #region weld update
                RbcsWeld weld = (RbcsWeld)obj;
                SyncWeld(weld, ocup);
                #endregion weld update
            }
            //type: anchor or bolt
            else if (obj is RbcsBolt)
            {
                #region bolt update
                RbcsBolt bolt = (RbcsBolt)obj;
                SyncBolt(bolt, ocup);
                #endregion bolt update
            }
            //type: not defined
            else
            {
                return false;
            }

            return true;
        }
        #endregion UpdateObject
        #endregion UpdateObj
        #endregion internal
        #endregion methods

        #region PrivateMembers
        /// <summary>
        /// Handles from the constructor, kept for the lifetime of the processor.
        /// </summary>
        protected IRbctDotRcad m_rcad;
        protected IRbctDotAutoCAD m_acad;
        /// <summary>
        /// Edit service from the constructor, used to create every steel editor in this class.
        /// </summary>
        protected IRbctDotDbEditService ServiceT;
        /// <summary>
        /// Current editor. Each method that opens an editor overwrites this field, and the methods
        /// that close an editor also dispose it.
        /// </summary>
        protected IRbCSDotDbEditor SteelEditor;
        /// <summary>
        /// Data and attribute read from the current editor; like SteelEditor, they are replaced by
        /// the next call that reads them.
        /// </summary>
        protected IRbCSDotData pData;
        protected IRbCSDotAttribute SteelAttribute;
        protected IRbCSDotDbEditor iEdConn;
        protected IRbCSDotData pDataConn;
        protected IRbCSDotAttribute pAttConn;
        private RbctDotMatrix3d baseMatrix;
        /// <summary>
        /// Only this matrix is created when the processor is constructed; the other geometry fields
        /// stay null until they are assigned.
        /// </summary>
        private RbctDotMatrix3d ocsMatrix = new RbctDotMatrix3d();
        private RbctDotMatrix3d offsetMatrix;
        private RbctDotMatrix3d normalMatrix;
        private RbctDotPoint3d[] pointArray;
        private RbctDotPoint3d minPoint, maxPoint;
        private RbctDotPoint3d[] pointList;
        private RbctDotPoint2d inletPoint;
        private SOLRADEX.GardeTro.RBCSGeometry.Plane workPlane;
        private int partIndex, paramCount;
        private int[] boltIds;
        private ArrayList FlagList;
        private bool stateFlag;

        #endregion PrivateMembers
    }
}
