using System;
using System.IO;
using System.Linq;
using Host;
using RobotOM;
using Xunit;

namespace REX.Tests
{
    // 025, the frame of the mechanical CAD host's document taken to the analysis program: started as the hosts
    // start it (ExtensionModule.Run; for the save, the application with the mechanical CAD host's context)
    // through stubs/Host's "inventor" mode, which plays the user: the job chosen on the main window, Apply,
    // both corrections ticked in the options and OK, the file picked, the log closed, the main window closed.
    // A portal frame: two HEA200 columns, an IPE300 beam turned by 90 degrees, a fixed and a pinned support.
    public class FrameTransferTests
    {
        private static readonly string[] Portal =
        {
            "material S235 E=210000e6 G=81000e6 density=78.5e3",
            "section HEA200 A=53.8e-4 Iy=3692e-8 Iz=1336e-8 J=21e-8",
            "section IPE300 A=53.8e-4 Iy=8356e-8 Iz=604e-8 J=20e-8",
            "node 1 at=0,0,0",
            "node 2 at=0,0,4",
            "node 3 at=6,0,4",
            "node 4 at=6,0,0",
            "member 1 nodes=1,2 section=HEA200 material=S235",
            "member 2 nodes=2,3 section=IPE300 material=S235 rotation=90",
            "member 3 nodes=3,4 section=HEA200 material=S235",
            "support 1 fixed=111111",
            "support 4 fixed=111000",
            "case DEAD",
            "load DEAD member=2 q=0,0,-5000",
            "load DEAD node=2 f=10000,0,0,0,0,0",
            // the analysis program's open model before the run
            "robot.node 1 at=0,0,0",
            "robot.node 2 at=0,0,3",
            "robot.section OLD",
            "robot.bar 1 nodes=1,2 section=OLD",
        };

        [Fact]
        public void ImportSendsTheFrameToTheAnalysisProgramAsANewModel()
        {
            Assert.Equal(0, Run(typeof(REX.DInventor2Robot.ExtensionModule), "import", "portal-import"));

            // the open model replaced by the frame
            Assert.Equal(new[] { "1:1-2 HEA200 S235", "2:2-3 IPE300 S235", "3:3-4 HEA200 S235" }, Bars());
            Assert.Equal(Math.PI / 2, ((RobotBarClass)RobotHost.Structure.Bars.Get(2)).Gamma, 6);
            RobotNodeClass top = (RobotNodeClass)RobotHost.Structure.Nodes.Get(3);
            Assert.Equal(new[] { 6.0, 0, 4 }, new[] { top.X, top.Y, top.Z });
            Assert.Contains("111111", ((RobotNodeClass)RobotHost.Structure.Nodes.Get(1)).GetLabelName(IRobotLabelType.I_LT_SUPPORT));
            Assert.Contains("111000", ((RobotNodeClass)RobotHost.Structure.Nodes.Get(4)).GetLabelName(IRobotLabelType.I_LT_SUPPORT));
            Assert.Equal("", ((RobotNodeClass)RobotHost.Structure.Nodes.Get(2)).GetLabelName(IRobotLabelType.I_LT_SUPPORT));
            // the load case with its member load and its nodal load
            Assert.Equal("DEAD", Case(1).Name);
            Assert.Equal(2, Case(1).Records.Count);
            RobotLoadRecordClass q = Record(Case(1), IRobotLoadRecordType.I_LRT_BAR_TRAPEZOIDALE);
            Assert.Equal(new[] { 2 }, new[] { q.Objects.Get(1) });
            Assert.Equal(new[] { 0, 0, -5000.0, 0, 0, -5000 }, Enumerable.Range(0, 6).Select(q.GetValue));
            RobotLoadRecordClass f = Record(Case(1), IRobotLoadRecordType.I_LRT_NODE_FORCE);
            Assert.Equal(new[] { 2 }, new[] { f.Objects.Get(1) });
            Assert.Equal(new[] { 10000.0, 0, 0, 0, 0, 0 }, Enumerable.Range(0, 6).Select(f.GetValue));
        }

