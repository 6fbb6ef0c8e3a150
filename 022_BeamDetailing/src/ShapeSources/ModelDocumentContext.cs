using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Autodesk.Revit.DB;
using REX.Common.Geometry;
using REX.Common.Revit.Geometry;
using RDB = Autodesk.Revit.DB;
using REXG = REX.Common.Geometry;
using REXRVT = REX.Common.Revit;
using REXRVTG = REX.Common.Revit.Geometry;

namespace ShapeSources
{
    /// <summary>
    /// The mounting parts placed on the beam in the host document: the beams they go on (the
    /// attached beam set), the family symbols found for them and the instances placed, the
    /// names of host elements and the offsets of the beam's faces. The beam counterpart of the
    /// column module's mounting part placer.
    /// </summary>
    internal class ModelDocumentContext
    {
        private const double FeetInMetres = 0.3048;

        private readonly REX.Common.REXExtension extension;
        private readonly List<Element> placedElements = new List<Element>();
        private readonly FamilyCache.FamilySymbolCache symbolCache = new FamilyCache.FamilySymbolCache();
        private HostSets.BeamSourceService source;

        public ModelDocumentContext(REX.Common.REXExtension extension)
        {
            this.extension = extension;
        }

        /// <summary>
        /// The beams the mounting parts go on.
        /// </summary>
        public void AttachSource(HostSets.BeamSourceService beams)
        {
            source = beams;
        }

        public HostSets.BeamSourceService GetSource()
        {
            return source;
        }

        /// <summary>
        /// Forgets the instances placed and the symbols found.
        /// </summary>
        public void ResetCache()
        {
            placedElements.Clear();
            symbolCache.Clear();
        }

        public FamilyCache.FamilySymbolCache GetSymbolCache()
        {
            return symbolCache;
        }

        /// <summary>
        /// The instances placed since the last reset (a live, read-only view).
        /// </summary>
        public ReadOnlyCollection<Element> GetPlacedElements()
        {
            return new ReadOnlyCollection<Element>(placedElements);
        }

        /// <summary>
        /// The name of the host element with the id; empty when there is none.
        /// </summary>
        public string GetElementName(int elementId)
        {
            Element element = extension.Revit.CommandData().Application.ActiveUIDocument.Document.get_Element(new ElementId(elementId));
            return element == null ? string.Empty : element.Name;
        }

        /// <summary>
        /// Half the extents of the beam's face of the type along its two in-plane axes, in
        /// metres (third slot 0); all 0 without a beam, faces or such a face.
        /// </summary>
        public double[] GetFaceOffsets(REXFaceType faceType)
        {
            double[] xyz = new double[3];
            REXElement beam = source == null ? null : source.GetHostElement();
            if (beam == null || beam.faces == null)
                return xyz;
            PatternFace target = null;
            foreach (PatternFace face in beam.faces)
            {
                if (face.FaceType == faceType)
                {
                    target = face;
                    break;
                }
            }
            if (target == null)
                return xyz;
            XYZ origin = target.BoundaryBox.get_Item(0);
            XYZ extent = target.BoundaryBox.get_Item(1);
            double[] o = { origin.X, origin.Y, origin.Z };
            double[] e = { extent.X, extent.Y, extent.Z };
            double[] n = { target.Normal.X, target.Normal.Y, target.Normal.Z };
            int match = 0;
            for (int i = 0; i < 3 && match < 3; i++)
            {
                if (REXGeomUtilityBase.IsZero(n[i]))
                {
                    xyz[match] = 0.5 * (e[i] - o[i]) * FeetInMetres;
                    match++;
                }
            }
            return xyz;
        }

        #region Mounting parts (as the column module's placer does them, on the beams of the set)

        private const int MountingPartCategoryId = -2009030;
        private const string MountingPartType = "Mountingpart";
        private const RDB.BuiltInParameterGroup GeometryGroup = RDB.BuiltInParameterGroup.PG_GEOMETRY;
        private const RDB.BuiltInParameterGroup ConstructionGroup = RDB.BuiltInParameterGroup.PG_CONSTRUCTION;

        private Autodesk.Revit.UI.ExternalCommandData CommandData
        {
            get { return extension.Revit.CommandData(); }
        }

