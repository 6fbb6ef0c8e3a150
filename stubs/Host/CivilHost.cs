// The civil-design host's part of the start: the model file's alignments, profiles and corridors read into the
// CAD host's stand-in (stubs/AutoCAD) as the active drawing; 006's bridge extension started in that host (006 has
// no product start of its own: the host's is the short one below, as BridgeTests' run in the civil-design host has it); the road part
// of each corridor's first baseline region made by the start class (006's CivilRoadBuilder) and printed by its
// stations; the drawing's objects printed after.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Civil.ApplicationServices;
using Autodesk.Civil.DatabaseServices;
using Autodesk.Civil.Land.DatabaseServices;
using Autodesk.Civil.Roadway.DatabaseServices;
using Autodesk.REX.Common;
using REX.Bridges.Common;
using REX.Bridges.Common.CivilSupport;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Extension.Civil3D;
using REX.Common;
using RoadDataModel;
using RoadDataModel.Common;
using RoadDataModel.Road;
using Alignment = Autodesk.Civil.Land.DatabaseServices.Alignment;

namespace Host
{
    public static class CivilHost
    {
        public static int Run(ModelFile model, Type start, string[] args)
        {
            Database db = Load(model);
            int result = start == null ? 1 : 0;
            if (start != null)
            {
                // the extension as the host starts it; its expiry check is in force (its message is answered OK)
                AutoOk.Arm();
                CivilBridgeApplication app = new CivilBridgeApplication();
                Console.WriteLine("extension created: " + app.Start());
                AutoOk.Disarm();
                BExtension extension = (BExtension)app.GetExtension();
                // the road part's cross-sections are read at the corridors' point codes (a new extension empties the list)
                foreach (ModelFile.Line line in model.Lines.Where(l => l.Kind == "corridor"))
                    BExtensionSettings.CrossectionCodes.Add(line["code"]);
                foreach (ObjectId corridorId in CivilApplication.ActiveDocument.CorridorCollection)
                    if (!BuildRoad(db, (Corridor)Open(db, corridorId), (CivilRoadBuilder)Activator.CreateInstance(start), extension))
                        result = 1;
            }
            foreach (DBObject obj in db.Objects)
                Console.WriteLine("object:  " + Describe(obj));
            return result;
        }

        /// <summary>The road part of the corridor's first baseline region (its profile is the ground line as well), printed at the region's stations.</summary>
        private static bool BuildRoad(Database db, Corridor corridor, CivilRoadBuilder builder, BExtension extension)
        {
            Baseline baseline = corridor.Baselines.Cast<Baseline>().First();
            BaselineRegion region = baseline.BaselineRegions.Cast<BaselineRegion>().First();
            Alignment axis = (Alignment)Open(db, baseline.AlignmentId);
            Profile profile = (Profile)Open(db, baseline.ProfileId);
            ComboItem profileItem = new ComboItem(baseline.ProfileId, profile.Name);
            ExtendedRegion extendedRegion = new ExtendedRegion(region.StartStation, region.EndStation, region.SortedStations(), extension);
            ExtendedBaseline extendedBaseline = new ExtendedBaseline(0, new ComboItem(baseline.AlignmentId, axis.Name), axis.StartingStation, axis.EndingStation,
                new ComboItem(corridor.ObjectId, corridor.Name), profileItem, new List<ComboItem> { profileItem }, new List<ExtendedRegion> { extendedRegion });
            List<UserMessage> errors = new List<UserMessage>(), warnings = new List<UserMessage>();
            RoadPart road = builder.BuildRoadObject(extension.ExtensionCivil, extendedBaseline, extendedRegion, profileItem, errors, warnings, corridor.Name);
            foreach (UserMessage message in errors)
                Console.WriteLine("error:   " + builder.Convert(message, true).Description);
            foreach (UserMessage message in warnings)
                Console.WriteLine("warning: " + builder.Convert(message, false).Description);
            Console.WriteLine("road '" + corridor.Name + "': " + (road == null ? "none" : "stations " + F(region.StartStation) + ".." + F(region.EndStation)));
            if (road == null)
                return false;
            foreach (double station in region.SortedStations())
            {
                SpaceXYZ center = road.GetRoadCenterPoint(station);
                CrossSection section = road.GetCorssSection(station);
                Console.WriteLine("station " + F(station) + ": axis " + P(center)
                    + (section != null && section.LeftPoint != null && section.RightPoint != null ? " left " + P(section.LeftPoint) + " right " + P(section.RightPoint) : ""));
            }
            return errors.Count == 0;
        }

