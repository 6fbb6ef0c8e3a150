/*
 * Sample model files are loaded into stub hosts, and real synchronization modules are run against
 * them. Each test attaches a module to a host through Load or SyncHost.Attach and reads a
 * ReferenceModel with LoadRefModel. Some tests then edit that model, setting a new family type
 * with UpdateSection or UpdateMaterial, or marking members with Mark4Create or Mark4Delete, before
 * calling UpdateRefModel on the same module. Others edit the sample's ModelFile lines before
 * attaching, so the host starts from changed data. Results are checked in the static host state
 * (SyncHost.BimDocument, DetailingHost.Current.Database) or in SyncHost.ReadBack, which cross-host
 * SyncHost.Update calls fill.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.SOLRADEX.StandIn;
using Host;
using REX.ContentGenerator.Converters;
using REX.ContentGenerator.Families;
using REX.ModelSynch;
using REX.ModelSynch.Data;
using REX.ModelSynch.Model;
using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Structures;
using SOLRADEX.RbcrCommon.Types;
using Xunit;
using static REX.Tests.Samples;
using Fw = Autodesk.SOLRADEX.Formwork.Enums;

namespace REX.Tests
{
    // The synchronization modules, attached to their hosts as stubs/Host attaches them (the
    // samples stubs/Host/samples/sync-*.model), read the host's model into the reference model (001 the
    // BIM host, 021 the analysis program, 015 the steel drawing, 030 the formwork drawing) and write a
    // changed one back (001, 015, 030); the analysis program's model goes into an empty BIM document; and
    // their reinforcement library (013) draws a bar on a new drawing, reads it back and distributes it.
    public class SynchronizationTests
    {
        /// <summary>
        /// Progress sink that ignores every call, so modules can report stages and steps while
        /// nothing is shown.
        /// </summary>
        private class Progress : ISynchronizationProgress
        {
            /// <summary>
            /// stepCount defaults to 0, so a stage can be set without a step count.
            /// </summary>
            public void SetStage(EnumProgressStage stage, int stepCount = 0) { }
            public void Step() { }
            public void Hide() { }
            public void Show() { }
        }

        /// <summary>The module attached to the host holding the sample, and the host's model read by it.</summary>
        private static ReferenceModel Load(string host, string sample, ISynchronizationModule module) { return Load(host, Sample(sample), module); }

        /// <summary>
        /// Attaching has to come first, since LoadRefModel reads whatever host the module was
        /// attached to. The model is passed by ref, so the method returns whatever instance the
        /// module leaves there. EnumSynchAppType.BIM is always the target type here. A false result
        /// fails the test at once, before any assertion on members.
        /// </summary>
        private static ReferenceModel Load(string host, ModelFile sample, ISynchronizationModule module)
        {
            SyncHost.Attach(host, sample, module);
            ReferenceModel model = new ReferenceModel();
            Assert.True(module.LoadRefModel(ref model, new Progress(), EnumSynchAppType.BIM));
            return model;
        }

        /// <summary>
        /// A plain cast, so asking for an index that holds a different member type throws
        /// InvalidCastException and fails the test.
        /// </summary>
        private static T Member<T>(ReferenceModel model, int i) where T : RefFamilyInstance { return (T)model.GetFamInstance(i); }

        [Fact]
        public void BimHostMembersAreRead()
        {
            // Two levels, four family instances, one wall and one floor are expected from the
            // building sample.
            ReferenceModel model = Load("revit", "sync-building.model", new REX.ModelSynch.Rvt.SynchronizationModule());

            Assert.Equal(new[] { "Level1", "Level2" }, model.LevelArr.Select(l => l.LevelName));
            Assert.Equal(4, model.SizeFamInst());
            // Instance 1 is a concrete column at x = 6 m whose top sits on Level2 and whose
            // parametric section is 0.4 wide.
            RefColumn column = Member<RefColumn>(model, 1);
            Assert.Equal(6.0, ((DataLocationPoint)column.location).Point.x, 2);
            Assert.Equal("Level2", column.topLevel.LevelRef.LevelName);
            Assert.Equal(0.4, ((REXFamilyType_ParamSection)column.SectionFT.ft).Parameters.Dimensions.b, 3);
            Assert.Equal("C30", column.MaterialFT.ft.TypeName);
            // Instance 3 is a steel beam with a database section, so its name comes from the
            // section parameters rather than from TypeName.
            RefBeam steel = Member<RefBeam>(model, 3);
            Assert.Equal("HEA 200", ((REXFamilyType_DBSection)steel.SectionFT.ft).Parameters.GetName());
            Assert.Equal("S235", steel.MaterialFT.ft.TypeName);
            Assert.Equal(1, model.SizeWall());
            Assert.Equal(1, model.SizeFloor());
        }

        [Fact]
        public void BimHostBeamTakesANewSection()
        {
            ISynchronizationModule module = new REX.ModelSynch.Rvt.SynchronizationModule();
            ReferenceModel model = Load("revit", "sync-building.model", module);
            RefBeam beam = Member<RefBeam>(model, 2);
            REXFamilyConverter rex = new REXFamilyConverter();
            // GetEmptyFamilyOfAlias gives only a description for the alias "IPE 200". GetFamily
            // turns that description into a steel beam section type, which replaces the beam's
            // section.
            beam.SectionFT.ft = (REXFamilyType_Section)rex.GetFamily(rex.GetEmptyFamilyOfAlias(EElementType.Beam, "IPE 200", ECategoryType.Section).Description, EElementType.Beam, EMaterial.Steel, ECategoryType.Section);
            // Without this flag the new section type would sit in the model and not be written by
            // UpdateRefModel.
            beam.UpdateSection = true;

            Assert.True(module.UpdateRefModel(ref model, new Progress()));

            // The host element is looked up by its name B1, so the check does not depend on the
            // order of elements in the document.
            FamilyInstance b1 = SyncHost.BimDocument.AllElements.OfType<FamilyInstance>().Single(i => i.Name == "B1");
            Assert.Equal("IPE 200", b1.Symbol.Name);
        }

        [Fact]
        public void BimHostFloorTakesATypeWhoseLayerHasNoMaterial()
        {
            ISynchronizationModule module = new REX.ModelSynch.Rvt.SynchronizationModule();
            ReferenceModel model = Load("revit", "sync-building.model", module);
            // the host's floor type of one 200 mm C30 layer; the floor's type in the model has its layer without a material
            Material c30 = SyncHost.BimDocument.AllElements.OfType<Material>().Single(m => m.Name == "C30");
            // 0.2 / 0.3048 is the 200 mm thickness expressed in feet, about 0.656, which is the
            // length unit the host document's layers take.
            SyncHost.BimDocument.AllElements.OfType<FloorType>().First(t => t.Name == "Concrete-200").CompoundStructure.Layers.Append(new CompoundStructureLayer(0.2 / 0.3048, c30, CompoundStructureLayerFunction.Structure));
            RefFloor floor = model.GetFloor(0);
            // The model's floor type receives one 0.2 layer built without any material.
            floor.floorType.layerArr.AddLayer(new DataLayer(0.2, true));
            floor.UpdateSection = true;

            Assert.True(module.UpdateRefModel(ref model, new Progress()));

            Floor s1 = SyncHost.BimDocument.AllElements.OfType<Floor>().Single();
            // The host's first layer ends with a null material, so the update replaced the C30
            // layer rather than keeping it.
            Assert.Null(s1.FloorType.CompoundStructure.Layers[0].Material);
        }

        [Fact]
        public void BimHostFloorOpeningOfLinesAndAnArcIsOneLoop()
        {
            ISynchronizationModule module = new REX.ModelSynch.Rvt.SynchronizationModule();
            ReferenceModel model = Load("revit", "sync-building.model", module);
            // The opening's boundary is a closed loop. A straight segment runs from (1,1,3) to
            // (3,1,3), and an arc runs from (3,1,3) back to (1,1,3) through (2,2,3).
            RefOpening opening = new RefOpening();
            SynLine line = new SynLine();
            line.SetEndPoint(0, new REX.Common.Geometry.REXxyz(1, 1, 3));
            line.SetEndPoint(1, new REX.Common.Geometry.REXxyz(3, 1, 3));
            SynArc arc = new SynArc { MidPoint = new REX.Common.Geometry.REXxyz(2, 2, 3) };
            arc.SetEndPoint(0, new REX.Common.Geometry.REXxyz(3, 1, 3));
            arc.SetEndPoint(1, new REX.Common.Geometry.REXxyz(1, 1, 3));
            opening.curveArray.AddSegment(line);
            opening.curveArray.AddSegment(arc);
            // The opening joins the first floor's openings, and UpdateRefModel has to create it in
            // the host.
            model.GetFloor(0).openingsArray.Add(new DataOpening { OpeningRef = opening });

            Assert.True(module.UpdateRefModel(ref model, new Progress()));

            // Only one Opening is expected in the host document. Its boundary curves are collected
            // in order.
            List<Curve> loop = SyncHost.BimDocument.AllElements.OfType<Opening>().Single().BoundaryCurves.Cast<Curve>().ToList();
            Assert.Equal(2, loop.Count);
            // Each curve's end has to meet the next curve's start, wrapping with the modulo. With
            // two curves, i = 1 gives (1 + 1) % 2 = 0, so the arc's end is checked against the
            // line's start.
            for (int i = 0; i < loop.Count; i++)
                Assert.True(loop[i].get_EndPoint(1).IsAlmostEqualTo(loop[(i + 1) % loop.Count].get_EndPoint(0)));
        }

        [Fact]
        public void BimHostLevelAlreadyErasedIsReportedNotDeleted()
        {
            ISynchronizationModule module = new REX.ModelSynch.Rvt.SynchronizationModule();
            ReferenceModel model = Load("revit", "sync-building.model", module);
            RefLevel level = model.GetLevel(1);
            // Level2 is removed from the host document before the update runs. The model still
            // holds a RefLevel for a level the host no longer has.
            SyncHost.BimDocument.Delete(SyncHost.BimDocument.AllElements.OfType<Level>().Single(l => l.Name == "Level2"));
            // The deletion is asked for only after the host element is gone, so the module meets a
            // level that is already erased.
            level.Mark4Delete = true;

            // The update still reports success. The failure is recorded on the level, not in the
            // return value.
            Assert.True(module.UpdateRefModel(ref model, new Progress()));

            Assert.True(level.DeletionFailed);
        }

        [Fact]
        public void AnalysisProgramColumnsAreRead()
        {
            // The analysis program's frame sample is read with the Rsa module and gives four
            // columns.
            ReferenceModel model = Load("robot", "sync-frame.model", new REX.ModelSynch.Rsa.SynchronizationModule());

            Assert.Equal(4, model.SizeFamInst());
            RefColumn column = Member<RefColumn>(model, 1);
            Assert.Equal("HEA 200", column.SectionFT.ft.TypeName);
            Assert.Equal(6.0, ((DataLocationPoint)column.location).Point.x, 3);
            // The top is held as an offset of 3.5 m rather than as a named level.
            Assert.Equal(3.5, column.topLevel.Offset, 3);
            Assert.Equal("HEB 200", Member<RefColumn>(model, 3).SectionFT.ft.TypeName);
        }

        // A vertical bar drawn downwards (its start node the upper one) is a column standing on its lower node.
        [Fact]
        public void AColumnDrawnDownwardsStandsOnItsLowerNode()
        {
            ModelFile frame = Sample("sync-frame.model");
            // Bar 2's nodes are written as "4,3", so node 4 is its start node.
            frame.Lines.Single(l => l.Kind == "bar" && l.Name == "2").Values["nodes"] = "4,3";

            RefColumn column = Member<RefColumn>(Load("robot", frame, new REX.ModelSynch.Rsa.SynchronizationModule()), 1);

            // Both the location point and the base offset are 0 and the top offset is 3.5, so the
            // column is placed from its lower node upward whatever the node order.
            Assert.Equal(0.0, ((DataLocationPoint)column.location).Point.z, 3);
            Assert.Equal(0.0, column.baseLevel.Offset, 3);
            Assert.Equal(3.5, column.topLevel.Offset, 3);
        }

        // A bar with a section label but no material label of its own is of the material its section names.
        [Fact]
        public void ABarWithoutAMaterialLabelIsOfItsSectionsMaterial()
        {
            ModelFile frame = Sample("sync-frame.model");
            // Bar 3 loses its own material entry, and the HEB200 section is given S355. The only
            // source of a material left is the section.
            frame.Lines.Single(l => l.Kind == "bar" && l.Name == "3").Values.Remove("material");
            frame.Lines.Single(l => l.Kind == "section" && l.Name == "HEB200").Values["MaterialName"] = "S355";

            Assert.Equal("S355", Member<RefColumn>(Load("robot", frame, new REX.ModelSynch.Rsa.SynchronizationModule()), 2).MaterialFT.ft.TypeName);
        }

        // A super-bar (the column at 0,0 of bar 1 and a bar 5 on it, 7 m high) is one column: its own bars are
        // not read again as columns.
        [Fact]
        public void TheBarsOfASuperBarAreNotReadAgain()
        {
            // The module is attached by hand and Load is not used. Nodes and bars are added to the
            // analysis host after attaching, and before the model is read.
            ISynchronizationModule module = SyncHost.Attach("robot", Sample("sync-frame.model"), new REX.ModelSynch.Rsa.SynchronizationModule());
            // Node 9 is at (0, 0, 7), above the other nodes.
            RobotOM.RobotHost.AddNode(9, 0, 0, 7);
            // Bar 5 runs from node 2 to node 9.
            RobotOM.RobotHost.AddBar(5, 2, 9, "HEA200", "S235");
            ((RobotOM.RobotBarClass)RobotOM.RobotHost.AddBar(6, 1, 9, "HEA200", "S235")).SetSimpleBars(1, 5);
            // Bar 6, from node 1 to node 9, is made a super-bar of bars 1 and 5.
            ReferenceModel model = new ReferenceModel();
            Assert.True(module.LoadRefModel(ref model, new Progress(), EnumSynchAppType.BIM));

            // The count stays at the sample's four members, and member 0 reaches 7 m, so bars 1
            // and 5 are read once, through the super-bar.
            Assert.Equal(4, model.SizeFamInst());
            Assert.Equal(7.0, Member<RefColumn>(model, 0).topLevel.Offset, 3);
        }

        [Fact]
        public void AnalysisProgramModelIsWrittenIntoTheBimHost()
        {
            // The source is the frame sample and the target is an empty ModelFile, so every
            // element the BIM host ends with came from the analysis program. A return of 0 is
            // expected.
            Assert.Equal(0, SyncHost.Update("robot", Sample("sync-frame.model"), "revit", new ModelFile(), typeof(REX.ModelSynch.Rvt.SynchronizationModule)));

            List<FamilyInstance> columns = SyncHost.BimDocument.AllElements.OfType<FamilyInstance>().ToList();
            // All four columns are created, and their symbol names come from the two section
            // types.
            Assert.Equal(new[] { "HEA 200", "HEA 200", "HEB 200", "HEB 200" }, columns.Select(c => c.Symbol.Name));
            // Host coordinates are in feet, so the 6 m column lies at 6 / 0.3048, about 19.685.
            Assert.Equal(6.0 / 0.3048, columns.Max(c => ((LocationPoint)c.Location).Point.X), 3);
            // each column on the level made for it, 3.5 m high
            Level level = SyncHost.BimDocument.AllElements.OfType<Level>().Single();
            Assert.All(columns, c => Assert.Equal(level.Id, c.get_Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM).AsElementId()));
            Assert.All(columns, c => Assert.Equal(3.5 / 0.3048, c.get_Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM).AsDouble(), 6));
            // and read back so by 001
            Assert.Equal(3.5, Member<RefColumn>(SyncHost.ReadBack, 3).topLevel.Offset, 6);
            Assert.Equal("HEB 200", Member<RefColumn>(SyncHost.ReadBack, 3).SectionFT.ft.TypeName);
        }

        [Fact]
        public void BimHostTakesTheAnalysisProgramsSectionAndMaterial()
        {
            // C1 at 0,0 re-sectioned to HEB200 of S355
            Assert.Equal(0, SyncHost.Update("robot", Sample("sync-frame-beam.model"), "revit", Sample("sync-steel-building.model"), typeof(REX.ModelSynch.Rvt.SynchronizationModule)));

            // After the update, the BIM host's column is read back with the section and material
            // it took.
            RefColumn column = Member<RefColumn>(SyncHost.ReadBack, 0);
            Assert.Equal("HEB 200", column.SectionFT.ft.TypeName);
            Assert.Equal("S355", column.MaterialFT.ft.TypeName);
        }

        [Fact]
        public void SteelDrawingTakesTheAnalysisProgramsColumns()
        {
            // the drawing's column at 0,0 re-sectioned, the column at 6,0 created, the beam erased
            SyncHost.Update("robot", Sample("sync-frame-beam.model"), "steel", Sample("sync-steel.model"), typeof(REX.ModelSynch.SolradexSteel.SynchronizationModule));

            // Two members remain: the re-sectioned column and the created one. The drawing's beam
            // is gone.
            Assert.Equal(2, SyncHost.ReadBack.SizeFamInst());
            Assert.Equal("HEB 200", Member<RefColumn>(SyncHost.ReadBack, 0).SectionFT.ft.TypeName);
            RefColumn created = Member<RefColumn>(SyncHost.ReadBack, 1);
            Assert.Equal(6.0, ((DataLocationPoint)created.location).Point.x, 6);
            Assert.Equal(3.5, created.topLevel.Offset, 6);
            Assert.Equal("HEA 200", created.SectionFT.ft.TypeName);
        }

        [Fact]
        public void FormworkDrawingTakesTheBimHostsColumns()
        {
            // C1 at 0,0 re-sectioned to 400x400, the column at 6,0 and the concrete beam created in the storey, C9 erased
            Assert.Equal(0, SyncHost.Update("revit", Sample("sync-building.model"), "formwork", Sample("sync-formwork-frame.model"), typeof(REX.ModelSynch.SolradexFrm.SynchronizationModule)));

            // Three members are read back: column 0, the created column 1 and the concrete beam 2.
            Assert.Equal(3, SyncHost.ReadBack.SizeFamInst());
            RefBeam beam = Member<RefBeam>(SyncHost.ReadBack, 2);
            Assert.Equal("300x500", beam.SectionFT.ft.TypeName);
            // The beam ends at x = 6 m, the x of the created column.
            Assert.Equal(6.0, beam.location.curve.LastPoint.x, 2);
            Assert.Equal("400x400", Member<RefColumn>(SyncHost.ReadBack, 0).SectionFT.ft.TypeName);
            RefColumn created = Member<RefColumn>(SyncHost.ReadBack, 1);
            Assert.Equal(6.0, ((DataLocationPoint)created.location).Point.x, 2);
            // The created column's top is the drawing's own storey, named Storey1.
            Assert.Equal("Storey1", created.topLevel.LevelRef.LevelName);
            Assert.Equal("400x400", created.SectionFT.ft.TypeName);
        }

        [Fact]
        public void FormworkDrawingTakesANewLevelAboveItsStorey()
        {
            // a level at 6 m over the drawing's storey (0 to 3 m): a storey stacked on the drawing's, the ground storey kept
            ISynchronizationModule module = new REX.ModelSynch.SolradexFrm.SynchronizationModule();
            ReferenceModel model = Load("formwork", "sync-formwork.model", module);
            // A level at 6 m, marked to be created, is added to the model read from the formwork
            // drawing.
            model.Add(new RefLevel { LevelName = "Level3", m_elevation = 6.0, Mark4Create = true });

            module.UpdateRefModel(ref model, new Progress());

            // Storeys are counted straight in the drawing database.
            List<DrawingEntity> storeys = DetailingHost.Current.Database.OfKind("STOREY");
            Assert.Equal(2, storeys.Count);
            // Both storeys have the height 300: the kept 0 to 3 m storey and the new one from 3 m
            // to the 6 m level. A 3 m step appears as 300 in the drawing's storey heights.
            Assert.Equal(300.0, System.Convert.ToDouble(storeys[0].Values["Height"]), 6);
            Assert.Equal(300.0, System.Convert.ToDouble(storeys[1].Values["Height"]), 6);
        }

        [Fact]
        public void FormworkStoreyTakesTheBimHostsLevels()
        {
            // the BIM host's levels at -3 and 3.2 m, the drawing's storey from 0 to 3 m: its planes go down and up to them
            ModelFile building = Sample("sync-building.model");
            // The elevations are given so that, times 0.3048, they round to the -3.000 and 3.200
            // the last assertion expects. For example, -9.8425 × 0.3048 ≈ -3.0000.
            building.Lines.Single(l => l.Name == "Level1").Values["elevation"] = "-9.8425";
            building.Lines.Single(l => l.Name == "Level2").Values["elevation"] = "10.4987";

            SyncHost.Update("revit", building, "formwork", Sample("sync-formwork.model"), typeof(REX.ModelSynch.SolradexFrm.SynchronizationModule));

            // The read-back elevations are rounded to three decimals, so small conversion errors
            // do not fail the comparison.
            Assert.Equal(new[] { -3.0, 3.2 }, SyncHost.ReadBack.LevelArr.Select(l => System.Math.Round(l.m_elevation, 3)));
        }

        [Fact]
        public void StackedColumnsKeepTheirStoreys()
        {
            // the analysis program's HEA200 column (listed first) on its HEB200 column at 0,0; the drawing's one column there, from
            // the ground, is the lower one (re-sectioned), the upper one is created
            ModelFile frame = Sample("sync-frame.model");
            // Pairs of node name and position. The loop writes each odd entry into the "at" value
            // of the node named by the entry before it. Node 1 goes to 0,0,3.5, node 2 to 0,0,7,
            // node 5 to 0,0,0 and node 6 to 0,0,3.5, which stacks two columns at the origin.
            string[] at = { "1", "0,0,3.5", "2", "0,0,7", "5", "0,0,0", "6", "0,0,3.5" };
            for (int i = 0; i < at.Length; i += 2)
                frame.Lines.Single(l => l.Kind == "node" && l.Name == at[i]).Values["at"] = at[i + 1];

            SyncHost.Update("robot", frame, "steel", Sample("sync-steel.model"), typeof(REX.ModelSynch.SolradexSteel.SynchronizationModule));

            // Only columns at x = 0 and y = 0 are kept, ordered by base offset, so the lower
            // column comes first.
            List<RefColumn> stack = Enumerable.Range(0, SyncHost.ReadBack.SizeFamInst()).Select(SyncHost.ReadBack.GetFamInstance).OfType<RefColumn>()
                .Where(c => ((DataLocationPoint)c.location).Point.x == 0 && ((DataLocationPoint)c.location).Point.y == 0).OrderBy(c => c.baseLevel.Offset).ToList();
            Assert.Equal(new[] { "HEB 200", "HEA 200" }, stack.Select(c => c.SectionFT.ft.TypeName));
            // The upper column starts at 3.5 m, where the lower one ends.
            Assert.Equal(3.5, stack[1].baseLevel.Offset, 6);
        }

        [Fact]
        public void FormworkBeamUnderItsPlaneKeepsItsHeight()
        {
            // a beam 20 cm under the storey's top plane (3 m), written from one formwork drawing into another: at 2.8 m, not on the plane
            ModelFile source = Sample("sync-formwork.model");
            // A formwork beam line is built from key=value pairs. Each pair is split at '=' and
            // stored in the line's Values.
            ModelFile.Line beam = new ModelFile.Line { Kind = "OBJ_BEAM", Name = "B1" };
            // The beam's level is the storey's top with an offset of -20 (centimetres, by the key
            // name), and it runs from 0,0 to 600,0. That gives a height of 3 - 0.2 = 2.8 m.
            foreach (string pair in new[] { "Storey=Storey1", "IdSsV2DataMaterialProfileObject.Id=Sect1", "IdSsV2DataMaterialObject.Id=C30", "IdSsV2DataMaterialLevel.LevelId=Top",
                "IdSsV2DataMaterialLevel.Centimeter=-20", "IdCsV2ItemChainAddEnd.eRbcxParStartPoint=0,0", "IdCsV2ItemChainAddEnd.eRbcxParLastPoint=600,0" })
                beam.Values[pair.Split('=')[0]] = pair.Split('=')[1];
            source.Lines.Add(beam);

            // The changed drawing is the source and an unchanged copy of the same sample is the
            // target, so the beam has to be created there.
            SyncHost.Update("formwork", source, "formwork", Sample("sync-formwork.model"), typeof(REX.ModelSynch.SolradexFrm.SynchronizationModule));

            // Member 1 of the read-back model is the new beam. Its first point lies at 2.8 m, not
            // on the 3 m plane.
            Assert.Equal(2.8, Member<RefBeam>(SyncHost.ReadBack, 1).location.curve.FirstPoint.z, 6);
        }

        [Fact]
        public void AnEmptyMaterialNameIsNoDatabaseMaterial()
        {
            // A default material type is asked for with an empty name.
            REXFamilyType material = new REXFamilyConverter().GetFamilyDefault(EElementType.FamilyInstance, EMaterial.Custom, ECategoryType.Material, "");

            // The empty name is passed through unchanged as the type's name.
            Assert.Equal("", material.TypeName);
        }

        [Fact]
        public void SteelDrawingProfilesAreRead()
        {
            ReferenceModel model = Load("steel", "sync-steel.model", new REX.ModelSynch.SolradexSteel.SynchronizationModule());

            // Two members are read from the steel drawing: a column at index 0 and a beam at index
            // 1.
            Assert.Equal(2, model.SizeFamInst());
            RefColumn column = Member<RefColumn>(model, 0);
            Assert.Equal(3.5, column.topLevel.Offset, 6);
            Assert.Equal("HEA 200", column.SectionFT.ft.TypeName);
            Assert.Equal("S235", column.MaterialFT.ft.TypeName);
            Assert.Equal("IPE 200", Member<RefBeam>(model, 1).SectionFT.ft.TypeName);
        }

        [Fact]
        public void SteelDrawingCurvedBeamEndsAtItsLastPoint()
        {
            // the drawing's beam bent (a bulge at its first point): it runs from 0,0,3.5 to 6,0,3.5 m
            ModelFile drawing = Sample("sync-steel.model");
            // Giving profile P2 a bulge of 0.25 makes it an arc, while its end points are not
            // changed.
            drawing.Lines.Single(l => l.Name == "P2").Values["RBCS_PRF_A_GEN.RBCS_PRF_P_BULGE"] = "0.25";
            ISynchronizationModule module = SyncHost.Attach("steel", drawing, new REX.ModelSynch.SolradexSteel.SynchronizationModule());
            ReferenceModel model = new ReferenceModel();
            Assert.True(module.LoadRefModel(ref model, new Progress(), EnumSynchAppType.BIM));

            // Both end points are checked, so an arc read with its ends swapped or misplaced fails
            // on x or z.
            SynCurve curve = Member<RefBeam>(model, 1).location.curve;
            Assert.Equal(0.0, curve.GetEndPoint(0).x, 6);
            Assert.Equal(6.0, curve.GetEndPoint(1).x, 6);
            Assert.Equal(3.5, curve.GetEndPoint(1).z, 6);
        }

        [Fact]
        public void SteelDrawingMembersAreCreatedUpdatedAndErased()
        {
            ISynchronizationModule module = new REX.ModelSynch.SolradexSteel.SynchronizationModule();
            ReferenceModel model = Load("steel", "sync-steel.model", module);
            RefColumn column = Member<RefColumn>(model, 0);
            REXFamilyConverter rex = new REXFamilyConverter();
            // The column takes an HEB 200 steel section built from its alias. The flag on the next
            // line makes the update write it.
            column.SectionFT.ft = (REXFamilyType_Section)rex.GetFamily(rex.GetEmptyFamilyOfAlias(EElementType.Column, "HEB 200", ECategoryType.Section).Description, EElementType.Column, EMaterial.Steel, ECategoryType.Section);
            column.UpdateSection = true;
            // The beam is marked to be erased from the drawing.
            Member<RefBeam>(model, 1).Mark4Delete = true;
            // a second column, 6 m along x, as the other side gives a new member
            ReferenceModel other = new ReferenceModel();
            // A second read of the same drawing gives a separate RefColumn instance. Moving it
            // leaves the first column untouched. Its own LoadRefModel result is not checked.
            module.LoadRefModel(ref other, new Progress(), EnumSynchAppType.BIM);
            RefColumn added = Member<RefColumn>(other, 0);
            ((DataLocationPoint)added.location).Point.x = 6.0;
            added.Mark4Create = true;
            // The copy, moved to x = 6 m and marked for creation, joins the model being written.
            model.Add(added);

            Assert.True(module.UpdateRefModel(ref model, new Progress()));

            // Profiles are picked out of the drawing by object name. Two remain after the beam is
            // erased and the column is added.
            List<DrawingEntity> profiles = DetailingHost.Current.Database.Entities.Where(e => e.ObjectName == "RbCSMdlProfile").ToList();
            Assert.Equal(2, profiles.Count);
            Assert.Equal("HEB 200", profiles[0].Data.Attribute("RBCS_PRF_A_SEC").Get("RBCS_PRF_P_SEC_TYPE"));
            // The created profile's origin is at 6000, the 6 m offset as the drawing stores it.
            Assert.Equal(6000.0, ((double[])profiles[1].Data.Attribute("RBCS_PRF_A_DEFINE").Get("RBCS_REP_DEFINE_P_ORIGIN"))[0], 3);
        }

        [Fact]
        public void FormworkDrawingLevelsColumnAndMaterialAreRead()
        {
            ReferenceModel model = Load("formwork", "sync-formwork.model", new REX.ModelSynch.SolradexFrm.SynchronizationModule());

            // The formwork drawing gives two levels, "Ref" and "Storey1", and Storey1 is at 3 m.
            Assert.Equal(new[] { "Ref", "Storey1" }, model.LevelArr.Select(l => l.LevelName));
            Assert.Equal(3.0, model.GetLevel(1).m_elevation, 3);
            RefColumn column = Member<RefColumn>(model, 0);
            Assert.Equal(2.0, ((DataLocationPoint)column.location).Point.y, 6);
            Assert.Equal("Storey1", column.topLevel.LevelRef.LevelName);
            // The section name comes from the drawing's own section, not from the BIM naming.
            Assert.Equal("R40x40", column.SectionFT.ft.TypeName);
            Assert.Equal("C30", column.MaterialFT.ft.TypeName);
        }

        [Fact]
        public void FormworkMetalMaterialIsNotReadAsConcrete()
        {
            // A temporary copy of the sample is written with the C30 concrete material turned into
            // a METAL material named Metal1, and every reference to it renamed.
            string path = Path.GetTempFileName();
            File.WriteAllLines(path, File.ReadAllLines(Sample("sync-formwork.model").FileName).Select(l => l.Replace("C30 type=REINFORCED_CONCRETE", "Metal1 type=METAL").Replace("Id=C30", "Id=Metal1")));
            ModelFile drawing = ModelFile.Read(path);
            // The file is deleted right after ModelFile.Read, so the test relies on Read having
            // taken in the contents.
            File.Delete(path);
            ISynchronizationModule module = new REX.ModelSynch.SolradexFrm.SynchronizationModule();
            SyncHost.Attach("formwork", drawing, module);
            ReferenceModel model = new ReferenceModel();
            Assert.True(module.LoadRefModel(ref model, new Progress(), EnumSynchAppType.BIM));

            REXFamilyType material = Member<RefColumn>(model, 0).MaterialFT.ft;
            Assert.Equal("Metal1", material.TypeName);
            // The metal material keeps its name but is classed EMaterial.Other, not concrete.
            Assert.Equal(EMaterial.Other, material.Material);
        }

        [Fact]
        public void FormworkColumnTakesANewMaterial()
        {
            ISynchronizationModule module = new REX.ModelSynch.SolradexFrm.SynchronizationModule();
            ReferenceModel model = Load("formwork", "sync-formwork.model", module);
            RefColumn column = Member<RefColumn>(model, 0);
            REXFamilyConverter rex = new REXFamilyConverter();
            // The column takes a concrete material type built from the alias "C25/30".
            // UpdateMaterial makes the update write it.
            column.MaterialFT.ft = (REXFamilyType_Material)rex.GetFamily(rex.GetEmptyFamilyOfAlias(EElementType.Material, "C25/30", ECategoryType.Material).Description, EElementType.Column, EMaterial.Concrete, ECategoryType.Material);
            column.UpdateMaterial = true;

            Assert.True(module.UpdateRefModel(ref model, new Progress()));

            DrawingDatabase db = DetailingHost.Current.Database;
            // The drawing holds one column. Its material attribute stores an entity id, which is
            // looked up in the database.
            DrawingEntity drawn = db.OfKind(Fw.eRBCX_OBJ.OBJ_COLUMN.ToString()).Single();
            object material = drawn.Data.Attribute(Fw.eRBCX_ATT.IdSsV2DataMaterialObject).Get(Fw.eRBCX_PAR.Id);
            // The material entity's text reads "C25-30", with a dash in place of the slash of the
            // alias.
            Assert.Equal("C25-30", db.Get(System.Convert.ToInt32(material)).Text);
        }

        [Fact]
        public void ReinforcementLibraryDrawsABarReadsItBackAndDistributesIt()
        {
            // A detailing host is started on a reinforcement drawing. An A500 bar of diameter "12"
            // is added to its bar norm so that the bar below can be resolved.
            DetailingHost h = DetailingHost.Start("RBCR", "reinforcement.dwg");
            h.Database.BarNorm.Records.Add(new BarNormRecord { SteelName = "A500", Diameter = 1.2, DiameterName = "12", DiameterReal = 1.2, Mass = 0.888, MaxLength = 1200 });
            // SetCad has to succeed before any bar is drawn. It binds the library to this host.
            Assert.True(RbcrSys.SetCad(h.DotCad));
            // The bar's shape is three points: from (10, 20, 0) to (190, 260, 0), then 50 up along
            // z.
            RbcrPointArray points = new RbcrPointArray();
            points.Add(new RbcrPoint(10, 20, 0));
            points.Add(new RbcrPoint(190, 260, 0));
            points.Add(new RbcrPoint(190, 260, 50));
            RbcrRnfBar bar = new RbcrRnfBar("A500", "12", points);
            Assert.True(bar.Draw());

            // The drawn bar is read back by its id alone, and all three points survive the round
            // trip.
            RbcrRnfBarData drawn = new RbcrRnfBarData(bar.Id);
            Assert.Equal(3, drawn.Points.Count);
            Assert.Equal(190.0, drawn.Points[1].X, 6);
            Assert.Equal(50.0, drawn.Points[2].Z, 6);

            RbcrPointArray line = new RbcrPointArray();
            line.Add(new RbcrPoint(0, 0, 0));
            line.Add(new RbcrPoint(0, 100, 0));
            // The distribution runs along a 100 long line on the y axis. It has one zone ending at
            // 100 with 5 bars spaced 20, and 5 × 20 = 100 matches the zone's end.
            RbcrRnfDistributionLinear distribution = new RbcrRnfDistributionLinear(bar.Id, line, new[] { new RbcrDistributionZone { End = 100, Number = 5, Space = 20 } });
            Assert.True(distribution.Draw());
            // One point per distributed bar, as the zone's Number gives.
            Assert.Equal(5, distribution.Points.Count);
        }
    }
}
