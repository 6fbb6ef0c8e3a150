using System;
using System.Collections.Generic;
using System.IO;
using Autodesk.Revit.DB;
using REX.Bridges.Common.Geometry;
using Curve = Autodesk.Revit.DB.Curve;

namespace REX.Bridges.Common.Bridge.Revit
{
    // The mass family of a mass element: a new family document named after the element, and in it a loft form
    // through the element's profile placed at each of its cross-sections.
    public abstract partial class BElementRevitMass<T>
    {
        /// <summary>
        /// A new mass family document for the element, saved under the element's mass family name.
        /// </summary>
        protected virtual Document NewMassFamilyDocumentCore()
        {
            Document massFamilyDocument = Factory.CreateMassFamilyDocument();
            Factory.Save(massFamilyDocument, BFormats.MassFamilyName(Element, Element.Bridge.BridgeProduct));
            return massFamilyDocument;
        }

        /// <summary>
        /// Lofts the element's profile (the first closed loop of its family's curves) through its cross-sections.
        /// </summary>
        public virtual Boolean CreateCombinableElement(Document massFamilyDocument)
        {
            Document profileDocument = ExtensionRevit.GetDocument(FamilyFilePath);
            if (profileDocument == null)
            {
                Extension.Errors.AddCouldNotFoundFamilyFile(FamilyFilePath);
                return false;
            }
            List<List<Curve>> loops = Factory.GetCurvesList(profileDocument);
            if (loops.Count == 0)
            {
                return false;
            }

            ReferenceArrayArray profiles = new ReferenceArrayArray();
            foreach (BCrossSection crossSection in Element.CrossSections)
            {
                profiles.Append(CreateReferencesCore(massFamilyDocument, loops[0], crossSection));
            }

            Transaction transaction = new Transaction(massFamilyDocument, "Transaction - CreateCombinableElement");
            transaction.Start();
            try
            {
                _CombinableElement = massFamilyDocument.FamilyCreate.NewLoftForm(true, profiles);
            }
            catch (Exception)
            {
                _CombinableElement = null;
            }
            transaction.Commit();

            if (_CombinableElement == null)
            {
                Extension.Errors.AddRevitWasUnableToCreateLoftFormFor(MassFamilyName);
                return false;
            }
            return true;
        }
    }
}
