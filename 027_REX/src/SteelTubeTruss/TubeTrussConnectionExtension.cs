/*
 * Moves a tube truss joint's data between the REX extension's data object and the joint held by
 * Robot's connection server. LoadJoint fetches the current connection and keeps it only if it is a
 * tube joint. ReadFromModel copies the joint's tube type, sections, diagonals, post, brackets and
 * weld values into the data returned by GetTubeData, converting lengths from interface units to
 * base units. WriteToModel writes the same values back in interface units and then commits them
 * with SetToRobot. The public wrappers attach the extension's ShowError handler to ErrorOccurred
 * only for the length of their call.
 */
using System;
using REX.Common;
using RobotOM;
using REX.Common.Robot.Tools;
using Data = REX.DSteelConnTubeTruss.Data;
using GlobalParams = REX.DSteelConnTubeTruss.Data.GlobalParams;
using TubeType = REX.DSteelConnTubeTruss.Data.TubeType;
using BracketsParams = REX.DSteelConnTubeTruss.Data.BracketsParams;
using DiagonalParams = REX.DSteelConnTubeTruss.Data.DiagonalParams;
using BarParams = REX.DSteelConnTubeTruss.Data.BarParams;

namespace SteelTubeTruss
{
    /// <summary>
    /// Auxiliary class of <see cref="SteelConnExtension.TubeTrussExtension" />
    /// This class holds RSA object references and calculations on data 
    /// </summary>
    internal partial class TubeTrussConnectionExtension : REXExtensionObject
    {
        /// <summary>
        /// Numbers run from 501 to 526, with 516 absent. The constructor casts Robot's active steel
        /// code number into this type. ReadFromModel and WriteToModel compare that value against
        /// ApplyTubeAngle, ApplyTubeCross, OddRightAngle and ReadPost to pick the plate handling.
        /// </summary>
        private enum ConnectionCommand
        {
            RaiseMessage = 501,

            ReadModelWithErrors = 502,

            LoadExtensionData = 503,

            WriteModelWithErrors = 504,

            LoadAndReadModel = 505,

            ApplyTubeType = 506,

            ApplyTubeGeometry = 507,

            ApplyBrackets = 508,

            ReadBrackets = 509,

            ApplyFlangeSection = 510,

            ReadFlangeSection = 511,

            ApplyDiagonal = 512,

            ReadDiagonal = 513,

            ApplyPost = 514,

            ReadPost = 515,

            ProcessPlate = 517,

            LoadJoint = 518,

            LoadMaterialNames = 519,

            ReadFromModel = 520,

            WriteToModel = 521,

            ApplyTubeDefault = 522,

            ApplyTubeAngle = 523,

            ApplyTubeCross = 524,

            ApplyTubeNone = 525,

            OddRightAngle = 526,
        }

        /// <summary>
        /// These name the diagIndex convention of SetDiagonal and ReadDiagonal: 1 applies the
        /// left-hand angle rule, which mirrors X joints, and 0 the right-hand rule. ReadFromModel
        /// and WriteToModel pass the literals rather than these names.
        /// </summary>
        private const int LeftDiagonalIndex = 1;
        private const int RightDiagonalIndex = 0;

        /// <summary>
        /// Raised when a message has to be reported
        /// </summary>
        public event ErrorHandler ErrorOccurred;

        /// <summary>
        /// Robot application object
        /// </summary>
        public RobotApplication Application;

        /// <summary>
        /// Set once, in the constructor, from the numeric steel code. LoadJoint does not refresh
        /// it, unlike activeCode.
        /// </summary>
        private ConnectionCommand activeCodeNumber;
        /// <summary>
        /// Name of the active steel code, refreshed on every LoadJoint call.
        /// </summary>
        private string activeCode;
        /// <summary>
        /// Taken from the project in the constructor. LoadJoint fails without it, and WriteToModel
        /// returns false without committing if it is null.
        /// </summary>
        private RobotOM.RJointConnectionServer connectionServer;
        /// <summary>
        /// Null until LoadJoint finds a connection that is a RJointTube. LoadJoint also resets it
        /// to null when the connection is of another kind. The Get...Profile accessors dereference
        /// it without a null check.
        /// </summary>
        private RobotOM.RJointTube jointTube;
        /// <summary>
        /// Its Node and DefType feed the section reads. WriteToModel fetches it again after each
        /// SetToRobot, and it must not be null when ReadFromModel runs.
        /// </summary>
        private RobotOM.RJointConnectionInfo jointInfo;
        /// <summary>
        /// Filled only by LoadMaterialNames; null before that call.
        /// </summary>
        private string[] materialNames;

        /// <summary>
        /// Units used for connection dimensions
        /// </summary>
        public REXUnits.EnumUnits DimensionUnits = REXUnits.EnumUnits.Dimensions_ConnectionDim;

