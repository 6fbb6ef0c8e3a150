/*
 * Moves the settings of a beam-to-girder steel joint between the Robot COM joint object and the
 * extension's shared joint data, in both directions. ReadConnection fetches the active design code
 * and the active connection into the codeNumber, codeName, connectionInfo and joint fields.
 * ReadFromRobot then fills the shared data through the Get* helpers, and WriteToRobot pushes it
 * back through the matching Set* helpers before storing the joint with SetToRobot. Every length,
 * spacing and thickness passes through the extension's unit converter in the DimensionUnits
 * category. The public entry points attach the parent's error display to Message only while one
 * read or write runs.
 */
using System;
using System.Text;

using Autodesk.REX.Common;
using REX.Common;
using REX.Common.Robot.Tools;

using App.SteelConnection;

namespace SteelConnBeamJoints
{
    #region Functions Controller
    partial class BeamGirderJointExtension : REXExtensionObject 
    {
    
    #region Constructor
        /// <summary>
        /// Resolves the Robot application from the host extension and reads the active connection
        /// straight away. ReadConnection's result is not checked here. When Robot has no
        /// connection, joint stays null, and the getters below that dereference it throw until
        /// InitializeJoint succeeds. A connection that is not a beam-girder joint makes
        /// ReadConnection throw out of this constructor.
        /// </summary>
        public BeamGirderJointExtension( REXExtension Extension ) : base( Extension )
        {
            Application = Extension.Robot.RobotApplication as RobotOM.RobotApplication;
            ReadConnection();
        }
    #endregion

    #region Input/Output

        #region Variables

        /// <summary>
        /// Active steel-joint design code, cast from Robot's code number. It stays 0 until
        /// ReadConnection runs. ReadFromRobot and WriteToRobot switch on it to choose the
        /// code-specific step.
        /// </summary>
        private REX.DSteelConnBeamData.Data.JointCodeNumber codeNumber = 0;
        /// <summary>
        /// Name of the active steel-joint code as Robot reports it; set together with codeNumber in
        /// ReadConnection.
        /// </summary>
        private string codeName;
        public RobotOM.RobotApplication Application;
        /// <summary>
        /// The beam-girder joint being edited. Only ReadConnection assigns it, and ReadFromRobot
        /// and WriteToRobot return false while it is null.
        /// </summary>
        private RobotOM.RJointBeamGirder joint;
        /// <summary>
        /// Descriptor of the active connection. Its node and definition type are used when sections
        /// are read, and it is the target passed to SetToRobot. WriteToRobot replaces it after
        /// every store.
        /// </summary>
        private RobotOM.RJointConnectionInfo connectionInfo;
        /// <summary>
        /// Unit category for every length, spacing and thickness converted in this class. Changing
        /// it changes how all of them are scaled, both when reading from Robot and when writing to
        /// it.
        /// </summary>
        public REX.Common.REXUnits.EnumUnits DimensionUnits = REX.Common.REXUnits.EnumUnits.Dimensions_ConnectionDim;

        /// <summary>
        /// Raised through RaiseMessage. The parent's ShowError is subscribed only while
        /// RefreshFromRobot, SaveJoint or InitializeJoint runs.
        /// </summary>
        public event MessageHandler Message;

        #endregion

    #endregion


    #region Public Methods for Controller

        /// <summary>
        /// Forwards a message and its level to the current subscribers. The null check makes this a
        /// no-op when nobody is attached, as is the case outside the three public entry points that
        /// subscribe.
        /// </summary>
        public void RaiseMessage( string message , REXErrorLevel level )
        {
            if( Message != null )
            {
                Message( message , level );
            }
        }

        /// <summary>
        /// Returns the cached joint, which is null if no ReadConnection call has yet found a
        /// connection.
        /// </summary>
        public RobotOM.RJointBeamGirder GetGirder()
        {
            return joint;
        }

        /// <summary>
        /// Dereferences joint, so it throws NullReferenceException unless a ReadConnection call has
        /// succeeded.
        /// </summary>
        public RobotOM.RJointProfile GetGirderProfile()
        {
            return joint.Girder;
        }

        /// <summary>
        /// Dereferences joint and its BeamLeft, so it needs a joint from a successful
        /// ReadConnection.
        /// </summary>
        public RobotOM.RJointProfile GetLeftBeamProfile()
        {
            return joint.BeamLeft.Profile;
        }

        /// <summary>
        /// Dereferences joint and its BeamRight, with the same requirement as the left-beam getter.
        /// </summary>
        public RobotOM.RJointProfile GetRightBeamProfile()
        {
            return joint.BeamRight.Profile;
        }

        /// <summary>
        /// Returns the descriptor cached by ReadConnection, or the one refreshed at the end of
        /// WriteToRobot.
        /// </summary>
        public RobotOM.RJointConnectionInfo GetConnectionInfo()
        {
            return connectionInfo;
        }

        public REX.DSteelConnBeamData.Data.JointCodeNumber GetCodeNumber()
        {
            return codeNumber;
        }

        public string GetCodeName()
        {
            return codeName;
        }

    #endregion
    
    #region Data Exchange Panels <--> Connection COM class RJointConnection

        #region Data Exchange Panels <- Joint COM

        #region Global

            /// <summary>
            /// Reloads everything from Robot without fetching the connection again. Materials load
            /// first, then the bolt class and dimension lists, then all joint values. The bolt
            /// lists must be loaded before ReadFromRobot, because the bolt getters translate each
            /// diameter name into a diameter through them. The handler is removed with a new
            /// delegate built from the same method and target, which C# treats as equal, so the
            /// subscription added above is the one taken off.
            /// </summary>
            public void RefreshFromRobot()
            {
                SteelConnectionExtension trueParent = ( SteelConnectionExtension )ThisExtension;
                Message += 
                new MessageHandler( trueParent.ShowError );
                
                REX.Common.Robot.Tools.RobotDataManagers.LoadSteelMaterials( ref trueParent.GetJointData().Global.availableMaterials, Application );
                LoadBoltsVectors();
                ReadFromRobot();

                Message -= 
                new MessageHandler( trueParent.ShowError );
            }

            public void LoadData()
            {
                SteelConnectionExtension trueParent =
                ( SteelConnectionExtension )ThisExtension;

                trueParent.GetJointData();
            }

            /// <summary>
            /// Stores the shared joint data in Robot through WriteToRobot, routing errors to the
            /// parent's ShowError for this call only. The boolean from WriteToRobot is not passed
            /// back to the caller.
            /// </summary>
            public void SaveJoint()
            {
                SteelConnectionExtension trueParent = ( SteelConnectionExtension )ThisExtension;
                Message += 
                new MessageHandler( trueParent.ShowError );

                WriteToRobot();

                Message -= 
                new MessageHandler( trueParent.ShowError );
            }

            /// <summary>
            /// Fetches the active connection again and reads its values only if one exists; returns
            /// false when Robot has no connection. Unlike RefreshFromRobot, it does not reload the
            /// bolt lists, so bolt diameters are looked up in whatever lists were loaded earlier.
            /// SetVisibleLayouts runs whatever the result is, so the parent's layouts follow the
            /// selection just read, or the previous data when reading failed.
            /// </summary>
            public bool InitializeJoint()
            {
                SteelConnectionExtension trueParent = ( SteelConnectionExtension )ThisExtension;
                Message += 
                new MessageHandler( trueParent.ShowError );

                bool result = ReadConnection();

                if( result == true )
                {
                    result = ReadFromRobot();
                }

                trueParent.SetVisibleLayouts();

                Message -= 
                new MessageHandler( trueParent.ShowError );

                return result;
            }

        #endregion

        #region Beams
            #region Beam Params COM <- GUI
                /// <summary>
                /// Writes where both beams sit relative to the girder, then the end cut of each
                /// beam. Each CutEnd is cast to RJointBeamCut, so the cut object Robot returns must
                /// be of that type or the cast throws InvalidCastException.
                /// </summary>
                private void SetBeamParams( REX.DSteelConnBeamData.Data.BeamParams left , REX.DSteelConnBeamData.Data.BeamParams right , RobotOM.RJointBeamGirder beamGirder )
                {
                    REX.Common.REXUnits units = ThisExtension.Units;

                    beamGirder.DistGirderToBeamLeft = 
                        units.Interface( left.dist, DimensionUnits , 1 );
                    beamGirder.DistGirderToBeamRight = 
                        units.Interface( right.dist, DimensionUnits , 1 );
                    beamGirder.DistGirderFlangeToBeamFlangeLeft = 
                        units.Interface( left.level, DimensionUnits , 1 );
                    beamGirder.DistGirderFlangeToBeamFlangeRight = 
                        units.Interface( right.level, DimensionUnits , 1 );

                    ( ( RobotOM.RJointBeamCut ) beamGirder.BeamLeft.CutEnd ).Length =
                        units.Interface( left.cutLength , DimensionUnits , 1 );
                    ( ( RobotOM.RJointBeamCut ) beamGirder.BeamRight.CutEnd ).Length =
                        units.Interface( right.cutLength , DimensionUnits , 1 );
                    ( ( RobotOM.RJointBeamCut ) beamGirder.BeamLeft.CutEnd ).HeightUpper =
                        units.Interface( left.cutUp , DimensionUnits , 1 );
                    ( ( RobotOM.RJointBeamCut ) beamGirder.BeamRight.CutEnd ).HeightUpper =
                        units.Interface( right.cutUp, DimensionUnits, 1 );
                    ( ( RobotOM.RJointBeamCut ) beamGirder.BeamLeft.CutEnd ).HeightLower =
                        units.Interface( left.cutDown, DimensionUnits, 1 );
                    ( ( RobotOM.RJointBeamCut ) beamGirder.BeamRight.CutEnd ).HeightLower =
                        units.Interface( right.cutDown , DimensionUnits , 1 );
                }
            #endregion

