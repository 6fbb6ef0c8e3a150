/*
 * Tracks one steel connection: the main profiles it joins, the parts it created for its design,
 * and its bolts and welds. Changes are mirrored into the drawing through SOLRADEXProcessor. Design
 * code asks for parts through the Get* methods, which hand back existing parts of the wanted type
 * in collection order before creating new ones, and record every object handed out in the temp
 * lists. Update(true) then erases whatever was not handed out since the last update and makes the
 * temp lists the new contents, so a redesign reuses parts instead of recreating them. Reading
 * ObjectID creates the connection object when none exists yet, so members that test ObjectID can
 * create it, while members that test connectionId cannot.
 */
using System;
using SOLRADEX.GardeTro.RBCSGeometry;
using SOLRADEX.GardeTro.RBCSParts;

namespace SOLRADEX.GardeTro
{
    /// <summary>
    /// Class containing information about connection of particular assembly
    /// </summary>
    public class RbcsConnection
    {

        /// <summary>
        /// Zero means no database object is bound yet; the ObjectID getter fills it on first read,
        /// and SetCloneId or the ObjectID setter bind an existing one.
        /// </summary>
        internal int connectionId = 0;

        /// <summary>
        /// Collection of assembly's main parts
        /// </summary>
        public RbcsCollection<RbcsProfile> BaseCollection = new RbcsCollection<RbcsProfile>();

        /// <summary>
        /// Collection of created parts(temporary or redundant) that needs for connection design
        /// </summary>
        protected RbcsCollection<RbcsDataObject> CreatedCollection = new RbcsCollection<RbcsDataObject>();
        /// <summary>
        /// Created objects handed out by the Get* methods since the last Update(true); Update keeps
        /// exactly these and erases the other created parts.
        /// </summary>
        private RbcsCollection<RbcsDataObject> m_TempCreatedCollection = new RbcsCollection<RbcsDataObject>();

        /// <summary>
        /// Collection of connectors (bolts and welds) that needs for connection design
        /// </summary>
        protected RbcsCollection<RbcsConnector> ConnectorCollection = new RbcsCollection<RbcsConnector>();
        /// <summary>
        /// Bolts and welds handed out since the last Update(true), kept by Update while unrequested
        /// connectors are erased.
        /// </summary>
        private RbcsCollection<RbcsConnector> m_TempConnectorCollection = new RbcsCollection<RbcsConnector>();

        private Point3d m_Origin = new Point3d();
        /// <summary>
        /// Coordinates of Local Coordinate System point relative to assembly's Coordinate System
        /// </summary>
        public Point3d Origin
        {
            get
            {
                return m_Origin;
            }
            set
            {
                m_Origin = value;

                // Reading ObjectID creates the database object when the connection is unbound, so
                // setting Origin on a fresh connection also creates it.
                if (ObjectID > 0)
                {
                    GardeTro.SOLRADEXProcessor.SetOriginPoint(ObjectID, m_Origin);
                }
            }
        }
        private string m_Name = "";
        /// <summary>
        /// Name of connection design sheet in RBCS database
        /// </summary>
        public string Name
        {
            get
            {
                return m_Name;
            }
            set
            {
                m_Name = value;

                // On an unbound connection the ObjectID getter already writes m_Name while
                // creating the object, so the type is then written twice.
                if (ObjectID > 0)
                {
                    GardeTro.SOLRADEXProcessor.SetConnectionType(ObjectID, m_Name);
                }
            }
        }

        /// <summary>
        /// Class constructor
        /// </summary>
        public RbcsConnection()
        {
        }

