// The bridge libraries' start (006 and 019 have no product of their own): the host plays the bridge product that
// would use them, its application, extension and bridge below (two abutments, a pier, the bearings of each
// support, a deck, a roadway and a barrier on either side), on the road of a LandXML file read by 019's parser.
// Jobs: road (the road part printed at stations), bridge (its elements and their validation), revit (in the BIM
// host's stand-in: 006's factory creates the road and the bridge from the families that ship with the project,
// 006's data is stored on the instances and read back by a second start), window (the tool's own window under
// Xvfb, its element tabs, the road viewer and the more-parameters window, answered OK by AutoOk).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Autodesk.REX.Common;
using REX.Bridges.Common;
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Bridge.Interfaces;
using REX.Bridges.Common.Collections;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Utilities;
using REX.Common;
using RoadDataModel;
using RoadDataModel.Common;
using RoadDataModel.Road;

namespace Host
{
    public static class BridgeHost
    {
        private static readonly string[] Jobs = { "road", "bridge", "revit", "window" };

        /// <summary>Host bridge LANDXML-FILE road|bridge|revit|window</summary>
        public static int Start(string[] args)
        {
            string job = args.Length > 2 ? args[2].ToLowerInvariant() : "road";
            if (!Jobs.Contains(job))
            {
                Console.WriteLine("unknown job: " + job + " (" + string.Join("|", Jobs) + ")");
                return 2;
            }
            BridgeExtension.RoadFile = Path.GetFullPath(args[1]);
            switch (job)
            {
                case "road": return PrintRoad();
                case "bridge": return PrintBridge();
                case "revit": return RunRevit();
                default: return OpenWindow();
            }
        }

        /// <summary>The LandXML file read, its first alignment made the road part, validated (019's services, as a road tool calls them).</summary>
        public static RoadPart ReadRoad(REXExtension extension, string file, out LandXMLProject project, List<UserMessage> errors)
        {
            LandXMLParser parser = new LandXMLParser(extension);
            project = new LandXMLProject();
            bool read = parser.LoadRoadFromXML(file, ref project, new List<string> { "ETW" });
            errors.AddRange(parser.Errors);
            if (!read)
                return null;
            List<UserMessage> warnings = new List<UserMessage>();
            project.ValidateProject(errors, warnings);
            Alignment axis = project.Roads[0].Alignments[0];
            List<TrimDescriptor> trims = new List<TrimDescriptor> { new TrimDescriptor(0, 0, axis.GetDefaultStart(), axis.GetDefaultEnd(), null) };
            project.ValidateAlignmentParts(trims, errors, warnings, new List<AlignmentPart>());
            project.GenerateAlignmentParts(trims, errors, warnings);
            AlignmentPart part = project.SelectedAlignmentParts[0];
            part.DefineVerticalProfile(0, 0);
            part.VerticalGroupIndex = 0;
            part.VerticalProfileIndex = 0;
            part.TopologyGroupIndex = 0;
            part.TopologyProfileIndex = -1;
            return project.GenerateRoads(errors, warnings) ? project.SelectedRoadParts[0] : null;
        }

        /// <summary>The road part at every 20 m and at its end: the axis point and the cross-section's edges.</summary>
        private static int PrintRoad()
        {
            BridgeExtension extension = BridgeApplication.Start(REXInterfaceType.Common);
            if (extension == null)
                return 1;
            RoadPart road = extension.Road;
            LandXMLProject project;
            List<UserMessage> errors = new List<UserMessage>();
            ReadRoad(extension, BridgeExtension.RoadFile, out project, errors);
            foreach (UserMessage message in errors)
                Console.WriteLine("error:   " + string.Format(message.Message, message.Parameters.Select(p => ((MessageParam)p).Value).ToArray()));
            Alignment axis = project.Roads[0].Alignments[0];
            Console.WriteLine("road '" + project.Roads[0].Name + "' alignment '" + axis.Name + "': " + string.Join(", ", axis.HorizontalProfile.Select(e => e.GetType().Name))
                + "; stations " + F(road.Start) + ".." + F(road.End));
            List<double> stations = new List<double>();
            for (double station = road.Start; station < road.End; station += 20)
                stations.Add(station);
            stations.Add(road.End);
            foreach (double station in stations)
            {
                CrossSection section = road.GetCorssSection(station);
                Console.WriteLine("station " + F(station) + ": axis " + P(road.GetRoadCenterPoint(station))
                    + (section != null && section.LeftPoint != null && section.RightPoint != null ? " left " + P(section.LeftPoint) + " right " + P(section.RightPoint) : ""));
            }
            return errors.Count == 0 ? 0 : 1;
        }