            #region Beam Params COM -> GUI
                /// <summary>
                /// Reads the same ten values that SetBeamParams writes, converting each from
                /// interface units to base units in DimensionUnits. The results go through ref
                /// parameters into the caller's joint data.
                /// </summary>
                private void GetBeamParams( ref REX.DSteelConnBeamData.Data.BeamParams left , ref REX.DSteelConnBeamData.Data.BeamParams right , RobotOM.RJointBeamGirder beamGirder )
                {
                    REX.Common.REXUnits units =
                        ThisExtension.Units;

                    left.dist = units.BaseFromInterface( beamGirder.DistGirderToBeamLeft , DimensionUnits );
                    right.dist = units.BaseFromInterface( beamGirder.DistGirderToBeamRight , DimensionUnits );
                    left.level = units.BaseFromInterface( beamGirder.DistGirderFlangeToBeamFlangeLeft , DimensionUnits );
                    right.level = units.BaseFromInterface( beamGirder.DistGirderFlangeToBeamFlangeRight , DimensionUnits );

                    left.cutLength = units.BaseFromInterface( ( ( RobotOM.RJointBeamCut ) beamGirder.BeamLeft.CutEnd ).Length , DimensionUnits );
                    right.cutLength = units.BaseFromInterface( ( ( RobotOM.RJointBeamCut ) beamGirder.BeamRight.CutEnd ).Length , DimensionUnits );
                    left.cutUp = units.BaseFromInterface( ( ( RobotOM.RJointBeamCut ) beamGirder.BeamLeft.CutEnd ).HeightUpper , DimensionUnits );
                    right.cutUp = units.BaseFromInterface( ( ( RobotOM.RJointBeamCut ) beamGirder.BeamRight.CutEnd ).HeightUpper , DimensionUnits );
                    left.cutDown = units.BaseFromInterface( ( ( RobotOM.RJointBeamCut ) beamGirder.BeamLeft.CutEnd ).HeightLower , DimensionUnits );
                    right.cutDown = units.BaseFromInterface( ( ( RobotOM.RJointBeamCut ) beamGirder.BeamRight.CutEnd ).HeightLower , DimensionUnits );
                }
            #endregion
        #endregion

        #region Bolts
            #region Seat Bolts
                /// <summary>
                /// Copies one seat bolt group to Robot: class, diameter and its name, row and
                /// column counts, two edge distances and two spacings. The seat group measures its
                /// first edge distance from the perpendicular arm edge instead of from an upper
                /// edge.
                /// </summary>
                private void SetSeatBolts( REX.DSteelConnBeamData.Data.BoltsParams bolts, RobotOM.RJointBeamGirderSeatBolts seatBolts )
                {
                    REX.Common.REXUnits units = ThisExtension.Units;
                    SteelConnectionExtension extension = ( SteelConnectionExtension ) ThisExtension;

                    seatBolts.ClassName = bolts.className;
                    // The diameter is converted with units.Display and then cast to int, which
                    // truncates toward zero. A display value of 15.9 is therefore stored as 15.
                    seatBolts.Diameter = ( int ) units.Display( bolts.diameter, DimensionUnits );
                    seatBolts.DiameterName = bolts.diameterName;
                    seatBolts.Rows = bolts.rows;
                    seatBolts.Cols = bolts.cols;

                    seatBolts.DistFromPerpendicularArmEdge = units.Interface( bolts.dist_e1, DimensionUnits , 1 );
                    seatBolts.DistFromVertEdge = units.Interface( bolts.dist_e2, DimensionUnits , 1 );
                    seatBolts.SpacingV = units.Interface( bolts.dist_p, DimensionUnits , 1 );
                    seatBolts.SpacingH = units.Interface( bolts.dist_p2, DimensionUnits , 1 );
                    seatBolts.Diameter = ( int ) units.Display( bolts.diameter, DimensionUnits );

                    // CenterElement is a 0/1 integer in Robot. The getters read any value above 0
                    // as true.
                    seatBolts.CenterElement = bolts.symmetry ? 1 : 0;
                }
            #endregion

            #region Main Bolts
                /// <summary>
                /// Performs the same copy as SetSeatBolts, but for the main bolt group of an angle.
                /// Only the names of the edge-distance properties differ: here they are the upper
                /// and vertical element edges.
                /// </summary>
                private void SetMainBolts( REX.DSteelConnBeamData.Data.BoltsParams bolts, RobotOM.RJointMainBolts mainBolts )
                {
                    REX.Common.REXUnits units =
                        ThisExtension.Units;
                    SteelConnectionExtension extension =
                        ( SteelConnectionExtension ) ThisExtension;

                    mainBolts.ClassName = bolts.className;
                    mainBolts.Diameter = ( int ) units.Display( bolts.diameter, DimensionUnits );
                    mainBolts.DiameterName = bolts.diameterName;
                    mainBolts.Rows = bolts.rows;
                    mainBolts.Cols = bolts.cols;

                    mainBolts.DistFromUpperElementEdge = units.Interface( bolts.dist_e1, DimensionUnits, 1 );
                    mainBolts.DistFromVertElementEdge = units.Interface( bolts.dist_e2, DimensionUnits, 1 );
                    mainBolts.SpacingV = units.Interface( bolts.dist_p, DimensionUnits, 1 );
                    mainBolts.SpacingH = units.Interface( bolts.dist_p2, DimensionUnits, 1 );
                    mainBolts.Diameter = ( int ) units.Display( bolts.diameter, DimensionUnits );

                    mainBolts.CenterElement = bolts.symmetry ? 1 : 0;
                }
            #endregion

            #region Beam Bolts
                /// <summary>
                /// Performs the same copy for a beam-side bolt group and serves angles, plates and
                /// stiffeners alike. Here dist_e1 and dist_e2 map to the upper and vertical beam
                /// edges.
                /// </summary>
                private void SetBeamBolts( REX.DSteelConnBeamData.Data.BoltsParams bolts, RobotOM.RJointBeamBolts beamBolts )
                {
                    REX.Common.REXUnits units = ThisExtension.Units;
                    SteelConnectionExtension extension = ( SteelConnectionExtension ) ThisExtension;

                    beamBolts.ClassName = bolts.className;
                    beamBolts.Diameter = ( int ) units.Display( bolts.diameter, DimensionUnits );
                    beamBolts.DiameterName = bolts.diameterName;
                    beamBolts.Rows = bolts.rows;
                    beamBolts.Cols = bolts.cols;

                    beamBolts.DistFromUpperBeamEdge = units.Interface( bolts.dist_e1, DimensionUnits , 1 );
                    beamBolts.DistFromVertBeamEdge = units.Interface( bolts.dist_e2, DimensionUnits , 1 );
                    beamBolts.SpacingV = units.Interface( bolts.dist_p, DimensionUnits , 1 );
                    beamBolts.SpacingH = units.Interface( bolts.dist_p2, DimensionUnits , 1 );
                    beamBolts.Diameter = ( int ) units.Display( bolts.diameter, DimensionUnits );

                    beamBolts.CenterElement = bolts.symmetry ? 1 : 0;
                }
            #endregion

                

        #endregion

        #region Bolts
            #region Seat Bolts Structs GUI <- COM

