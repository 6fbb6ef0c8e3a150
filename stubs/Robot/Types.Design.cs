// Stand-in for the analysis program's steel member-design data (RobotOM IRDimMembDefData and the
// code parameters of each design code, with their IRDim* code enums).
// Members with no body here are plain stored values (what a caller writes is what it reads back);
// the members that do work are in the partial classes of the Robot.*.cs files.
using System;
using System.Collections.Generic;

namespace RobotOM
{
    public enum IRDimBuckDiagramBS59
    {
        I_BS59_BD_OTHER_L = 0,
        I_BS59_BD_VAR1CONSTF = 1,
    }

    public enum IRDimBuckDiagramBS59_2000
    {
        I_BS59_2000_BD_OTHER_L = 0,
        I_BS59_2000_BD_VAR1CONSTF = 1,
    }

    public enum IRDimBuckDiagramCM66
    {
        I_CM66_BD_OTHER = 0,
        I_CM66_BD_VAR1_B = 1,
    }

    public enum IRDimBuckDiagramEC3
    {
        I_EC3_BD_OTHER = 0,
        I_EC3_BD_VAR1_B = 1,
    }

    public enum IRDimBuckDiagramLRFD
    {
        I_LRFD_BUCKD_OTHER = 0,
        I_LRFD_BUCKD_VAR1_B = 1,
    }

    public enum IRDimBuckDiagramNS34
    {
        I_NS34_BD_OTHER = 0,
        I_NS34_BD_VAR1_B = 1,
    }

    public enum IRDimLatBuckCbCoeffDiagramLRFD
    {
        I_LRFD_LBCCD_CONST = 0,
    }

    public enum IRDimLatBuckCoefDiagramCM66
    {
        I_CM66_LBCD_CONST = 0,
    }

    public enum IRDimLatBuckCoefDiagramLRFD
    {
        I_LRFD_LBCD_CONST = 0,
    }

    public enum IRDimLatBuckCoefDiagramNS34
    {
        I_NS34_LBCD_CONST = 0,
    }

    public enum IRDimLatBuckCoeffDiagramEC3
    {
        I_EC3_LBCD_CONST = 0,
    }

    public enum IRDimLatBuckLengthCoefDiagramBS59
    {
        I_BS59_LBLCD_CONST_L = 0,
    }

    public enum IRDimLatBuckLengthCoefDiagramBS59_2000
    {
        I_NA_CONST_L = 0,
    }

    public enum IRDimLaterBuckTypeBS59
    {
        I_BS59_LBT_CONSTF = 0,
        I_BS59_LBT_OTHER_L = 1,
    }

    public enum IRDimLaterBuckTypeBS59_2000
    {
        I_BS59_2000_LBT_CONSTF = 0,
        I_BS59_2000_LBT_OTHER_L = 1,
    }

    public enum IRDimLaterBuckTypeCM66
    {
        I_CM66_LBT_LATER = 0,
        I_CM66_LBT_LATER_WITHOUT_CB_COEFF = 1,
    }

    public enum IRDimLaterBuckTypeEC3
    {
        I_EC3_LBT_LATER = 0,
        I_EC3_LBT_NULL = 1,
    }

    public enum IRDimLoadLevelCM66
    {
        I_CM66_LL_ALL = 0,
        I_CM66_LL_FROM_BOT_HEIGHT = 1,
    }

    public enum IRDimLoadLevelEC3
    {
        I_EC3_LL_FROM_HEIGHT = 0,
        I_EC3_LL_NULL = 1,
    }

    public enum IRDimLoadLevelNS34
    {
        I_NS34_LL_ALL = 0,
        I_NS34_LL_FROM_BOT_HEIGHT = 1,
    }

    public enum IRDimLoadTypeCM66
    {
        I_CM66_LT_APPL_TO_BOT_OR_TOP_FLANGE = 0,
        I_CM66_LT_UNIFORM = 1,
    }