        /// <summary>The bridge on the road: its elements, calculated, and BElementValidator2's result over them.</summary>
        private static int PrintBridge()
        {
            BridgeExtension extension = BridgeApplication.Start(REXInterfaceType.Common);
            if (extension == null)
                return 1;
            SampleBridge bridge = (SampleBridge)extension.Bridge;
            bridge.CalculateBridge();
            PrintElements(bridge);
            bool valid = bridge.ValidateBridge();
            Console.WriteLine("validation: " + (valid ? "passed" : "failed"));
            foreach (var message in bridge.ElementMessages.Messages)
                Console.WriteLine("  " + message.Element.Name + ": " + message.Message);
            return valid ? 0 : 1;
        }

        private static void PrintElements(SampleBridge bridge, bool bearings = true)
        {
            Console.WriteLine("bridge '" + bridge.BridgeTypeName + "': stations " + F(bridge.StartStation) + ".." + F(bridge.EndStation));
            foreach (BElement element in bridge.GetElements())
                Console.WriteLine(element.GetType().Name + " '" + element.Name + "'" + (element is BSupport ? " station " + F(element.Station) + " at " + X(element.Location) : "")
                    + (element.Revit != null ? " family '" + element.Revit.FamilyName + "'" : "") + (element.RevitId > 0 ? " id " + element.RevitId : ""));
            foreach (BSupportWithBearings support in bridge.GetSupports().Where(s => bearings))
                foreach (BBearingSet set in support.GetBearings().GetBearingSets())
                    foreach (BBearing bearing in set.GetBearings())
                        Console.WriteLine("BBearing of '" + support.Name + "' at " + X(bearing.Location) + (bearing.RevitId > 0 ? " id " + bearing.RevitId : ""));
        }

        /// <summary>
        /// In the BIM host with an empty project: the road created by 006's factory, the tool started with its window and run (OK on it),
        /// the project's instances printed; then the tool started again on the model, its road and bridge read
        /// back from the data stored on the road's instance, and the data of the deck's instance read back.
        /// </summary>
        private static int RunRevit()
        {
            Autodesk.Revit.UI.UIApplication ui = NewProject();
            Autodesk.Revit.DB.Document project = ui.ActiveUIDocument.Document;
            Autodesk.Revit.DB.Transaction command = new Autodesk.Revit.DB.Transaction(project, "Bridge");
            command.Start();
            BridgeApplication app;
            BridgeExtension extension = BridgeApplication.Start(REXInterfaceType.Revit, out app, ui, true, true);
            if (extension == null)
                return 1;
            Console.WriteLine("road created: " + extension.Factory.Create(extension.Road));
            AutoOk.Arm();
            bool run = app.Show();
            AutoOk.Disarm();
            Console.WriteLine("run: " + run);
            foreach (REXError error in ((Autodesk.REX.Core.REXEngineErrors)extension.System.Errors).Items)
                Console.WriteLine("error:   " + error.Level + " " + error.Name + ": " + error.Message);
            command.Commit();
            SampleBridge bridge = (SampleBridge)extension.Bridge;
            PrintElements(bridge);
            foreach (Autodesk.Revit.DB.FamilyInstance instance in project.AllElements.OfType<Autodesk.Revit.DB.FamilyInstance>())
            {
                Autodesk.Revit.DB.LocationPoint point = instance.Location as Autodesk.Revit.DB.LocationPoint;
                Console.WriteLine("FamilyInstance " + instance.Id + " family '" + instance.Symbol.Family.Name + "' type '" + instance.Symbol.Name + "'"
                    + (point != null ? " at " + F(point.Point.X) + "," + F(point.Point.Y) + "," + F(point.Point.Z) + " rotation " + F(point.Rotation) : ""));
            }

            BridgeApplication again;
            AutoOk.Arm();
            BridgeExtension reopened = BridgeApplication.Start(REXInterfaceType.Revit, out again, ui, false);
            AutoOk.Disarm();
            SampleBridge readBack = reopened.Bridge as SampleBridge;
            Console.WriteLine("read back from the road's instance " + (reopened.ExtensionRevit.Data.Road == null ? "none" : reopened.ExtensionRevit.Data.Road.Id.ToString())
                + ": road stations " + (reopened.Road == null ? "none" : F(reopened.Road.Start) + ".." + F(reopened.Road.End)));
            if (readBack == null)
                return 1;
            PrintElements(readBack, false);
            Console.WriteLine("element ids read back: " + string.Join(",", readBack.RevitIds));
            reopened.ExtensionRevit.Data.Host = project.AllElements.OfType<Autodesk.Revit.DB.FamilyInstance>().First(i => i.Id.IntegerValue == bridge.Decks[0].RevitId);
            reopened.Data.RoadHostId = "";
            bool read = reopened.ExtensionRevit.Data.Deserialize(BDataSerializationType.BridgeElements);
            Console.WriteLine("read back from the deck's instance " + bridge.Decks[0].RevitId + ": " + read + ", road instance " + reopened.Data.RoadHostId);
            return run && read ? 0 : 1;
        }

