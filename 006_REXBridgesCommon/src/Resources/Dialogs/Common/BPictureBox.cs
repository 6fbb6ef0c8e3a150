/*
 * Subclass of REXPictureBox that adds no members of its own.
 */
using Autodesk.REX.Controls;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    public class BPictureBox : REXPictureBox
    {
    }
}