        /// <summary>
        ///  Default constructor. Mainly for initializing of COM objects references 
        /// </summary>
        /// <param name="Extension">Extension instance</param>
        public TubeTrussConnectionExtension(REXExtension Extension)
            : base(Extension)
        {
            // Application object
            this.Application = (Extension.Robot.RobotApplication as RobotApplication);

            // The connection server is taken before LoadJoint runs, because LoadJoint returns
            // false without it. LoadJoint's result is ignored here, so a failed load leaves
            // jointTube null until a later LoadAndReadModel succeeds.
            RobotOM.RobotProject project = Application.Project as RobotOM.RobotProject;

            //  Connection Server object
            this.connectionServer = project.Connections;

            // Connection read code
            LoadJoint();

            // construction code in RSA
            this.activeCodeNumber = (ConnectionCommand)project.Preferences.GetActiveCodeNumber(RobotOM.IRobotCodeType.I_CT_STEEL);
        }

        /// <summary>
        /// Raises the error event with the given message
        /// </summary>
        /// <param name="EventData">Error message</param>
        /// <param name="Level">Error type (message, warninig, error)</param>
        public void RaiseMessage(string EventData, Autodesk.REX.Common.REXErrorLevel Level)
        {
            // With no subscriber the message is dropped. The ...WithErrors wrappers subscribe
            // ShowError only while they run.
            if (this.ErrorOccurred != null)
            {
                this.ErrorOccurred(EventData, Level);
            }
        }

        /// <summary>
        /// Connector geometry
        /// </summary>
        public RobotOM.RJointTube GetTube()
        {
            // Null when the last LoadJoint did not find a tube joint.
            return this.jointTube;
        }

        /// <summary>
        /// Active code in Robot
        /// </summary>
        public string GetActiveCode()
        {
            return this.activeCode;
        }

        /// <summary>
        /// Flange profile 
        /// </summary>
        public RobotOM.RJointProfile GetFlangeProfile()
        {
            // Needs a loaded joint: with jointTube null this and the other profile accessors throw
            // NullReferenceException.
            return jointTube.Flange.Profile;
        }

        /// <summary>
        /// Post profile
        /// </summary>
        public RobotOM.RJointProfile GetPostProfile()
        {
            // This is the same upper post profile that ReadPost and SetPost work on.
            return jointTube.PostUpper.Profile;
        }

        /// <summary>
        /// Left diagonal up profile
        /// </summary>
        public RobotOM.RJointProfile GetDiagLeftUpperProfile()
        {
            // ReadFromModel maps this profile into diagLeft using the left-hand angle rule (index
            // 1).
            return jointTube.DiagLeftUpper.Profile;
        }

        /// <summary>
        /// Left diagonal down profile
        /// </summary>
        public RobotOM.RJointProfile GetDiagLeftLowerProfile()
        {
            // ReadFromModel maps this profile into diagLeftLower, also using index 1.
            return jointTube.DiagLeftLower.Profile;
        }

        /// <summary>
        /// Right diagonal up profile
        /// </summary>
        public RobotOM.RJointProfile GetDiagRightUpperProfile()
        {
            // ReadFromModel maps this profile into diagRight using the right-hand rule (index 0).
            return jointTube.DiagRightUpper.Profile;
        }

        /// <summary>
        /// Information of the connection
        /// </summary>
        public RobotOM.RJointConnectionInfo GetJointInfo()
        {
            return this.jointInfo;
        }

        /// <summary>
        ///  Active steel materials
        /// </summary>
        public string[] GetMaterialNames()
        {
            // Holds either the filtered steel and aluminium names or the one-element placeholder
            // set by LoadMaterialNames.
            return this.materialNames;
        }

        /// <summary>
        /// Reads connection parameters from Robot into data structures.
        /// </summary>
        public void ReadModelWithErrors()
        {
            SteelConnExtension.TubeTrussExtension joint = (SteelConnExtension.TubeTrussExtension)(this.ThisExtension);
            // Removing a new delegate on the later line still detaches this one, because delegates
            // compare equal by target and method.
            this.ErrorOccurred += new TubeTrussConnectionExtension.ErrorHandler(joint.ShowError);
            // The boolean result is discarded. If no tube joint is loaded, the data simply stays
            // unchanged.
            ReadFromModel();
            this.ErrorOccurred -= new TubeTrussConnectionExtension.ErrorHandler(joint.ShowError);
        }

        /// <summary>
        /// Retrieves the extension data.
        /// </summary>
        public void LoadExtensionData()
        {
            SteelConnExtension.TubeTrussExtension joint = (SteelConnExtension.TubeTrussExtension)(this.ThisExtension);
            // The returned data object is not used here.
            joint.GetTubeData();
        }

        /// <summary>
        /// Sets tube geometry from data structures to Robot connection.
        /// Basically it sets efficiently design geometry.
        /// </summary>
        public void WriteModelWithErrors()
        {
            SteelConnExtension.TubeTrussExtension joint = (SteelConnExtension.TubeTrussExtension)(this.ThisExtension);
            this.ErrorOccurred += new TubeTrussConnectionExtension.ErrorHandler(joint.ShowError);
            // Writes the data into the joint and commits it through SetToRobot. The success flag
            // is discarded.
            WriteToModel();
            this.ErrorOccurred -= new TubeTrussConnectionExtension.ErrorHandler(joint.ShowError);
        }

