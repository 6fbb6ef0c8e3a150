// Stand-in for the BIM host's API: Autodesk.Revit.ApplicationServices.Application, the running host:
// its open documents, the documents it keeps by path (the stand-in's "files": family and project
// documents saved with SaveAs, or put there by a model reader with StoreDocument; a family or family
// template file on disk that none was kept under is read in its plain form, see ReadFamilyFile), its
// version, the shared-parameter files (kept in memory by file name) and its events.
using System;
using System.Collections;
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Events;
using Autodesk.Revit.Collections;

namespace Autodesk.Revit.ApplicationServices
{
    public class Application
    {
        private readonly Dictionary<string, Document> m_stored = new Dictionary<string, Document>(StringComparer.OrdinalIgnoreCase);
        private readonly Dictionary<string, DefinitionFile> m_parameterFiles = new Dictionary<string, DefinitionFile>(StringComparer.OrdinalIgnoreCase);

        public Application()
        {
            Create = new Autodesk.Revit.Creation.Application();
            Documents = new DocumentSet();
            LibraryPaths = new StringStringMap();
            SharedParametersFilename = string.Empty;
            FamilyTemplatePath = string.Empty;
            VersionName = VersionNumber = VersionBuild = string.Empty; // a model reader sets what the running host reports
        }

        public Autodesk.Revit.Creation.Application Create { get; private set; }
        public DocumentSet Documents { get; private set; }
        public string VersionNumber { get; set; }
        public string VersionName { get; set; }
        public string VersionBuild { get; set; }
        public string FamilyTemplatePath { get; set; }

        /// <summary>The named library folders.</summary>
        public StringStringMap LibraryPaths { get; private set; }

        public string SharedParametersFilename { get; set; }

        public event EventHandler<FailuresProcessingEventArgs> FailuresProcessing;

        /// <summary>Keeps a document under a path: what LoadFamily and OpenDocumentFile find there.</summary>
        public void StoreDocument(string path, Document document) { m_stored[path] = document; }

        /// <summary>The document kept under a path, or null.</summary>
        public Document FindDocument(string path)
        {
            Document d;
            return path != null && m_stored.TryGetValue(path, out d) ? d : null;
        }

        public Document OpenDocumentFile(string path)
        {
            Document d = FindFamilyDocument(path) ?? FindDocument(path);
            if (d == null) throw new Autodesk.Revit.Exceptions.ArgumentException("No document at " + path + ".");
            Documents.Insert(d);
            return d;
        }

        /// <summary>A family document from a template: of the category of the template at the path; no template there, no family.</summary>
        public Document NewFamilyDocument(string templatePath)
        {
            Document template = FindFamilyDocument(templatePath);
            if (template == null) throw new Autodesk.Revit.Exceptions.ArgumentException("The family template " + templatePath + " does not exist.");
            return new Document(this, System.IO.Path.GetFileNameWithoutExtension(templatePath), true) { FamilyCategory = template.FamilyCategory };
        }

        /// <summary>
        /// The family (or family template) document kept under a path, else the one that a family file on disk
        /// holds (read and kept), else null.
        /// </summary>
        public Document FindFamilyDocument(string path)
        {
            Document d = FindDocument(path);
            if (d == null && path != null && (path.EndsWith(".rfa", StringComparison.OrdinalIgnoreCase) || path.EndsWith(".rft", StringComparison.OrdinalIgnoreCase)) && System.IO.File.Exists(path))
                StoreDocument(path, d = ReadFamilyFile(path));
            return d != null && d.IsFamilyDocument ? d : null;
        }

