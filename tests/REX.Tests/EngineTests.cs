/*
 * Each test gets a fresh application and context from FixtureApplication.Start. The tests then
 * check the run, the licence level, the settings parsing, the data's storage through a file,
 * strings and a stack, the serialization of stored objects, and the section analysis's recognition
 * of shapes.
 */
using System.Collections.Generic;
using System.IO;
using Autodesk.REX.Common;
using REX.Common;
using REX.Common.Geometry;
using Xunit;

namespace REX.Tests
{
    // The engine: the path of a start, the licence level, and the data's storage.
    public class EngineTests
    {
        [Fact]
        public void StartWithoutDialogRunsTheExtensionAndReportsOk()
        {
            REXContext context;
            FixtureApplication app = FixtureApplication.Start(out context);
            // Show returns true after one call to OnRun and leaves Ok as the context's result.
            Assert.True(app.Show());
            Assert.Equal(1, ((FixtureExtension)app.GetExtension()).Runs);
            Assert.Equal(REXResultType.Ok, context.Extension.Result);
        }

        [Fact]
        public void LicenceSourceRefusesSoTheLevelStaysAtDemo()
        {
            REXContext context;
            FixtureApplication.Start(out context);
            // Start alone sets the level, with no call to Show.
            Assert.Equal(REXLevel.Demo, context.Engine.System.Level);
        }

        [Fact]
        public void SettingsWithAnOsRuleOfTwoSpacesLoad()
        {
            REXContext context;
            FixtureApplication.Start(out context);
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            // The os.disable value is an escaped less-than sign, two spaces and a version, and the
            // test checks that such a rule neither stops the load nor clears the context's
            // support.
            File.WriteAllText(Path.Combine(dir, "settings.xml"), "<ROXML><settings><control><context name=\"Robot\" supported=\"1\" os.disable=\"&lt;  1.0\"/></control></settings></ROXML>");
            REXExtensionBaseSettings settings = new REXExtensionBaseSettings(context);

            bool loaded = settings.LoadSettings(dir);
            // The folder is deleted before the asserts, so a failing assert leaves nothing in the
            // temp path.
            Directory.Delete(dir, true);

            Assert.True(loaded);
            Assert.True(settings.FindContext("Robot").Supported);
        }

        [Fact]
        public void DataRoundTripsThroughFileStringsAndStack()
        {
            REXContext context;
            REXExtension ext = FixtureApplication.Start(out context).GetExtension();
            FixtureData data = (FixtureData)ext.GetData();
            // GetTempFileName creates an empty file, which SaveToFile then writes into.
            string file = Path.GetTempFileName();

            data.Value = 42;
            Assert.True(ext.System.SaveToFile(file, REXSystem.DataOperationType.All));
            // Changing Value between save and load shows that the 42 read back came from the file
            // and not from memory.
            data.Value = 1;
            Assert.True(ext.System.LoadFromFile(file));
            Assert.Equal(42, data.Value);
            File.Delete(file);

            // The array starts empty and goes in by ref, so SaveToStringEx fills it and
            // LoadFromStringEx reads it back.
            string[] strings = new string[0];
            Assert.True(ext.System.SaveToStringEx(ref strings, REXSystem.DataOperationType.Data, REXExtensionData.DataMode.ModeObject));
            data.Value = 5;
            Assert.True(ext.System.LoadFromStringEx(ref strings, REXSystem.DataOperationType.Data, REXExtensionData.DataMode.ModeObject));
            Assert.Equal(42, data.Value);

            // The push keeps the state holding 42, and the pop restores it over the 99 set in
            // between.
            ext.System.DataStackPush(REXSystem.DataOperationType.All, REXExtensionData.DataMode.ModeFile);
            data.Value = 99;
            ext.System.DataStackPop(REXSystem.DataOperationType.All, REXExtensionData.DataMode.ModeFile);
            Assert.Equal(42, data.Value);
        }

