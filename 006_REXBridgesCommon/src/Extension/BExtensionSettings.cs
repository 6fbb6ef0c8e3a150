/*
 * Reads extension settings from XML nodes: a debug flag, road segment length, road height, bridge
 * segment length and a list of cross-section type names. The numeric values keep their defaults
 * (4.0, 0.1 and 4.0) when their node is missing or its text does not parse as a double.
 * Cross-section names are filtered by the current regional settings. Those tagged with the active
 * country kit are placed at the front in the order they are read. Untagged names are appended
 * after them.
 */
using System.Collections.Generic;


using REX.Common;


using System.Xml;


namespace REX.Bridges.Common.Extension
{
    public class BExtensionSettings : REXExtensionSettings
    {
        #region Fields

        private bool _debug;

        double _RoadSegment = 4.0;
        double _RoadHeight = 0.1;

        double _bridgeSegment = 4.0;
        /// <summary>
        /// Static, so one list is shared by every instance and by the static CrossectionCodes
        /// property; each parse of a Crossections node adds to whatever the list already holds.
        /// </summary>
        private static List<string> _crossectionData = new List<string>();
        /// <summary>
        /// Position of the last inserted regional entry; it starts at -1 so the first matching type
        /// goes to index 0.
        /// </summary>
        private int _regionalAbbrevIndex = -1;

        #endregion

        #region Consturctors

        public BExtensionSettings(BExtension extension)
            : base(extension)
        {
        }

        #endregion

        #region Public Parse

        /// <summary>
        /// Returns true only for the debug and Crossections nodes; the numeric nodes are applied
        /// but fall through to return false, as does a null or unrecognised node.
        /// </summary>
        public override bool OnParse(System.Xml.XmlNode Node)
        {
            if (Node != null)
            {
                if (Node.Name == "debug")
                {
                    // Only the exact text "true" sets the flag; any other text leaves it at its
                    // current value.
                    if (Node.InnerText == "true") { _debug = true; }
                    return true;
                }


                double res;
                // The same res variable is reused for each numeric node, but a value is stored
                // only when that node's name matches and TryParse succeeds.
                if (Node.Name == "roadSegment" && double.TryParse(Node.InnerText, out res))
                {
                    _RoadSegment = res;
                }
                if (Node.Name == "roadHeight" && double.TryParse(Node.InnerText, out res))
                {
                    _RoadHeight = res;
                }


                if (Node.Name == "bridgeSegment" && double.TryParse(Node.InnerText, out res))
                {
                    _bridgeSegment = res;
                }

                if (Node.Name == "Crossections")
                {
                    for (int i = 0; i < Node.ChildNodes.Count; i++)
                    {
                        if (Node.ChildNodes[i].Name == "type")
                        {
                            string strName = Autodesk.REX.Common.REXXMLHelper.GetAttributeAsString(Node.ChildNodes[i], "Name");

                            // The attribute is read directly so that a missing CountryKit (null)
                            // can be told apart from one naming another region.
                            XmlAttribute CNattr = Node.ChildNodes[i].Attributes["CountryKit"];
                            Autodesk.REX.Common.REXRegional regional = base.ThisExtension.System.RegionalSettings.Regional;
                            if (CNattr != null)
                            {
                                if (CNattr.InnerText == regional.Name)
                                {
                                    // Example: types A (matching kit), C (no kit), B (matching
                                    // kit) in that order give A at 0, then [A, C], then B inserted
                                    // at 1, so the list is [A, B, C].
                                    _regionalAbbrevIndex++;
                                    CrossectionCodes.Insert(_regionalAbbrevIndex, strName);
                                }
                            }
                            else
                            {
                                // Types without a CountryKit attribute are kept for every region
                                // and always follow the regional ones inserted so far.
                                CrossectionCodes.Add(strName);
                            }
                        }
                    }

                    return true;
                }
            }
            return false;
        }

        #endregion

        #region Public Properties

        /// <summary>
        /// Returns the default bridge segment length.
        /// </summary>
        public virtual double BridgeSegment
        {
            get { return _bridgeSegment; }
        }

        #endregion

        #region Debugging

        public virtual bool Debug
        {
            get { return _debug; }
        }

        #endregion

        #region Road

        public virtual double RoadSegment
        {
            get { return _RoadSegment; }
        }

        public virtual double RoadHeight
        {
            get { return _RoadHeight; }
        }


        #endregion

        #region Crossections

        public static List<string> CrossectionCodes
        {
            get { return _crossectionData; }
            set { _crossectionData = value; }
        }

        #endregion

    }

}
