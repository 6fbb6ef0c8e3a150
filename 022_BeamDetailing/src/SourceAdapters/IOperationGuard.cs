using Autodesk.Revit.DB.Structure;

namespace SourceAdapters
{
    /// <summary>
    /// What the handlers ask the bar lookup before and after a run: whether bars can be made in the
    /// host document, the databases and folders the families come from, the norm entry and steel
    /// of a host bar type, and the release of what a run read.
    /// </summary>
    internal interface IOperationGuard
    {
        bool CanRun();

        bool Check();

        string GetDatabaseDirectory();

        string GetRebarPlugIn();

        BarTypes.BarTypeEntry GetBarNorm(RebarBarType barType);

        NamedItems.NamedItem GetBarMaterial(RebarBarType barType);

        void Reset();

        void Release();
    }
}
