/*
 * Turns road and bridge data into Revit content: road cross sections become a solid loft mass
 * family saved under the temp path, that family is loaded and placed in the host document, and
 * bridge elements become line-based or point-based family instances. For a road, the call chain is
 * Create(RoadPart), then CreateFamilyInstanceCore, CreateFamilyDocumentCore,
 * CreateFamilyDocumentCoreLoft and Save(document, road), which names and writes the file.
 * Document, Data and Application all pass through the lazily cached ExtensionRevit. Most creation
 * steps catch exceptions and log a debug message, so callers must read the returned bool or a null
 * result rather than expect an exception. The remaining helpers rotate and translate curves and
 * points into a cross section's frame or a view's crop-box frame.
 */
using Strings = REX.Bridges.Common.Resources.Strings;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Bridge.Revit;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Resources;
using REX.Bridges.Common.Utilities;
using RoadDataModel.Road;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Text;

namespace REX.Bridges.Common.Extension.Revit
{
    /// <summary>
    /// Revit side of BFactory: overrides the bridge and road Create and Update entry points and
    /// adds family-document, parameter and geometry helpers used while building Revit elements.
    /// </summary>
    public class BFactoryRevit : BFactory
    {
        /// <summary>
        /// Holds the ExtensionRevit value read on first use through the ExtensionRevit property;
        /// stays null until that property is first read.
        /// </summary>
        private BExtensionRevit _eExtensionRevit;
        /// <summary>
        /// Revit application reached through ExtensionRevit; its Create factory builds the bound
        /// lines for beams and the debug sketch planes.
        /// </summary>
        public virtual Autodesk.Revit.ApplicationServices.Application Application
        {
            get
            {
                return ExtensionRevit.Application;
            }
        }

        public BFactoryRevit(BExtension extension)
            : base(extension)
        {
        }

        /// <summary>
        /// Clears bridge.ElementMessages, then asks every element returned by BEx.GetAll that has a
        /// Revit part to validate into that list. Results are combined with AND, so one failure
        /// makes the result false, and a bridge with no such elements returns true. While
        /// validation runs, a window-show hook passes each new window to OnDialogShowEscape.
        /// </summary>
        public bool ValidateRevitParameters(BBridge bridge)
        {
            bool valid = true;
            // The hook lives only for the using block; the handler is detached before the hook is
            // disposed, so dialogs shown after validation are left alone.
            using (User32.WinEvent winEvent = new User32.WinEvent(User32.Enums.WinEvent.ObjectShow))
            {
                winEvent.Handler += OnDialogShowEscape;
                // Cleared first so that, afterwards, the list holds only messages from this
                // validation run.
                bridge.ElementMessages.Clear();
                foreach (BElement element in BEx.GetAll(bridge.GetElements()))
                {
                    if (element.Revit != null)
                    {
                        // Uses &= rather than &&, so Validate is still called for every later
                        // element after one fails and all messages get collected.
                        valid &= element.Revit.Validate(bridge.ElementMessages);
                    }
                }
                winEvent.Handler -= OnDialogShowEscape;
            }
            return valid;
        }

        /// <summary>
        /// Reads the class name (buffer of 512 characters) of the window that was just shown and,
        /// when it equals the literal compared below, sends an ESC keystroke to the foreground so
        /// that window closes without user input.
        /// </summary>
        private void OnDialogShowEscape(object sender, User32.WinEvent.EventArgs e)
        {
            StringBuilder className = new StringBuilder(512);
            User32.GetClassName(e.Handle, className, 512);
            if (className.ToString() == "#32270")
            {
                System.Windows.Forms.SendKeys.Send("{ESC}");
            }
        }

        /// <summary>
        /// Rebuilds the road family document from the road data, gets the Family for that saved
        /// file through ExtensionRevit.GetFamily, and switches the existing instance to its symbol.
        /// The instance is found by RoadHostId, so only the type changes, not the placed element.
        /// The result is true whenever the method returns; failures surface as exceptions.
        /// </summary>
        public override bool Update(RoadPart road)
        {
            bool updated = true;
            // RoadHostId is stored as text; int.Parse throws on null or non-numeric text, before
            // any Revit change is made.
            int roadHostId = int.Parse(Extension.Data.RoadHostId);
            FamilyInstance familyInstance = ExtensionRevit.GetFamilyInstance(roadHostId);
            Document familyDocument = CreateFamilyDocumentCore(road);
            Family family = ExtensionRevit.GetFamily(familyDocument.PathName, true);
            FamilySymbol symbol = ExtensionRevit.GetFamilySymbol(family);
            familyInstance.Symbol = symbol;
            return updated;
        }

        /// <summary>
        /// Steps run in this order: unused product parts are deleted, then parts are created, named
        /// and their Revit ids refreshed. Only after that is the data serialized, so it holds the
        /// refreshed ids, and the progress display is hidden. The result is true whenever the
        /// method returns.
        /// </summary>
        public override bool Create(BBridge bridge)
        {
            bool created = true;
            bridge.BridgeProduct.DeleteUnused();
            bridge.BridgeProduct.Create();
            bridge.PresetName();
            bridge.RefreshRevitIds();
            Extension.Data.Serialize(BDataSerializationType.RoadAnbrinoZa);
            Extension.ProgressBridge.Hide();
            return created;
        }

        /// <summary>
        /// Builds and places the road family instance and stores it in Data.Road. When placement
        /// fails, CreateFamilyInstanceCore tries to delete the instance, so Data.Road may be set to
        /// null while false is returned.
        /// </summary>
        public override bool Create(RoadPart road)
        {
            bool created;
            FamilyInstance familyInstance = CreateFamilyInstanceCore(road, out created);
            Data.Road = familyInstance;
            return created;
        }

        /// <summary>
        /// For each point list, creates reference points in the mass family, a curve through them
        /// and collects that curve's reference, then asks Revit for a solid form capped by those
        /// curves. The lists must together outline one closed boundary in order. Needs an open
        /// transaction on massFamilyDocument. Returns null, with a debug message, when the cap form
        /// cannot be built.
        /// </summary>
        protected virtual Form CreateFormByCapCore(Document massFamilyDocument, IEnumerable<IEnumerable<BXyz>> xyzPointsCollection)
        {
            Autodesk.Revit.Creation.FamilyItemFactory familyCreate = massFamilyDocument.FamilyCreate;
            ReferenceArray references = new ReferenceArray();
            ReferencePointArray referencePoints;
            CurveElement curveElement;
            // Each inner list becomes one curve, so a list with more than two points gives a curve
            // through all of them, not a polyline of separate segments.
            foreach (IEnumerable<BXyz> xyzPoints in xyzPointsCollection)
            {
                referencePoints = new ReferencePointArray();
                foreach (BXyz xyz in xyzPoints)
                {
                    referencePoints.Append(familyCreate.NewReferencePoint(ExtensionRevit.AsXYZ(xyz)));
                }
                curveElement = familyCreate.NewCurveByPoints(referencePoints);
                references.Append(curveElement.GeometryCurve.Reference);
            }
            Form form = null;
            try
            {
                form = massFamilyDocument.FamilyCreate.NewFormByCap(true, references);
            }
            catch (Exception)
            {
                Extension.Errors.AddDebug("Failed try of creating road.");
            }
            return form;
        }