        /// <summary>
        /// Loads the connection from Robot and reads its parameters into data structures.
        /// </summary>
        /// <returns>true if success</returns>
        public bool LoadAndReadModel()
        {
            SteelConnExtension.TubeTrussExtension joint = (SteelConnExtension.TubeTrussExtension)(this.ThisExtension);
            this.ErrorOccurred += new TubeTrussConnectionExtension.ErrorHandler(joint.ShowError);

            // The connection is reloaded first, so a joint selected in Robot after construction is
            // picked up. If it is not a tube joint, reading is skipped and false is returned.
            bool flag = LoadJoint();
            if (flag)
            {
                flag = ReadFromModel();
            }

            // The handler is detached on both the success path and the failure path.
            this.ErrorOccurred -= new TubeTrussConnectionExtension.ErrorHandler(joint.ShowError);
            return flag;
        }

        /// <summary>
        /// Maps the six data tube types one to one onto Robot's joint types. Any other value leaves
        /// tube.TubeType unchanged.
        /// </summary>
        private void SetTubeType(GlobalParams gp, RobotOM.RJointTube tube)
        {
            REXUnits units = this.ThisExtension.Units;
            switch (gp.tubeType)
            {
                case TubeType.tube_T:
                    tube.TubeType = RobotOM.IRJointTubeType.T_Joint_tube_type;
                    break;
                case TubeType.tube_Y:
                    tube.TubeType = RobotOM.IRJointTubeType.Y_Joint_tube_type;
                    break;
                case TubeType.tube_X:
                    tube.TubeType = RobotOM.IRJointTubeType.X_Joint_tube_type;
                    break;
                case TubeType.tube_N:
                    tube.TubeType = RobotOM.IRJointTubeType.N_Joint_tube_type;
                    break;
                case TubeType.tube_K:
                    tube.TubeType = RobotOM.IRJointTubeType.K_Joint_tube_type;
                    break;
                case TubeType.tube_KT:
                    tube.TubeType = RobotOM.IRJointTubeType.KT_Joint_tube_type;
                    break;
            }
        }

        /// <summary>
        /// Inverse of SetTubeType; a Robot type outside the six leaves gp.tubeType as it was.
        /// ReadFromModel calls it before ReadDiagonal, which takes the type from gp for the X-joint
        /// mirroring.
        /// </summary>
        private void ReadTubeType(GlobalParams gp, RobotOM.RJointTube tube)
        {
            REXUnits units = this.ThisExtension.Units;
            switch (tube.TubeType)
            {
                case RobotOM.IRJointTubeType.T_Joint_tube_type:
                    gp.tubeType = TubeType.tube_T;
                    break;
                case RobotOM.IRJointTubeType.Y_Joint_tube_type:
                    gp.tubeType = TubeType.tube_Y;
                    break;
                case RobotOM.IRJointTubeType.X_Joint_tube_type:
                    gp.tubeType = TubeType.tube_X;
                    break;
                case RobotOM.IRJointTubeType.N_Joint_tube_type:
                    gp.tubeType = TubeType.tube_N;
                    break;
                case RobotOM.IRJointTubeType.K_Joint_tube_type:
                    gp.tubeType = TubeType.tube_K;
                    break;
                case RobotOM.IRJointTubeType.KT_Joint_tube_type:
                    gp.tubeType = TubeType.tube_KT;
                    break;
            }
        }

        /// <summary>
        /// The vertical bracket maps to StiffLateral and the horizontal bracket to StiffHoriz. Data
        /// height is written as Robot Width, and each value is converted from base to interface
        /// units.
        /// </summary>
        private void SetBrackets(BracketsParams bs, RobotOM.RJointTube tube)
        {
            REXUnits units = this.ThisExtension.Units;
            tube.StiffLateral.Length = units.Interface(bs.bracketV.length, DimensionUnits);
            tube.StiffLateral.Width = units.Interface(bs.bracketV.height, DimensionUnits);
            tube.StiffLateral.Thick = units.Interface(bs.bracketV.thick, DimensionUnits);
            // The vertical and horizontal brackets each carry their own material property.
            tube.StiffMaterial = bs.bracketV.materialName;

            tube.StiffHoriz.Length = units.Interface(bs.bracketH.length, DimensionUnits);
            tube.StiffHoriz.Width = units.Interface(bs.bracketH.height, DimensionUnits);
            tube.StiffHoriz.Thick = units.Interface(bs.bracketH.thick, DimensionUnits);
            tube.StiffHBracketMaterial = bs.bracketH.materialName;

            // The bracket offset is stored in the stiffener weld thickness, and ReadBrackets reads
            // it back from there.
            tube.WeldStiff.Thick = units.Interface(bs.BracketOffset, DimensionUnits);

            // Robot keeps presence as an integer flag, so the booleans become 1 or 0.
            if (bs.bracketV.exist)
            {
                tube.StiffLateral.Exist = 1;
            }
            else
            {
                tube.StiffLateral.Exist = 0;
            }
            if (bs.bracketH.exist)
            {
                tube.StiffHoriz.Exist = 1;
            }
            else
            {
                tube.StiffHoriz.Exist = 0;
            }
        }