        /// <summary>
        /// Deletes all connection design details that were not requested since the previous update
        /// and resets the part counters
        /// </summary>
        /// <param name="ToCad">If true - update the CAD database, else - do nothing</param>
        public void Update(bool ToCad)
        {
            // With false nothing happens, not even the counter reset, so the next Get* calls keep
            // advancing from where the previous ones stopped.
            if (ToCad)
            {
                // Zeroing the counters makes the next design pass reuse parts from the start of
                // each collection again.
                ResetCounters();
                int i;
                for (i = 0; i < CreatedCollection.Count; i++)
                {
                    // A created part not handed out since the last update is erased from the
                    // drawing; the cast requires every created object to be an RbcsBasePart.
                    if (!m_TempCreatedCollection.Contains(CreatedCollection[i]))
                    {
                        GardeTro.SOLRADEXProcessor.EraseSteelObject(((RbcsBasePart)CreatedCollection[i]).IDPart);
                    }
                }
                // The requested parts become the connection's created parts and the temp list is
                // emptied for the next pass.
                CreatedCollection = new RbcsCollection<RbcsDataObject>(m_TempCreatedCollection);
                m_TempCreatedCollection.Clear();

                // Walks backward so RemoveAt does not shift entries not yet visited; requested
                // connectors whose id no longer resolves to a drawing object (getDOId below 1) are
                // dropped.
                for (i = m_TempConnectorCollection.Count - 1; i >= 0; i--)
                {
                    int Index = GardeTro.Rcad.GetSteelTools().getDOId(m_TempConnectorCollection[i].IDConnector);
                    if (Index < 1)
                    {
                        m_TempConnectorCollection.RemoveAt(i);
                    }
                }
                for (i = 0; i < ConnectorCollection.Count; i++)
                {
                    // Only unrequested connectors that still exist in the drawing are erased, so
                    // one already deleted is not erased again.
                    if (!m_TempConnectorCollection.Contains(ConnectorCollection[i]))
                    {
                        int Index = GardeTro.Rcad.GetSteelTools().getDOId(ConnectorCollection[i].IDConnector); 
                        if (Index > 0)
                        {
                            GardeTro.SOLRADEXProcessor.EraseSteelObject(ConnectorCollection[i].IDConnector);
                        }
                    }
                }
                ConnectorCollection = new RbcsCollection<RbcsConnector>(m_TempConnectorCollection);
                m_TempConnectorCollection.Clear();

                // Regenerates the whole document so erased and changed objects are redrawn.
                GardeTro.Acad.ActiveDocument.Regen(Autodesk.SOLRADEX.Root.eRBCT_ACREGENTYPE.erbRegenAll);
            }
        }

        /// <summary>
        /// Binds this instance to connection ID and replaces all three collections with what the
        /// database holds for it, setting each loaded object's IDConn and refreshing it with
        /// Update(false). Unlike the ObjectID setter, which merges into the existing collections,
        /// earlier contents are discarded.
        /// </summary>
        public void SetCloneId(int ID)
        {
            connectionId = ID;
            // connectionId is already set, so the Origin setter writes the point just read back to
            // the same connection.
            Origin = GardeTro.SOLRADEXProcessor.GetOriginPoint(ID);

            RbcsCollection<int> str = GardeTro.SOLRADEXProcessor.GetAssignedParts(ID);
            int i;
            BaseCollection = new RbcsCollection<RbcsProfile>();
            for (i = 0; i < str.Count; i++)
            {
                RbcsProfile prof = GardeTro.SOLRADEXProcessor.GetProfile(str[i]);
                prof.IDConn = connectionId;
                prof.Update(false);
                BaseCollection.Add(prof);
            }

            RbcsCollection<int> partIds = GardeTro.SOLRADEXProcessor.GetCreatedParts(ID);
            CreatedCollection = new RbcsCollection<RbcsDataObject>();
            for (i = 0; i < partIds.Count; i++)
            {
                RbcsPart nd = GardeTro.SOLRADEXProcessor.GetPart(partIds[i]);
                nd.IDConn = connectionId;
                nd.Update(false);
                CreatedCollection.Add(nd);
            }

            RbcsCollection<int> connectorIds = GardeTro.SOLRADEXProcessor.GetConnectors(ID);
            ConnectorCollection = new RbcsCollection<RbcsConnector>();
            int j;
            for (j = 0; j < connectorIds.Count; j++)
            {
                RbcsConnector cs = GardeTro.SOLRADEXProcessor.GetConnector(connectorIds[j]);
                cs.IDConn = connectionId;
                cs.Update(false);
                ConnectorCollection.Add(cs);
            }
        }

        /// <summary>
        /// Called only from Update(true); between updates the Get* methods only advance these
        /// counters.
        /// </summary>
        private void ResetCounters()
        {
            m_BaseCounter = 0;

            m_PlCounter = 0;
            m_UsOCounter = 0;
            m_GrCounter = 0;
            m_BoltCounter = 0;
            m_AWeldCounter = 0;
            m_UWeldCounter = 0;
        }

