using System.Windows.Forms;

namespace BaseControls
{
    /// <summary>
    /// Shows the wait cursor while it lives: the cursor shown before is put back when it is
    /// disposed (at the end of a using block, on every way out of it).
    /// </summary>
    internal sealed class WaitCursor : System.IDisposable
    {
        private readonly Cursor previous;

        public WaitCursor()
        {
            previous = Cursor.Current;
            Cursor.Current = Cursors.WaitCursor;
        }

        public void Dispose()
        {
            Cursor.Current = previous;
        }
    }
}