                /// <summary>
                /// Reads a seat bolt group back. The diameter is not converted from Robot's integer
                /// but looked up by name: the name's position in BoltsDimensionNamesVector selects
                /// the entry of BoltsDimensionsVector. Both lists must therefore be loaded and
                /// aligned, as LoadBoltsVectors leaves them.
                /// </summary>
                private void GetSeatBolts( ref REX.DSteelConnBeamData.Data.BoltsParams bolts, RobotOM.RJointBeamGirderSeatBolts seatBolts )
                {
                    REX.Common.REXUnits units = ThisExtension.Units;
                    bolts.className = seatBolts.ClassName;
                    bolts.diameterName = seatBolts.DiameterName;
                    SteelConnectionExtension extension =
                        (SteelConnectionExtension)ThisExtension;
                    // With an empty name list, the diameter keeps whatever value it had before.
                    if( extension.GetJointData().Global.BoltsDimensionNamesVector.Count > 0 )
                    {
                        int index;
                        index = extension.GetJointData().Global.BoltsDimensionNamesVector.IndexOf( bolts.diameterName );
                        // An unknown name falls back to the first entry. For a name list {A, B}
                        // and diameterName C, IndexOf gives -1, index becomes 0 and the first
                        // dimension is used. The dimension list must hold at least as many entries
                        // as the name list, or the indexing below fails.
                        if( index == -1 )
                        {
                            index = 0;
                        }

                        bolts.diameter = extension.GetJointData().Global.BoltsDimensionsVector[ index ];
                    }
                    bolts.rows = seatBolts.Rows;
                    bolts.cols = seatBolts.Cols;

                    bolts.dist_e1 = units.BaseFromInterface( seatBolts.DistFromPerpendicularArmEdge, DimensionUnits );
                    bolts.dist_e2 = units.BaseFromInterface( seatBolts.DistFromVertEdge, DimensionUnits );
                    bolts.dist_p = units.BaseFromInterface( seatBolts.SpacingV, DimensionUnits );
                    bolts.dist_p2 = units.BaseFromInterface( seatBolts.SpacingH, DimensionUnits );

                    // Any CenterElement above 0 counts as symmetric, so a value of 2 still reads
                    // as true; SetSeatBolts only ever writes 0 or 1.
                    bolts.symmetry = ( seatBolts.CenterElement > 0 ) ? true : false;
                }
            #endregion

            #region Main Bolts Structs GUI <- COM
                /// <summary>
                /// Main-bolt counterpart of GetSeatBolts, with the same name-based diameter lookup
                /// and the same fallback to the first entry.
                /// </summary>
                private void GetMainBolts( ref REX.DSteelConnBeamData.Data.BoltsParams bolts , RobotOM.RJointMainBolts mainBolts )
                {
                    REX.Common.REXUnits units =
                        ThisExtension.Units;
                    bolts.className = mainBolts.ClassName;
                    bolts.diameterName = mainBolts.DiameterName;
                    SteelConnectionExtension extension =
                        (SteelConnectionExtension)ThisExtension;
                    if( extension.GetJointData().Global.BoltsDimensionNamesVector.Count > 0 )
                    {
                        int index;
                        index = extension.GetJointData().Global.BoltsDimensionNamesVector.IndexOf( bolts.diameterName );
                        if( index == -1 )
                        {
                            index = 0;
                        }

                        bolts.diameter = extension.GetJointData().Global.BoltsDimensionsVector[ index ];
                    }
                    bolts.rows = mainBolts.Rows;
                    bolts.cols = mainBolts.Cols;

                    bolts.dist_e1 = units.BaseFromInterface( mainBolts.DistFromUpperElementEdge , DimensionUnits );
                    bolts.dist_e2 = units.BaseFromInterface( mainBolts.DistFromVertElementEdge , DimensionUnits );
                    bolts.dist_p = units.BaseFromInterface( mainBolts.SpacingV , DimensionUnits );
                    bolts.dist_p2 = units.BaseFromInterface( mainBolts.SpacingH , DimensionUnits );

                    bolts.symmetry = ( mainBolts.CenterElement > 0 ) ? true : false;
                }
            #endregion

            #region Beam Bolts Structs GUI <- COM
                /// <summary>
                /// Beam-bolt counterpart of GetSeatBolts. It fills angle, plate and stiffener
                /// groups alike, depending on which BoltsBeam object ReadFromRobot passes in.
                /// </summary>
                private void GetBeamBolts( ref REX.DSteelConnBeamData.Data.BoltsParams bolts, RobotOM.RJointBeamBolts beamBolts )
                {
                    REX.Common.REXUnits units = ThisExtension.Units;
                    bolts.className = beamBolts.ClassName;
                    bolts.diameterName = beamBolts.DiameterName;
                    SteelConnectionExtension extension =
                        (SteelConnectionExtension)ThisExtension;
                    if( extension.GetJointData().Global.BoltsDimensionNamesVector.Count > 0 )
                    {
                        int index;
                        index = extension.GetJointData().Global.BoltsDimensionNamesVector.IndexOf( bolts.diameterName );
                        if( index == -1 )
                        {
                            index = 0;
                        }

                        bolts.diameter = extension.GetJointData().Global.BoltsDimensionsVector[ index ];
                    }
                    bolts.rows = beamBolts.Rows;
                    bolts.cols = beamBolts.Cols;

                    bolts.dist_e1 = units.BaseFromInterface( beamBolts.DistFromUpperBeamEdge, DimensionUnits  );
                    bolts.dist_e2 = units.BaseFromInterface( beamBolts.DistFromVertBeamEdge, DimensionUnits );
                    bolts.dist_p = units.BaseFromInterface( beamBolts.SpacingV, DimensionUnits );
                    bolts.dist_p2 = units.BaseFromInterface( beamBolts.SpacingH, DimensionUnits );

                    bolts.symmetry = ( beamBolts.CenterElement > 0 ) ? true : false;
                }
            #endregion
        #endregion


        #region Stiffeners
            #region Stiff Params COM <- GUI

                /// <summary>
                /// Writes one stiffener: its length, thickness, material, connector type and four
                /// cut dimensions. Any FixType other than bolted becomes a welded connector. Width
                /// is not written, because GetStiffParams derives it from the girder.
                /// </summary>
                private void SetStiffParams( REX.DSteelConnBeamData.Data.StiffParams stiff , RobotOM.RJointBeamGirderStiffener stiffener )
                {
                    REX.Common.REXUnits units =
                        ThisExtension.Units;

                    stiffener.Length = units.Interface( stiff.length , DimensionUnits , 1 );
                    stiffener.Thick = units.Interface( stiff.thick , DimensionUnits , 1 );
                    stiffener.Material = stiff.materialName;
                    if( stiff.joint2beam == REX.DSteelConnBeamData.Data.FixType.bolted )
                    {
                        stiffener.ConnectorsType = RobotOM.IRJointConnectorsType.I_CT_BOLTED;
                    }
                    else
                    {
                        stiffener.ConnectorsType = RobotOM.IRJointConnectorsType.I_CT_WELDED;
                    }
                    stiffener.CutEdge = units.Interface( stiff.cutsParams.edge , DimensionUnits , 1 );
                    stiffener.CutHeightUp = units.Interface( stiff.cutsParams.top , DimensionUnits , 1 );
                    stiffener.CutHeightDown = units.Interface( stiff.cutsParams.bottom , DimensionUnits , 1 );
                    stiffener.CutLength = units.Interface( stiff.cutsParams.length, DimensionUnits , 1 );

                }

            #endregion

            #region Stiff Params GUI <- COM

                /// <summary>
                /// Reads a stiffener back with the reverse mappings; any connector type other than
                /// bolted reads as welded. It then computes the stiffener's width from the girder
                /// section held in the shared joint data.
                /// </summary>
                private void GetStiffParams( ref REX.DSteelConnBeamData.Data.StiffParams stiff , RobotOM.RJointBeamGirderStiffener stiffener )
                {
                    REX.Common.REXUnits units =
                        ThisExtension.Units;

                    stiff.length = units.BaseFromInterface( stiffener.Length , DimensionUnits );
                    stiff.thick = units.BaseFromInterface( stiffener.Thick , DimensionUnits );
                    stiff.materialName = stiffener.Material;
                    if( stiffener.ConnectorsType == RobotOM.IRJointConnectorsType.I_CT_BOLTED )
                    {
                        stiff.joint2beam = REX.DSteelConnBeamData.Data.FixType.bolted;
                    }
                    else
                    {
                        stiff.joint2beam = REX.DSteelConnBeamData.Data.FixType.welded;
                    }
                    stiff.cutsParams.edge = units.BaseFromInterface( stiffener.CutEdge , DimensionUnits );
                    stiff.cutsParams.top = units.BaseFromInterface( stiffener.CutHeightUp , DimensionUnits );
                    stiff.cutsParams.bottom = units.BaseFromInterface( stiffener.CutHeightDown , DimensionUnits );
                    stiff.cutsParams.length = units.BaseFromInterface( stiffener.CutLength , DimensionUnits );

                    SteelConnectionExtension jailer =
                        ( SteelConnectionExtension ) ThisExtension;
                    REX.DSteelConnBeamData.Data trueparam = jailer.GetJointData();
                    // Width is the girder height left after both flanges and both cuts: h - 2*tf -
                    // top - bottom. With h 300, tf 10, top 20 and bottom 30, this gives 300 - 20 -
                    // 20 - 30 = 230. It uses whatever girder dimensions are stored, which is why
                    // ReadFromRobot reads the girder section before calling this.
                    stiff.width.val = 
                        trueparam.Girder.Dimens.h - 
                        2.0 * trueparam.Girder.Dimens.tf - 
                        stiff.cutsParams.top - 
                        stiff.cutsParams.bottom;
                }
            #endregion
        #endregion

