// Stand-in for the BIM host's API: Autodesk.Revit.DB.Document, an in-memory model: its elements by id,
// transactions over it and the FilteredElementCollector that walks it.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    /// <summary>
    /// Keeps a model in memory as a list of elements in the order they were added, plus a map from
    /// id to element, with ids handed out from a counter that starts at 1; AddElement, Delete and
    /// the transaction classes keep the list and the map in step. An open Transaction records what
    /// was added and deleted, so that RollBack or Dispose can take it back. A SubTransaction marks
    /// how long those records were at its Start and undoes only what came after. Collectors and
    /// filters walk the element list in order.
    /// </summary>
    public class Document
    {
        private readonly List<Autodesk.Revit.DB.Element> m_elements = new List<Autodesk.Revit.DB.Element>();
        private readonly Dictionary<int, Autodesk.Revit.DB.Element> m_byId = new Dictionary<int, Autodesk.Revit.DB.Element>();
        private int m_nextId = 1;

        public Document(Autodesk.Revit.ApplicationServices.Application application, string title, bool isFamilyDocument)
        {
            Application = application;
            Title = title;
            PathName = string.Empty;
            IsFamilyDocument = isFamilyDocument;
            Create = new Autodesk.Revit.Creation.Document(this);
            Settings = new Settings(this);
            ParameterBindings = new BindingMap();
            if (isFamilyDocument)
            {
                FamilyCreate = new Autodesk.Revit.Creation.FamilyItemFactory(this);
                FamilyManager = new FamilyManager(this);
            }
            if (application != null) application.Documents.Insert(this);
        }

        public Autodesk.Revit.ApplicationServices.Application Application { get; private set; }
        public string Title { get; set; }
        public string PathName { get; set; }
        public bool IsFamilyDocument { get; private set; }
        public Autodesk.Revit.Creation.Document Create { get; private set; }
        public Autodesk.Revit.Creation.FamilyItemFactory FamilyCreate { get; private set; }
        public FamilyManager FamilyManager { get; private set; }
        public Settings Settings { get; private set; }
        public BindingMap ParameterBindings { get; private set; }

        /// <summary>The category of the family a family document defines (what its template gives it), or null.</summary>
        public BuiltInCategory? FamilyCategory { get; set; }

        /// <summary>The transaction now open on the document, or null.</summary>
        internal Transaction OpenTransaction { get; set; }

        /// <summary>The elements of the document, in the order they were added.</summary>
        public IList<Autodesk.Revit.DB.Element> AllElements { get { return m_elements.AsReadOnly(); } }

        /// <summary>
        /// Adds an element to the document and gives it its id: the way a model reader and the creation
        /// calls put elements into the model.
        /// </summary>
        public T AddElement<T>(T element) where T : Autodesk.Revit.DB.Element
        {
            if (element.Document != null) throw new Autodesk.Revit.Exceptions.InvalidOperationException("The element is in a document already.");
            element.Document = this;
            element.Id = new ElementId(m_nextId++);
            m_elements.Add(element);
            m_byId[element.Id.IntegerValue] = element;
            if (OpenTransaction != null) OpenTransaction.Added.Add(element);
            return element;
        }

        public Autodesk.Revit.DB.Element get_Element(ElementId id)
        {
            Autodesk.Revit.DB.Element e;
            return id != null && m_byId.TryGetValue(id.IntegerValue, out e) ? e : null;
        }

        public Autodesk.Revit.DB.Element get_Element(string uniqueId)
        {
            return m_elements.FirstOrDefault(e => e.UniqueId == uniqueId);
        }

        public Autodesk.Revit.DB.Element Element(ElementId id) { return get_Element(id); }

        public Autodesk.Revit.DB.Element Element(string uniqueId) { return get_Element(uniqueId); }

        public Autodesk.Revit.DB.Element GetElement(ElementId id) { return get_Element(id); }

        /// <summary>
        /// Removes only the element itself and works without an open transaction, unlike Revit,
        /// which also deletes the elements that depend on it and throws when the document is
        /// changed outside a transaction.
        /// </summary>
        public ElementSet Delete(Autodesk.Revit.DB.Element element)
        {
            ElementSet deleted = new ElementSet();
            if (element == null || element.Document != this) return deleted;
            m_elements.Remove(element);
            m_byId.Remove(element.Id.IntegerValue);
            if (OpenTransaction != null && !OpenTransaction.Added.Remove(element)) OpenTransaction.Deleted.Add(element);
            deleted.Insert(element);
            return deleted;
        }

        public ElementSet Delete(ElementId id) { return Delete(get_Element(id)); }

        internal void Restore(Autodesk.Revit.DB.Element element)
        {
            m_elements.Add(element);
            m_byId[element.Id.IntegerValue] = element;
        }

        internal void Remove(Autodesk.Revit.DB.Element element)
        {
            m_elements.Remove(element);
            m_byId.Remove(element.Id.IntegerValue);
        }

        /// <summary>
        /// Does nothing in this stub, unlike Revit, which updates the model's geometry and
        /// parameter values after changes.
        /// </summary>
        public void Regenerate() { }

        public ElementSet Delete(ElementSet elements)
        {
            ElementSet deleted = new ElementSet();
            foreach (Autodesk.Revit.DB.Element e in elements)
                foreach (Autodesk.Revit.DB.Element d in Delete(e)) deleted.Insert(d);
            return deleted;
        }

        /// <summary>The project information element (made on first use).</summary>
        public ProjectInfo ProjectInformation
        {
            get
            {
                ProjectInfo info = m_elements.OfType<ProjectInfo>().FirstOrDefault();
                return info ?? AddElement(new ProjectInfo { Name = "Project Information" });
            }
        }

        /// <summary>The active project location (made on first use).</summary>
        public ProjectLocation ActiveProjectLocation
        {
            get
            {
                ProjectLocation location = m_elements.OfType<ProjectLocation>().FirstOrDefault();
                return location ?? AddElement(new ProjectLocation { Name = "Internal" });
            }
        }

        /// <summary>The unit system the document shows (set by the model).</summary>
        public DisplayUnit DisplayUnitSystem { get; set; }

        public ProjectUnit ProjectUnit { get { return m_projectUnit ?? (m_projectUnit = new ProjectUnit()); } }
        private ProjectUnit m_projectUnit;

        public Autodesk.Revit.DB.Structure.RebarBarTypeSet RebarBarTypes { get { return new Autodesk.Revit.DB.Structure.RebarBarTypeSet(this); } }
        public Autodesk.Revit.DB.Structure.RebarHookTypeSet RebarHookTypes { get { return new Autodesk.Revit.DB.Structure.RebarHookTypeSet(this); } }
        public Autodesk.Revit.DB.Structure.RebarShapeSet RebarShapes { get { return new Autodesk.Revit.DB.Structure.RebarShapeSet(this); } }
        public Autodesk.Revit.DB.Structure.RebarCoverTypeSet RebarCoverTypes { get { return new Autodesk.Revit.DB.Structure.RebarCoverTypeSet(this); } }

        /// <summary>
        /// Keeps the document in the application's memory under a path; the file there holds only the
        /// document's title (the model stays in memory), so a caller that looks for the file finds it.
        /// As in the host, a document with a transaction open is not saved.
        /// </summary>
        public void SaveAs(string path)
        {
            if (OpenTransaction != null) throw new Autodesk.Revit.Exceptions.InvalidOperationException("The document is currently modifiable: a transaction is open.");
            PathName = path;
            Title = System.IO.Path.GetFileNameWithoutExtension(path);
            Save();
            try
            {
                // the folder: up to the last separator, either kind (callers join paths with backslashes)
                int cut = Math.Max(path.LastIndexOf('/'), path.LastIndexOf('\\'));
                if (cut > 0) System.IO.Directory.CreateDirectory(path.Substring(0, cut));
                System.IO.File.WriteAllText(path, Title);
            }
            catch (System.IO.IOException) { }
            catch (UnauthorizedAccessException) { }
        }

        public bool Save()
        {
            if (string.IsNullOrEmpty(PathName)) throw new Autodesk.Revit.Exceptions.InvalidOperationException("The document has no path.");
            if (Application != null) Application.StoreDocument(PathName, this);
            return true;
        }

        public bool Close(bool saveModified)
        {
            if (saveModified && !string.IsNullOrEmpty(PathName)) Save();
            if (Application != null) Application.Documents.Erase(this);
            return true;
        }

        /// <summary>Loads this family document into a project: a Family with one FamilySymbol per family type.</summary>
        public Family LoadFamily(Document project)
        {
            if (!IsFamilyDocument) throw new Autodesk.Revit.Exceptions.InvalidOperationException("The document is not a family document.");
            Family family = project.AddElement(new Family { Name = Title, FamilyDocument = this });
            if (FamilyCategory.HasValue) family.Category = project.Settings.Categories.get_Item(FamilyCategory.Value);
            if (FamilyManager.Types.IsEmpty)
            {
                // a family that defines no type has its one default type, under the family's name
                FamilySymbol only = new FamilySymbol { Name = Title, Category = family.Category };
                only.Family = family;
                project.AddElement(only);
            }
            foreach (FamilyType type in FamilyManager.Types)
            {
                FamilySymbol symbol = new FamilySymbol { Name = type.Name, Category = family.Category };
                foreach (FamilyParameter p in FamilyManager.Parameters)
                    if (!p.IsInstance && type.HasValue(p)) symbol.AddParameter(p.Definition.Name, type.Value(p));
                symbol.Family = family;
                project.AddElement(symbol);
            }
            return family;
        }

        /// <summary>Loads the family document kept by the application under a path (see Application.StoreDocument), or the family file there.</summary>
        public bool LoadFamily(string path, IFamilyLoadOptions options, out Family family)
        {
            family = null;
            Document source = Application == null ? null : Application.FindFamilyDocument(path);
            if (source == null || !source.IsFamilyDocument) return false;
            Family existing = m_elements.OfType<Family>().FirstOrDefault(f => f.Name == source.Title);
            if (existing != null)
            {
                bool overwrite = false;
                if (options == null || !options.OnFamilyFound(false, ref overwrite)) { family = existing; return false; }
                Delete(existing);
            }
            family = source.LoadFamily(this);
            return true;
        }

        public bool LoadFamily(string path, out Family family) { return LoadFamily(path, null, out family); }

        public bool LoadFamily(string path)
        {
            Family family;
            return LoadFamily(path, null, out family);
        }

        public bool LoadFamilySymbol(string path, string symbolName, out FamilySymbol symbol)
        {
            symbol = null;
            Family family;
            if (!LoadFamily(path, out family) && family == null) return false;
            foreach (FamilySymbol s in family.Symbols)
                if (s.Name == symbolName) { symbol = s; return true; }
            return false;
        }

        public bool LoadFamilySymbol(string path, string symbolName)
        {
            FamilySymbol symbol;
            return LoadFamilySymbol(path, symbolName, out symbol);
        }

        /// <summary>Joins the geometry of family elements into one combination element.</summary>
        public GeomCombination CombineElements(CombinableElementArray members)
        {
            GeomCombination combination = new GeomCombination();
            foreach (CombinableElement e in members) combination.AllMembers.Append(e);
            return AddElement(combination);
        }

        /// <summary>The stand-in writes no drawing files: it reports that nothing was exported.</summary>
        public bool Export(string folder, string name, ViewSet views, DWGExportOptions options) { return false; }
    }

    public enum DisplayUnit { METRIC, IMPERIAL }

    public class ProjectInfo : Element
    {
    }

    /// <summary>The unit settings of a project: format options per unit type.</summary>
    public class ProjectUnit
    {
        private readonly Dictionary<UnitType, FormatOptions> m_options = new Dictionary<UnitType, FormatOptions>();

        public FormatOptions get_FormatOptions(UnitType unitType)
        {
            FormatOptions options;
            if (!m_options.TryGetValue(unitType, out options))
            {
                options = new FormatOptions();
                m_options[unitType] = options;
            }
            return options;
        }
    }

    // the unit types that the engine's unit categories name (the module's units handler takes the category's
    // name as a unit type of the project)
    public enum UnitType
    {
        Undefined = -2, Length = 0, StructureDim, Station, Elevation, Coordinate, SectionDim, SectionDiam, ConnectionDim, CoverChar,
        Spacing, Displacement, SectionChar, Surface, Volume, Angle, Force, ForceDistLen, SurfForce, Moment, Stress, Pressure,
        Mass, Percent, Coefficient, Number
    }

    public enum UnitSymbolType { UST_NONE }

    public class FormatOptions
    {
        public double Rounding { get; set; }
        public UnitSymbolType Unitsymbol { get; set; }
        public DisplayUnitType Units { get; set; }
    }

    public enum ACADVersion { Default }

    public enum ExportUnit { Default, Inch, Foot, Millimeter, Centimeter, Meter }

    public class DWGExportOptions
    {
        public ACADVersion FileVersion { get; set; }
        public ExportUnit TargetUnit { get; set; }
        public bool SharedCoords { get; set; }
    }

    public class ViewSet : IEnumerable
    {
        private readonly List<View> m_items = new List<View>();

        public int Size { get { return m_items.Count; } }
        public bool Insert(View view) { if (m_items.Contains(view)) return false; m_items.Add(view); return true; }
        public void Clear() { m_items.Clear(); }
        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
    }

    public enum TransactionStatus { Uninitialized, Started, RolledBack, Committed, Pending, Error }

    /// <summary>A transaction: the elements it added or deleted are taken back by RollBack.</summary>
    public class Transaction : IDisposable
    {
        internal readonly List<Element> Added = new List<Element>();
        internal readonly List<Element> Deleted = new List<Element>();
        private readonly Document m_document;
        private TransactionStatus m_status = TransactionStatus.Uninitialized;

        public Transaction(Document document) : this(document, string.Empty) { }

        public Transaction(Document document, string name)
        {
            m_document = document;
            Name = name;
        }

        public string Name { get; set; }

        private FailureHandlingOptions m_failureOptions = new FailureHandlingOptions();

        public FailureHandlingOptions GetFailureHandlingOptions() { return m_failureOptions; }

        public void SetFailureHandlingOptions(FailureHandlingOptions options) { m_failureOptions = options; }

        public TransactionStatus Start()
        {
            if (m_document.OpenTransaction != null) throw new Autodesk.Revit.Exceptions.InvalidOperationException("A transaction is open already.");
            m_document.OpenTransaction = this;
            m_status = TransactionStatus.Started;
            return m_status;
        }

        /// <summary>Starts the transaction under the name given.</summary>
        public TransactionStatus Start(string name)
        {
            Name = name;
            return Start();
        }

        public TransactionStatus Commit()
        {
            if (m_status != TransactionStatus.Started) throw new Autodesk.Revit.Exceptions.InvalidOperationException("The transaction has not been started.");
            FailuresAccessor failures = new FailuresAccessor();
            if (m_failureOptions.FailuresPreprocessor != null) m_failureOptions.FailuresPreprocessor.PreprocessFailures(failures);
            if (m_document.Application != null) m_document.Application.RaiseFailuresProcessing(new Autodesk.Revit.DB.Events.FailuresProcessingEventArgs(failures));
            m_document.OpenTransaction = null;
            Added.Clear();
            Deleted.Clear();
            m_status = TransactionStatus.Committed;
            return m_status;
        }

        /// <summary>
        /// Internal in this stub, so callers cannot roll back by hand as they can with Revit's
        /// public RollBack. Here only Dispose of a started transaction takes its changes back.
        /// </summary>
        internal TransactionStatus RollBack()
        {
            if (m_status != TransactionStatus.Started) throw new Autodesk.Revit.Exceptions.InvalidOperationException("The transaction has not been started.");
            m_document.OpenTransaction = null;
            foreach (Element e in Added) m_document.Remove(e);
            foreach (Element e in Deleted) m_document.Restore(e);
            Added.Clear();
            Deleted.Clear();
            m_status = TransactionStatus.RolledBack;
            return m_status;
        }

        public void Dispose()
        {
            if (m_status == TransactionStatus.Started) RollBack();
        }
    }

    /// <summary>A transaction inside an open transaction: RollBack takes back what was added or deleted since Start.</summary>
    public class SubTransaction : IDisposable
    {
        private readonly Document m_document;
        private int m_added;
        private int m_deleted;
        private TransactionStatus m_status = TransactionStatus.Uninitialized;

        public SubTransaction(Document document) { m_document = document; }

        public TransactionStatus Start()
        {
            if (m_document.OpenTransaction == null) throw new Autodesk.Revit.Exceptions.InvalidOperationException("No transaction is open.");
            m_added = m_document.OpenTransaction.Added.Count;
            m_deleted = m_document.OpenTransaction.Deleted.Count;
            m_status = TransactionStatus.Started;
            return m_status;
        }

        public TransactionStatus Commit()
        {
            m_status = TransactionStatus.Committed;
            return m_status;
        }

        /// <summary>
        /// Internal in this stub, unlike Revit's public SubTransaction.RollBack, so a caller can
        /// only roll back through Dispose.
        /// </summary>
        internal TransactionStatus RollBack()
        {
            Transaction t = m_document.OpenTransaction;
            if (m_status != TransactionStatus.Started || t == null) throw new Autodesk.Revit.Exceptions.InvalidOperationException("The sub-transaction has not been started.");
            for (int i = t.Added.Count - 1; i >= m_added; i--) { m_document.Remove(t.Added[i]); t.Added.RemoveAt(i); }
            for (int i = t.Deleted.Count - 1; i >= m_deleted; i--) { m_document.Restore(t.Deleted[i]); t.Deleted.RemoveAt(i); }
            m_status = TransactionStatus.RolledBack;
            return m_status;
        }

        public void Dispose()
        {
            if (m_status == TransactionStatus.Started) RollBack();
        }
    }

    /// <summary>A test of an element, for FilteredElementCollector.WherePasses.</summary>
    public abstract class ElementFilter
    {
        internal abstract bool Passes(Element element);
    }

    public class ElementCategoryFilter : ElementFilter
    {
        private readonly int m_category;

        public ElementCategoryFilter(BuiltInCategory category) { m_category = (int)category; }

        public ElementCategoryFilter(ElementId categoryId) { m_category = categoryId.IntegerValue; }

        internal override bool Passes(Element element) { return element.Category != null && element.Category.Id.IntegerValue == m_category; }
    }

    public class ElementClassFilter : ElementFilter
    {
        private readonly Type m_type;

        public ElementClassFilter(Type type) { m_type = type; }

        internal override bool Passes(Element element) { return m_type.IsInstanceOfType(element); }
    }

    public class LogicalOrFilter : ElementFilter
    {
        private readonly List<ElementFilter> m_filters;

        public LogicalOrFilter(ElementFilter first, ElementFilter second) { m_filters = new List<ElementFilter> { first, second }; }

        public LogicalOrFilter(IList<ElementFilter> filters) { m_filters = new List<ElementFilter>(filters); }

        internal override bool Passes(Element element) { return m_filters.Any(f => f.Passes(element)); }
    }

    public class LogicalAndFilter : ElementFilter
    {
        private readonly List<ElementFilter> m_filters;

        public LogicalAndFilter(ElementFilter first, ElementFilter second) { m_filters = new List<ElementFilter> { first, second }; }

        public LogicalAndFilter(IList<ElementFilter> filters) { m_filters = new List<ElementFilter>(filters); }

        internal override bool Passes(Element element) { return m_filters.All(f => f.Passes(element)); }
    }

    public class FilteredElementIterator : IEnumerator<Element>
    {
        private readonly IEnumerator<Element> m_inner;

        internal FilteredElementIterator(IEnumerable<Element> elements) { m_inner = elements.GetEnumerator(); }

        public Element Current { get { return m_inner.Current; } }
        object IEnumerator.Current { get { return m_inner.Current; } }
        public bool MoveNext() { return m_inner.MoveNext(); }
        public void Reset() { m_inner.Reset(); }
        public void Dispose() { m_inner.Dispose(); }
    }

    /// <summary>Walks the elements of a document through the filters set on it.</summary>
    public partial class FilteredElementCollector : IEnumerable<Element>
    {
        private readonly Document m_document;
        private readonly List<Func<Element, bool>> m_filters = new List<Func<Element, bool>>();

        public FilteredElementCollector(Document document) { m_document = document; }

        public FilteredElementCollector OfClass(Type type)
        {
            m_filters.Add(e => type.IsInstanceOfType(e));
            return this;
        }

        public FilteredElementCollector WhereElementIsElementType()
        {
            m_filters.Add(e => e is ElementType);
            return this;
        }

        public FilteredElementCollector WhereElementIsNotElementType()
        {
            m_filters.Add(e => !(e is ElementType));
            return this;
        }

        public FilteredElementCollector WherePasses(ElementFilter filter)
        {
            m_filters.Add(filter.Passes);
            return this;
        }

        public FilteredElementIterator GetElementIterator() { return new FilteredElementIterator(Walk()); }

        /// <summary>
        /// Yields every element when no filter has been set, unlike Revit, whose collector throws
        /// if it is used before any filter is applied.
        /// </summary>
        private IEnumerable<Element> Walk()
        {
            return m_document.AllElements.Where(e => m_filters.All(f => f(e))).ToList();
        }

        public IList<Element> ToElements() { return Walk().ToList(); }

        public Element FirstElement() { return Walk().FirstOrDefault(); }

        public IEnumerator<Element> GetEnumerator() { return Walk().GetEnumerator(); }

        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
}