        /// <summary>The BIM host with an empty project open.</summary>
        private static Autodesk.Revit.UI.UIApplication NewProject()
        {
            Autodesk.Revit.ApplicationServices.Application host = new Autodesk.Revit.ApplicationServices.Application { VersionBuild = "20110309_2315" };
            Autodesk.Revit.DB.Document project = new Autodesk.Revit.DB.Document(host, "Project", false);
            return new Autodesk.Revit.UI.UIApplication(host) { ActiveUIDocument = new Autodesk.Revit.UI.UIDocument(project) };
        }

        /// <summary>
        /// The tool's own window in the BIM host with the bridge loaded: its controls printed, the more-parameters
        /// window of the pier (its family and type) opened and answered OK, the tool's window answered OK.
        /// </summary>
        private static int OpenWindow()
        {
            Autodesk.Revit.UI.UIApplication ui = NewProject();
            Autodesk.Revit.DB.Transaction command = new Autodesk.Revit.DB.Transaction(ui.ActiveUIDocument.Document, "Bridge");
            command.Start();
            BridgeApplication app;
            BridgeExtension extension = BridgeApplication.Start(REXInterfaceType.Revit, out app, ui, true, true);
            if (extension == null)
                return 1;
            Console.WriteLine("road created: " + extension.Factory.Create(extension.Road));
            Form window = extension.GetForm();
            window.Size = new Size(1000, 800);
            BPier pier = ((SampleBridge)extension.Bridge).Piers[0];
            // the user opens the pier's more parameters (read, closed), then reads the tool's window and presses OK
            AutoOk.Answer = delegate(Form form)
            {
                Console.WriteLine("window '" + form.GetType().Name + "' '" + form.Text + "':");
                PrintControls(form, "  ");
                // the other pages of the tool (its toolbox): the element tabs
                if (form == window)
                {
                    BExtensionControlsBridge pages = extension.ControlsBridge;
                    foreach (Control page in new[] { pages.DecksControl, pages.RoadwaysControl, pages.BarriersControl, pages.AbutmentsControl, pages.PiersControl, pages.BearingsControl })
                        PrintControl(page, "page ");
                }
                if (form is REX.Bridges.Common.Resources.Dialogs.Bridge.BMoreParametersForm)
                {
                    Console.WriteLine("closed");
                    form.Close();
                }
            };
            AutoOk.Arm();
            Console.WriteLine("more parameters of '" + pier.Name + "': " + extension.ControlsBridge.ShowMoreParametersForm(pier));
            bool shown = app.Show();
            AutoOk.Disarm();
            AutoOk.Answer = null;
            command.Commit();
            Console.WriteLine("result: " + shown);
            return shown ? 0 : 1;
        }

