using System.Collections.Generic;
using System.Collections.ObjectModel;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using BarItems;
using BarTypes;
using RebarHooks;
using RebarMaterials;

namespace ReinforcementSources
{
    /// <summary>
    /// The bar and hook types of the BIM host document and the bar and hook lists built from
    /// them: a bar item per bar type (named and keyed by the type name, with one material layer
    /// of the bar diameter) and a hook item per hook type after the empty "none" entry (its
    /// angle, and its straight length in bar diameters as stored with the bar types). Lists are
    /// read once and kept until ClearAll.
    /// </summary>
    internal partial class BarTypeLookup : ProgramSources.ProgramSource, SourceAdapters.IOperationGuard
    {
        /// <summary>
        /// Raised for each bar the generation creates in the host.
        /// </summary>
        public delegate void RebarProcessedHandler(Rebar rebar);

        public event RebarProcessedHandler RebarProcessed;

        private readonly REX.Common.REXExtension extension;
        private List<RebarBarType> barTypes;
        private List<RebarHookType> hookTypes;
        private List<BarItem> barItems;
        private List<HookItem> hookItems;
        private readonly List<BeamReinforcement.ErrorItem> errors = new List<BeamReinforcement.ErrorItem>();
        private HostSets.BeamSourceService source;
        private bool progressOnly;

        public BarTypeLookup(REX.Common.REXExtension extension)
        {
            this.extension = extension;
        }

        public void AttachSelection(HostSets.BeamSourceService selection)
        {
            source = selection;
        }

        /// <summary>
        /// With progress only, the generation reports its bars through RebarProcessed and the
        /// progress window, and shows no other messages.
        /// </summary>
        public void ShowProgressOnly(bool value)
        {
            progressOnly = value;
        }

        /// <summary>
        /// Forgets the types and lists read from the document and the errors found, so the next
        /// call reads them again.
        /// </summary>
        public void ClearAll()
        {
            barTypes = null;
            hookTypes = null;
            barItems = null;
            hookItems = null;
            errors.Clear();
        }

        public List<BeamReinforcement.ErrorItem> GetErrors()
        {
            return errors;
        }

        public List<BeamReinforcement.ErrorItem> GetFailedItems()
        {
            return errors;
        }

        public ReadOnlyCollection<RebarBarType> GetRebarBarTypes()
        {
            if (barTypes == null)
                barTypes = Collect<RebarBarType>();
            return barTypes.AsReadOnly();
        }

        public ReadOnlyCollection<RebarHookType> GetRebarHookTypes()
        {
            if (hookTypes == null)
                hookTypes = Collect<RebarHookType>();
            return hookTypes.AsReadOnly();
        }

        public double GetBarDiameter(RebarBarType barType)
        {
            return barType == null ? 0.0 : barType.BarDiameter * MetresPerFoot;
        }

        /// <summary>
        /// The key of a bar type in the bar lists: its name.
        /// </summary>
        public string GetBarKey(RebarBarType barType)
        {
            return barType == null ? "" : barType.Name;
        }

        /// <summary>
        /// The bend angle of a hook type in radians; 0 for no hook.
        /// </summary>
        public double GetHookAngle(RebarHookType hookType)
        {
            return hookType == null ? 0.0 : hookType.HookAngle;
        }

        /// <summary>
        /// The straight length of the hook on a bar of this type, as stored with the bar type.
        /// </summary>
        public double GetHookLengthOnBarType(RebarBarType barType, RebarHookType hookType)
        {
            if (barType == null || hookType == null)
                return 0.0;
            return barType.GetHookLength(hookType.Id) * MetresPerFoot;
        }

        /// <summary>
        /// The straight length of the hook on a bar of this size: the hook's length in bar
        /// diameters times the bar diameter.
        /// </summary>
        public double GetHookLengthOnBar(BarItem bar, HookItem hook)
        {
            if (bar == null || hook == null)
                return 0.0;
            return hook.GetLengthFactor() * bar.GetDiameter();
        }

