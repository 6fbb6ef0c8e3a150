/*
 * An editable item that holds a value and user validation settings, and exposes error text with a
 * change event and a refresh.
 */
using System;
using Autodesk.REX.Controls.Common;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    public interface IBEditBoxItem
    {
        event EventHandler ErrorTextChanged;
        string ErrorText { get; }
        object Value { get; set; }
        UserValidation UserValidation { get; }
        void Refresh();
    }
}
