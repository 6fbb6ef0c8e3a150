using REX.DReinfFootingSpread;

namespace FootingReinforcement
{
    /// <summary>
    /// A host handler of the spread-footing extension: the main extension passes it the
    /// framework's steps (create, data loaded, dialogs, run, clear, data back) and asks it for the
    /// footing and column shapes.
    /// </summary>
    internal interface IExportCommand
    {
        void OnCreate();
        bool OnDataLoaded(bool isLoaded);
        void OnSetDialogs();
        void OnRun();
        bool OnClear();
        void OnDataBack();
        TypeColumn OnTypeColumn { get; }
        TypeFooting OnTypeFooting { get; }
    }
}
