/*
 * Pairs a ComboBox with a string tag so both travel together.
 */
namespace ComboData
{
    //------------------------------------------
    struct FamilyComboEntry
    {
        public System.Windows.Forms.ComboBox Combo;
        public string Tag;
    }
}