        /// <summary>
        /// The beams of the attached set as the engine reads them (those it can read).
        /// </summary>
        private List<REXRVTG.REXElement> BeamElements()
        {
            List<REXRVTG.REXElement> beams = new List<REXRVTG.REXElement>();
            if (source == null)
                return beams;
            REXRVTG.REXAnalyseElement analyser = new REXRVTG.REXAnalyseElement(CommandData, true);
            for (int i = 0; i < source.GetCount(); i++)
            {
                REXRVTG.REXElement beam = analyser.GetElemConcrete(source.GetElement(i));
                if (beam != null)
                    beams.Add(beam);
            }
            return beams;
        }

            /// <summary>
            /// Framework to collect the mounting part families of the current project
            /// and to check that they can be placed on the current elements.
            /// </summary>
            /// <returns>Judgment of mounting part family whether you create or not (True : Create OK).</returns>
            public bool IsValid()
            {
                // Starts false and turns true only once at least one symbol passes both the category
                // and the part-type checks.
                bool ret = false;

                // Clearing first keeps symbols from an earlier call from being registered a second
                // time.
                ResetCache();
                RDB.Document doc = CommandData.Application.ActiveUIDocument.Document;
                List<REXRVTG.REXElement> beams = BeamElements();
                IList<RDB.Element> faList =
                    REXRVTG.REXGeomUtility.FilterElements(doc, new Type[] { typeof(RDB.Family) });
                foreach (RDB.Element ela in faList)
                {
                    RDB.Family fa = ela as RDB.Family;
                    if (fa != null)
                    {
                        foreach (RDB.FamilySymbol fs in fa.Symbols)
                        {
                            if (fs.Category != null)
                            {
                                // Compared as a raw integer id, so the check does not depend on which
                                // category enum member this number maps to.
                                int bic = fs.Category.Id.IntegerValue;
                                // Category check
                                if (MountingPartCategoryId == bic)
                                {
                                    string pas = REXRVTG.REXGeomUtility.GetParameterStr
                                                            ( fs,
                                                            RDB.BuiltInParameter.FAMILY_CONTENT_PART_TYPE);
                                    // Mounting Part check
                                    if (MountingPartType == pas)
                                    {
                                        string name = fa.Name;
                                        symbolCache.RegisterSymbol( fs, name );

                                        ret = true;
                                    }
                                }
                            }
                        }
                        // Sorts after each family, not once at the end; the result is the same but the
                        // sort runs once per family.
                        symbolCache.SortAll();
                    }
                }
                {
                    // Every entry of the pattern must qualify: a single entry with no faces, or with a
                    // round bar section, makes the whole result false even if symbols were found.
                    for (int i = 0 ; i < beams.Count ; i++)
                    {
                        if (beams[i].faces == null ||
                            beams[i].faces.Count == 0)
                        {
                            ret = false;
                            break;
                        }
                        else if (REXG.REXSectionType.RawBarCircle ==
                                  ((REXG.REXSectionParams)beams[i].sectionBase).type)
                        {
                            ret = false;
                            break;
                        }
                    }
                    return ret;
                }
            }

