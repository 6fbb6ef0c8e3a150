/*
 * Connects a bridge extension to the host model through one abstract base that subclasses
 * specialise by overriding its virtual members. The constructor captures the active document, and
 * every model query goes through the Document property that returns it. Geometry, positions and
 * angles cross between bridge types and host types through Extension.UnitsBridge. Family files are
 * opened as copies in Extension.TempPath or created from templates, and each one is recorded in
 * DocumentsCore and DocumentPathsCore until CloseAllDocuments releases it. Lifecycle hooks run in
 * order: OnCreate finds the road in the selection or the model, OnRun builds and serializes the
 * bridge, OnShowResults reveals it, and OnClose closes the tracked documents before deleting the
 * temp folder.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Xml;
using System.Xml.Serialization;
using Autodesk.Revit;
using Autodesk.Revit.Exceptions;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Events;
using Autodesk.REX.Common;
using REX.Bridges.Common.Bridge.Revit;
using REX.Bridges.Common.Collections;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Extension.Revit;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Utilities;
using REX.Common;

namespace REX.Bridges.Common.Extension.Revit
{
    /// <summary>
    /// Implements both extension interfaces in one base class. Most lifecycle hooks return true or
    /// do nothing, so a subclass only overrides the steps it needs.
    /// </summary>
    public abstract class BExtensionRevit : BExtensionObject, IREXExtension, IBDataExtension
    {
        #region Fields

        /// <summary>
        /// Filled lazily by the Application getter from DocumentCore on first use and cached from
        /// then on.
        /// </summary>
        private Autodesk.Revit.ApplicationServices.Application m_application;
        /// <summary>
        /// Set once from the active UI document in the constructor. Family queries, loads and level
        /// lookups all run against this document.
        /// </summary>
        private Document m_documentCore;
        private REXRevitAccess m_accessRef;
        private BDataRevit m_data;
        private BResultsRevit m_results;
        private bool m_showCategoriesInAllViews;
        private bool m_createNewView3DIfNotExists;
        private bool m_findGoodView;
        /// <summary>
        /// Holds the documents this class opened or created. CloseAllDocuments drops an entry only
        /// after that document actually closes.
        /// </summary>
        private BindingList<Document> m_documentsCore = new BindingList<Document>();
        /// <summary>
        /// Holds temp-folder paths of saved copies. It can hold fewer entries than m_documentsCore,
        /// because an unnamed template family is tracked without a path.
        /// </summary>
        private List<string> m_documentPathsCore = new List<string>();

        #endregion // Fields

        #region Construction

        /// <summary>
        /// AccessRef must be assigned before the document is read, because the active UI document
        /// is reached through it. NewData and NewResults are virtual, so an override runs here
        /// before the derived constructor body has run.
        /// </summary>
        public BExtensionRevit(BExtension extension)
            : base(extension) 
        {
            m_accessRef = Extension.Revit;
            m_documentCore = AccessRef.ActiveUIDocument.Document;
            m_data = NewData();
            m_results = NewResults();
        }

        #endregion // Construction




        #region Conversion Methods

        /// <summary>
        /// Only a BLine is converted, with each endpoint passing through AsXYZ for unit conversion.
        /// Any other BCurve kind, or null, gives a null result.
        /// </summary>
        public virtual Curve AsCurve(BCurve value)
        {
            Curve result = null;

            BLine line = value as BLine;
            if (line != null)
            {
                XYZ p0 = AsXYZ(line.Start);
                XYZ p1 = AsXYZ(line.End);
                result = Application.Create.NewLineBound(p0, p1);
            }

            return result;
        }

        /// <summary>
        /// Only a Line is converted: endpoint 0 becomes the start and endpoint 1 the end. Arcs and
        /// other curves give null.
        /// </summary>
        public virtual BCurve AsBCurve(Curve value)
        {
            BCurve result = null;

            Line line = value as Line;
            if (line != null)
            {
                BXyz p0 = AsBXyz(line.get_EndPoint(0));
                BXyz p1 = AsBXyz(line.get_EndPoint(1));
                result = new BLine(p0, p1);
            }

            return result;
        }

        /// <summary>
        /// Each coordinate is converted separately to interface length units. The three arguments
        /// map straight to X, Y and Z.
        /// </summary>
        public virtual XYZ AsXYZ(double valueX, double valueY, double valueZ)
        {
            double x = Extension.UnitsBridge.AsInterfaceLength(valueX);
            double y = Extension.UnitsBridge.AsInterfaceLength(valueY);
            double z = Extension.UnitsBridge.AsInterfaceLength(valueZ);
            return new XYZ(x, y, z);
        }

        public virtual XYZ AsXYZ(BXyz value)
        {
            double x = Extension.UnitsBridge.AsInterfaceLength(value.X);
            double y = Extension.UnitsBridge.AsInterfaceLength(value.Y);
            double z = Extension.UnitsBridge.AsInterfaceLength(value.Z);
            return new XYZ(x, y, z);
        }

        /// <summary>
        /// Same conversion as the BXyz overload, for the road data model's point type.
        /// </summary>
        public virtual XYZ AsXYZ(RoadDataModel.Common.SpaceXYZ value)
        {
            double x = Extension.UnitsBridge.AsInterfaceLength(value.X);
            double y = Extension.UnitsBridge.AsInterfaceLength(value.Y);
            // A point with no Z value is placed at height 0 before conversion.
            double z = Extension.UnitsBridge.AsInterfaceLength(value.Z.HasValue ? value.Z.Value : 0);
            return new XYZ(x, y, z);
        }

        /// <summary>
        /// Inverse of AsXYZ: each interface length is converted back into bridge units.
        /// </summary>
        public virtual BXyz AsBXyz(XYZ value)
        {
            double x = Extension.UnitsBridge.FromInterfaceLength(value.X);
            double y = Extension.UnitsBridge.FromInterfaceLength(value.Y);
            double z = Extension.UnitsBridge.FromInterfaceLength(value.Z);
            return new BXyz(x, y, z);
        }

        #endregion // Conversion Methods


        #region Project Location Methods

        /// <summary>
        /// Reads the project position at the internal origin. East-west, north-south and elevation
        /// become X, Y and Z in bridge units, and the angle comes back through FromInterfaceAngle.
        /// </summary>
        public virtual BXyz GetProjectPosition(out double angle)
        {
            Autodesk.Revit.DB.ProjectPosition result = Document.ActiveProjectLocation.get_ProjectPosition(XYZ.Zero);

            // Defaults are set first, so a null position yields a zero point and a zero angle
            // instead of leaving the out value unset.
            angle = 0;
            BXyz xyz = new BXyz();

            if (result != null)
            {
                xyz = new BXyz(Extension.UnitsBridge.FromInterfaceLength(result.EastWest),
                               Extension.UnitsBridge.FromInterfaceLength(result.NorthSouth),
                               Extension.UnitsBridge.FromInterfaceLength(result.Elevation));
                angle = Extension.UnitsBridge.FromInterfaceAngle(result.Angle);
            }
            return xyz;
        }

        /// <summary>
        /// Convenience overload that discards the angle.
        /// </summary>
        public virtual BXyz GetProjectPosition()
        {
            double angle;
            BXyz xyz = GetProjectPosition(out angle);
            return xyz;
        }

        /// <summary>
        /// The point is converted to interface units through AsXYZ. The angle goes to
        /// NewProjectPosition as given, with no unit conversion.
        /// </summary>
        public virtual void SetProjectPosition(BXyz value, double angle)
        {
            XYZ xyz = AsXYZ(value);
            Autodesk.Revit.DB.ProjectPosition projectPosition =
                Document.Application.Create.NewProjectPosition(xyz.X, xyz.Y, xyz.Z, angle);
            if (projectPosition != null)
            {
                // Written at XYZ.Zero, the same point the getter reads, so a set followed by a get
                // refers to one location.
                Document.ActiveProjectLocation.set_ProjectPosition(XYZ.Zero, projectPosition);
            }
        }
        #endregion //Project Location Methods


        #region Open Documents Methods

        /// <summary>
        /// Removes every stored path that is not in filePaths and raises one notification if
        /// anything went. It is called from the DocumentPathsCore getter whenever the path and
        /// document counts differ.
        /// </summary>
        protected virtual void UpdateDocumentPathsCore()
        {
            bool somethingRemoved = false;
            List<string> filePaths = new List<string>();

            List<string> removing = new List<string>();
            // Doomed paths are collected first and removed afterwards, because removing from a
            // List while enumerating it throws InvalidOperationException.
            foreach (string str in m_documentPathsCore)
            {
                if (!filePaths.Contains(str))
                {
                    removing.Add(str);
                }
            }
            foreach (string str in removing)
            {
                m_documentPathsCore.Remove(str);
                somethingRemoved = true;
            }
            if (somethingRemoved)
            {
                // A single Reset is raised for the whole batch, so listeners rebuild their view
                // once instead of handling one event per removed path.
                OnDocumentNamesListChanged(ListChangedType.Reset, 0);
            }
        }


        /// <summary>
        /// The handler is copied to a local first, so an unsubscribe between the null check and the
        /// call cannot cause a NullReferenceException.
        /// </summary>
        protected virtual void OnDocumentNamesListChanged(ListChangedType listChangedType, int index)
        {
            ListChangedEventHandler listChanged = ListChanged;
            if (listChanged != null)
            {
                listChanged(this, new ListChangedEventArgs(listChangedType, index));
            }
        }

        #endregion

        #region IBDataExtension members

        #region Loading, Saving family and project

        /// <summary>
        /// Looks first for a tracked document with the same file name, ignoring the folder, so
        /// C:\a\x.rfa matches an open copy of D:\b\x.rfa. If there is no match and the file exists,
        /// the file is copied to TempPath and the copy is opened and tracked. The result is null
        /// when there is neither a match nor a file.
        /// </summary>
        public virtual Document GetDocument(string filePath)
        {
            Document result = null;

            string fileName = Path.GetFileName(filePath);

            foreach (Document doc in DocumentsCore)
            {
                // Any exception while reading a document's path is caught and ignored, so the
                // search moves on to the next document.
                try
                {
                    string fName = Path.GetFileName(doc.PathName);

                    if (fileName == fName)
                    {
                        result = doc;
                        break;
                    }
                }
                catch (Exception e)
                {
                    Type t = e.GetType();
                }
            }

            if (System.IO.File.Exists(filePath) && result == null)
            {
                string tempFile = Extension.TempPath + "\\" + fileName;
                // File.Copy without overwrite throws IOException when a file of that name is
                // already in TempPath, for example a copy left behind by an earlier run.
                System.IO.File.Copy(filePath, tempFile);
                result = Application.OpenDocumentFile(tempFile);
                // The opened copy and its temp path are added together, so CloseAllDocuments can
                // later remove both.
                DocumentsCore.Add(result);

                DocumentPathsCore.Add(tempFile);
            }

            return result;
        }

        /// <summary>
        /// Creates the family without saving it to disk.
        /// </summary>
        public virtual Document CreateTemplateFamilyDocument(string templatePath)
        {
            Document result = CreateTemplateFamilyDocument(templatePath, null);
            return result;
        }

        /// <summary>
        /// With a name, the new family is saved as TempPath\name.rfa and that path is tracked.
        /// Without one, only the document is tracked, which makes the path and document counts
        /// differ.
        /// </summary>
        public virtual Document CreateTemplateFamilyDocument(string templatePath, string fileNameWithoutExtension)
        {
            Document result = Application.NewFamilyDocument(templatePath);

            if (!string.IsNullOrEmpty(fileNameWithoutExtension))
            {
                string tempFamilyFilePath = Extension.TempPath + "\\" + fileNameWithoutExtension + ".rfa";
                result.SaveAs(tempFamilyFilePath);
                DocumentPathsCore.Add(tempFamilyFilePath);
            }

            DocumentsCore.Add(result);

            return result;
        }

        /// <summary>
        /// The document comes from the temp copy, while the family data is read from the XML and
        /// image files beside the original path.
        /// </summary>
        public virtual Document GetFamilyDocument(string familyFilePath, out BFamilyRevitData familyData)
        {
            Document result = GetDocument(familyFilePath);
            familyData = GetFamilyData(familyFilePath);
            return result;
        }

        /// <summary>
        /// Scans every Family element in the model. There is no break, so when names repeat the
        /// last match wins; null means no family has that name.
        /// </summary>
        public virtual Family GetFamilyByName(string familyName)
        {
            IList<Element> elements = new FilteredElementCollector(Document).OfClass(typeof(Family)).ToElements();

            Family result = null;
            foreach (Element el in elements)
            {
                if (el.Name == familyName)
                    result = (Family) el;
            }

            return result;
        }

        public virtual Family GetFamily(string familyFilePath)
        {
            Family result = GetFamily(familyFilePath, false);
            return result;
        }

        /// <summary>
        /// The family name is the file name without extension. Without reload, a family already in
        /// the model is returned and nothing is loaded. With reload, the file is always loaded, and
        /// FamilyLoadOptions overwrites parameter values.
        /// </summary>
        public virtual Family GetFamily(string familyFilePath, bool reload)
        {
            Family result = null;

            if (System.IO.File.Exists(familyFilePath))
            {
                string fileName = Path.GetFileNameWithoutExtension(familyFilePath);

                if (!reload)
                {
                    result = GetFamilyByName(fileName);
                }

                if (result == null)
                {
                    // Throws on a missing file is not a concern here, because the existence check
                    // above runs first; a missing file simply returns null.
                    Document.LoadFamily(familyFilePath, FamilyLoadOptions.Default, out result);

                    // After a reload the family is looked up again by name, so the result is the
                    // element present in the document.
                    if (reload)
                        result = GetFamilyByName(fileName);

                    // The XML and image data are attached to the family through SerializeOther.
                    // GetFamilyData(Family) later reads them back from the model, but only for
                    // families that went through this branch.
                    BFamilyRevitData familyData = GetFamilyData(familyFilePath);
                    Extension.Data.SerializeOther(result, familyData);
                }
            }

            return result;
        }

        /// <summary>
        /// Answers any dialog it receives by choosing the second command link.
        /// </summary>
        protected virtual void OnGetFamilyDialogBoxShowing(object sender, DialogBoxShowingEventArgs e)
        {
            TaskDialogResult result = TaskDialogResult.CommandLink2;

            e.OverrideResult((int)result);
        }

        #endregion

        #region Connecting families

        /// <summary>
        /// Turns the integer id into an ElementId. When the element is missing or is not a family
        /// instance, the method returns null with all outputs null and the list untouched. Type
        /// names are appended to the caller's list without clearing it, so reusing a list
        /// accumulates duplicates.
        /// </summary>
        public virtual FamilyInstance GetFamilyInstance(int familyInstanceId, ICollection<string> familyTypeNames, out string familyName, out string familyTypeName, out BFamilyRevitData familyData)
        {
            familyName = null;
            familyTypeName = null;
            familyData = null;

            ElementId elementId = new ElementId(familyInstanceId);
            FamilyInstance familyInstance = Document.get_Element(elementId) as FamilyInstance;

            if (familyInstance != null)
            {
                familyName = familyInstance.Symbol.Family.Name;
                // Reads the family data stored on the family by GetFamily. It is null for families
                // loaded by other means.
                familyData = GetFamilyData(familyInstance.Symbol.Family);
                familyTypeName = familyInstance.Symbol.Name;

                foreach (FamilySymbol familySymbol in familyInstance.Symbol.Family.Symbols)
                {
                    familyTypeNames.Add(familySymbol.Name);
                }
            }

            return familyInstance;
        }

        /// <summary>
        /// Convenience overload that discards the names, type list and family data.
        /// </summary>
        public virtual FamilyInstance GetFamilyInstance(int familyInstanceId)
        {
            string familyName, familyTypeName;
            List<string> familyTypeNames = new List<string>();
            BFamilyRevitData familyData;

            FamilyInstance result = GetFamilyInstance(familyInstanceId, familyTypeNames, out familyName, out familyTypeName, out familyData);

            return result;
        }

        #endregion

        #region Get data from families

        /// <summary>
        /// The result is always non-empty. A family with at most one type contributes its file name
        /// instead, and names that are empty or a single space are skipped.
        /// </summary>
        public virtual ReadOnlyCollection<string> GetFamilyTypeNames(string familyFilePath)
        {
            List<string> result = new List<string>();

            string defaultName = Path.GetFileNameWithoutExtension(familyFilePath);
            var rvtFamily = GetFamilyByName(familyFilePath);

            if (rvtFamily != null)
            {
                if (rvtFamily.Symbols.Size > 1)
                {
                    foreach (FamilySymbol symbol in rvtFamily.Symbols)
                    {
                        var typeName = symbol.Name;
                        if (!string.IsNullOrEmpty(typeName) && typeName != " ")
                        {
                            result.Add(typeName);
                        }
                    }
                }
                else result.Add(defaultName);
            }
            else
            {
                // Falls back to opening the family file itself and reading its types through the
                // FamilyManager.
                var doc = GetDocument(familyFilePath);
                var familyman = doc.FamilyManager;
                if(familyman.Types.Size > 0)
                {
                    foreach(FamilyType t in familyman.Types)
                    {
                        var typeName = t.Name;
                        if (!string.IsNullOrEmpty(typeName) && typeName != " ")
                        {
                            result.Add(typeName);
                        }
                        else if(familyman.Types.Size == 1)
                        {
                            result.Add(defaultName);
                        }
                    }
                }
                else result.Add(defaultName);
            }

            return result.AsReadOnly();
        }

        /// <summary>
        /// Returns the editable numeric parameters of one type in a family document. Throws when
        /// the document is null or no type matches the name.
        /// </summary>
        public virtual BReadOnlyCollection<BParameterRevit> GetFamilyParameters(Document familyDocument, string familyTypeName)
        {
            if (familyDocument == null)
                BException.ThrowArgumentNullException(BException.ArgumentName.FamilyDocument);

            // The file name is mapped back to " ", the name of the unnamed default type. This
            // reverses the substitution made in GetFamilyTypeNames, so a name taken from there
            // still finds its type.
            if (familyTypeName == Path.GetFileNameWithoutExtension(familyDocument.PathName))
                familyTypeName = " ";

            FamilyManager familyManager = familyDocument.FamilyManager;
            FamilyType familyType = null;
            foreach (FamilyType t in familyManager.Types)
            {
                if (t.Name == familyTypeName)
                {
                    familyType = t;
                    break;
                }
            }

            if (familyType == null)
                BException.ThrowArgumentNullException(BException.ArgumentName.FamilyType);

            List<BParameterRevit> result = new List<BParameterRevit>();
            foreach (FamilyParameter p in familyManager.Parameters)
            {
                var def = p.Definition as InternalDefinition;
                // A built-in value other than INVALID marks a system parameter. Only user-defined
                // parameters pass this filter.
                bool isInternalDefinition = def != null && def.BuiltInParameter != BuiltInParameter.INVALID;
                bool hasFormula = (!string.IsNullOrEmpty(p.Formula) || p.IsDeterminedByFormula);
                // Keeps parameters that are writable, stored as double or integer, typed angle,
                // integer, length or number, and not driven by a formula. Formula-driven values
                // would be overwritten by their formula.
                if (!isInternalDefinition &&
                    !p.IsReadOnly &&
                    (p.StorageType == StorageType.Double ||
                     p.StorageType == StorageType.Integer) &&
                    (p.Definition.ParameterType == ParameterType.Angle ||
                     p.Definition.ParameterType == ParameterType.Integer ||
                     p.Definition.ParameterType == ParameterType.Length ||
                     p.Definition.ParameterType == ParameterType.Number) &&
                    !hasFormula)
                {
                    // A missing value on the type becomes 0. Integers are widened to double, so 3
                    // becomes 3.0.
                    double value = 0;
                    if (p.StorageType == StorageType.Double)
                    {
                        double? v = familyType.AsDouble(p);
                        value = v.HasValue ? (double)v : 0;
                    }
                    else if (p.StorageType == StorageType.Integer)
                    {
                        int? v = familyType.AsInteger(p);
                        value = v.HasValue ? (double)v : 0;
                    }

                    BParameterRevit parameter = new BParameterRevit(p, value, Extension);

                    // Geometry-group parameters are labelled "Dimensions" and every other group is
                    // labelled "Other".
                    var groupId = p.Definition.ParameterGroup;
                    if (groupId == BuiltInParameterGroup.PG_GEOMETRY)
                        parameter.GroupName = "Dimensions";
                    else parameter.GroupName = "Other";

                    result.Sort();
                    result.Add(parameter);
                }
            }

            return result.ToCollection().AsReadOnly();
        }

        /// <summary>
        /// Any exception from opening or reading the file is caught here. In debug mode it is
        /// reported and null is returned; otherwise the bare throw rethrows it with its original
        /// stack.
        /// </summary>
        public virtual BReadOnlyCollection<BParameterRevit> GetFamilyParameters(string familyFilePath, string familyTypeName)
        {
            try
            {
                Document doc = GetDocument(familyFilePath);
                return GetFamilyParameters(doc, familyTypeName);
            }
            catch (System.Exception)
            {
                if (Extension.ExtensionSettings != null && Extension.ExtensionSettings.Debug)
                {
                    Extension.Errors.ShowErrorInDebug("Protected memory exception caught");
                    return null;
                }
                else throw;
            }
        }
        
        /// <summary>
        /// Gathers editable numeric parameters from the instance first and then from its type.
        /// Throws when the instance is null.
        /// </summary>
        public virtual BReadOnlyCollection<BParameterRevit> GetFamilyInstanceParameters(FamilyInstance familyInstance)
        {
            if (familyInstance == null)
                BException.ThrowArgumentNullException(BException.ArgumentName.FamilyInstance);

            BCollection<BParameterRevit> result = new BCollection<BParameterRevit>();

            // The free host offset parameter is read once, so loop 1 can exclude it by definition
            // name.
            var levelOffset = familyInstance.get_Parameter(BuiltInParameter.INSTANCE_FREE_HOST_OFFSET_PARAM);
            foreach (Parameter p in familyInstance.Parameters)// loop 1
            {
                var def = p.Definition as InternalDefinition;
                bool isInternalDefinition = def != null && def.BuiltInParameter != BuiltInParameter.INVALID;
                if (!isInternalDefinition && !p.IsReadOnly)
                {
                    // Uses the same storage and parameter-type filter as GetFamilyParameters.
                    // Formulas are not checked here because values are read from the placed
                    // element.
                    if ((p.StorageType == StorageType.Double || p.StorageType == StorageType.Integer) &&
                        (p.Definition.ParameterType == ParameterType.Angle ||
                         p.Definition.ParameterType == ParameterType.Integer ||
                         p.Definition.ParameterType == ParameterType.Length ||
                         p.Definition.ParameterType == ParameterType.Number))
                    {
                        if (p.Definition.Name != levelOffset.Definition.Name)
                        {
                            // Instance parameters are built with true as the third argument, and
                            // type parameters in loop 2 with false.
                            BParameterRevit parameter = new BParameterRevit(p, Extension, true);

                            var groupId = p.Definition.ParameterGroup;
                            if (groupId == BuiltInParameterGroup.PG_GEOMETRY)
                                parameter.GroupName = "Dimensions";
                            else parameter.GroupName = "Other";

                            result.Add(parameter);
                        }
                    }
                }
            }

            // Type parameters pass with only the writable and numeric checks. Built-in type
            // parameters are not excluded here, unlike in loop 1.
            foreach (Parameter p in familyInstance.Symbol.Parameters)// loop 2
            {
                if (!p.IsReadOnly)
                {
                    if ((p.StorageType == StorageType.Double || p.StorageType == StorageType.Integer) &&
                        (p.Definition.ParameterType == ParameterType.Angle ||
                         p.Definition.ParameterType == ParameterType.Integer ||
                         p.Definition.ParameterType == ParameterType.Length ||
                         p.Definition.ParameterType == ParameterType.Number))
                    {
                        BParameterRevit parameter = new BParameterRevit(p, Extension, false);

                        var groupId = p.Definition.ParameterGroup;
                        if (groupId == BuiltInParameterGroup.PG_GEOMETRY)
                            parameter.GroupName = "Dimensions";
                        else parameter.GroupName = "Other";

                        result.Add(parameter);
                    }
                }
            }

            return result.AsReadOnly();
        }

        /// <summary>
        /// Resolves the id through GetFamilyInstance, so an id that is not a family instance
        /// reaches the overload above as null and throws there.
        /// </summary>
        public virtual ReadOnlyCollection<BParameterRevit> GetFamilyInstanceParameters(int familyInstanceId)
        {
            FamilyInstance familyInstance = GetFamilyInstance(familyInstanceId);
            return GetFamilyInstanceParameters(familyInstance);
        }

        #endregion

        #region Xml, name and image methods

        /// <summary>
        /// Builds paths from the family file: for C:\F\Door.rfa and culture "de-DE", it uses
        /// C:\F\Door.xml, C:\F\de-DE\Door.xml and the image base C:\F\Door. It returns file
        /// contents, not paths, and each is null when its file does not exist.
        /// </summary>
        public virtual string GetFamilyXmlFile(string familyFilePath, out string localizedFamilyXmlFile, out Image familyImage)
        {
            string familyDir = Path.GetDirectoryName(familyFilePath);

            string familyName = Path.GetFileNameWithoutExtension(familyFilePath);

            string xmlFile = familyDir + "\\" + familyName + ".xml";

            string imgPath = familyDir + "\\" + familyName;

            string localeDir = familyDir + "\\" + Extension.Context.Control.CultureInfoName;

            string localeFile = localeDir + "\\" + familyName + ".xml";

            localizedFamilyXmlFile = null;
            string familyXmlFile = null;

            if (File.Exists(xmlFile))
            {
                familyXmlFile = File.ReadAllText(xmlFile);
            }

            if (File.Exists(localeFile))
            {
                localizedFamilyXmlFile = File.ReadAllText(localeFile);
            }

            // The image path has no extension; Extension.GetImage resolves it from the base name.
            familyImage = Extension.GetImage(imgPath);

            return familyXmlFile;
        }

        /// <summary>
        /// Packs the image, both XML texts and the culture name into one object, ready to be stored
        /// on a family or returned with a document.
        /// </summary>
        public virtual BFamilyRevitData GetFamilyData(string familyFilePath)
        {
            string localizedFamilyXmlFile;
            Image familyImage;
            string familyXmlFile = GetFamilyXmlFile(familyFilePath, out localizedFamilyXmlFile, out familyImage);
            string CultureInfo = Extension.Context.Control.CultureInfoName;

            BFamilyRevitData result = new BFamilyRevitData(familyImage, familyXmlFile, localizedFamilyXmlFile, CultureInfo);
            return result;
        }

        /// <summary>
        /// Reads back the object stored by SerializeOther in GetFamily. The result is null when
        /// nothing was stored or the stored object is of another type.
        /// </summary>
        public virtual BFamilyRevitData GetFamilyData(Family family)
        {
            ISerializable ser;
            Extension.Data.DeserializeOther(family, out ser);
            BFamilyRevitData result = ser as BFamilyRevitData;
            return result;
        }

        #endregion

        #endregion // families Methods

        #region FamilySymbol

        /// <summary>
        /// The family is fetched or loaded only when the file exists, so a missing file gives null
        /// without touching the model.
        /// </summary>
        public virtual FamilySymbol GetFamilySymbol(string familyFilePath, string familyTypeName)
        {
            FamilySymbol result = null;

            if (System.IO.File.Exists(familyFilePath))
            {
                Autodesk.Revit.DB.Family family = GetFamily(familyFilePath);
                result = GetFamilySymbol(family, familyTypeName);
            }

            return result;
        }

        public virtual FamilySymbol GetFamilySymbol(Family family, string familyTypeName)
        {
            if (family == null)
                BException.ThrowArgumentNullException(BException.ArgumentName.Family);

            FamilySymbol result = null;

            // An empty or single-space type name falls back to the family name, which matches the
            // symbol of a single-type family named after its file.
            if (string.IsNullOrEmpty(familyTypeName) || familyTypeName == " ")
                familyTypeName = family.Name;

            // The first symbol with a matching name wins. The result is null when none matches.
            foreach (FamilySymbol s in family.Symbols)
            {
                if (s.Name == familyTypeName)
                {
                    result = s;
                    break;
                }
            }

            return result;
        }

        /// <summary>
        /// Picks the default type, through the family-name fallback above.
        /// </summary>
        public virtual FamilySymbol GetFamilySymbol(string familyFilePath)
        {
            FamilySymbol result = GetFamilySymbol(familyFilePath, null);
            return result;
        }

        public virtual FamilySymbol GetFamilySymbol(Family family)
        {
            FamilySymbol result = GetFamilySymbol(family, null);
            return result;
        }

        #endregion // FamilySymbol

        #region Family Xml Methods

        /// <summary>
        /// The main XML is always deserialized. When Door.xml is missing its text is null, and the
        /// StringReader inside DeserializeFamilyXml throws ArgumentNullException.
        /// </summary>
        public virtual BFamilyRevitXml GetFamilyXml(string familyFilePath, out BFamilyRevitXml localizedFamilyXml, out Image familyImage)
        {
            localizedFamilyXml = null;

            string localizedFamilyXmlFile;
            string familyXmlFile = GetFamilyXmlFile(familyFilePath, out localizedFamilyXmlFile, out familyImage);

            BFamilyRevitXml result = DeserializeFamilyXml(familyXmlFile);

            if (!string.IsNullOrEmpty(localizedFamilyXmlFile))
                localizedFamilyXml = DeserializeFamilyXml(localizedFamilyXmlFile);

            return result;
        }

        /// <summary>
        /// Localized text replaces the main text by matching parameter Name. The first localized
        /// match wins; parameters with no match keep their main text. The objects inside familyXml
        /// are changed in place.
        /// </summary>
        public virtual BReadOnlyCollection<BParameterRevitXml> GetFamilyXmlParameters(string familyFilePath, out Image familyImage)
        {
            BFamilyRevitXml localizedFamilyXml;

            BFamilyRevitXml familyXml = GetFamilyXml(familyFilePath, out localizedFamilyXml, out familyImage);

            if (localizedFamilyXml != null)
            {
                foreach (BParameterRevitXml p in familyXml.Parameters)
                {
                    foreach (BParameterRevitXml pl in localizedFamilyXml.Parameters)
                    {
                        if (p.Name == pl.Name)
                        {
                            p.Text = pl.Text;
                            break;
                        }
                    }
                }
            }

            BReadOnlyCollection<BParameterRevitXml> result = new BReadOnlyCollection<BParameterRevitXml>(familyXml.Parameters);

            return result;
        }

        /// <summary>
        /// Parses the XML text, not a file path, into BFamilyRevitXml.
        /// </summary>
        public virtual BFamilyRevitXml DeserializeFamilyXml(string familyXmlFile)
        {
            XmlSerializer xSer = new XmlSerializer(typeof(BFamilyRevitXml));
            XmlReaderSettings settings = new XmlReaderSettings();
            // DTDs are skipped and no resolver is set, so the reader never fetches external
            // entities or documents.
            settings.DtdProcessing = DtdProcessing.Ignore;
            settings.XmlResolver = null;
            BFamilyRevitXml result;
            using (XmlReader reader = XmlReader.Create(new StringReader(familyXmlFile), settings))
            {
                result = (BFamilyRevitXml)xSer.Deserialize(reader);
            }
            return result;
        }

        #endregion // Family Xml Methods

        #region Model docuent wide

        /// <summary>
        /// Scans every family instance in the model and keeps those IsRoadInstance accepts, in
        /// collector order.
        /// </summary>
        public virtual BReadOnlyCollection<FamilyInstance> GetAllRoadInstances()
        {
            IList<Element> elements = new FilteredElementCollector(Document).OfClass(typeof(FamilyInstance)).ToElements();

            BCollection<FamilyInstance> result = new BCollection<FamilyInstance>();

            foreach (FamilyInstance fi in elements)
            {
                if (IsRoadInstance(fi))
                    result.Add(fi);
            }

            return result.AsReadOnly();
        }

        /// <summary>
        /// A type parameter "BrinoZas" equal to "Road" marks a road. Failing that, a family name
        /// that contains "Road" but not "Roadway" is taken as a road.
        /// </summary>
        public virtual bool IsRoadInstance(FamilyInstance familyInstance)
        {
            bool result = false;

            // The parameter is looked up by name on the type, not the instance. Without it, the
            // check falls back to the family name below.
            var brinozasFamilyParam = familyInstance.Symbol.get_Parameter("BrinoZas");
            if (brinozasFamilyParam != null)
                result = brinozasFamilyParam.AsString() == "Road";

            if (!result)
                result = familyInstance.Symbol.Family.Name.Contains("Road") && !familyInstance.Symbol.Family.Name.Contains("Roadway");

            return result;
        }

        /// <summary>
        /// Treats two FamilyInstance wrappers as equal when they share an integer element id, even
        /// if they are different objects. FinbrinoZa uses it to avoid adding the same road twice.
        /// </summary>
        public class FamilyInstanceEqualityComparer : IEqualityComparer<FamilyInstance>
        {
            private static FamilyInstanceEqualityComparer m_default;

            /// <summary>
            /// Created lazily on first read. The protected setter lets a subclass install a
            /// replacement.
            /// </summary>
            public static FamilyInstanceEqualityComparer Default
            {
                get
                {
                    if (m_default == null)
                        m_default = new FamilyInstanceEqualityComparer();
                    return m_default;
                }
                protected set
                {
                    m_default = value;
                }
            }

            protected FamilyInstanceEqualityComparer() { }

            #region IEqualityComparer<FamilyInstance> Members

            public bool Equals(FamilyInstance some, FamilyInstance other)
            {
                // Two nulls are equal, and null never equals an instance.
                if (some == null) return other == null;
                if (other == null) return false;

                bool result = some.Id.IntegerValue == other.Id.IntegerValue;
                return result;
            }

            public int GetHashCode(FamilyInstance instance)
            {
                // Hashes on the id so equal instances land in the same bucket; null hashes to 0.
                if (instance == null) return 0;
                return instance.Id.IntegerValue;
            }

            #endregion
        }

        #endregion

        #region Methods

        /// <summary>
        /// Closes each tracked document without saving. A document whose close returns false or
        /// throws stays tracked.
        /// </summary>
        public virtual void CloseAllDocuments()
        {
            List<Document> closedDocuments = new List<Document>();
            List<string> closedDocumentPaths = new List<string>();

            foreach (Document document in DocumentsCore)
            {
                try
                {
                    // The path is read before Close because a closed document can no longer be
                    // queried.
                    string path = document.PathName;
                    bool closed = document.Close(false);

                    if (closed)
                    {
                        closedDocuments.Add(document);
                        closedDocumentPaths.Add(path);
                    }
                }
                catch (System.Exception ex)
                {
                    Type t = ex.GetType();
                }
            }

            // Removal runs after the loop because removing from a BindingList while enumerating it
            // throws. The two lists share indexes, so each document is paired with its own path.
            for (int i = 0; i < closedDocuments.Count; i++)
            {
                Document d = closedDocuments[i];
                string p = closedDocumentPaths[i];
                DocumentsCore.Remove(d);
                DocumentPathsCore.Remove(p);
            }
        }

        /// <summary>
        /// Called from the constructor; an override can return a derived data type.
        /// </summary>
        protected virtual BDataRevit NewData()
        {
            BDataRevit result = new BDataRevit(Extension);
            return result;
        }

        /// <summary>
        /// Called from the constructor; an override can return a derived results type.
        /// </summary>
        protected virtual BResultsRevit NewResults()
        {
            BResultsRevit result = new BResultsRevit(Extension);
            return result;
        }

        #endregion

        #region Events

        public virtual event ListChangedEventHandler ListChanged;

        #endregion // Events

        #region Properties

        /// <summary>
        /// Stays null until DocumentCore is set. After the first read the cached value is returned
        /// even if DocumentCore changes.
        /// </summary>
        public virtual Autodesk.Revit.ApplicationServices.Application Application
        {
            get
            {
                if (m_application == null && DocumentCore != null)
                {
                    m_application = DocumentCore.Application; 
                }
                return m_application;
            }
        }

        protected virtual Document DocumentCore
        {
            get
            {
                return m_documentCore;
            }
            set
            {
                if (m_documentCore != value)
                {
                    m_documentCore = value;
                }
            }
        }

        public virtual Document Document
        {
            get
            {
                return DocumentCore;
            }
        }

        protected virtual BindingList<Document> DocumentsCore
        {
            get
            {
                return m_documentsCore;
            }
        }

        /// <summary>
        /// When the counts differ, reconciliation runs first. For example, after an unnamed
        /// template family is created, 1 document against 0 paths triggers UpdateDocumentPathsCore.
        /// </summary>
        protected virtual List<string> DocumentPathsCore
        {
            get
            {
                if (m_documentPathsCore.Count != DocumentsCore.Count)
                {
                    UpdateDocumentPathsCore();
                }
                return m_documentPathsCore;
            }
        }

        protected virtual REXRevitAccess AccessRef
        {
            get
            {
                return m_accessRef;
            }
        }

        public virtual BDataRevit Data { get { return m_data; } }

        public virtual BFactoryRevit Factory { get { return Extension.Factory as BFactoryRevit; } }

        public virtual BResultsRevit Results { get { return m_results; } }

        IBData IBDataExtension.Data { get { return Data; } }

        #endregion // Properties


        #region Methods
        #region IREXExtension Interface
        public virtual bool OnInitialize()
        {
            return true;
        }


        /// <summary>
        /// Errors are only recorded and the method goes on. The road search runs only for bridge
        /// extensions, whatever the other checks found.
        /// </summary>
        public virtual void OnCreate()
        {
            if (CheckDemoMode() == true)
            {
                Extension.Errors.AddExtensionCantBeRunInDemoMode();
            }
            if (CheckFamilyFile() == true)
            {
                Extension.Errors.AddExtensionCantBeRunFromWithinFamilyFile();
            }
            if (Extension.IsBridgeExtension)
            {
                FinbrinoZa();
            }
        }

        /// <summary>
        /// Always false here; a subclass can override it to block demo mode.
        /// </summary>
        protected virtual bool CheckDemoMode()
        {
            bool result = false;

            return result;
        }

        protected virtual bool CheckFamilyFile()
        {
            bool result = Document.IsFamilyDocument;
            return result;
        }

        /// <summary>
        /// Uses reflection to check for a method on the document type. True when the method exists.
        /// </summary>
        protected virtual bool CheckServicePack1()
        {
            bool result = !(Document.GetType().GetMethod("SuppressLineToleranceWarnings") == null);
            return result;
        }

        #region -- Find bridge methods

        protected virtual void FinbrinoZa()
        {
            FinbrinoZa(false);
        }

        /// <summary>
        /// Searches only while neither a road nor a bridge is known. Every candidate is written
        /// into Data.Road or Data.Host before deserializing, so the last one tried stays there even
        /// when it fails. Two distinct roads raise an error and stop the search.
        /// </summary>
        protected virtual void FinbrinoZa(bool selectionOnly)
        {
            if (Data.Road == null && Extension.Bridge == null)
            {
                IEnumerable selectionElements = UIDocument.Selection.Elements;
                List<FamilyInstance> instances = new List<FamilyInstance>();

                foreach (FamilyInstance familyInstance in selectionElements.AsEnumerable<FamilyInstance>())
                {
                    if (IsRoadInstance(familyInstance))
                    {
                        Data.Road = familyInstance;
                        bool isRoad = Data.Deserialize(BDataSerializationType.RoadAnbrinoZa);
                        if (isRoad)
                        {
                            // Compares by element id through the comparer, so the same road
                            // reached twice counts once toward the limit.
                            if (!instances.Contains(FamilyInstanceEqualityComparer.Default, Data.Road))
                            {
                                instances.Add(Data.Road);
                            }
                        }

                        if (instances.Count > 1)
                        {
                            Extension.Errors.AddExtensionStartedWithMoreThanOneRoadObjectSelected();
                            break;
                        }

                        // A road instance is never also tried as a bridge host.
                        continue;
                    }

                    Data.Host = familyInstance;
                    // A host that deserializes as bridge elements can lead to its road. That
                    // road's data is then deserialized and counted like a selected road.
                    bool isBridge = Data.Deserialize(BDataSerializationType.BridgeElements);

                    if (isBridge && Data.Road != null && !instances.Contains(Data.Road) && IsRoadInstance(Data.Road))
                    {
                        isBridge = Data.Deserialize(BDataSerializationType.RoadAnbrinoZa);

                        if (isBridge)
                        {
                            if (!instances.Contains(FamilyInstanceEqualityComparer.Default, Data.Road))
                            {
                                instances.Add(Data.Road);
                            }
                        }

                        if (instances.Count > 1)
                        {
                            Extension.Errors.AddExtensionStartedWithMoreThanOneRoadObjectSelected();
                            break;
                        }
                    }
                }

                // The whole model is searched only when the selection produced no road and the
                // caller did not limit the search to the selection.
                if (!selectionOnly && instances.Count < 1)
                {
                    IList<Element> elements = new FilteredElementCollector(Document).OfClass(typeof(FamilyInstance)).ToElements();
                    selectionElements = elements;
                    foreach (FamilyInstance familyInstance in selectionElements.AsEnumerable<FamilyInstance>())
                    {
                        if (IsRoadInstance(familyInstance))
                        {
                            Data.Road = familyInstance;
                            bool isRoad = Data.Deserialize(BDataSerializationType.RoadAnbrinoZa);
                            if (isRoad)
                            {
                                if (!instances.Contains(FamilyInstanceEqualityComparer.Default, Data.Road))
                                {
                                    instances.Add(Data.Road);
                                }
                            }

                            if (instances.Count > 1)
                            {
                                Extension.Errors.AddExtensionStartedWithMoreThanOneRoadObjectSelected();
                                break;
                            }
                        }
                    }
                }
            }
        }

        public virtual void OnCreateDialogs()
        {
        }

        public virtual void OnCreateLayout()
        {
        }

        public virtual void OnSetDialogs()
        {
        }

        public virtual void OnSetData()
        {
        }

 


        public virtual bool ShowCategoriesInAllViews { get { return m_showCategoriesInAllViews; } set { m_showCategoriesInAllViews = value; } }

        public virtual bool CreateNewView3DIfNotExists { get { return m_createNewView3DIfNotExists; } set { m_createNewView3DIfNotExists = value; } }

        public virtual bool FindGoodView { get { return m_findGoodView; } set { m_findGoodView = value; } }

        /// <summary>
        /// A SubTransaction has to sit inside an open transaction, so the caller must have started
        /// one. The view looks along (1, 1, -1).
        /// </summary>
        protected virtual View3D CreateView3DCore()
        {
            SubTransaction subTransaction = new SubTransaction(Document);
            subTransaction.Start();
            View3D view = Document.Create.NewView3D(new XYZ(1, 1, -1));
            subTransaction.Commit();
            return view;
        }

        /// <summary>
        /// True as soon as the document holds any View3D element.
        /// </summary>
        protected virtual bool GetView3DExistsCore()
        {
            IList<Element> elements = new FilteredElementCollector(Document).OfClass(typeof(View3D)).ToElements();
            bool result = elements.Count > 0;
            return result;
        }

        /// <summary>
        /// Regenerates first so the result elements are current. Then it turns on the result
        /// categories in the chosen views and can zoom to the result elements. It regenerates again
        /// at the end so the visibility changes take effect.
        /// </summary>
        public virtual void OnShowResults()
        {
            Document.Regenerate();

            // Unless all views are used, this is the Results list itself, so a newly created 3D
            // view below is appended to Results.Views.
            List<View> views = Results.Views;
            if (ShowCategoriesInAllViews)
            {
                IList<Element> elements = new FilteredElementCollector(Document).OfClass(typeof(View)).ToElements();
                views = new List<View>(elements.AsEnumerable<View>());
            }

            if (CreateNewView3DIfNotExists && !GetView3DExistsCore())
            {
                View3D view = CreateView3DCore();
                views.Add(view);
            }

            List<Category> categories = new List<Category>();
            foreach (BuiltInCategory category in Results.Categories)
            {
                Category c = null;
                // Categories the document does not have come back null and are skipped.
                c = Document.Settings.Categories[category];
                if (c != null)
                    categories.Add(c);
            }

            foreach (View view in views)
            {
                foreach (Category category in categories)
                {
                    // Visibility is set only where the view allows control over that category,
                    // because setting it elsewhere is rejected.
                    if (category.get_AllowsVisibilityControl(view))
                    {
                        view.setVisibility(category, true);
                    }
                }
            }

            if (FindGoodView)
            {
                var ecSet = new ElementSet();
                foreach (Element e in Results.Elements)
                    ecSet.Insert(e);
                // Passes every result element to ShowElements so the view frames them together.
                UIDocument.ShowElements(ecSet);
            }

            Document.Regenerate();
        }

        /// <summary>
        /// Answers any dialog with OK; the returned flag is not used.
        /// </summary>
        protected virtual void OnShowResultsDialogBoxShowing(object sender, DialogBoxShowingEventArgs e)
        {
            bool r = e.OverrideResult((int)TaskDialogResult.Ok);

            r.GetType();
        }

        /// <summary>
        /// Returns the first level found at elevation 0, creating a new level at elevation 0 only
        /// when the model has no such level.
        /// </summary>
        public virtual Level GetLevelZero()
        {
            // The exact type check skips any subclass of Level. ProjectElevation is compared
            // exactly with 0.0, so a level at 0.0001 does not count.
            FilteredElementIterator iterator = new FilteredElementCollector(Document).OfClass(typeof(Level)).GetElementIterator();

            Level zeroLevel = null;

            while (iterator.MoveNext())
            {
                if (iterator.Current.GetType() == typeof(Level))
                {
                    Level level = (Level)iterator.Current;

                    if (level.ProjectElevation == 0.0)
                    {
                        zeroLevel = level;
                        break;
                    }
                }
            }

            if (zeroLevel == null)
                zeroLevel = Document.Create.NewLevel(0.0);

            return zeroLevel;
        }

        #endregion // Find bridge methods
        #endregion // IREXExtension Interface
        #endregion // Methods


        #region Concept

        #region IREXExtension Interface

        public virtual bool OnCanRun()
        {
            return true;
        }

        /// <summary>
        /// Update runs only if Create succeeded, and both serializations run only if both
        /// succeeded. Bridge elements are written before the road data.
        /// </summary>
        public virtual void OnRun()
        {
            if (Extension.IsBridgeExtension)
            {
                bool result = Factory.Create(Extension.Bridge);
                if (result)
                {
                    result = Factory.Update(Extension.Bridge);
                }

                if (result)
                {
                    Extension.Data.Serialize(BDataSerializationType.BridgeElements);
                    Extension.Data.Serialize(BDataSerializationType.RoadAnbrinoZa);
                }

            }
        }

        #endregion


        #region IREXExtension Interface
        public virtual bool OnCanClose()
        {
            return true;
        }

        public virtual bool OnCanClose(REXCanCloseType Type)
        {
            return true;
        }

        /// <summary>
        /// Documents are closed first because the temp copies are still open. Any error deleting
        /// the folder is ignored, so closing always completes.
        /// </summary>
        public virtual void OnClose()
        {
            CloseAllDocuments();

            try
            {
                Directory.Delete(Extension.TempPath, true);
            }
            catch (System.Exception ex)
            {
                Type t = ex.GetType();
            }
        }

        public virtual void OnPreferencesChanged()
        {
        }

        public virtual string OnGetText(string Name)
        {
            return "";
        }

        public virtual void OnActivateLayout(REXLayoutItem LItem, bool Activate)
        {
        }

        public virtual void OnErrorSelected(REXErrorsEventArgs e)
        {
        }

        public virtual object OnCommand(ref REXCommand CommandStruct)
        {
            return null;
        }

        public virtual object OnEvent(ref REXEvent EventStruct)
        {
            return null;
        }
        #endregion

        public virtual void OnUpdateDialogs()
        {
        }

        public virtual bool OnDataLoad()
        {
            return true;
        }

        public virtual void OnDataLoaded(bool Result)
        {
        }

        public virtual bool OnDataSave()
        {
            return true;
        }

        public virtual void OnDataSaved(bool Result)
        {
        }

        public virtual bool OnClear(out bool Implemented)
        {
            Implemented = false;
            return true;
        }

        public virtual bool OnLoadTemplate()
        {
            return true;
        }

        public virtual bool OnSaveTemplate()
        {
            return true;
        }
        
        public virtual UIApplication UIApplication
        {
            get
            {
                // Read through ThisExtension instead of AccessRef.
                return ThisExtension.Revit.UIApplication;
            }
        }

        public virtual UIDocument UIDocument
        {
            get
            {
                return ThisExtension.Revit.ActiveUIDocument;
            }
        }



        #region Run and close methods

        /// <summary>
        /// Compares the first eight characters of the build string, read as an integer, with a
        /// fixed threshold. Below it, the first .rte template found is used to create a project,
        /// which is saved as TempPath\temp.rvt and closed. Substring throws on a build string
        /// shorter than eight characters, and Int32.Parse throws FormatException on non-digits.
        /// </summary>
        public virtual void AfterOnRun()
        {
            if (Int32.Parse(Application.VersionBuild.Substring(0, 8)) < 20100615)
            {
                string[] files = Directory.GetFiles(Application.FamilyTemplatePath, "*.rte");

                // With no template file, nothing is created.
                if (files.Length > 0)
                {
                    Document doc = Application.NewProjectDocument(files[0]);
                    string path = System.IO.Path.Combine(Extension.TempPath, "temp.rvt");
                    doc.SaveAs(path);
                    doc.Close(false);
                }
            }
        }

        /// <summary>
        /// Subscribed here and removed in AfterOnClose, so the two calls must be paired to avoid
        /// leaving the handler attached after the extension closes.
        /// </summary>
        public virtual void BeforeOnRun()
        {
            Application.FailuresProcessing += OnApplicationFailuresProcessing;
        }

        public virtual void AfterOnClose()
        {
            Application.FailuresProcessing -= OnApplicationFailuresProcessing;
        }

        public virtual void BeforeOnClose()
        {
        }

        /// <summary>
        /// Deletes every warning before the host shows it; only warnings are affected here.
        /// </summary>
        protected virtual void OnApplicationFailuresProcessing(object sender, Autodesk.Revit.DB.Events.FailuresProcessingEventArgs e)
        {
            FailuresAccessor failuresAccessor = e.GetFailuresAccessor();
            failuresAccessor.DeleteAllWarnings();
        }
        #endregion // Run and close methods

        #endregion // Concept

        /// <summary>
        /// Answers every load conflict by continuing the load and overwriting parameter values. For
        /// shared families the source is left as given. The private constructor makes Default the
        /// only instance.
        /// </summary>
        public class FamilyLoadOptions : IFamilyLoadOptions
        {
            public static readonly FamilyLoadOptions Default = new FamilyLoadOptions();

            private FamilyLoadOptions()
            {
            }

            public bool OnFamilyFound(bool familyInUse, ref bool overwriteParameterValues)
            {
                overwriteParameterValues = true;
                return true;
            }

            public bool OnSharedFamilyFound(Family sharedFamily, bool familyInUse, ref FamilySource source, ref bool overwriteParameterValues)
            {
                overwriteParameterValues = true;
                return true;
            }
        }
    }
}