        /// <summary>
        /// Inverse of SetBrackets: Width returns as height, and the offset comes back from
        /// WeldStiff.Thick.
        /// </summary>
        private void ReadBrackets(BracketsParams bs, RobotOM.RJointTube tube)
        {
            REXUnits units = this.ThisExtension.Units;
            double eps = 1e-9;

            // A model value below 1e-9 is taken as unset and replaced by a default, converted from
            // interface units (the joint's metres): height 0.08, length 0.5, thickness 0.01, and
            // 0.005 for the offset. So a true zero in the model can never be read back as zero.
            bs.bracketV.height = units.BaseFromInterface(tube.StiffLateral.Width, DimensionUnits);
            if (bs.bracketV.height < eps)
            {
                bs.bracketV.height = units.BaseFromInterface(0.08, DimensionUnits);
            }

            bs.bracketV.length = units.BaseFromInterface(tube.StiffLateral.Length, DimensionUnits);
            if (bs.bracketV.length < eps)
            {
                bs.bracketV.length = units.BaseFromInterface(0.5, DimensionUnits);
            }

            bs.bracketV.thick = units.BaseFromInterface(tube.StiffLateral.Thick, DimensionUnits);
            if (bs.bracketV.thick < eps)
            {
                bs.bracketV.thick = units.BaseFromInterface(0.01, DimensionUnits);
            }
            // Material names are copied as they are, with no default applied.
            bs.bracketV.materialName = tube.StiffMaterial;

            bs.bracketH.height = units.BaseFromInterface(tube.StiffHoriz.Width, DimensionUnits);
            if (bs.bracketH.height < eps)
            {
                bs.bracketH.height = units.BaseFromInterface(0.08, DimensionUnits);
            }
            bs.bracketH.length = units.BaseFromInterface(tube.StiffHoriz.Length, DimensionUnits);
            if (bs.bracketH.length < eps)
            {
                bs.bracketH.length = units.BaseFromInterface(0.5, DimensionUnits);
            }

            bs.bracketH.thick = units.BaseFromInterface(tube.StiffHoriz.Thick, DimensionUnits);
            if (bs.bracketH.thick < eps)
            {
                bs.bracketH.thick = units.BaseFromInterface(0.01, DimensionUnits);
            }
            bs.bracketH.materialName = tube.StiffHBracketMaterial;

            // Only a flag of exactly 1 counts as present. Any other value reads as absent.
            if (tube.StiffHoriz.Exist == 1)
            {
                bs.bracketH.exist = true;
            }
            else
            {
                bs.bracketH.exist = false;
            }
            if (tube.StiffLateral.Exist == 1)
            {
                bs.bracketV.exist = true;
            }
            else
            {
                bs.bracketV.exist = false;
            }

            // Like the dimensions, the offset gets a default when the model value is below eps.
            bs.BracketOffset = units.BaseFromInterface(tube.WeldStiff.Thick, DimensionUnits);
            if (bs.BracketOffset < eps)
            {
                bs.BracketOffset = units.BaseFromInterface(0.005, DimensionUnits);
            }
        }

        /// <summary>
        /// Only the material and section names are written. The dimensions held in section are not
        /// sent to the profile.
        /// </summary>
        private void SetFlangeSection(REX.Common.Robot.Tools.SectionParams section, RobotOM.RJointTubeFlangeProfile profile)
        {
            REXUnits units = this.ThisExtension.Units;

            profile.Profile.Material = section.materialName;
            profile.Profile.Section = section.name;
        }


        /// <summary>
        /// Reads information of flange section.
        /// </summary>
        /// <param name="section"></param>
        /// <param name="profile"></param>
        private void ReadFlangeSection(REX.Common.Robot.Tools.SectionParams section, RobotOM.RJointTubeFlangeProfile profile)
        {
            REX.Common.REXUnits units = this.ThisExtension.Units;

            // The names are copied first, and then ReadSectionData fills the rest of section from
            // the joint's node and the profile.
            section.materialName = profile.Profile.Material;
            section.name = profile.Profile.Section;

            RobotDataManagers.ReadSectionData(this.jointInfo.Node, profile.Profile, ref section, this.Application, units, this.jointInfo.DefType);

        }

