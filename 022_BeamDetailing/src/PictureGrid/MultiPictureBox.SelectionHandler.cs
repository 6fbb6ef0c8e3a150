namespace PictureGrid
{
    internal partial class MultiPictureBox
    {
        /// <summary>
        /// Raised with the id (PictureCell.Id) of the cell that was clicked.
        /// </summary>
        public delegate void SelectionHandler(int id);
    }
}