            /// <summary>
            /// Framework to create a mounting part family in current project.
            /// </summary>
            /// <param name="part">Data class to create a mounting part family</param>
            /// <returns>Judgment of mounting part family whether you create or not (True : Create OK).</returns>
            public bool PlaceMountingPart( REXRVT.Concrete.MountingPart part )
            {
                bool ret = false;

                // Both names must match exactly, since lookup uses ordinal string equality in the
                // cache.
                RDB.FamilySymbol fs =
                        symbolCache.FindSymbol(part.FamilyName, part.TypeName);
                if (fs != null)
                {
                    List<REXRVTG.REXElement> beams = BeamElements();
                    for (int i = 0 ; i < beams.Count ; i++)
                    {
                        REXRVTG.REXElement rmei = beams[i];
                        // Part offsets are converted here, once per entry, before they go to
                        // CreateFaceInstance.
                        double offsetX = Helpers.RebarMaterialHelper.
                                    InterfaceSectionChar(extension.Context, part.X);
                        double offsetY = Helpers.RebarMaterialHelper.
                                    InterfaceSectionChar(extension.Context, part.Y);
                        RDB.FamilyInstance instance =
                                CreateFaceInstance(rmei, fs, part.FaceType, offsetX, offsetY, part.Angle);
                        // Stops at the first failed placement and returns false; instances already
                        // placed for earlier entries stay in the model and in placedElements.
                        if (instance == null)
                        {
                            return ret;
                        }
                        placedElements.Add(instance);
                        // Set Instance Parameter
                        for (int j = 0 ; j < part.InstanceParams.Count ; j++)
                        {
                            switch (part.InstanceParams[j].ValueType)
                            {
                                // ElementId values are never written back to the instance.
                                case REXRVT.Concrete.eStorageType.ElementId:
                                    break;
                                case REXRVT.Concrete.eStorageType.Double:
                                    double dbvol = System.Convert.
                                                 ToDouble(part.InstanceParams[j].Value);
                                    dbvol = Helpers.RebarMaterialHelper.InterfaceSectionChar(extension.Context, dbvol);
                                    REXRVTG.REXGeomUtility.SetParameter(instance,
                                                         part.InstanceParams[j].Name,
                                                         dbvol);
                                    break;
                                case REXRVT.Concrete.eStorageType.Integer:
                                    int intvalue =
                                            System.Convert.ToInt32(part.InstanceParams[j].Value);
                                    REXRVTG.REXGeomUtility.SetParameter(instance,
                                                         part.InstanceParams[j].Name,
                                                         intvalue);
                                    break;
                                case REXRVT.Concrete.eStorageType.String:
                                    string strvalue =
                                            System.Convert.ToString(part.InstanceParams[j].Value);
                                    REXRVTG.REXGeomUtility.SetParameter(instance,
                                                          part.InstanceParams[j].Name,
                                                          strvalue);
                                    break;
                            }
                        }
                    }
                    // True only means a matching symbol was found; with zero pattern entries nothing
                    // is placed and true is still returned.
                    ret = true;
                }
                return ret;
            }