        /// <summary>
        /// Copies every file in the source file's folder whose name without extension matches, for
        /// example Deck.rfa and Deck.txt but not Deck2.rfa, into TempPath. A file already present
        /// there is kept as it is, not overwritten. The returned path is TempPath plus the original
        /// file's name, whether or not a copy took place.
        /// </summary>
        protected virtual string CreateFilesCopiesCore(string filePath)
        {
            FileInfo fileInfo = new FileInfo(filePath);
            string fileName = Path.GetFileNameWithoutExtension(filePath);
            foreach (FileInfo file in fileInfo.Directory.GetFiles())
            {
                if (Path.GetFileNameWithoutExtension(file.FullName) == fileName)
                {
                    // filePath is reused here as the copy target of the current match only; the
                    // return value below does not depend on it.
                    filePath = Extension.TempPath + "\\" + file.Name;
                    if (!File.Exists(filePath))
                    {
                        file.CopyTo(filePath);
                    }
                }
            }
            return Extension.TempPath + "\\" + fileInfo.Name;
        }

        /// <summary>
        /// Starts a new, unsaved family document from the mass template returned by
        /// GetMassTemplatePath; its PathName stays empty until Save writes it.
        /// </summary>
        public virtual Document CreateMassFamilyDocument()
        {
            string templatePath = GetMassTemplatePath();
            Document massFamilyDocument = ExtensionRevit.CreateTemplateFamilyDocument(templatePath);
            return massFamilyDocument;
        }

        /// <summary>
        /// Checks by reflection whether the running Document type exposes a method named
        /// SuppressLineToleranceWarnings; only then is the BRevitUpdate1 helper called, otherwise
        /// nothing happens.
        /// </summary>
        public virtual void SuppressLineTolaranceWarnings(Document massFamilyDocument)
        {
            if (massFamilyDocument.GetType().GetMethod("SuppressLineToleranceWarnings") != null)
            {
                BRevitUpdate1.SuppressLineTolaranceWarnings(massFamilyDocument);
            }
        }

        /// <summary>
        /// Builds and saves the road family document, then inside a subtransaction on the host
        /// document loads it, takes its first symbol and places a non-structural instance at the
        /// origin. GetCreated decides success: on success the element id is stored on the road,
        /// otherwise the instance is deleted and null returned. SubTransaction requires a
        /// transaction already open on the host document.
        /// </summary>
        protected virtual FamilyInstance CreateFamilyInstanceCore(RoadPart road, out bool created)
        {
            Document familyDocument = CreateFamilyDocumentCore(road);
            SubTransaction subTransaction = new SubTransaction(ExtensionRevit.Document);
            subTransaction.Start();
            Family family = null;
            // Loading by PathName works because CreateFamilyDocumentCore has saved the document
            // under TempPath, which fills PathName.
            ExtensionRevit.Document.LoadFamily(familyDocument.PathName, BExtensionRevit.FamilyLoadOptions.Default, out family);
            FamilySymbol symbol = BExRevit.GetFirstFamilySymbolCore(family);
            // XYZ.Zero is used because the mass geometry was built at its absolute coordinates, so
            // placing at the origin keeps the road where its cross sections lie.
            FamilyInstance familyInstance = ExtensionRevit.Document.Create.NewFamilyInstance(XYZ.Zero, symbol, StructuralType.NonStructural);
            created = GetCreated(familyInstance);
            if (created)
            {
                // IntegerValue is the numeric element id kept on the road part, for example 123456
                // for the element whose Id shows that value.
                road.RoadElementId = familyInstance.Id.IntegerValue;
            }
            if (!created)
            {
                try
                {
                    // If Delete throws, familyInstance keeps its value and is returned with
                    // created still false.
                    ExtensionRevit.Document.Delete(familyInstance);
                    familyInstance = null;
                }
                catch (Exception)
                {
                    Extension.Errors.AddDebug("Failed try of deleting: " + familyInstance.Name + " id: " + familyInstance.Id);
                }
            }
            // Committed on both the success and the failure path, so a failed placement still ends
            // the subtransaction.
            subTransaction.Commit();
            return familyInstance;
        }

        /// <summary>
        /// Chooses the placement style: a spanned element that is not a mass element becomes a beam
        /// between its front and back points; every other element, mass elements included, is
        /// placed at its Location.
        /// </summary>
        public virtual FamilyInstance CreateFamilyInstance(BElement element, out bool created)
        {
            FamilyInstance familyInstance;
            BSpannedElement spannedElement = element as BSpannedElement;
            if (spannedElement != null && !(element is BMassElement))
            {
                familyInstance = CreateLineFamilyInstanceCore(spannedElement, out created);
            }
            else
            {
                familyInstance = CreatePointFamilyInstanceCore(element, out created);
            }
            return familyInstance;
        }

        /// <summary>
        /// Looks up the symbol named by the element's Revit file path and type name. If one exists,
        /// places a structural beam instance on the zero level along a line from FrontPoint to
        /// BackPoint and records it with SerializeForModify. With no symbol it returns null and
        /// created false without logging; exceptions inside the try also give created false plus a
        /// debug message.
        /// </summary>
        protected virtual FamilyInstance CreateLineFamilyInstanceCore(BSpannedElement spannedElement, out bool created)
        {
            BXyz frontPoint = spannedElement.FrontPoint;
            BXyz backPoint = spannedElement.BackPoint;
            created = false;
            FamilyInstance familyInstance = null;
            // This lookup is outside the try, so any exception it raises reaches the caller
            // instead of being logged.
            FamilySymbol symbol = ExtensionRevit.GetFamilySymbol(spannedElement.Revit.CreateFamilyFilePath, spannedElement.Revit.CreateFamilyTypeName);
            try
            {
                if (symbol != null)
                {
                    // Set before the creation calls, so any exception below resets it to false in
                    // the catch.
                    created = true;
                    Curve curve = Application.Create.NewLineBound(Extension.ExtensionRevit.AsXYZ(frontPoint), Extension.ExtensionRevit.AsXYZ(backPoint));
                    // Every line-based element is hosted on the zero level; the line's own
                    // coordinates carry its elevation.
                    Level level = Extension.ExtensionRevit.GetLevelZero();
                    familyInstance = ExtensionRevit.Document.Create.NewFamilyInstance(curve, symbol, level, StructuralType.Beam);
                    Extension.Data.SerializeForModify(familyInstance);
                }
            }
            catch (Exception)
            {
                created = false;
                Extension.Errors.AddDebug("Failed try of creating element for: " + spannedElement.Name);
            }
            return familyInstance;
        }

        /// <summary>
        /// Point counterpart of CreateLineFamilyInstanceCore: same symbol lookup and failure rules,
        /// but the instance is non-structural and placed at element.Location, with no level or
        /// line.
        /// </summary>
        protected virtual FamilyInstance CreatePointFamilyInstanceCore(BElement element, out bool created)
        {
            created = false;
            XYZ location = ExtensionRevit.AsXYZ(element.Location);
            FamilyInstance familyInstance = null;
            FamilySymbol symbol = ExtensionRevit.GetFamilySymbol(element.Revit.CreateFamilyFilePath, element.Revit.CreateFamilyTypeName);
            try
            {
                if (symbol != null)
                {
                    created = true;
                    // Document here is the same host document that ExtensionRevit.Document
                    // returns.
                    familyInstance = Document.Create.NewFamilyInstance(location, symbol, StructuralType.NonStructural);
                    Extension.Data.SerializeForModify(familyInstance);
                }
            }
            catch (Exception)
            {
                created = false;
                Extension.Errors.AddDebug("Failed try of creating element for: " + element.Name);
            }
            return familyInstance;
        }