        #region Welds
            #region Weld Params COM <- GUI
                /// <summary>
                /// Writes the weld sizes for one side: plate to main member, plate to beam, angle
                /// to main member, angle to beam, and stiffener to beam. Each weld object is cast
                /// to IRJointWeld before its properties are set. Only the plate-to-main weld also
                /// gets a type, fillet or butt; the others take a thickness only.
                /// </summary>
                private void SetWeldParams( REX.DSteelConnBeamData.Data.WeldsParams welds , RobotOM.RJointBeamGirderAngle angle , RobotOM.RJointBeamPlate plate , RobotOM.RJointBeamGirderStiffener stiffener )
                {
                    REX.Common.REXUnits units =
                        ThisExtension.Units;

                    //Main - Plate
                    if( welds.mainPlateType == REX.DSteelConnBeamData.Data.WeldType.fillet )
                        ( ( RobotOM.IRJointWeld ) plate.WeldsMain ).Type = RobotOM.IRJointWeldType.I_WT_FILLET;
                    else
                        ( ( RobotOM.IRJointWeld ) plate.WeldsMain ).Type = RobotOM.IRJointWeldType.I_WT_BUTT;
                    ( ( RobotOM.IRJointWeld ) plate.WeldsMain ).Thick = units.Interface( welds.mainPlate , DimensionUnits , 1 );

                    //Plate - Beam
                    ( ( RobotOM.IRJointWeld ) plate.WeldsBeam ).Thick = units.Interface( welds.plateBeam , DimensionUnits , 1 );

                    //Main - Ang
                    ( ( RobotOM.IRJointWeld ) angle.WeldsMain ).Thick = units.Interface( welds.mainAngle , DimensionUnits , 1 );

                    //Angle - Beam 
                    ( ( RobotOM.IRJointWeld ) angle.WeldsBeam ).Thick = units.Interface( welds.angleBeam , DimensionUnits , 1 );

                    //Stiff - Beam
                    ( ( RobotOM.IRJointWeld ) stiffener.WeldsBeam ).Thick = units.Interface( welds.stiffBeam , DimensionUnits , 1 );
                }
            #endregion


            #region Weld Params GUI <- COM
                /// <summary>
                /// Reads back the same five welds. Any Robot weld type other than fillet is
                /// reported as butt.
                /// </summary>
                private void GetWeldParams( ref REX.DSteelConnBeamData.Data.WeldsParams welds , RobotOM.RJointBeamGirderAngle angle , RobotOM.RJointBeamPlate plate , RobotOM.RJointBeamGirderStiffener stiffener )
                {
                    REX.Common.REXUnits units =
                        ThisExtension.Units;

                    welds.mainPlateType =
                        ( ( RobotOM.IRJointWeld ) plate.WeldsMain ).Type == RobotOM.IRJointWeldType.I_WT_FILLET ? REX.DSteelConnBeamData.Data.WeldType.fillet : REX.DSteelConnBeamData.Data.WeldType.butt;
                    welds.mainPlate =
                        units.BaseFromInterface( ( ( RobotOM.IRJointWeld ) plate.WeldsMain ).Thick , DimensionUnits );
                    welds.plateBeam =
                        units.BaseFromInterface( ( ( RobotOM.IRJointWeld ) plate.WeldsBeam ).Thick , DimensionUnits );

                    welds.mainAngle =
                        units.BaseFromInterface( ( ( RobotOM.IRJointWeld ) angle.WeldsMain ).Thick , DimensionUnits );
                    welds.angleBeam =
                        units.BaseFromInterface( ( ( RobotOM.IRJointWeld ) angle.WeldsBeam ).Thick , DimensionUnits );

                    welds.stiffBeam =
                        units.BaseFromInterface( ( ( RobotOM.IRJointWeld ) stiffener.WeldsBeam ).Thick , DimensionUnits );
                }
            #endregion


            #region Seat Weld Params COM <- GUI
                /// <summary>
                /// Writes the girder-side and beam-side weld thickness of the upper and lower seat
                /// on one side, each converted into interface units.
                /// </summary>
                private void SetSeatWeldParams( REX.DSteelConnBeamData.Data.SBWeldsParams welds , RobotOM.RJointBeamGirderSeat upperSeat , RobotOM.RJointBeamGirderSeat lowerSeat )
                {
                    REX.Common.REXUnits units =
                        ThisExtension.Units;

                    ( ( RobotOM.IRJointWeld ) upperSeat.WeldsGirder ).Thick = units.Interface( welds.mainUpperSeat , DimensionUnits , 1 );
                    ( ( RobotOM.IRJointWeld ) lowerSeat.WeldsGirder ).Thick = units.Interface( welds.mainLowerSeat , DimensionUnits , 1 );

                    ( ( RobotOM.IRJointWeld ) upperSeat.WeldsBeam ).Thick = units.Interface( welds.upperSeatBeam , DimensionUnits , 1 );
                    ( ( RobotOM.IRJointWeld ) lowerSeat.WeldsBeam ).Thick = units.Interface( welds.lowerSeatBeam , DimensionUnits , 1 );
                }
            #endregion

            #region Seat Weld Params GUI <- COM
                /// <summary>
                /// Reads those four seat weld thicknesses back, converting each into base units.
                /// </summary>
                private void GetSeatWeldParams( ref REX.DSteelConnBeamData.Data.SBWeldsParams welds , RobotOM.RJointBeamGirderSeat upperSeat , RobotOM.RJointBeamGirderSeat lowerSeat )
                {
                    REX.Common.REXUnits units =
                        ThisExtension.Units;

                    welds.mainUpperSeat =
                        units.BaseFromInterface( ( ( RobotOM.IRJointWeld ) upperSeat.WeldsGirder ).Thick , DimensionUnits );
                    welds.mainLowerSeat =
                        units.BaseFromInterface( ( ( RobotOM.IRJointWeld ) lowerSeat.WeldsGirder ).Thick , DimensionUnits ); 
                    
                    welds.upperSeatBeam =
                        units.BaseFromInterface( ( ( RobotOM.IRJointWeld ) upperSeat.WeldsBeam ).Thick , DimensionUnits );
                    welds.lowerSeatBeam =
                        units.BaseFromInterface( ( ( RobotOM.IRJointWeld ) lowerSeat.WeldsBeam ).Thick , DimensionUnits );
                }
            #endregion
        #endregion

        #region Seats
            #region Seat Params COM <- GUI
                /// <summary>
                /// Writes one seat. Bolted maps to I_CT_BOLTED and every other FixType to
                /// I_CT_WELDED, for both the flange and the web connectors. Any position other than
                /// inside becomes outside. Only the section's material name is written, not its
                /// section name.
                /// </summary>
                private void SetSeatParams( REX.DSteelConnBeamData.Data.SeatParams seat , RobotOM.RJointBeamGirderSeat robotSeat )
                {
                    REX.Common.REXUnits units =
                        ThisExtension.Units;

                    robotSeat.Exist = seat.exist ? 1 : 0;
                    robotSeat.ConnectorsToBeamFlange = seat.joint2beam == REX.DSteelConnBeamData.Data.FixType.bolted ? RobotOM.IRJointConnectorsType.I_CT_BOLTED : RobotOM.IRJointConnectorsType.I_CT_WELDED;
                    robotSeat.ConnectorsToWebType = seat.joint2main == REX.DSteelConnBeamData.Data.FixType.bolted ? RobotOM.IRJointConnectorsType.I_CT_BOLTED : RobotOM.IRJointConnectorsType.I_CT_WELDED;
                    robotSeat.ProfilePosition = seat.position == REX.DSteelConnBeamData.Data.Position.inside ? RobotOM.IRJointAngleProfilePosition.I_PPT_INSIDE : RobotOM.IRJointAngleProfilePosition.I_PPT_OUTSIDE;
                    robotSeat.Length = units.Interface( seat.length.val , DimensionUnits , 1 );
                    robotSeat.Material = seat.section.materialName;
                }
            #endregion

            #region Seat Params GUI <- COM
                /// <summary>
                /// Reads one seat back with the reverse mappings, then fills its section from the
                /// seat profile through ReadSectionData. That call takes connectionInfo.DefType, so
                /// connectionInfo must already have been set by ReadConnection.
                /// </summary>
                private void GetSeatParams( ref REX.DSteelConnBeamData.Data.SeatParams seat , RobotOM.RJointBeamGirderSeat robotSeat )
                {
                    REX.Common.REXUnits units =
                        ThisExtension.Units;

                    // Exist is an integer in Robot, and any value above 0 means the seat exists.
                    seat.exist = robotSeat.Exist > 0 ? true : false;
                    seat.joint2beam = robotSeat.ConnectorsToBeamFlange == RobotOM.IRJointConnectorsType.I_CT_BOLTED ? REX.DSteelConnBeamData.Data.FixType.bolted : REX.DSteelConnBeamData.Data.FixType.welded;
                    seat.joint2main = robotSeat.ConnectorsToWebType == RobotOM.IRJointConnectorsType.I_CT_BOLTED ? REX.DSteelConnBeamData.Data.FixType.bolted : REX.DSteelConnBeamData.Data.FixType.welded;
                    seat.position = robotSeat.ProfilePosition == RobotOM.IRJointAngleProfilePosition.I_PPT_INSIDE ? REX.DSteelConnBeamData.Data.Position.inside : REX.DSteelConnBeamData.Data.Position.outside;
                    seat.length.val = units.BaseFromInterface( robotSeat.Length , DimensionUnits );
                    REX.Common.Robot.Tools.RobotDataManagers.ReadSectionData( robotSeat.Profile , ref seat.section , Application, units, connectionInfo.DefType );
                }
            #endregion
        #endregion

