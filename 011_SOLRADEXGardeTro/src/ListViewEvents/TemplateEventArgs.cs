/*
 * Event data that carries two ListView references, a name string and two flags between whoever
 * raises an event and its handlers; nothing here raises events. Each constructor fills only its
 * own subset, and the rest keep their defaults: both flags false, the name empty, and each
 * ListView slot a new empty ListView. Every value can still be changed through its setter
 * afterwards.
 */
using System;

using System.Windows.Forms;

namespace ListViewEvents
{
    //-------------------------------------
    class TemplateEventArgs : System.EventArgs
    {
        #region Fields

        /// <summary>
        /// Starts false and is read and written only through GetHandled and SetHandled.
        /// </summary>
        bool refreshCnn;
        /// <summary>
        /// Backs GetChecked and SetChecked, and is set by the two-argument constructor.
        /// </summary>
        bool isAdded;
        ListView added = new ListView();
        ListView deleted = new ListView();

        #endregion

        #region Constructors
        //--------------------------
        public TemplateEventArgs(ListView lvw, bool flg)
        {
            added = lvw;
            isAdded = flg;
        }
        //--------------------------
        public TemplateEventArgs()
        {
        }
        //--------------------------
        public TemplateEventArgs(string nm)
        {
            // cnnName is declared further down with an empty-string initializer; initializers run
            // before this body, so the passed name replaces it.
            cnnName = nm;
        }
        //--------------------------
        #endregion
        #region Accessors
        //--------------------------
        public bool GetChecked()
        {
            return isAdded;
        }
        //--------------------------
        public void SetChecked(bool b)
        {
            isAdded = b;
        }
        //--------------------------
        string cnnName = "";
       //--------------------------
        public string GetName()
        {
            return cnnName;
        }
        //--------------------------
        public void SetName(string b)
        {
            cnnName = b;
        }
        //--------------------------
        public ListView GetListView()
        {
            return added;
        }

        //--------------------------
        public void SetListView(ListView b)
        {
            added = b;
        }
        //--------------------------
        public ListView GetOtherListView()
        {
            return deleted;
        }
        //--------------------------
        public void SetOtherListView(ListView b)
        {
            deleted = b;
        }
        //--------------------------

        //--------------------------
        public bool GetHandled()
        {
            return refreshCnn;
        }
        //--------------------------
        public void SetHandled(bool b)
        {
            refreshCnn = b;
        }

        #endregion

    }
}
