using Autodesk.REX.Common;

namespace SteelTubeTruss
{
    /// <summary>
    /// The other half of the connector: the handler type of ErrorOccurred, which the extension's
    /// ShowError(string, REXErrorLevel) is attached to while a model is read or written.
    /// </summary>
    internal partial class TubeTrussConnectionExtension
    {
        /// <summary>
        /// Receives a message and its level (message, warning, error) from RaiseMessage.
        /// </summary>
        public delegate void ErrorHandler(string message, REXErrorLevel level);
    }
}