    public enum IRDimLoadTypeEC3
    {
        I_EC3_LT_APPL_TOP = 0,
        I_EC3_LT_UNIFORM = 1,
    }

    public enum IRDimLoadTypeNS34
    {
        I_NS34_LT_APPL_TO_BOT_OR_TOP_FLANGE = 0,
        I_NS34_LT_UNIFORM = 1,
    }

    public interface IRDimMembDefData
    {
        object CodeParams { get; set; }
    }

    public interface RDimMembDefData : IRDimMembDefData
    {
    }

    [Serializable]
    public partial class RDimMembDefDataClass : RDimMembDefData
    {
        public object CodeParams { get; set; }
    }

    public interface IRDimMembParamsCB71
    {
    }

    public interface RDimMembParamsCB71 : IRDimMembParamsCB71
    {
    }

    [Serializable]
    public partial class RDimMembParamsCB71Class : RDimMembParamsCB71
    {
    }

    public interface IRDimMembParamsBS59
    {
        int BuckLengthCoeffY { get; set; }
        int BuckLengthCoeffZ { get; set; }
        IRDimBuckDiagramBS59 BucklingDiagramY { get; set; }
        IRDimBuckDiagramBS59 BucklingDiagramZ { get; set; }
        IRDimLatBuckLengthCoefDiagramBS59 LatBuckLengthCoef_LowFlan { get; set; }
        IRDimLatBuckLengthCoefDiagramBS59 LatBuckLengthCoef_UppFlan { get; set; }
        IRDimLaterBuckTypeBS59 LatBuckType { get; set; }
    }

    public interface RDimMembParamsBS59 : IRDimMembParamsBS59
    {
    }

    [Serializable]
    public partial class RDimMembParamsBS59Class : RDimMembParamsBS59
    {
        public int BuckLengthCoeffY { get; set; }
        public int BuckLengthCoeffZ { get; set; }
        public IRDimBuckDiagramBS59 BucklingDiagramY { get; set; }
        public IRDimBuckDiagramBS59 BucklingDiagramZ { get; set; }
        public IRDimLatBuckLengthCoefDiagramBS59 LatBuckLengthCoef_LowFlan { get; set; }
        public IRDimLatBuckLengthCoefDiagramBS59 LatBuckLengthCoef_UppFlan { get; set; }
        public IRDimLaterBuckTypeBS59 LatBuckType { get; set; }
    }

    public interface IRDimMembParamsBS59_2000
    {
        int BuckLengthCoeffY { get; set; }
        int BuckLengthCoeffZ { get; set; }
        IRDimBuckDiagramBS59_2000 BucklingDiagramY { get; set; }
        IRDimBuckDiagramBS59_2000 BucklingDiagramZ { get; set; }
        IRDimLatBuckLengthCoefDiagramBS59_2000 LatBuckLengthCoef_LowFlan { get; set; }
        IRDimLatBuckLengthCoefDiagramBS59_2000 LatBuckLengthCoef_UppFlan { get; set; }
        IRDimLaterBuckTypeBS59_2000 LatBuckType { get; set; }
    }

    public interface RDimMembParamsBS59_2000 : IRDimMembParamsBS59_2000
    {
    }

    [Serializable]
    public partial class RDimMembParamsBS59_2000Class : RDimMembParamsBS59_2000
    {
        public int BuckLengthCoeffY { get; set; }
        public int BuckLengthCoeffZ { get; set; }
        public IRDimBuckDiagramBS59_2000 BucklingDiagramY { get; set; }
        public IRDimBuckDiagramBS59_2000 BucklingDiagramZ { get; set; }
        public IRDimLatBuckLengthCoefDiagramBS59_2000 LatBuckLengthCoef_LowFlan { get; set; }
        public IRDimLatBuckLengthCoefDiagramBS59_2000 LatBuckLengthCoef_UppFlan { get; set; }
        public IRDimLaterBuckTypeBS59_2000 LatBuckType { get; set; }
    }