        /// <summary>
        /// Sets diagonal sections.
        /// </summary>
        /// <param name="tubeType"></param>
        /// <param name="diagIndex">0 for right hand side diagonal, 1 for left</param>
        /// <param name="diag"></param>
        /// <param name="profile"></param>
        private void SetDiagonal(TubeType tubeType, int diagIndex, DiagonalParams diag, RobotOM.RJointTubeDiagProfile profile)
        {
            REXUnits units = this.ThisExtension.Units;
            // Only the section name and material go to the profile, not the dimensions.
            profile.Profile.Material = diag.bar.section.materialName;
            profile.Profile.Section = diag.bar.section.name;

            // Robot stores the supplement of the data angle. For the right diagonal (index 0),
            // alpha PI/3 is written as 2PI/3. An index other than 0 or 1 leaves the angle at 0.
            double angle = 0;
            switch (diagIndex)
            {
                case 0:
                    angle = Math.PI - diag.alpha;
                    break;
                case 1:
                    // An X joint mirrors the left diagonal. Its model angle is stored as -(PI -
                    // alpha), e.g. alpha PI/3 is written as -2PI/3. Every other type and the right
                    // diagonal store PI - alpha, as ReadDiagonal reads it back.
                    if (tubeType == TubeType.tube_X)
                    {
                        angle = -(Math.PI - diag.alpha);
                    }
                    else
                    {
                        angle = Math.PI - diag.alpha;
                    }
                    break;
            }

            // The angle is set explicitly in radians, then the inner profile's Angle is copied to
            // the tube profile, so both carry the same value.
            profile.Profile.set_AngleExt(IRJointAngleUnit.IRJAU_RADIANS, angle);
            profile.Angle = profile.Profile.Angle;
            profile.Length = units.Interface(diag.bar.Length, DimensionUnits);
            profile.Gap = units.Interface(diag.Gap, DimensionUnits);
            // Overlap carries diag.Height, and ReadDiagonal maps it back the same way.
            profile.Overlap = units.Interface(diag.Height, DimensionUnits);
        }

        /// <summary>
        /// Sets up diagonal section parameters.
        /// </summary>
        /// <param name="tubeType"></param>
        /// <param name="diagIndex">0 for right hand side diagonal, 1 for left</param>
        /// <param name="diag"></param>
        /// <param name="profile"></param>
        private void ReadDiagonal(TubeType tubeType, int diagIndex, DiagonalParams diag, RobotOM.RJointTubeDiagProfile profile)
        {
            REXUnits units = this.ThisExtension.Units;

            diag.bar.section.materialName = profile.Profile.Material;
            diag.bar.section.name = profile.Profile.Section;

            // Section data is looked up by section name and material, not by node as for the
            // flange.
            RobotDataManagers.ReadSectionData(profile.Profile.Section,
                                              profile.Profile.Material,
                                              ref diag.bar.section,
                                              this.Application,
                                              units,
                                              this.jointInfo.DefType
                                             );

            // Gamma is the profile's rotation, and IsOddRightAngle treats it as degrees.
            double gamma = profile.Gamma;
            if ((diag.bar.section.shapeType == (int)RobotConverters.ShapeTypes.Uni) ||
                (diag.bar.section.shapeType == (int)RobotConverters.ShapeTypes.Channel) ||
                (diag.bar.section.shapeType == (int)RobotConverters.ShapeTypes.Toe) ||
                (diag.bar.section.shapeType == (int)RobotConverters.ShapeTypes.Ipe) ||
                (diag.bar.section.shapeType == (int)RobotConverters.ShapeTypes.Solid))
            {
                // For these open or solid shapes, a Gamma near an odd multiple of 90 degrees means
                // the section is turned. So h and b trade places, and bf takes the old h. For
                // example, h 200 and b 100 at gamma 90 become h 100, b 200 and bf 200.
                if (IsOddRightAngle(gamma))
                {
                    double h = diag.bar.section.Dimens.h;
                    double b = diag.bar.section.Dimens.b;
                    diag.bar.section.Dimens.b = h;
                    diag.bar.section.Dimens.bf = h;
                    diag.bar.section.Dimens.h = b;
                }
            }

            // Undoes SetDiagonal. The right side gives alpha = PI - angle, so 2PI/3 reads back as
            // PI/3. For the left side of an X joint, PI is added, so the stored -2PI/3 also
            // returns PI/3.
            double angle = profile.Profile.get_AngleExt(IRJointAngleUnit.IRJAU_RADIANS);
            switch (diagIndex)
            {
                case 0:
                    angle = Math.PI - angle;
                    break;
                case 1:
                    if (tubeType == TubeType.tube_X)
                    {
                        angle = Math.PI + angle;
                    }
                    else
                    {
                        angle = Math.PI - angle;
                    }
                    break;
            }

            diag.alpha = angle;
            // Length, gap and overlap are converted back from interface units to base units.
            diag.bar.Length = units.BaseFromInterface(profile.Length, DimensionUnits);
            diag.Gap = units.BaseFromInterface(profile.Gap, DimensionUnits);
            diag.Height = units.BaseFromInterface(profile.Overlap, DimensionUnits);
        }

        /// <summary>
        /// Sets post section from data into the profile
        /// </summary>
        /// <param name="bar"></param>
        /// <param name="profile"></param>
        private void SetPost(BarParams bar, RobotOM.RJointTubePostProfile profile)
        {
            REXUnits units = this.ThisExtension.Units;
            // Only the names and the length are written. Dimensions and the exist flag are not
            // sent to Robot.
            profile.Profile.Material = bar.section.materialName;
            profile.Profile.Section = bar.section.name;
            profile.Length = units.Interface(bar.Length, DimensionUnits);
        }

