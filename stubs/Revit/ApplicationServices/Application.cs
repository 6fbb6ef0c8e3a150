// Stand-in for the BIM host's API: Autodesk.Revit.ApplicationServices.Application, the running host:
// its open documents, the documents it keeps by path (the stand-in's "files": family and project
// documents saved with SaveAs, or put there by a model reader with StoreDocument), its version, the
// shared-parameter files (kept in memory by file name) and its events.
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
            Document d = FindDocument(path);
            // a family file on disk that no document was kept under (a copy of a family template): an empty family
            if (d == null && path != null && path.EndsWith(".rfa", StringComparison.OrdinalIgnoreCase) && System.IO.File.Exists(path))
                StoreDocument(path, d = NewFamilyDocument(path));
            if (d == null) throw new Autodesk.Revit.Exceptions.ArgumentException("No document at " + path + ".");
            Documents.Insert(d);
            return d;
        }

        /// <summary>A family document from a template: of the category of the template kept under the path, if one is.</summary>
        public Document NewFamilyDocument(string templatePath)
        {
            Document template = FindDocument(templatePath);
            return new Document(this, System.IO.Path.GetFileNameWithoutExtension(templatePath), true) { FamilyCategory = template == null ? null : template.FamilyCategory };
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
