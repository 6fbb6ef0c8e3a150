namespace PropertyGridExtensions
{
    internal partial class CustomPropertyGrid
    {
        /// <summary>Told of an accepted edit: the stored value and the unique name of the row.</summary>
        public delegate void PropertyValueChangedHandler(object value, string uniqueName);
    }
}