        /// <summary>
        /// Number of parts the connection holds: the parts it created and its connectors (bolts
        /// and welds).
        /// </summary>
        public int PartCount
        {
            // Main profiles in BaseCollection are not counted.
            get { return CreatedCollection.Count + ConnectorCollection.Count; }
        }

        /// <summary>
        /// Returns the first object of type T at or after StartIndex and moves StartIndex just past
        /// it, or null with StartIndex unchanged when none is left. Example: with created parts
        /// [plate, profile, plate] and the plate counter at 0, plate requests get index 0 (counter
        /// 1), then index 2 (counter 3), then null, so a third plate is created new.
        /// </summary>
        internal object FindNextCreated<T>(ref int StartIndex)
        {
            for (int i = StartIndex; i < CreatedCollection.Count; i++)
            {
                if (CreatedCollection[i] is T)
                {
                    StartIndex = i + 1;
                    return CreatedCollection[i];
                }
            }
            return null;
        }

        /// <summary>
        /// Same scan as FindNextCreated, over the bolts and welds.
        /// </summary>
        internal object FindNextConnector<T>(ref int StartIndex)
        {
            for (int i = StartIndex; i < ConnectorCollection.Count; i++)
            {
                if (ConnectorCollection[i] is T)
                {
                    StartIndex = i + 1;
                    return ConnectorCollection[i];
                }
            }
            return null;
        }

        /// <summary>
        /// Position in CreatedCollection where the next profile search starts; each Get* method has
        /// its own counter, so types are reused independently.
        /// </summary>
        private int m_BaseCounter = 0;
        /// <summary>
        /// Get RbcsProfile from stack if possible or create new 
        /// </summary>
        /// <returns>RbcsProfile</returns>
        public RbcsProfile GetProfile()
        {
            RbcsProfile ret;
            // Reuses the next profile among the created parts, or makes a new one. A new object
            // joins CreatedCollection only at the next Update(true), so once reuse runs out, later
            // requests in the same pass keep creating new ones.
            object Added = FindNextCreated<RbcsProfile>(ref m_BaseCounter);
            if (Added == null)
            {
                ret = GardeTro.SOLRADEXProcessor.GetProfile();
                // Reading ObjectID binds an unbound connection first, then the new part is listed
                // as one of its created parts.
                if (ObjectID > 0)
                {
                    GardeTro.SOLRADEXProcessor.AddCreatedPart(ObjectID, ret.IDPart);
                }
            }
            else
            {
                ret = (RbcsProfile)Added;
            }

            // Recording the profile as requested is what keeps Update(true) from erasing it.
            m_TempCreatedCollection.Add(ret);
            if (ObjectID > 0)
            {
                ret.IDConn = ObjectID;
            }

            return ret;
        }

        /// <summary>
        /// Search position for plates; GetPlate follows the GetProfile scheme but refreshes a new
        /// plate with Update(false) before registering it.
        /// </summary>
        private int m_PlCounter = 0;
        /// <summary>
        /// Get RbcsPlate from stack if possible or create new 
        /// </summary>
        /// <returns>RbcsPlate</returns>
        public RbcsPlate GetPlate()
        {
            RbcsPlate ret;
            object Added = FindNextCreated<RbcsPlate>(ref m_PlCounter);
            if (Added == null)
            {
                ret = GardeTro.SOLRADEXProcessor.GetPlate();
                ret.Update(false);
                if (ObjectID > 0)
                {
                    GardeTro.SOLRADEXProcessor.AddCreatedPart(ObjectID, ret.IDPart);
                }
            }
            else
            {
                ret = (RbcsPlate)Added;
            }
            m_TempCreatedCollection.Add(ret);
            if (ObjectID > 0)
            {
                ret.IDConn = ObjectID;
            }
            return ret;
        }


