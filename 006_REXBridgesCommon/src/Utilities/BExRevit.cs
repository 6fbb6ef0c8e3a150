using System.Collections.Generic;
using Autodesk.Revit.DB;
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Bridge.Revit;

namespace REX.Bridges.Common.Utilities
{
    /// <summary>
    /// Class to add extension methods to Revit types and elements.
    /// </summary>
    public static class BExRevit
    {
        /// <summary>
        /// Returns a <see cref="FamilySymbol"/> representing the first type in the Symbols collection if present; otherwise, it returns a null reference.
        /// </summary>
        /// <param name="family">The family.</param>
        /// <returns>A <see cref="FamilySymbol"/> representing the first type in the Symbols collection if present; otherwise, it returns a null reference.</returns>
        public static FamilySymbol GetFirstFamilySymbolCore(this Family family)
        {
            // Family.Symbols is a non-generic set, so it is wrapped to enumerate it as
            // FamilySymbol.
            var symbols = BEx.AsEnumerable<FamilySymbol>(family.Symbols);
            // The loop returns on its first pass, giving the first type; an empty set falls
            // through to null.
            foreach (var symbol in symbols)
                return symbol;
            return null;
        }
        /// <summary>
        /// Determines whether the specified curve is connected to another curve.
        /// End to End, End to Start, Start to Start, Start to End.
        /// </summary>
        /// <param name="curve">The curve.</param>
        /// <param name="other">The other.</param>
        /// <returns></returns>
        public static bool IsConnected(this Curve curve, Curve other)
        {
            // Any shared endpoint counts, in either direction, so reversed curves still match;
            // IsAlmostEqualTo uses the Revit tolerance, not exact equality.
            var result = other.GetEndPoint(0).IsAlmostEqualTo(curve.GetEndPoint(1)) || other.GetEndPoint(1).IsAlmostEqualTo(curve.GetEndPoint(1)) || other.GetEndPoint(0).IsAlmostEqualTo(curve.GetEndPoint(0)) || other.GetEndPoint(1).IsAlmostEqualTo(curve.GetEndPoint(0));
            return result;
        }
        /// <summary>
        /// Gets the family instances.
        /// </summary>
        /// <param name="elements">The elements.</param>
        /// <returns></returns>
        public static IEnumerable<FamilyInstance> GetFamilyInstances(this IEnumerable<BElement> elements)
        {
            // A null sequence yields an empty result rather than throwing.
            if (elements != null)
            {
                foreach (var element in elements)
                {
                    var revitElement = element.Revit as IBElementRevitExtended;
                    // Elements without the extended Revit interface, or with a family instance id
                    // of zero or less, have no placed instance and are skipped.
                    if (revitElement != null && revitElement.FamilyInstanceId > 0)
                        yield return revitElement.FamilyInstance;
                }
            }
        }
        /// <summary>
        /// Finds the bridge element from its family instance Id.
        /// </summary>
        /// <param name="elements">The elements.</param>
        /// <param name="element">The element.</param>
        /// <returns></returns>
        public static BElement FinbrinoZaElement(this IEnumerable<BElement> elements, Element element)
        {
            // A null list or null element returns null rather than throwing.
            if (elements != null && element != null)
            {
                foreach (var bridgeElement in elements)
                {
                    var revitElement = bridgeElement.Revit as IBElementRevitExtended;
                    // The match is on the integer value of the element id; the first bridge
                    // element with that id wins.
                    if (revitElement != null && revitElement.FamilyInstanceId == element.Id.IntegerValue)
                        return bridgeElement;
                }
            }
            return null;
        }
        /// <summary>
        /// Finds the bridge element from its family instance Id.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="bridge">The bridge.</param>
        /// <returns></returns>
        public static BElement FinbrinoZaElement(this BBridge bridge, Element element)
        {
            // A null bridge or element returns null rather than throwing.
            if (bridge != null && element != null)
            {
                // get all bridge elements and find the bridge element which has the same ElementId as the given element.
                var bridgeElementsList = BEx.GetAll(bridge.GetElements());
                foreach (var bridgeElement in bridgeElementsList)
                {
                    var revitElement = bridgeElement.Revit as IBElementRevitExtended;
                    // As in the list overload, the first element whose family instance id equals
                    // the element's integer id is returned.
                    if (revitElement != null && revitElement.FamilyInstanceId == element.Id.IntegerValue)
                        return bridgeElement;
                }
            }
            return null;
        }
    }
}