        /// <summary>
        /// Loads post section from tube element.
        /// </summary>
        /// <param name="bar"></param>
        /// <param name="profile"></param>
        private void ReadPost(BarParams bar, RobotOM.RJointTubePostProfile profile)
        {
            REXUnits units = this.ThisExtension.Units;

            bar.section.materialName = profile.Profile.Material;
            bar.section.name = profile.Profile.Section;
            // The post's length and exist flag are read as well as its section.
            bar.Length = units.BaseFromInterface(profile.Length, DimensionUnits);
            bar.exist = profile.Exist;

            RobotDataManagers.ReadSectionData(profile.Profile.Section,
                                              profile.Profile.Material,
                                              ref bar.section,
                                              this.Application,
                                              units,
                                              this.jointInfo.DefType
                                             );

            double gamma = profile.Gamma;
            if ((bar.section.shapeType == (int)RobotConverters.ShapeTypes.Uni) ||
                (bar.section.shapeType == (int)RobotConverters.ShapeTypes.Channel) ||
                (bar.section.shapeType == (int)RobotConverters.ShapeTypes.Toe) ||
                (bar.section.shapeType == (int)RobotConverters.ShapeTypes.Ipe) ||
                (bar.section.shapeType == (int)RobotConverters.ShapeTypes.Solid))
            {
                // This is the same rotated-section swap as for the diagonals: h and b exchange and
                // bf takes the old h.
                if (IsOddRightAngle(gamma))
                {
                    double h = bar.section.Dimens.h;
                    double b = bar.section.Dimens.b;
                    bar.section.Dimens.b = h;
                    bar.section.Dimens.bf = h;
                    bar.section.Dimens.h = b;
                }
            }
        }

        public void ProcessPlate(ref REX.DSteelConnTubeTruss.Data.Plate plate)
        {
        }

