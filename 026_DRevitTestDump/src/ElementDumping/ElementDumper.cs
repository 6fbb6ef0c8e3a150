/*
 * Writes Revit elements and their parameters to an XmlWriter as nested XML elements. Initialize
 * must run before Dump, since ActiveDocument, XmlOutput and Query are only set there. A subclass's
 * Dump usually calls DumpFilteredElements, which scans all instances and then all element types
 * and opens one XML element per accepted element. Inside it writes either only the ignored-key
 * parameters (when Query.UnstableValues is set) or element info, subclass data and the remaining
 * parameters. Each parameter group is chosen by a filter delegate, keyed by m_getParameterName or
 * another selector, sorted by key and written as child elements whose text is the value.
 */
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Xml;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;

namespace ElementDumping
{
    abstract partial class ElementDumper
    {
        /// <summary>
        /// These three are null until Initialize runs, so every writing method depends on
        /// Initialize having been called first.
        /// </summary>
        protected Document ActiveDocument;
        protected XmlWriter XmlOutput;
        protected DRevitTestDump.DumpQuery Query;
        /// <summary>
        /// Keys IsIgnoredKey matches: WriteUserParameters leaves them out and
        /// WriteIgnoredParameters writes only them, so the two calls split an element's parameters
        /// between them.
        /// </summary>
        private List<string> m_specificParameters;
        /// <summary>
        /// Default key: the built-in parameter enum name, else the internal definition name with
        /// spaces as underscores, else a non-null string value itself, else "error!". Several
        /// parameters can end up with the same key.
        /// </summary>
        private ParameterKeySelector m_getParameterName;

        abstract internal void Dump();

        protected ElementDumper()
        {
            m_specificParameters = new List<string>()
            {
                "RM_Unique_Id",
                "RS_Unique_Id"
            };

            m_getParameterName = delegate(Parameter parameter)
            {
                if (parameter.Definition is InternalDefinition)
                {
                    InternalDefinition definition = parameter.Definition as InternalDefinition;
                    if (definition.BuiltInParameter != BuiltInParameter.INVALID)
                    {
                        return definition.BuiltInParameter.ToString();
                    }
                    // Example: an internal definition named "RM User Number" whose
                    // BuiltInParameter is INVALID gives the key "RM_User_Number".
                    return definition.Name.Replace(" ", "_");
                }
                else if (parameter.StorageType == StorageType.String && parameter.AsString() != null)
                {
                    return parameter.AsString();
                }
                return "error!";
            };
        }

        public void Initialize(Document document, XmlWriter writer, DRevitTestDump.DumpQuery query)
        {
            ActiveDocument = document;
            XmlOutput = writer;
            Query = query;
        }
        
        /// <summary>
        /// WhereElementIsNotElementType narrows the collector it is called on, so a second
        /// collector is built for the types query; instances come first in the returned list, then
        /// types.
        /// </summary>
        protected List<Element> GetElements()
        {
            FilteredElementCollector collector = new FilteredElementCollector(ActiveDocument);
            List<Element> elements1 = new List<Element>(collector.WhereElementIsNotElementType().ToElements());
            collector = new FilteredElementCollector(ActiveDocument);
            List<Element> elements2 = new List<Element>(collector.WhereElementIsElementType().ToElements());
            elements1.AddRange(elements2);
            return elements1;
        }

        protected void WriteBuiltInParameters(Element element, List<BuiltInParameter> builtInParameters)
        {
            WriteParameters (element, delegate(Parameter parameter)
            {
                // && binds tighter than ||, so an empty list lets every parameter through;
                // otherwise only internal definitions whose BuiltInParameter is listed pass.
                return builtInParameters.Count == 0 || parameter.Definition is InternalDefinition && builtInParameters.Contains(((InternalDefinition)parameter.Definition).BuiltInParameter);
            }, m_getParameterName);
        }

        protected void WriteNamedParameters(Element element, List<string> names)
        {
            WriteParameters (element, delegate(Parameter parameter)
            {
                string name = m_getParameterName (parameter);
                // Names are compared against the default key, so for a non-internal string
                // parameter they are matched against its stored value.
                return names.Count == 0 || names.Contains (name);
            }, m_getParameterName);
        }

        virtual protected bool IsIgnoredKey(string key)
        {
            return m_specificParameters.Contains(key);
        }

        protected void WriteUserParameters(Element element)
        {
            WriteParameters (element, delegate(Parameter parameter)
            {
                return !IsIgnoredKey (m_getParameterName (parameter));
            }, m_getParameterName);
        }

        protected void WriteIgnoredParameters(Element element)
        {
            WriteParameters (element, delegate(Parameter parameter)
            {
                return IsIgnoredKey (m_getParameterName (parameter));
            }, m_getParameterName);
        }

