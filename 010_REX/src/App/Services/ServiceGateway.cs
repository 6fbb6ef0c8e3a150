/*
 * Creates server objects through one automation client, created lazily and shared by both methods.
 * GetRawValue looks objects up by class id and GetFormattedValue by program id.
 */
namespace App.Services
{
    class ServiceGateway
    {
        public static ArexAutomation.ArexApplication ServiceClient;
        public static object GetRawValue(string a)
        {
            if (ServiceClient == null)
            {
                ServiceClient = new ArexAutomation.ArexApplication();
            }
            return ServiceClient.CreateServerObjectByClsid(a);
        }
        public static object GetFormattedValue(string a)
        {
            if (ServiceClient == null)
            {
                ServiceClient = new ArexAutomation.ArexApplication();
            }
            return ServiceClient.CreateServerObjectByProgId(a);
        }

    }
}
