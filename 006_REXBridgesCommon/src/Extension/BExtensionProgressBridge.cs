/*
 * Gives bridge code step-by-step progress reporting on top of Extension.Progress. Show opens the
 * progress for a step count, owned by default by the host main window. Each Step method formats a
 * localized header and text from the position, the total and, where given, the element name, then
 * passes them to Step. Hide closes the progress.
 */
using System.Windows.Forms;
using REX.Bridges.Common.Resources.Strings;

namespace REX.Bridges.Common.Extension
{
    public class BExtensionProgressBridge : BExtensionObject
    {
        private IWin32Window _Owner;

        #region Constructors (1)

        public BExtensionProgressBridge(BExtension extension)
            : base(extension)
        {
        }

        #endregion // Constructors

        #region Public Methods (6)

        public virtual void Hide()
        {
            Extension.Progress.Hide();
        }

        /// <summary>
        /// Uses the cached Owner; the host call takes the window before the step count.
        /// </summary>
        public virtual void Show(int steps)
        {
            Extension.Progress.Show(Owner, steps);
        }

        public virtual void Show(int steps, IWin32Window window)
        {
            Extension.Progress.Show(window, steps);
        }

        public virtual void StepClosingTemporaryDocument(int index, int count)
        {
            // Only index and count are passed, as {0} and {1}.
            string text =
                string.Format(
                BExtensionProgress.ClosingTemporaryDocumentIndexOfCount_Text,
                index,
                count);

            Step(
                BExtensionProgress.ClosingTemporaryDocumentIndexOfCount_HeaderText,
                text);
        }

        public virtual void StepCreatingFamilyDocument(int index, int count, Bridge.BElement element)
        {
            // Format arguments are {0} index, {1} count, {2} element name and {3} a newline; which
            // of them appear depends on the resource text. A null element throws
            // NullReferenceException at element.Name.
            string text =
                string.Format(
                   BExtensionProgress.CreatingFamilyDocument_Text,
                   index,
                   count,
                   element.Name,
                   System.Environment.NewLine);

            Step(
                BExtensionProgress.CreatingFamilyDocument_HeaderText,
                text);
        }

        public virtual void StepCreatingFamilyInstance(int index, int count, Bridge.BElement element)
        {
            string text =
                string.Format(
                BExtensionProgress.CreatingFamilyInstance_Text,
                index,
                count,
                element.Name,
                System.Environment.NewLine);

            Step(
                BExtensionProgress.CreatingFamilyInstance_HeaderText,
                text);
        }

        public virtual void StepUpdatingFamilyInstance(int index, int count, Bridge.BElement element)
        {
            string text =
                string.Format(
                BExtensionProgress.UpdatingFamilyInstance_Text,
                index,
                count,
                element.Name,
                System.Environment.NewLine);

            Step(
                BExtensionProgress.UpdatingFamilyInstance_HeaderText,
                text);
        }

        public virtual void StepCreatingCivilElement(int index, int count, Bridge.BElement element)
        {
            string text =
                string.Format(
                   BExtensionProgress.CreatingBridgeElement_Text,
                   index,
                   count,
                   element.Name,
                   System.Environment.NewLine);

            Step(
                BExtensionProgress.CreatingBridgeElement_HeaderText, 
                text);
        }

        public virtual void Step(string header, string text)
        {
            Extension.Progress.Step(header, text);
        }

        #endregion // Public Methods

        #region Properties (1)

        /// <summary>
        /// Looked up on first access and cached. A null result is not cached, so the lookup runs
        /// again on the next access, and Show may receive null.
        /// </summary>
        public virtual IWin32Window Owner
        {
            get
            {
                if (_Owner == null)
                {
                    _Owner = REX.Common.REXLibrary.GetMainWindowForParent(Extension.ThisContext);
                }

                return _Owner;
            }
        }

        #endregion // Properties
    }
}