        [Fact]
        public void SaveWritesTheFrameToTheAnalysisProgramsFile()
        {
            Assert.Equal(0, Run(typeof(REX.DInventor2Robot.Application), "save", "portal-save"));

            // the file beside the document holds the frame; the analysis program's model is untouched
            string[] lines = File.ReadAllLines(MechanicalHost.TransferFile);
            Assert.Equal("portal-save.rtd", Path.GetFileName(MechanicalHost.TransferFile));
            Assert.Equal("FRAME;1", lines[0]);
            Assert.Contains("MEMBER;2;2;3;IPE300;S235;90", lines);
            Assert.Contains("SUPPORT;4;111000", lines);
            Assert.Contains("MEMBERLOAD;DEAD;2;0;0;-5000", lines);
            Assert.Equal(new[] { "1:1-2 OLD " }, Bars());
        }

        [Fact]
        public void LoadReadsTheFileIntoTheAnalysisProgram()
        {
            // the file as the mechanical CAD host's add-in writes it for a save
            MechanicalHost.Load(Model(Portal.Where(l => !l.StartsWith("robot.")).ToArray()), "portal-load");
            new Inventor.FrameAnalysisAddIn().ExportData(new Inventor.Application().ActiveDocument, MechanicalHost.TransferFile);

            Assert.Equal(0, Run(typeof(REX.DInventor2Robot.ExtensionModule), "load", "portal-load"));

            Assert.Equal(new[] { "1:1-2 HEA200 S235", "2:2-3 IPE300 S235", "3:3-4 HEA200 S235" }, Bars());
            Assert.Equal(Math.PI / 2, ((RobotBarClass)RobotHost.Structure.Bars.Get(2)).Gamma, 6);
            Assert.Contains("111111", ((RobotNodeClass)RobotHost.Structure.Nodes.Get(1)).GetLabelName(IRobotLabelType.I_LT_SUPPORT));
        }

        [Fact]
        public void LoadOfACorruptFileIsReportedAndLeavesTheProgramInteractive()
        {
            // the new-model branch of the load reports the file's error in the log: the run ends as a run does, the model stays empty
            MechanicalHost.Load(Model(Portal.Where(l => !l.StartsWith("robot.")).ToArray()), "portal-corrupt");
            File.WriteAllText(MechanicalHost.TransferFile, "not a file of the analysis program");

            Assert.Equal(0, Run(typeof(REX.DInventor2Robot.ExtensionModule), "load", "portal-corrupt"));
            Assert.Empty(Bars());
            // the program is interactive again
            Assert.Equal(1, new RobotApplicationClass().Interactive);
        }

        [Fact]
        public void UpdateMergesTheFrameIntoTheOpenModel()
        {
            Assert.Equal(0, Run(typeof(REX.DInventor2Robot.ExtensionModule), "update", "portal-update"));

            // the bar that was there stays; the frame's come after it, the node at the place of node 1 updated
            Assert.Equal(new[] { "1:1-2 OLD ", "2:1-3 HEA200 S235", "3:3-4 IPE300 S235", "4:4-5 HEA200 S235" }, Bars());
            Assert.Equal(5, RobotHost.Structure.Nodes.GetAll().Count);
            Assert.Contains("111111", ((RobotNodeClass)RobotHost.Structure.Nodes.Get(1)).GetLabelName(IRobotLabelType.I_LT_SUPPORT));
            // the loads on the frame's bar and node under their numbers in the model
            Assert.Equal(3, Record(Case(1), IRobotLoadRecordType.I_LRT_BAR_TRAPEZOIDALE).Objects.Get(1));
            Assert.Equal(3, Record(Case(1), IRobotLoadRecordType.I_LRT_NODE_FORCE).Objects.Get(1));
        }

