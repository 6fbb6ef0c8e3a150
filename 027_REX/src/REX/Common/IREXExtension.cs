/*
 * Declares the callbacks an extension exposes to its host, together with enums for close checks
 * and naming contexts. Many members return bool, and OnDataLoaded and OnDataSaved take a bool
 * result.
 */
namespace REX.Common
{
    public interface IREXExtension
    {
        bool OnInitialize();
        void OnCreate();
        void OnCreateDialogs();
        void OnCreateLayout();
        void OnSetDialogs();
        void OnSetData();
        void OnShowResults();
        void OnActivateLayout(REXLayoutItem LItem, bool Activate);
        void OnErrorSelected(Autodesk.REX.Common.REXErrorsEventArgs e);
        bool OnCanRun();
        void OnRun();
        bool OnCanClose();
        /// <summary>
        /// This overload takes a REXCanCloseType, and the parameterless OnCanClose stays a separate
        /// member that an implementer must also provide.
        /// </summary>
        bool OnCanClose(REXCanCloseType Type);
        void OnClose();
        void OnPreferencesChanged();
        string OnGetText(string Name);
        void OnUpdateDialogs();
        bool OnDataLoad();
        void OnDataLoaded(bool Result);
        bool OnDataSave();
        void OnDataSaved(bool Result);
        /// <summary>
        /// Implementers must assign Implemented before returning, as C# requires for out
        /// parameters.
        /// </summary>
        bool OnClear(out bool Implemented);
        bool OnLoadTemplate();
        bool OnSaveTemplate();
        /// <summary>
        /// The command and event structs both pass by ref, so an implementation can change the
        /// caller's copy.
        /// </summary>
        object OnCommand(ref Autodesk.REX.Common.REXCommand CommandStruct);
        object OnEvent(ref Autodesk.REX.Common.REXEvent EventStruct);
    }
    public enum REXCanCloseType
    {
        Close,
        OK,
        Check,
    }
    public enum REXExtensionNameContext
    {
        Name,
        DataSerialization,
        Icon,
        Level,
        About,
        Help,
        FileName,
        Description,
    }
}
