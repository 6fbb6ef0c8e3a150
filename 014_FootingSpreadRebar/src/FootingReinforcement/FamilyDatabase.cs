/*
 * Keeps one record per bar label (a bar family, start and end hook families, the label of the bar
 * it follows and a stirrup flag) and writes them to a pipe-separated text file. Every public
 * setter, whether it takes a BarEntry or a RebarBar, goes through one of two private helpers keyed
 * by Label. Get creates a record the first time a label is seen, so any setter call adds an entry.
 * The Update methods keep the stored Previous. Close saves and then empties the records, so a Save
 * after Close overwrites the file with no lines.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

using REX.ContentGenerator.Families;

namespace FootingReinforcement
{
    /// <summary>
    /// The rebar families the footing's bars use, by bar: bar family, the two hook families and
    /// the bar the entry follows. Saved as a text file (one bar a line) under the given name in the
    /// given folder.
    /// </summary>
    internal class FamilyDatabase
    {
        /// <summary>
        /// Family fields start null and Previous starts empty; a record made only by SetHooks keeps
        /// a null Bar.
        /// </summary>
        private class Record
        {
            public REXFamilyType_RebarBarType Bar;
            public REXFamilyType_RebarHook StartHook;
            public REXFamilyType_RebarHook EndHook;
            public string Previous = "";
            public bool IsStirrup;
        }

        private readonly string name;
        private readonly string directory;
        private readonly Dictionary<string, Record> records = new Dictionary<string, Record>();

        public FamilyDatabase(string name, string directory)
            : this(name, directory, false)
        {
        }

        /// <summary>
        /// With create, the folder is made when it does not exist yet.
        /// </summary>
        public FamilyDatabase(string name, string directory, bool create)
        {
            // A null name or folder becomes empty, which Save treats as having nowhere to write.
            this.name = name ?? "";
            this.directory = directory ?? "";
            // The folder is made only when create is set and a folder is named.
            if (create && this.directory.Length > 0 && !Directory.Exists(this.directory)) Directory.CreateDirectory(this.directory);
        }

        private Record Get(string key)
        {
            Record r;
            // A null key is stored under the empty string, so null and empty labels share one
            // record.
            if (!records.TryGetValue(key ?? "", out r))
            {
                r = new Record();
                records[key ?? ""] = r;
            }
            return r;
        }

        /// <summary>
        /// Changes only the hooks; Bar, Previous and IsStirrup keep their stored values.
        /// </summary>
        private void SetHooks(string key, REXFamilyType_RebarHook start, REXFamilyType_RebarHook end)
        {
            Record r = Get(key);
            r.StartHook = start;
            r.EndHook = end;
        }

        /// <summary>
        /// Overwrites every field of the record, and a null previous becomes empty.
        /// </summary>
        private void SetBar(string key, REXFamilyType_RebarBarType bar, REXFamilyType_RebarHook start, REXFamilyType_RebarHook end, string previous, bool stirrup)
        {
            Record r = Get(key);
            r.Bar = bar;
            r.StartHook = start;
            r.EndHook = end;
            r.Previous = previous ?? "";
            r.IsStirrup = stirrup;
        }

        // bars kept by their geometry
        public void SetHooks(BarEntry entry, REXFamilyType_RebarHook start, REXFamilyType_RebarHook end) { SetHooks(entry.Label, start, end); }
        public void SetEntryHooks(BarEntry entry, REXFamilyType_RebarHook start, REXFamilyType_RebarHook end) { SetHooks(entry.Label, start, end); }
        public void CreateRebarHooks(BarEntry entry, REXFamilyType_RebarHook start, REXFamilyType_RebarHook end) { SetHooks(entry.Label, start, end); }
        public void AddBar(BarEntry entry, REXFamilyType_RebarBarType bar, REXFamilyType_RebarHook start, REXFamilyType_RebarHook end, string previous) { SetBar(entry.Label, bar, start, end, previous, false); }
        public void SetEntryFamily(BarEntry entry, REXFamilyType_RebarBarType bar, REXFamilyType_RebarHook start, REXFamilyType_RebarHook end, string previous) { SetBar(entry.Label, bar, start, end, previous, false); }
        public void CreateRebarBar(BarEntry entry, REXFamilyType_RebarBarType bar, REXFamilyType_RebarHook start, REXFamilyType_RebarHook end, string previous) { SetBar(entry.Label, bar, start, end, previous, false); }
        /// <summary>
        /// Previous is read before SetBar runs; for a new label Get creates the record first, so
        /// the kept Previous is empty. The stirrup flag is reset to false.
        /// </summary>
        public void UpdateBar(BarEntry entry, REXFamilyType_RebarBarType bar, REXFamilyType_RebarHook start, REXFamilyType_RebarHook end) { SetBar(entry.Label, bar, start, end, Get(entry.Label).Previous, false); }
        public void UpdateRebarBar(BarEntry entry, REXFamilyType_RebarBarType bar, REXFamilyType_RebarHook start, REXFamilyType_RebarHook end) { UpdateBar(entry, bar, start, end); }

        // stirrups and ties kept by their record
        public void SetStirrupHooks(RebarBar bar, REXFamilyType_RebarHook start, REXFamilyType_RebarHook end) { SetHooks(bar.Label, start, end); }
        public void SetBarHooks(RebarBar bar, REXFamilyType_RebarHook start, REXFamilyType_RebarHook end) { SetHooks(bar.Label, start, end); }
        public void CreateStirrupHooks(RebarBar bar, REXFamilyType_RebarHook start, REXFamilyType_RebarHook end) { SetHooks(bar.Label, start, end); }
        /// <summary>
        /// The stirrup flag comes from the caller; CreateStirrupBar and the UpdateStirrup methods
        /// always set it to true.
        /// </summary>
        public void AddStirrup(RebarBar bar, REXFamilyType_RebarBarType family, REXFamilyType_RebarHook start, REXFamilyType_RebarHook end, string previous, bool stirrup) { SetBar(bar.Label, family, start, end, previous, stirrup); }
        public void SetBarFamily(RebarBar bar, REXFamilyType_RebarBarType family, REXFamilyType_RebarHook start, REXFamilyType_RebarHook end, string previous, bool stirrup) { SetBar(bar.Label, family, start, end, previous, stirrup); }
        public void CreateStirrupBar(RebarBar bar, REXFamilyType_RebarBarType family, REXFamilyType_RebarHook start, REXFamilyType_RebarHook end, string previous) { SetBar(bar.Label, family, start, end, previous, true); }
        /// <summary>
        /// As with UpdateBar, the record's Previous is kept, but IsStirrup is forced to true.
        /// </summary>
        public void UpdateStirrup(RebarBar bar, REXFamilyType_RebarBarType family, REXFamilyType_RebarHook start, REXFamilyType_RebarHook end) { SetBar(bar.Label, family, start, end, Get(bar.Label).Previous, true); }
        public void UpdateStirrupBar(RebarBar bar, REXFamilyType_RebarBarType family, REXFamilyType_RebarHook start, REXFamilyType_RebarHook end) { UpdateStirrup(bar, family, start, end); }

        private static string Text(REXFamilyType family)
        {
            // A null family gives an empty field; otherwise family name F and type name T give
            // "F:T".
            return family == null ? "" : family.FamilyName + ":" + family.TypeName;
        }

        /// <summary>
        /// Writes the records (nothing when the folder does not exist).
        /// </summary>
        public void Save()
        {
            // Nothing is written, and no error is raised, when the folder is unnamed or missing or
            // when the name is empty.
            if (directory.Length == 0 || !Directory.Exists(directory) || name.Length == 0) return;
            StringBuilder text = new StringBuilder();
            // Each record becomes one line: key|bar|start hook|end hook|previous|S for a stirrup
            // or B for a bar. Lines follow the dictionary's enumeration order.
            foreach (KeyValuePair<string, Record> pair in records)
                text.AppendLine(string.Join("|", new string[] { pair.Key, Text(pair.Value.Bar), Text(pair.Value.StartHook), Text(pair.Value.EndHook), pair.Value.Previous, pair.Value.IsStirrup ? "S" : "B" }));
            // GetFileName drops any folder part of the name, so the file always lands in the given
            // folder, and any existing file is replaced.
            File.WriteAllText(Path.Combine(directory, Path.GetFileName(name)), text.ToString());
        }

        public void Close()
        {
            Save();
            // Clearing comes after Save so that the records are written first.
            records.Clear();
        }
    }
}
