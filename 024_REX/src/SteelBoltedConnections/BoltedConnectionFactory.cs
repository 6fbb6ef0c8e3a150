/*
 * Builds and maintains an end plate connection between two picked steel profiles, inside the host
 * drawing. The first profile is treated as the column and the second as the beam. Each entry point
 * (create, modify, copy, update) fills the shared `connection` base collection, checks the pair
 * with CheckProfiles, which also sets the shared `connectionOrigin`, and then procPart draws the
 * plate, beam cut, welds and bolts from the extension's Data. Data is kept between sessions as a
 * Base64 string stored on the connection object and again on a default object for this connection
 * type; SetDefaultPlateData reads that default object back as the starting setup. OnCommand maps
 * the run context string to the matching Run method.
 */
namespace SteelBoltedConnections
{
  using Autodesk.SOLRADEX.Root;
  using Autodesk.SOLRADEX.Steel;
  using Autodesk.REX.Common;
  using SOLRADEX.GardeTro;
  using SOLRADEX.GardeTro.RBCSGeometry;
  using SOLRADEX.GardeTro.RBCSParts;
  using SOLRADEX.GardeTro.RBCSMachinings;
  using REX;
  using REX.DSteelConnB2CEP;
  using REX.Common;
  using REX.Common.Robot;
  using REX.Common.Robot.Tools;
  using REX.Common.Steel.Connections;
  using RobotOM;
  using System;
  using System.Collections.Generic;
  using System.IO;
  using System.Windows.Forms;


  #region Class BoltedConnectionFactory - Main class
  /// <summary>
  /// Creates, modifies, copies and updates a bolted end plate connection
  /// between a column and a beam.
  /// </summary>
  class BoltedConnectionFactory : REXConnectionBaseFactory<Data, ExtensionAccessor.SteelConnectionExtension>
  {
    private const int ICreate = 1;
    private const int ICreateDetail = 0;    

    #region Events
    /// <summary>
    /// Signature for listeners of RaiseError: a message plus its severity level.
    /// </summary>
    public delegate void ErrorReportHandler(string message, REXErrorLevel level);
    public event ErrorReportHandler ErrorReported;
    #endregion

    /// <summary>
    /// Passed to the material loader when a materials-changed control command arrives; nothing in
    /// this class assigns it.
    /// </summary>
    public RobotApplication RobotApp;
    /// <summary>
    /// The connection being worked on. Its BaseCollection holds the column at index 0 and the beam
    /// at index 1, and every method here reads them in that order; RunMcopy replaces this object
    /// with a new one for each matched pair.
    /// </summary>
    private RbcsConnection connection;
    /// <summary>
    /// Written by RunCreate, RunModify and RunUpdate, and read by OnRun to decide whether to build.
    /// </summary>
    private bool createSuccess;
    /// <summary>
    /// Supplies the diameter and grade lists shown in the data, and writes its bolt parameters into
    /// each new bolt in procPart before the per-connection values override them.
    /// </summary>
    private RbcsBoltParameters boltParams;
    /// <summary>
    /// Set by CheckProfiles and assigned as is to the connection in procPart, so the value used is
    /// the one from the most recent CheckProfiles call.
    /// </summary>
    private Point3d connectionOrigin = new Point3d();

    #region Inits

		// Constructor
		public BoltedConnectionFactory(REXExtension Extension) : base(Extension)
		{			
			// Hands the host's drawing and steel interfaces to the static GardeTro helper, which
			// the later calls in this class go through, so this has to run before anything else
			// here.
			GardeTro.Init((IRbctDotAutoCAD)((REXRCADAccess)Extension.RCAD).AutoCAD, (IRbctDotRcad)((REXRCADAccess)Extension.RCAD).RCad);
			connection=new RbcsConnection();			
			boltParams=new RbcsBoltParameters();			
			// only the bolt values and lists it read are used: the scratch bolt it made leaves the drawing
			boltParams.TerminateBoltParameters();
		}

		/// <summary>
		/// Connection type name: it is given to built connections, passed to GetModify to find
		/// connections to edit, and used as the key of the default object.
		/// </summary>
		private string connId="DSteelConnB2CEP";		
				
		/// <summary>
		/// Raises the error event
		/// </summary>
		/// <param name="message"></param>
		/// <param name="level"></param>
		public void RaiseError(string message, REXErrorLevel level)
		{
			// With no subscriber the message is simply dropped.
			if ( ErrorReported != null )
				ErrorReported(message, level);
		}

		/// <summary>
		/// Create connection on selection
		/// </summary>
		/// <returns></returns>
		public bool RunCreate()
		{
			ExtensionAccessor.SteelConnectionExtension	connExtension=(ExtensionAccessor.SteelConnectionExtension)this.ThisExtension;

			// Each create run starts from true; a cancelled pick below returns false at once
			// without touching the data.
			createSuccess=true;

			// Fills BaseCollection with the picked column and beam in that order.
			createSuccess=SelectProfiles();
			if (createSuccess==false) return createSuccess;

			// This result is what OnRun later checks before building; the call also sets
			// connectionOrigin for procPart.
			createSuccess=CheckProfiles();

			FillDataFromProfiles();
			// Loads the default object's stored data into ThisData first, and writes hard-coded
			// defaults only when nothing was stored.
			SetDefaultPlateData();

			return createSuccess;
		}

		/// <summary>
		/// Connectin modifing
		/// </summary>
		/// <returns></returns>
		public bool RunModify()
		{
			ExtensionAccessor.SteelConnectionExtension	connExtension=(ExtensionAccessor.SteelConnectionExtension)this.ThisExtension;

			// Ids of stored connections with this type name picked for modification; only the
			// first one is used.
			RbcsCollection<int> connectionIDs=GardeTro.SOLRADEXCommand.GetModify(connId);

			if (connectionIDs.Count<1) return false;

			// The profiles and stored settings read below come through this id.
			connection.ObjectID=connectionIDs[0];

			// Order matters: profile values are written into ThisData first, then the stored
			// Base64 data is loaded over ThisData.
			FillDataFromProfiles();

			loadConnection();

			createSuccess=CheckProfiles();

			return createSuccess;
		}