        /// <summary>The drawing of the model file, made the active document of the CAD host and of the civil-design host.</summary>
        public static Database Load(ModelFile model)
        {
            Database db = new Database();
            Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument = new Autodesk.AutoCAD.ApplicationServices.Document(db);
            CivilApplication.ActiveDocument = new CivilDocument();
            Dictionary<string, ObjectId> named = new Dictionary<string, ObjectId>();
            Alignment alignment = null;
            foreach (ModelFile.Line line in model.Lines)
            {
                switch (line.Kind)
                {
                    case "alignment":
                        alignment = new Alignment { Name = line.Name, StartingStation = line.Number("start") };
                        named[line.Name] = db.AddDBObject(alignment);
                        break;
                    case "line":
                        alignment.Entities.Add(new AlignmentLine(Point(line.Numbers("from")), Point(line.Numbers("to"))));
                        break;
                    case "arc":
                        alignment.Entities.Add(new AlignmentArc(Point(line.Numbers("from")), Point(line.Numbers("to")), Point(line.Numbers("center")), line.Number("clockwise") != 0));
                        break;
                    case "profile":
                        Profile profile = new Profile { Name = line.Name };
                        double[] pvis = line.Numbers("pvis");
                        for (int i = 0; i + 1 < pvis.Length; i += 2)
                            profile.PVIs.Add(new ProfilePVI(pvis[i], pvis[i + 1], null));
                        named[line.Name] = alignment.AddProfile(profile);
                        break;
                    case "corridor":
                        Baseline baseline = new Baseline(named[line["alignment"]], named[line["profile"]]);
                        BaselineRegion region = new BaselineRegion(line.Number("from"), line.Number("to"));
                        AppliedAssembly assembly = new AppliedAssembly();
                        double[] left = line.Numbers("left"), right = line.Numbers("right");
                        assembly.Add(new CalculatedPoint(new Point3d(0, left[0], left[1]), line["code"]));
                        assembly.Add(new CalculatedPoint(new Point3d(0, right[0], right[1]), line["code"]));
                        foreach (double station in line.Numbers("stations"))
                        {
                            region.AddStation(station);
                            baseline.SetAppliedAssembly(station, assembly);
                        }
                        baseline.BaselineRegions.Add(region);
                        Corridor corridor = new Corridor { Name = line.Name };
                        corridor.Baselines.Add(baseline);
                        CivilApplication.ActiveDocument.CorridorCollection.Add(db.AddDBObject(corridor));
                        break;
                    default:
                        throw new FormatException("unknown kind of object: " + line.Kind);
                }
            }
            return db;
        }

        /// <summary>An object of the drawing as printed: its kind, id, name and what it holds.</summary>
        private static string Describe(DBObject obj)
        {
            string text = obj.GetType().Name + " " + obj.ObjectId;
            Alignment alignment = obj as Alignment;
            if (alignment != null)
                return text + " '" + alignment.Name + "' stations " + F(alignment.StartingStation) + ".." + F(alignment.EndingStation) + " entities " + alignment.Entities.Count + " profiles " + alignment.GetProfileIds().Count;
            Profile profile = obj as Profile;
            if (profile != null)
                return text + " '" + profile.Name + "' PVIs " + string.Join(" ", profile.PVIs.Cast<ProfilePVI>().Select(p => F(p.Station) + "/" + F(p.Elevation)));
            Corridor corridor = obj as Corridor;
            if (corridor != null)
                return text + " '" + corridor.Name + "' baselines " + corridor.Baselines.Cast<object>().Count();
            return text;
        }

        private static DBObject Open(Database db, ObjectId id)
        {
            using (Transaction transaction = db.TransactionManager.StartTransaction())
                return transaction.GetObject(id, OpenMode.ForRead);
        }

        private static Point2d Point(double[] xy)
        {
            return new Point2d(xy[0], xy[1]);
        }

        private static string F(double value)
        {
            return value.ToString("0.###", CultureInfo.InvariantCulture);
        }

        private static string P(SpaceXYZ point)
        {
            return F(point.X) + "," + F(point.Y) + "," + (point.Z.HasValue ? F(point.Z.Value) : "-");
        }
    }

    /// <summary>The start of 006's bridge extension in the civil-design host (006 has none of its own).</summary>
    public class CivilBridgeApplication : REXApplication
    {
        private CivilBridgeExtension extension;
        public override REXExtension GetExtension() { return extension ?? (extension = new CivilBridgeExtension(this)); }
        public override string GetVersion(REXVersionType version) { return "1.0"; }
        public override string GetText(string name) { return ""; }

        /// <summary>Created as the host creates it, without its screens.</summary>
        public bool Start()
        {
            REXContext context = new REXContext();
            context.Extension.Name = "CivilBridge";
            context.Control.UserInterface = false;
            context.Product.Type = REXInterfaceType.TDASBridge;
            new REXEnvironment(EngineLocator.GetEngineVersionName()).LoadEngine(ref context);
            return Create(ref context);
        }
    }

    /// <summary>006's bridge extension with its civil-design host parts and no bridge type of its own.</summary>
    public class CivilBridgeExtension : BExtension
    {
        public CivilBridgeExtension(REXApplication application) : base(application) { }

        protected override BData NewData() { return new BData(this); }

        protected override BFactory NewFactory() { return new BFactoryCivil3D(this); }

        protected override IBDataExtension NewExtension() { return new BExtensionCivil3D(this); }

        protected override BExtensionUnitsBridge NewUnitsBridge() { return new BExtensionCivilUnitsBridge(this); }

        private REX.Bridges.Common.Resources.Dialogs.BExtensionForm form;

        /// <summary>The extension's window (its run and close hide it).</summary>
        public override REXExtensionForm GetForm() { return form ?? (form = new REX.Bridges.Common.Resources.Dialogs.BExtensionForm(this)); }
    }
}
