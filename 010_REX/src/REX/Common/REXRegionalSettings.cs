/*
 * Forwards the catalogues, the selected regional settings and the settings form to an
 * IREXRegionalSettings2 assigned from outside.
 */
using Autodesk.REX.Common;

namespace REX.Common
{
    public class REXRegionalSettings : REXExtensionObject
{
	public REXRegionalSettings(REXExtension Ext) : base(Ext) { }

    /// <summary>
    /// All three forwarding properties dereference RegionalSettingsBase, so reading them before it
    /// is assigned throws NullReferenceException.
    /// </summary>
    public REXCatalogues Catalogues
    {
        get
        {
            return RegionalSettingsBase.Catalogues;
        }
    }

    public REXRegional Regional
    {
        get
        {
            return RegionalSettingsBase.Selected;
        }
    }

    public IREXRegionalSettingsForm Form
    {
        get
        {
            return RegionalSettingsBase.Form;
        }
    }

    private IREXRegionalSettings2 RegionalSettingsBaseVal;
    public IREXRegionalSettings2 RegionalSettingsBase
    {
        get
        {
            return RegionalSettingsBaseVal;
        }
        set
        {
            RegionalSettingsBaseVal = value;
        }
    }
}
}
