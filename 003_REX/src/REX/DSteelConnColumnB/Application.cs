/*
 * Creates the extension's application object after base setup by assigning a FoundationApplication
 * to ApplicationRef.
 */
using REX.Common;

namespace REX.DSteelConnColumnB
{
    // Extension application entry point

    public class Application : REXFoundationApplication
    {
        protected override void OnCreateApplication()
        {
            base.OnCreateApplication();
            ApplicationRef = new FoundationApplication();
        }
    }
}