        /// <summary>
        /// Search position for RbcsUOPart objects; GetUserOBj follows the same scheme as GetPlate.
        /// </summary>
        private int m_UsOCounter = 0;
        /// <summary>
        /// Get RbcsUOPart from stack if possible or create new 
        /// </summary>
        /// <returns>RbcsUOPart</returns>
        public RbcsUOPart GetUserOBj()
        {
            RbcsUOPart ret;
            object Added = FindNextCreated<RbcsUOPart>(ref m_UsOCounter);
            if (Added == null)
            {
                ret = GardeTro.SOLRADEXProcessor.GetUserOBj();
                ret.Update(false);
                if (ObjectID > 0)
                {
                    GardeTro.SOLRADEXProcessor.AddCreatedPart(ObjectID, ret.IDPart);
                }
            }
            else
            {
                ret = (RbcsUOPart)Added;
            }
            m_TempCreatedCollection.Add(ret);
            if (ObjectID > 0)
            {
                ret.IDConn = ObjectID;
            }
            return ret;
        }


        /// <summary>
        /// Search position for grates; GetGrate follows the same scheme as GetPlate.
        /// </summary>
        private int m_GrCounter = 0;
        /// <summary>
        /// Get RbcsGrate from stack if possible or create new 
        /// </summary>
        /// <returns>RbcsGrate</returns>
        public RbcsGrate GetGrate()
        {
            RbcsGrate ret;
            object Added = FindNextCreated<RbcsGrate>(ref m_GrCounter);
            if (Added == null)
            { 
                ret = GardeTro.SOLRADEXProcessor.GetGrate();
                ret.Update(false);
                if (ObjectID > 0)
                {
                    GardeTro.SOLRADEXProcessor.AddCreatedPart(ObjectID, ret.IDPart);
                }
            }
            else
            {
                ret = (RbcsGrate)Added;
            }
            m_TempCreatedCollection.Add(ret);
            if (ObjectID > 0)
            {
                ret.IDConn = ObjectID;
            }
            return ret;
        }


        /// <summary>
        /// Search position in ConnectorCollection for bolts; bolts are reused from the connectors
        /// and registered with AddConnector rather than AddCreatedPart.
        /// </summary>
        private int m_BoltCounter = 0;
        /// <summary>
        /// Get RbcsBolt from stack if possible or create new 
        /// </summary>
        /// <returns>RbcsBolt</returns>
        public RbcsBolt GetBolt()
        {
            RbcsBolt ret;
            object Added = FindNextConnector<RbcsBolt>(ref m_BoltCounter);
            if (Added == null)
            {
                ret = GardeTro.SOLRADEXProcessor.GetBolt();
                ret.Update(false);
                if (ObjectID > 0)
                {
                    GardeTro.SOLRADEXProcessor.AddConnector(ObjectID, ret.IDConnector);
                }
            }
            else
            {
                ret = (RbcsBolt)Added;
                // A reused bolt loses its previous bolted parts, so the caller has to list them
                // again for this pass.
                ret.BoltedParts.Clear();
            }
            m_TempConnectorCollection.Add(ret);
            if (ObjectID > 0)
            {
                ret.IDConn = ObjectID;
            }
            return ret;
        }


        /// <summary>
        /// Search position for automatic welds; GetAutoWeld follows GetBolt, but a new weld is not
        /// refreshed with Update(false) and a reused one is not cleared.
        /// </summary>
        private int m_AWeldCounter = 0;
        /// <summary>
        /// Get RbcsAutoWeld from stack if possible or create new 
        /// </summary>
        /// <returns>RbcsAutoWeld</returns>
        public RbcsAutoWeld GetAutoWeld()
        {
            RbcsAutoWeld ret;
            object Added = FindNextConnector<RbcsAutoWeld>(ref m_AWeldCounter);
            if (Added == null)
            {
                ret = GardeTro.SOLRADEXProcessor.GetAutoWeld();
                if (ObjectID > 0)
                {
                    GardeTro.SOLRADEXProcessor.AddConnector(ObjectID, ret.IDConnector);
                }
            }
            else
            {
                ret = (RbcsAutoWeld)Added;
            }
            m_TempConnectorCollection.Add(ret);
            if (ObjectID > 0)
            {
                ret.IDConn = ObjectID;
            }
            return ret;
        }