        /// <summary>
        /// The hook's straight length in bar diameters, taken from the first bar type that stores
        /// a length for it; 0 when none does.
        /// </summary>
        public double GetHookLengthFactor(RebarHookType hookType)
        {
            if (hookType == null)
                return 0.0;
            foreach (RebarBarType barType in GetRebarBarTypes())
            {
                double length = barType.GetHookLength(hookType.Id);
                if (barType.BarDiameter > 0.0 && length > 0.0)
                    return length / barType.BarDiameter;
            }
            return 0.0;
        }

        public double GetHookLength(RebarHookType hookType)
        {
            return GetHookLengthFactor(hookType);
        }

        /// <summary>
        /// The style of the bars a hook type serves; without a hook the standard style.
        /// </summary>
        public RebarStyle GetStyle(RebarHookType hookType)
        {
            return hookType == null ? RebarStyle.Standard : hookType.Style;
        }

        public RebarStyle GetRebarStyle(RebarHookType hookType)
        {
            return GetStyle(hookType);
        }

        /// <summary>
        /// The host bar type of a bar item (the type whose name is the item's key), or null.
        /// </summary>
        public RebarBarType GetBarType(BarItem bar)
        {
            if (bar == null)
                return null;
            foreach (RebarBarType barType in GetRebarBarTypes())
            {
                if (barType.Name == bar.GetKey())
                    return barType;
            }
            return null;
        }

        public RebarBarType FindBarType(BarItem bar)
        {
            return GetBarType(bar);
        }

        public RebarBarType GetRevitBarType(BarItem bar)
        {
            return GetBarType(bar);
        }

        /// <summary>
        /// The host hook type of a hook item (the type whose name is the item's name), or null for
        /// the empty hook or when there is none. The style is the one a hook type made for the
        /// item would get (as the column module's lookup takes it); a found type keeps its own,
        /// which the bar's style then follows.
        /// </summary>
        public RebarHookType GetHookType(HookItem hook, RebarStyle style)
        {
            if (hook == null)
                return null;
            foreach (RebarHookType hookType in GetRebarHookTypes())
            {
                if (hookType.Name == hook.GetName())
                    return hookType;
            }
            return null;
        }

        public RebarHookType FindHookType(HookItem hook, RebarStyle style)
        {
            return GetHookType(hook, style);
        }

        public RebarHookType Revit_FindRebarHookType(HookItem hook, RebarStyle style)
        {
            return GetHookType(hook, style);
        }

        public RebarHookType FindHook(HookItem hook, RebarStyle style)
        {
            return GetHookType(hook, style);
        }

        /// <summary>
        /// A bar item per host bar type: named and keyed by the type name, with one material
        /// layer whose diameters are the bar diameter.
        /// </summary>
        public ReadOnlyCollection<BarItem> GetStoredBars()
        {
            if (barItems == null)
            {
                barItems = new List<BarItem>();
                foreach (RebarBarType barType in GetRebarBarTypes())
                {
                    double diameter = GetBarDiameter(barType);
                    MaterialItem material = new MaterialItem(diameter, diameter, diameter, new BarTypeEntry());
                    barItems.Add(new BarItem(barType.Name, GetBarKey(barType), material));
                }
            }
            return barItems.AsReadOnly();
        }

        public ReadOnlyCollection<BarItem> GetBarItems()
        {
            return GetStoredBars();
        }

        /// <summary>
        /// The empty "none" hook followed by a hook item per host hook type.
        /// </summary>
        public ReadOnlyCollection<HookItem> GetStoredHooks()
        {
            if (hookItems == null)
            {
                hookItems = new List<HookItem>();
                hookItems.Add(new HookItem(REX.DReinfBeam.Resources.Strings.Texts.ComboNull(), 0.0, 0.0));
                foreach (RebarHookType hookType in GetRebarHookTypes())
                    hookItems.Add(new HookItem(hookType.Name, GetHookAngle(hookType), GetHookLengthFactor(hookType)));
            }
            return hookItems.AsReadOnly();
        }

        public ReadOnlyCollection<HookItem> GetHookItems()
        {
            return GetStoredHooks();
        }

        private List<T> Collect<T>() where T : Element
        {
            List<T> result = new List<T>();
            Document document = extension.Revit.CommandData().Application.ActiveUIDocument.Document;
            foreach (Element element in new FilteredElementCollector(document).OfClass(typeof(T)))
            {
                T item = element as T;
                if (item != null)
                    result.Add(item);
            }
            return result;
        }
    }
}
