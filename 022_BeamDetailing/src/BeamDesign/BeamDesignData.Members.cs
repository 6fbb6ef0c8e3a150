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

        /// <summary>
        /// The message of one of the seven sections of the design; the handler prepares each one
        /// (drops the text left from the last run) before the dialogs are refreshed.
        /// </summary>
        public class SectionMessage
        {
            public string Message = "";

            public void PrepareMessage()
            {
                Message = "";
            }
        }

        public readonly SectionMessage Section1 = new SectionMessage();
        public readonly SectionMessage Section2 = new SectionMessage();
        public readonly SectionMessage Section3 = new SectionMessage();
        public readonly SectionMessage Section4 = new SectionMessage();
        public readonly SectionMessage Section5 = new SectionMessage();
        public readonly SectionMessage Section6 = new SectionMessage();
        public readonly SectionMessage Section7 = new SectionMessage();
    }
}
