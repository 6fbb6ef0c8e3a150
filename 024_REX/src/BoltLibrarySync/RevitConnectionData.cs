/*
 * Gathers bolt and bolt-class family types from the Revit content libraries and copies their
 * symbols into the steel connection calculation data. OnRegionalSettingsChanged rebuilds both
 * lists from the default libraries and records the hole and bolt content in the map. LoadDB
 * appends types from one more named library unless the map already records it. ClearDB empties one
 * list together with its map entry. SetDatabasesToData then writes the lists into the extension's
 * data arrays, or writes the steel material names when its flag is false.
 */
using System.Collections.Generic;
using System.Linq;
using REX.Common.Steel.Connections;
using REX.ContentGenerator.Families;
using REX.API.Steel;
using REX.Common.Revit.Steel.Connections;
using REX.Common;

namespace BoltLibrarySync
{
    class RevitConnectionData : REX.Common.Revit.Steel.Connections.REXRevitData
    {
        /// <summary>
        /// Filled from the HOLE category, not BOLT; each entry supplies one symbol and one diameter
        /// in SetDatabasesToData.
        /// </summary>
        public List<REXFamilyType_Bolt> bolts;
        /// <summary>
        /// Filled from the BOLT category; supplies the bolt class symbols.
        /// </summary>
        public List<REXFamilyType_BoltClass> boltClasses;

        public RevitConnectionData(REX.Common.REXExtension ext)
            : base(ext)
        {
            bolts = new List<REXFamilyType_Bolt>();
            boltClasses = new List<REXFamilyType_BoltClass>();
        }

        public override void SetDatabasesToData(bool ToFirst)
        {
            // The cast requires the owning extension to be a SteelConnectionExtension; any other
            // type throws InvalidCastException.
            ExtensionAccessor.SteelConnectionExtension ext = (ExtensionAccessor.SteelConnectionExtension)ThisExtension;
            REX.DSteelConnB2CEP.Data dat = ext.ThisData;

            if (ToFirst)
            {
                // Arrays are sized from the current list counts, so the lists must be filled by
                // OnRegionalSettingsChanged or LoadDB before this call; with empty lists the
                // arrays are empty.
                dat.Bolts.cls = new string[boltClasses.Count];
                dat.Bolts.diam = new string[bolts.Count];
                dat.Bolts.diams = new List<double>();
                int i = 0;
                foreach (REXFamilyType FamilyType in bolts)
                {
                    REXFamilyType_Bolt boltFamilyType = FamilyType as REXFamilyType_Bolt;
                    dat.Bolts.diam[i] = boltFamilyType.Parameters.Symbol;
                    dat.Bolts.diams.Add(boltFamilyType.Parameters.Diameter);
                    // Overwritten on each pass, so it ends as the library name of the last bolt
                    // type; with no bolts it keeps its earlier value.
                    dat.Bolts.DBName = boltFamilyType.Parameters.DBName;
                    i++;
                }
                i = 0;
                foreach (REXFamilyType FamilyType in boltClasses)
                {
                    REXFamilyType_BoltClass boltFamilyType = FamilyType as REXFamilyType_BoltClass;
                    dat.Bolts.cls[i] = boltFamilyType.Parameters.Symbol;
                    i++;
                }
            }
            else
            {
                // With ToFirst false only the material names are copied, and the bolt arrays keep
                // their earlier contents.
                dat.Global.availableMaterials = this.materialSteelNames.ToArray();
            }
        }

        public override bool OnRegionalSettingsChanged()
        {
            ExtensionAccessor.SteelConnectionExtension ext = (ExtensionAccessor.SteelConnectionExtension)ThisExtension;
            REX.DSteelConnB2CEP.Data dat = ext.ThisData;
            List<REXFamilyType> boltList = GetFamilyList(ECategoryType.HOLE);
            AddDb2Map(EContentType.Holes);
            AddDb2Map(EContentType.Bolt);
            List<REXFamilyType> boltClass = GetFamilyList(ECategoryType.BOLT);

            // New lists replace the old ones, so types appended earlier by LoadDB are dropped.
            bolts = new List<REXFamilyType_Bolt>();
            boltClasses = new List<REXFamilyType_BoltClass>();

            foreach (REXFamilyType FamilyType in boltList)
            {
                REXFamilyType_Bolt boltFamilyType = FamilyType as REXFamilyType_Bolt;
                bolts.Add(boltFamilyType);
            }

            foreach (REXFamilyType FamilyType in boltClass)
            {
                REXFamilyType_BoltClass boltFamilyType = FamilyType as REXFamilyType_BoltClass;
                boltClasses.Add(boltFamilyType);
            }
            return true;
        }

        public override void LoadDB(EContentType what, string DB)
        {
            // A library already recorded for this content type is skipped, so repeating a call
            // with the same DB adds no duplicates.
            if (IfDbMapContains(what, DB))
                return;

            if (what == EContentType.Holes)
            {
                List<REXFamilyType> boltList = GetFamilyList(ECategoryType.HOLE, DB);
                foreach (REXFamilyType FamilyType in boltList)
                {
                    REXFamilyType_Bolt boltFamilyType = FamilyType as REXFamilyType_Bolt;
                    bolts.Add(boltFamilyType);
                }
            }

            if (what == EContentType.Bolt)
            {
                List<REXFamilyType> boltClass = GetFamilyList(ECategoryType.BOLT, DB);
                foreach (REXFamilyType FamilyType in boltClass)
                {
                    REXFamilyType_BoltClass boltFamilyType = FamilyType as REXFamilyType_BoltClass;
                    boltClasses.Add(boltFamilyType);
                }
            }
            // The library is recorded even when the content type matched neither branch above.
            AddDb2Map(what, DB);
        }

        public override void ClearDB(EContentType what)
        {
            // Map and list are cleared together, so the record of loaded libraries stays in step
            // with the list contents.
            ClearDbMap(what);
            if (what == EContentType.Holes)
                bolts.Clear();
            if (what == EContentType.Bolt)
                boltClasses.Clear();
        }
    }
}
