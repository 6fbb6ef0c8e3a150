namespace BeamDesign
{
    /// <summary>
    /// Members of the beam design data that its handlers use and that the data class did not
    /// declare: the kind of host object the data was read from and the host reinforcement flags.
    /// </summary>
    internal partial class BeamDesignData
    {
        /// <summary>
        /// The kind of host object the data was read from; reset to no_type when a new beam is
        /// matched from the selection.
        /// </summary>
        public REX.DReinfBeam.eObjectType ObjectType;

        /// <summary>
        /// Set when the host already carries a reinforcement object for this beam.
        /// </summary>
        public bool IsReinforced;

        /// <summary>
        /// Set when loaded additional bars had neither top nor bottom groups and were switched off.
        /// </summary>
        public bool AdditionalBarsDisabled;
    }
}