		/// <summary>
		/// Copy connection
		/// </summary>
		public bool RunMcopy()
		{			
			ExtensionAccessor.SteelConnectionExtension	connExtension=(ExtensionAccessor.SteelConnectionExtension)this.ThisExtension;			

			// The holder carries the id of the connection being copied. It is set to 0 after
			// reading, so a later read returns 0 and this method returns false.
			IRbCSDotConnectionCopyHolder copyConnection = GardeTro.Rcad.GetSteelConnectionCopyHolder();
      int connectionID = copyConnection.OldConnection;
			copyConnection.OldConnection = 0;
			copyConnection=null;

			if (connectionID == 0)
				return false;

			// Loads the source connection's stored settings into ThisData, so each copy built
			// below uses them.
			loadConnection(connectionID);

			IRbctDotAcadSelectionSet selectionSet = GardeTro.Acad.ActiveDocument.SelectionSets.Add("MCopy");
			// Emptied before the on-screen pick so only what the user picks now is counted.
			selectionSet.Clear();

			selectionSet.SelectOnScreen();
			if (selectionSet.Count > 0)
			{
				RbcsCollection<RbcsProfile> profiles = new RbcsCollection<RbcsProfile>();
				int itemIndex;
				for (itemIndex=0; itemIndex < selectionSet.Count; itemIndex++)
				{
					// Only profile objects are kept; each one is bound to the processor and
					// updated so its geometry can be compared below.
					if (selectionSet.Item(itemIndex).ObjectName == "RbCSMdlProfile")
					{
						RbcsProfile profile = new RbcsProfile(selectionSet.Item(itemIndex).ObjectID);
						profile.SetProcess(GardeTro.SOLRADEXProcessor);
						profile.Update(false);

						profiles.Add(profile);
					}
				}

				if (profiles.Count==0) return false;

				// Rebinding to the source id gives access to the source's column and beam for
				// matching.
				connection.ObjectID=connectionID;

				#region Two connect
				// Only sources with exactly two base profiles are copied; any other source falls
				// through to the false return.
				if(connection.BaseCollection.Count==2)
				{
					if(profiles.Count<2) return false;

					RbcsCollection<RbcsProfile> firstProfiles = new RbcsCollection<RbcsProfile>();
					RbcsCollection<RbcsProfile> secondProfiles = new RbcsCollection<RbcsProfile>();
					int indx;

					// Runs backwards because RemoveAt shortens the list, and a forward loop would
					// skip the item after each removed one. A candidate column must share the
					// source column's section and lie parallel or antiparallel to it. A candidate
					// beam only needs the source beam's section. One profile can land in both
					// lists; the IDPart test below stops it pairing with itself.
					for(indx=profiles.Count-1;indx>-1;indx--)
					{
						if(profiles[indx].SecType==connection.BaseCollection[0].SecType)
						{							
							double gamma=connection.BaseCollection[0].Matrix.XVector.AngleBy(profiles[indx].Matrix.XVector);
							// Only an exact 0 or PI counts; no tolerance is applied to the angle.
							if(gamma==0 || gamma==Math.PI)
								firstProfiles.Add(profiles[indx]);						
						}
						if(profiles[indx].SecType==connection.BaseCollection[1].SecType)
							secondProfiles.Add(profiles[indx]);
						if(profiles[indx].SecType != connection.BaseCollection[0].SecType &&
							profiles[indx].SecType != connection.BaseCollection[1].SecType)
							profiles.RemoveAt(indx);
					}

					// A pair qualifies only when its X-to-X and Z-to-Z angles equal these source
					// angles or their supplements. Example: a source beam square to its column
					// gives mainAngle PI/2, so a candidate pair with gamma PI/2 passes, and PI -
					// PI/2 is also PI/2.
					double mainAngle=connection.BaseCollection[0].Matrix.XVector.AngleBy(connection.BaseCollection[1].Matrix.XVector);
					double mainAngle2=connection.BaseCollection[0].Matrix.ZVector.AngleBy(connection.BaseCollection[1].Matrix.ZVector);

					RbcsCollection<RbcsProfile[]> profilePairs=new RbcsCollection<RbcsProfile[]>();

					for(int i1=0; i1<firstProfiles.Count; i1++)
					{
						for(int i2=0; i2<secondProfiles.Count; i2++)
						{
							// Skips a profile paired with itself, pairs that are not near each
							// other, and pairs that already share any connection.
							if(firstProfiles[i1].IDPart==secondProfiles[i2].IDPart) continue;
							if(!IsInBoundingBox(firstProfiles[i1],secondProfiles[i2])) continue;

							double gamma=firstProfiles[i1].Matrix.XVector.AngleBy(secondProfiles[i2].Matrix.XVector);
							double gamma2=firstProfiles[i1].Matrix.ZVector.AngleBy(secondProfiles[i2].Matrix.ZVector);

							if(mainAngle!=gamma && Math.PI-mainAngle!=gamma) continue;
							if(mainAngle2!=gamma2 && Math.PI-mainAngle2!=gamma2) continue;
							
							if(HaveNoCommonConnection(firstProfiles[i1],secondProfiles[i2])==true)
								profilePairs.Add(new RbcsProfile[]{firstProfiles[i1], secondProfiles[i2]});
						}
					}

					// Each pair gets a fresh connection object that is built at once, so
					// `connection` ends up pointing at the last copy built.
					if(profilePairs.Count>0)
					{
						for(int i=0; i<profilePairs.Count; i++)
						{
							connection = new RbcsConnection();
							connection.BaseCollection.Add(profilePairs[i][0]);
							connection.BaseCollection.Add(profilePairs[i][1]);

							procPart();
						}
					}
				}
				#endregion
			}
			selectionSet.Delete();

			// Returns false even after building copies; OnCommand hands this value back as the
			// command result.
			return false;
		}
		/// <summary>
		/// called after update
		/// </summary>
		/// <returns></returns>
		public bool RunUpdate()
		{		
			ExtensionAccessor.SteelConnectionExtension	connExtension=(ExtensionAccessor.SteelConnectionExtension)this.ThisExtension;

			IRbCSDotConnectionCopyHolder copyConnection = GardeTro.Rcad.GetSteelConnectionCopyHolder();
			// Unlike RunMcopy, the holder's id is read here but not reset.
			int connectionID = copyConnection.OldConnection;
			copyConnection=null;

			if (connectionID == 0)
				return false;

			connection.ObjectID=connectionID;
			loadConnection();

			// Re-checks the pair before rebuilding; a passing check also recomputes
			// connectionOrigin from the profiles' current positions.
			if(CheckProfiles()==true)
			{
				RefreshData();
				procPart();
			}

			return false;
		}

		/// <summary>
		/// Converse objects to data
		/// </summary>
    public void RefreshData()
    { 
      ExtensionAccessor.SteelConnectionExtension dataExtension = (ExtensionAccessor.SteelConnectionExtension)this.ThisExtension;      
      Data connData = dataExtension.ThisData;
    }