        #region Angles
            #region Angle Params COM <- GUI
                /// <summary>
                /// Writes one angle. Its distance, length, position and profile go to the Element
                /// sub-object, while the connector types and centring flag are set on the angle
                /// itself.
                /// </summary>
                private void SetAngleParams( REX.DSteelConnBeamData.Data.AngleParams angle , RobotOM.RJointBeamGirderAngle robotAngle )
                {
                    REX.Common.REXUnits units =
                        ThisExtension.Units;

                    robotAngle.Element.DistFromUpperBeamEdge = units.Interface( angle.distance, DimensionUnits, 1 );
                    robotAngle.Element.Length = units.Interface( angle.length.val, DimensionUnits, 1 );
                    // Only bolted and welded are handled. Any other FixType value leaves
                    // ConnectorsBeam as Robot had it, and the switch on joint2main below behaves
                    // the same way.
                    switch( angle.joint2beam )
                    {
                        case REX.DSteelConnBeamData.Data.FixType.bolted:
                            robotAngle.ConnectorsBeam = RobotOM.IRJointConnectorsType.I_CT_BOLTED;
                            break;
                        case REX.DSteelConnBeamData.Data.FixType.welded:
                            robotAngle.ConnectorsBeam = RobotOM.IRJointConnectorsType.I_CT_WELDED;
                            break;
                    }
                    switch( angle.joint2main )
                    {
                        case REX.DSteelConnBeamData.Data.FixType.bolted:
                            robotAngle.ConnectorsMain = RobotOM.IRJointConnectorsType.I_CT_BOLTED;
                            break;
                        case REX.DSteelConnBeamData.Data.FixType.welded:
                            robotAngle.ConnectorsMain = RobotOM.IRJointConnectorsType.I_CT_WELDED;
                            break;
                    }
                    // Position is converted with a plain enum cast, so it relies on Position and
                    // IRJointAngleProfilePosition sharing numeric values. Seats, by contrast, map
                    // inside and outside explicitly.
                    robotAngle.Element.ProfilePosition = (RobotOM.IRJointAngleProfilePosition)angle.position;
                    robotAngle.Element.Profile.Section = angle.section.name;
                    robotAngle.Element.Profile.Material = angle.section.materialName;
                    robotAngle.CenterElement = angle.center ? 1 : 0;
                }
            #endregion

            #region Angle Params COM -> GUI
                /// <summary>
                /// Reads one angle back. Connector types other than bolted and welded leave the
                /// previous joint2beam and joint2main values in place.
                /// </summary>
                private void GetAngleParams( ref REX.DSteelConnBeamData.Data.AngleParams angle , RobotOM.RJointBeamGirderAngle robotAngle )
                {
                    REX.Common.REXUnits units =
                        ThisExtension.Units;

                    angle.distance = units.BaseFromInterface( robotAngle.Element.DistFromUpperBeamEdge, DimensionUnits );
                    angle.length.val = units.BaseFromInterface( robotAngle.Element.Length, DimensionUnits );
                    switch( robotAngle.ConnectorsBeam )
                    {
                        case RobotOM.IRJointConnectorsType.I_CT_BOLTED:
                            angle.joint2beam = REX.DSteelConnBeamData.Data.FixType.bolted;
                            break;
                        case RobotOM.IRJointConnectorsType.I_CT_WELDED:
                            angle.joint2beam = REX.DSteelConnBeamData.Data.FixType.welded;
                            break;
                    }
                    switch( robotAngle.ConnectorsMain )
                    {
                        case RobotOM.IRJointConnectorsType.I_CT_BOLTED:
                            angle.joint2main = REX.DSteelConnBeamData.Data.FixType.bolted;
                            break;
                        case RobotOM.IRJointConnectorsType.I_CT_WELDED:
                            angle.joint2main = REX.DSteelConnBeamData.Data.FixType.welded;
                            break;
                    }
                    angle.position = (REX.DSteelConnBeamData.Data.Position)robotAngle.Element.ProfilePosition;
                    // ReadSectionData fills the section first. The material name is then
                    // overwritten with the profile's own Material, so that value wins over any
                    // material the section reader set.
                    REX.Common.Robot.Tools.RobotDataManagers.ReadSectionData( robotAngle.Element.Profile , ref angle.section , Application , units, connectionInfo.DefType );
                    angle.section.materialName = robotAngle.Element.Profile.Material;
                    // Only a CenterElement of exactly 1 reads as true here, whereas plates and
                    // bolt groups accept any value above 0.
                    angle.center = robotAngle.CenterElement == 1 ? true : false;                    
                }
            #endregion
        #endregion

        #region Plates
            #region Plate Params COM <- GUI
                /// <summary>
                /// Writes one connection plate. OneSided is copied as it is, the lengths go through
                /// unit conversion, and any FixType other than bolted gives a welded connector.
                /// </summary>
                private void SetPlateParams( REX.DSteelConnBeamData.Data.PlateParams plate , RobotOM.RJointBeamPlate robotPlate )
                {
                    REX.Common.REXUnits units =
                        ThisExtension.Units;

                    robotPlate.OneSided = plate.oneSided;
                    robotPlate.Length = units.Interface( plate.length , DimensionUnits , 1 );
                    robotPlate.Height = units.Interface( plate.height.val , DimensionUnits , 1 );
                    robotPlate.Thick = units.Interface( plate.thick , DimensionUnits , 1 );
                    robotPlate.DistFromUpperBeamEdge = units.Interface( plate.dist, DimensionUnits, 1 );
                    robotPlate.Material = plate.materialName;
                    robotPlate.ConnectorsType = plate.joint2beam == REX.DSteelConnBeamData.Data.FixType.bolted ? RobotOM.IRJointConnectorsType.I_CT_BOLTED : RobotOM.IRJointConnectorsType.I_CT_WELDED;
                    robotPlate.CenterElement = plate.center ? 1 : 0;
                }
            #endregion

            #region Plate Params GUI <- COM
                /// <summary>
                /// Reads one plate back with the reverse mappings. The plate's exist flag is not
                /// touched here, because GetSelectionParams sets it.
                /// </summary>
                private void GetPlateParams( ref REX.DSteelConnBeamData.Data.PlateParams plate , RobotOM.RJointBeamPlate robotPlate )
                {
                    REX.Common.REXUnits units =
                        ThisExtension.Units;

                    plate.oneSided = robotPlate.OneSided;
                    plate.length = units.BaseFromInterface( robotPlate.Length , DimensionUnits );
                    plate.height.val = units.BaseFromInterface( robotPlate.Height , DimensionUnits );
                    plate.thick = units.BaseFromInterface( robotPlate.Thick , DimensionUnits );
                    plate.dist = units.BaseFromInterface( robotPlate.DistFromUpperBeamEdge, DimensionUnits );
                    plate.materialName = robotPlate.Material;
                    plate.joint2beam = robotPlate.ConnectorsType == RobotOM.IRJointConnectorsType.I_CT_BOLTED ? REX.DSteelConnBeamData.Data.FixType.bolted : REX.DSteelConnBeamData.Data.FixType.welded;
                    plate.center = ( robotPlate.CenterElement > 0 ) ? true : false;

                }
            #endregion
        #endregion

        #region Selection
            #region Selection Params COM <- GUI
                /// <summary>
                /// The element type written to Robot comes from the parent's element selector
                /// control, not from the selection data; the selection supplies only the symmetry
                /// and left-beam flags. The selector's value is cast straight to
                /// IRJointElementType, so the two numberings must match.
                /// </summary>
                private void SetSelectionParams( REX.DSteelConnBeamData.Data.SelectionParams selection , RobotOM.RJointBeamGirder beamGirder )
                {
                    SteelConnectionExtension trueParent =
                        ( SteelConnectionExtension ) ThisExtension;

                    RobotOM.IRJointElementType type =
                        (RobotOM.IRJointElementType)trueParent.GetSelectElementControl().ElementSelector.GetElementType();

                    beamGirder.ElementType = type;
                    beamGirder.IsSymetric = selection.symmetrical;
                    beamGirder.BeamLeftExist = selection.beamExistLeft;
                }
            #endregion

