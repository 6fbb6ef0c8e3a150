// Stand-in for the analysis program's RC member objects as the reinforcement modules read and write them
// (RobotOM IRConcrColumn, IRConcrBeam, IRConcrFooting and their geometry, steel and reinforcement).
// The classes behind them are the RC components of Robot.RC.cs.
// Members with no body here are plain stored values (what a caller writes is what it reads back);
// the members that do work are in the partial classes of the Robot.*.cs files.
using System;
using System.Collections.Generic;

namespace RobotOM
{
    public enum IRConcrBeamSectionDimType
    {
        I_BSDT_BEAM_RIGHT_RECT_EXTENT_HEIGHT = 0,
        I_BSDT_BEAM_T_HEIGHT = 1,
        I_BSDT_BEAM_T_LEFT_WIDTH = 2,
        I_BSDT_BEAM_T_WIDTH = 3,
        I_BSDT_HEIGHT = 4,
        I_BSDT_WIDTH = 5,
    }

    public enum IRConcrBeamSectionType
    {
        I_BST_BEAM_T = 0,
        I_BST_LEFT_CORNER = 1,
        I_BST_RECTANGLE = 2,
        I_BST_RIGHT_CORNER = 3,
    }

    public enum IRConcrBeamSupportType
    {
        I_BCS_JOINT = 0,
        I_BCS_JOINT_LEFT = 1,
    }

    public enum IRConcrColumnDimensionType
    {
        I_CD_CC_B = 0,
        I_CD_CC_BeamTh = 1,
        I_CD_CC_C = 2,
        I_CD_CC_CutACH1 = 3,
        I_CD_CC_D = 4,
        I_CD_CC_DIAM = 5,
        I_CD_CC_E = 6,
        I_CD_CC_F = 7,
        I_CD_CC_FloorTh = 8,
        I_CD_CC_H = 9,
        I_CD_CC_HALF_H = 10,
        I_CD_CC_THICKNESS = 11,
        I_RC_CCDT_DEPTH = 12,
        I_RC_CCDT_DIAMETER = 13,
        I_RC_CCDT_HEIGHT = 14,
        I_RC_CCDT_HEIGHT1 = 15,
        I_RC_CCDT_HEIGHTSST = 16,
        I_RC_CCDT_HEIGHT_1 = 17,
        I_RC_CCDT_HEIGHT_2 = 18,
        I_RC_CCDT_LENGTH_1 = 19,
        I_RC_CCDT_LENGTH_2 = 20,
        I_RC_CCDT_N_POLYGON = 21,
        I_RC_CCDT_WIDTH = 22,
    }

    public enum IRConcrColumnSectionType
    {
        I_CST_CC_CIRCLE = 0,
        I_CST_CC_HEXAGON = 1,
        I_CST_CC_I = 2,
        I_CST_CC_L = 3,
        I_CST_CC_RECT = 4,
        I_CST_CC_SQUARE = 5,
        I_CST_CC_TEE = 6,
        I_CST_CC_TUBE = 7,
        I_RC_CCST_BELLA = 8,
        I_RC_CCST_BELLA_VER = 9,
        I_RC_CCST_CIRCULAR = 10,
        I_RC_CCST_CROSS = 11,
        I_RC_CCST_L = 12,
        I_RC_CCST_POLYGON = 13,
        I_RC_CCST_RECTANGULAR = 14,
        I_RC_CCST_T = 15,
    }

    public enum IRConcrSteelType
    {
        I_CST_CC_LONGITUDINAL = 0,
        I_CST_CC_TRANSVERSAL = 1,
        I_CST_LONGITUDINAL = 2,
        I_CST_TRANSVERSAL = 3,
        I_RC_CST_LONG = 4,
        I_RC_CST_TRAN = 5,
    }

    public interface IRConcrColumn
    {
        string Name { get; }
        int UniqueId { get; }
        int NumberOfElements { get; set; }
        IRConcrColumnGeometry Geometry { get; }
        IRConcrCalcOptions CalculationOptions { get; }
        IRConcrReinforcement Reinforcement { get; }
        IRConcrSteel Steel { get; }
    }

    public interface IRConcrBeam
    {
        string Name { get; }
        int UniqueId { get; }
        IRConcrBeamGeometry Geometry { get; }
        IRConcrCalcOptions CalculationOptions { get; }
        IRConcrReinforcement Reinforcement { get; }
        IRConcrSteel Steel { get; }
    }

    public interface IRConcrFooting
    {
        string Name { get; }
        int UniqueId { get; }
        int NumberOfElements { get; set; }
        double FootRotation { get; set; }
        IRConcrFootingGeometry Geometry { get; }
    }

    public interface IRConcrCalcOptions
    {
        double Cover { get; set; }
        double CoverBottom { get; set; }
        double CoverTop { get; set; }
        double CoverSide { get; set; }
    }

    public interface IRConcrColumnGeometry
    {
        IRConcrColumnSectionType Section { get; set; }
        string SectionName { get; set; }
        double get_Dim(IRConcrColumnDimensionType dim);
        void set_Dim(IRConcrColumnDimensionType dim, double value);
        bool get_DimIsFixed(IRConcrColumnDimensionType dim);
        void set_DimIsFixed(IRConcrColumnDimensionType dim, bool value);
    }

    public interface IRConcrBeamGeometry
    {
        int SpanNumber { get; }
        bool LeftCantilever { get; }
        bool RightCantilever { get; }
        IRConcrBeamSpan get_Span(int index);
    }

    public interface IRConcrBeamSpan
    {
        double Length { get; }
        IRConcrBeamSupport LeftSupport { get; }
        IRConcrBeamSupport RightSupport { get; }
        IRConcrBeamSegment get_segment(int index);
    }

    public interface IRConcrBeamSegment
    {
        IRConcrBeamSectionType SectionType { get; }
        double get_Dim(IRConcrBeamSectionDimType dim);
    }

    public interface IRConcrBeamSupport
    {
        IRConcrBeamSupportType Type { get; }
        double Width { get; }
    }

    public interface IRConcrFootingGeometry
    {
        int PierType { get; }
    }

    public interface IRConcrSteel
    {
        string BarsDatabasePath { get; set; }
        string get_SelectedName(IRConcrSteelType type);
    }

    public interface IRConcrReinforcement
    {
        IRConcrReinforcingBars Bars { get; }
        bool IsFrozen { get; }
        void RemoveParametric();
    }

    public interface IRConcrReinforcingBars : System.Collections.IEnumerable
    {
        int Count { get; }
        IRConcrReinforcingBar get_item(int index);
    }

    public interface IRConcrReinforcingBar
    {
        bool IsParametric { get; set; }
        int ROBarEditorId { get; }
        void CreateCopy(double dx, double dy, double dz, int count);
    }

}