		/// <summary>
		/// Fills connection data from the selected profiles
		/// </summary>
    public void FillDataFromProfiles()
    {
			// Both profiles are needed; with fewer, ThisData is left unchanged.
			if (connection.BaseCollection.Count < 2)
				return;

			RbcsProfile m_Profile = connection.BaseCollection[0];//column
			RbcsProfile m_Profile1 = connection.BaseCollection[1];//beam
			Data connData = ((ExtensionAccessor.SteelConnectionExtension)this.ThisExtension).ThisData;

			#region Set matir parameters
			// The dictionary is copied into an array in index order for the material list.
			IRbCSDotMaterialDictionary matrDict = GardeTro.Rcad.GetSteelMaterialDictionary();
			string[] matList = new string[matrDict.GetCount()];
			for (int i = 0; i < matrDict.GetCount(); i++)
			{
				matList[i] = matrDict.GetMaterial(i);
			}
			connData.Global.availableMaterials = matList;

			connData.Global.defComponentMaterialName = GardeTro.DfPlMat;
			#endregion

			#region Column
			connData.Column.materialName=m_Profile.Material;
			connData.Column.name=m_Profile.SecType;
			connData.Column.shapeType=m_Profile.SecID;
			// Profile sizes come in drawing units and are stored through ToDataUnits.
			connData.Column.Dimens.h = ToDataUnits(m_Profile.Depth);
			connData.Column.Dimens.b = ToDataUnits(m_Profile.FlangeWidth);
			connData.Column.Dimens.tw = ToDataUnits(m_Profile.WebThickness);
			connData.Column.Dimens.tf = ToDataUnits(m_Profile.FlangeThickness);
			connData.Column.Dimens.r = ToDataUnits(m_Profile.RootRadius);
			#endregion

			#region Beam
			connData.Beam.Section.materialName=m_Profile1.Material;
			connData.Beam.Section.name=m_Profile1.SecType;
			connData.Beam.Section.shapeType=m_Profile1.SecID;
			connData.Beam.Section.Dimens.h=ToDataUnits(m_Profile1.Depth);
			connData.Beam.Section.Dimens.b = ToDataUnits(m_Profile1.FlangeWidth);
			connData.Beam.Section.Dimens.tw=ToDataUnits(m_Profile1.WebThickness);
			connData.Beam.Section.Dimens.tf=ToDataUnits(m_Profile1.FlangeThickness);
			connData.Beam.Section.Dimens.r = ToDataUnits(m_Profile1.RootRadius);
			// the beam's slope: 0 for a beam square to the column, as the data reads it
			connData.Beam.angle=Math.PI/2-m_Profile.Matrix.XVector.AngleBy(m_Profile1.Matrix.XVector);
			#endregion

			// Each diameter becomes a string through Convert.ToString, which uses the current
			// culture's number format.
			string[] boltDiam=new string[boltParams.DiameterList.Length];

			for(int i=0; i<boltDiam.Length; i++)
			{
				boltDiam[i]=System.Convert.ToString(boltParams.DiameterList[i]);
			}

		  connData.Bolts.diam   =  boltDiam;
			connData.Bolts.cls    =  boltParams.GradeList;			
    }

		/// <summary>
		/// Sets default connection data when no stored data exists
		/// </summary>
		public void SetDefaultPlateData()
		{
			// Without both profiles nothing is loaded or written.
			if(connection.BaseCollection.Count<2)return;

			RbcsProfile pr1=connection.BaseCollection[0];
			RbcsProfile pr2=connection.BaseCollection[1];

			Data connData=this.ThisData;
			
			// Loads any data stored on the default object into ThisData. When that object holds no
			// string, loadConnection returns null and the defaults below are written instead.
			Data oldData=loadConnection(GetDefaultConnectionObjectId());

			if(oldData!=null) return;//data alredy exists
			
			connData=((ExtensionAccessor.SteelConnectionExtension)this.ThisExtension).ThisData;
			
			connData.Global.isBolted=true;
			connData.Global.defComponentMaterialName=GardeTro.DfPlMat;
			
			#region Plates
			// Front plate thickness follows the column flange, and its width is the narrower of
			// the two flanges. Example: flanges of 200 and 180 give a width of 180, before
			// ToDataUnits.
			connData.Plates.Front.Params.Dimens.thick=ToDataUnits(pr1.FlangeThickness);
			connData.Plates.Front.Params.Dimens.dimX=ToDataUnits(Math.Min(pr1.FlangeWidth,pr2.FlangeWidth));
			connData.Plates.Front.Params.Dimens.materialName=GardeTro.DfPlMat;
			// Plate offsets start at zero, and both column plates are switched on.
			connData.Plates.Front.posUp=0;
			connData.Plates.Front.posDown=0;
			connData.Plates.ColumnUp.Params.Dimens.materialName=GardeTro.DfPlMat;
			connData.Plates.ColumnUp.pos=0;
			connData.Plates.ColumnUp.exist=true;
			connData.Plates.ColumnDown.Params.Dimens.materialName=GardeTro.DfPlMat;
			connData.Plates.ColumnDown.pos=0;
			connData.Plates.ColumnDown.exist=true;
			#endregion

			#region Stiffeners
			connData.Stiffeners.HorClmn.materialName=GardeTro.DfPlMat;
			connData.Stiffeners.HorClmn.exist=true;			
      connData.Stiffeners.VerBeam.materialName=GardeTro.DfPlMat;
			connData.Stiffeners.VerBeam.exist=false;
			connData.Stiffeners.AddClmnWeb.Plate.Dimens.materialName=GardeTro.DfPlMat;
			connData.Stiffeners.AddClmnWeb.Plate.bilateral=true;
			connData.Stiffeners.AddClmnWeb.Diagonal.materialName=GardeTro.DfPlMat;
			
			// All stiffener and rib chamfers start at zero, with straight rib chamfers.
			connData.StiffenerDetails.stiffChamf=0;
			connData.StiffenerDetails.ribColumnChamf=0;
			connData.StiffenerDetails.ribBeamChamf=0;
			connData.StiffenerDetails.isRibChamfStraight=true;
			#endregion

			#region Brackets
			// Both brackets start with zero height, length and angle.
			connData.BracketUpper.height=0;
			connData.BracketUpper.length=0;
			connData.BracketUpper.angle=0;
			connData.BracketUpper.materialName=GardeTro.DfPlMat;
						
			connData.BracketLower.height=0;
			connData.BracketLower.length=0;
			connData.BracketLower.angle=0;
			connData.BracketLower.materialName=GardeTro.DfPlMat;
			#endregion

			#region Bolts
			// Picks the first entry of the diameter and grade lists filled by
			// FillDataFromProfiles.
			connData.Bolts.diam_idx=0;
			connData.Bolts.cls_idx=0;
			#endregion
		}
		#endregion
	
