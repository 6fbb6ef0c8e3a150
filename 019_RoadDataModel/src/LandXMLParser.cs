/*
 * Reads a LandXML 1.0, 1.1 or 1.2 file into a LandXMLProject. Each Alignments group becomes a
 * road, and its alignments get horizontal elements, cross-sections and vertical profiles; when
 * requested, each Surface with a Definition becomes a topography surface with its points.
 * LoadRoadFromXML is the entry point and must run before any loader. It resets the message lists
 * and offsets, binds the root namespace to the prefix "A" that every XPath query here uses, and
 * builds the UnitsCollector that the unit conversions read. Numbers pass through ParseDouble and
 * then a conversion to meters, and coordinates also pass through the Rebase methods, which share
 * the nullable offset fields later published as BaseAlignment.InternalOffset. Most problems are
 * not thrown to the caller: loaders catch per element, per alignment or per surface group, append
 * UserMessage entries to Errors or Warnings, and carry on.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using System.IO;
using System.Collections;
using RoadDataModel.Common;
using RoadDataModel.Curves.Horizontal;
using RoadDataModel.Exceptions;
using RoadDataModel.Road;
using RoadDataModel.Topography;
using RoadDataModel.Curves.Common;
using System.Globalization;
using Strings = RoadDataModel.Resources.Strings;
using REX.Common;

namespace RoadDataModel
{
    /// <summary>
    /// The namespace manager, number format, unit settings, offsets, code list and message lists
    /// are all instance fields that LoadRoadFromXML overwrites or clears at the start of each load,
    /// so the state seen by the loaders always belongs to the most recent call.
    /// </summary>
    public class LandXMLParser
    {
        private XmlNamespaceManager nsManager;
        /// <summary>
        /// Number format for ParseDouble and NghBrMaterialsInterprete, created fresh on each load.
        /// </summary>
        private NumberFormatInfo nft;
        /// <summary>
        /// Public message lists filled during a load. The same Warnings instance is handed to
        /// UnitsCollector and to Alignment.SetAppropriateDefaultStartEndStations, so their messages
        /// land here too. Errors can hold entries even when LoadRoadFromXML returns true, because
        /// most loaders record a problem and continue instead of throwing.
        /// </summary>
        public List<UserMessage> Warnings = new List<UserMessage>();
        public List<UserMessage> Errors = new List<UserMessage>();
        /// <summary>
        /// Per-axis origin used by RebaseX/Y/Z. While an offset is null, the next coordinate read
        /// on that axis becomes the origin. Once set, it is subtracted from every later coordinate
        /// on that axis, and at the end of a load it is published as BaseAlignment.InternalOffset.
        /// </summary>
        private double? xOffset;
        private double? yOffset;
        private double? zOffset;

        /// <summary>
        /// Created per load from the document's Units element. It supplies the horizontal and
        /// vertical length units used by the conversion helpers, so it must exist before any loader
        /// converts a value.
        /// </summary>
        private UnitsCollector UnitsAnalyzer;

        private REXExtension _extension;

        /// <summary>
        /// The getter throws when the constructor received null, so code reading Extension fails
        /// with this message instead of a null reference deeper in.
        /// </summary>
        private REXExtension Extension
        {
            get
            {
                if (_extension == null)
                {
                    throw new Exception("extension object hasn't been initialized");
                }
                return _extension;
            }
        }

        /// <summary>
        /// Ordered list of point codes that ChooseCrossSectionPnts tries in turn. It is replaced by
        /// the list passed to each LoadRoadFromXML call.
        /// </summary>
        private List<string> CrossSectionCode = new List<string>();

        #region units factors

        /// <summary>
        /// Multipliers from each unit to meters, applied by the From... helpers. They are public
        /// fields, so changing one changes every later conversion made by this instance.
        /// </summary>
        public double MmFactor = 0.001;
        public string MmName = "mm";
        public double CmFactor = 0.01;
        public double KmFactor = 1000.0;
        public double InchFactor = 0.0254;
        public double FootFactor = 0.3048;
        public double USSurveyFtFactor = 0.30480061;
        public double MileFactor = 1609.344;
        public double DecimeterFactor = 0.1;
        public double YardFactor = 0.9144;

        #endregion

        public LandXMLParser(REXExtension extension)
        {
            _extension = extension;
        }

        #region loadRoadFromXML

        /// <summary>
        /// Convenience entry that always loads surfaces. Any exception that escapes the full
        /// overload becomes an entry in Errors and the result false.
        /// </summary>
        public bool LoadRoadFromXML(string path, ref LandXMLProject project, List<string> CrossSectionCode)
        {
            try
            {
                return LoadRoadFromXML(path, ref project, true, CrossSectionCode);
            }
            catch (LandXMLOperationException ex)
            {
                UserMessage errMsg = new UserMessage(ex.Message);
                Errors.Add(errMsg);
            }
            catch (Exception ex)
            {
                UserMessage errMsg = new UserMessage(ex.Message);
                Errors.Add(errMsg);
            }

            return false;
        }

        /// <summary>
        /// Returns true when the document was read to the end without an exception reaching this
        /// level. Per-element problems reported by the loaders still leave it true, so callers
        /// should also inspect Errors and Warnings. Passing false for loadSurface skips every
        /// Surfaces group.
        /// </summary>
        public bool LoadRoadFromXML(string path, ref LandXMLProject project, bool loadSurface, List<string> CrossSectionCode)
        {
            // Stored before the try so that cross-section loading, which runs inside LoadRoads,
            // sees the caller's code list.
            this.CrossSectionCode = CrossSectionCode;

            try
            {
                BaseAlignment.ClearOffsetsAndRotations();

                project.ProjectFilePath = path;
                project.ProjectName = Path.GetFileName(path);
                project.Source = LandXMLProject.Sources.LandXML;
                // Messages from a previous load are discarded here, so a caller must read them
                // before calling again.
                Warnings.Clear();
                Errors.Clear();
                // Setting the offsets to 0.0 gives them a value, so RebaseX/Y/Z subtract zero
                // during this load and coordinates keep their file values. A null offset would
                // instead make the first coordinate read on that axis the origin.
                xOffset = 0.0;
                yOffset = 0.0;
                zOffset = 0.0;

                XmlDocument reader = new XmlDocument();
                // With no resolver set, external resources referenced by the file, such as a DTD,
                // are not fetched while loading.
                reader.XmlResolver = null;
                reader.Load(path);
                reader.Normalize();

                nsManager = new XmlNamespaceManager(reader.NameTable);

                // A default-constructed NumberFormatInfo has culture-independent settings, so
                // numbers are parsed the same way whatever the machine's regional settings.
                nft = new NumberFormatInfo();
                nft.NumberGroupSeparator = ".";

                // The prefix "A" is bound to whichever of the three supported LandXML namespaces
                // the root uses, and every XPath query in the loaders is written with that prefix.
                // A root in any other namespace is rejected here, before anything is read.
                switch (reader.DocumentElement.NamespaceURI)
                {
                    case "http://www.landxml.org/schema/LandXML-1.2":
                        {
                            nsManager.AddNamespace("A", "http://www.landxml.org/schema/LandXML-1.2");
                            break;
                        }
                    case "http://www.landxml.org/schema/LandXML-1.1":
                        {
                            nsManager.AddNamespace("A", "http://www.landxml.org/schema/LandXML-1.1");
                            break;
                        }
                    case "http://www.landxml.org/schema/LandXML-1.0":
                        {
                            nsManager.AddNamespace("A", "http://www.landxml.org/schema/LandXML-1.0");
                            break;
                        }
                    default:
                        {
                            throw new LandXMLOperationException(string.Format(Strings.Texts.ER_NotSupportedXMLFile, path));
                        }
                }

                XmlElement e = reader.DocumentElement;

                // Built after the namespace is registered because it queries A:Units, and before
                // LoadRoads because every unit conversion reads it.
                UnitsAnalyzer = new UnitsCollector(e, nsManager, Warnings);

                LoadRoads(e, project);

                if (loadSurface)
                {
                    LoadSurfaeces(e, project);
                }

                // Publishes the final per-axis offsets; an axis that is still null is published as
                // 0.
                BaseAlignment.InternalOffset = new SpaceXYZ(xOffset.HasValue ? xOffset.Value : 0.0, yOffset.HasValue ? yOffset.Value : 0.0, zOffset.HasValue ? zOffset.Value : 0.0);
                // All lengths were converted to meters while reading, so the project is marked as
                // metric whatever unit the file declares.
                project.LinearUnit = LandXMLProject.Units.meter;
            }
            catch (LandXMLOperationException ex)
            {
                // Each failure that reaches here becomes one error message and false. Roads added
                // to the project before the exception stay in it.
                UserMessage errMsg = new UserMessage(ex.Message);
                Errors.Add(errMsg);
                return false;
            }
            catch (XmlException ex)
            {
                UserMessage errMsg = new UserMessage(ex.Message);
                Errors.Add(errMsg);
                return false;
            }
            catch (Exception ex)
            {
                UserMessage errMsg = new UserMessage(ex.Message);
                Errors.Add(errMsg);
                return false;
            }

            return true;
        }

        private void LoadRoads(XmlElement element, LandXMLProject project)
        {
            // Searches all descendants, so Alignments groups at any depth are taken. A document
            // with none only records an error, and the loop below then does nothing.
            XmlNodeList allignemntsList = element.SelectNodes(".//A:Alignments", nsManager);
            if (allignemntsList.Count == 0)
            {
                UserMessage errMsg = new UserMessage(Strings.Texts.ER_NoRoads);
                Errors.Add(errMsg);
            }

            // alignments loop
            IEnumerator iEnumerator = allignemntsList.GetEnumerator();
            // Counter for default road names. It advances only when a group has no name, so groups
            // named "", "Main", "" become default 1, Main and default 2.
            int roadN = 1;
                
            while(iEnumerator.MoveNext())
            {
                XmlNode nodeItem = (XmlNode)iEnumerator.Current;
                
                RoadDefinition rDef = new RoadDefinition(project);

                string tempStr = GetAttributeString(nodeItem,"name");

                rDef.Name = tempStr!=string.Empty ? tempStr : Strings.Texts.DEF_RoadName + " " + roadN++;

                // Each Alignment below the group becomes one alignment of this road. A road
                // without any is still added to the project, with a warning.
                XmlNodeList childList = nodeItem.SelectNodes(".//A:Alignment", nsManager);

                if (childList.Count == 0)
                {
                    MessageParam[] errorParams = new MessageParam[1];
                    errorParams[0] = new MessageParam(rDef.Name);
                    UserMessage c = new UserMessage(Strings.Texts.WA_RoadWithoutAlignments, errorParams);
                    Warnings.Add(c);
                }

                // alignment loop
                IEnumerator iiEnumerator = childList.GetEnumerator();
                // Restarts at 1 for each road and is passed by reference, so LoadAlignments
                // advances it only when it has to invent an alignment name.
                int alignmentN = 1;
                while (iiEnumerator.MoveNext())
                {
                    XmlNode alignmentNode = (XmlNode)iiEnumerator.Current;

                    Alignment alignment = new Alignment(rDef);

                    // LoadAlignments reports its own failures and returns normally, so the
                    // alignment is added below even when it was only partly read.
                    LoadAlignments(alignmentNode, alignment, ref alignmentN, rDef.Name);

                    alignment.ParentRoad = rDef;
                    rDef.Alignments.Add(alignment);
                }

                project.Roads.Add(rDef);
            }
        }


        /// <summary>
        /// Loads alignment
        /// </summary>
        /// <param name="node"></param>
        /// <param name="alignment"></param>
        private void LoadAlignments(XmlNode node, Alignment alignment, ref int alignmentN, string roadName)
        {
            string tempValue;
            XmlAttribute descriptionAtt;
            XmlNodeList coordGeomNodes;
            
            // name, length and staStart are read with the indexer and are required. A missing one
            // throws, and the outer catch records ER_AlignmnetParse, skipping all geometry,
            // cross-sections and profiles of this alignment.
            try
            {
                tempValue = node.Attributes["name"].Value;
                alignment.Name = tempValue != string.Empty ? tempValue : Strings.Texts.DEF_AlignmentName + " " + alignmentN++;

                tempValue = node.Attributes["length"].Value;
                // length and staStart pass through GetAttributeDouble, so both arrive in meters.
                alignment.Length = GetAttributeDouble(tempValue);

                tempValue = node.Attributes["staStart"].Value;
                alignment.Start = GetAttributeDouble(tempValue);

                descriptionAtt = node.Attributes["desc"];
                alignment.Description = descriptionAtt != null ? descriptionAtt.Value : string.Empty;

                // The default selection spans the whole alignment; for example, staStart 100 and
                // length 250 give 100 to 350. It is then passed to
                // SetAppropriateDefaultStartEndStations together with the Warnings list.
                alignment.DefaultSelectionStart = alignment.Start;
                alignment.DefaultSelectionEnd = alignment.Start + alignment.Length;
                alignment.SetAppropriateDefaultStartEndStations(Warnings);

                #region Horizontalalignment

                // horizontal alignment - coordgeom
                coordGeomNodes = node.SelectNodes(".//A:CoordGeom", nsManager);

                // A missing CoordGeom is recorded as an error but does not stop the method;
                // cross-sections and profiles are still read.
                if (coordGeomNodes.Count == 0)
                {
                    MessageParam[] errorParams = new MessageParam[2];
                    errorParams[0] = new MessageParam(roadName);
                    errorParams[1] = new MessageParam(alignment.Name);

                    UserMessage a = new UserMessage(Strings.Texts.ER_NoCoordGeoms, errorParams);
                    Errors.Add(a);
                }

                IEnumerator series = coordGeomNodes.GetEnumerator();

                while (series.MoveNext())
                {
                    XmlNode serieNode = (XmlNode)series.Current;
                    IEnumerator serieEnumerator = serieNode.ChildNodes.GetEnumerator();
                    // Each CoordGeom starts again at the alignment's start station, and stations
                    // inside it accumulate from element lengths. For example, start 100 with a
                    // Line of length 40 then a Curve of 25 gives the Curve staBeg 140 and the next
                    // element 165.
                    double temporaryStation = alignment.Start;

                    while (serieEnumerator.MoveNext())
                    {
                        try
                        {
                            XmlNode geomElement = (XmlNode)serieEnumerator.Current;
                            // An element whose name LoadCurve does not handle is not added, but
                            // its length attribute still advances the station on the next line.
                            LoadCurve(geomElement, alignment, temporaryStation);
                            temporaryStation += GetAttributeDouble(GetSourceAttributeString(geomElement, "length"));
                        }
                        catch (Exception ex)
                        {
                            // A failed element is reported with the station where it begins and
                            // skipped. Because the addition above is never reached, the station is
                            // not advanced, and the next element starts at the same station.
                            ex.ToString();
                            MessageParam[] errorParams = new MessageParam[3];
                            errorParams[0] = new MessageParam(roadName);
                            errorParams[1] = new MessageParam(alignment.Name);
                            errorParams[2] = new MessageParam(temporaryStation);
                            UserMessage a = new UserMessage(Strings.Texts.ER_CoordGeomsError, errorParams);
                            Errors.Add(a);
                        }
                    }
                }
                #endregion

                #region cross-sections
                
                // CrossSect elements are collected from every CrossSects group below this
                // alignment, in document order.
                XmlNodeList crossSectionsNodes = node.SelectNodes(".//A:CrossSects", nsManager);
                
                if (crossSectionsNodes != null)
                {
                    IEnumerator csSerieEnumerator = crossSectionsNodes.GetEnumerator();
                    while (csSerieEnumerator.MoveNext())
                    {
                        XmlNode csSerieNode = (XmlNode)csSerieEnumerator.Current;
                        XmlNodeList csNodes = csSerieNode.SelectNodes(".//A:CrossSect", nsManager);
                        IEnumerator csEnumerator = csNodes.GetEnumerator();
                        while (csEnumerator.MoveNext())
                        {
                            XmlNode csNode = (XmlNode)csEnumerator.Current;
                            LoadCrossection(csNode, alignment);                            
                        }
                    }
                }
                #endregion

                #region VerticalProfile

               //================ PROFILE =================

                XmlNodeList profileNodes = node.SelectNodes(".//A:Profile", nsManager);

                // A missing profile is only a warning; the alignment is kept without a vertical
                // profile.
                if (profileNodes.Count == 0)
                {
                    MessageParam[] errorParams = new MessageParam[2];
                    errorParams[0] = new MessageParam(roadName);
                    errorParams[1] = new MessageParam(alignment.Name);

                    UserMessage a = new UserMessage(Strings.Texts.WA_Noprofiles, errorParams);
                    Warnings.Add(a);
                }

                if (profileNodes != null)
                {
                    IEnumerator pSerieEn = profileNodes.GetEnumerator();
                    while (pSerieEn.MoveNext())
                    {
                        XmlNode pNode = (XmlNode)pSerieEn.Current;

                        VerticalProfile verticalProfile = new VerticalProfile();

                        verticalProfile.Name = GetAttributeString(pNode, "name");

                        if (pNode.HasChildNodes)
                        {
                            IEnumerator enChilds = pNode.ChildNodes.GetEnumerator();

                            while (enChilds.MoveNext())
                            {
                                XmlNode childNode = (XmlNode)enChilds.Current;
                                // Children are matched on Name, which includes any namespace
                                // prefix. Other child types are ignored, and the profile is added
                                // below even if no child matched.
                                switch (childNode.Name)
                                {
                                    case "ProfSurf":
                                        {
                                            LoadPV(childNode, verticalProfile);
                                            break;
                                        }
                                    case "ProfAlign":
                                        {
                                            LoadVerProfile(childNode, verticalProfile);
                                            break;
                                        }
                                }
                            }
                        }
                        alignment.VerticalProfile.Add(verticalProfile);
                    }
                }
                #endregion
            }
            catch (Exception ex)
            {
                ex.ToString();
                MessageParam[] errorParams = new MessageParam[2];
                errorParams[0] = new MessageParam(roadName);
                errorParams[1] = new MessageParam(alignment.Name);

                UserMessage a = new UserMessage(Strings.Texts.ER_AlignmnetParse, errorParams);
                Errors.Add(a);
            }
        }

        #endregion

        /// <summary>
        /// Dispatches a CoordGeom child by element name to the builder for that shape and appends
        /// the result to the alignment's horizontal projection. Any other name yields null, and
        /// nothing is added.
        /// </summary>
        private void LoadCurve(XmlNode node, Alignment owner, double staBeg)
        {
            IHorizontalElement curve = null;

            switch (node.Name)
            {
                case "Line":
                    {
                        curve = Loadline(node, staBeg);
                        break;
                    }
                case "Spiral":
                    {
                        curve = LoadSpiral(node, staBeg);
                        break;
                    }
                case "Curve":
                    {
                        curve = LoadArc(node, staBeg);
                        break;
                    }
           }

            if(curve != null)
            {
                owner.HorizontalProjection.Add(curve);
            }
        }

        /// <summary>
        /// Start and End are optional children; a missing one stays null and is passed to
        /// HorizontalLine as null. A missing length attribute adds a warning and reads as -1 times
        /// the unit factor.
        /// </summary>
        private HorizontalLine Loadline(XmlNode node, double staBeg)
        {
            IEnumerator items = node.ChildNodes.GetEnumerator();
            SpaceXYZ start = null;
            SpaceXYZ end = null;

            while (items.MoveNext())
            {
                XmlNode item = (XmlNode)items.Current;
                switch (item.Name)
                {
                    case "Start":
                        {
                            start = SpaceInterprete(item.InnerText.Trim());
                            break;
                        }
                    case "End":
                        {
                            end = SpaceInterprete(item.InnerText.Trim());
                            break;
                        }
                }
            }

            double length = GetAttributeDouble(GetSourceAttributeString(node, "length"));
            double sta = staBeg;

            HorizontalLine retValue = new HorizontalLine(start, end, length, sta);

            string dir = GetSourceAttributeString(node, "dir");
            retValue.Dir = GetAttributeDouble(dir);

            return retValue;
        }
        
        /// <summary>
        /// Collects the Start, End and PI points from the children, then picks the spiral class
        /// from the spiType attribute.
        /// </summary>
        private CommonSpiral LoadSpiral(XmlNode node, double staBeg)
        {
            SpaceXYZ Start = null, End = null, PI = null;
            IEnumerator items = node.ChildNodes.GetEnumerator();

            while (items.MoveNext())
            {
                XmlNode item = (XmlNode)items.Current;
                switch (item.Name)
                {
                    case "Start":
                        {
                            Start = SpaceInterprete(item.InnerText.Trim());
                            break;
                        }
                    case "End":
                        {
                            End = SpaceInterprete(item.InnerText.Trim());
                            break;
                        }
                    case "PI":
                        {
                            PI = SpaceInterprete(item.InnerText.Trim());
                            break;
                        }
                }
            }
            double length = GetAttributeDouble(GetSourceAttributeString(node, "length"));
            
            CommonSpiral.SpiralTypeEnum spiralType = CommonSpiral.SpiralTypeEnum.undefinied;
            CommonSpiral retValue = null;

            // spiType is read with the indexer. A missing attribute throws a
            // NullReferenceException, which this method does not catch, so it reaches the
            // per-element catch in LoadAlignments.
            string atrSpiType = node.Attributes["spiType"].Value;

            try
            {
                // Parsed case-insensitively, so "Clothoid" and "clothoid" both give a Clothoid.
                // Text that is not an enum name throws ArgumentException, and the catch falls back
                // to a plain CommonSpiral.
                spiralType = (CommonSpiral.SpiralTypeEnum)Enum.Parse(typeof(CommonSpiral.SpiralTypeEnum), atrSpiType, true);
                switch (spiralType)
                {
                    case CommonSpiral.SpiralTypeEnum.clothoid:
                        {
                            retValue = new Clothoid(Start, End, length, staBeg);
                            break;
                        }
                    case CommonSpiral.SpiralTypeEnum.undefinied:
                        {
                            retValue = new CommonSpiral(Start, End, length, staBeg);
                            break;
                        }
                }

                retValue.SpiralType = spiralType;
            }
            catch (ArgumentException ex)
            {
                ex.ToString();
                spiralType = CommonSpiral.SpiralTypeEnum.undefinied;
                retValue = new CommonSpiral(Start, End, length, staBeg);
            }

            retValue.PI = PI;
            // Radii are converted with the vertical length unit. An "INF" radius becomes
            // double.MaxValue times that factor, e.g. exactly MaxValue in a meter file. radiusEnd,
            // radiusStart and rot are read with the indexer and are required; rot is kept as raw
            // text.
            retValue.RadiusEnd = ConvertLengthToBaseUnitWithSourceUnits(node.Attributes["radiusEnd"].Value, UnitsAnalyzer.VertLengthUnit);
            retValue.RadiusStart = ConvertLengthToBaseUnitWithSourceUnits(node.Attributes["radiusStart"].Value, UnitsAnalyzer.VertLengthUnit);
            retValue.Rot = node.Attributes["rot"].Value;
            retValue.TanLong = GetAttributeDouble(GetSourceAttributeString(node, "tanLong"));
            retValue.TanShort = GetAttributeDouble(GetSourceAttributeString(node, "tanShort"));
            retValue.Theta = GetAttributeDouble(GetSourceAttributeString(node, "theta"));
            retValue.TotalX = GetAttributeDouble(GetSourceAttributeString(node, "totalX"));
            retValue.TotalY = GetAttributeDouble(GetSourceAttributeString(node, "totalY"));
            return retValue;
        }

        /// <summary>
        /// Follows the same pattern as LoadSpiral, with an extra Center point. Attributes read
        /// through GetSourceAttributeString add a warning when missing. delta, external, midOrd,
        /// radius and tangent are read through GetAttributeString and silently become -1 times the
        /// unit factor when absent.
        /// </summary>
        private HorizontalArc LoadArc(XmlNode node, double staBeg)
        {
            SpaceXYZ Start = null, End = null, PI = null, Center = null;
            IEnumerator items = node.ChildNodes.GetEnumerator();
            while (items.MoveNext())
            {
                XmlNode item = (XmlNode)items.Current;
                switch (item.Name)
                {
                    case "Start":
                        {
                            Start = SpaceInterprete(item.InnerText.Trim());
                            break;
                        }
                    case "End":
                        {
                            End = SpaceInterprete(item.InnerText.Trim());
                            break;
                        }
                    case "PI":
                        {
                            PI = SpaceInterprete(item.InnerText.Trim());
                            break;
                        }
                    case "Center":
                        {
                            Center = SpaceInterprete(item.InnerText.Trim());
                            break;
                        }
                }
            }
            double length = GetAttributeDouble(GetSourceAttributeString(node, "length"));
            
            HorizontalArc retValue = new HorizontalArc(Start, End, length, staBeg);
            
            retValue.Center = Center;
            retValue.PI = PI;
            retValue.Rot =  GetSourceAttributeString(node, "rot");
            retValue.DirStart = GetAttributeDouble(GetSourceAttributeString(node, "dirStart"));
            retValue.DirEnd = GetAttributeDouble(GetSourceAttributeString(node, "dirEnd"));
            retValue.Chord = GetAttributeDouble(GetSourceAttributeString(node, "chord"));

            // A missing crvType reads as an empty string, which Enum.Parse rejects with
            // ArgumentException, so it ends up as undefinied just like an unknown value.
            string atrCrvType = GetSourceAttributeString(node, "crvType");

            try
            {
                retValue.CrvType = (CoordGeomCurve.CurveTypeEnum)Enum.Parse(typeof(CoordGeomCurve.CurveTypeEnum), atrCrvType, true);
            }
            catch (ArgumentException ex)
            {
                ex.ToString();
                retValue.CrvType = CoordGeomCurve.CurveTypeEnum.undefinied;
            }

            retValue.Delta = GetAttributeDouble(GetAttributeString(node, "delta"));
            retValue.External = GetAttributeDouble(GetAttributeString(node, "external"));
            retValue.MidOrd = GetAttributeDouble(GetAttributeString(node, "midOrd"));
            // The radius uses the vertical length unit, like the spiral radii; the other lengths
            // here use the horizontal unit.
            retValue.Radius = ConvertLengthToBaseUnitWithSourceUnits(GetAttributeString(node, "radius"), UnitsAnalyzer.VertLengthUnit);
            retValue.Tangent = GetAttributeDouble(GetAttributeString(node, "tangent"));

            return retValue;
        }

        /// <summary>
        /// Reads a plan coordinate in northing-easting order and rebases both values.
        /// </summary>
        private bool CrdInterprete(string source, out double X, out double Y)
        {
            return CrdInterprete(source, false, out X, out Y);
        }

        /// <summary>
        /// Reads an "offset elevation" pair (the point's height to the axis, which CrossSectionPnt
        /// turns into a slope over the offset). Both are unit-converted, and neither value is
        /// rebased. Anything other than exactly two space-separated parts gives (0, 0).
        /// </summary>
        private void CrdInterprete0(string source, out double X, out double Y)
        {
            X = 0;
            Y = 0;
            string str = source.Trim();
            string[] parts = str.Split(' ');
            if (parts.Length == 2)
            {
                X = GetAttributeDouble(parts[0]);
                Y = GetAttributeDouble(parts[1]);
            }
        }       

        /// <summary>
        /// Splits on single spaces and needs at least two tokens; any extra tokens are ignored.
        /// Without swap, the first token is the northing and goes to Y, the second to X, both
        /// rebased: "5000 2000" gives X from 2000 and Y from 5000. With swap, used for profile
        /// points, the first token is a station that is only unit-converted, and the second is an
        /// elevation rebased on the Z origin. Fewer than two tokens give (0, 0) and false.
        /// </summary>
        private bool CrdInterprete(string source, bool swap, out double X, out double Y)
        {
            string str = source.Trim();
            string[] parts = str.Split(' ');

            if (parts.Length > 1)
            {
                if (!swap)
                {
                    X = RebaseX(GetAttributeDouble(parts[1]));
                    Y = RebaseY(GetAttributeDouble(parts[0]));

                    return true;
                }
                else
                {
                    X = GetAttributeDouble(parts[0]);
                    Y = RebaseZ(GetAttributeDouble(parts[1]));

                    return true;
                }
            }

            X = 0;
            Y = 0;

            return false;
        }

        #region cross-sections

        /// <summary>
        /// sta and name are required attributes. The section is appended to the alignment only when
        /// the CrossSect node has child nodes, so a childless one is dropped. If no
        /// DesignCrossSectSurf yields points, the section is still added with its offsets and
        /// slopes left at their defaults.
        /// </summary>
        private void LoadCrossection(XmlNode node, Alignment owner)
        {
            string station = node.Attributes["sta"].Value;
            string csName = node.Attributes["name"].Value;

            CrossSection crossSection = new CrossSection(owner);
            crossSection.Sta = GetAttributeDouble(station);

            crossSection.StaName = csName;
            crossSection.Type = CrossSection.CSType.oryginal;

            if (node.HasChildNodes)
            {
                // Walks the node's children. The first DesignCrossSectSurf that yields points is
                // used, and the break below ends the search, so later surfaces are ignored.
                IEnumerator eChilds = node.GetEnumerator();

                while(eChilds.MoveNext())
                {
                    
                    XmlNode child = (XmlNode)eChilds.Current;
                    if(child.Name == "DesignCrossSectSurf")
                    {
                        XmlNode[] nCross = ChooseCrossSectionPnts(child);
                        
                        if(nCross.Length != 0)
                            {
                                CrossSectionPntCollection pointsCol = new CrossSectionPntCollection();
                                foreach(XmlNode n in nCross)
                                {
                                      // A side of "right" or "left" restricts the point to that
                                      // side; any other or missing value makes it apply to both
                                      // sides.
                                      CrossSectionPnt.Types t = CrossSectionPnt.Types.both;

                                      if (GetAttributeString(n, "side").ToString() == "right")
                                      {
                                          t = CrossSectionPnt.Types.right;
                                      }
                                      else if (GetAttributeString(n, "side").ToString() == "left")
                                      {
                                          t = CrossSectionPnt.Types.left;
                                      }

                                      double offset;
                                      double slope;

                                      CrdInterprete0(n.InnerText, out offset, out slope);
                                      pointsCol.Add(new CrossSectionPnt(offset, slope, t));
                                }

                                // The collection returns one defining point per side. Its offset
                                // and slope become that side's edge of the section, and a side
                                // without a definition keeps the section's current values.
                                CrossSectionPnt leftDef = pointsCol.GetLeftDefinition();
                                if(leftDef != null)
                                {
                                    crossSection.LeftOffset = leftDef.Offset;
                                    crossSection.LeftSlope = leftDef.Slope;
                                }

                                CrossSectionPnt rightDef = pointsCol.GetRightDefinition();
                                if(rightDef != null)
                                {
                                    crossSection.RightOffset = rightDef.Offset;
                                    crossSection.RightSlope = rightDef.Slope;
                                }

                                pointsCol.Clear();                                    
                                break;
                            }
                    }
                }
                
                owner.PureCrossectionsList.Add(crossSection);
            }
        }

        
        // Returns the points of the first code in the list that has any; an empty array when none match
        private XmlNode[] ChooseCrossSectionPnts(XmlNode dCrossSectSurf)
        {
            List<XmlNode> matchingCS = new List<XmlNode>();

            // For example, codes EOP then CL checked against children coded CL, EOP, EOP return
            // the two EOP nodes in document order. An empty entry in the code list matches
            // children that have no code attribute, because a missing attribute reads as an empty
            // string.
            for (int idx = 0; idx < CrossSectionCode.Count; idx++)
            {
                if (dCrossSectSurf.HasChildNodes)
                {
                    IEnumerator eChilds = dCrossSectSurf.GetEnumerator();

                    while (eChilds.MoveNext())
                    {

                        XmlNode child = eChilds.Current as XmlNode;
                        if (child != null)
                        {

                            object code = GetAttributeString(child, "code");

                            if (code.ToString() == CrossSectionCode[idx])
                            {
                                matchingCS.Add(child);
                            }
                        }
                    }
                }

                if (matchingCS.Count > 0)
                {
                    return matchingCS.ToArray();
                }
            }

            return matchingCS.ToArray();
        }

        #endregion

        #region VerticalProfile

        /// <summary>
        /// Turns a ProfSurf's PntList2D into straight-line PVIs. The text is split on single spaces
        /// into station-elevation pairs: "0 10 50 12" gives (0, 10) and (50, 12). Each value is
        /// unit-converted but not rebased, and Length is set to the station. An odd token count
        /// yields no points, and a ProfAlign without points is not added.
        /// </summary>
        private void LoadPV(XmlNode section, VerticalProfile owner)
        {
            ProfAlign profileAlignment = new ProfAlign();
            profileAlignment.Name = GetSourceAttributeString(section, "name");

            if (section.HasChildNodes)
            {       
                // Only the first PntList2D below the ProfSurf is read.
                XmlNode pntNode =  section.SelectSingleNode(".//A:PntList2D",nsManager);
                string str = pntNode.InnerText;
                string[] cosik = str.Split(' ');

                if (cosik.Length % 2 == 0)
                {
                    for (int i = 0; i < cosik.Length - 1; i += 2)
                    {
                        PVI pointOfVert = new PVI();
                        pointOfVert.Type = PVI.PVIType.line;
                        pointOfVert.PviPoint.X = GetAttributeDouble(cosik[i]);
                        pointOfVert.PviPoint.Y = GetAttributeDouble(cosik[i + 1]);
                        pointOfVert.Length = pointOfVert.PviPoint.X;
                        profileAlignment.PVIPoits.Add(pointOfVert);
                    }
                }
            }

            if (profileAlignment.PVIPoits.Count > 0)
            {
                owner.ProfileAlignments.Add(profileAlignment);
            }
        }

        /// <summary>
        /// Every child with text becomes one PVI whose station and elevation come from
        /// CrdInterprete in swap mode, so only the elevation is shifted by the Z origin. CircCurve
        /// adds a length and a vertical-unit radius, and ParaCurve adds a length; any other child
        /// keeps the PVI's default type. Unlike LoadPV, this method adds the ProfAlign even when it
        /// ends up empty, and its name attribute is required.
        /// </summary>
        private void LoadVerProfile(XmlNode section, VerticalProfile owner)
        {
            ProfAlign profileAlignment = new ProfAlign();
            profileAlignment.Name = section.Attributes["name"].Value;

            if(section.HasChildNodes)
            {
                IEnumerator enChilds = section.GetEnumerator();

                while (enChilds.MoveNext())
                {
                    XmlNode childNode = (XmlNode)enChilds.Current;
                    PVI pointOfVert = new PVI();

                    // Children with empty text are skipped. A child whose text has fewer than two
                    // tokens is still added, with its point left at the default.
                    if (childNode.InnerText != string.Empty &&  childNode.InnerText != null)
                    {
                        double X=0, Y=0;
                        if (CrdInterprete(childNode.InnerText, true, out X, out Y))
                        {
                            pointOfVert.PviPoint.X = X;
                            pointOfVert.PviPoint.Y = Y;
                        }

                        switch (childNode.Name)
                        {
                            case "CircCurve":
                                {
                                    pointOfVert.Length = GetAttributeDouble(childNode.Attributes["length"].Value);
                                    
                                    pointOfVert.Radius = ConvertLengthToBaseUnitWithSourceUnits(childNode.Attributes["radius"].Value, UnitsAnalyzer.VertLengthUnit);                                    
                                    pointOfVert.Type = PVI.PVIType.CircCurve;
                                    break;
                                }
                            case "ParaCurve":
                                {
                                    pointOfVert.Length = GetAttributeDouble(childNode.Attributes["length"].Value);

                                    pointOfVert.Type = PVI.PVIType.ParaCurve;
                                    break;
                                }
                        }
                        profileAlignment.PVIPoits.Add(pointOfVert);
                    }
                }
            }
            owner.ProfileAlignments.Add(profileAlignment);
        }
        #endregion
        
        #region InterpreteNumbers+Units
        
        // This overload is used every place where length exists
        private double GetAttributeDouble(string source)
        {
            // Parses, then converts with the horizontal length unit; for example, "12.5" in a
            // foot-based file gives 12.5 × 0.3048 = 3.81.
            return ConvertLengthToBaseUnit(ParseDouble(source));
        }

        // This overload is used when length exists
        private double ConvertLengthToBaseUnitWithSourceUnits(string source, LandXMLProject.Units sourceUnits)
        {
            // Same as GetAttributeDouble but with an explicit unit; this file passes the vertical
            // length unit for radii.
            return ConvertLengthToBaseUnit(ParseDouble(source), sourceUnits);
        }

        private double ParseDouble(string source)
        {
            // null or empty text yields -1, which callers then scale by the unit factor like any
            // other value. Any text containing INF maps to an extreme double, with the sign taken
            // only from a leading '-': "-INF" gives double.MinValue, while "INF" and "+INF" give
            // double.MaxValue. Anything else is parsed with nft and throws FormatException when it
            // is not a number.
            if (source != null && source != string.Empty)
            {
                if (source.Contains("INF"))
                {
                    if (source[0] == '-')
                    {
                        return double.MinValue;
                    }
                    else
                    {
                        return double.MaxValue;
                    }
                }
                else
                {
                    return double.Parse(source, nft);
                }
            }
            return -1;
        }

        private SpaceXYZ SpaceInterprete(string source)
        {
            // Reads "northing easting [elevation]" into a point: "5000 2000 100" sets X from 2000,
            // Y from 5000 and Z from 100, each converted with the horizontal unit and then
            // rebased. Z is set only when there are exactly three tokens, and fewer than two
            // tokens return the point as constructed.
            SpaceXYZ retValue = new SpaceXYZ();
            string str = source;

            string[] parts = str.Split(' ');
            if (parts.Length > 1)
            {
                retValue.X = RebaseX(GetAttributeDouble(parts[1]));
                retValue.Y = RebaseY(GetAttributeDouble(parts[0]));
                if (parts.Length == 3)
                {
                    retValue.Z = RebaseZ(GetAttributeDouble(parts[2]));
                }
            }

            return retValue;
        }

        private Topography.TopographyPoint SpaceTopographyInterprete(string source)
        {
            // Parses like SpaceInterprete but builds a surface point. It shares the same offsets,
            // so surface and alignment coordinates are shifted by one common origin.
            Topography.TopographyPoint retValue = new Topography.TopographyPoint();
            string str = source;

            string[] parts = str.Split(' ');
            if (parts.Length > 1)
            {
                retValue.X = RebaseX(GetAttributeDouble(parts[1]));
                retValue.Y = RebaseY(GetAttributeDouble(parts[0]));
                if (parts.Length == 3)
                {
                    retValue.Z = RebaseZ(GetAttributeDouble(parts[2]));
                }
            }

            return retValue;
        }

        /// <summary>
        /// While the offset is null, the value becomes the origin and reads as 0; later values are
        /// relative to it. For example, with a null offset, 2000 stores 2000 and returns 0, then
        /// 2010 returns 10. After LoadRoadFromXML's reset to 0.0, values pass through unchanged.
        /// </summary>
        private double RebaseX(double x)
        { 
            if (!xOffset.HasValue) { xOffset = x; return 0; }
            else 
            { 
                return x - xOffset.Value; 
            }
        }

        /// <summary>
        /// Applies the same origin rule as RebaseX to the Y axis.
        /// </summary>
        private double RebaseY(double y)
        { 
            if (!yOffset.HasValue) { yOffset = y; return 0; }
            else 
            { 
                return y - yOffset.Value; 
            }
        }

        /// <summary>
        /// Applies the same origin rule to elevations; used by SpaceInterprete and by profile
        /// points read in swap mode.
        /// </summary>
        private double RebaseZ(double z)
        { 
            if (!zOffset.HasValue) { zOffset = z; return 0; }
            else 
            { 
                return z - zOffset.Value; 
            }
        }


        /// <summary>
        /// Uses the same empty and INF conventions as ParseDouble, mapped to the int extremes. No
        /// format provider is passed, so parsing follows the current culture, and no unit
        /// conversion is applied.
        /// </summary>
        private int GetAttributeInt(string source)
        {
            if (source != null && source != string.Empty)
            {
                if (source.Contains("INF"))
                {
                    if (source[0] == '-')
                    {
                        return int.MinValue;
                    }
                    else
                    {
                        return int.MaxValue;
                    }
                }
                else
                {
                    return int.Parse(source);
                }
            }
            return -1;
        }

        /// <summary>
        /// Parses a space-separated list of integers, e.g. "3 7 12" into {3, 7, 12}. Any token that
        /// is not an integer, including an empty token produced by a double space, throws
        /// FormatException.
        /// </summary>
        private int[] NghBrMaterialsInterprete(string source)
        {
            string str = source;

            string[] strSet = str.Split(' ');
            int[] intSet = new int[strSet.Length];

            for (int idx = 0; idx < strSet.Length; idx++)
            {
                intSet[idx] = int.Parse(strSet[idx], nft);
            }

            return intSet;
        }

        #endregion

        /// <summary>
        /// Loads every Surface below every Surfaces group; one without a Definition is reported as
        /// a warning with its name. The try wraps all groups, so the first exception stops loading
        /// the remaining surfaces and adds a single ER_Surfaces error. Surfaces already added stay
        /// in the project.
        /// </summary>
        private void LoadSurfaeces(XmlElement element, LandXMLProject project)
        {
            XmlNodeList surfaceGroups = element.SelectNodes(".//A:Surfaces", nsManager);
            try
            {
                IEnumerator sgEnumerator = surfaceGroups.GetEnumerator();
                while (sgEnumerator.MoveNext())
                {
                    XmlNode node = (XmlNode)sgEnumerator.Current;

                    XmlNodeList childNodes = node.SelectNodes(".//A:Surface", nsManager);

                    IEnumerator scEnumerator = childNodes.GetEnumerator();
                    while (scEnumerator.MoveNext())
                    {
                        XmlNode childNode = (XmlNode)scEnumerator.Current;

                        Surface surf = null;
                        LoadSurface(childNode, ref surf);

                        if (surf != null)
                        {
                            project.Surfaces.Add(surf);
                        }
                        else
                        {
                            UserMessage w = new UserMessage( Strings.Texts.WA_ChainSurface, new MessageParam[] { new MessageParam(GetAttributeString(childNode,"name")) } );
                            Warnings.Add(w);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ex.ToString();
                UserMessage er = new UserMessage(Strings.Texts.ER_Surfaces);
                Errors.Add(er);
            }
        }

        private void LoadSurface(XmlNode node, ref Topography.Surface surface)
        {
            // Only the first Definition is used. With none, the surface is set to null, which the
            // caller turns into a warning.
            XmlNodeList defNode = node.SelectNodes(".//A:Definition", nsManager);

            if (defNode.Count == 0)
            {
                surface = null;
                return;
            }

            surface = new Topography.Surface();

            XmlNode defsrf = defNode[0];

            surface.Name = GetAttributeString(node, "name");
            surface.ElevationMax = GetAttributeDouble(GetAttributeString(defsrf, "elevMax"));
            surface.ElevationMin = GetAttributeDouble(GetAttributeString(defsrf, "elevMin"));
            surface.Area2D = GetAttributeDouble(GetAttributeString(defsrf, "area2DSurf"));
            surface.Area3D = GetAttributeDouble(GetAttributeString(defsrf, "area3DSurf"));

            if (defsrf.HasChildNodes)
            {
                LoadPoints(defsrf, surface);
            }

            // surfType is required: reading it throws when absent, and that exception reaches the
            // catch in LoadSurfaeces. An unknown value falls back to undefinied.
            string st = defsrf.Attributes["surfType"].Value;

            try
            {
                surface.SurfaceType = (Surface.SurfaceTypeEnum)Enum.Parse(typeof(Surface.SurfaceTypeEnum), st, true);
            }
            catch (ArgumentException ex)
            {
                ex.ToString();
                surface.SurfaceType = Surface.SurfaceTypeEnum.undefinied;
            }
        }

        /// <summary>
        /// Reads the first Pnts list below the Definition. Each child's text is a
        /// northing-easting-elevation triple, and its id attribute is parsed as an integer; a
        /// missing id reads as empty, int.Parse throws, and surface loading ends. FindEdgePoints
        /// runs once, after all points are in the collection.
        /// </summary>
        private void LoadPoints(XmlNode srfNode, Surface surface)
        {
            Topography.PointsCollection points = surface.Points;

            XmlNode path = srfNode.SelectSingleNode(".//A:Pnts", nsManager);
            XmlNodeList childNodes = path.ChildNodes;

            IEnumerator enumerator = childNodes.GetEnumerator();
            while (enumerator.MoveNext())
            {
                XmlNode child = (XmlNode)enumerator.Current;
                Topography.TopographyPoint p = SpaceTopographyInterprete(child.InnerText);
                p.Id = int.Parse(GetSourceAttributeString(child, "id"));
                points.Add(p);
            }

            surface.FindEdgePoints();
        }

        /// <summary>
        /// Builds faces from the first Faces list, numbering them from 1 in document order. b and i
        /// are read as integers; i equal to 1 marks the face invisible, and a missing attribute
        /// gives -1. n lists the neighbours, and the text lists point ids that are resolved to
        /// points by Id.
        /// </summary>
        private void LoadFaces(XmlNode srfNode, FacesCollection faces, PointsCollection points)
        {
            XmlNode path = srfNode.SelectSingleNode(".//A:Faces", nsManager);
            XmlNodeList childNodes = path.ChildNodes;
            IEnumerator enumerator = childNodes.GetEnumerator();

            int num = 0;
            while (enumerator.MoveNext())
            {
                XmlNode child = (XmlNode)enumerator.Current;

                Topography.Face f = new Topography.Face();

                f.FaceNumber = ++num;
                f.BreakLines = GetAttributeInt( GetSourceAttributeString( child, "b") );
                f.IsInvisible = GetAttributeInt(GetSourceAttributeString(child, "i")) == 1;
                f.Neighbours = NghBrMaterialsInterprete(GetSourceAttributeString(child, "n"));

                int[] pts = NghBrMaterialsInterprete(child.InnerText);
                for (int idx = 0; idx < pts.Length; idx++)
                {
                    // The delegate below reads pntBasicationT when Find calls it, so the field
                    // must hold the current id right before each lookup.
                    pntBasicationT = pts[idx];
                    f.EdgePoints.Add(points.Find(delegate(Topography.TopographyPoint p)
                    {
                        if (p.Id != pntBasicationT) return (false);
                        return true;
                    }));
                }

                faces.Add(f);
            }
        }

        #region interface methods

        /// <summary>
        /// Returns the attribute value, or an empty string when it is absent, without adding a
        /// warning.
        /// </summary>
        private string GetAttributeString(XmlNode n, String attrName)
        {
            XmlAttribute force = n.Attributes[attrName];
            if (force != null) { return force.Value; }
            return string.Empty;
        }

        /// <summary>
        /// Like GetAttributeString, but a missing attribute also adds a WA_NoAttribute warning
        /// naming it. Every read of an absent attribute adds another warning, even for the same
        /// name.
        /// </summary>
        private string GetSourceAttributeString(XmlNode n, String attrName)
        {
            Object retValue = null;

            XmlAttribute force = n.Attributes[attrName];
            if (force != null) { retValue = force.Value; }

            if (retValue == null)
            {
                MessageParam[] errorParams = new MessageParam[1];
                errorParams[0] = new MessageParam(attrName);

                UserMessage a = new UserMessage(Strings.Texts.WA_NoAttribute, errorParams);
                Warnings.Add(a);

                return string.Empty;
            }
            return retValue.ToString();
        }

        #endregion

        #region units conversion

        /// <summary>
        /// SpaceXYZ is a reference type, so converted is the same object as point: the passed point
        /// is changed in place and returned. Meter and any unit not listed return it untouched, and
        /// Z is converted only when it has a value.
        /// </summary>
        public SpaceXYZ ConvertPointToBaseUnit(SpaceXYZ point, LandXMLProject.Units unitType)
        {
            SpaceXYZ converted = point;

            switch (unitType)
            {
                case LandXMLProject.Units.milimeter:
                case LandXMLProject.Units.centimeter:
                case LandXMLProject.Units.kilometer:
                case LandXMLProject.Units.foot:
                case LandXMLProject.Units.USSurveyFoot:
                case LandXMLProject.Units.inch:
                case LandXMLProject.Units.mile:
                case LandXMLProject.Units.yard:
                case LandXMLProject.Units.decimeter:
                    {
                        converted.X = ConvertLengthToBaseUnit(point.X, unitType);
                        converted.Y = ConvertLengthToBaseUnit(point.Y, unitType);
                        if (point.Z.HasValue)
                        {
                            converted.Z = ConvertLengthToBaseUnit(point.Z.Value, unitType);
                        }
                        break;
                    }
                case LandXMLProject.Units.meter:
                    {
                        converted = point;
                        break;
                    }
            }

            return converted;
        }

        /// <summary>
        /// Uses the horizontal unit from the file's Units element.
        /// </summary>
        private SpaceXYZ ConvertPointToBaseUnit(SpaceXYZ point)
        {
            return ConvertPointToBaseUnit(point, UnitsAnalyzer.HorLengthUnit);
        }

        /// <summary>
        /// Any unit without a case here, such as an angular one, yields 0 rather than the input
        /// value.
        /// </summary>
        public double ConvertLengthToBaseUnit(double length, LandXMLProject.Units unitType)
        {
            double converted = 0;

            switch (unitType)
            {
                case LandXMLProject.Units.milimeter:
                    converted = FromMillimeters(length);
                    break;
                case LandXMLProject.Units.centimeter:
                    converted = FromCentimeters(length);
                    break;
                case LandXMLProject.Units.meter:
                    converted = length;
                    break;
                case LandXMLProject.Units.kilometer:
                    converted = FromKilometers(length);
                    break;
                case LandXMLProject.Units.foot:
                    converted = FromFeet(length);
                    break;
                case LandXMLProject.Units.USSurveyFoot:
                    converted = FromUSSurveyFeet(length);
                    break;
                case LandXMLProject.Units.inch:
                    converted = FromInches(length);
                    break;
                case LandXMLProject.Units.mile:
                    converted = FromMiles(length);
                    break;
                case LandXMLProject.Units.yard:
                    converted = FromYards(length);
                    break;
                case LandXMLProject.Units.decimeter:
                    converted = FromDecimeters(length);
                    break;
            }

            return converted;
        }

        /// <summary>
        /// This is the conversion applied to everything read through GetAttributeDouble.
        /// </summary>
        private double ConvertLengthToBaseUnit(double length)
        {
            return ConvertLengthToBaseUnit(length, UnitsAnalyzer.HorLengthUnit);
        }

        private double FromMillimeters(double value)
        {
            return value * MmFactor;
        }

        private double FromCentimeters(double value)
        {
            return value * CmFactor;
        }

        private double FromKilometers(double value)
        {
            return value * KmFactor;
        }

        private double FromInches(double value)
        {
            return value * InchFactor;
        }

        private double FromFeet(double value)
        {
            return value * FootFactor;
        }

        private double FromUSSurveyFeet(double value)
        {
            return value * USSurveyFtFactor;
        }

        private double FromMiles(double value)
        {
            return value * MileFactor;
        }

        private double FromDecimeters(double value)
        {
            return value * DecimeterFactor;
        }

        private double FromYards(double value)
        {
            return value * YardFactor;
        }

        #endregion

        /// <summary>
        /// Holds the point id that LoadFaces is currently looking up; the anonymous predicate there
        /// compares each point's Id with this field.
        /// </summary>
        private int pntBasicationT = 0;

        /// <summary>
        /// Reads the file's unit settings once per load from the first Units element found below
        /// the root.
        /// </summary>
        internal class UnitsCollector
        {
            private LandXMLProject.Units horLengthUnit;
            private LandXMLProject.Units angularUnit;
            private LandXMLProject.Units vertLengthUnit;

            public UnitsCollector(XmlElement element, XmlNamespaceManager nsManager, List<UserMessage> Warnings)
            {
                XmlNode unitsNode = element.SelectSingleNode(".//A:Units", nsManager);

                // Only the first child of Units is examined, and only Imperial or Metric is
                // accepted. Another first child leaves all three units at their default enum value
                // without a warning, while an empty Units element adds WA_NoUnits.
                if (unitsNode.HasChildNodes)
                {
                    XmlNode system = unitsNode.FirstChild;
                    if (system.Name == "Imperial" || system.Name == "Metric")
                    {
                        XmlAttributeCollection attributes = system.Attributes;
                        XmlNode unitAttribute = attributes.GetNamedItem("linearUnit");
                        // linearUnit is read for both the horizontal and the vertical unit, so the
                        // two are always equal; the angular unit is fixed to decimal degrees.
                        horLengthUnit = ParseUnit(unitAttribute.Value);
                        angularUnit = LandXMLProject.Units.decimal_degrees;
                        unitAttribute = attributes.GetNamedItem("linearUnit");
                        vertLengthUnit = ParseUnit(unitAttribute.Value);
                        return;
                    }
                }
                else
                {
                    UserMessage w = new UserMessage(Strings.Texts.WA_NoUnits);
                    Warnings.Add(w);
                }
            }

            public LandXMLProject.Units HorLengthUnit
            {
                get { return horLengthUnit; }
            }

            public LandXMLProject.Units AngularUnit
            {
                get { return angularUnit; }
            }

            public LandXMLProject.Units VertLengthUnit
            {
                get { return vertLengthUnit; }
            }

            /// <summary>
            /// Names not listed here, including an empty value, map to meter, so values in such
            /// files are read without scaling.
            /// </summary>
            private LandXMLProject.Units ParseUnit(string unitName)
            {
                LandXMLProject.Units unit = LandXMLProject.Units.meter;

                switch (unitName)
                {
                    case "millimeter":
                        unit = LandXMLProject.Units.milimeter;
                        break;
                    case "centimeter":
                        unit = LandXMLProject.Units.centimeter;
                        break;
                    case "meter":
                        unit = LandXMLProject.Units.meter;
                        break;
                    case "kilometer":
                        unit = LandXMLProject.Units.kilometer;
                        break;
                    case "foot":
                        unit = LandXMLProject.Units.foot;
                        break;
                    case "USSurveyFoot":
                        unit = LandXMLProject.Units.USSurveyFoot;
                        break;
                    case "inch":
                        unit = LandXMLProject.Units.inch;
                        break;
                    case "mile":
                        unit = LandXMLProject.Units.mile;
                        break;
                }

                return unit;
            }
        }
    }
}