        /// <summary>
        /// Samples the road into cross sections spaced by GetSegmentLenghtRoad and builds two flat
        /// cap forms, left and right of the alignment. Each boundary is the alignment points, the
        /// start edge from the alignment to one side, that side's points, and the end edge.
        /// Consecutive repeated alignment points are dropped. Forms that fail are skipped; the rest
        /// get the shared material parameter before the document is saved.
        /// </summary>
        protected virtual Document CreateFamilyDocumentCoreByCap(RoadPart road)
        {
            double segmentLength = GetSegmentLenghtRoad();
            BCrossSections crossSections = new BCrossSections(road, segmentLength);
            Document massFamilyDocument = CreateMassFamilyDocument();
            List<Element> forms = new List<Element>();
            List<BXyz> alignmentPoints = new List<BXyz>();
            List<BXyz> leftPoints = new List<BXyz>();
            List<BXyz> startLeftPoints = new List<BXyz>();
            List<BXyz> endLeftPoints = new List<BXyz>();
            List<BXyz> rightPoints = new List<BXyz>();
            List<BXyz> startRightPoints = new List<BXyz>();
            List<BXyz> endRightPoints = new List<BXyz>();
            // startIndex and endIndex span every cross section; the start and end edges below come
            // from the first and last section even when some middle sections are dropped as
            // repeats.
            int startIndex = 0;
            int endIndex = crossSections.Count - 1;
            BCrossSection crossSectionAt = crossSections[startIndex];
            startLeftPoints.Add(crossSectionAt.AlignmentPoint);
            startLeftPoints.Add(crossSectionAt.PointLeft);
            startRightPoints.Add(crossSectionAt.AlignmentPoint);
            startRightPoints.Add(crossSectionAt.PointRight);
            crossSectionAt = crossSections[endIndex];
            endLeftPoints.Add(crossSectionAt.AlignmentPoint);
            endLeftPoints.Add(crossSectionAt.PointLeft);
            endRightPoints.Add(crossSectionAt.AlignmentPoint);
            endRightPoints.Add(crossSectionAt.PointRight);
            BXyz? previousAlignmentPoint = null;
            // Skip(0).Take(Count) walks every section once. Example: alignment points A0, A1, A1,
            // A2 give alignmentPoints A0, A1, A2, and only the second A1 section's side points are
            // left out.
            foreach (BCrossSection crossSection in crossSections.Skip(startIndex).Take(endIndex - startIndex + 1))
            {
                if (previousAlignmentPoint.HasValue)
                {
                    // Only the immediately preceding kept point is compared, so a point repeated
                    // after a different one is kept again.
                    if (crossSection.AlignmentPoint == previousAlignmentPoint.Value)
                    {
                        continue;
                    }
                }
                alignmentPoints.Add(crossSection.AlignmentPoint);
                leftPoints.Add(crossSection.PointLeft);
                rightPoints.Add(crossSection.PointRight);
                previousAlignmentPoint = crossSection.AlignmentPoint;
            }
            Transaction transaction = new Transaction(massFamilyDocument);
            transaction.Start("Transaction - CreateFamilyDocumentCoreByCap");
            // The four lists are given in boundary order: along the alignment, across the start,
            // along the left side, across the end.
            Form formLeft = CreateFormByCapCore(massFamilyDocument, new IEnumerable<BXyz>[] { alignmentPoints, startLeftPoints, leftPoints, endLeftPoints });
            if (formLeft != null)
            {
                forms.Add(formLeft);
            }
            // Same boundary shape as the left form, using the right-hand points.
            Form formRight = CreateFormByCapCore(massFamilyDocument, new IEnumerable<BXyz>[] { alignmentPoints, startRightPoints, rightPoints, endRightPoints });
            if (formRight != null)
            {
                forms.Add(formRight);
            }
            if (forms.Count > 0)
            {
                // Runs inside the transaction because it may add a material family parameter to
                // the mass document.
                PresetMaterialParameter((IEnumerable<Element>)forms);
            }
            transaction.Commit();
            // Committed before saving, since the document cannot be saved while a transaction is
            // still open.
            Save(massFamilyDocument, road);
            return massFamilyDocument;
        }

        /// <summary>
        /// Samples the road into cross sections and, for each, builds a closed six-edge profile
        /// from GetRoadXyzs at the road height. Each profile is drawn as model curves on its own
        /// sketch plane, and the curve references are collected into one solid loft. A profile that
        /// cannot be drawn is skipped with a debug message. A failed loft is reported after saving,
        /// and the document is returned either way.
        /// </summary>
        protected virtual Document CreateFamilyDocumentCoreLoft(RoadPart road)
        {
            double segmentLength = GetSegmentLenghtRoad();
            BCrossSections crossSections = new BCrossSections(road, segmentLength);
            Document massFamilyDocument = CreateMassFamilyDocument();
            Autodesk.Revit.Creation.Application creationApplication = massFamilyDocument.Application.Create;
            Autodesk.Revit.Creation.FamilyItemFactory familyCreate = massFamilyDocument.FamilyCreate;
            bool created = true;
            Transaction transaction = new Transaction(massFamilyDocument);
            transaction.Start("Transaction - CreateFamilyDocumentCoreLoft");
            List<CurveArray> curveArrays = new List<CurveArray>();
            // 0.1 is used only when no ExtensionSettings exist; otherwise the configured
            // RoadHeight is passed to GetRoadXyzs.
            double roadHeight = 0.1;
            if (Extension.ExtensionSettings != null)
            {
                roadHeight = Extension.ExtensionSettings.RoadHeight;
            }
            ReferenceArrayArray profiles = new ReferenceArrayArray();
            // Converts both bridge points with AsXYZ and builds a bound line between them using
            // the mass document's creation factory.
            Func<BXyz, BXyz, Curve> newLine = (start, end) => creationApplication.NewLineBound(ExtensionRevit.AsXYZ(start), ExtensionRevit.AsXYZ(end));
            foreach (BCrossSection crossSection in crossSections)
            {
                BCrossSection.BRoadXyz roadXyz = crossSection.GetRoadXyzs(roadHeight);
                ReferenceArray references = new ReferenceArray();
                // The six edges run bottom-left to bottom-center to bottom-right, up the right
                // side, top-right to top-center to top-left, and down the left side, so each
                // profile closes where it began.
                Curve bottomLeft = newLine(roadXyz.BottomLeft, roadXyz.BottomCenter);
                Curve bottomRight = newLine(roadXyz.BottomCenter, roadXyz.BottomRight);
                Curve right = newLine(roadXyz.BottomRight, roadXyz.TopRight);
                Curve topRight = newLine(roadXyz.TopRight, roadXyz.TopCenter);
                Curve topLeft = newLine(roadXyz.TopCenter, roadXyz.TopLeft);
                Curve left = newLine(roadXyz.TopLeft, roadXyz.BottomLeft);
                CurveArray curveArray = new CurveArray();
                curveArray.Append(bottomLeft);
                curveArray.Append(bottomRight);
                curveArray.Append(right);
                curveArray.Append(topRight);
                curveArray.Append(topLeft);
                curveArray.Append(left);
                // curveArrays keeps every profile, including ones skipped by the catch below, so
                // the debug dump covers all sections.
                curveArrays.Add(curveArray);
                try
                {
                    // The plane is fitted through the profile's edges; an exception here, or while
                    // making the sketch plane or model curves, leaves this profile out of the
                    // loft.
                    Plane plane = creationApplication.NewPlane(curveArray);
                    SketchPlane sketchPlane = familyCreate.NewSketchPlane(plane);
                    ModelCurveArray modelCurves = familyCreate.NewModelCurveArray(curveArray, sketchPlane);
                    foreach (ModelCurve modelCurve in modelCurves)
                    {
                        references.Append(modelCurve.GeometryCurve.Reference);
                    }
                    profiles.Append(references);
                }
                catch (Exception)
                {
                    Extension.Errors.AddDebug("Failed try of creating curves for cross section a station: " + crossSection.Station + " skew angle: " + crossSection.SkewAngle);
                }
            }
            try
            {
                // The first argument true asks for a solid form; its input is only the profiles
                // that were drawn above.
                familyCreate.NewLoftForm(true, profiles);
            }
            catch (Exception)
            {
                created = false;
                // Debug output runs only when settings exist and Debug is set; any exception
                // inside it is swallowed so the loft failure is still reported below.
                if (Extension.ExtensionSettings != null && Extension.ExtensionSettings.Debug)
                {
                    try
                    {
                        StringBuilder curvesText = new StringBuilder();
                        foreach (CurveArray curveArray in curveArrays)
                        {
                            foreach (Curve curve in curveArray)
                            {
                                XYZ start = curve.get_EndPoint(0);
                                XYZ end = curve.get_EndPoint(1);
                                // One line per edge with start then end coordinates, separated by
                                // semicolons; a line from (0,0,0) to (1,2,0) writes 0;0;0;1;2;0.
                                // The number format follows the current culture.
                                curvesText.AppendLine(string.Format("{0};{1};{2};{3};{4};{5}", start.X, start.Y, start.Z, end.X, end.Y, end.Z));
                            }
                        }
                        // GetDirectoryName steps one level above TempPath; with TempPath
                        // C:\Temp\Rex the file becomes C:\Temp\LastRoad.txt.
                        string curvesFilePath = Path.GetDirectoryName(Extension.TempPath) + "\\LastRoad.txt";
                        File.WriteAllText(curvesFilePath, curvesText.ToString());
                        // Redraws every profile, including those skipped earlier, as plain model
                        // curves so the failed geometry can be inspected in the saved family.
                        foreach (CurveArray curveArray in curveArrays)
                        {
                            Plane plane = Application.Create.NewPlane(curveArray);
                            SketchPlane sketchPlane = familyCreate.NewSketchPlane(plane);
                            familyCreate.NewModelCurveArray(curveArray, sketchPlane);
                        }
                    }
                    catch (Exception)
                    {
                    }
                }
            }
            // Committed and saved whether or not the loft succeeded, so a failed road still leaves
            // a family file under TempPath.
            transaction.Commit();
            Save(massFamilyDocument, road);
            if (!created)
            {
                // The error names the family by the saved file's name without extension, as chosen
                // by Save(document, road).
                Extension.Errors.AddRevitWasUnableToCreateLoftFormFor(Path.GetFileNameWithoutExtension(massFamilyDocument.PathName));
            }
            return massFamilyDocument;
        }