		/// <summary>
		/// When RbcsUnits is 1, multiplies by 1000 (0.015 becomes 15); otherwise returns the value
		/// unchanged. ToDataUnits does the reverse, so the two round-trip.
		/// </summary>
		private double ToModelUnits(double value)
		{
			if(GardeTro.RbcsUnits==1)
				return value*1000;
			return value;
		}

		private double ToDataUnits(double value)
		{
			if(GardeTro.RbcsUnits==1)
				return value/1000;
			return value;
		}

    #region Connection save loader

    /// <summary>
    /// Serialises ThisData in object mode into a memory stream and rewinds it so the read copies
    /// from the start. It then Base64-encodes the bytes and stores the text on the current
    /// connection; the same text is returned.
    /// </summary>
    private string saveConnection()
    {
      Data data = ((ExtensionAccessor.SteelConnectionExtension)this.ThisExtension).ThisData;

      System.IO.Stream stream = new System.IO.MemoryStream();
      System.IO.BinaryWriter writer = new System.IO.BinaryWriter(stream);
      data.Save(ref writer, REXExtensionData.DataMode.ModeObject);

      stream.Flush();
      stream.Position = 0;

      byte[] bytes = new byte[stream.Length];
      stream.Read(bytes, 0, (int)stream.Length);
      Base64Encoder encoder = new Base64Encoder(bytes);
      char[] chars = encoder.GetEncoded();

      string encoded = new string(chars);

      // set stored data
      connection.SaveStringData(encoded);

      return encoded;
    }

		/// <summary>
		/// Same serialisation as saveConnection, but stores the text on the given object id;
		/// procPart uses it for the default object.
		/// </summary>
		private string saveSelConnection(int connectionid)
		{
			Data data = ((ExtensionAccessor.SteelConnectionExtension)this.ThisExtension).ThisData;

			System.IO.Stream stream=new System.IO.MemoryStream();
			System.IO.BinaryWriter writer=new System.IO.BinaryWriter(stream);
			data.Save(ref writer, REXExtensionData.DataMode.ModeObject);

			stream.Flush();
			stream.Position=0;

			byte[] bytes=new byte[stream.Length];
			stream.Read(bytes, 0, (int)stream.Length);
			Base64Encoder encoder=new Base64Encoder(bytes);
			char[] chars=encoder.GetEncoded();

			string encoded=new string( chars);
			
			// set stored data
			connection.SaveStringData(connectionid,encoded);
			
			return encoded;
		}

    /// <summary>
    /// Returns null without touching ThisData when the connection has no id or no stored string.
    /// Otherwise it decodes the Base64 text, loads it into ThisData and returns that same object.
    /// </summary>
    private Data loadConnection()
    {
			Data connData=null;

			if(connection.ObjectID==0) return connData;

      string encoded = connection.LoadStringData();
      if (encoded == "") return connData;

      char[] chars = encoded.ToCharArray();
      Base64Decoder decoder = new Base64Decoder(chars);
      byte[] bytes = decoder.GetDecoded();

      System.IO.Stream stream = new System.IO.MemoryStream(bytes);
      System.IO.BinaryReader reader = new System.IO.BinaryReader(stream);

      stream.Flush();
      stream.Position = 0;

      Data data = ((ExtensionAccessor.SteelConnectionExtension)this.ThisExtension).ThisData;
      data.Load(ref reader, REXExtensionData.DataMode.ModeObject);  
			
      return data;
    }

		/// <summary>
		/// Same as the parameterless overload, but reads the string stored on any given id without
		/// changing connection.ObjectID.
		/// </summary>
		private Data loadConnection(int connectionid)
    {
			Data connData=null;

			if(connectionid==0) return connData;

			string encoded=connection.LoadStringData(connectionid);
      if (encoded == "") return connData;

      char[] chars = encoded.ToCharArray();
      Base64Decoder decoder = new Base64Decoder(chars);
      byte[] bytes = decoder.GetDecoded();

      System.IO.Stream stream = new System.IO.MemoryStream(bytes);
      System.IO.BinaryReader reader = new System.IO.BinaryReader(stream);

      stream.Flush();
      stream.Position = 0;

      Data data = ((ExtensionAccessor.SteelConnectionExtension)this.ThisExtension).ThisData;
      data.Load(ref reader, REXExtensionData.DataMode.ModeObject);  
			
      return data;
    }

		/// <summary>
		/// Looks up the default object for this connection type under the key "ConnObj", and
		/// creates one of type "RbCSDOConnection" when none is defined yet.
		/// </summary>
		private int GetDefaultConnectionObjectId()
		{
			int connobjID=0;
						
			IRbCSDotDbEditService editService=GardeTro.Rcad.GetSteelDbEditService();
			IRbCSDotDefaultObjEditor steelDef=editService.CreateDefaultObjEditor();

			if(steelDef.IsDefaultObjDefined(connId,"ConnObj"))
				connobjID=steelDef.GetDefaultObjId(connId,"ConnObj");
			else
				connobjID=steelDef.CreateNewDefaultObject(connId,"ConnObj","RbCSDOConnection");
			
			return connobjID;
		}

		/// <summary>
		/// Checks if point of one profile are in a bounding box of another
		/// </summary>
		/// <param name="pr1"></param>
		/// <param name="pr2"></param>
		/// <returns></returns>
		private bool IsInBoundingBox(RbcsProfile pr1, RbcsProfile pr2)
		{
			Point3d pr1p1=new Point3d(pr2.MinBPoint);
			Point3d pr1p2=new Point3d(pr2.MaxBPoint);

			pr1p1.Y=pr1p1.Z=0;
			pr1p2.Y=pr1p2.Z=0;

			pr2.Matrix.ToWCS(ref pr1p1);
			pr2.Matrix.ToWCS(ref pr1p2);

			pr1.Matrix.FromWCS(ref pr1p1);
			pr1.Matrix.FromWCS(ref pr1p2);

			if(pr1p1.X>pr1.MinBPoint.X-pr1.Depth && pr1p1.X<pr1.MaxBPoint.X+pr1.Depth && 
				pr1p1.Y>pr1.MinBPoint.Y-pr1.Depth && pr1p1.Y<pr1.MaxBPoint.Y+pr1.Depth && 
				pr1p1.Z>pr1.MinBPoint.Z-pr1.Depth && pr1p1.Z<pr1.MaxBPoint.Z+pr1.Depth)
				return true;

			if(pr1p2.X>pr1.MinBPoint.X && pr1p2.X-pr1.Depth<pr1.MaxBPoint.X+pr1.Depth && 
				pr1p2.Y>pr1.MinBPoint.Y && pr1p2.Y-pr1.Depth<pr1.MaxBPoint.Y+pr1.Depth && 
				pr1p2.Z>pr1.MinBPoint.Z && pr1p2.Z-pr1.Depth<pr1.MaxBPoint.Z+pr1.Depth)
				return true;

			return false;
		}