        // get element parameters which matches to filter
        private static List<Parameter> GetMatchingParameters(Element element, ParameterFilter filter)
        {
            List<Parameter> result = new List<Parameter>();
            // Order here follows element.Parameters; WriteSortedParameters later replaces it with
            // key order.
            foreach (Parameter parameter in element.Parameters)
            {
                if (filter(parameter))
                {
                    result.Add(parameter);
                }
            }
            return result;
        }

        // write element parameters which matches to filter, with custom naming
        protected void WriteParameters (Element element, ParameterFilter filter, ParameterKeySelector keySelector)
        {
            XmlOutput.WriteStartElement ("Parameters");
            // finally closes the Parameters element even if reading a parameter throws, keeping
            // the XML nesting balanced.
            try
            {
                WriteSortedParameters (keySelector, GetMatchingParameters(element, filter));
            }
            finally
            {
                XmlOutput.WriteEndElement ();
            }
        }

        /// <summary>
        /// Pairs each parameter with its key, sorts the pairs with string.Compare, then writes one
        /// element per parameter. Parameters of any other storage type, and string parameters whose
        /// AsString is null, leave value null and are skipped.
        /// </summary>
        private void WriteSortedParameters (ParameterKeySelector keySelector, List<Parameter> parameters)
        {
            List<KeyValuePair<string, Parameter>> pairs = new List<KeyValuePair<string, Parameter>>();
            foreach (Parameter parameter in parameters)
            {
                pairs.Add(new KeyValuePair<string, Parameter> (keySelector(parameter), parameter));
            }
            pairs.Sort(delegate(KeyValuePair<string, Parameter> first, KeyValuePair<string, Parameter> second)
            {
                return string.Compare (first.Key, second.Key);
            });
            string value;
                foreach (Parameter sorted in from pair in pairs select pair.Value)
				{
					value = null;
					switch (sorted.StorageType)
					{
						case StorageType.Double:
							value = sorted.AsDouble().ToString();
							break;
						case StorageType.ElementId:
							value = sorted.AsElementId().ToString();
							break;
						case StorageType.Integer:
							value = sorted.AsInteger().ToString();
							break;
						case StorageType.String:
							value = sorted.AsString();
							break;
					}
					if (value != null)
					{
                        // The key is computed again here; a character not allowed in an XML
                        // name is encoded.
                        XmlOutput.WriteElementString (XmlConvert.EncodeLocalName (keySelector (sorted)), value);
					}    
                }
        }

        /// <summary>
        /// Scans for an internal definition named "RM User Number" and returns its integer value;
        /// returns -1 for a null element or when no such parameter exists. The enum name is used
        /// only when Name is null.
        /// </summary>
        protected int GetRobotUserNumber(Element element)
        {
            int number = -1;
            if (element == null)
			{
                return number;
			}
            foreach (Parameter param in element.Parameters)
			{
                if (param.Definition is InternalDefinition)
				{
                    InternalDefinition internalDef = param.Definition as InternalDefinition;
                    string s =  internalDef.Name != null ? internalDef.Name : internalDef.BuiltInParameter.ToString();
                    if (s == "RM User Number")
                    {
                        number = param.AsInteger();
                        break;
                    }
				}
			}
			return number;
        }

        /// <summary>
        /// Any other kind of Location writes nothing.
        /// </summary>
        protected void WriteLocation (string prefix, Location location)
        {
            if (location is LocationPoint)
			{
				LocationPoint point = location as LocationPoint;
                WritePoint (prefix + ".Point", point.Point);
			}
			else if (location is LocationCurve)
			{
				LocationCurve curve = location as LocationCurve;
                WriteCurve (prefix + ".Curve", curve.Curve);
			}
        }

        /// <summary>
        /// Writes only the end point at index 0 and the length, for example as
        /// "Location.Curve.get_EndPoint" and "Location.Curve.Length".
        /// </summary>
        protected void WriteCurve(string prefix, Curve curve)
        {
            XmlOutput.WriteElementString(prefix + ".get_EndPoint", curve.get_EndPoint(0).ToString());
            XmlOutput.WriteElementString(prefix + ".Length", curve.Length.ToString());
        }

        protected void WritePoint (string name, XYZ point)
        {
            XmlOutput.WriteElementString (name, point.ToString());
        }

        protected void WriteColor (string name, Color color)
        {
            // Produces text such as "(255, 0, 0)".
            XmlOutput.WriteElementString (name, "(" + color.Red.ToString() + ", " + color.Green.ToString() + ", " + color.Blue.ToString() + ")");
        }

        protected void WriteElementInfo(Element element)
        {
            XmlOutput.WriteElementString("Name", element.Name);
            if (element.Level != null)
            {
                XmlOutput.WriteElementString("Level.Name", element.Level.Name);
            }
            if (element.Location != null)
            {
                WriteLocation("Location", element.Location);
            }
            if (element.GetAnalyticalModel() != null)
            {
                WriteAnalyticalModel(element.GetAnalyticalModel());
            }
            // Reinforcement parameters are checked for every element, whether or not it has a
            // location or analytical model.
            WriteReinforcementParameters(element);
        }

