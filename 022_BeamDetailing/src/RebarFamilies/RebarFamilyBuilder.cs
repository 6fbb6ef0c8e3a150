using System.Collections.Generic;
using System.Text;
using REX.ContentGenerator.Families;
using CurvedShapes;
using DetailModels;
using HookModels;

namespace RebarFamilies
{
    /// <summary>
    /// Gives the computed bars and stirrups their rebar family types: fills the hook family
    /// types from a bar's hook angles, and names each bar after its bar family type. Bars of the
    /// same family type and the same outline (segment lengths) share one name; a bar that matches
    /// the bar before it takes that bar's name. The name is the bar's identifier (Identifier),
    /// which the drawers and the design data read; TypeName holds the bar family type's name.
    /// </summary>
    internal class RebarFamilyBuilder
    {
        private readonly string templateName;
        private readonly string directory;
        private readonly Dictionary<string, string> namesByKey = new Dictionary<string, string>();
        private readonly Dictionary<string, string> keysByName = new Dictionary<string, string>();
        private readonly Dictionary<string, int> countByType = new Dictionary<string, int>();
        private readonly List<REXFamilyType> families = new List<REXFamilyType>();

        /// <summary>
        /// A builder for the families of one run (its template or steel name) kept in the folder;
        /// readWrite tells whether the family database may be written (the families are kept in
        /// GetFamilies either way).
        /// </summary>
        public RebarFamilyBuilder(string templateName, string directory)
            : this(templateName, directory, false)
        {
        }

        public RebarFamilyBuilder(string templateName, string directory, bool readWrite)
        {
            this.templateName = templateName ?? "";
            this.directory = directory ?? "";
        }

        public string GetTemplateName()
        {
            return templateName;
        }

        public string GetDirectory()
        {
            return directory;
        }

        /// <summary>
        /// The family types built so far, bar types and hook types.
        /// </summary>
        public IList<REXFamilyType> GetFamilies()
        {
            return families.AsReadOnly();
        }

        #region Hooks

        private static void FillHook(REXFamilyType_RebarHook hook, int angle, bool stirrup)
        {
            if (hook == null)
                return;
            int degrees = System.Math.Abs(angle);
            hook.Parameters.Angle = degrees >= 180 ? EHookAngles.EHA_180 : degrees >= 135 ? EHookAngles.EHA_135 : degrees >= 90 ? EHookAngles.EHA_90 : EHookAngles.EHA_0;
            hook.Parameters.Stirrup = stirrup;
            hook.FamilyName = "Rebar Hook";
            hook.TypeName = hook.Parameters.Angle == EHookAngles.EHA_0 ? "" : hook.Parameters.GetName();
        }

        /// <summary>
        /// Fills the hook family types from the stirrup's start and end hook angles (degrees).
        /// </summary>
        public void ApplyStirrupHooks(DetailInfo stirrup, REXFamilyType_RebarHook startHook, REXFamilyType_RebarHook endHook)
        {
            PlacementModels.RebarPlacement placement = stirrup.GetPlacement();
            FillHook(startHook, placement.ShapeEndHookAngle, true);
            FillHook(endHook, placement.ShapeStartHookAngle, true);
        }

        /// <summary>
        /// Fills the hook family types from the bar's start and end hook angles (degrees).
        /// </summary>
        public void ApplyBarHooks(CurvedRebarShape bar, REXFamilyType_RebarHook startHook, REXFamilyType_RebarHook endHook)
        {
            BarHookData data = bar.GetBarData();
            FillHook(startHook, data.ShapeEndHookAngle, false);
            FillHook(endHook, data.ShapeStartHookAngle, false);
        }

        #endregion

        #region Names

        private static string ShapeKey(string typeName, SortedList<string, double> segments, REXFamilyType_RebarHook startHook, REXFamilyType_RebarHook endHook)
        {
            StringBuilder key = new StringBuilder(typeName);
            foreach (KeyValuePair<string, double> s in segments)
                key.Append('|').Append(s.Key).Append('=').Append(System.Math.Round(s.Value, 6).ToString(System.Globalization.CultureInfo.InvariantCulture));
            key.Append('|').Append(startHook == null ? "" : startHook.TypeName);
            key.Append('|').Append(endHook == null ? "" : endHook.TypeName);
            return key.ToString();
        }

