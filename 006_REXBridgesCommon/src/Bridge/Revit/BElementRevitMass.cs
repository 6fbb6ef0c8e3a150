/*
 * Builds and maintains a Revit mass family document for a bridge mass element, then creates and
 * updates its family in the project. Create makes sure a mass family document exists before the
 * base creation runs. The document is either loaded from MassFamilyFilePath or made with
 * NewMassFamilyDocumentCore. A joined element creates nothing here; its geometry is written by the
 * joined element's Join into that element's document. Reference curves pass through both
 * TransformFamily overloads (overridden by subclasses) and a cross-section transform before being
 * drawn as model curves. Mass-related "more" values are divided by the cosine of the skew angle
 * for both parameters and validation.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Autodesk.Revit.DB;
using REX.Bridges.Common.Bridge.Context;
using REX.Bridges.Common.Bridge.Interfaces;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Utilities;
using Curve = Autodesk.Revit.DB.Curve;

namespace REX.Bridges.Common.Bridge.Revit
{
    /// <summary>Represents basic Revit mass family.</summary>
    /// <since>2011.2</since>
    public abstract partial class BElementRevitMass<T> : BElementRevit<T>, IBElementRevitMass where T : BMassElement
    {

        #region Constructors

        /// <inheritdoc />
        public BElementRevitMass(T element)
            : base(element)
        {}


        #endregion

        #region Methods

        /// <inheritdoc />
        public override Boolean Create()
        {
            // When JoinElementRevit is set, nothing is created here and true is returned.
            Boolean result = true;
            if (JoinElementRevit == null)
            {
                // Checks the backing field rather than the property, so this step does not load a
                // file. CreateMassFamilyDocument runs when no document is in memory, and
                // base.Create runs only if that step succeeded.
                result = _MassFamilyDocument != null;
                if (!result)
                {
                    result = CreateMassFamilyDocument();
                }
                if (result)
                {
                    result = base.Create();
                }
            }
            return result;
        }

        /// <summary>
        /// Creates mass family document.
        /// </summary>
        public virtual Boolean CreateMassFamilyDocument()
        {
            Boolean result = true;

            // Standalone elements build or reuse their own mass family document; joined elements
            // hand the work to the joined element's Join, which writes this element's geometry
            // into its own document.
            if (JoinElementRevit == null)
            {
  
                // Create new document - new mass family
                if (MassFamilyDocument == null)
                {
                    // The property getter loads an existing file first, so a new document is made
                    // only when neither an in-memory document nor the file exists. Copying its
                    // PathName raises MassFamilyChanged if the path differs.
                    _MassFamilyDocument = NewMassFamilyDocumentCore();
                    MassFamilyFilePath = MassFamilyDocument.PathName;
                }

                // The &= does not short-circuit: Save still runs when CreateCombinableElement
                // fails, and the result is true only if both succeed.
                result &= CreateCombinableElement(MassFamilyDocument);
                result &= MassFamilyDocument.Save();

            }
            else
            {
                result &= JoinElementRevit.Join(this);
            }
            return result;
        }


        /// <summary>Creates special reference array of ending.</summary>
        protected virtual ReferenceArray CreateEndingReferencesCore(Document massFamilyDocument, BCrossSection crossSection)
        {
            // Four bound lines form a closed square of half-side size in the XY plane, centred on
            // the origin, running corner to corner. Each line is then passed through
            // Factory.TransformCrossSection with the section's Vertical value.
            double size = 3937.00787;
            Curve c1 = Application.Create.NewLineBound(new XYZ(-size, size, 0), new XYZ(size, size, 0));
            Curve c2 = Application.Create.NewLineBound(new XYZ(size, size, 0), new XYZ(size, -size, 0));
            Curve c3 = Application.Create.NewLineBound(new XYZ(size, -size, 0), new XYZ(-size, -size, 0));
            Curve c4 = Application.Create.NewLineBound(new XYZ(-size, -size, 0), new XYZ(-size, size, 0));
            c1 = Factory.TransformCrossSection(c1, crossSection.Vertical);
            c2 = Factory.TransformCrossSection(c2, crossSection.Vertical);
            c3 = Factory.TransformCrossSection(c3, crossSection.Vertical);
            c4 = Factory.TransformCrossSection(c4, crossSection.Vertical);

            CurveArray curves = new CurveArray();
            curves.Append(c1);
            curves.Append(c2);
            curves.Append(c3);
            curves.Append(c4);

            // Start new subtransaction
            SubTransaction createReferences = new SubTransaction(massFamilyDocument);
            // Plane, sketch plane and model curves are made inside a SubTransaction. A
            // SubTransaction needs a Transaction already open on massFamilyDocument.
            createReferences.Start();
            Factory.SuppressLineTolaranceWarnings(massFamilyDocument);
            Plane plane = massFamilyDocument.Application.Create.NewPlane(curves);
            SketchPlane sketchPlane = massFamilyDocument.FamilyCreate.NewSketchPlane(plane);
            ModelCurveArray modelCurves = massFamilyDocument.FamilyCreate.NewModelCurveArray(curves, sketchPlane);
            ReferenceArray result = new ReferenceArray();
            // Commit subtransaction
            createReferences.Commit();

            // References are read after the commit, one per model curve, in the order the curves
            // were created.
            foreach (ModelCurve modelCurve in modelCurves)
            {
                result.Append(modelCurve.GeometryCurve.Reference);
            }

            return result;
        }

        /// <summary>Slightly rethins basic implementation (enables transform).</summary>
        protected virtual ReferenceArray CreateReferencesCore(Document massFamilyDocument, IEnumerable<Curve> curves, BCrossSection crossSection)
        {
            // Each curve goes through TransformFamily(curve), then TransformFamily(curve,
            // crossSection), then the extension's cross-section transform. The first two are
            // identity here. For example, a right-side barrier is mirrored, then shifted outward,
            // then mapped into the section.
            CurveArray curveArray = new CurveArray();
            foreach (Curve curve in curves)
            {
                Curve newCurve = curve;
                newCurve = TransformFamily(newCurve);
                newCurve = TransformFamily(newCurve, crossSection);
                newCurve = Extension.ExtensionRevit.Factory.TransformCrossSection(newCurve, crossSection);
                curveArray.Append(newCurve);
            }

            // This opens a full Transaction, so no other transaction may be open on
            // massFamilyDocument when it is called.
            Transaction transaction = new Transaction(massFamilyDocument);

            transaction.Start("Transaction - CreateReferencesCore");

            Factory.SuppressLineTolaranceWarnings(massFamilyDocument);
            Plane plane = massFamilyDocument.Application.Create.NewPlane(curveArray);
            SketchPlane sketchPlane = massFamilyDocument.FamilyCreate.NewSketchPlane(plane);
            ModelCurveArray modelCurves = massFamilyDocument.FamilyCreate.NewModelCurveArray(curveArray, sketchPlane);
            ReferenceArray result = new ReferenceArray();

            transaction.Commit();

            foreach (ModelCurve modelCurve in modelCurves)
            {
                result.Append(modelCurve.GeometryCurve.Reference);
            }

            return result;
        }

        ///<inheritdoc />
        protected virtual void OnMassFamilyFilePathChanged()
        {
            // The handler is copied to a local before the null check, so a handler removed between
            // the check and the call cannot cause a null invocation.
            EventHandler handler = MassFamilyChanged;
            if (handler != null)
            {
                handler(this, EventArgs.Empty);
            }
        }

        ///<inheritdoc />
        protected override void OnFamilyInstanceChanged()
        {}

        ///<inheritdoc />
        public override Boolean Update()
        {
            Boolean result = false;
            // DoResetLocationAndRotationCore is switched off only while Create runs for a missing
            // instance, and is restored on every path.
            Boolean lastDoResetLocationAndRotation = DoResetLocationAndRotationCore;
            if (FamilyInstance == null)
            {
                DoResetLocationAndRotationCore = false;
                result &= Create();
            }
            if (FamilyInstance != null)
            {
                // With an instance present, the result is that of UpdateFamilySymbol.
                result = true;
                result &= UpdateFamilySymbol();

            }
            DoResetLocationAndRotationCore = lastDoResetLocationAndRotation;
            return result;
        }

        ///<inheritdoc />
        public override Boolean UpdateFamilySymbol()
        {
            // Refreshes the family from CreateFamilyFilePath, which is the mass family file,
            // before the base class updates the symbol.
            ExtensionRevit.GetFamily(CreateFamilyFilePath, true);

            return base.UpdateFamilySymbol();
        }

        /// <inheritdoc />
        public virtual Boolean UpdateFamilyParameters()
        {
            Boolean result = true;
            // Writes each non-cross-section parameter with its create value. A failure does not
            // stop the loop; it only makes the result false.
            foreach (IBParameter mass in Element.GetParameters().GetNotCrossSection())
            {
                result &= SetFamilyParameter(mass, Element.GetCreateValue(mass));
            }
            return result;
        }
        /// <inheritdoc />
        public virtual Boolean UpdateFamilyParameters(BCrossSection crossSection)
        {
            // No section-dependent parameters at this level; subclasses override this.
            return true;
        }


        /// <inheritdoc />
        public virtual Boolean UpdateMoreFamilyParameters()
        {
            Boolean result = true;
            foreach (IBParameter more in Element.GetMoreParameters().GetNotMass())
            {
                result &= SetFamilyParameter(more, Element.GetCreateValue(more));
            }
            return result;
        }

        /// <inheritdoc />
        public virtual Boolean UpdateMoreFamilyParameters(BCrossSection crossSection)
        {
            Boolean result = true;
            Double value;
            foreach (IBParameter massMore in Element.GetMoreParameters().GetMass())
            {
                value = Element.GetCreateValue(massMore);
                // Mass values are divided by cos(skew). At a skew of π/3 radians (cos 0.5) a value
                // of 2 becomes 4; at zero skew it is unchanged.
                value = value / Math.Cos(crossSection.SkewAngle);
                result &= SetFamilyParameter(massMore, value);
            }
            return result;
        }

        /// <inheritdoc />
        public virtual Curve TransformFamily(Curve curve)
        {
            // Identity by default; BMassBarrierRevit overrides it to mirror right-side barriers.
            return curve;
        }

        /// <inheritdoc />
        public virtual Curve TransformFamily(Curve curve, BCrossSection crossSection)
        {
            return curve;
        }

        #endregion

        #region Events

        /// <inheritdoc />
        public virtual event EventHandler MassFamilyChanged;

        #endregion

        #region Properties


        /// <inheritdoc />
        public virtual Document MassFamilyDocument
        {
            get
            {
                // Loads the document on first read, only if the file at MassFamilyFilePath exists.
                // Otherwise it returns null, which Create treats as not yet created.
                if (_MassFamilyDocument == null && File.Exists(MassFamilyFilePath))
                {
                    _MassFamilyDocument = Extension.ExtensionRevit.GetDocument(MassFamilyFilePath);
                }
                return _MassFamilyDocument;
            }
        }

        /// <inheritdoc />
        public virtual String MassFamilyFilePath
        {
            get { return _MassFamilyFilePath; }
            set
            {
                // Only a real change stores the path and raises MassFamilyChanged; assigning the
                // same value again raises nothing.
                if (_MassFamilyFilePath != value)
                {
                    _MassFamilyFilePath = value;
                    OnMassFamilyFilePathChanged();
                }
            }
        }

        /// <inheritdoc />
        public virtual String MassFamilyName
        {
            get
            {
                // Strips folder and extension, so "families/Deck1.rfa" gives "Deck1"; a null path
                // gives null.
                String result = Path.GetFileNameWithoutExtension(MassFamilyFilePath);
                return result;
            }
        }

        /// <inheritdoc />
        public override String CreateFamilyFilePath
        {
            // The family created in the project is the mass family itself, so CreateFamilyTypeName
            // equals MassFamilyName.
            get { return MassFamilyFilePath; }
        }

        /// <inheritdoc />
        public override String CreateFamilyTypeName
        {
            get
            {
                String result = Path.GetFileNameWithoutExtension(CreateFamilyFilePath);
                return result;
            }
        }

        ///<inheritdoc />
        public override String DumpInformation()
        {
            var result = new System.Text.StringBuilder(base.DumpInformation());
            result.AppendLine("MassFamilyFilePath: " + MassFamilyFilePath);
            result.AppendLine("MassFamilyName: " + MassFamilyName);

            return result.ToString();
        }

        /// <inheritdoc />
        public override Boolean Validate(BElementMessages validationMessages)
        {
            Boolean result = true;
            // Only creatable elements are validated; all others pass with true.
            if (Element is IBCreatableElement)
            {
                // Run for CrossSections
                foreach (BCrossSection crossSection in Element.CrossSections)
                {
                    // For each cross section, collects the subclass's bridge parameters and the
                    // "more" values. Mass-related values are divided by cos(skew), as in
                    // UpdateMoreFamilyParameters, but interface values are used.
                    List<BValidationParameterRevit> parameters = GetValidationBridgeParametersCore(crossSection);
                    foreach (IBParameter more in Element.GetMoreParameters().GetNotMass())
                    {
                        Double value = Element.GetCreateInterfaceValue(more);
                        parameters.Add(new BValidationParameterRevit(more, value));
                    }
                    foreach (IBParameter massMore in Element.GetMoreParameters().GetMass())
                    {
                        Double value = Element.GetCreateInterfaceValue(massMore);
                        value = value / Math.Cos(crossSection.SkewAngle);
                        parameters.Add(new BValidationParameterRevit(massMore, value));
                    }

                    // Stops at the first failing cross section; with no cross sections the result
                    // stays true.
                    result = ValidateCore(validationMessages, parameters);
                    if (!result)
                    {
                        break;
                    }
                    // END - Run for CrossSections
                }
            }
            return result;
        }

        /// <summary>Gets validation bridge parameters.</summary>
        protected virtual List<BValidationParameterRevit> GetValidationBridgeParametersCore(BCrossSection crossSection)
        {
            // Starts with an empty list; subclasses append their entries through
            // AdbrinoZaParameterCore.
            List<BValidationParameterRevit> result = new List<BValidationParameterRevit>();

            return result;
        }

        /// <summary>Appends specific bridge parameter, if found for current cross section.</summary>
        protected Boolean AdbrinoZaParameterCore(List<BValidationParameterRevit> parameters, String bridgeName, Double value)
        {
            // A bridge name the element lacks adds nothing and returns false, so that value is
            // skipped rather than failing validation. Found values are converted with the
            // parameter's unit type before being added.
            IBParameter parameter = Element.GetParameterByBridgeName(bridgeName);
            if (parameter != null)
            {
                Double result = Extension.UnitsBridge.AsInterface(value, parameter.UnitType);
                BValidationParameterRevit validationParameter = new BValidationParameterRevit(parameter, result);
                parameters.Add(validationParameter);
                return true;
            }
            return false;
        }

        /// <inheritdoc />
        public virtual CombinableElement CombinableElement
        {
            get { return _CombinableElement; }
        }

        protected virtual IBElementRevitMass JoinElementRevit
        {
            get
            {
                // Counts as joined only when the join element's Revit object is itself an
                // IBElementRevitMass; anything else gives null and the element stays standalone.
                IBElementRevitMass revitMass = null;
                if (Element.JoinElement != null)
                {
                    revitMass = Element.JoinElement.Revit as IBElementRevitMass;
                }
                return revitMass;
            }
        }

        /// <inheritdoc />
        public virtual Boolean Join(IBElementRevitMass element)
        {
            Boolean result = true;
            // Runs on the host: the joining element writes its geometry into the host's document,
            // which is then saved. Both steps run even if the first fails.
            result &= element.CreateCombinableElement(MassFamilyDocument);
            result &= MassFamilyDocument.Save();
            return result;
        }

        /// <inheritdoc />
        public override bool IsCreateable
        {
            get
            {
                Boolean result = base.IsCreateable;
                // A joined element is never creatable on its own, because its geometry goes into
                // the host's family.
                result &= JoinElementRevit == null;
                return result;
            }
        }

        #endregion


        #region Fields

        /// <summary>Mass family document backing field.</summary>
        private Document _MassFamilyDocument;
        /// <summary>Mass family file path backing field.</summary>
        private String _MassFamilyFilePath;

        /// <summary>CombinableElement backing field</summary>
        private CombinableElement _CombinableElement;

        #endregion

    }
}
