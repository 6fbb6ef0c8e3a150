// Missing piece of REX.API, written from its implementers in 002 (ConnectionExtension,
// ConnectionExtensionAPI) and its caller REXSteelConnectionManager.
namespace REX.API.Steel
{
    /// <summary>
    /// What a steel connection extension offers through its API: it reads or creates a connection
    /// on a selection, moves its data in and out, and works in one program context.
    /// </summary>
    public interface ISteelConnection
    {
        bool CreateConnectionOnSelection();
        object Execute();
        object GetConnectionData();
        object[] GetConnectionElements();
        bool ReadConnectionFromSelection();
        void SetApplication(object app);
        void SetConnectionData(object data);
        void SetContext(ESteelConnectionContext context);
        void SetSelection(object[] selection, bool elements);
        void Reset();
        void RemoveConnection();
        void SetContentConverter(IContentConverter converter);
        void LoadDB(EContentType type, string dbName);
        void ClearDB(EContentType type);
    }
}