		/// <summary>
		/// Reads each profile's list of connection ids from its general attribute. Returns true as
		/// soon as either list is empty; otherwise compares every pair of ids and returns false on
		/// the first match.
		/// </summary>
		private bool HaveNoCommonConnection(RbcsProfile pr1, RbcsProfile pr2)
		{
			RbcsCollection<int> p1_conn=new RbcsCollection<int>();
			RbcsCollection<int> p2_conn=new RbcsCollection<int>();

			IRbctDotDbEditService docBaseService=GardeTro.Rcad.GetDbEditService();

			IRbCSDotDbEditor editor=docBaseService.CreateSteelEditor(eRBCS_OBJ.rbcs_RbCSMdlProfile,eRBCS_EDITOR.eRBCS_EDITOR_0);
			editor.SetId(pr1.IDPart);
			IRbCSDotData iData=editor.GetData();
			IRbCSDotAttribute iAtt=iData.GetAttribute("RBCS_PART_A_GENERAL",-1);
			long conCount=iAtt.GetParamNum("RBCS_PRF_P_CONN_ID");
			if(conCount==0){editor.Dispose();return true;}
			for(int i=0; i<conCount; i++)
			{
				int id=iAtt.GetObjectIdValue("RBCS_P_CONN_ID",i);
				p1_conn.Add(id);
			}
			editor.Close();
			editor.Dispose();

			editor=docBaseService.CreateSteelEditor(eRBCS_OBJ.rbcs_RbCSMdlProfile,eRBCS_EDITOR.eRBCS_EDITOR_0);
			editor.SetId(pr2.IDPart);
			iData=editor.GetData();
			iAtt=iData.GetAttribute("RBCS_PART_A_GENERAL",-1);
			conCount=iAtt.GetParamNum("RBCS_PRF_P_CONN_ID");			
			if(conCount==0){editor.Dispose();return true;}
			for(int i=0; i<conCount; i++)
			{
				int id=iAtt.GetObjectIdValue("RBCS_P_CONN_ID",i);
				p2_conn.Add(id);
			}
			editor.Close();
			editor.Dispose();

			for(int i=0; i<p1_conn.Count; i++)
			{
				for(int j=0; j<p2_conn.Count; j++)
				{
					if(p1_conn[i]==p2_conn[j])
						return false;
				}
			}

			return true;
		}

		/// <summary>
		/// For each weld path segment, clears old fragments and marks edge (j, j+1) as a fragment
		/// only when it is longer than width and within 30° of norm in either sense (0–30° or
		/// 150–180°). Example: width 28 skips every edge of 28 or less, whatever its direction.
		/// </summary>
		private void SetWeldFrags(ref WeldAutoWay wa, Vector3d norm, double width)
    {
			for(int i=0;i<wa.Count;i++)
      {
				WeldSegment ws=wa[i];
				ws.ClearFrags();

				for(int j=0;j<ws.Count-1;j++)
				{
					if(width>=ws.GetPoint(j).DistTo(ws.GetPoint(j+1)))
						continue;

					Vector3d dir=new Vector3d(ws.GetPoint(j),ws.GetPoint(j+1));
					dir.unitVector();

					//for aviable weld segmetns
					if((
						(norm.AngleBy(dir)>=0 && norm.AngleBy(dir)<=Math.PI/6)||
						(norm.AngleBy(dir)>=5*Math.PI/6 && norm.AngleBy(dir)<=Math.PI))
						)
					{
						WeldFrag wf=new WeldFrag(j,j+1);
						ws.SetFrag(wf);
					}
				}
      }
    }

		/// <summary>
		/// Same length and angle test as SetWeldFrags, plus both edge ends must lie within 0.0001
		/// of plane1.
		/// </summary>
		private void SetWeldFragsOnPlane(ref WeldAutoWay wa, Vector3d norm, double width, Plane plane1)
    {
			for(int i=0;i<wa.Count;i++)
      {
				WeldSegment ws=wa[i];
				ws.ClearFrags();

				for(int j=0;j<ws.Count-1;j++)
				{					
					Point3d p1=ws.GetPoint(j);
					Point3d p2=ws.GetPoint(j+1);

					if(width>=p1.DistTo(p2))
						continue;

					Vector3d dir=new Vector3d(ws.GetPoint(j),ws.GetPoint(j+1));
					dir.unitVector();

					//for aviable weld segmetns
					if(((norm.AngleBy(dir)>=0 && norm.AngleBy(dir)<=Math.PI/6)||
						(norm.AngleBy(dir)>=5*Math.PI/6 && norm.AngleBy(dir)<=Math.PI)) && 
						ws.GetPoint(j).DistTo(plane1)<0.0001 && 
						ws.GetPoint(j+1).DistTo(plane1)<0.0001)
					{
						WeldFrag wf=new WeldFrag(j,j+1);
						ws.SetFrag(wf);
					}
				}
      }
    }

		/// <summary>
		/// Same length and angle test as SetWeldFrags, plus distance tests: the first end must lie
		/// more than 0.001 from planeBot and the second within 0.001 of it, and both ends within
		/// 0.0001 of planeTop.
		/// </summary>
		private void SetWeldFragsBetweenPlanes(ref WeldAutoWay wa, Vector3d norm, double width, Plane planeTop, Plane planeBot)
    {
			for(int i=0;i<wa.Count;i++)
      {
				WeldSegment ws=wa[i];
				ws.ClearFrags();
				
				for(int j=0;j<ws.Count-1;j++)
				{
					if(width>=ws.GetPoint(j).DistTo(ws.GetPoint(j+1)))
						continue;

					Vector3d dir=new Vector3d(ws.GetPoint(j),ws.GetPoint(j+1));
					dir.unitVector();

					//for aviable weld segmetns
					if(((norm.AngleBy(dir)>=0 && norm.AngleBy(dir)<=Math.PI/6)||
						(norm.AngleBy(dir)>=5*Math.PI/6 && norm.AngleBy(dir)<=Math.PI)) && 
						(ws.GetPoint(j).DistTo(planeBot)>0.001 && ws.GetPoint(j+1).DistTo(planeBot)<0.001) &&
						(ws.GetPoint(j).DistTo(planeTop)<0.0001 && ws.GetPoint(j+1).DistTo(planeTop)<0.0001))
					{
						WeldFrag wf=new WeldFrag(j,j+1);
						ws.SetFrag(wf);
					}
				}
      }
    }