    public interface IRDimMembParamsCM66
    {
        int BuckLenghtCoeffY { get; set; }
        int BuckLenghtCoeffZ { get; set; }
        IRDimBuckDiagramCM66 BucklingDiagramY { get; set; }
        IRDimBuckDiagramCM66 BucklingDiagramZ { get; set; }
        IRDimLatBuckCoefDiagramCM66 LatBuckCoef_LowFlan { get; set; }
        IRDimLatBuckCoefDiagramCM66 LatBuckCoef_UppFlan { get; set; }
        IRDimLaterBuckTypeCM66 LatBuckType { get; set; }
        IRDimLoadLevelCM66 LoadLevel { get; set; }
        IRDimLoadTypeCM66 LoadTypeY { get; set; }
        IRDimLoadTypeCM66 LoadTypeZ { get; set; }
        int TensAreaNetGros { get; set; }
    }

    public interface RDimMembParamsCM66 : IRDimMembParamsCM66
    {
    }

    [Serializable]
    public partial class RDimMembParamsCM66Class : RDimMembParamsCM66
    {
        public int BuckLenghtCoeffY { get; set; }
        public int BuckLenghtCoeffZ { get; set; }
        public IRDimBuckDiagramCM66 BucklingDiagramY { get; set; }
        public IRDimBuckDiagramCM66 BucklingDiagramZ { get; set; }
        public IRDimLatBuckCoefDiagramCM66 LatBuckCoef_LowFlan { get; set; }
        public IRDimLatBuckCoefDiagramCM66 LatBuckCoef_UppFlan { get; set; }
        public IRDimLaterBuckTypeCM66 LatBuckType { get; set; }
        public IRDimLoadLevelCM66 LoadLevel { get; set; }
        public IRDimLoadTypeCM66 LoadTypeY { get; set; }
        public IRDimLoadTypeCM66 LoadTypeZ { get; set; }
        public int TensAreaNetGros { get; set; }
    }

    public interface IRDimMembParamsEC3
    {
        int BuckLengthCoeffY { get; set; }
        int BuckLengthCoeffZ { get; set; }
        IRDimBuckDiagramEC3 BucklingDiagramY { get; set; }
        IRDimBuckDiagramEC3 BucklingDiagramZ { get; set; }
        IRDimLaterBuckTypeEC3 LatBuckType { get; set; }
        IRDimLatBuckCoeffDiagramEC3 LatCoeffLowerFlange { get; set; }
        IRDimLatBuckCoeffDiagramEC3 LatCoeffUpperFlange { get; set; }
        IRDimLoadLevelEC3 LoadLevel { get; set; }
        IRDimLoadTypeEC3 LoadTypeY { get; set; }
        IRDimLoadTypeEC3 LoadTypeZ { get; set; }
        double MaterCoeffGamma0 { get; set; }
        double MaterCoeffGamma1 { get; set; }
        int TensAreaNetGros { get; set; }
    }

    public interface RDimMembParamsEC3 : IRDimMembParamsEC3
    {
    }

    [Serializable]
    public partial class RDimMembParamsEC3Class : RDimMembParamsEC3
    {
        public int BuckLengthCoeffY { get; set; }
        public int BuckLengthCoeffZ { get; set; }
        public IRDimBuckDiagramEC3 BucklingDiagramY { get; set; }
        public IRDimBuckDiagramEC3 BucklingDiagramZ { get; set; }
        public IRDimLaterBuckTypeEC3 LatBuckType { get; set; }
        public IRDimLatBuckCoeffDiagramEC3 LatCoeffLowerFlange { get; set; }
        public IRDimLatBuckCoeffDiagramEC3 LatCoeffUpperFlange { get; set; }
        public IRDimLoadLevelEC3 LoadLevel { get; set; }
        public IRDimLoadTypeEC3 LoadTypeY { get; set; }
        public IRDimLoadTypeEC3 LoadTypeZ { get; set; }
        public double MaterCoeffGamma0 { get; set; }
        public double MaterCoeffGamma1 { get; set; }
        public int TensAreaNetGros { get; set; }
    }

