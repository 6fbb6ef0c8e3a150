/*
 * Extends IREXExtension with callbacks for regional settings, a layout-activation check and
 * per-context names.
 */
namespace REX.Common
{
    public interface IREXExtension2 : IREXExtension
    {
        void OnRegionalSettingsChanged();
        bool OnCanActivateLayout(REXLayoutItem LItem);
        string OnGetExtensionName(REXExtensionNameContext nameContext);
    }
}