    /// <summary>
    /// OnSuccess add connection data into model
		/// 
    /// </summary>
    private object procPart()
    {
      ExtensionAccessor.SteelConnectionExtension connExtension =
        (ExtensionAccessor.SteelConnectionExtension)this.ThisExtension;
      Data connData = connExtension.ThisData;
			
      // create connection
			connection.Name=connId;
			connection.Origin=connectionOrigin;			
			connection.ClearConnectionMachinings();

      RbcsProfile pr1=connection.BaseCollection[0];//column
      RbcsProfile pr2=connection.BaseCollection[1];//beam

      //set directions
			Vector3d dir=pr1.Matrix.XVector;
			// The column axis is flipped when it lies more than about 90° (1.57 rad) from the
			// beam's Z axis, so dir keeps the beam's Z side.
			if(dir.AngleBy(pr2.Matrix.ZVector)>1.57) dir.Invert();
      Vector3d norm=pr1.Matrix.ZVector;

			Plane plane1=new Plane(pr2.SPathPoint.MiddlePoint(pr2.EPathPoint),norm);
			Plane plane2=new Plane(pr1.SPathPoint.MiddlePoint(pr1.EPathPoint),norm);
			// Both planes use the column's Z as normal and pass through each profile's path
			// midpoint; norm is inverted when the beam's plane offset exceeds the column's.
			if(plane1.Offset > plane2.Offset)norm.Invert();
			
			Plane outPlane=pr1.HPlanes[0];
			// The column face used is HPlanes[0], unless its normal points more than about 90°
			// away from norm, in which case HPlanes[3] is used.
			if(pr1.HPlanes[0].Normal.AngleBy(norm)>1.57) outPlane=pr1.HPlanes[3];
      
      if (connData.Global.isBolted)
      {
				Plane plane=new Plane(outPlane);
				// Moves the face plane back by the plate thickness, in model units, to give the
				// plate's back face.
				plane.Offset=plane.Offset-ToModelUnits(connData.Plates.Front.Params.Dimens.thick);

				// The plate origin is the midpoint of the plane's intersections with the beam's
				// first and fourth plane pairs.
				Point3d planePoint1=plane.IntersectPlane(pr2.HPlanes[0],pr2.VPlanes[0]);
				Point3d planePoint2=plane.IntersectPlane(pr2.HPlanes[3],pr2.VPlanes[3]);

				Point3d or=new Point3d(planePoint1.MiddlePoint(planePoint2));				
				RbcsPlate flplate=connection.GetPlate();
				flplate.Material=connData.Plates.Front.Params.Dimens.materialName;
				flplate.InsertSurf=1;
				// dimY is not set by SetDefaultPlateData, so the length comes from stored or
				// dialog data.
				flplate.Length=ToModelUnits(connData.Plates.Front.Params.Dimens.dimY);
				flplate.With=ToModelUnits(connData.Plates.Front.Params.Dimens.dimX);
				flplate.Thick=ToModelUnits(connData.Plates.Front.Params.Dimens.thick);
				flplate.Origin=or;
				flplate.Direction=dir;
				flplate.Normal=norm;
				flplate.Update(true);

				RbcsFitLineMachining m0=new RbcsFitLineMachining();

				// The cut plane's point and reversed normal are moved into the beam's local frame
				// through the transposed matrix before the fit-line cut is added to the beam.
				Point3d orm=new Point3d(plane.PointOnPlane);
				Vector3d norm2=new Vector3d(plane.Normal);
				norm2.Invert();
				orm.TransformBy(pr2.Matrix.Transpose());
				norm2.TransformBy(pr2.Matrix.Transpose());
				m0.Origin=orm;
				m0.Normal=norm2;
				pr2.Machinings.Add(m0);
				pr2.Update(true);

				RbcsAutoWeld wel=connection.GetAutoWeld();
				RbcsAutoWeld wel1=connection.GetAutoWeld();

				Vector3d wayDir;
				double t;
				if(pr2.FlangeThickness<pr2.WebThickness)
					t=pr2.WebThickness;
				else
					t=pr2.FlangeThickness;
				// t is twice the thicker of the beam's flange and web. Example: flange 14 and web
				// 9 give t = 28, so weld edges of 28 or less are skipped.
				t=2*t;

				wel.SlavePart=flplate.IDPart;
				wel.MasterPart=pr2.IDPart;
				wel.WeldType=1;
				wel.WeldMarking=1;
				// Weld sizes in the data are scaled by 1000; for example 0.006 becomes 6.
				wel.WeldThick=connData.Welds.Plate.hor*1000;

				// The two welds use the same plate-to-beam pair but keep edges along the plate's X
				// and Y axes respectively.
				wayDir=new Vector3d(flplate.Matrix.XVector);
				WeldAutoWay wa=wel.GetWay();
				SetWeldFrags(ref wa,wayDir,t);
				wel.Update(true);

				wel1.SlavePart=flplate.IDPart;
				wel1.MasterPart=pr2.IDPart;
				wel1.WeldType=1;
				wel1.WeldMarking=1;
				wel1.WeldThick=connData.Welds.Plate.ver*1000;

				wayDir=new Vector3d(flplate.Matrix.YVector);
				WeldAutoWay wa1=wel1.GetWay();
				SetWeldFrags(ref wa1,wayDir,t);
				wel1.Update(true);

				RbcsBolt b0=connection.GetBolt();
				// Starts from the stored bolt parameters; the values set below then override them
				// for this connection.
				boltParams.SetParametersToBolt(ref b0);

				Vector3d boltNorm=new Vector3d(norm);
				// The bolt direction is the cross product of norm and dir, perpendicular to both.
				Vector3d boltDir=norm.ProdVector(dir);

				int colsCount=connData.Bolts.cols;
				b0.MapIrregDistCol.Clear();
				double startBotPos=0;
				// Stores cols - 1 negative gaps and sums them into startBotPos. Example: 3 columns
				// with spacings 0.1 and 0.12 store -100 and -120, and startBotPos becomes 220.
				for(int cols=0; cols<colsCount-1; cols++)
				{					
					startBotPos+=connData.Bolts.horSpac[cols]*1000;
					b0.MapIrregDistCol.Add(-connData.Bolts.horSpac[cols]*1000);
				}
				
				int rowsCount=connData.Bolts.rows;
				b0.MapIrregDistRow.Clear();
				// Rows store rows - 1 negative gaps the same way, without a running total.
				for(int row=0; row<rowsCount-1; row++)
				{
					b0.MapIrregDistRow.Add(-connData.Bolts.verSpac[row]*1000);
				}

				// Local origin on the plate: X is half the plate length minus the top edge
				// distance, and Y is half the column spread (110 in the example above). It is then
				// moved to world coordinates by the plate matrix.
				Point3d locp=new Point3d(flplate.Length/2-connData.Bolts.dist_h1*1000,startBotPos/2,0);

				locp.TransformBy(flplate.Matrix);
				b0.Origin=locp;
				b0.Normal=boltNorm;
				b0.Direction=boltDir;
				b0.MapCols=connData.Bolts.cols;
				b0.MapRows=connData.Bolts.rows;
				b0.MapNum=0;
				b0.MapType=3;
				b0.IsSlotted=0;
				// A zero or negative diameter in the data keeps the diameter that came from
				// boltParams.
				if(connData.Bolts.diameter > 0)
					b0.Diameter=connData.Bolts.diameter; 
				// The bolt group joins the column and the front plate.
				b0.BoltedParts.Add(pr1.IDPart);
				b0.BoltedParts.Add(flplate.IDPart);
				b0.Update(true);
      }
      else
      {
				// Welded variant: the beam is cut straight at the column face, with no plate, and
				// welded to the column along the column's X and Y axes.
				RbcsFitLineMachining m0=new RbcsFitLineMachining();

				Point3d orm=new Point3d(outPlane.PointOnPlane);
				Vector3d norm2=new Vector3d(outPlane.Normal);
				norm2.Invert();
				orm.TransformBy(pr2.Matrix.Transpose());
				norm2.TransformBy(pr2.Matrix.Transpose());
				m0.Origin=orm;
				m0.Normal=norm2;
				pr2.Machinings.Add(m0);
				pr2.Update(true);

				RbcsAutoWeld wel=connection.GetAutoWeld();
				RbcsAutoWeld wel1=connection.GetAutoWeld();

				Vector3d wayDir;
				double t;
				if(pr2.FlangeThickness<pr2.WebThickness)
					t=pr2.WebThickness;
				else
					t=pr2.FlangeThickness;
				t=2*t;

				wel.SlavePart=pr1.IDPart;
				wel.MasterPart=pr2.IDPart;
				wel.WeldType=1;
				wel.WeldMarking=1;
				wel.WeldThick=connData.Welds.Plate.hor*1000;

				wayDir=new Vector3d(pr1.Matrix.XVector);
				WeldAutoWay wa=wel.GetWay();
				SetWeldFrags(ref wa,wayDir,t);
				wel.Update(true);

				wel1.SlavePart=pr1.IDPart;
				wel1.MasterPart=pr2.IDPart;
				wel1.WeldType=1;
				wel1.WeldMarking=1;
				wel1.WeldThick=connData.Welds.Plate.ver*1000;

				wayDir=new Vector3d(pr1.Matrix.YVector);
				WeldAutoWay wa1=wel1.GetWay();
				SetWeldFrags(ref wa1,wayDir,t);
				wel1.Update(true);
      }
			