    public interface IRDimMembParamsLRFD
    {
        int BuckLenghtCoeffY { get; set; }
        int BuckLenghtCoeffZ { get; set; }
        IRDimBuckDiagramLRFD BucklingDiagramY { get; set; }
        IRDimBuckDiagramLRFD BucklingDiagramZ { get; set; }
        int FactAnetto { get; set; }
        int LatBuck { get; set; }
        int LatBuckCbCoeff { get; set; }
        IRDimLatBuckCbCoeffDiagramLRFD LatBuckCbCoeffDiagram { get; set; }
        IRDimLatBuckCoefDiagramLRFD LatBuckCoef_LowFlan { get; set; }
        IRDimLatBuckCoefDiagramLRFD LatBuckCoef_UppFlan { get; set; }
    }

    public interface RDimMembParamsLRFD : IRDimMembParamsLRFD
    {
    }

    [Serializable]
    public partial class RDimMembParamsLRFDClass : RDimMembParamsLRFD
    {
        public int BuckLenghtCoeffY { get; set; }
        public int BuckLenghtCoeffZ { get; set; }
        public IRDimBuckDiagramLRFD BucklingDiagramY { get; set; }
        public IRDimBuckDiagramLRFD BucklingDiagramZ { get; set; }
        public int FactAnetto { get; set; }
        public int LatBuck { get; set; }
        public int LatBuckCbCoeff { get; set; }
        public IRDimLatBuckCbCoeffDiagramLRFD LatBuckCbCoeffDiagram { get; set; }
        public IRDimLatBuckCoefDiagramLRFD LatBuckCoef_LowFlan { get; set; }
        public IRDimLatBuckCoefDiagramLRFD LatBuckCoef_UppFlan { get; set; }
    }

    public interface IRDimMembParamsNS34
    {
        int BuckLenghtCoeffY { get; set; }
        int BuckLenghtCoeffZ { get; set; }
        IRDimBuckDiagramNS34 BucklingDiagramY { get; set; }
        IRDimBuckDiagramNS34 BucklingDiagramZ { get; set; }
        int LatBuck { get; set; }
        IRDimLatBuckCoefDiagramNS34 LatBuckCoef_LowFlan { get; set; }
        IRDimLatBuckCoefDiagramNS34 LatBuckCoef_UppFlan { get; set; }
        IRDimLoadLevelNS34 LoadLevel { get; set; }
        IRDimLoadTypeNS34 LoadTypeY { get; set; }
        IRDimLoadTypeNS34 LoadTypeZ { get; set; }
        int TensAreaNetGros { get; set; }
    }

    public interface RDimMembParamsNS34 : IRDimMembParamsNS34
    {
    }

    [Serializable]
    public partial class RDimMembParamsNS34Class : RDimMembParamsNS34
    {
        public int BuckLenghtCoeffY { get; set; }
        public int BuckLenghtCoeffZ { get; set; }
        public IRDimBuckDiagramNS34 BucklingDiagramY { get; set; }
        public IRDimBuckDiagramNS34 BucklingDiagramZ { get; set; }
        public int LatBuck { get; set; }
        public IRDimLatBuckCoefDiagramNS34 LatBuckCoef_LowFlan { get; set; }
        public IRDimLatBuckCoefDiagramNS34 LatBuckCoef_UppFlan { get; set; }
        public IRDimLoadLevelNS34 LoadLevel { get; set; }
        public IRDimLoadTypeNS34 LoadTypeY { get; set; }
        public IRDimLoadTypeNS34 LoadTypeZ { get; set; }
        public int TensAreaNetGros { get; set; }
    }

}
