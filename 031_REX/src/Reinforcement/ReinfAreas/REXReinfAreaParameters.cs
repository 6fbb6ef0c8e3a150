/*
 * Hooks reinforcement-area data into the string save and load overrides of REXBaseParameters. Each
 * override hands its string array, operation type and, where given, data mode to one serialization
 * helper built around the owner, and returns that helper's result unchanged.
 */
using REX.Common.Revit.Parameters;
using REX.Reinforcement.ReinfAreas;

namespace REX.Common.Data
{
    /// <summary>
    /// Stores required reinforcement areas on BIM-host elements: the host parameters of
    /// REXBaseParameters, with the strings written and read by the areas object itself.
    /// </summary>
    internal class REXReinfAreaParameters : REXBaseParameters
    {
        /// <summary>
        /// Made once in the constructor and shared by all four overrides, so saving and loading
        /// both work on the same owner.
        /// </summary>
        private readonly REXReinfAreaSerialization serialization;

        public REXReinfAreaParameters(IREXReinfAreaSerialization Owner)
        {
            serialization = new REXReinfAreaSerialization(Owner);
        }

        /// <summary>
        /// Passes the caller's data mode on, whereas the two-argument overloads below leave it out.
        /// </summary>
        public override bool OnSaveToString(ref string[] Strings, REXSystem.DataOperationType OperationType, REXExtensionData.DataMode DataModeSet)
        {
            return serialization.SaveToStringEx(ref Strings, OperationType, DataModeSet);
        }

        public override bool OnLoadFromString(ref string[] Strings, REXSystem.DataOperationType OperationType, REXExtensionData.DataMode DataModeSet)
        {
            return serialization.LoadFromStringEx(ref Strings, OperationType, DataModeSet);
        }

        public override bool OnSaveToString(ref string[] Strings, REXSystem.DataOperationType OperationType)
        {
            return serialization.SaveToStringEx(ref Strings, OperationType);
        }

        public override bool OnLoadFromString(ref string[] Strings, REXSystem.DataOperationType OperationType)
        {
            return serialization.LoadFromStringEx(ref Strings, OperationType);
        }
    }
}