        private static void PrintControls(Control parent, string indent)
        {
            foreach (Control control in parent.Controls)
                PrintControl(control, indent);
        }

        /// <summary>A control of 006 (or a tab) with what it holds; an element tab with the number of its elements.</summary>
        private static void PrintControl(Control control, string indent)
        {
            bool own = control.GetType().Namespace != null && control.GetType().Namespace.StartsWith("REX.Bridges");
            if (own || control is TabControl || control is TabPage)
            {
                System.Collections.ICollection elements = control is REX.Bridges.Common.Resources.Dialogs.Bridge.IBElementsControl
                    ? control.GetType().GetProperty("Elements").GetValue(control, null) as System.Collections.ICollection : null;
                Console.WriteLine(indent + control.GetType().Name + (control.Text.Length > 0 ? " '" + control.Text + "'" : "") + (elements != null ? " elements " + elements.Count : ""));
            }
            PrintControls(control, own ? "  " + indent.Replace("page ", "") : indent);
        }

        private static string F(double value)
        {
            return value.ToString("0.###", CultureInfo.InvariantCulture);
        }

        private static string P(SpaceXYZ point)
        {
            return F(point.X) + "," + F(point.Y) + "," + (point.Z.HasValue ? F(point.Z.Value) : "-");
        }

        private static string X(BXyz point)
        {
            return F(point.X) + "," + F(point.Y) + "," + F(point.Z);
        }
    }

    /// <summary>The start of the bridge product: its application.</summary>
    public class BridgeApplication : REXApplication
    {
        private BridgeExtension extension;
        public override REXExtension GetExtension() { return extension ?? (extension = new BridgeExtension(this)); }
        public override string GetVersion(REXVersionType version) { return "1.0"; }
        public override string GetText(string name) { return ""; }

        public static BridgeExtension Start(REXInterfaceType product, bool created = true)
        {
            BridgeApplication app;
            return Start(product, out app, null, created);
        }

        /// <summary>
        /// Started as a host starts it; in the BIM host with the command data of the host's UI application; with its window or without.
        /// An extension that is to be created and is not (no road): the error box answered, the parser's errors printed, null.
        /// </summary>
        public static BridgeExtension Start(REXInterfaceType product, out BridgeApplication app, Autodesk.Revit.UI.UIApplication ui, bool created = true, bool userInterface = false)
        {
            app = new BridgeApplication();
            REXContext context = new REXContext();
            context.Extension.Name = "Bridge";
            context.Control.UserInterface = userInterface;
            context.Product.Type = product;
            if (ui != null)
                context.Product.Objects["ExternalCommandData"] = new Autodesk.Revit.UI.ExternalCommandData(ui);
            new REXEnvironment(EngineLocator.GetEngineVersionName()).LoadEngine(ref context);
            if (created)
                AutoOk.Arm();
            bool result = app.Create(ref context);
            if (created)
                AutoOk.Disarm();
            BridgeExtension extension = (BridgeExtension)app.GetExtension();
            if (created && !result)
            {
                foreach (UserMessage message in extension.RoadErrors)
                    Console.WriteLine("error:   " + string.Format(message.Message, message.Parameters.Select(p => ((MessageParam)p).Value).ToArray()));
                return null;
            }
            return extension;
        }
    }

    /// <summary>The bridge product's extension on the road of a LandXML file; its bridge is a SampleBridge.</summary>
    public class BridgeExtension : BExtension
    {
        /// <summary>The LandXML file of the road.</summary>
        public static string RoadFile;

        /// <summary>The errors of 019's parser on the LandXML file.</summary>
        public readonly List<UserMessage> RoadErrors = new List<UserMessage>();

        public BridgeExtension(REXApplication application) : base(application) { }