        /// <summary>
        /// A family file in the plain form that the stand-in reads: one item a line, '#' starts a comment;
        /// "category NAME" (a BuiltInCategory), "type NAME" (a family type) and "line X,Y,Z X,Y,Z" (a model line
        /// of the family, in feet). A line of another kind (as the title that SaveAs writes) adds nothing.
        /// </summary>
        private Document ReadFamilyFile(string path)
        {
            Document family = new Document(this, System.IO.Path.GetFileNameWithoutExtension(path), true) { PathName = path };
            SketchPlane plane = null;
            foreach (string raw in System.IO.File.ReadAllLines(path))
            {
                string[] words = raw.Split('#')[0].Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
                if (words.Length < 2) continue;
                switch (words[0])
                {
                    case "category":
                        family.FamilyCategory = (BuiltInCategory)Enum.Parse(typeof(BuiltInCategory), words[1]);
                        break;
                    case "type":
                        family.FamilyManager.NewType(words[1]);
                        break;
                    case "line":
                        if (plane == null) plane = family.FamilyCreate.NewSketchPlane(new Plane(XYZ.BasisZ, XYZ.Zero));
                        CurveArray curves = new CurveArray();
                        curves.Append(new Line(Point(words[1]), Point(words[2]), true));
                        family.FamilyCreate.NewModelCurveArray(curves, plane);
                        break;
                }
            }
            Documents.Erase(family); // read, not opened
            return family;
        }

        private static XYZ Point(string text)
        {
            string[] xyz = text.Split(',');
            return new XYZ(double.Parse(xyz[0], System.Globalization.CultureInfo.InvariantCulture), double.Parse(xyz[1], System.Globalization.CultureInfo.InvariantCulture), double.Parse(xyz[2], System.Globalization.CultureInfo.InvariantCulture));
        }

        public Document NewProjectDocument(string templatePath)
        {
            return new Document(this, System.IO.Path.GetFileNameWithoutExtension(templatePath), false);
        }

        /// <summary>The shared-parameter file named by SharedParametersFilename (what the file on disk holds), or null where no name is set.</summary>
        public DefinitionFile OpenSharedParameterFile()
        {
            if (string.IsNullOrEmpty(SharedParametersFilename)) return null;
            DefinitionFile file;
            if (!m_parameterFiles.TryGetValue(SharedParametersFilename, out file))
            {
                file = new DefinitionFile(SharedParametersFilename);
                if (System.IO.File.Exists(SharedParametersFilename)) file.Read();
                m_parameterFiles[SharedParametersFilename] = file;
            }
            return file;
        }

        /// <summary>Raises FailuresProcessing for a document (what the host does at the end of a transaction).</summary>
        public void RaiseFailuresProcessing(FailuresProcessingEventArgs e)
        {
            EventHandler<FailuresProcessingEventArgs> handler = FailuresProcessing;
            if (handler != null) handler(this, e);
        }
    }
}

namespace Autodesk.Revit.DB
{
    public class DocumentSet : IEnumerable
    {
        private readonly List<Document> m_items = new List<Document>();

        public int Size { get { return m_items.Count; } }
        public bool IsEmpty { get { return m_items.Count == 0; } }
        public bool Insert(Document document) { if (m_items.Contains(document)) return false; m_items.Add(document); return true; }
        public bool Erase(Document document) { return m_items.Remove(document); }
        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
    }
}

namespace Autodesk.Revit.Collections
{
    /// <summary>A map of strings to strings (journal data, library paths).</summary>
    public class StringStringMap : IEnumerable
    {
        private readonly SortedDictionary<string, string> m_items = new SortedDictionary<string, string>();

        public int Size { get { return m_items.Count; } }
        public bool IsEmpty { get { return m_items.Count == 0; } }
        public bool Contains(string key) { return m_items.ContainsKey(key); }
        public bool Insert(string key, string value) { if (m_items.ContainsKey(key)) return false; m_items[key] = value; return true; }
        public bool Erase(string key) { return m_items.Remove(key); }

        public string this[string key]
        {
            get { string v; return m_items.TryGetValue(key, out v) ? v : null; }
            set { m_items[key] = value; }
        }
        public StringStringMapIterator ForwardIterator() { return new StringStringMapIterator(m_items); }
        public IEnumerator GetEnumerator() { return m_items.Values.GetEnumerator(); }
    }

    public class StringStringMapIterator : IEnumerator
    {
        private readonly List<KeyValuePair<string, string>> m_items;
        private int m_index = -1;

        internal StringStringMapIterator(IDictionary<string, string> items) { m_items = new List<KeyValuePair<string, string>>(items); }

        public string Key { get { return m_items[m_index].Key; } }
        public object Current { get { return m_items[m_index].Value; } }
        public bool MoveNext() { return ++m_index < m_items.Count; }
        public void Reset() { m_index = -1; }
    }
}
