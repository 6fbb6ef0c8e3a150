/*
 * Holds the fixed strings used as element and attribute names in the units XML, gathered in one
 * type so that readers and writers share the same text.
 */
using System;

namespace UnitXmlSchema
{
    /// <summary>
    /// A struct with no instance fields; every member is a const, so callers use the type name, and
    /// each value is compiled into the code that uses it.
    /// </summary>
    struct UnitXmlNames
    {
        public const string Systems = "systems";
        public const string SystemNode = "system";
        public const string UnitGroups = "unitgroups";
        public const string UnitGroup = "unitgroup";
        public const string Conversion = "conversion";
        public const string Unit = "unit";
        public const string Units = "units";
        public const string Categories = "categories";
        public const string CategoryGroup = "categorygroup";
        public const string Category = "category";
        public const string Definition = "definition";
        public const string UnitSet = "unitset";
        public const string Operator = "operator";
        public const string Display = "display";
        public const string Types = "types";
        public const string Engineering = "engeenering";
        public const string Format = "format";
        public const string Settings = "settings";
        public const string Context = "context";
        /// <summary>
        /// This holds the two characters %x rather than a node or attribute name.
        /// </summary>
        public const string PercentXFormat = "%x";
        public const string Name = "name";
        public const string Data = "data";
        public const string Uses = "uses";
        /// <summary>
        /// This has the same text as SystemNode, so the two constants give identical strings.
        /// </summary>
        public const string SystemRef = "system";
        public const string DisplaySystem = "display_system";
        public const string ToSystem = "tosystem";
        public const string Coefficient = "coefficient";
        public const string Formula = "formula";
        public const string RevFormula = "revformula";
        /// <summary>
        /// This has the same text as Display.
        /// </summary>
        public const string DisplayFormat = "display";
        public const string Type = "type";
        public const string Precision = "precision";
        public const string Exponential = "exponential";
        public const string Id = "id";
        public const string IdValue = "idvalue";
        public const string Group = "group";
        /// <summary>
        /// This has the same text as Unit.
        /// </summary>
        public const string UnitName = "unit";
        public const string Power = "power";
        public const string ToPower = "topower";
        /// <summary>
        /// This has the same text as Definition.
        /// </summary>
        public const string DefinitionKey = "definition";
        public const string Interface = "interface";
        public const string Decimal = "decimal";
        /// <summary>
        /// Multi-word values use lowercase with underscores, as DisplaySystem does.
        /// </summary>
        public const string ImperialFractionalInches = "imperial_fractional_inches";
        public const string ImperialFractionalFeetInches = "imperial_fractional_feet_inches";
        public const string Text = "text";
    };
}
