using System.Windows.Forms;

namespace REX.Common.Robot.Components
{
    /// <summary>
    /// Called by a profile widget when its section changed, so that the page updates its dialog.
    /// </summary>
    public delegate void SetDialogDelegate();

    /// <summary>
    /// Puts the picture that fits the current data into a picture box (isUseCM66: the French code
    /// variant of the pictures).
    /// </summary>
    public delegate void ManageBitmapsDelegate(PictureBox pictureBox, bool isUseCM66);
}
