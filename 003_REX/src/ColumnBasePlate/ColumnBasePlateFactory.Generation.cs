using System;
using System.Collections.Generic;
using System.IO;
using Autodesk.Revit.DB;
using Autodesk.REX.Common;
using REX.Common;
using REX.Common.Geometry;
using REX.Common.Parameters;
using REX.Common.Revit.Steel.Connections;
using REX.DSteelConnColumnB;
using REX.DSteelConnColumnB.Resources.Strings;
using SteelConnections;

namespace ColumnBasePlate
{
    internal partial class ColumnBasePlateFactory
    {
        /// <summary>File name of the connection family template in the module's content folder.</summary>
        private const string ConnectionTemplateName = "REXConnection.rfa";

        /// <summary>
        /// Builds the connection in the model. The instance of a connection being modified is
        /// deleted first (with its family when no other instance uses it). The parts' solids are
        /// generated into a new family made from the module's template, drawn in the connection's
        /// axes; one instance is placed on the column's lower face at the connection point and its
        /// part materials are set. The connection data is saved on the instance (with the column id)
        /// and on the column (with the instance id). Returns the new instance, or null when no
        /// family could be generated.
        /// </summary>
        private object Calculate()
        {
            Document document = this.cmndData.Application.ActiveUIDocument.Document;
            this.DeleteModifiedInstance(document);

            List<REXSolid> solids = this.GetSolids();
            if (solids.Count == 0)
            {
                return null;
            }

            TransformDbl lcs = this.analyzer.TransformObj;
            TransformDbl axes = new TransformDbl(); // the connection's own axes: its instance is turned by the reference direction below
            axes.Origin = new double[] { 0, 0, 0 };
            REXFamilyFactory familyFactory = new REXFamilyFactory(this.cmndData, axes);
            IREXProgress progress = this.CreateProgress(familyFactory, solids);
            familyFactory.EventGenerationStep += new REXFamilyFactory.GenerationStep(progress.Step);

            string tempFolder = familyFactory.getTempFolder(true);
            string templatePath = Path.Combine(tempFolder, Guid.NewGuid().ToString() + ".rfa");
            FamilySymbol symbol = null;
            try
            {
                File.Copy(Path.Combine(this.GetModulePath(), ConnectionTemplateName), templatePath);
                symbol = familyFactory.GenerateConnectionFamily(solids, templatePath, Texts.RvtType(), this.GetUniqueFamilyName());
            }
            finally
            {
                progress.Hide();
                try
                {
                    Directory.Delete(tempFolder, true);
                }
                catch (IOException)
                {
                }
            }
            if (symbol == null)
            {
                base.ThisMainExtension.ShowError(Texts.RvtErrorGenerationFailed(), REXErrorLevel.Error);
                return null;
            }

            XYZ location = RexRevitConnectionAnalyzer.GetRvtXYZ(this.connection.Point);
            XYZ referenceDirection = new XYZ(lcs.BasisX[0], lcs.BasisX[1], lcs.BasisX[2]);
            FamilyInstance instance = document.Create.NewFamilyInstance(this.connection.HostFace, location, referenceDirection, symbol);
            if (instance == null)
            {
                base.ThisMainExtension.ShowError(Texts.RvtErrorGenerationFailed(), REXErrorLevel.Error);
                return null;
            }
            this.SetMaterials(instance);

            REXParametersControl2<Autodesk.Revit.ApplicationServices.Application, Element> parameters = (REXParametersControl2<Autodesk.Revit.ApplicationServices.Application, Element>)base.ThisExtension.Revit.Parameters;
            Data data = base.ThisMainExtension.ThisData;
            data.AdditionalParameters = this.connection;

            this.connection.PartKind = SteelColumnConnection.ConnectionPartKind.Extension;
            this.connection.ExtensionIndex = this.connection.Sections.ColumnInstance.Id.IntegerValue;
            data.SerializeContext = Data.ESerializeContext.CONNECTION;
            parameters.SaveToHost(instance);

            this.connection.PartKind = SteelColumnConnection.ConnectionPartKind.Column;
            this.connection.ColumnCount = instance.Id.IntegerValue;
            data.SerializeContext = Data.ESerializeContext.ADDITIONAL;
            parameters.SaveToHost(this.connection.Sections.ColumnInstance);

            this.connection.HostInstance = instance;
            this.connection.IsModified = true;
            return instance;
        }

        /// <summary>
        /// Deletes the instance of the connection being modified, and its family when no other
        /// instance uses it.
        /// </summary>
        private void DeleteModifiedInstance(Document document)
        {
            FamilyInstance old = this.connection.HostInstance;
            if (!this.connection.IsModified || old == null)
            {
                return;
            }
            FamilySymbol oldSymbol = old.Symbol;
            document.Delete(old);
            this.connection.HostInstance = null;
            if (oldSymbol != null && this.GetInstancesOfSymbol(oldSymbol).Count == 0)
            {
                document.Delete(oldSymbol.Family);
            }
        }
    }
}