            #region Selection Params GUI <- COM
                /// <summary>
                /// Derives the GUI selection from the Robot element type. It first clears the
                /// plate, angle, stiffener and seat flags and the left and right angle and plate
                /// exist flags, so only the elements of the matched type end up set. stiffLeft and
                /// stiffRight are not cleared, and they keep their old values for types without
                /// stiffeners.
                /// </summary>
                private void GetSelectionParams( ref REX.DSteelConnBeamData.Data.SelectionParams selection, RobotOM.RJointBeamGirder beamGirder )
                {
                    REX.Common.REXUnits units =
                        ThisExtension.Units;

                    SteelConnectionExtension jailer =
                        ( SteelConnectionExtension ) ThisExtension;
                    REX.DSteelConnBeamData.Data trueParams =
                        jailer.GetJointData();

                    // beamExistLeft is first taken from Robot, but each listed type overwrites it.
                    // A type the switch does not list keeps the Robot value, leaves every element
                    // flag false and keeps the previous beamType.
                    selection.symmetrical = beamGirder.IsSymetric;
                    selection.beamExistLeft = beamGirder.BeamLeftExist;
                    selection.plate = selection.angle = selection.stiff = selection.seat = false;
                    trueParams.AngleLeft.exist = false;
                    trueParams.AngleRight.exist = false;
                    trueParams.PlateLeft.exist = false;
                    trueParams.PlateRight.exist = false;


                    // Example: I_ET_5_SEAT_ANGLE_LEFT_BOTH gives beamExistLeft true, the angle and
                    // seat flags true, AngleLeft existing, AngleRight not existing, and the web
                    // beam type.
                    switch( beamGirder.ElementType )
                    {
                        case RobotOM.IRJointElementType.I_ET_ANGLE_RIGHT_FOR_WEB:
                            selection.beamExistLeft = true;
                            selection.angle = true;
                            trueParams.AngleLeft.exist = true;
                            trueParams.AngleRight.exist = true;
                            selection.beamType = REX.DSteelConnBeamData.Data.SelectionParams.BeamType.web;
                            break;
                        case RobotOM.IRJointElementType.I_ET_ANGLE_RIGHT:
                            selection.beamExistLeft = false;
                            selection.angle = true;
                            trueParams.AngleLeft.exist = false;
                            trueParams.AngleRight.exist = true;
                            selection.beamType = REX.DSteelConnBeamData.Data.SelectionParams.BeamType.web;
                            break;
                        // I_ET_ANGLE_RIGHT_FOR_FLANGE is the only angle type that reports a flange
                        // beam type.
                        case RobotOM.IRJointElementType.I_ET_ANGLE_RIGHT_FOR_FLANGE:
                            selection.beamExistLeft = false;
                            selection.angle = true;
                            trueParams.AngleLeft.exist = false;
                            trueParams.AngleRight.exist = true;
                            selection.beamType = REX.DSteelConnBeamData.Data.SelectionParams.BeamType.flange;
                            break;
                        // The three-element stiffener types set only stiffRight; stiffLeft is left
                        // as it was, since these types have no left beam.
                        case RobotOM.IRJointElementType.I_ET_3_STIFF_SHORT_S_RIGHT:
                            selection.beamExistLeft = false;
                            selection.stiff = true;
                            selection.stiffRight = REX.DSteelConnBeamData.Data.SelectionParams.StiffType.short_s;
                            selection.beamType = REX.DSteelConnBeamData.Data.SelectionParams.BeamType.web;
                            break;
                        case RobotOM.IRJointElementType.I_ET_3_STIFF_LONG_S_RIGHT:
                            selection.beamExistLeft = false;
                            selection.stiff = true;
                            selection.stiffRight = REX.DSteelConnBeamData.Data.SelectionParams.StiffType.long_s;
                            selection.beamType = REX.DSteelConnBeamData.Data.SelectionParams.BeamType.web;
                            break;
                        case RobotOM.IRJointElementType.I_ET_SEAT_FOR_WEB:
                            selection.beamExistLeft = false;
                            selection.seat = true;
                            selection.beamType = REX.DSteelConnBeamData.Data.SelectionParams.BeamType.web;
                            break;
                        case RobotOM.IRJointElementType.I_ET_5_SEAT:
                            selection.beamExistLeft = false;
                            selection.angle = true;
                            trueParams.AngleLeft.exist = false;
                            trueParams.AngleRight.exist = true;
                            selection.seat = true;
                            selection.beamType = REX.DSteelConnBeamData.Data.SelectionParams.BeamType.web;
                            break;                                            
                        // I_ET_T_RIGHT marks plates on both sides and is the only T type here that
                        // reports a flange beam type; the other T types report web.
                        case RobotOM.IRJointElementType.I_ET_T_RIGHT:
                            selection.beamExistLeft = false;
                            selection.plate = true;
                            trueParams.PlateLeft.exist = true;
                            trueParams.PlateRight.exist = true;
                            selection.beamType = REX.DSteelConnBeamData.Data.SelectionParams.BeamType.flange;
                            break;
                        // The four-element stiffener types set both sides. As the assignments
                        // below show, LONG_S puts the long stiffener on the right, LONG_S_SHORT_S
                        // puts it on the left, and LONG_S_LONG_S uses long on both.
                        case RobotOM.IRJointElementType.I_ET_4_STIFF_SHORT_S:
                            selection.beamExistLeft = true;
                            selection.stiff = true;
                            selection.beamType = REX.DSteelConnBeamData.Data.SelectionParams.BeamType.web;
                            selection.stiffRight = REX.DSteelConnBeamData.Data.SelectionParams.StiffType.short_s;
                            selection.stiffLeft = REX.DSteelConnBeamData.Data.SelectionParams.StiffType.short_s;
                            break;
                        case RobotOM.IRJointElementType.I_ET_4_STIFF_LONG_S:
                            selection.beamExistLeft = true;
                            selection.stiff = true;
                            selection.beamType = REX.DSteelConnBeamData.Data.SelectionParams.BeamType.web;
                            selection.stiffRight = REX.DSteelConnBeamData.Data.SelectionParams.StiffType.long_s;
                            selection.stiffLeft = REX.DSteelConnBeamData.Data.SelectionParams.StiffType.short_s;
                            break;
                        case RobotOM.IRJointElementType.I_ET_4_STIFF_LONG_S_SHORT_S:
                            selection.beamExistLeft = true;
                            selection.stiff = true;
                            selection.beamType = REX.DSteelConnBeamData.Data.SelectionParams.BeamType.web;
                            selection.stiffRight = REX.DSteelConnBeamData.Data.SelectionParams.StiffType.short_s;
                            selection.stiffLeft = REX.DSteelConnBeamData.Data.SelectionParams.StiffType.long_s;
                            break;
                        case RobotOM.IRJointElementType.I_ET_4_STIFF_LONG_S_LONG_S:
                            selection.beamExistLeft = true;
                            selection.stiff = true;
                            selection.beamType = REX.DSteelConnBeamData.Data.SelectionParams.BeamType.web;
                            selection.stiffRight = REX.DSteelConnBeamData.Data.SelectionParams.StiffType.long_s;
                            selection.stiffLeft = REX.DSteelConnBeamData.Data.SelectionParams.StiffType.long_s;
                            break;
                        case RobotOM.IRJointElementType.I_ET_5_SEAT_BOTH:
                            selection.beamExistLeft = true;
                            selection.seat = true;
                            selection.beamType = REX.DSteelConnBeamData.Data.SelectionParams.BeamType.web;
                            break;
                        case RobotOM.IRJointElementType.I_ET_5_SEAT_ANGLE_RIGHT_BOTH:
                            selection.beamExistLeft = true;
                            selection.angle = true;
                            trueParams.AngleLeft.exist = false;
                            trueParams.AngleRight.exist = true;
                            selection.seat = true;
                            selection.beamType = REX.DSteelConnBeamData.Data.SelectionParams.BeamType.web;
                            break;
                        case RobotOM.IRJointElementType.I_ET_5_SEAT_ANGLE_LEFT_BOTH:
                            selection.beamExistLeft = true;
                            selection.angle = true;
                            trueParams.AngleLeft.exist = true;
                            trueParams.AngleRight.exist = false;
                            selection.seat = true;
                            selection.beamType = REX.DSteelConnBeamData.Data.SelectionParams.BeamType.web;
                            break;
                        case RobotOM.IRJointElementType.I_ET_5_SEAT_ANGLE_LEFT_RIGHT_BOTH:
                            selection.beamExistLeft = true;
                            selection.angle = true;
                            trueParams.AngleLeft.exist = true;
                            trueParams.AngleRight.exist = true;
                            selection.seat = true;
                            selection.beamType = REX.DSteelConnBeamData.Data.SelectionParams.BeamType.web;
                            break;
                        case RobotOM.IRJointElementType.I_ET_T_RIGHT_WITH_EDGE_REINFORCEMENT:
                            selection.beamExistLeft = false;
                            selection.plate = true;
                            trueParams.PlateLeft.exist = false;
                            trueParams.PlateRight.exist = true;
                            selection.beamType = REX.DSteelConnBeamData.Data.SelectionParams.BeamType.web;
                            break;
                        // This stiffener-reinforced T type sets the seat flag alongside the right
                        // plate.
                        case RobotOM.IRJointElementType.I_ET_T_RIGHT_REINFORCED_BY_STIFF:
                            selection.beamExistLeft = false;
                            selection.plate = true;
                            trueParams.PlateLeft.exist = false;
                            trueParams.PlateRight.exist = true;
                            selection.seat = true;
                            selection.beamType = REX.DSteelConnBeamData.Data.SelectionParams.BeamType.web;
                            break;
                        case RobotOM.IRJointElementType.I_ET_T_REINFORCED_BY_STIFF_BOTH:
                            selection.beamExistLeft = true;
                            selection.plate = true;
                            trueParams.PlateLeft.exist = true;
                            trueParams.PlateRight.exist = true;
                            selection.beamType = REX.DSteelConnBeamData.Data.SelectionParams.BeamType.web;
                            break;
                        case RobotOM.IRJointElementType.I_ET_T_REINFORCED_BY_STIFF_SEAT_BOTH:
                            selection.beamExistLeft = true;
                            selection.plate = true;
                            trueParams.PlateLeft.exist = true;
                            trueParams.PlateRight.exist = true;
                            selection.seat = true;
                            selection.beamType = REX.DSteelConnBeamData.Data.SelectionParams.BeamType.web;
                            break;
                        case RobotOM.IRJointElementType.I_ET_T_REINFORCED_BY_STIFF_LEFT_SEAT_BOTH:
                            selection.beamExistLeft = true;
                            selection.plate = true;
                            trueParams.PlateLeft.exist = true;
                            trueParams.PlateRight.exist = false;
                            selection.seat = true;
                            selection.beamType = REX.DSteelConnBeamData.Data.SelectionParams.BeamType.web;
                            break;
                        case RobotOM.IRJointElementType.I_ET_T_REINFORCED_BY_STIFF_RIGHT_SEAT_BOTH:
                            selection.beamExistLeft = true;
                            selection.plate = true;
                            trueParams.PlateLeft.exist = false;
                            trueParams.PlateRight.exist = true;
                            selection.seat = true;
                            selection.beamType = REX.DSteelConnBeamData.Data.SelectionParams.BeamType.web;
                            break;
                    }
                }
            #endregion
        #endregion


