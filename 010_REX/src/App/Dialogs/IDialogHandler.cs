/*
 * Declares dialog lifecycle callbacks; OnDataLoaded receives a loaded flag and, like OnClear,
 * returns a bool.
 */
using System.Windows.Forms;
using System.Xml.XPath;
using System.Xml.Xsl;

namespace App.Dialogs
{
    interface IDialogHandler
    {
        void OnCreate();
        bool OnDataLoaded(bool loaded);
        void OnSetDialogs();
        void OnRun();
        bool OnClear();
        void OnDataBack();
    }
}