        protected override BData NewData()
        {
            BData data = new BData(this);
            if (ProductType == REXInterfaceType.TDASBridge)
                return data;
            // in the BIM host the road of a model that has one is read from its road instance
            if (ProductType == REXInterfaceType.Revit && ExtensionRevit.GetAllRoadInstances().Count > 0)
                return data;
            LandXMLProject project;
            data.Road = BridgeHost.ReadRoad(this, RoadFile, out project, RoadErrors);
            return data;
        }

        protected override BFactory NewFactory()
        {
            if (ProductType == REXInterfaceType.TDASBridge)
                return new REX.Bridges.Common.Extension.Civil3D.BFactoryCivil3D(this);
            if (ProductType == REXInterfaceType.Revit)
                return new REX.Bridges.Common.Extension.Revit.BFactoryRevit(this);
            return null;
        }

        protected override IBDataExtension NewExtension()
        {
            if (ProductType == REXInterfaceType.TDASBridge)
                return new REX.Bridges.Common.Extension.Civil3D.BExtensionCivil3D(this);
            if (ProductType == REXInterfaceType.Revit)
                return new BridgeExtensionRevit(this);
            return new BExtensionCommon(this);
        }

        protected override BExtensionUnitsBridge NewUnitsBridge()
        {
            if (ProductType == REXInterfaceType.TDASBridge)
                return new REX.Bridges.Common.Extension.Civil3D.BExtensionCivilUnitsBridge(this);
            return base.NewUnitsBridge();
        }

        public override BBridge NewBridge(bool notifyParameterValueChanged) { return new SampleBridge(this, notifyParameterValueChanged); }

        private BridgeForm form;
        private REX.Bridges.Common.Resources.Dialogs.BExtensionMainControl control;

        /// <summary>The tool's window (the run hides it before the host works).</summary>
        public override REXExtensionForm GetForm() { return form ?? (form = new BridgeForm(this)); }

        /// <summary>006's main control of the tool.</summary>
        public override REXExtensionControl GetControl() { return control ?? (control = new REX.Bridges.Common.Resources.Dialogs.BExtensionMainControl(this)); }

        public override Type BridgeType { get { return typeof(SampleBridge); } }
    }

    /// <summary>The bridge product's window: 006's form with the panel the engine puts the main control in, and OK (the run).</summary>
    public class BridgeForm : REX.Bridges.Common.Resources.Dialogs.BExtensionForm
    {
        public BridgeForm(BExtension extension) : base(extension)
        {
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
            ok.Click += delegate
            {
                REXCommand command = new REXCommand(REXCommandType.OK);
                ThisExtension.Command(ref command);
            };
            Controls.Add(new Panel { Name = REXUI.NameMainPanel, Dock = DockStyle.Fill });
            Controls.Add(ok);
            AcceptButton = ok;
        }
    }

    /// <summary>The BIM-host side of the bridge product's extension.</summary>
    public class BridgeExtensionRevit : REX.Bridges.Common.Extension.Revit.BExtensionRevit
    {
        public BridgeExtensionRevit(BExtension extension) : base(extension) { }
    }

    /// <summary>The bridge of the product: two abutments at the road's ends, a pier between, a deck, a roadway and a barrier on each side.</summary>
    [Serializable]
    public class SampleBridge : BBridge, IBridgeWithAbutments, IBridgeWithPiers, IBridgeWithBearings, IBridgeWithDecks, IBridgeWithRoadways, IBridgeWithBarriers
    {
        public readonly BElements<BAbutment> Abutments = new BElements<BAbutment>(true, false, false, false);
        public readonly BElements<BPier> Piers = new BElements<BPier>(true, true, true, false);
        public readonly BElements<BBearings> Bearings = new BElements<BBearings>(true, false, false, false);
        public readonly BElements<BMassDeck> Decks = new BElements<BMassDeck>(true, false, false, false);
        public readonly BElements<BMassRoadway> Roadways = new BElements<BMassRoadway>(true, false, false, false);
        public readonly BElements<BMassBarrier> Barriers = new BElements<BMassBarrier>(true, false, false, false);