    #endregion


    #endregion
    #region Controller <--> COM Interface

        #region Interface for Controller

        /// <summary>
        /// Loads the active steel-joint code, then the active connection. Returns false when Robot
        /// returns no connection, and throws when a connection exists but is not a beam-girder
        /// joint. SetExt with I_JET_NODES_AND_BARS is applied before Get, and WriteToRobot applies
        /// it again before storing.
        /// </summary>
        private bool ReadConnection()
        {
            // The code number from Robot is cast directly to JointCodeNumber, so both must use the
            // same numbering.
            codeNumber = ( REX.DSteelConnBeamData.Data.JointCodeNumber ) Application.Project.Preferences.GetActiveCodeNumber( RobotOM.IRobotCodeType.I_CT_STEEL_JOINT );
            codeName = Application.Project.Preferences.GetActiveCode( RobotOM.IRobotCodeType.I_CT_STEEL_JOINT );

            connectionInfo = Application.Project.Connections.GetInfo( -1 );
            Application.Project.Connections.SetExt( RobotOM.IRJointExtType.I_JET_NODES_AND_BARS );

            RobotOM.RJointConnection connection = Application.Project.Connections.Get( -1 );

            if( connection != null )
            {
                joint = connection as RobotOM.RJointBeamGirder;
                
                if( joint == null )
                {
                    throw new System.Exception( "Couldn't get joint info through the COM interfaces" );
                }
            }
            else
            {
                // joint is left unchanged on this path, so a joint read earlier stays cached.
                return false;
            }

            return true;
        }

        /// <summary>
        /// Copies Robot's bolt class names, diameter names and diameters into the shared global
        /// data; the diameters also go through unit conversion in DimensionUnits. It needs joint to
        /// be set, and it returns true whenever it completes. Both name and dimension lists come
        /// from the same joint, which keeps them aligned for the name-based diameter lookups in the
        /// bolt getters.
        /// </summary>
        public bool LoadBoltsVectors()
        {
            SteelConnectionExtension trueParent =
                ( SteelConnectionExtension ) ThisExtension;
            REX.DSteelConnBeamData.Data trueparam =
                trueParent.GetJointData();

            REX.Common.Robot.Tools.Converter.Convert( joint.BoltsClassVector , ref trueparam.Global.BoltsClassVector );
            REX.Common.Robot.Tools.Converter.Convert( joint.BoltsDimensionNamesVector , ref trueparam.Global.BoltsDimensionNamesVector );
            REX.Common.Robot.Tools.Converter.Convert( joint.BoltsDimensionsVector , ref trueparam.Global.BoltsDimensionsVector , joint.BoltsDimensionsVector.Count , DimensionUnits , trueParent );
            return true;
        }

        /// <summary>
        /// Fills the shared joint data from the cached joint and returns false only when no joint
        /// is cached. The girder and beam sections are read before the stiffeners, whose width
        /// depends on the girder. GetSelectionParams sets the angle and plate exist flags before
        /// the angle and plate getters run, and those getters leave the flags alone.
        /// </summary>
        private bool ReadFromRobot()
        {
            SteelConnectionExtension trueParent =
                ( SteelConnectionExtension ) ThisExtension;
            REX.DSteelConnBeamData.Data trueparam =
                trueParent.GetJointData();

            if( joint == null )
            {
                return false;
            }

            // isFromStructure is true for every definition type other than typical.
            trueparam.Global.isFromStructure = connectionInfo.DefType == RobotOM.IRJointConnectionDefType.I_CDT_TYPICAL ? false : true;

            

            REX.Common.Robot.Tools.RobotDataManagers.ReadSectionData( connectionInfo.Node , joint.Girder , ref trueparam.Girder , Application , trueParent.Units , connectionInfo.DefType );
            REX.Common.Robot.Tools.RobotDataManagers.ReadSectionData( connectionInfo.Node , joint.BeamRight.Profile , ref trueparam.BeamRight , Application , trueParent.Units , connectionInfo.DefType );
            REX.Common.Robot.Tools.RobotDataManagers.ReadSectionData( connectionInfo.Node , joint.BeamLeft.Profile , ref trueparam.BeamLeft , Application , trueParent.Units , connectionInfo.DefType );
            
            trueparam.Global.connectionType = REX.DSteelConnBeamData.Data.GlobalParams.ConnectionType.b2g;
            REX.Common.Robot.Tools.RobotDataManagers.LoadSteelMaterials( ref trueparam.Global.availableMaterials, Application );
            trueparam.Global.code = codeNumber;
            // The bolt type comes from the right angle's beam bolts only. One column means single,
            // and any other count means double shear, so 2 columns give double_shear.
            trueparam.Global.boltsType = joint.AngleRight.BoltsBeam.Cols == 1 ? REX.DSteelConnBeamData.Data.GlobalParams.BoltsType.single : REX.DSteelConnBeamData.Data.GlobalParams.BoltsType.double_shear;
                        

            GetSelectionParams( ref trueparam.Selection , joint );
            GetBeamParams( ref trueparam.BeamParamsLeft , ref trueparam.BeamParamsRight , joint );
            GetAngleParams( ref trueparam.AngleLeft , joint.AngleLeft );
            GetAngleParams( ref trueparam.AngleRight , joint.AngleRight );
            GetPlateParams( ref trueparam.PlateLeft , joint.PlateLeft );
            GetPlateParams( ref trueparam.PlateRight , joint.PlateRight );
            GetSeatParams( ref trueparam.SeatRight.upper , joint.SeatRightUp );
            GetSeatParams( ref trueparam.SeatRight.lower , joint.SeatRightDown );
            GetSeatParams( ref trueparam.SeatLeft.upper , joint.SeatLeftUp );
            GetSeatParams( ref trueparam.SeatLeft.lower , joint.SeatLeftDown );
            // The seat type is set to the same fixed value on both sides instead of being read
            // from Robot.
            trueparam.SeatRight.seatType = REX.DSteelConnBeamData.Data.SeatsParams.SeatType.seatL;
            trueparam.SeatLeft.seatType = trueparam.SeatRight.seatType;
            GetWeldParams( ref trueparam.WeldsLeft , joint.AngleLeft , joint.PlateLeft , joint.StiffenerLeft );
            GetWeldParams( ref trueparam.WeldsRight , joint.AngleRight , joint.PlateRight , joint.StiffenerRight );
            GetSeatWeldParams( ref trueparam.SBWeldsLeft , joint.SeatLeftUp , joint.SeatLeftDown  );
            GetSeatWeldParams( ref trueparam.SBWeldsRight , joint.SeatRightUp , joint.SeatRightDown );
            GetStiffParams( ref trueparam.StiffLeft , joint.StiffenerLeft );
            GetStiffParams( ref trueparam.StiffRight , joint.StiffenerRight );
            GetBeamBolts( ref trueparam.AngleBoltsLeft , joint.AngleLeft.BoltsBeam );
            GetBeamBolts( ref trueparam.AngleBoltsRight , joint.AngleRight.BoltsBeam );
            // The main angle bolts are taken from the right angle, and WriteToRobot writes this
            // group back to the same angle.
            GetMainBolts( ref trueparam.AngleBoltsMain , joint.AngleRight.BoltsMain );
            GetBeamBolts( ref trueparam.PlateBoltsLeft , joint.PlateLeft.BoltsBeam );
            GetBeamBolts( ref trueparam.PlateBoltsRight , joint.PlateRight.BoltsBeam );
            GetBeamBolts( ref trueparam.StiffBoltsLeft , joint.StiffenerLeft.BoltsBeam );
            GetBeamBolts( ref trueparam.StiffBoltsRight , joint.StiffenerRight.BoltsBeam );
            GetSeatBolts( ref trueparam.SeatBoltsLowerLeft , joint.SeatLeftDown.BoltsBeam );
            GetSeatBolts( ref trueparam.SeatBoltsUpperLeft , joint.SeatLeftUp.BoltsBeam );
            GetSeatBolts( ref trueparam.SeatBoltsLowerRight , joint.SeatRightDown.BoltsBeam );
            GetSeatBolts( ref trueparam.SeatBoltsUpperRight , joint.SeatRightUp.BoltsBeam );
            // The girder-side seat bolts come from the right seats only.
            GetSeatBolts( ref trueparam.SeatBoltsLowerMain , joint.SeatRightDown.BoltsGirder );
            GetSeatBolts( ref trueparam.SeatBoltsUpperMain , joint.SeatRightUp.BoltsGirder );

            // After the common reads, a code-specific step runs for the three Eurocode variants
            // listed and for CM66. EURO2004_ESP and codes not listed get no extra step.
            switch( codeNumber )
            {
                case REX.DSteelConnBeamData.Data.JointCodeNumber.EURO2004:
                case REX.DSteelConnBeamData.Data.JointCodeNumber.EURO2004_POL:
                case REX.DSteelConnBeamData.Data.JointCodeNumber.EURO2004_FRA:
                    {
                        ReadEurocodeData( ref joint );
                        break;
                    }
                case REX.DSteelConnBeamData.Data.JointCodeNumber.CM66:
                    {
                        ReadCM66Data( ref joint );
                        break;
                    }    
                case REX.DSteelConnBeamData.Data.JointCodeNumber.EURO2004_ESP:
                    {
                       break;
                    }
            }
            return true;
        }