        /// <summary>
        /// Wraps the loft build: after the road geometry is saved, adds a family type and the
        /// BrinoZas text parameter, sets it to Road, and saves again to the path Save chose
        /// earlier.
        /// </summary>
        protected virtual Document CreateFamilyDocumentCore(RoadPart road)
        {
            Document familyDocument = CreateFamilyDocumentCoreLoft(road);
            Transaction t1 = new Transaction(familyDocument, "BrinoZas parameter creating");
            t1.Start();
            // A type named after the document title is added, together with a text parameter
            // "BrinoZas". The value is set in a second transaction, after the first one has
            // committed the parameter.
            familyDocument.FamilyManager.NewType(Path.GetFileNameWithoutExtension(familyDocument.Title));
            // The false argument makes BrinoZas a type parameter, so the value set below belongs
            // to the current type, the one NewType has just added.
            FamilyParameter familyParameterCurrentPart = familyDocument.FamilyManager.AddParameter("BrinoZas", BuiltInParameterGroup.PG_DATA, ParameterType.Text, false);
            t1.Commit();
            t1 = new Transaction(familyDocument, "BrinoZas parameter setting");
            t1.Start();
            familyDocument.FamilyManager.Set(familyParameterCurrentPart, "Road");
            t1.Commit();
            // Saves to the file already chosen by SaveAs inside Save(document, road), so the path
            // that CreateFamilyInstanceCore loads holds the parameter.
            familyDocument.Save();
            return familyDocument;
        }

        /// <summary>
        /// Returns true for a non-null element whose ObjectType can be read; reading it serves as a
        /// probe, and any exception from it gives false.
        /// </summary>
        public virtual bool GetCreated(Element element)
        {
            bool created = false;
            try
            {
                if (element != null)
                {
                    object objectType = element.ObjectType;
                    created = true;
                }
            }
            catch (Exception)
            {
            }
            return created;
        }

        /// <summary>
        /// Mass family template path comes from BDefaultPathsRevit for this extension;
        /// CreateMassFamilyDocument opens a new document from it.
        /// </summary>
        public virtual string GetMassTemplatePath()
        {
            string templatePath = BDefaultPathsRevit.Mass.GetFamilyTemplate(Extension);
            return templatePath;
        }

        /// <summary>
        /// BridgeSegment from settings, or 4 when there are no settings.
        /// </summary>
        public virtual double GetSegmentLengthBridge()
        {
            if (Extension.ExtensionSettings != null)
            {
                return Extension.ExtensionSettings.BridgeSegment;
            }
            return 4d;
        }

        /// <summary>
        /// RoadSegment from settings, or 4 when there are no settings; both road builders pass it
        /// to BCrossSections as the sampling step.
        /// </summary>
        public virtual double GetSegmentLenghtRoad()
        {
            if (Extension.ExtensionSettings != null)
            {
                return Extension.ExtensionSettings.RoadSegment;
            }
            return 4d;
        }

        /// <summary>
        /// Saves under TempPath using the given name: family documents get .rfa and any other
        /// document .rft, for example name Deck on a family document gives TempPath\Deck.rfa.
        /// </summary>
        public virtual void Save(Document document, string name)
        {
            string extension = document.IsFamilyDocument ? ".rfa" : ".rft";
            document.SaveAs(Extension.TempPath + "\\" + name + extension);
        }

        /// <summary>
        /// Saves a road family under TempPath as the resource-formatted object name plus .rfa. A
        /// road without a name gets the first alpha index from BUtils.GetAlphaIndex whose formatted
        /// name matches no family in the host document, and keeps it. If the first two indexes
        /// yielded are taken, the third is used.
        /// </summary>
        public virtual void Save(Document document, RoadPart road)
        {
            string objectName = string.Format(Strings.Formats.RoadPart_ObjectName, road.ObjectName);
            if (string.IsNullOrEmpty(road.ObjectName))
            {
                Func<string, bool> familyExists = familyName =>
                {
                    // Scans the host document, not the document being saved, so names already
                    // loaded into the project count as taken.
                    FilteredElementIterator families = new FilteredElementCollector(ExtensionRevit.Document).OfClass(typeof(Family)).GetElementIterator();
                    while (families.MoveNext())
                    {
                        Family family = families.Current as Family;
                        if (family != null && family.Name == familyName)
                        {
                            return true;
                        }
                    }
                    return false;
                };
                foreach (string alphaIndex in BUtils.GetAlphaIndex())
                {
                    objectName = string.Format(Strings.Formats.RoadPart_ObjectName, alphaIndex);
                    if (!familyExists(objectName))
                    {
                        // Stored on the road, so later saves of the same road reuse this name and
                        // skip the search.
                        road.ObjectName = alphaIndex;
                        break;
                    }
                }
            }
            // If every index was taken, objectName holds the last one tried and road.ObjectName
            // stays empty.
            string filePath = Extension.TempPath + "\\" + objectName + ".rfa";
            document.SaveAs(filePath);
        }