        /// <summary>
        /// Loads the current connection from Robot.
        /// </summary>
        /// <returns>true if success</returns>
        private bool LoadJoint()
        {
            SteelConnExtension.TubeTrussExtension joint = (SteelConnExtension.TubeTrussExtension)(this.ThisExtension);
            if (this.connectionServer != null)
            {
                // activeCode and jointInfo are refreshed before the connection is checked, so they
                // change even when the load then fails.
                this.activeCode = this.Application.Project.Preferences.GetActiveCode(RobotOM.IRobotCodeType.I_CT_STEEL);

                this.jointInfo = this.connectionServer.GetInfo(-1);

                // Both the info and the connection are fetched with -1.
                RobotOM.IRJointConnection conn = this.connectionServer.Get(-1) as RobotOM.IRJointConnection;
                if (conn != null)
                {
                    // The as cast gives null for a connection of another kind. jointTube then
                    // becomes null instead of keeping the previous tube, and false is returned.
                    this.jointTube = (conn as RobotOM.RJointTube);
                    if (this.jointTube == null)
                    {
                        return false;
                    }
                }
                else
                {
                    return false;
                }
            }
            else
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Initializes array of available steel materials in Robot.
        /// </summary>
        private bool LoadMaterialNames()
        {
            // This placeholder is kept when no material qualifies, and the method then returns
            // false.
            this.materialNames = new string[] { "default" };
            RobotOM.RobotLabelServer labelServer = this.Application.Project.Structure.Labels;
            RobotOM.RobotNamesArray namesArray = labelServer.GetAvailableNames(RobotOM.IRobotLabelType.I_LT_MATERIAL) as RobotOM.RobotNamesArray;
            int count = namesArray.Count;
            string[] arr = new string[count];
            int j = 0;
            // The names array is read from index 1 through count inclusive.
            for (int i = 1; i <= count; i++)
            {
                string label = namesArray.Get(i);
                // A label is created for each name so that its material data and type can be
                // inspected. Only steel and aluminium are kept.
                RobotOM.IRobotLabel rl = labelServer.Create(RobotOM.IRobotLabelType.I_LT_MATERIAL, label) as RobotOM.IRobotLabel;
                if (rl != null)
                {
                    RobotOM.IRobotMaterialData md = rl.Data as RobotOM.IRobotMaterialData;
                    if (md != null)
                    {
                        if ((md.Type == RobotOM.IRobotMaterialType.I_MT_STEEL) ||
                            (md.Type == RobotOM.IRobotMaterialType.I_MT_ALUMINIUM))
                        {
                            arr[j++] = label;
                        }
                    }
                }
            }
            // arr is sized for every label, so it is compacted to the j matches in their original
            // order. For example, 5 labels with 2 steel give a 2-element array. The loop copies
            // from the last match down to the first.
            if (j > 0)
            {
                this.materialNames = new string[j];
                for (; j > 0; j--)
                {
                    this.materialNames[j - 1] = arr[j - 1];
                }
            }
            else
            {
                return false;
            }
            return true;
        }

        private bool ReadFromModel()
        {
            SteelConnExtension.TubeTrussExtension joint = (SteelConnExtension.TubeTrussExtension)(this.ThisExtension);
            // The data object is shared with the extension and is filled in place.
            Data jointData = joint.GetTubeData();
            // Without a loaded tube joint, nothing is read and the data stays untouched.
            if (this.jointTube == null)
            {
                return false;
            }

            //global section
            jointData.global.isFromStructure = ((jointInfo.DefType == IRJointConnectionDefType.I_JCDT_STANDARD) ? false : true);

            //available materials
            RobotDataManagers.LoadSteelMaterials(ref jointData.global.availableMaterials, this.Application);

            // The flange is the only section read by node; the diagonals and the post are read by
            // name and material.
            RobotDataManagers.ReadSectionData(this.jointInfo.Node,
                                              this.jointTube.Flange.Profile,
                                              ref jointData.flange.section,
                                              this.Application,
                                              joint.Units,
                                              this.jointInfo.DefType
                                             );

            // The flange goes through the same Gamma check and h/b swap as the diagonals and the
            // post.
            double gamma = this.jointTube.Flange.Gamma;
            if ((jointData.flange.section.shapeType == (int)RobotConverters.ShapeTypes.Uni) ||
                (jointData.flange.section.shapeType == (int)RobotConverters.ShapeTypes.Channel) ||
                (jointData.flange.section.shapeType == (int)RobotConverters.ShapeTypes.Toe) ||
                (jointData.flange.section.shapeType == (int)RobotConverters.ShapeTypes.Ipe) ||
                (jointData.flange.section.shapeType == (int)RobotConverters.ShapeTypes.Solid))
            {
                if (IsOddRightAngle(gamma))
                {
                    double h = jointData.flange.section.Dimens.h;
                    double b = jointData.flange.section.Dimens.b;
                    jointData.flange.section.Dimens.b = h;
                    jointData.flange.section.Dimens.bf = h;
                    jointData.flange.section.Dimens.h = b;
                }
            }

            //load general data
            ReadTubeType(jointData.global, jointTube);

            //load bracket params
            ReadBrackets(jointData.brackets, jointTube);

            //diagonals
            ReadDiagonal(jointData.global.tubeType, 1, jointData.diagLeft, this.jointTube.DiagLeftUpper);
            // Both left diagonals use index 1. The tube type they rely on was set just above by
            // ReadTubeType.
            ReadDiagonal(jointData.global.tubeType, 1, jointData.diagLeftLower, this.jointTube.DiagLeftLower);
            // Only the upper right diagonal is read, using the right-hand rule (index 0).
            ReadDiagonal(jointData.global.tubeType, 0, jointData.diagRight, this.jointTube.DiagRightUpper);

            //post
            ReadPost(jointData.post, this.jointTube.PostUpper);

            //liner parameters
            REXUnits units = ThisExtension.Units;
            // Flange eccentricity is kept as ReferenceValue, and WriteToModel writes it back to
            // the same property.
            jointData.ReferenceValue = units.BaseFromInterface(jointTube.Flange.Excentr, DimensionUnits);
            jointData.GeneralValue = units.BaseFromInterface(jointTube.WeldDiag.Thick, DimensionUnits);
            // A zero diagonal weld thickness falls back to 0.003 in interface units (metres). The
            // threshold here is 1e-7, not the 1e-9 used for the brackets.
            if (jointData.GeneralValue < 1e-7)
            {
                jointData.GeneralValue = units.BaseFromInterface(0.003, DimensionUnits);
            }

            //read plates
            switch (activeCodeNumber)
            {
                // The plate reader is chosen by the steel code number stored in the constructor.
                // Any other code reads no plates.
                case ConnectionCommand.ApplyTubeAngle:
                case ConnectionCommand.ApplyTubeCross:
                case ConnectionCommand.OddRightAngle:
                    ReadPlates(ref jointTube);
                    break;
                case ConnectionCommand.ReadPost:
                    ReadGussetPlates(ref jointTube);
                    break;
                default:
                    break;
            }

            return true;
        }

        private bool WriteToModel()
        {
            SteelConnExtension.TubeTrussExtension joint = (SteelConnExtension.TubeTrussExtension)(this.ThisExtension);
            // Values are taken from the same shared data object that ReadFromModel fills.
            Data jointData = joint.GetTubeData();
            if (this.jointTube == null)
            {
                return false;
            }

            // Each value below is written into the COM joint object. Nothing reaches the model
            // until SetToRobot runs.
            SetTubeType(jointData.global, this.jointTube);

            SetFlangeSection(jointData.flange.section, this.jointTube.Flange);
            SetPost(jointData.post, this.jointTube.PostUpper);

            // SetDiagonal takes the tube type from the data, not from the joint, so the left X
            // mirroring follows the data type.
            SetDiagonal(jointData.global.tubeType, 1, jointData.diagLeft, this.jointTube.DiagLeftUpper);
            SetDiagonal(jointData.global.tubeType, 1, jointData.diagLeftLower, this.jointTube.DiagLeftLower);
            SetDiagonal(jointData.global.tubeType, 0, jointData.diagRight, this.jointTube.DiagRightUpper);

            SetBrackets(jointData.brackets, jointTube);

            //liner parameters
            REXUnits units = ThisExtension.Units;
            // The eccentricity and weld thickness are written back without the defaults that
            // ReadFromModel applies.
            jointTube.Flange.Excentr = units.Interface(jointData.ReferenceValue, DimensionUnits);
            jointTube.WeldDiag.Thick = units.Interface(jointData.GeneralValue, DimensionUnits);

            // The plate writer is chosen by the same code number as on the read side.
            switch (activeCodeNumber)
            {
                case ConnectionCommand.ApplyTubeAngle:
                case ConnectionCommand.ApplyTubeCross:
                case ConnectionCommand.OddRightAngle:
                    WritePlates(ref jointTube);
                    break;
                case ConnectionCommand.ReadPost:
                    WriteGussetPlates(ref jointTube);
                    break;
                case ConnectionCommand.ApplyBrackets:
                default:
                    break;
            }

            // This is checked only after every value has been written to jointTube. A missing
            // server returns false, and SetToRobot is never called.
            if (this.connectionServer == null)
            {
                return false;
            }

            // With jointInfo null, the method returns true without calling SetToRobot.
            if (this.jointInfo != null)
            {
                // If the user changed the joint in the geometry control, the control's info
                // replaces the stored one before the commit.
                if (joint.GeometryControl.m_UsrCtrlRobotJointNoName.WasChanged == true)
                {
                    this.jointInfo = joint.GeometryControl.m_UsrCtrlRobotJointNoName.JointInfo;
                }
                jointTube.SetToRobot(this.jointInfo);
                // The info is fetched again after the commit, so later reads use Robot's current
                // state.
                this.jointInfo = this.Application.Project.Connections.GetInfo(-1);
            }
            return true;
        }

        /// <summary>
        /// Loads Connection plates modifying plate values
        /// </summary>
        private bool ReadPlates(ref RobotOM.RJointTube tube)
        {
            SteelConnExtension.TubeTrussExtension joint = (SteelConnExtension.TubeTrussExtension)(this.ThisExtension);

            Data jointData = joint.GetTubeData();
            return true;
        }

        /// <summary>
        /// Modifies RSA object plates from plates stored in strucures
        /// </summary>
        private bool WritePlates(ref RobotOM.RJointTube tube)
        {
            SteelConnExtension.TubeTrussExtension joint = (SteelConnExtension.TubeTrussExtension)(this.ThisExtension);

            Data jointData = joint.GetTubeData();
            return true;
        }

        /// <summary>
        /// Reads gusset plates data
        /// </summary>
        private bool ReadGussetPlates(ref RobotOM.RJointTube tube)
        {
            SteelConnExtension.TubeTrussExtension joint = (SteelConnExtension.TubeTrussExtension)(this.ThisExtension);

            Data jointData = joint.GetTubeData();
            return true;
        }

        /// <summary>
        /// Modifies RSA object plates from plates stored in strucures
        /// </summary>
        private bool WriteGussetPlates(ref RobotOM.RJointTube tube)
        {
            SteelConnExtension.TubeTrussExtension joint = (SteelConnExtension.TubeTrussExtension)(this.ThisExtension);

            Data jointData = joint.GetTubeData();
            return true;
        }

        /// <summary>
        /// Checks whether the angle is close to an odd multiple of 90 degrees.
        /// </summary>
        /// <param name="angle">Angle in degrees</param>
        /// <returns>true if the section dimensions have to be swapped</returns>
        private bool IsOddRightAngle(double angle)
        {
            bool rotatingRequired = false;
            // Divides by 90 and compares the angle with the multiples of 90 just below and just
            // above it. For example, 90.0005 gives floor 1 and ceiling 2, so f is 90 and t is 180.
            // The distance to 90 is 0.0005, below 0.001, and 1 is odd, so the result is true.
            double ca = angle / 90; //90 degree
            double fa = Math.Floor(ca);
            double ta = Math.Ceiling(ca);
            double f = fa * 90; //90 degree
            double t = ta * 90; //90 degree

            double dfa = Math.Abs(angle - f);
            double dta = Math.Abs(angle - t);
            // On an exact multiple, floor and ceiling are equal, so the else branch decides. 180
            // gives an even 2, so false. -90 gives -1, and -1 % 2 is -1, which is not zero, so
            // true.
            if (dfa < dta)
            {
                if (dfa < 0.001 && fa % 2 != 0.0)
                {
                    rotatingRequired = true;
                }
            }
            else
            {
                // This covers angles just below an odd multiple. 89.9995 has ceiling 1 at a
                // distance of 0.0005, so the result is true.
                if (dta < 0.001 && ta % 2 != 0.0)
                {
                    rotatingRequired = true;
                }
            }
            return rotatingRequired;
        }
    }
}
