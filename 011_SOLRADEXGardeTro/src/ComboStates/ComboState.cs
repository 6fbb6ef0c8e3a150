namespace ComboStates
{
    //------------------------------------------
    /// <summary>
    /// A profile-section combo box and the section filter it is filled with, kept so that the
    /// combo can be filled again after the section dialog.
    /// </summary>
    struct ComboState
    {
        public System.Windows.Forms.ComboBox Combo;
        public int[] Indices;
    }
}