			// After the model update, the data is stored on this connection, the connection is
			// marked valid, and the same data is stored on the default object so the next create
			// starts from it.
			connection.Update(true);
      saveConnection();

			connection.SetValidConnection();

			// save data to the default connection object
			saveSelConnection(GetDefaultConnectionObjectId());

			return null;
    }
    #endregion

    #region Part & general functions

    private bool SelectProfiles()
    {
      // The first pick is the column and the second the beam, matching BaseCollection's index
      // order.
      RbcsProfile column = (RbcsProfile)GardeTro.SOLRADEXCommand.GetPart("Select master:");
			if(column==null)return false;
			column.Update(false);//to get actual lines
      RbcsProfile beam = (RbcsProfile)GardeTro.SOLRADEXCommand.GetPart("Select slave:");
			if(beam==null)return false;
			beam.Update(false);
    
      // Picking the same part twice is rejected before the connection is touched.
      if (column.IDPart == beam.IDPart) return false;

      connection.ClearConnection();
      connection.BaseCollection.Add(column);
      connection.BaseCollection.Add(beam);
      	    
		  return true;
    }

		/// <summary>
		/// check for profiles conditions
		/// add as beam and column
		/// </summary>
		/// <returns></returns>
		private bool CheckProfiles()
		{
			if (connection.BaseCollection.Count < 2)
				return false;

			RbcsProfile m_Profile = connection.BaseCollection[0];//column
			RbcsProfile m_Profile1 = connection.BaseCollection[1];//beam

			// Both profiles must have a section id of 20 or 10.
			List<int> secId=new List<int>();secId.Add(20);secId.Add(10);//IH,HE
			if(!secId.Contains(m_Profile.SecID))return false;
			List<int> secId2=new List<int>();secId2.Add(20);secId2.Add(10);//IH,HE
			if(!secId2.Contains(m_Profile1.SecID))return false;

			double gamma=m_Profile.Matrix.XVector.AngleBy(m_Profile1.Matrix.ZVector);//beam must be connected from the side of flange,not from the end
			// Rejects angles strictly between 30° and 150°.
			if(gamma>Math.PI/6 && gamma<5*Math.PI/6)return false;

			if(!m_Profile.Matrix.YVector.IsParallel(m_Profile1.Matrix.YVector))return false;

			// Column HPlanes[0] shifted by half the column depth; its intersections with the
			// beam's first and fourth plane pairs give connectionOrigin as their midpoint.
			Plane plane=new Plane(m_Profile.HPlanes[0]);
			plane.Offset=plane.Offset+m_Profile.Depth/2;

			Point3d planePoint1=plane.IntersectPlane(m_Profile1.HPlanes[0],m_Profile1.VPlanes[0]);
			Point3d planePoint2=plane.IntersectPlane(m_Profile1.HPlanes[3],m_Profile1.VPlanes[3]);
			connectionOrigin=new Point3d(planePoint1.MiddlePoint(planePoint2));
			return true;
		}		
    #endregion

		#region Main command functions

    /// <summary>
    /// Create new connection automatically
    /// </summary>
    public override void OnCreate()
    {
    }

    /// <summary>
    /// Execute process
    /// </summary>
    public override void OnRun()
    {
      // Builds only when the last create, modify or update check succeeded.
      if (createSuccess)
      {
        procPart();
      }
    }

    /// <summary>
    /// Conversion of data to model
    /// </summary>
    public override void OnSetData()
    {
      RefreshData();
    }