        [Fact]
        public void ImportCorrectsAFrameDrawnYUpAndKeepsItsSections()
        {
            // a portal drawn Y-up whose beam has its own end nodes (4, 5) at the columns' tops; both corrections ticked
            string[] frame =
            {
                "material S235 E=210000e6 G=81000e6 density=78.5e3", "section BOX A=27e-4 Iy=900e-8 Iz=800e-8 J=1400e-8",
                "node 1 at=0,0,0", "node 2 at=0,5,0", "node 3 at=8,5,0", "node 4 at=0,5,0", "node 5 at=8,5,0", "node 6 at=8,0,0",
                "member 1 nodes=1,2 section=BOX material=S235", "member 2 nodes=4,5 section=BOX material=S235", "member 3 nodes=3,6 section=BOX material=S235",
                "support 1 fixed=111111", "support 6 fixed=111111", "case G", "load G member=2 q=0,-3000,0",
            };
            Assert.Equal(0, Run(typeof(REX.DInventor2Robot.ExtensionModule), "import", "portal-yup", frame));

            // Y turned into Z (Z into -Y), the beam on the columns' nodes, its load downwards
            Assert.Equal(new[] { "1:1-2 BOX S235", "2:2-3 BOX S235", "3:3-4 BOX S235" }, Bars());
            RobotNodeClass top = (RobotNodeClass)RobotHost.Structure.Nodes.Get(3);
            Assert.Equal(new[] { 8.0, 0, 5 }, new[] { top.X, top.Y, top.Z });
            Assert.Equal(-3000, Record(Case(1), IRobotLoadRecordType.I_LRT_BAR_TRAPEZOIDALE).GetValue(2));
            RobotBarSectionDataClass box = (RobotBarSectionDataClass)RobotHost.Structure.Bars.Get(1).GetLabel(IRobotLabelType.I_LT_BAR_SECTION).Data;
            Assert.Equal(new[] { 27e-4, 900e-8, 800e-8, 1400e-8 }, new[] { IRobotBarSectionDataValue.I_BSDV_AX, IRobotBarSectionDataValue.I_BSDV_IY,
                IRobotBarSectionDataValue.I_BSDV_IZ, IRobotBarSectionDataValue.I_BSDV_IX }.Select(box.GetValue));
        }

        private static int Run(Type start, string job, string name, string[] lines = null)
        {
            RobotApplicationClass.StopRunning(); // a new analysis program for each test
            return MechanicalHost.Run(Model(lines ?? Portal), start, job, name);
        }

        private static ModelFile Model(string[] lines)
        {
            string path = Path.GetTempFileName();
            File.WriteAllLines(path, lines);
            try { return ModelFile.Read(path); }
            finally { File.Delete(path); }
        }

        private static RobotSimpleCaseClass Case(int number)
        {
            return (RobotSimpleCaseClass)((RobotCaseServerClass)RobotHost.Structure.Cases).Get(number);
        }

        private static RobotLoadRecordClass Record(RobotSimpleCaseClass simple, IRobotLoadRecordType type)
        {
            return Enumerable.Range(1, simple.Records.Count).Select(i => (RobotLoadRecordClass)simple.Records.Get(i)).Single(r => r.Type == type);
        }

        /// <summary>The analysis program's bars: "number:start-end section material".</summary>
        private static string[] Bars()
        {
            IRobotCollection bars = RobotHost.Structure.Bars.GetAll();
            return Enumerable.Range(1, bars.Count).Select(i => (RobotBarClass)bars.Get(i))
                .Select(b => b.Number + ":" + b.StartNode + "-" + b.EndNode + " " + b.GetLabelName(IRobotLabelType.I_LT_BAR_SECTION) + " " + b.GetLabelName(IRobotLabelType.I_LT_MATERIAL))
                .ToArray();
        }
    }
}
