/*
 * FixtureApplication.Start builds a context with no user interface, loads the engine into it and
 * then creates the application, which builds a single FixtureExtension on first request. The
 * extension's OnInitialize calls OnCreate to make the FixtureData and REXResults that GetData and
 * GetResults hand out. FixtureData stores one int, so a storage round trip can be checked by that
 * one value, and Runs counts the calls to OnRun.
 */
using System.IO;
using Autodesk.REX.Common;
using REX.Common;

namespace REX.Tests
{
    // The smallest module the engine can start: an application, an extension and its data.
    public class FixtureData : REXData
    {
        public int Value = 7;
        public FixtureData(REXExtension ext) : base(ext) { }
        /// <summary>
        /// OnLoad reads back exactly the four bytes OnSave writes, in the same order, so any field
        /// added must be written and read in step.
        /// </summary>
        protected override bool OnSave(ref BinaryWriter data) { data.Write(Value); return true; }
        protected override bool OnLoad(ref BinaryReader data) { Value = data.ReadInt32(); return true; }
    }

    public class FixtureExtension : REXExtension
    {
        public int Runs;
        private FixtureData data;
        private REXResults results;
        private REXExtensionForm form;
        public FixtureExtension(REXApplication app) : base(app) { }
        public override REXData GetData() { return data; }
        public override REXResults GetResults() { return results; }
        /// <summary>
        /// The form is built on the first call only, and later calls return that same instance.
        /// </summary>
        public override REXExtensionForm GetForm() { return form ?? (form = new REXExtensionForm(this)); }
        public override void OnCreate() { data = new FixtureData(this); results = new REXResults(this); }
        /// <summary>
        /// GetData and GetResults return null until this has run OnCreate.
        /// </summary>
        public override bool OnInitialize() { base.OnInitialize(); OnCreate(); return true; }
        public override void OnRun() { Runs++; }
        public override string OnGetExtensionName(REXExtensionNameContext context) { return "Fixture"; }
    }

    public class FixtureApplication : REXApplication
    {
        private FixtureExtension extension;
        /// <summary>
        /// The extension is cached, so tests that cast it and read Runs see the instance that Show
        /// ran.
        /// </summary>
        public override REXExtension GetExtension() { return extension ?? (extension = new FixtureExtension(this)); }
        public override string GetVersion(REXVersionType version) { return "1.0"; }
        public override string GetText(string name) { return ""; }

        /// <summary>The start as a module's start makes it, without the dialog.</summary>
        public static FixtureApplication Start(out REXContext context)
        {
            FixtureApplication app = new FixtureApplication();
            context = new REXContext();
            context.Extension.Name = "Fixture";
            context.Control.UserInterface = false;
            // The engine is loaded into the context before Create receives it.
            new REXEnvironment(EngineLocator.GetEngineVersionName()).LoadEngine(ref context);
            app.Create(ref context);
            return app;
        }
    }
}
