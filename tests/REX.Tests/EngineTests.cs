using System.IO;
using Autodesk.REX.Common;
using REX.Common;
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
            Assert.True(app.Show());
            Assert.Equal(1, ((FixtureExtension)app.GetExtension()).Runs);
            Assert.Equal(REXResultType.Ok, context.Extension.Result);
        }

        [Fact]
        public void LicenceSourceRefusesSoTheLevelStaysAtDemo()
        {
            REXContext context;
            FixtureApplication.Start(out context);
            Assert.Equal(REXLevel.Demo, context.Engine.System.Level);
        }

        [Fact]
        public void DataRoundTripsThroughFileStringsAndStack()
        {
            REXContext context;
            REXExtension ext = FixtureApplication.Start(out context).GetExtension();
            FixtureData data = (FixtureData)ext.GetData();
            string file = Path.GetTempFileName();

            data.Value = 42;
            Assert.True(ext.System.SaveToFile(file, REXSystem.DataOperationType.All));
            data.Value = 1;
            Assert.True(ext.System.LoadFromFile(file));
            Assert.Equal(42, data.Value);
            File.Delete(file);

            string[] strings = new string[0];
            Assert.True(ext.System.SaveToStringEx(ref strings, REXSystem.DataOperationType.Data, REXExtensionData.DataMode.ModeObject));
            data.Value = 5;
            Assert.True(ext.System.LoadFromStringEx(ref strings, REXSystem.DataOperationType.Data, REXExtensionData.DataMode.ModeObject));
            Assert.Equal(42, data.Value);

            ext.System.DataStackPush(REXSystem.DataOperationType.All, REXExtensionData.DataMode.ModeFile);
            data.Value = 99;
            ext.System.DataStackPop(REXSystem.DataOperationType.All, REXExtensionData.DataMode.ModeFile);
            Assert.Equal(42, data.Value);
        }
    }
}
