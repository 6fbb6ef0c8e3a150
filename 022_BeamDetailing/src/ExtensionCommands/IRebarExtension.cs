namespace ExtensionCommands
{
    /// <summary>
    /// The host handler of the beam extension. BeamReinforcementExtension picks one in OnCreate
    /// (BIM host, analysis program, detailing host) and passes each step on to it.
    /// </summary>
    internal interface IRebarExtension
    {
        void OnCreate();
        void OnSetDialogs();
        void OnRun();
        bool OnClear();
        bool OnDataLoaded(bool empty);
        void OnDataBack();
    }
}
