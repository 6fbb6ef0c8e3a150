using System.Windows.Forms;

namespace ExtensionLaunching
{
    /// <summary>
    /// Prepares an input page when it is registered or laid out: every control whose tag holds a
    /// unit key (UNIT_...) gets the display name of that unit, through the module's shared
    /// ControlHelpers.ControlUtilities.
    /// </summary>
    internal static class ExtensionLauncher
    {
        public static void ApplyLabels(BeamReinforcement.BeamReinforcementExtension extension, UserControl page)
        {
            ControlHelpers.ControlUtilities.ApplyUserControlLabels(extension, page);
        }
    }
}