        /// <summary>
        /// Search position for user welds; GetUserWeld follows the same scheme as GetAutoWeld.
        /// </summary>
        private int m_UWeldCounter = 0;
        /// <summary>
        /// Get RbcsUserWeld from stack if possible or create new 
        /// </summary>
        /// <returns>RbcsUserWeld</returns>
        public RbcsUserWeld GetUserWeld()
        {
            RbcsUserWeld ret;
            object Added = FindNextConnector<RbcsUserWeld>(ref m_UWeldCounter);
            if (Added == null)
            {
                ret = GardeTro.SOLRADEXProcessor.GetUserWeld();
                if (ObjectID > 0)
                {
                    GardeTro.SOLRADEXProcessor.AddConnector(ObjectID, ret.IDConnector);
                }
            }
            else
            {
                ret = (RbcsUserWeld)Added;
            }
            m_TempConnectorCollection.Add(ret);
            if (ObjectID > 0)
            {
                ret.IDConn = ObjectID;
            }
            return ret;
        }

        /// <summary>
        /// Gets object ID from ACAD database.
        /// If object was not created in ACAD database, it will create new object record in Dataset storage
        /// </summary>
        public int ObjectID
        {
            get
            {
                // On first read, creates the steel object, writes Name as its connection type and
                // assigns the main parts to it.
                if (connectionId == 0)
                {
                    connectionId = GardeTro.SOLRADEXProcessor.CreateSteelObject();
                    GardeTro.SOLRADEXProcessor.SetConnectionType(connectionId, m_Name);
                    int i;
                    for (i = 0; i < BaseCollection.Count; i++)
                    {
                        // Parts with PartType below 2 are assigned directly; the others are
                        // assigned through each sub-part reached with Count() and Get(j).
                        if (BaseCollection[i].PartType < 2)
                        {
                            BaseCollection[i].IDConn = connectionId; 
                            GardeTro.SOLRADEXProcessor.AssignPart(connectionId, BaseCollection[i].IDPart); 
                        }
                        else
                        {
                            int j;
                            for (j = 0; j < BaseCollection[i].Count(); j++)
                            {
                                BaseCollection[i].Get(j).IDConn = connectionId;
                                GardeTro.SOLRADEXProcessor.AssignPart(connectionId, BaseCollection[i].Get(j).IDPart); 
                            }
                        }
                    }
                }
                return connectionId;
            }
            set
            {
                // Binds to an existing connection and merges its data. Base profiles are added
                // only when no entry has the same IDPart, while created parts and connectors are
                // appended without a duplicate check.
                connectionId = value;
                Origin = GardeTro.SOLRADEXProcessor.GetOriginPoint(connectionId);
                RbcsCollection<int> parts = GardeTro.SOLRADEXProcessor.GetAssignedParts(connectionId);
                int i;
                RbcsProfile prof;
                for (i = 0; i < parts.Count; i++)
                {
                    prof = GardeTro.SOLRADEXProcessor.GetProfile(parts[i]);
                    prof.IDConn = connectionId;
                    prof.Update(false);
                    bool found = false;
                    int j;
                    for (j = 0; j < BaseCollection.Count; j++)
                    {
                        if (BaseCollection[j].IDPart == prof.IDPart)
                        {
                            found = true;
                            break;
                        }
                    }
                    if (!found)
                    {
                        BaseCollection.Add(prof);
                    }
                }

                RbcsCollection<int> dataobjects = GardeTro.SOLRADEXProcessor.GetCreatedParts(connectionId);
                RbcsPart pt;
                for (i = 0; i < dataobjects.Count; i++)
                {
                    pt = GardeTro.SOLRADEXProcessor.GetPart(dataobjects[i]);
                    pt.IDConn = connectionId;
                    pt.Update(false);
                    CreatedCollection.Add(pt);
                }

                RbcsCollection<int> connectors = GardeTro.SOLRADEXProcessor.GetConnectors(connectionId);
                for (i = 0; i < connectors.Count; i++)
                {
                    RbcsConnector pt2 = GardeTro.SOLRADEXProcessor.GetConnector(connectors[i]);
                    pt2.IDConn = connectionId;
                    pt2.Update(false);
                    ConnectorCollection.Add(pt2);
                }
            }
        }

