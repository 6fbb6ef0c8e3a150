/*
 * Builds display strings for bridge objects by filling Strings.Formats resource templates with
 * values read from parameters, bridges, roads, elements, products and points. The methods keep no
 * state and do not depend on each other. Only ParameterName builds its text without a resource,
 * and only it accepts null input.
 */
using Strings = REX.Bridges.Common.Resources.Strings;
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Bridge.Context;
using REX.Bridges.Common.Resources;
using RoadDataModel.Road;

namespace REX.Bridges.Common
{
    public abstract class BFormats
    {
        protected BFormats()
        { }

        static BFormats()
        { }

        /// <summary>
        /// Gets a string representation of a parameter name
        /// </summary>
        public static string ParameterName(Bridge.IBParameter parameter)
        {
            string bParameterName = null;
            // A null parameter returns null instead of throwing. Otherwise, a BridgeName of
            // "Width" gives "Parameter_Width".
            if (parameter != null)
            {
                bParameterName = "Parameter_" + parameter.BridgeName;
            }
            return bParameterName;
        }

        public static string BridgeName(BBridge bridge, RoadPart road)
        {
            // Reads road.ParentAlignment.Name, so road and its alignment must both be non-null,
            // and bridge must be too. The template receives object name, bridge type name,
            // alignment name, start and end, in that order.
            string bridgeName = string.Format(Strings.Formats.BBridge_Name,
                                                            road.ObjectName, bridge.BridgeTypeName, road.ParentAlignment.Name,
                                                            road.Start, road.End);
            return bridgeName;
        }

       
        public static string MassFamilyName(BElement element, IBBridgeProduct bridgeProduct)
        {
            string familyName = string.Format(Strings.Formats.BElementRevitMass_MassFamilyName,
                bridgeProduct.Name, element.Name);
            return familyName;
        }

        public static string ParameterControlSymbolText(string symbol)
        {
            string text = string.Format(Strings.Formats.BParameterControl_Symbol, symbol);

            return text;
        }

        public static string BXyz(BXyz xyz)
        {
            // Passes X, Y and Z in that order, and xyz must be non-null.
            string bVector = string.Format(Strings.Formats.BXyz, xyz.X, xyz.Y, xyz.Z);

            return bVector;
        }

        public static string ObjectName(RoadPart road)
        {
            string objectName = string.Format(Strings.Formats.RoadPart_ObjectName,
                road.ObjectName);
            
            return objectName;
        }
    }
}
