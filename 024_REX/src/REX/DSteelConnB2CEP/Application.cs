using REX.Common;

namespace REX.DSteelConnB2CEP
{
    // Extension application entry point, created by DirectRevitAccess

    public class Application : REXFoundationApplication
    {
        protected override void OnCreateApplication()
        {
            base.OnCreateApplication();
            // The base setup runs first, then the application reference is assigned.
            ApplicationRef = new FoundationApplication();
        }
    }
}