            /// <summary>
            /// Framework to create a mounting part family in the face you select.
            /// </summary>
            /// <param name="rmei">Geometry of reinforcement</param>
            /// <param name="fs">Family symbol of single family</param>
            /// <param name="faceType">Face type which mars on</param>
            /// <param name="offsetX">X-distance from face center (real value)</param>
            /// <param name="offsetY">Y-distance from face center (real value)</param>
            /// <param name="angle">Rotated value on the focus face</param>
            /// <returns>Family instance of mounting part</returns>
            private RDB.FamilyInstance CreateFaceInstance(REXRVTG.REXElement rmei,
                       RDB.FamilySymbol fs, REXRVTG.REXFaceType faceType,
                       double offsetX, double offsetY, double angle)
            {
                // Places one instance on the first face of rmei whose type equals faceType; if none
                // matches, targetFace stays null and reading its Normal throws.
                RDB.FamilyInstance fi = null;
                REXRVTG.TransformRvt rvtT =
                            new REXRVTG.TransformRvt(rmei.rvtTransform);
                // The origin is dropped so that the rotated direction vector below gets only the
                // rotation of the element, not its position.
                rvtT.Origin = new RDB.XYZ();
                RDB.FamilyInstance rfi = (RDB.FamilyInstance)rmei.familyInst;
                REXRVTG.PatternFace targetFace = null;
                foreach (REXRVTG.PatternFace pf in rmei.faces)
                {
                    if (faceType == pf.FaceType)
                    {
                        targetFace = pf;
                        break;
                    }
                }
                double[] normal =
                        App.RevitGeometry.XyzExtensions.ToDoubleArray(targetFace.Normal);
                double[] faceb =
                        (targetFace.ChangeOrgin) ?
                         App.RevitGeometry.XyzExtensions.ToDoubleArray(targetFace.BoundaryBox[1])
                         : App.RevitGeometry.XyzExtensions.ToDoubleArray(targetFace.BoundaryBox[0]);
                // When ChangeOrgin is set the base corner is the far corner, so X is mirrored to keep
                // offsets measured in the same direction.
                double[] xy =
                        new double[] { (targetFace.ChangeOrgin) ? -offsetX : offsetX, offsetY };
                int faceb_match = 0;
                int xy_match = 0;
                // The normal is expected to lie along one axis; each of the two zero components in
                // turn takes the next offset. Example: normal (0,0,1) adds X to faceb[0] and Y to
                // faceb[1].
                for (int i = 0 ; i < normal.Length ; i++)
                {
                    if (REXG.REXGeomUtilityBase.IsZero(normal[i]))
                    {
                        faceb[i] += xy[xy_match];
                        xy_match++;
                    }
                    else
                    {
                        if (targetFace.ChangeOrgin)
                        {
                            RDB.XYZ org = targetFace.BoundaryBox[0];
                            RDB.XYZ leng = targetFace.BoundaryBox[1];
                            // With a flipped origin, the in-plane coordinate not covered by the
                            // offsets is pulled back by the box extent along that axis.
                            if (2 > i)
                            {
                                faceb[2] -= (leng.Z - org.Z);
                            }
                            if (2 == i)
                            {
                                faceb[1] -= (leng.Y - org.Y);
                            }
                        }
                    }
                }
                RDB.XYZ p = REXRVTG.REXGeomUtility.TransformSinglePt2Global(
                                    App.RevitGeometry.XyzExtensions.ToXyz(faceb), targetFace.Transform);
                // Reference in-plane direction: along Y when the normal is along X, otherwise along X,
                // before rotation.
                double[] p2 = new double[3];
                for (int i = 0 ; i < normal.Length ; i++)
                {
                    if (false == REXG.REXGeomUtilityBase.IsZero(normal[i]))
                    {
                        if (0 == i)
                        {
                            p2[1] = 1.0;
                        }
                        else
                        {
                            p2[0] = 1.0;
                        }
                    }
                }
                // Picks the two in-plane components, rotates them by angle in that plane, then writes
                // them back in the same order.
                double[] rxy = new double[2];
                int rxy_match = 0;
                for (int i = 0 ; i < normal.Length ; i++)
                {
                    if (REXG.REXGeomUtilityBase.IsZero(normal[i]))
                    {
                        rxy[rxy_match] = p2[i];
                        rxy_match++;
                    }
                }
                rxy = REXG.REXGeomUtilityBase.RotateXY(rxy, angle);
                rxy_match = 0;
                for (int i = 0 ; i < normal.Length ; i++)
                {
                    if (REXG.REXGeomUtilityBase.IsZero(normal[i]))
                    {
                        p2[i] = rxy[rxy_match];
                        rxy_match++;
                    }
                }
                // The direction goes through rvtT, which has no translation, so only the element
                // rotation is applied.
                RDB.XYZ dir = REXRVTG.REXGeomUtility.TransformSinglePt2Global(
                                    App.RevitGeometry.XyzExtensions.ToXyz(p2), rvtT);

                fi = null;
                // Any creation error gives a null result; callers treat null as a failed placement.
                try
                {
                    fi = CommandData.Application.ActiveUIDocument.Document.Create.NewFamilyInstance(targetFace.Face, p, dir, fs);
                }
                catch (Exception)
                {
                }
                return fi;
            }

            /// <summary>
            /// Framework to display a parameter attributes in a same mounting part family.
            /// </summary>
            /// <param name="familyName">Family name that corresponds with the mounting part</param>
            /// <param name="typeName">Type name that corresponds with the mounting part</param>
            /// <returns>Parameter attributes</returns>
            public List<REXRVT.Concrete.MountParam> ReadInstanceParams(string familyName, string typeName)
            {
                List<REXRVT.Concrete.MountParam> ret =
                                    new List<REXRVT.Concrete.MountParam>();

                // resetF only says the family was found; fs can still be null if the type name does
                // not match.
                bool resetF = false;
                RDB.FamilySymbol fs =
                    symbolCache.TryFindSymbol(familyName, typeName, out resetF);
                REXRVTG.REXElement rmei = source == null ? null : source.GetHostElement();

                // A temporary instance is placed on the first face with no offset or rotation just to
                // read its instance parameters, then deleted.
                if (resetF && rmei != null && rmei.faces != null &&
                    0 < rmei.faces.Count)
                {
                    RDB.FamilyInstance fi =
                             CreateFaceInstance(rmei, fs, rmei.faces[0].FaceType, 0.0, 0.0, 0.0);
                    if (fi != null)
                    {
                        foreach (RDB.Parameter rp in fi.Parameters)
                        {
                            // Only Construction and Geometry group parameters are reported.
                            if (ConstructionGroup == rp.Definition.ParameterGroup ||
                                GeometryGroup == rp.Definition.ParameterGroup)
                            {
                                ret.Add(CreateMountParam(rp));
                            }
                        }
                        // Mounting part delete
                        CommandData.Application.ActiveUIDocument.
                                      Document.Delete(fi);
                    }
                }
                return ret;
            }