        /// <summary>
        /// The name of a bar of the family type and shape: the previous bar's name when that was
        /// given to the same shape, else the name the shape got before (when sharing is on), else
        /// a new one (type name - number).
        /// </summary>
        private string NameFor(REXFamilyType_RebarBarType barFamily, string key, string previousName, bool share)
        {
            string previousKey;
            if (!string.IsNullOrEmpty(previousName) && keysByName.TryGetValue(previousName, out previousKey) && previousKey == key)
                return previousName;
            string name;
            if (share && namesByKey.TryGetValue(key, out name))
                return name;
            string typeName = barFamily == null ? templateName : barFamily.TypeName;
            int count;
            countByType.TryGetValue(typeName, out count);
            count++;
            countByType[typeName] = count;
            name = typeName + "-" + count;
            namesByKey[key] = name;
            keysByName[name] = key;
            if (barFamily != null && !families.Contains(barFamily))
                families.Add(barFamily);
            return name;
        }

        private void AddHooks(REXFamilyType_RebarHook startHook, REXFamilyType_RebarHook endHook)
        {
            if (startHook != null && startHook.TypeName.Length > 0)
                families.Add(new REXFamilyType_RebarHook(startHook));
            if (endHook != null && endHook.TypeName.Length > 0)
                families.Add(new REXFamilyType_RebarHook(endHook));
        }

        /// <summary>
        /// Names a stirrup after its bar family type; with share, stirrups of one shape share a name.
        /// </summary>
        public void BuildStirrup(DetailInfo stirrup, REXFamilyType_RebarBarType barFamily, REXFamilyType_RebarHook startHook, REXFamilyType_RebarHook endHook,
            string previousName, bool share)
        {
            SortedList<string, double> segments;
            stirrup.GetSegmentLengths(out segments);
            string typeName = barFamily == null ? "" : barFamily.TypeName;
            stirrup.TypeName = typeName;
            stirrup.Identifier = NameFor(barFamily, ShapeKey(typeName, segments, startHook, endHook), previousName, share);
            AddHooks(startHook, endHook);
        }

        /// <summary>
        /// Names a link (an extra stirrup); links of one shape share a name.
        /// </summary>
        public void BuildLink(DetailInfo link, REXFamilyType_RebarBarType barFamily, REXFamilyType_RebarHook startHook, REXFamilyType_RebarHook endHook,
            string previousName)
        {
            BuildStirrup(link, barFamily, startHook, endHook, previousName, true);
        }

        /// <summary>
        /// Names a stirrup again after a family type found anew, keeping no earlier name.
        /// </summary>
        public void BuildStirrup(DetailInfo stirrup, REXFamilyType_RebarBarType barFamily, REXFamilyType_RebarHook startHook, REXFamilyType_RebarHook endHook)
        {
            BuildStirrup(stirrup, barFamily, startHook, endHook, "", true);
        }

        /// <summary>
        /// Names a longitudinal bar after its bar family type; bars of one shape share a name.
        /// </summary>
        public void BuildBar(CurvedRebarShape bar, REXFamilyType_RebarBarType barFamily, REXFamilyType_RebarHook startHook, REXFamilyType_RebarHook endHook,
            string previousName)
        {
            SortedList<string, double> segments;
            bar.GetSegmentLengths(out segments);
            string typeName = barFamily == null ? "" : barFamily.TypeName;
            bar.TypeName = typeName;
            bar.Identifier = NameFor(barFamily, ShapeKey(typeName, segments, startHook, endHook), previousName, true);
            AddHooks(startHook, endHook);
        }

        public void BuildBar(CurvedRebarShape bar, REXFamilyType_RebarBarType barFamily, REXFamilyType_RebarHook startHook, REXFamilyType_RebarHook endHook)
        {
            BuildBar(bar, barFamily, startHook, endHook, "");
        }

        #endregion

        /// <summary>
        /// Ends the run: the names given are forgotten, the family types built stay readable.
        /// </summary>
        public void Finish()
        {
            namesByKey.Clear();
            keysByName.Clear();
            countByType.Clear();
        }
    }
}
