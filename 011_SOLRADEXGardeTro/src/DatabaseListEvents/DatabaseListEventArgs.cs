using System;

using System.Windows.Forms;

namespace DatabaseListEvents
{
    //-------------------------------------
    /// <summary>
    /// Passed between the add-database form and the template controller. On the data request
    /// the controller says whether a new database is named (name fixed) or existing files are
    /// offered, and gives those files; on confirmation the form gives the chosen or named
    /// database as the first item (text: name without ".xml", second column: description) and the
    /// controller answers whether it was registered.
    /// </summary>
    class DatabaseListEventArgs : System.EventArgs
    {
        #region Fields

        bool nameFixed;
        bool loaded;
        /// <summary>
        /// Starts as a new empty ListView, so the getter returns a list rather than null unless
        /// null is set.
        /// </summary>
        ListView items = new ListView();

        #endregion

        #region Constructors
        //--------------------------
        public DatabaseListEventArgs()
        {
        }
        //--------------------------
        public DatabaseListEventArgs(ListView lvw, bool nameFixed)
        {
            items = lvw;
            this.nameFixed = nameFixed;
        }
        //--------------------------
        #endregion
        #region Accessors
        //--------------------------
        public bool GetNameFixed()
        {
            return nameFixed;
        }
        //--------------------------
        public void SetNameFixed(bool b)
        {
            nameFixed = b;
        }
        //--------------------------
        public bool GetLoaded()
        {
            // False until the handler reports success.
            return loaded;
        }
        //--------------------------
        public void SetLoaded(bool b)
        {
            loaded = b;
        }
        //--------------------------
        public ListView GetItems()
        {
            return items;
        }
        //--------------------------
        public void SetItems(ListView b)
        {
            items = b;
        }
        //--------------------------
        #endregion
    }
}