        // Objects stored in the data (as a bar's shape dimensions): the program's own load back, and
        // a type the program does not store (a file's info) is refused, so none is read.
        [Fact]
        public void StoredObjectsOfTheProgramLoadAndOthersAreRefused()
        {
            BinaryWriter writer = REXSerialization.CreateBinaryWriter();
            Assert.True(REXSerialization.Serialize(writer, new REX.ContentGenerator.Families.REXRebarShapeDimensions { A = 0.3, B = 0.5 }));
            Assert.True(REXSerialization.Serialize(writer, new FileInfo("stored.txt")));
            // The cast relies on the writer's stream being a MemoryStream, and copying its bytes
            // into a new stream makes reading start at the first object.
            BinaryReader reader = new BinaryReader(new MemoryStream(((MemoryStream)writer.BaseStream).ToArray()));

            REX.ContentGenerator.Families.REXRebarShapeDimensions dimensions = Assert.IsType<REX.ContentGenerator.Families.REXRebarShapeDimensions>(REXSerialization.Deserialize(reader));
            Assert.Equal(0.5, dimensions.B);
            // The FileInfo was written with a true result, yet reading it gives null.
            Assert.Null(REXSerialization.Deserialize(reader));
        }

        // A double tee lying on its side (flange upright at the left, webs to the right) and one with
        // its flange at the bottom are double tees (lengths in m).
        [Fact]
        public void ADoubleTeeOnItsSideOrUpsideDownIsADoubleTee()
        {
            // Each array holds x,y pairs. The first has its flange at x 0 to 0.05 along y 0 to
            // 2.4, with webs from y 0.55 to 0.65 and 1.75 to 1.85 reaching x 0.6, and the second
            // is the same shape with its flange along the bottom.
            foreach (double[] c in new[] {
                new[] { 0, 0, 0.05, 0, 0.05, 0.55, 0.6, 0.55, 0.6, 0.65, 0.05, 0.65, 0.05, 1.75, 0.6, 1.75, 0.6, 1.85, 0.05, 1.85, 0.05, 2.4, 0, 2.4 },
                new[] { 0, 0, 2.4, 0, 2.4, 0.05, 1.85, 0.05, 1.85, 0.6, 1.75, 0.6, 1.75, 0.05, 0.65, 0.05, 0.65, 0.6, 0.55, 0.6, 0.55, 0.05, 0, 0.05 } })
            {
                List<REXxyz> outline = new List<REXxyz>();
                for (int i = 0; i < c.Length; i += 2)
                    outline.Add(new REXxyz(c[i], c[i + 1], 0));
                REXSectionGeometry section = new REXSectionGeometry();
                Assert.True(section.Analyse(outline, REXAnalizeType.ONLY_LINE));
                Assert.Equal(REXSectionType.TT_SECTION, section.Params.type);
            }
        }

        // A rectangle 0.3 x 0.5 m turned by 30 degrees is measured upright: its tilt is undone before
        // its width and height are taken.
        [Fact]
        public void ATiltedRectangleIsMeasuredUpright()
        {
            double c = System.Math.Cos(System.Math.PI / 6), s = System.Math.Sin(System.Math.PI / 6);
            // The sides run 0.3 along (cos 30°, sin 30°) = (0.2598, 0.15) and 0.5 along (-0.25,
            // 0.433), giving corners at (0.2598, 0.15), (0.0098, 0.583) and (-0.25, 0.433).
            List<REXxyz> outline = new List<REXxyz> { new REXxyz(0, 0, 0), new REXxyz(0.3 * c, 0.3 * s, 0),
                new REXxyz(0.3 * c - 0.5 * s, 0.3 * s + 0.5 * c, 0), new REXxyz(-0.5 * s, 0.5 * c, 0) };
            REXSectionGeometry section = new REXSectionGeometry();
            Assert.True(section.Analyse(outline, REXAnalizeType.ONLY_LINE));
            Assert.Equal(REXSectionType.RECTANGLE, section.Params.type);
            // The width and height match to six decimals, so the measured sides are the unrotated
            // 0.3 and 0.5.
            Assert.Equal(0.3, section.Params.Dimens.b, 6);
            Assert.Equal(0.5, section.Params.Dimens.h, 6);
        }
    }
}
