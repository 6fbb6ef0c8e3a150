/*
 * Links a bridge element to the Revit family instance that represents it. The default family path
 * and image come from DefaultBothCore, which subclasses refill through UpdateDefaultFamilyPaths,
 * and the user's family and type names on the element override them. Create places an instance
 * through the factory, stores its id, turns it and writes the element's parameters; Update
 * recreates a missing instance or else swaps its type and rewrites parameters. RefreshFromFamily
 * copies the placed instance's family and type names back into the element, and ValidateCore
 * checks values only once a family document can be found. The stored instance id is the shared
 * state: every instance-based member looks the instance up again from it on each call.
 */
namespace REX.Bridges.Common.Bridge.Revit
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Drawing;
    using System.IO;
    using System.Linq;
    using System.Runtime.Serialization;
    using System.Text;
    using Autodesk.Revit.DB;
    using Autodesk.REX.Common;
    using REX.Bridges.Common.Collections;
    using REX.Bridges.Common.Extension;
    using REX.Bridges.Common.Extension.Revit;
    using REX.Bridges.Common.Utilities;

    /// <summary>
    /// The Revit side of a bridge element: the family it is placed from (its default path follows the element's
    /// categories), the family instance it became, and the element's parameters written to that instance.
    /// </summary>
    public abstract class BElementRevit<T> : BExtensionChildObject, IBElementRevitExtended where T : BElement
    {
        #region Fields

        /// <summary>
        /// Starts at the shared default-path instance until UpdateDefaultFamilyPaths picks one for
        /// the element's categories.
        /// </summary>
        private BDefaultPathRevit _DefaultBoth = BDefaultPathRevit.Instance;
        /// <summary>
        /// The element id of the placed instance; -1 (or any value not above zero) means no
        /// instance, so FamilyInstance returns null.
        /// </summary>
        private int _FamilyInstanceId = -1;
        /// <summary>
        /// True by default, so a newly created instance is rotated to the element's azimuth unless
        /// a subclass turns this off.
        /// </summary>
        private bool _DoResetLocationAndRotation = true;

        #endregion

        #region Constructors

        /// <summary>
        /// The element becomes the extension parent, which the Element property casts back to T.
        /// </summary>
        protected BElementRevit(T element)
            : base(element)
        {
        }

        #endregion

        #region Events

        public event EventHandler MoreParametersChanged;

        #endregion

        #region Context

        /// <summary>
        /// The base class accepts initialization in every case; subclasses may refuse.
        /// </summary>
        public virtual bool CanInitialize()
        {
            return true;
        }

        public virtual bool CanInitialize(SerializationInfo info, StreamingContext context)
        {
            return true;
        }

        /// <summary>
        /// Chooses the default family for the element's categories before anything reads the family
        /// paths.
        /// </summary>
        public virtual void Initialize()
        {
            UpdateDefaultFamilyPaths();
        }

        public REXInterfaceType Context
        {
            get { return REXInterfaceType.Revit; }
        }

        #endregion

        #region Element

        public T Element
        {
            // Null when the parent object is not a T.
            get { return ExtensionParentObject as T; }
        }

        /// <summary>
        /// Explicit implementation so callers of the non-generic interface get the same element as
        /// a BElement.
        /// </summary>
        BElement IBElementRevit.Element
        {
            get { return Element; }
        }

        public virtual BExtensionRevit ExtensionRevit
        {
            get { return Extension.ExtensionRevit; }
        }

        public virtual BFactoryRevit Factory
        {
            get { return ExtensionRevit.Factory; }
        }

        public virtual Autodesk.Revit.ApplicationServices.Application Application
        {
            get { return ExtensionRevit.Application; }
        }

        #endregion

        #region Family

        /// <summary>The family the element is placed from when the user picked none; set by UpdateDefaultFamilyPaths.</summary>
        protected BDefaultPathRevit DefaultBothCore
        {
            get { return _DefaultBoth; }
            set { _DefaultBoth = value; }
        }

        /// <summary>Chooses DefaultBothCore from the element's categories.</summary>
        protected virtual void UpdateDefaultFamilyPaths()
        {
        }

        public virtual string DefaultFamilyPath
        {
            get
            {
                // Refreshed on every read so the default follows any change of the element's
                // categories.
                UpdateDefaultFamilyPaths();
                return DefaultBothCore.GetFamily(Element.Bridge);
            }
        }

        public virtual string DefaultFamilyName
        {
            // Null when DefaultFamilyPath is null.
            get { return Path.GetFileNameWithoutExtension(DefaultFamilyPath); }
        }

        public virtual Image DefaultImage
        {
            get
            {
                UpdateDefaultFamilyPaths();
                string path = DefaultBothCore.GetImage(Element.Bridge);
                // Null when the default image file does not exist.
                return File.Exists(path) ? Image.FromFile(path) : null;
            }
        }

        public virtual string FamilyDirectoryPath
        {
            get { return Path.GetDirectoryName(DefaultFamilyPath); }
        }

        /// <summary>The element's family name when the user picked one, else the default family.</summary>
        public virtual string FamilyName
        {
            // An empty element family name means none was picked, so the default family's name is
            // shown.
            get { return string.IsNullOrEmpty(Element.FamilyName) ? DefaultFamilyName : Element.FamilyName; }
        }

        public virtual string FamilyFilePath
        {
            get
            {
                // With no picked family the default path is used unchanged.
                if (string.IsNullOrEmpty(Element.FamilyName))
                {
                    return DefaultFamilyPath;
                }
                // A picked family is looked for beside the default family, e.g. a default in
                // "Families" and a family name "PierA" give "Families\PierA.rfa".
                return Path.Combine(FamilyDirectoryPath, Element.FamilyName + ".rfa");
            }
        }

        /// <summary>
        /// Scans the default family's folder on each read, so the list reflects the files present
        /// now.
        /// </summary>
        public virtual ReadOnlyCollection<string> FamilyNames
        {
            get
            {
                List<string> names = new List<string>();
                string directory = FamilyDirectoryPath;
                if (!string.IsNullOrEmpty(directory) && Directory.Exists(directory))
                {
                    foreach (string file in Directory.GetFiles(directory, "*.rfa"))
                    {
                        names.Add(Path.GetFileNameWithoutExtension(file));
                    }
                }
                // The current family name is put first when its file is not in the folder, so
                // FamilyNameIndex finds it there.
                if (!names.Contains(FamilyName))
                {
                    names.Insert(0, FamilyName);
                }
                return names.AsReadOnly();
            }
        }

        /// <summary>
        /// Rebuilds FamilyNames on each read.
        /// </summary>
        public virtual int FamilyNameIndex
        {
            get { return FamilyNames.IndexOf(FamilyName); }
        }

        public virtual ReadOnlyCollection<string> FamilyTypeNames
        {
            get
            {
                string path = FamilyFilePath;
                if (File.Exists(path))
                {
                    // Only an existing file is asked for its types; otherwise the list is empty.
                    return ExtensionRevit.GetFamilyTypeNames(path);
                }
                return new List<string>().AsReadOnly();
            }
        }

        public virtual string FamilyTypeName
        {
            get
            {
                // The picked type name wins; otherwise the file's first type, and with no types
                // found the family name itself.
                if (!string.IsNullOrEmpty(Element.FamilyTypeName))
                {
                    return Element.FamilyTypeName;
                }
                ReadOnlyCollection<string> names = FamilyTypeNames;
                return names.Count > 0 ? names[0] : FamilyName;
            }
        }

        public virtual int FamilyTypeNameIndex
        {
            // Can be -1 when the type name fell back to the family name and the file lists no such
            // type.
            get { return FamilyTypeNames.IndexOf(FamilyTypeName); }
        }

        public virtual Image FamilyImage
        {
            get
            {
                string path = FamilyFilePath;
                if (File.Exists(path))
                {
                    // The family's own preview image when it has one, else the default image,
                    // which may be null.
                    BFamilyRevitData data = ExtensionRevit.GetFamilyData(path);
                    if (data != null && data.Image != null)
                    {
                        return data.Image;
                    }
                }
                return DefaultImage;
            }
        }

        /// <summary>The family the instance is created from.</summary>
        public virtual string CreateFamilyFilePath
        {
            get { return FamilyFilePath; }
        }

        public virtual string CreateFamilyTypeName
        {
            get { return FamilyTypeName; }
        }

        /// <summary>The parameters of the family beyond the element's own.</summary>
        public virtual BReadOnlyCollection<IBParameter> MoreParameters
        {
            // The base element adds no extra parameters; subclasses override this.
            get
            {
                List<IBParameter> result = new List<IBParameter>();
                return new BReadOnlyCollection<IBParameter>(result);
            }
        }

        /// <summary>
        /// Subclasses call this when their MoreParameters list changes so listeners can reread it.
        /// </summary>
        protected virtual void OnMoreParametersChanged()
        {
            if (MoreParametersChanged != null)
            {
                MoreParametersChanged(this, EventArgs.Empty);
            }
        }

        #endregion

        #region Family instance

        public virtual int FamilyInstanceId
        {
            get { return _FamilyInstanceId; }
            set
            {
                // The change handler runs only when the id really changes, not on a repeated
                // assignment of the same id.
                if (_FamilyInstanceId != value)
                {
                    _FamilyInstanceId = value;
                    OnFamilyInstanceChanged();
                }
            }
        }

        public virtual FamilyInstance FamilyInstance
        {
            // Looks the instance up again on each read, so it is null once the id is unset.
            get { return FamilyInstanceId > 0 ? ExtensionRevit.GetFamilyInstance(FamilyInstanceId) : null; }
        }

        /// <summary>The document of the family the instance comes from (for a mass element, its mass family).</summary>
        public virtual Document FamilyDocument
        {
            get
            {
                // A mass element answers with its mass family document instead of the family file.
                IBElementRevitMass mass = this as IBElementRevitMass;
                if (mass != null)
                {
                    return mass.MassFamilyDocument;
                }
                string path = CreateFamilyFilePath;
                // Null when the family file is missing.
                return File.Exists(path) ? ExtensionRevit.GetDocument(path) : null;
            }
        }

        protected virtual void OnFamilyInstanceChanged()
        {
        }

        /// <summary>Whether a new instance moves back to the element's location and rotation.</summary>
        protected bool DoResetLocationAndRotationCore
        {
            get { return _DoResetLocationAndRotation; }
            set { _DoResetLocationAndRotation = value; }
        }

        public virtual bool IsCreateable
        {
            // Only elements marked as creatable get an instance of their own.
            get { return Element is IBCreatableElement; }
        }

        #endregion

        #region Create, update

        public virtual bool Create()
        {
            if (!IsCreateable)
            {
                // A non-creatable element counts as created so callers treat it as success.
                return true;
            }
            // The factory reads the default family, so it is refreshed for the element's current
            // categories first.
            UpdateDefaultFamilyPaths();
            bool created;
            // The factory reports through created whether it made the instance; when it did not,
            // no id is stored and no parameters are written.
            FamilyInstance familyInstance = Factory.CreateFamilyInstance(Element, out created);
            if (created && familyInstance != null)
            {
                // Storing the id first lets the parameter writing below find the instance through
                // FamilyInstance.
                FamilyInstanceId = familyInstance.Id.IntegerValue;
                // turned to the element's azimuth (clockwise from north; the host turns counter-clockwise)
                LocationPoint point = familyInstance.Location as LocationPoint;
                // Only point-placed instances are turned; the axis is a vertical line through the
                // placement point.
                if (DoResetLocationAndRotationCore && point != null)
                    point.Rotate(Application.Create.NewLineBound(point.Point, point.Point + XYZ.BasisZ), -Element.AzimuthCreateValue);
                // Creation fails when writing parameters fails, even though the instance already
                // exists.
                created &= UpdateInstanceParameters();
            }
            return created;
        }

        public virtual bool Update()
        {
            // A missing instance, whether never created or deleted, is created again.
            if (FamilyInstance == null)
            {
                return Create();
            }
            bool result = UpdateFamilySymbol();
            // The non-short-circuit &= runs the parameter writing even when the type swap failed;
            // either failure makes the result false.
            result &= UpdateInstanceParameters();
            return result;
        }

        /// <summary>Puts the instance on the family type the element names.</summary>
        public virtual bool UpdateFamilySymbol()
        {
            FamilyInstance familyInstance = FamilyInstance;
            if (familyInstance == null)
            {
                return false;
            }
            FamilySymbol symbol = ExtensionRevit.GetFamilySymbol(CreateFamilyFilePath, CreateFamilyTypeName);
            // The type is assigned only when it differs, so an unchanged type is not reassigned.
            if (symbol != null && familyInstance.Symbol != symbol)
            {
                familyInstance.Symbol = symbol;
            }
            // True when the named type was found, whether or not the instance was changed.
            return symbol != null;
        }

        /// <summary>Writes the element's parameters (in the interface units) to the instance's parameters of the same names.</summary>
        protected virtual bool UpdateInstanceParameters()
        {
            FamilyInstance familyInstance = FamilyInstance;
            if (familyInstance == null)
            {
                return false;
            }
            // Both the element's parameters and its extra parameters are written, matched by name.
            foreach (IBParameter parameter in Element.GetParameters().Concat(Element.GetMoreParameters()))
            {
                if (parameter != null && !string.IsNullOrEmpty(parameter.Name))
                {
                    Parameter instanceParameter = familyInstance.get_Parameter(parameter.Name);
                    // Instance parameters missing from the family or read-only are skipped
                    // silently.
                    if (instanceParameter != null && !instanceParameter.IsReadOnly)
                    {
                        instanceParameter.Set(Element.GetCreateInterfaceValue(parameter));
                    }
                }
            }
            // Skipped parameters do not fail the update; only a missing instance does.
            return true;
        }

        /// <summary>Writes the value to the family parameter of the parameter's name in the family document.</summary>
        protected virtual bool SetFamilyParameter(IBParameter parameter, double value)
        {
            Document familyDocument = FamilyDocument;
            // No family document or no parameter means nothing is written and false is returned.
            if (familyDocument == null || parameter == null)
            {
                return false;
            }
            Factory.SetFamilyParameter(familyDocument, parameter, value);
            return true;
        }

        public virtual bool CanRefresh()
        {
            // Refreshing needs a placed instance to read from.
            return FamilyInstance != null;
        }

        /// <summary>Reads the family and type of the placed instance back into the element.</summary>
        public virtual void Refresh()
        {
            RefreshFromFamily();
        }

        public virtual void RefreshFromFamily()
        {
            FamilyInstance familyInstance = FamilyInstance;
            if (familyInstance != null && familyInstance.Symbol != null)
            {
                // Compared with FamilyName, which falls back to the default, so an instance of the
                // default family leaves the element's family name as it was.
                if (familyInstance.Symbol.Family != null && familyInstance.Symbol.Family.Name != FamilyName)
                {
                    Element.FamilyName = familyInstance.Symbol.Family.Name;
                }
                // The type name is compared the same way, so a type equal to the fallback type is
                // not written back.
                if (familyInstance.Symbol.Name != FamilyTypeName)
                {
                    Element.FamilyTypeName = familyInstance.Symbol.Name;
                }
            }
        }

        #endregion

        #region Validation

        public virtual bool Validate(BElementMessages validationMessages)
        {
            // The base element has nothing to check; subclasses build their parameter list and
            // call ValidateCore.
            return true;
        }

        /// <summary>Checks each value against the family: a family parameter the value cannot be given is an error.</summary>
        protected virtual bool ValidateCore(BElementMessages validationMessages, List<BValidationParameterRevit> parameters)
        {
            bool result = true;
            Document familyDocument = FamilyDocument;
            if (familyDocument == null)
            {
                // Without a family document there is nothing to check against, so validation
                // passes.
                return result;
            }
            foreach (BValidationParameterRevit parameter in parameters)
            {
                // Each value that is NaN or infinite adds a message such as "Width: NaN" and fails
                // validation; checking continues so every bad value is reported.
                if (double.IsNaN(parameter.Value) || double.IsInfinity(parameter.Value))
                {
                    validationMessages.Add(Element, parameter.Text + ": " + parameter.Value);
                    result = false;
                }
            }
            return result;
        }

        #endregion

        public virtual string DumpInformation()
        {
            StringBuilder result = new StringBuilder();
            // A null element is printed as an empty name rather than throwing.
            result.AppendLine("Element: " + (Element != null ? Element.Name : null));
            result.AppendLine("FamilyFilePath: " + FamilyFilePath);
            result.AppendLine("FamilyTypeName: " + FamilyTypeName);
            result.AppendLine("FamilyInstanceId: " + FamilyInstanceId);
            return result.ToString();
        }
    }
}