        private bool WriteToRobot()
        {
            SteelConnectionExtension trueParent =
                ( SteelConnectionExtension ) ThisExtension;
            REX.DSteelConnBeamData.Data trueparam =
                trueParent.GetJointData();

            if( joint == null )
            {
                return false;
            }
            trueParent.CopyRightToLeft( trueparam.Selection.symmetrical );

            // Member materials are written only for typical connections, the same case in which
            // ReadFromRobot reports isFromStructure as false.
            if( connectionInfo != null && connectionInfo.DefType == RobotOM.IRJointConnectionDefType.I_CDT_TYPICAL )
            {
                joint.Girder.Material = 
                    trueparam.Girder.materialName;
                joint.BeamRight.Profile.Material = 
                    trueparam.BeamRight.materialName;
                joint.BeamLeft.Profile.Material = 
                    trueparam.BeamLeft.materialName;
            }

            // The selection is written first, so the joint gets its element type before any
            // element values are set below.
            SetSelectionParams( trueparam.Selection , joint );
            SetBeamParams( trueparam.BeamParamsLeft , trueparam.BeamParamsRight , joint );
            SetAngleParams( trueparam.AngleLeft , joint.AngleLeft );
            SetAngleParams( trueparam.AngleRight , joint.AngleRight );
            SetPlateParams( trueparam.PlateLeft , joint.PlateLeft );
            SetPlateParams( trueparam.PlateRight , joint.PlateRight );
            SetSeatParams( trueparam.SeatRight.upper , joint.SeatRightUp );
            SetSeatParams( trueparam.SeatRight.lower , joint.SeatRightDown );
            SetSeatParams( trueparam.SeatLeft.upper , joint.SeatLeftUp );
            SetSeatParams( trueparam.SeatLeft.lower , joint.SeatLeftDown );
            SetWeldParams( trueparam.WeldsLeft , joint.AngleLeft , joint.PlateLeft , joint.StiffenerLeft );
            SetWeldParams( trueparam.WeldsRight , joint.AngleRight , joint.PlateRight , joint.StiffenerRight );
            SetSeatWeldParams( trueparam.SBWeldsLeft , joint.SeatLeftUp , joint.SeatLeftDown  );
            SetSeatWeldParams( trueparam.SBWeldsRight , joint.SeatRightUp , joint.SeatRightDown );
            SetStiffParams( trueparam.StiffLeft , joint.StiffenerLeft );
            SetStiffParams( trueparam.StiffRight , joint.StiffenerRight );
            SetBeamBolts( trueparam.AngleBoltsLeft , joint.AngleLeft.BoltsBeam );
            SetBeamBolts( trueparam.AngleBoltsRight , joint.AngleRight.BoltsBeam );
            // The main bolt group is written only to the right angle, matching the read side.
            SetMainBolts( trueparam.AngleBoltsMain , joint.AngleRight.BoltsMain );
            SetBeamBolts( trueparam.PlateBoltsLeft , joint.PlateLeft.BoltsBeam );
            SetBeamBolts( trueparam.PlateBoltsRight , joint.PlateRight.BoltsBeam );
            SetBeamBolts( trueparam.StiffBoltsLeft , joint.StiffenerLeft.BoltsBeam );
            SetBeamBolts( trueparam.StiffBoltsRight , joint.StiffenerRight.BoltsBeam );
            SetSeatBolts( trueparam.SeatBoltsLowerLeft , joint.SeatLeftDown.BoltsBeam );
            SetSeatBolts( trueparam.SeatBoltsUpperLeft , joint.SeatLeftUp.BoltsBeam );
            SetSeatBolts( trueparam.SeatBoltsLowerRight , joint.SeatRightDown.BoltsBeam );
            SetSeatBolts( trueparam.SeatBoltsUpperRight , joint.SeatRightUp.BoltsBeam );
            SetSeatBolts( trueparam.SeatBoltsLowerMain , joint.SeatRightDown.BoltsGirder );
            SetSeatBolts( trueparam.SeatBoltsUpperMain , joint.SeatRightUp.BoltsGirder );
            // Code-specific step that mirrors ReadFromRobot. PN03200 and EURO2004_ESP, like codes
            // not listed, add nothing.
            switch( codeNumber )
            {
                case REX.DSteelConnBeamData.Data.JointCodeNumber.EURO2004:
                case REX.DSteelConnBeamData.Data.JointCodeNumber.EURO2004_POL:
                case REX.DSteelConnBeamData.Data.JointCodeNumber.EURO2004_FRA:
                    {
                        WriteEurocodeData( ref joint );
                        break;
                    }
                case REX.DSteelConnBeamData.Data.JointCodeNumber.CM66:
                    {
                        WriteCM66Data( ref joint );
                        break;
                    }
                case REX.DSteelConnBeamData.Data.JointCodeNumber.PN03200:
                    {
                       break;
                    }
                case REX.DSteelConnBeamData.Data.JointCodeNumber.EURO2004_ESP:
                    {
                       break;
                    }
            }
            // Storing is skipped when there is no connection descriptor; in that case the values
            // stay on the cached joint object only.
            if( connectionInfo != null )
            {
                // When the joint-name control reports a change, its JointInfo replaces the cached
                // descriptor, so the joint is stored under the edited info.
                if( trueParent.SelectElementControl.m_UsrCtrlRobotJointNoName.WasChanged == true )
                {
                    connectionInfo = trueParent.SelectElementControl.m_UsrCtrlRobotJointNoName.JointInfo;
                }
                Application.Project.Connections.SetExt( RobotOM.IRJointExtType.I_JET_NODES_AND_BARS );
                joint.SetToRobot( connectionInfo );
                // Reads the descriptor again after storing, so later reads and writes use what
                // Robot now holds.
                connectionInfo = Application.Project.Connections.GetInfo( -1 );
            }

            return true;
        }

        private bool ReadEurocodeData( ref RobotOM.RJointBeamGirder beamGirder )
        {
            SteelConnectionExtension jailer =
                ( SteelConnectionExtension ) ThisExtension;
            REX.DSteelConnBeamData.Data trueparam =
                jailer.GetJointData();
            return true;
        }

        private bool WriteEurocodeData( ref RobotOM.RJointBeamGirder beamGirder )
        {
            SteelConnectionExtension jailer =
                ( SteelConnectionExtension ) ThisExtension;
            REX.DSteelConnBeamData.Data trueparam =
                jailer.GetJointData();
           
            return true;
        }

        private bool ReadCM66Data( ref RobotOM.RJointBeamGirder beamGirder )
        {
            SteelConnectionExtension jailer =
                ( SteelConnectionExtension ) ThisExtension;
            REX.DSteelConnBeamData.Data trueparam =
                jailer.GetJointData();
            
                return true;
        }

        private bool WriteCM66Data( ref RobotOM.RJointBeamGirder beamGirder )
        {
            SteelConnectionExtension jailer = (SteelConnectionExtension)ThisExtension;
            REX.DSteelConnBeamData.Data trueparam = jailer.GetJointData();

            return true;
        }

        #endregion

    #endregion



    }
    #endregion
}