        /// <summary>
        /// Takes the document of the first element, finds or creates its material family parameter,
        /// and links each element's first Material-typed parameter to it. Elements without such a
        /// parameter are skipped, and a null or empty sequence does nothing. All elements are
        /// expected to belong to that first element's document, with a transaction open.
        /// </summary>
        public virtual void PresetMaterialParameter(IEnumerable<Element> elements)
        {
            if (elements != null)
            {
                // FirstOrDefault yields null for an empty sequence, which ends the method without
                // changes.
                Document familyDocument = elements.Select(c => c.Document).FirstOrDefault();
                if (familyDocument != null)
                {
                    FamilyParameter familyParameter = GetMaterialFamilyParameter(familyDocument);
                    foreach (Element element in elements)
                    {
                        Parameter parameter = GetMaterialParameter(element);
                        if (parameter != null)
                        {
                            familyDocument.FamilyManager.AssociateElementParameterToFamilyParameter(parameter, familyParameter);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Array form of PresetMaterialParameter; it forwards to the sequence overload.
        /// </summary>
        public virtual void PresetMaterialParameter(params Element[] elements)
        {
            PresetMaterialParameter((IEnumerable<Element>)elements);
        }

        /// <summary>
        /// Returns the first parameter, in the element's Parameters enumeration order, whose
        /// definition type is Material, or null when there is none or the element is null.
        /// </summary>
        private static Parameter GetMaterialParameter(Element element)
        {
            if (element != null)
            {
                foreach (Parameter parameter in element.Parameters)
                {
                    if (parameter.Definition.ParameterType == ParameterType.Material)
                    {
                        return parameter;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the first existing family parameter of type Material, so repeated calls share
        /// one parameter. Only when none exists is a new instance parameter added, in the materials
        /// group under the resource-defined name; this needs an open transaction.
        /// </summary>
        private static FamilyParameter GetMaterialFamilyParameter(Document familyDocument)
        {
            foreach (FamilyParameter familyParameter in familyDocument.FamilyManager.Parameters)
            {
                if (familyParameter.Definition.ParameterType == ParameterType.Material)
                {
                    return familyParameter;
                }
            }
            return familyDocument.FamilyManager.AddParameter(Strings.Texts.Revit_Parameter_Material, BuiltInParameterGroup.PG_MATERIALS, ParameterType.Material, true);
        }

        /// <summary>
        /// Finds the loaded family whose name equals the file name without extension, loading the
        /// file only when none matches. It then returns the symbol whose name equals
        /// familyTypeName, or null if no symbol has that name.
        /// </summary>
        protected virtual FamilySymbol GetFamilySymbolCore(string familyFilePath, string familyTypeName)
        {
            string familyName = Path.GetFileNameWithoutExtension(familyFilePath);
            IList<Element> families = new FilteredElementCollector(Document).OfClass(typeof(Family)).ToElements();
            Family family = null;
            foreach (Element element in families)
            {
                // The loop does not stop at a match, so with several families of that name the
                // last one enumerated wins.
                if (element.Name == familyName)
                {
                    family = (Family)element;
                }
            }
            if (family == null)
            {
                Document.LoadFamily(familyFilePath, BExtensionRevit.FamilyLoadOptions.Default, out family);
            }
            FamilySymbol symbol = null;
            // Stops at the first symbol whose name matches exactly; names differing only in case
            // do not match.
            foreach (FamilySymbol familySymbol in family.Symbols)
            {
                if (familySymbol.Name == familyTypeName)
                {
                    symbol = familySymbol;
                    break;
                }
            }
            return symbol;
        }

        /// <summary>
        /// The result is the product's own Update result; RefreshRevitIds runs after it whatever
        /// that result is.
        /// </summary>
        public override bool Update(BBridge bridge)
        {
            bool updated = bridge.BridgeProduct.Update();
            bridge.RefreshRevitIds();
            return updated;
        }

        /// <summary>
        /// Revit-side data held by ExtensionRevit; Create(RoadPart) stores the placed road instance
        /// there.
        /// </summary>
        public virtual BDataRevit Data
        {
            get
            {
                return ExtensionRevit.Data;
            }
        }

        /// <summary>
        /// Host project document from ExtensionRevit; all placement and family loading in this
        /// class targets it.
        /// </summary>
        public virtual Document Document
        {
            get
            {
                return ExtensionRevit.Document;
            }
        }

        /// <summary>
        /// Reads Extension.ExtensionRevit on first access and keeps the first non-null value for
        /// the life of this factory; a null result is read again on the next access.
        /// </summary>
        public virtual BExtensionRevit ExtensionRevit
        {
            get
            {
                if (_eExtensionRevit == null)
                {
                    _eExtensionRevit = Extension.ExtensionRevit;
                }
                return _eExtensionRevit;
            }
        }

        /// <summary>
        /// Create new Reference plane with: Front, Back parameter.
        /// </summary>
        /// <param name="view"></param>
        /// <param name="width"></param>
        /// <returns></returns>
        public virtual ReferencePlane CreateReferencePlane(View view, BPlane plane, double width)
        {
            // The three points lie in the plane's local x = 0 face: (0, w/2, w/2), (0, -w/2, w/2)
            // and (0, -w/2, -w/2), mapped by plane.Transform. With width 2 they are (0,1,1),
            // (0,-1,1) and (0,-1,-1) before mapping, a 2 by 2 square face through the plane's
            // origin.
            XYZ xyzFront = ExtensionRevit.AsXYZ(plane.Transform(new BXyz(0, width / 2, width / 2)));
            XYZ xyzBack = ExtensionRevit.AsXYZ(plane.Transform(new BXyz(0, -width / 2, width / 2)));
            XYZ xyz3 = ExtensionRevit.AsXYZ(plane.Transform(new BXyz(0, -width / 2, -width / 2)));
            ReferencePlane ret = Document.Create.NewReferencePlane2(xyzFront, xyzBack, xyz3, view);
            return ret;
        }

        /// <summary>
        /// Builds a transform at the crop box origin whose axes are the crop box axes reordered:
        /// new X is the negated crop Z, new Y is crop X, and new Z is crop Y. With an identity crop
        /// box this gives X (0,0,-1), Y (1,0,0), Z (0,1,0).
        /// </summary>
        public virtual Transform CreateTransform(View view)
        {
            Transform tfm = Transform.Identity;
            XYZ newOrigin = view.CropBox.Transform.Origin;
            XYZ newYVector = view.CropBox.Transform.BasisY;
            XYZ newXVector = view.CropBox.Transform.BasisX;
            XYZ newZVector = view.CropBox.Transform.BasisZ.Negate();
            tfm.BasisX = newZVector;
            tfm.BasisY = newXVector;
            tfm.BasisZ = newYVector;
            tfm.Origin = newOrigin;

            return tfm;
        }

        /// <summary>
        /// Opens the mass element's family file, adds a type named after the document title and the
        /// BrinoZas text type parameter, and sets it to the element's runtime type name. The value
        /// is set in a second transaction after the parameter is committed, then the file is saved
        /// in place.
        /// </summary>
        protected virtual void CreateFamilyDocumentCore(BMassElement element)
        {
            Document familyDocument = ExtensionRevit.GetDocument(element.Revit.FamilyFilePath);
            Transaction t1 = new Transaction(familyDocument, "BrinoZas parameter creating");
            t1.Start();
            familyDocument.FamilyManager.NewType(Path.GetFileNameWithoutExtension(familyDocument.Title));
            FamilyParameter familyParameterCurrentPart = familyDocument.FamilyManager.AddParameter("BrinoZas", BuiltInParameterGroup.PG_DATA, ParameterType.Text, false);
            t1.Commit();
            // One leading B is removed unless the whole name is B: a class named BMassElement
            // gives MassElement, and a name without a leading B is kept.
            string value = element.GetType().Name;
            if (!string.IsNullOrEmpty(value) && value != "B")
            {
                if (value.StartsWith("B"))
                {
                    value = value.Substring(1);
                }
            }

            t1 = new Transaction(familyDocument, "BrinoZas parameter setting");
            t1.Start();
            familyDocument.FamilyManager.Set(familyParameterCurrentPart, value);
            t1.Commit();

            familyDocument.Save();
        }

        /// <summary>
        /// Return collection of Curves from family document. Family document should contains only "lines/curves". Should be all independent. (?)
        /// </summary>
        /// <param name="familyDocument"></param>
        /// <returns></returns>
        public virtual List<List<Curve>> GetCurvesList(Document familyDocument)
        {
            // Collects every curve element, keeps those whose ARC_START_ANGLE parameter reads 0 as
            // an integer, and takes their geometry curves. It then groups them into closed,
            // head-to-tail ordered loops through OrderCurvesListCore.
            IList<Element> colection = new FilteredElementCollector(familyDocument).OfClass(typeof(CurveElement)).ToElements();
            List<CurveElement> curveElements = new List<CurveElement>();
            Parameter pFromCurve;
            foreach (CurveElement eCurve in colection)
            {
                pFromCurve = eCurve.get_Parameter(BuiltInParameter.ARC_START_ANGLE);
                if (pFromCurve.AsInteger() == 0)
                {
                    curveElements.Add(eCurve);
                }
            }
            List<Curve> eCurves = new List<Curve>();
            Curve eCurveFromCurveElement;
            foreach (CurveElement eCurveFromEl in curveElements)
            {
                eCurveFromCurveElement = eCurveFromEl.GeometryCurve;
                if (eCurveFromCurveElement != null)
                {
                    eCurves.Add(eCurveFromCurveElement);
                }
            }
            List<List<Curve>> ret = OrderCurvesListCore(eCurves);
            return ret;
        }

        /// <summary>
        /// Orients a connected chain head to tail: the first curve is kept, and each later curve is
        /// kept if its start equals the previous curve's end, or replaced by a line built from its
        /// endpoints reversed. Example: after (0,0,0)-(1,0,0), a curve (1,1,0)-(1,0,0) becomes
        /// (1,0,0)-(1,1,0). The caller's list loses its first curve.
        /// </summary>
        protected virtual List<Curve> OrderCurvesCore(List<Curve> curves)
        {
            List<Curve> rret = new List<Curve>();
            Curve curve = curves[0];
            curves.Remove(curve);
            rret.Add(curve);
            Curve curveN;
            foreach (Curve curveBase in curves)
            {
                curveN = curveBase;
                // Only the start point is tested; a curve that fails is reversed without checking
                // its other end.
                if (!curveBase.get_EndPoint(0).IsAlmostEqualTo(curve.get_EndPoint(1)))
                {
                    // The replacement is a straight bound line between the two endpoints, so a
                    // curved input becomes a line here.
                    curveN = Extension.ExtensionRevit.Application.Create.NewLineBound(curveBase.get_EndPoint(1), curveBase.get_EndPoint(0));
                }
                curve = curveN;
                rret.Add(curveN);
            }

            return rret;
        }

        /// <summary>
        /// Groups curves into loops: from the first curve, the first remaining curve connected to
        /// the current tail is appended and removed. A chain of more than two curves whose tail
        /// connects back to its first curve is oriented with OrderCurvesCore and stored, and a new
        /// chain starts. The input list is consumed.
        /// </summary>
        protected virtual List<List<Curve>> OrderCurvesListCore(List<Curve> curves)
        {
            List<List<Curve>> ret = new List<List<Curve>>();
            List<Curve> curvesN = new List<Curve>();
            Curve curveBase = curves[0];
            curvesN.Add(curveBase);
            curves.Remove(curveBase);
            while (curves.Count > 0)
            {
                foreach (Curve curve in curves)
                {
                    // The first connected curve in list order is taken, so with branching input
                    // the result depends on input order.
                    if (BExRevit.IsConnected(curve, curveBase))
                    {
                        curveBase = curve;
                        curvesN.Add(curveBase);
                        break;
                    }
                }
                curves.Remove(curveBase);
                // More than two curves are required, so two curves meeting at both ends never
                // close a loop on their own.
                if (curvesN.Count > 2 && BExRevit.IsConnected(curveBase, curvesN[0]))
                {
                    curvesN = OrderCurvesCore(curvesN);
                    ret.Add(curvesN);
                    // A chain still open when the input runs out is not added to the result.
                    if (curves.Count > 0)
                    {
                        curvesN = new List<Curve>();
                        curveBase = curves[0];
                        curvesN.Add(curveBase);
                        curves.Remove(curveBase);
                    }
                }
            }
            // After grouping, the loop holding the smallest endpoint X moves to the front.
            // Example: loops whose least X values are 5 and -2 end up ordered -2 then 5.
            int iCurveAt = -1;
            {
                XYZ pt0;
                XYZ pt1;
                double MinXBase = double.MaxValue;
                double MinXBaseN;
                double minXBaseN;
                for (int i = 0; i < ret.Count; i++)
                {
                    curvesN = ret[i];
                    minXBaseN = double.MaxValue;
                    foreach (Curve _curveN in curvesN)
                    {
                        pt0 = _curveN.get_EndPoint(0);
                        pt1 = _curveN.get_EndPoint(1);
                        // Min x.
                        MinXBaseN = Math.Min(pt0.X, pt1.X);
                        if (minXBaseN > MinXBaseN)
                        {
                            minXBaseN = MinXBaseN;
                        }
                    }
                    if (MinXBase > minXBaseN)
                    {
                        MinXBase = minXBaseN;
                        iCurveAt = i;
                    }
                }
                // Index 0 needs no move, and -1 means there were no loops.
                if (iCurveAt > 0)
                {
                    curvesN = ret[iCurveAt];
                    ret.RemoveAt(iCurveAt);
                    ret.Insert(0, curvesN);
                }
            }
            return ret;
        }

        /// <summary>
        /// Set family parameter.
        /// </summary>
        /// <param name="familyDocument"></param>
        /// <param name="parameter"></param>
        /// <param name="value"></param>
        /// <returns></returns>
        public virtual bool SetFamilyParameter(Document familyDocument, IBParameter parameter, double value)
        {
            // Looks up the family parameter by name, converts the value with
            // UnitsBridge.AsInterface using the parameter's unit type, and sets it on the current
            // type; needs an open transaction. A null parameter, an empty name or an unknown name
            // changes nothing. The return value is false on every path.
            if (parameter != null)
            {
                if (!string.IsNullOrEmpty(parameter.Name))
                {
                    FamilyParameter familyParameter = familyDocument.FamilyManager.get_Parameter(parameter.Name);
                    if (familyParameter != null)
                    {
                        double dValueInterface = Extension.UnitsBridge.AsInterface(value, parameter.UnitType);
                        familyDocument.FamilyManager.Set(familyParameter, dValueInterface);
                    }
                }
            }
            return false;
        }

        public virtual Curve TransformCrossSection(Curve curve, BPlane plane)
        {
            //Rotation
            Transform trans = Transform.get_Rotation(XYZ.Zero, XYZ.BasisZ, Math.PI / 2);
            // The first three turns are fixed and in radians: 90 degrees about Z, 90 about Y, then
            // 180 about Z. Together they send local X to world -Y, local Y to Z and local Z to -X,
            // so a profile drawn in XY ends up in the world YZ plane.
            curve = curve.get_Transformed(trans);
            //Rotation
            trans = Transform.get_Rotation(XYZ.Zero, XYZ.BasisY, Math.PI / 2);
            curve = curve.get_Transformed(trans);
            //Rotation
            trans = Transform.get_Rotation(XYZ.Zero, XYZ.BasisZ, Math.PI);
            curve = curve.get_Transformed(trans);
            XYZ eVectorZ = null;
            // The next three rotations use plane.Rotations converted by AsInterfaceAngle. The
            // first turns about world Z by Rotations.X; world Y turned by it becomes the axis for
            // Rotations.Y, and world Z turned by that becomes the axis for Rotations.Z. Because
            // each axis depends on the earlier step, the order cannot change.
            Transform transZ = GetRotationZ(plane.Rotations.X);
            eVectorZ = transZ.OfPoint(XYZ.BasisY).Normalize();
            {
                curve = curve.get_Transformed(transZ);
            }
            XYZ eVectorX = null;
            Transform transX = GetRotation(XYZ.Zero, eVectorZ, plane.Rotations.Y);
            {
                eVectorX = transX.OfPoint(XYZ.BasisZ).Normalize();
                curve = curve.get_Transformed(transX);
            }
            Transform transY = GetRotation(XYZ.Zero, eVectorX, plane.Rotations.Z);
            {
                curve = curve.get_Transformed(transY);
            }
            // Translation to plane.Origin comes last, so all rotations happen about the world
            // origin.
            Transform translation = GetTranslation(plane.Origin);
            curve = curve.get_Transformed(translation);
            return curve;
        }

        /// <summary>
        /// Maps a point from the view crop box's local frame to model space through the crop box
        /// transform.
        /// </summary>
        public virtual XYZ GetTransformed(View view, XYZ value)
        {
            XYZ transformedValue = view.CropBox.Transform.OfPoint(value);
            return transformedValue;
        }

        /// <summary>
        /// Inverse of the view GetTransformed: a point sent through both comes back to its original
        /// value within floating-point tolerance.
        /// </summary>
        public virtual XYZ GetTransformedBack(View view, XYZ value)
        {
            XYZ transformedValue = view.CropBox.Transform.Inverse.OfPoint(value);
            return transformedValue;
        }

        /// <summary>
        /// Rotates copies of the curves with GetRotated, then moves them by the cross section's
        /// AlignmentPoint; the input collection is not modified and a read-only list is returned.
        /// </summary>
        public virtual ReadOnlyCollection<Curve> GetTransformed(BCrossSection crossSection, bool isFlat, ICollection<Curve> curves)
        {
            List<Curve> rotatedCurves = new List<Curve>(GetRotated(crossSection, isFlat, curves));
            Transform transformation = GetTranslation(crossSection.AlignmentPoint);
            for (int i = 0; i < rotatedCurves.Count; i++)
            {
                Curve curve = rotatedCurves[i];
                curve = curve.get_Transformed(transformation);
                rotatedCurves[i] = curve;
            }
            return rotatedCurves.AsReadOnly();
        }

        /// <summary>
        /// Array form of the curve GetTransformed; it forwards to the collection overload.
        /// </summary>
        public virtual ReadOnlyCollection<Curve> GetTransformed(BCrossSection crossSection, bool isFlat, params Curve[] curves)
        {
            ReadOnlyCollection<Curve> ret = GetTransformed(crossSection, isFlat, (ICollection<Curve>)curves);
            return ret;
        }

        /// <summary>
        /// Same rotation sequence as TransformCrossSection without the final translation: the fixed
        /// three turns run only when isFlat is true, then the cross section's Rotations X, Y and Z
        /// are applied about derived axes. The input is copied first, so the caller's collection
        /// stays unchanged.
        /// </summary>
        public virtual ReadOnlyCollection<Curve> GetRotated(BCrossSection crossSection, bool isFlat, ICollection<Curve> curves)
        {
            List<Curve> rotatedCurves = new List<Curve>(curves);
            if (isFlat)
            {
                Transform transformationRotationZ = Transform.get_Rotation(XYZ.Zero, XYZ.BasisZ, Math.PI / 2);
                for (int i = 0; i < rotatedCurves.Count; i++)
                {
                    Curve rotatedCurve = rotatedCurves[i];
                    rotatedCurve = rotatedCurve.get_Transformed(transformationRotationZ);
                    rotatedCurves[i] = rotatedCurve;
                }
                Transform transformationRotationY = Transform.get_Rotation(XYZ.Zero, XYZ.BasisY, Math.PI / 2);
                for (int i = 0; i < rotatedCurves.Count; i++)
                {
                    Curve rotatedCurve = rotatedCurves[i];
                    rotatedCurve = rotatedCurve.get_Transformed(transformationRotationY);
                    rotatedCurves[i] = rotatedCurve;
                }
                Transform transformationRotationZ2 = Transform.get_Rotation(XYZ.Zero, XYZ.BasisZ, Math.PI);
                for (int i = 0; i < rotatedCurves.Count; i++)
                {
                    Curve rotatedCurve = rotatedCurves[i];
                    rotatedCurve = rotatedCurve.get_Transformed(transformationRotationZ2);
                    rotatedCurves[i] = rotatedCurve;
                }
            }
            XYZ eVectorZ = null;
            Transform transformationZ = GetRotationZ(crossSection.Rotations.X);
            // With Rotations.X of zero this axis is world Y itself; otherwise it is world Y turned
            // about Z by that angle.
            eVectorZ = transformationZ.OfPoint(XYZ.BasisY).Normalize();
            for (int i = 0; i < rotatedCurves.Count; i++)
            {
                Curve rotatedCurve = rotatedCurves[i];
                rotatedCurve = rotatedCurve.get_Transformed(transformationZ);
                rotatedCurves[i] = rotatedCurve;
            }
            XYZ eVectorX = null;
            // The Y-step axis eVectorZ comes from the Z step, and the Z-step axis eVectorX from
            // this step, so the three steps must stay in this order.
            Transform transformationY = GetRotation(XYZ.Zero, eVectorZ, crossSection.Rotations.Y);
            {
                eVectorX = transformationY.OfPoint(XYZ.BasisZ).Normalize();
                for (int i = 0; i < rotatedCurves.Count; i++)
                {
                    Curve rotatedCurve = rotatedCurves[i];
                    rotatedCurve = rotatedCurve.get_Transformed(transformationY);
                    rotatedCurves[i] = rotatedCurve;
                }
            }
            Transform transformationX = GetRotation(XYZ.Zero, eVectorX, crossSection.Rotations.Z);
            {
                for (int i = 0; i < rotatedCurves.Count; i++)
                {
                    Curve rotatedCurve = rotatedCurves[i];
                    rotatedCurve = rotatedCurve.get_Transformed(transformationX);
                    rotatedCurves[i] = rotatedCurve;
                }
            }
            return rotatedCurves.AsReadOnly();
        }

        /// <summary>
        /// Array form of the curve GetRotated; it forwards to the collection overload.
        /// </summary>
        public virtual ReadOnlyCollection<Curve> GetRotated(BCrossSection crossSection, bool isFlat, params Curve[] curves)
        {
            ReadOnlyCollection<Curve> ret = GetRotated(crossSection, isFlat, (ICollection<Curve>)curves);
            return ret;
        }

        /// <summary>
        /// Point counterpart of the curve GetTransformed: points are rotated by GetRotated, then
        /// translated by the cross section's AlignmentPoint.
        /// </summary>
        public virtual ReadOnlyCollection<XYZ> GetTransformed(BCrossSection crossSection, bool isFlat, ICollection<XYZ> xyzs)
        {
            List<XYZ> rotatedXyzs = new List<XYZ>(GetRotated(crossSection, isFlat, xyzs));
            Transform transformation = GetTranslation(crossSection.AlignmentPoint);
            for (int i = 0; i < rotatedXyzs.Count; i++)
            {
                XYZ rotatedXyz = rotatedXyzs[i];
                rotatedXyz = transformation.OfPoint(rotatedXyz);
                rotatedXyzs[i] = rotatedXyz;
            }
            return rotatedXyzs.AsReadOnly();
        }

        /// <summary>
        /// Array form of the point GetTransformed; it forwards to the collection overload.
        /// </summary>
        public virtual ReadOnlyCollection<XYZ> GetTransformed(BCrossSection crossSection, bool isFlat, params XYZ[] xyzs)
        {
            ReadOnlyCollection<XYZ> ret = GetTransformed(crossSection, isFlat, (ICollection<XYZ>)xyzs);
            return ret;
        }

        /// <summary>
        /// Point counterpart of the curve GetRotated, with the same optional fixed turns, the same
        /// derived axes and the same order, applied with OfPoint to a copy of the input.
        /// </summary>
        public virtual ReadOnlyCollection<XYZ> GetRotated(BCrossSection crossSection, bool isFlat, ICollection<XYZ> xyzs)
        {
            List<XYZ> rotatedXyzs = new List<XYZ>(xyzs);
            if (isFlat)
            {
                Transform transformationRotationZ = Transform.get_Rotation(XYZ.Zero, XYZ.BasisZ, Math.PI / 2);
                for (int i = 0; i < rotatedXyzs.Count; i++)
                {
                    XYZ rotatedXyz = rotatedXyzs[i];
                    rotatedXyz = transformationRotationZ.OfPoint(rotatedXyz);
                    rotatedXyzs[i] = rotatedXyz;
                }
                Transform transformationRotationY = Transform.get_Rotation(XYZ.Zero, XYZ.BasisY, Math.PI / 2);
                for (int i = 0; i < rotatedXyzs.Count; i++)
                {
                    XYZ rotatedXyz = rotatedXyzs[i];
                    rotatedXyz = transformationRotationY.OfPoint(rotatedXyz);
                    rotatedXyzs[i] = rotatedXyz;
                }
                Transform transformationRotationZ2 = Transform.get_Rotation(XYZ.Zero, XYZ.BasisZ, Math.PI);
                for (int i = 0; i < rotatedXyzs.Count; i++)
                {
                    XYZ rotatedXyz = rotatedXyzs[i];
                    rotatedXyz = transformationRotationZ2.OfPoint(rotatedXyz);
                    rotatedXyzs[i] = rotatedXyz;
                }
            }
            XYZ eVectorZ = null;
            Transform transformationZ = GetRotationZ(crossSection.Rotations.X);
            eVectorZ = transformationZ.OfPoint(XYZ.BasisY).Normalize();
            for (int i = 0; i < rotatedXyzs.Count; i++)
            {
                XYZ rotatedXyz = rotatedXyzs[i];
                rotatedXyz = transformationZ.OfPoint(rotatedXyz);
                rotatedXyzs[i] = rotatedXyz;
            }
            XYZ eVectorX = null;
            Transform transformationY = GetRotation(XYZ.Zero, eVectorZ, crossSection.Rotations.Y);
            {
                eVectorX = transformationY.OfPoint(XYZ.BasisZ).Normalize();
                for (int i = 0; i < rotatedXyzs.Count; i++)
                {
                    XYZ rotatedXyz = rotatedXyzs[i];
                    rotatedXyz = transformationY.OfPoint(rotatedXyz);
                    rotatedXyzs[i] = rotatedXyz;
                }
            }
            Transform transformationX = GetRotation(XYZ.Zero, eVectorX, crossSection.Rotations.Z);
            {
                for (int i = 0; i < rotatedXyzs.Count; i++)
                {
                    XYZ rotatedXyz = rotatedXyzs[i];
                    rotatedXyz = transformationX.OfPoint(rotatedXyz);
                    rotatedXyzs[i] = rotatedXyz;
                }
            }
            return rotatedXyzs.AsReadOnly();
        }

        /// <summary>
        /// Array form of the point GetRotated; it forwards to the collection overload.
        /// </summary>
        public virtual ReadOnlyCollection<XYZ> GetRotated(BCrossSection crossSection, bool isFlat, params XYZ[] xyzs)
        {
            ReadOnlyCollection<XYZ> ret = GetRotated(crossSection, isFlat, (ICollection<XYZ>)xyzs);
            return ret;
        }

        /// <summary>
        /// Converts origin and axis with AsXYZ and the angle with UnitsBridge.AsInterfaceAngle
        /// before building the rotation, so callers pass angles in the bridge's own angle unit.
        /// </summary>
        public virtual Transform GetRotation(BXyz origin, BXyz axis, double angle)
        {
            XYZ eOrigin = Extension.ExtensionRevit.AsXYZ(origin);
            XYZ eAxis = Extension.ExtensionRevit.AsXYZ(axis);
            double dAngle = Extension.UnitsBridge.AsInterfaceAngle(angle);
            Transform ret = Transform.get_Rotation(eOrigin, eAxis, dAngle);
            return ret;
        }

        /// <summary>
        /// Only the angle is converted here; origin and axis are already Revit points.
        /// </summary>
        public virtual Transform GetRotation(XYZ origin, XYZ axis, double angle)
        {
            double dAngle = Extension.UnitsBridge.AsInterfaceAngle(angle);
            Transform ret = Transform.get_Rotation(origin, axis, dAngle);
            return ret;
        }

        /// <summary>
        /// Rotation about the world Z axis through the origin, with the angle converted the same
        /// way as in GetRotation.
        /// </summary>
        public virtual Transform GetRotationZ(double angle)
        {
            Transform ret = GetRotation(XYZ.Zero, XYZ.BasisZ, angle);
            return ret;
        }

        /// <summary>
        /// Converts the bridge point with AsXYZ and builds a pure translation by that vector.
        /// </summary>
        public virtual Transform GetTranslation(BXyz xyz)
        {
            XYZ eXyz = Extension.ExtensionRevit.AsXYZ(xyz);
            Transform ret = Transform.get_Translation(eXyz);
            return ret;
        }

        /// <summary>
        /// Builds the point from three separate coordinates through AsXYZ, then a translation by
        /// it.
        /// </summary>
        public virtual Transform GetTranslation(double x, double y, double z)
        {
            XYZ eXyz = Extension.ExtensionRevit.AsXYZ(x, y, z);
            Transform ret = Transform.get_Translation(eXyz);
            return ret;
        }

        #region Element

        /// <summary>
        /// Loads the family file, takes its first symbol, renames that symbol to familyTypeName,
        /// and places a structural beam instance from startPoint to endPoint on the zero level.
        /// Renaming changes the type in the host document, not only for this new instance.
        /// </summary>
        public virtual FamilyInstance NewLineFamilyInstance(BXyz startPoint, BXyz endPoint, string familyPath, string familyTypeName)
        {
            Family familyDuplicate = null;
            Document.LoadFamily(familyPath, BExtensionRevit.FamilyLoadOptions.Default, out familyDuplicate);

            Curve curve = null;
            curve = Application.Create.NewLineBound(Extension.ExtensionRevit.AsXYZ(startPoint), Extension.ExtensionRevit.AsXYZ(endPoint));
            // Only the first symbol yielded by the iterator is used, whatever other types the
            // family holds.
            FamilySymbolSetIterator eSymbols = familyDuplicate.Symbols.ForwardIterator();
            eSymbols.MoveNext();
            FamilySymbol symbol = eSymbols.Current as FamilySymbol;
            symbol.Name = familyTypeName;
            Level level = Extension.ExtensionRevit.GetLevelZero();
            return Document.Create.NewFamilyInstance(curve, symbol, level, StructuralType.Beam);
        }

        #endregion
    }
}
