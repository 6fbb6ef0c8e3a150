using System;

namespace TemplateSaveEvents
{
    //-------------------------------------
    /// <summary>
    /// What the save form hands to the template controller: the template's name, number,
    /// quantity and mark as typed; the controller answers whether the form may close.
    /// </summary>
    class TemplateSaveEventArgs : System.EventArgs
    {
        #region Fields

        string name = "";
        string number = "";
        string quantity = "";
        string mark = "";
        bool shouldClose;

        #endregion

        #region Constructors
        //--------------------------
        public TemplateSaveEventArgs(string name, string number, string quantity, string mark)
        {
            this.name = name;
            this.number = number;
            this.quantity = quantity;
            this.mark = mark;
        }
        //--------------------------
        #endregion
        #region Accessors
        //--------------------------
        public string GetName()
        {
            return name;
        }
        //--------------------------
        public string GetNumber()
        {
            return number;
        }
        //--------------------------
        public string GetQuantity()
        {
            return quantity;
        }
        //--------------------------
        public string GetMark()
        {
            return mark;
        }
        //--------------------------
        public bool GetShouldClose()
        {
            // False until the handler reports a successful save.
            return shouldClose;
        }
        //--------------------------
        public void SetShouldClose(bool b)
        {
            shouldClose = b;
        }
        //--------------------------
        #endregion
    }
}