        private void WriteReinforcementParameters(Element element)
        {
            // Selects string parameters whose value contains one of these substrings and keys them
            // by the first matching substring, so two matching parameters with the same substring
            // produce sibling elements of the same name.
            NameContainsFilter reinforcementFilter = new NameContainsFilter() { Names = new List<string> { "DReinfColumn", "DReinfBeam", "DReinfFootingSpread" } };
            ParameterFilter filter = reinforcementFilter.ContainsAnyName;
            ParameterKeySelector keySelector = reinforcementFilter.FindMatchingName;
            List<Parameter> parameters = GetMatchingParameters(element, filter);
            // The Reinforcement element is written only when at least one parameter matches.
            if (parameters.Count > 0)
            {
                XmlOutput.WriteStartElement("Reinforcement");
                WriteSortedParameters(keySelector, parameters);
                XmlOutput.WriteEndElement();
            }
        }

        protected void WriteAnalyticalModel(AnalyticalModel model)
        {
            XmlOutput.WriteStartElement ("AnalyticalModel");
            // The point and curve checks are independent, so the AnalyticalModel element can be
            // written empty.
            if (model.IsSinglePoint())
            {
                WritePoint ("Point", model.GetPoint());
            }
            if (model.IsSingleCurve())
            {
                WriteCurve ("Curve", model.GetCurve());
            }
            XmlOutput.WriteEndElement ();
        }

        /// <summary>
        /// Precedence: a positive Robot user number, else the sanitized name, else the element id.
        /// Example: number 12 gives "12_RobotUserNumber"; 0 or -1 falls through to the name.
        /// </summary>
        protected string GetElementLabel (Element element)
        {
            int number = GetRobotUserNumber (element);
            string result = "";
            if (number > 0)
            {
                result = number.ToString () + "_RobotUserNumber";
            }
            else if (element.Name != null)
            {
                result = SanitizeName (element.Name);
            }
            else
            {
                result = element.Id.IntegerValue.ToString () + "_RevitId";
            }
            return result;
        }

        /// <summary>
        /// Replaces every character outside ASCII letters and digits with '_', keeping the length;
        /// "Beam 1-A" becomes "Beam_1_A".
        /// </summary>
        protected string SanitizeName (string name)
        {
            string result = "";
            for (int i = 0; i < name.Length; i++)
            {
                if (! ((name[i] >= 'a' && name[i] <= 'z') || (name[i] >= 'A' && name[i] <= 'Z') || (name[i] >= '0' && name[i] <= '9')))
				{
                    result += '_';
				}
                else
				{
                    result += name[i];
				}
            }
            return result;
        }

        protected void DumpFilteredElements (ElementFilter filter, string prefix, ElementAction action, ElementKeySelector keySelector)
        {
            List <Element> elements = GetElements ();
            foreach (Element element in elements)
            {
                if (filter (element))
                {
                    // Example: a family named "Door A" under prefix "Family" opens
                    // "Family_Door_A"; sanitized keys of different elements can coincide.
                    XmlOutput.WriteStartElement (prefix + "_" + keySelector (element));
                    try
                    {
                        // With UnstableValues set, only the ignored-key parameters are written,
                        // without element info, the action or the other parameters.
                        if (Query.UnstableValues)
                        {
                            WriteIgnoredParameters (element);
                        }
                        else
                        {
                            WriteElementInfo (element);
                            action (element);
                            WriteUserParameters (element);
                        }
                    }
                    finally
                    {
                        XmlOutput.WriteEndElement ();
                    }
                }
            }
        }

        /// <summary>
        /// Case-sensitive substring matching over Names; the order of Names decides which match
        /// FindMatchingName reports.
        /// </summary>
        private sealed class NameContainsFilter
        {
            public List<string> Names;

            public bool ContainsAnyName(Parameter parameter)
            {
                if (parameter.StorageType == StorageType.String)
                {
                    foreach (string name in Names)
                    {
                        if (parameter.AsString() != null && parameter.AsString().IndexOf(name) >= 0)
                        {
                            return true;
                        }
                    }
                }
                return false;
            }

            public string FindMatchingName(Parameter parameter)
            {
                if (parameter.StorageType == StorageType.String)
                {
                    foreach (string name in Names)
                    {
                        if (parameter.AsString() != null && parameter.AsString().IndexOf(name) >= 0)
                        {
                            return name;
                        }
                    }
                }
                // Only reached for a parameter ContainsAnyName rejects; within this class it is
                // called only on parameters that passed it.
                return "error!";
            }
        }
    }
}
