// Stand-in for the analysis program's import of the frame that the mechanical CAD host's frame-analysis add-in
// exports (stubs/Inventor, FrameAnalysisAddIn.Write: one ';'-separated record a line, numbers in invariant
// culture), as far as 025_REX hands such a file to RobotStructureMergeData.LoadStructure; and the ProgId under
// which the program is registered, which 025 asks for. Not the real program: the frame becomes nodes, bars,
// labels and load cases of a plain in-memory structure.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;

namespace RobotOM
{
    [ProgId("Robot.Application")]
    public partial class RobotApplicationClass
    {
    }

    public partial class RobotStructureMergeDataClass
    {
        private const string FrameHeader = "FRAME;";

        /// <summary>True when the file starts with the add-in's header record (FRAME;version).</summary>
        internal static bool IsFrameFile(string path)
        {
            using (StreamReader reader = new StreamReader(path))
            {
                string first = reader.ReadLine();
                return first != null && first.StartsWith(FrameHeader, StringComparison.Ordinal);
            }
        }

        /// <summary>
        /// The structure of the add-in's export: MATERIAL (a material label: E, G, density), SECTION (a section
        /// label of the name with its area, Iy, Iz and torsion constant J as AX, IY, IZ, IX), NODE, MEMBER (a bar with its section and material labels, its rotation in degrees
        /// as Gamma), SUPPORT (a support label per set of fixed directions, given to the node), LOADCASE (a simple
        /// case, numbered in order), MEMBERLOAD (a uniform load: a trapezoidal record on the bar, values 0..2 the
        /// start qx, qy, qz and 3..5 the same at the end), NODALLOAD (a force record on the node, values 0..5 the
        /// FX, FY, FZ, MX, MY, MZ). An unknown record or a bad number throws.
        /// </summary>
        internal static RobotStructureClass ReadFrame(string path)
        {
            RobotStructureClass structure = new RobotStructureClass();
            Dictionary<string, RobotSimpleCase> cases = new Dictionary<string, RobotSimpleCase>();
            int lineNumber = 0;
            foreach (string line in File.ReadAllLines(path))
            {
                lineNumber++;
                if (line.Trim().Length == 0)
                    continue;
                string[] f = line.Split(';');
                try
                {
                    switch (f[0])
                    {
                        case "FRAME":
                            break;
                        case "MATERIAL":
                            {
                                RobotLabel label = structure.Labels.Create(IRobotLabelType.I_LT_MATERIAL, f[1]);
                                RobotMaterialDataClass data = (RobotMaterialDataClass)label.Data;
                                data.Name = f[1];
                                data.Type = IRobotMaterialType.I_MT_GENERIC;
                                data.E = Number(f[2]);
                                data.Kirchoff = Number(f[3]);
                                data.RO = Number(f[4]);
                                structure.Labels.Store(label);
                                break;
                            }
                        case "SECTION":
                            {
                                RobotLabel label = structure.Labels.Create(IRobotLabelType.I_LT_BAR_SECTION, f[1]);
                                RobotBarSectionDataClass data = (RobotBarSectionDataClass)label.Data;
                                data.Name = f[1];
                                data.SetValue(IRobotBarSectionDataValue.I_BSDV_AX, Number(f[2]));
                                data.SetValue(IRobotBarSectionDataValue.I_BSDV_IY, Number(f[3]));
                                data.SetValue(IRobotBarSectionDataValue.I_BSDV_IZ, Number(f[4]));
                                data.SetValue(IRobotBarSectionDataValue.I_BSDV_IX, Number(f[5]));
                                structure.Labels.Store(label);
                                break;
                            }
                        case "NODE":
                            structure.Nodes.Create(Integer(f[1]), Number(f[2]), Number(f[3]), Number(f[4]));
                            break;
                        case "MEMBER":
                            {
                                int number = Integer(f[1]);
                                structure.Bars.Create(number, Integer(f[2]), Integer(f[3]));
                                RobotBarClass bar = (RobotBarClass)structure.Bars.Get(number);
                                bar.SetLabel(IRobotLabelType.I_LT_BAR_SECTION, f[4]);
                                bar.SetLabel(IRobotLabelType.I_LT_MATERIAL, f[5]);
                                bar.Gamma = Number(f[6]) * Math.PI / 180.0;
                                break;
                            }
                        case "SUPPORT":
                            {
                                string name = "Support " + f[2];
                                if (!structure.Labels.IsAvailable(IRobotLabelType.I_LT_SUPPORT, name))
                                {
                                    RobotLabel label = structure.Labels.Create(IRobotLabelType.I_LT_SUPPORT, name);
                                    RobotNodeSupportDataClass data = (RobotNodeSupportDataClass)label.Data;
                                    IRobotNodeSupportFixingDirection[] order =
                                    {
                                        IRobotNodeSupportFixingDirection.I_NSFD_UX, IRobotNodeSupportFixingDirection.I_NSFD_UY,
                                        IRobotNodeSupportFixingDirection.I_NSFD_UZ, IRobotNodeSupportFixingDirection.I_NSFD_RX,
                                        IRobotNodeSupportFixingDirection.I_NSFD_RY, IRobotNodeSupportFixingDirection.I_NSFD_RZ
                                    };
                                    for (int i = 0; i < order.Length; i++)
                                        data.SetFixed(order[i], f[2][i] == '1' ? 1 : 0);
                                    structure.Labels.Store(label);
                                }
                                ((RobotNodeClass)structure.Nodes.Get(Integer(f[1]))).SetLabel(IRobotLabelType.I_LT_SUPPORT, name);
                                break;
                            }
                        case "LOADCASE":
                            cases[f[1]] = structure.Cases.CreateSimple(cases.Count + 1, f[1], IRobotCaseNature.I_CN_EXPLOATATION, IRobotCaseAnalizeType.I_CAT_STATIC_LINEAR);
                            break;
                        case "MEMBERLOAD":
                            {
                                RobotLoadRecordMngr records = cases[f[1]].Records;
                                RobotLoadRecordClass record = (RobotLoadRecordClass)records.Get(records.New(IRobotLoadRecordType.I_LRT_BAR_TRAPEZOIDALE));
                                for (int i = 0; i < 3; i++)
                                {
                                    record.SetValue(i, Number(f[3 + i]));
                                    record.SetValue(3 + i, Number(f[3 + i]));
                                }
                                record.Objects.FromText(f[2]);
                                break;
                            }
                        case "NODALLOAD":
                            {
                                RobotLoadRecordMngr records = cases[f[1]].Records;
                                RobotLoadRecordClass record = (RobotLoadRecordClass)records.Get(records.New(IRobotLoadRecordType.I_LRT_NODE_FORCE));
                                for (int i = 0; i < 6; i++)
                                    record.SetValue(i, Number(f[3 + i]));
                                record.Objects.FromText(f[2]);
                                break;
                            }
                        default:
                            throw new InvalidDataException("unknown record " + f[0]);
                    }
                }
                catch (Exception e)
                {
                    throw new InvalidDataException(path + ", line " + lineNumber + ": " + e.Message, e);
                }
            }
            return structure;
        }

        private static double Number(string text)
        {
            return double.Parse(text, NumberStyles.Float, CultureInfo.InvariantCulture);
        }

        private static int Integer(string text)
        {
            return int.Parse(text, NumberStyles.Integer, CultureInfo.InvariantCulture);
        }
    }
}
