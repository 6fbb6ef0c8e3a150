/*
 * Declares the contracts for a bridge element in its Revit context. The base contract ties an
 * element to its owning extension. It offers refresh, validation and selection of a family and
 * type by name or index. The mass contract adds building a mass family document and a combinable
 * element from it, pushing parameter values, and joining with another mass element. The extended
 * contract adds the placed family instance and its family document.
 */
using System;
using System.Collections.ObjectModel;
using System.Drawing;
using Autodesk.Revit.DB;
using REX.Bridges.Common.Bridge.Context;
using REX.Bridges.Common.Collections;
using REX.Bridges.Common.Extension;
using REX.Common;

namespace REX.Bridges.Common.Bridge.Revit
{
    public interface IBElementRevit : IBElementContext, IBExtensionChildObject
    {
        bool CanRefresh();
        string DumpInformation();
        void Initialize();
        void Refresh();
        /// <summary>
        /// Takes a message collection that receives validation output, in addition to the returned
        /// flag.
        /// </summary>
        bool Validate(BElementMessages validationMessages);

        event EventHandler MoreParametersChanged;
        string CreateFamilyFilePath { get; }
        string CreateFamilyTypeName { get; }
        string DefaultFamilyName { get; }
        string DefaultFamilyPath { get; }
        Image DefaultImage { get; }
        BElement Element { get; }
        string FamilyDirectoryPath { get; }
        string FamilyFilePath { get; }
        Image FamilyImage { get; }
        int FamilyInstanceId { get; set; }
        string FamilyName { get; }
        int FamilyNameIndex { get; }
        ReadOnlyCollection<string> FamilyNames { get; }
        string FamilyTypeName { get; }
        int FamilyTypeNameIndex { get; }
        ReadOnlyCollection<string> FamilyTypeNames { get; }
        BReadOnlyCollection<IBParameter> MoreParameters { get; }
    }

    public interface IBElementRevitMass : IBElementContext, IBElementRevit, IBElementRevitExtended
    {
        bool CreateMassFamilyDocument();
        /// <summary>
        /// Receives the family document to build in as an argument, separately from the
        /// MassFamilyDocument property.
        /// </summary>
        bool CreateCombinableElement(Document massFamilyDocument);
        bool UpdateFamilyParameters();
        /// <summary>
        /// This overload takes a given cross-section, unlike the parameterless form.
        /// </summary>
        bool UpdateFamilyParameters(REX.Bridges.Common.Geometry.BCrossSection crossSection);
        bool UpdateMoreFamilyParameters();

        Document MassFamilyDocument { get; }
        string MassFamilyFilePath { get; }
        string MassFamilyName { get; }
        CombinableElement CombinableElement { get; }

        bool Join(IBElementRevitMass element);
    }

  public interface IBElementRevitExtended : IBElementContext, IBElementRevit
  {
    Autodesk.Revit.DB.FamilyInstance FamilyInstance { get; }
    Autodesk.Revit.DB.Document FamilyDocument { get; }
  }
}
