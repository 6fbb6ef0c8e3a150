using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;

namespace RebarLengths
{
    // The bar catalog members the BIM-host handler calls that the first commit lacks: loading the
    // library's bars, the default library, keeping the selected library over a scan, the shortest
    // straight segment of a bar type and the length of a placed rebar.
    internal partial class RebarPathLengthCalculator
    {
        private string savedBarLibrary;

        /// <summary>
        /// Selects the bar library of the regional settings (the one the catalog starts with) and
        /// loads its bars.
        /// </summary>
        public bool SelectDefaultBarLibrary()
        {
            string name = "bar_PN 2002_#";
            Autodesk.REX.Common.REXCatalogue catalogue = ThisExtension.Preferences.PreferencesBase2.RegionalSettings.Catalogues.GetOne(Autodesk.REX.Common.REXCatalogues.KnownNames.REBARS);
            if (catalogue != null)
            {
                Autodesk.REX.Common.REXDatabase database = catalogue.Databases.GetSelectedByRegionOne(ThisExtension.Preferences.PreferencesBase2.RegionalSettings.Selected);
                if (database != null)
                    name = database.Name;
            }
            return SelectBarLibrary(name) && Initialize(false);
        }

        /// <summary>
        /// Reads the document's bar, hook and shape types and steel materials (recording an error
        /// when the document lacks bar or standard hook types, which the caller reads from Errors),
        /// then loads the bar and hook list of the selected bar library.
        /// </summary>
        public bool LoadBarTypes()
        {
            return CheckAll() && Initialize(false);
        }

        /// <summary>Remembers the selected bar library so that UndoWork can return to it.</summary>
        public void PrepareNewElems()
        {
            savedBarLibrary = DatabaseName;
        }

        /// <summary>
        /// Returns to the bar library remembered by PrepareNewElems; with reload the bars of the
        /// library are loaded again.
        /// </summary>
        public void UndoWork(bool reload)
        {
            if (savedBarLibrary == null)
                return;
            SelectBarLibrary(savedBarLibrary);
            savedBarLibrary = null;
            if (reload)
                Initialize(false);
        }

        /// <summary>The shortest straight segment a bar of the type can have: its bend diameter.</summary>
        public double GetMinimumSegmentLength(RebarBarType barType)
        {
            return GetBendDiameter(barType);
        }

        /// <summary>The length of the rebar as the host reports it; 0 without a rebar.</summary>
        private double MeasureRebarLength(Rebar rebar)
        {
            if (rebar == null)
                return 0;
            Parameter length = rebar.get_Parameter(BuiltInParameter.REBAR_ELEM_LENGTH);
            return length != null ? length.AsDouble() : 0;
        }
    }
}