        public SampleBridge(BExtension extension, bool notifyParameterValueChanged) : base(extension, notifyParameterValueChanged)
        {
            double start = RoadWrapper.GetRoadStartStation(), end = RoadWrapper.GetRoadEndStation();
            Abutments.Add(new BAbutment(this, start + 10, BElementSide.Front, true));
            Abutments.Add(new BAbutment(this, end - 10, BElementSide.Back, true));
            Piers.Add(new BPier(this, (start + end) / 2, true));
            foreach (BSupportWithBearings support in GetSupports())
                Bearings.Add(support.GetBearings());
            Decks.Add(new BMassDeck(this));
            Roadways.Add(new BMassRoadway(this));
            BMassBarrier left = new BMassBarrier(this), right = new BMassBarrier(this);
            left.Side = BElementSide.Left;
            right.Side = BElementSide.Right;
            Barriers.Add(left);
            Barriers.Add(right);
        }

        /// <summary>Read back from the host: the elements as GetObjectData wrote them; the bearings are the supports'.</summary>
        protected SampleBridge(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            BEx.Deserialize(info, context, "Abutments", Abutments);
            BEx.Deserialize(info, context, "Piers", Piers);
            BEx.Deserialize(info, context, "Decks", Decks);
            BEx.Deserialize(info, context, "Roadways", Roadways);
            BEx.Deserialize(info, context, "Barriers", Barriers);
            foreach (BSupportWithBearings support in GetSupports())
                Bearings.Add(support.GetBearings());
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            BEx.Serialize(info, context, "Abutments", Abutments);
            BEx.Serialize(info, context, "Piers", Piers);
            BEx.Serialize(info, context, "Decks", Decks);
            BEx.Serialize(info, context, "Roadways", Roadways);
            BEx.Serialize(info, context, "Barriers", Barriers);
        }

        public override void SerializeTemplate(SerializationInfo info, StreamingContext context) { }
        public override void DeserializeTemplate(SerializationInfo info, StreamingContext context) { }

        public override IEnumerable<BElement> GetElements()
        {
            foreach (BElement e in Abutments) yield return e;
            foreach (BElement e in Piers) yield return e;
            foreach (BElement e in Decks) yield return e;
            foreach (BElement e in Roadways) yield return e;
            foreach (BElement e in Barriers) yield return e;
        }

        public override void CalculateBridge() { CalculateBridgeOld(); }
        public override Image GetElementCategoriesImage(BElement element) { return null; }
        public override double StartStation { get { return Abutments[0].Station; } }
        public override double EndStation { get { return Abutments[1].Station; } }
        public override string BridgeTypeName { get { return "Sample bridge"; } }

        BElements<BAbutment> IBridgeWithAbutments.Abutments { get { return Abutments; } }
        BElements<BPier> IBridgeWithPiers.Piers { get { return Piers; } }
        BElements<BBearings> IBridgeWithBearings.Bearings { get { return Bearings; } }
        BElements<BMassDeck> IBridgeWithDecks.Decks { get { return Decks; } }
        BElements<BMassRoadway> IBridgeWithRoadways.Roadways { get { return Roadways; } }
        BElements<BMassBarrier> IBridgeWithBarriers.Barriers { get { return Barriers; } }
        public Image GetAbutmentCategoryImage(BAbutment abutment) { return null; }
        public Image GetBarrierCategoryImage(BMassBarrier barrier) { return null; }
        public Image GetBearingsCategoryImage(BBearings bearings) { return null; }
        public Image GetDeckCategoryImage(BMassDeck deck) { return null; }
        public Image GetRoadwayCategoryImage(BMassRoadway roadway) { return null; }
        public Image GetPierCategoryImage(BPier pier) { return null; }
        public BPier AddPier() { throw new NotSupportedException(); }
        public void InsertPier(int index) { throw new NotSupportedException(); }
        public void RemovePier(int index) { Piers.RemoveAt(index); }
        public void RemovePiers(List<int> indices) { foreach (int i in indices.OrderByDescending(i => i)) Piers.RemoveAt(i); }
        public void ArrangePiers() { }
        public void ClearPiers() { Piers.Clear(); }
    }
}
