/*
 * Creates COM objects from a CLSID string or a ProgID. In ModeKind.External mode both methods hand
 * creation to one shared ArexApplication. Otherwise they look the type up locally, create it with
 * Activator.CreateInstance, and return null when the lookup finds no type.
 */
using System;

namespace App.ComActivation
{
    class ComActivator
    {
        /// <summary>
        /// Created by whichever method is first called in External mode, then reused by every later
        /// External call from either method.
        /// </summary>
        public static ArexAutomation.ArexApplication ComFactory;

        public static object CreateByClsid(string id)
        {
            if (PlatformUtilities.PlatformHelper.GetPlatformBitness() == ModeDefinitions.ModeHolder.ModeKind.External)
            {
                if (ComFactory == null)
                {
                    ComFactory = new ArexAutomation.ArexApplication();
                }

                return ComFactory.CreateObjectByClsid(id);
            }

            // A malformed id string makes the Guid constructor throw before any type lookup
            // happens.
            Guid guid = new Guid(id);
            Type type = Type.GetTypeFromCLSID(guid, false);
            if (type != null)
            {
                return Activator.CreateInstance(type);
            }
            else
            {
                return null;
            }
        }


        public static object CreateByProgId(string name)
        {
            if (PlatformUtilities.PlatformHelper.GetPlatformBitness() == ModeDefinitions.ModeHolder.ModeKind.External)
            {
                if (ComFactory == null)
                {
                    ComFactory = new ArexAutomation.ArexApplication();
                }

                return ComFactory.CreateObjectByProgId(name);
            }

            // An unregistered ProgID makes the lookup return null, so the method returns null
            // instead of throwing.
            Type type = Type.GetTypeFromProgID(name);
            if (type != null)
            {
                return Activator.CreateInstance(type);
            }
            else
            {
                return null;
            }
        }
    }
}