        /// <summary>
        /// Saves RbcsParameters collection in DWG database or overwrites it if parameter already exists
        /// </summary>
        public void SaveParameters(RbcsCollection<RbcsParameter> Parameters)
        {
            // Tests the field rather than ObjectID, so it never creates an object; on an unbound
            // connection the parameters are not saved.
            if (connectionId > 0)
            {
                GardeTro.SOLRADEXProcessor.SetParameters(connectionId, ref Parameters);
            }
        }

        /// <summary>
        /// Writes to whatever connection ID is given, without checking it.
        /// </summary>
        public void SaveParameters(int ID, RbcsCollection<RbcsParameter> Parameters)
        {            
            GardeTro.SOLRADEXProcessor.SetParameters(ID, ref Parameters);
        }

        /// <summary>
        /// Loads RbcsParameters collection from DWG database
        /// </summary>
        public void LoadParameters(ref RbcsCollection<RbcsParameter> Parameters)
        {
            // On an unbound connection Parameters is left as passed in.
            if (connectionId > 0)
            {
                GardeTro.SOLRADEXProcessor.GetParameters(connectionId, ref Parameters);
            }
        }

        public void LoadParameters(int ID, ref RbcsCollection<RbcsParameter> Parameters)
        {            
            GardeTro.SOLRADEXProcessor.GetParameters(ID, ref Parameters);
        }
        public string LoadStringData()
        {
            // Returns an empty string when the connection is unbound.
            string Data="";
            if (connectionId > 0)
            {
                Data = GardeTro.SOLRADEXProcessor.GetText(connectionId);
            }
            return Data;
        }
        public string LoadStringData(int ID)
        {
            return GardeTro.SOLRADEXProcessor.GetText(ID);
        }

        public void SaveStringData(string data)
        {
            // On an unbound connection the data is dropped.
            if (connectionId > 0)
            {                
                GardeTro.SOLRADEXProcessor.SetText(connectionId, data);
            }
        }
        public void SaveStringData(int ID, string data)
        {
            GardeTro.SOLRADEXProcessor.SetText(ID, data);
        }

        /// <summary>
        /// Sets design connection status Valid
        /// </summary>
        public void SetValidConnection()
        {
            // Has no effect while the connection is unbound.
            if (connectionId > 0)
            {
                GardeTro.SOLRADEXProcessor.MarkConnectionValid(connectionId);
            }
        }

        /// <summary>
        /// Clears all machinings assigned to assembly's main parts and created parts
        /// </summary>
        public void ClearConnectionMachinings()
        {
            // Clears each part's in-memory machining list and the machinings the processor holds
            // for that part under this connection id. For main parts with PartType 2 or more, the
            // composite's own list and each sub-part are cleared.
            int i;
            for (i = 0; i < BaseCollection.Count; i++)
            {
                if (BaseCollection[i].PartType < 2)
                {
                    BaseCollection[i].Machinings.Clear();
                    GardeTro.SOLRADEXProcessor.RemoveMachining(BaseCollection[i].IDPart, connectionId);
                }
                else
                {
                    BaseCollection[i].Machinings.Clear();
                    int j;
                    for (j = 0; j < BaseCollection[i].Count(); j++)
                    {
                         ((RbcsPart)BaseCollection[i].Get(j)).Machinings.Clear(); 
                         GardeTro.SOLRADEXProcessor.RemoveMachining(BaseCollection[i].Get(j).IDPart, connectionId);
                    }
                }
            }
            // Each created object is cast to RbcsPart here, the same requirement Update places on
            // them.
            for (i = 0; i < CreatedCollection.Count; i++)
            {
               ((RbcsPart)CreatedCollection[i]).Machinings.Clear();
               GardeTro.SOLRADEXProcessor.RemoveMachining(((RbcsPart)CreatedCollection[i]).IDPart, connectionId);
            }
        }

        /// <summary>
        /// Clears ID connection, base, created, parts and connectors collection
        /// </summary>
        public void ClearConnection()
        {
            // Zeroing connectionId makes the next ObjectID read create a new object. Name, Origin
            // and the counters are kept, and an unbound connection leaves its collections
            // untouched.
            if (connectionId != 0)
            {
                connectionId = 0;

                BaseCollection.Clear();
                CreatedCollection.Clear();
                m_TempCreatedCollection.Clear();
                ConnectorCollection.Clear();
                m_TempConnectorCollection.Clear();
            }
        }

    }
}