     /// <summary>
    /// General command called from RASS, menu and tools
    /// </summary>
    /// <param name="command"></param>
    /// <returns></returns>
    public override object OnCommand(ref REXCommand command)
    {
      #region Customization
      // customize installation
      if (command.Command == REXCommandType.Customization && command.CommandObject is string && (string)command.CommandObject == "UserInterface")
      {
        // if it is windows version
        if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.Windows)
        {
          // The run context string picks the entry point, and its bool result is returned as the
          // command result.
          if (this.ThisMainExtension.ExtensionContext.Control.RunContext == "SOLRADEXCreate")
            return this.RunCreate();
          else if (this.ThisMainExtension.ExtensionContext.Control.RunContext == "SOLRADEXModify")
            return this.RunModify();
					else if (this.ThisMainExtension.ExtensionContext.Control.RunContext == "SOLRADEXMcopy")
            return this.RunMcopy();
					else if (this.ThisMainExtension.ExtensionContext.Control.RunContext == "SOLRADEXUpdate") 
            return this.RunUpdate();
          else
            return false;
        }
        else if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.RASS)
        {
          // In the RASS interface only an empty run context answers true.
          if (this.ThisMainExtension.ExtensionContext.Control.RunContext == "")
            return true;
          return false;
        }
       
        // Interface types other than these two get null.
        return null;
      }
      #endregion

      #region Control
      // control events
      if (command.Command == REXCommandType.Control)
      {
        if ((string)command.CommandObject == "RASS:Refresh")
        {
          this.ThisMainExtension.GetMainControl().SetImageList(); // image list must be added before the control is loaded, otherwise images wouldnt be displayed
          this.ThisMainExtension.UpdateDialogs();
        }
        else if ((string)command.CommandObject == "RASS:UpdateParams")
        {
          this.ThisMainExtension.UpdateDialogs();
        }
        else if ((string)command.CommandObject == "RASS:CodeChanged")
        {  
          // The four listed joint codes rebuild panels, title, data and layout; any other code
          // returns false at once.
          switch (this.ThisMainExtension.CodeNumber)
          {
						case JointCodeNumber.STEEL_JOINT_BASE_FLANGE_2T1:
						case JointCodeNumber.STEEL_JOINT_HALF_BASE_FLANGE_2T1:
						case JointCodeNumber.STEEL_JOINT_HALF_1T:
						case JointCodeNumber.STEEL_JOINT_CROSS_2T:						
							this.ThisMainExtension.CreateJointPanels();
							this.ThisMainExtension.UpdateFormTitle();
							this.ThisMainExtension.SetJointData();
							this.ThisMainExtension.AddJointLayout();
              break;
            default:							
              return false;
          }
        }
        else if ((string)command.CommandObject == "RASS:MaterialsChanged")
        {
          // Reloads the material list into ThisData's array by reference, then refreshes the
          // dialogs.
          RobotDataManagers.LoadSteelMaterials(ref this.ThisData.Global.availableMaterials, RobotApp);
          this.ThisMainExtension.UpdateDialogs();
        }
        else if ((string)command.CommandObject == "RASS:BoltsChanged")
        {
        }
        else if ((string)command.CommandObject == "RASS:UnitsChanged")
        {
          this.ThisMainExtension.OnPreferencesChanged();
        }
        else if ((string)command.CommandObject == "RASS:UpdateJointsNoName")
        {
          // The joint list of the general page is refreshed.
          this.ThisMainExtension.GetGeneral().JointNoNameControl.UpdateJointsNoName();
        }
      }
      #endregion

      // Control commands that do not return earlier, and all other commands, end here with false.
      return false;
    }

    /// <summary>
    /// Create RASS and other layout
    /// </summary>
    public override void OnCreateLayout()
    {
      this.ThisMainExtension.Layout.ConstOptions |= 32832L;
      // Hides the print and calculation menu entries and switches off regional settings support.
      this.ThisMainExtension.UI.HideCommand("ToolStripSeparatorBPrint");
      this.ThisMainExtension.UI.HideCommand("ToolStripMenuItemPrint");
      this.ThisMainExtension.UI.HideCommand("toolStripSeparator7");
      this.ThisMainExtension.UI.HideCommand("MenuItemPrint");
      this.ThisMainExtension.UI.HideCommand("MenuItemCalculations");
      this.ThisMainExtension.ExtensionContext.Control.RegionalSettingsSupport = false;
    }
    #endregion

    #region Abstract methods
    /// <summary>
    /// Builds the connection in the model
    /// </summary>
    /// <returns></returns>
    public override object Execute()
    {
      // Builds from the current `connection` and ThisData, as OnRun does, but without checking
      // createSuccess.
      return procPart(); 
    }
    /// <summary>
    /// If return true, object can be created on selection
    /// </summary>
    /// <returns>Parametar return true or false</returns>
    public override bool CreateConnectionOnSelection()
    {
      return true;
    }
    /// <summary>
    /// Returns connection data converted into <Connection with plate> form data
    /// </summary>
    /// <returns>Connection Data</returns>
    public override object GetConnectionData()
    {
      // The conversion runs on a new Data built from ThisData, and that new object is returned.
      Data datag = new Data(this.ThisData);
      datag.ConvertContent2General(this.ThisMainExtension.ContentConverter);
      return datag;
    }
    /// <summary>
    /// Set applictaion
    /// </summary>
    /// <param name="app">Application</param>
    public override void SetApplication(object app)
    {
    }
    /// <summary>
    /// Sets connection data from <Connection with plate> form data 
    /// </summary>
    /// <param name="data">Connection with plate data</param>
    /// <returns>True if valid connection, false otherwise</returns>
    public override bool SetConnectionData(object data)
    {
      return false;
    }
    /// <summary>
    /// Sets selected objects
    /// </summary>
    /// <param name="selection">Selected object list</param>
    /// <param name="sel">True - select, false - dselect</param>
    public override void SetSelection(object[] selection, bool sel)
    {
    }
    /// <summary>
    /// Gets all connected elements
    /// </summary>
    /// <returns>Array of connected elements</returns>
    public override object[] GetConnectionElements()
    {
      // Returns two slots, both null.
      return new object[2];
    }

    public override bool ReadConnectionFromSelection()
    {
      return false;
    }
    /// <summary>
    /// Reset values to default
    /// </summary>
    public override void Reset()
    {
    }
    /// <summary>
    /// Load database
    /// </summary>
    public override void LoadDB()
    {
    }
		/// <summary>
    /// Remove connection
    /// </summary>
    public override void RemoveConnection()
    {      
			bool ret = false;
			// The result that OnClear reports through `ret` is discarded.
			OnClear(out ret);
    }
    /// <summary>
    /// Calls a REXConnection-specific query
    /// </summary>
    /// <param name="command">String parameter that defines a REXConnection-specific query</param>
    /// <param name="args">REXConnection-specific arguments</param>
    /// <returns>Returns a command-specific object</returns>
    
    public override object Query(string command, params object[] args)
    {
      // Every query returns null.
      return null;
    }
    #endregion
  }
  #endregion
}
