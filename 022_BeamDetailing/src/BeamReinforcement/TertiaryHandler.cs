namespace BeamReinforcement
{
    /// <summary>
    /// The handler for a host that is neither the BIM host, the analysis program nor the detailing
    /// host: there is no host model to read or to write the bars into, so the extension edits its
    /// design data only. OnRun reports that the bars cannot be generated for this host.
    /// </summary>
    internal class TertiaryHandler : REX.Common.REXExtensionObject, ExtensionCommands.IRebarExtension
    {
        public TertiaryHandler(REX.Common.REXExtension Extension)
            : base(Extension)
        {
        }

        public void OnCreate()
        {
        }

        public void OnSetDialogs()
        {
        }

        public void OnRun()
        {
            ((BeamReinforcementExtension)ThisExtension).ReportError(
                REX.DReinfBeam.Resources.Strings.Texts.ErrorSelect(), Autodesk.REX.Common.REXErrorLevel.Error);
        }

        public bool OnClear()
        {
            return true;
        }

        public bool OnDataLoaded(bool empty)
        {
            return true;
        }

        public void OnDataBack()
        {
        }
    }
}
