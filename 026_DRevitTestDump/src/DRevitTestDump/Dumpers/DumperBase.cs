/*
 * Shared machinery for the dumpers, which turns Revit elements into XML for comparing test runs.
 * Init stores the document, the XmlWriter and the DumpQuery, and must be called before Dump.
 * Subclasses take the combined instance and type list from GetElements, open one XML element per
 * selected element, and fill it with DumpElementData, their own writers and the DumpParameters
 * overloads. All the overloads feed one match predicate and one name provider into a sorted
 * Parameters block. DumpTemplate packages that loop and uses DumpQuery.UnstableValues to choose
 * between writing only the volatile id parameters and a full dump that leaves them out.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;

namespace DRevitTestDump.Dumpers
{
    /// <summary>
    /// This native code mapper helper is supposed to support particular testing
    /// of existing R/S Revit tests - it is not so wise to write completely
    /// independent dumping plugin for Revit.
    /// </summary>
    abstract class DumperBase
    {
        /// <summary>
        /// These three fields are null until Init assigns them, and every helper below dereferences
        /// them.
        /// </summary>
        protected Document _revitDocument;
        protected XmlWriter _writer;
        protected DumpQuery _dumpQuery;

        /// <summary>
        /// Each subclass writes its records into _writer, relying on Init having run.
        /// </summary>
        internal abstract void Dump();

        public void Init(Document revitDocument, XmlWriter writer, DumpQuery dumpOptions)
        {
            _revitDocument = revitDocument;
            _writer = writer;
            _dumpQuery = dumpOptions;
        }

        protected List<Element> GetElements()
        {
            // Non-type elements are collected first, so instances come before types in the
            // returned list.
            FilteredElementCollector _collector = new FilteredElementCollector(_revitDocument);

            List<Element> res = new List<Element>(
                _collector.WhereElementIsNotElementType().ToElements());

            // A fresh collector is used because the Where filters narrow the collector they are
            // called on, so the opposite filter on the same collector would find nothing.
            _collector = new FilteredElementCollector(_revitDocument);
            List<Element> elementTypes = new List<Element>(
                _collector.WhereElementIsElementType().ToElements());

            res.AddRange(elementTypes);
            return res;
        }

        /// <summary>
        /// An empty list means every parameter; otherwise only internal definitions whose
        /// BuiltInParameter is in the list match, so shared or project parameters never pass a
        /// non-empty list.
        /// </summary>
        protected void DumpParameters(Element element,
			List<BuiltInParameter> types)
        {
            DumpParameters(element, delegate(Parameter parameter)
            {
                return types.Count == 0 ||
                      (parameter.Definition is InternalDefinition &&
                      types.Contains((parameter.Definition as InternalDefinition).
                      BuiltInParameter));
            }, defaultParameterNameProvider);
        }

        /// <summary>
        /// Names are compared against the same text the output uses, so the list must hold names
        /// such as STRUCTURAL_BEAM_END0_LATERAL_RELEASE or underscored display names.
        /// </summary>
        protected void DumpParameters(Element element, List<string> types)
        {
            DumpParameters(element, delegate(Parameter parameter)
            {
                string name = defaultParameterNameProvider(parameter);
                return types.Count == 0 || types.Contains(name);
            }, defaultParameterNameProvider);
        }

        protected delegate bool ParameterMatchProvider(Parameter parameter);
        protected delegate string ParameterNameProvider(Parameter parameter);

        /// <summary>
        /// These entries are compared against provider output, where internal parameters without a
        /// BuiltInParameter have spaces replaced, so a parameter shown as "RM Unique Id" matches
        /// "RM_Unique_Id".
        /// </summary>
        private List<string> _unstableValues = new List<string> {
                    "RM_Unique_Id",
                    "RS_Unique_Id"
                        };

        protected virtual bool IsUnstableValue(string paramName)
        {
            return _unstableValues.Contains(paramName);
        }


        /// <summary>
        /// Any element can have dump of all properties dedicated. 
        /// </summary>
        /// <param name="element"></param>
        protected void DumpParameters(Element element)
        {
            // This predicate and the one in DumpUnstableParameters are exact complements, so the
            // full and unstable runs together cover every parameter of the element.
            DumpParameters(element, delegate (Parameter parameter)
            {
                return !IsUnstableValue(defaultParameterNameProvider(parameter));
            }, defaultParameterNameProvider);
        }

		protected void DumpUnstableParameters(Element element)
		{
            DumpParameters(element, delegate (Parameter parameter)
            {
                return IsUnstableValue(defaultParameterNameProvider(parameter));
            }, defaultParameterNameProvider);
		}

        /// <summary>
        /// Keeps the order of element.Parameters; sorting happens later, in DumpParametersList.
        /// </summary>
        private static List<Parameter> GetElementParameters(Element element, ParameterMatchProvider definitionMatch)
        {
            List<Parameter> parameters = new List<Parameter>();
            foreach (Parameter parameter in element.Parameters)
            {				
                if (definitionMatch(parameter))
                {
					parameters.Add(parameter);
                }
            }
            return parameters;
        }

        /// <summary>
        /// Built-in parameters are named by their enum text, and other internal ones by their
        /// display name with spaces turned into underscores. A non-internal string parameter is
        /// named by its own value, and anything else becomes "error!", so several parameters can
        /// share one name.
        /// </summary>
        private ParameterNameProvider defaultParameterNameProvider = delegate(Parameter parameter)
        {
            if (parameter.Definition is InternalDefinition)
            {
                InternalDefinition internalDefinition =
                        parameter.Definition as InternalDefinition;

                if (internalDefinition.BuiltInParameter != BuiltInParameter.INVALID)
                    return internalDefinition.BuiltInParameter.ToString();
                else
                    return internalDefinition.Name.Replace(" ", "_");
            }
            else if (parameter.StorageType == StorageType.String)
            {
                if (parameter.AsString() != null)
                    return parameter.AsString();
                else
                    return "error!";
            }
            else
            {
                return "error!";
            }
        };

        /// <summary>
        /// The Parameters wrapper is always written, even empty when nothing matches, and it is
        /// closed in a finally block so the nesting survives a throw.
        /// </summary>
        protected void DumpParameters(Element element, ParameterMatchProvider parameterMatchProvider,
                                      ParameterNameProvider parameterNameProvider)
        {
            _writer.WriteStartElement("Parameters");
            try
            {
                DumpParametersList(parameterNameProvider, GetElementParameters(element, parameterMatchProvider));
            }
            finally
            {
                _writer.WriteEndElement();
            }
        }

        private void DumpParametersList(ParameterNameProvider parameterNameProvider,
            List<Parameter> parameters)
        {
            // Each parameter is paired with its name so the output order depends on names rather
            // than on Revit's enumeration order.
            List<KeyValuePair<string, Parameter>> itemList = new List<KeyValuePair<string, Parameter>>();

            foreach (Parameter parameter in parameters)
            {
                itemList.Add(new KeyValuePair<string, Parameter>(
                    parameterNameProvider(parameter), parameter));
            }

            // string.Compare is culture-sensitive, and List.Sort is not stable, so parameters with
            // equal names, such as several "error!" entries, may come out in any relative order.
            itemList.Sort(delegate (KeyValuePair<string, Parameter> a, KeyValuePair<string, Parameter> b)
            {
                return string.Compare(a.Key, b.Key);
            });

            foreach (Parameter parameter in itemList.Select(a => a.Value))
            {
                string value = null;

                // StorageType.None leaves the value null, as does a string parameter with no
                // value, and both are skipped below; numbers use the current culture's formatting.
                switch (parameter.StorageType)
                {
                    case StorageType.Double:
                        value = parameter.AsDouble().ToString();
                        break;
                    case StorageType.ElementId:
                        value = parameter.AsElementId().ToString();
                        break;
                    case StorageType.Integer:
                        value = parameter.AsInteger().ToString();
                        break;
                    case StorageType.String:
                        value = parameter.AsString();
                        break;
                }

                // EncodeLocalName escapes characters that are not allowed in an XML name, so a
                // name that starts with a digit or contains a colon still forms a valid tag.
                if (value != null)
                    _writer.WriteElementString(XmlConvert.EncodeLocalName(parameterNameProvider(parameter)), value);
            }
        }

        /// <summary>
        /// Returns the integer value of the first internal parameter named "RM User Number", or -1
        /// when the element is null or has no such parameter.
        /// </summary>
        protected int GetElementRobotUserNumber(Element element)
        {
            int id = -1;
            if (element == null) return id;

            InternalDefinition iDef;
            string paramName;
            foreach (Parameter param in element.Parameters)
            {
                iDef = param.Definition as InternalDefinition;
                if (iDef != null)
                {
                    // When the definition has no name, the enum text is compared instead, which
                    // cannot equal the display name being searched for.
                    paramName = iDef.Name != null ? iDef.Name : iDef.BuiltInParameter.ToString();
                    if (paramName == @"RM User Number")
                    { id = param.AsInteger(); break; }
                }
            }

            return id;
        }

        /// <summary>
        /// Helper method dedicated for Robot Mapping purposes
        /// </summary>
        /// <param name="location"></param>
        protected void DumpLocation(string prefix, Location location)
        {
            // try converting to point
            if (location is LocationPoint)
            {
                // Point locations are tagged with the suffix ".Point", for example
                // "Location.Point"; location types other than point and curve write nothing.
                LocationPoint point = location as LocationPoint;
                DumpPoint(prefix + ".Point", point.Point);
            }
            else
            // or curve
            if (location is LocationCurve)
            {
                LocationCurve curve = location as LocationCurve;
                DumpCurve(prefix + ".Curve", curve.Curve);
            }
        }

        protected void DumpCurve(string prefix, Curve curve)
        {
            // Only the curve's start point (index 0) and its length are written, which is enough
            // to tell apart curves that share a start.
            _writer.WriteElementString(prefix + ".get_EndPoint", curve.get_EndPoint(0).ToString());
            _writer.WriteElementString(prefix + ".Length", curve.Length.ToString());
        }

        protected void DumpPoint(string prefix, XYZ xYZ)
        {
            _writer.WriteElementString(prefix, xYZ.ToString());
        }

        protected void DumpColor(string prefix, Color color)
        {
            // A pure red colour is written as "(255, 0, 0)".
            _writer.WriteElementString(prefix, "(" + 
                color.Red.ToString() + ", " + 
                color.Green.ToString() + ", " + 
                color.Blue.ToString() + ")");
        }

        /// <summary>
        /// Writes, in this fixed order, the name, the level, the location, the analytical model and
        /// any reinforcement markers; the last three appear only when present.
        /// </summary>
        protected void DumpElementData(Element element)
        {
            // element name always important
            _writer.WriteElementString("Name", element.Name);

            if (element.Level != null)
            {
                _writer.WriteElementString("Level.Name", element.Level.Name);
            }

            // try obtaining location
            if (element.Location != null)
            {
                DumpLocation("Location", element.Location);
            }

            // try obtaining analytical model
            if (element.GetAnalyticalModel() != null)
            {
                // GetAnalyticalModel is called once for the test and again here to get the model
                // to dump.
                DumpAnalyticalModel(element.GetAnalyticalModel());
            }

			DumpReinforcementInfo(element);
        }

		/// <summary>
		/// Picks string parameters whose value contains one of three marker words and writes each
		/// under the marker it contains, so the value "DReinfBeam_2" is written under the tag
		/// DReinfBeam.
		/// </summary>
		private void DumpReinforcementInfo(Element element)
		{
			//parameter names that can only occur in reinforced elements
			List<string> reinfNames = new List<string>
			{
				"DReinfColumn","DReinfBeam","DReinfFootingSpread"
			};

			//get custom params
			ParameterMatchProvider wantedParams = delegate (Parameter parameter)
			{
				if (parameter.StorageType == StorageType.String)
				{
					foreach (String reinfName in reinfNames)
					{
						if (parameter.AsString() != null && parameter.AsString().IndexOf(reinfName)>=0)
						{
							return true;
						}
					}
				}
				return false;
			};
			// The selection reads parameter values rather than names, which differs from every
			// other helper here.
			List<Parameter> element_params = GetElementParameters(element, wantedParams);
			// The Reinforcement block appears only when at least one parameter matched.
			if (element_params.Count > 0)
			{
				_writer.WriteStartElement("Reinforcement");
				// This mirrors the match above, so for selected parameters the "error!" fallback
				// is not reached; two parameters with the same marker produce two tags of the same
				// name.
				ParameterNameProvider nameProvider = delegate(Parameter parameter)
				{
					if (parameter.StorageType == StorageType.String)
					{
						foreach (String reinfName in reinfNames)
						{
							if (parameter.AsString() != null && parameter.AsString().IndexOf(reinfName)>=0)
							{
								return reinfName;
							}
						}
					}
					return "error!";
				};
				DumpParametersList(nameProvider, element_params);
				_writer.WriteEndElement();
			}
		}
 
        /// <summary>
        /// Helper unified method for dumping AnalyticalModel information.
        /// It could be further extended to exploit limited number of 
        /// AnalyticalModel capabilities to enable checking analytical model
        /// decisions made by R/S Plugin
        /// </summary>
        /// <param name="analyticalModel"></param>
        protected void DumpAnalyticalModel(AnalyticalModel analyticalModel)
        {
            // A model that is neither a single point nor a single curve produces an empty
            // AnalyticalModel element.
            _writer.WriteStartElement("AnalyticalModel");

            if (analyticalModel.IsSinglePoint())
            {
                DumpPoint("Point", analyticalModel.GetPoint());
            }

            if (analyticalModel.IsSingleCurve())
            {
                DumpCurve("Curve", analyticalModel.GetCurve());
            }

            _writer.WriteEndElement();
        }

        /// <summary>
        /// A positive user number gives "12_RobotUserNumber"; a user number of 0 or -1 falls back
        /// to the escaped name, and a null name falls back to "&lt;id&gt;_RevitId".
        /// </summary>
        protected string GetElementIdSuffix(Element element)
        {
            int robotUserNumber = GetElementRobotUserNumber(element);
            string suffix = "";
            if (robotUserNumber > 0)
            {
                suffix = robotUserNumber + "_RobotUserNumber";
            }
            else if (element.Name != null)
            {
                suffix = EscapeToTagName(element.Name);
            }
            else
            {
                suffix = element.Id.IntegerValue + "_RevitId";
            }
            return suffix;
        }

        /// <summary>
        /// Keeps ASCII letters and digits and maps every other character to '_' one for one, so
        /// "Beam 1-A" becomes "Beam_1_A" and the length never changes.
        /// </summary>
        protected string EscapeToTagName(string txt)
        {
            string sb = "";

            for (int i = 0; i < txt.Length; i++)
            {
                if ((txt[i] >= 'a' && txt[i] <= 'z') ||
                    (txt[i] >= 'A' && txt[i] <= 'Z') ||
                    (txt[i] >= '0' && txt[i] <= '9'))
                        sb = sb + txt[i];
                else
                    sb = sb + '_';
            }

            return sb;
        }

        protected delegate bool ElementsFilter(Element element);
        protected delegate string ElementIdFunction(Element element);
        protected delegate void DumperFunction(Element element);

        /// <summary>
        /// Writes one typeName_&lt;id&gt; record per element that passes the filter. In the full
        /// mode the order is the common data, then the type-specific data, then the parameters;
        /// each record is closed in a finally block.
        /// </summary>
        protected void DumpTemplate(ElementsFilter elementsFilter,
            string typeName,
            DumperFunction dumpFunction,
            ElementIdFunction elementIdFunction)
        {
            List<Element> elements = GetElements();

            foreach (Element element in elements)
            {
                if (elementsFilter(element))
                {
                    _writer.WriteStartElement(typeName + "_" + elementIdFunction(element));
                    try
                    {
						// The unstable run writes only the listed id parameters, which lets them
						// be compared apart from the values the full run writes.
						if (_dumpQuery.UnstableValues)
						{
							DumpUnstableParameters(element);
						}
						else
						{
							DumpElementData(element);
							dumpFunction(element);
							DumpParameters(element);
						}
                    }
                    finally
                    {
                        _writer.WriteEndElement();
                    }
                }
            }
        }
    }
}