            /// <summary>
            /// Framework to display a parameter attributes in a same mounting part family.
            /// </summary>
            /// <param name="familyName">Family name that corresponds with the mounting part</param>
            /// <param name="typeName">Type name that corresponds with the mounting part</param>
            /// <returns>Parameter attributes</returns>
            public List<REXRVT.Concrete.MountParam> ReadSymbolParams(string familyName, string typeName)
            {
                List<REXRVT.Concrete.MountParam> ret =
                                    new List<REXRVT.Concrete.MountParam>();

                bool resetF = false;
                RDB.FamilySymbol fs =
                    symbolCache.TryFindSymbol(familyName, typeName, out resetF);

                // If the family is known but the type name is not found, fs is null and reading
                // fs.Parameters throws.
                if (resetF)
                {
                    foreach (RDB.Parameter rp in fs.Parameters)
                    {
                        if (ConstructionGroup == rp.Definition.ParameterGroup ||
                            GeometryGroup == rp.Definition.ParameterGroup)
                        {
                            ret.Add(CreateMountParam(rp));
                        }
                    }
                }
                return ret;
            }

            /// <summary>
            /// Framework to creat parameter attributes in a same mounting part family.
            /// </summary>
            /// <param name="parameter">Current parameter</param>
            /// <returns>Parameter attributes</returns>
            private REXRVT.Concrete.MountParam CreateMountParam( RDB.Parameter parameter )
            {
                REXRVT.Concrete.MountParam ret =
                                    new REXRVT.Concrete.MountParam();
                ret.Name = parameter.Definition.Name;
                RDB.BuiltInParameterGroup bipg =
                                    parameter.Definition.ParameterGroup;
                switch (bipg)
                {
                    case ConstructionGroup:
                        ret.ParamGroup =
                                REXRVT.Concrete.eParameterGroup.Construction;
                        break;
                    case GeometryGroup:
                        ret.ParamGroup =
                                REXRVT.Concrete.eParameterGroup.Geometry;
                        break;
                    default:
                        ret.ParamGroup =
                                REXRVT.Concrete.eParameterGroup.Invalid;
                        break;
                }
                // Doubles are turned from feet to meters here; PlaceMountingPart changes them back
                // through InterfaceSectionChar when it writes them.
                switch (parameter.StorageType)
                {
                    // A None storage type still shows its formatted text through AsValueString.
                    case RDB.StorageType.None:
                        ret.ValueType = REXRVT.Concrete.eStorageType.None;
                        ret.Value = parameter.AsValueString();
                        break;
                    case RDB.StorageType.Integer:
                        ret.ValueType = REXRVT.Concrete.eStorageType.Integer;
                        ret.Value = parameter.AsInteger();
                        break;
                    case RDB.StorageType.Double:
                        ret.ValueType = REXRVT.Concrete.eStorageType.Double;
                        ret.Value = parameter.AsDouble() * FeetInMetres;
                        break;
                    case RDB.StorageType.String:
                        ret.ValueType = REXRVT.Concrete.eStorageType.String;
                        ret.Value = parameter.AsString();
                        break;
                    case RDB.StorageType.ElementId:
                        ret.ValueType = REXRVT.Concrete.eStorageType.ElementId;
                        ret.Value = parameter.AsElementId().IntegerValue;
                        break;
                }
                return ret;
            }

        #endregion
    }
}
