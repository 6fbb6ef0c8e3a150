/*
 * Maps error codes to display messages and logger activation states through one fixed table of
 * entries. GetMessage and GetMode each scan that table in order for the first entry whose code
 * matches. GetMessage puts the code in hexadecimal in front of the text through FormatEntry. A
 * code with no entry gives "UNKNOWN" from GetMessage and the default ActivationState from GetMode.
 */
using Logging;

namespace App.Errors
{
    class ErrorCatalog
    {
        public enum ErrorCode
        {
            // general errors
            UnknownError = 0,  // Unknown error
            IoError = 1,  // Input/Output error

            // Revit Extensions manager errors
            BinaryNotFound = 0x3E8,
            ExecutionFailed = 0x3E9, // can not execute extension
            XmlParseError = 0x5DC, // XML parser fatal error
            AssemblyClassError = 0x7D0,
            ExtensionNotApplication = 0x7D1,
            EngineLoadError = 0x7D2,
            PreferencesLoadError = 0x7D3,
            SystemLoadError = 0x7D4,
            EngineKeyMissing = 0x7D5,
            LanguageValueMissing = 0x7D6,
            ProductLoadError = 0x7D7,
            AccessError = 0x7D8,
            UnitsLoadError = 0x7E4,
            InterfaceUnitsError = 0x7E5,

            ServiceLaunchError = 0xBB8,
            ServiceStopError = 0xBB9,
        }

        /// <summary>
        /// Pairs a code with its message text and the logger mode that GetMode hands back.
        /// </summary>
        struct ErrorEntry
        {
            public ErrorCode Code;
            public string Text;
            public Logger.ActivationState Mode;

            /// <summary>
            /// Entries built with this constructor get the default ActivationState, the same value
            /// GetMode returns for an unlisted code.
            /// </summary>
            public ErrorEntry(ErrorCode e, string m)
            {
                Code = e;
                Text = m;
                Mode = default(Logger.ActivationState);
            }

            public ErrorEntry(ErrorCode e, string m, Logger.ActivationState _mode)
            {
                Code = e;
                Text = m;
                Mode = _mode;
            }
        }

        /// <summary>
        /// The size 18 must equal the number of initializers or the code won't compile; each of the
        /// 18 enum codes has one entry. Both lookups match by code, so the order here doesn't
        /// matter, but if a code appeared twice, the first entry would win.
        /// </summary>
        static ErrorEntry[] entries = new ErrorEntry[18] {
            new ErrorEntry(ErrorCode.UnknownError, "Unknown error"),
            new ErrorEntry(ErrorCode.IoError, "Input/Output error"),  

            new ErrorEntry(ErrorCode.BinaryNotFound, "Revit Extensions manager binary has not been found"),  
            new ErrorEntry(ErrorCode.ExecutionFailed, "Manager could not execute extension"),  
            new ErrorEntry(ErrorCode.XmlParseError, "XML Parser fatal error"),
            new ErrorEntry(ErrorCode.AssemblyClassError, "Error create extension assembly class! (REXApplicationCaller.CreateAssemblyClass)", Logger.ActivationState.Active),  
            new ErrorEntry(ErrorCode.ExtensionNotApplication, "Extension assembly class does not implement IREXApplication! (REXApplicationCaller.LoadExtension)", Logger.ActivationState.Active), 
            new ErrorEntry(ErrorCode.EngineLoadError, "Error load engine! (REXEnvironment.LoadEngine)", Logger.ActivationState.Active),
            new ErrorEntry(ErrorCode.PreferencesLoadError, "Error load preferences component! (REXEnvironment.LoadEngine)", Logger.ActivationState.Active),
            new ErrorEntry(ErrorCode.SystemLoadError, "Error load system component! (REXEnvironment.LoadEngine)", Logger.ActivationState.Active),
            new ErrorEntry(ErrorCode.ProductLoadError, "Error load product component! (REXEnvironment.LoadProduct)"),
            new ErrorEntry(ErrorCode.EngineKeyMissing, "No engine registry key! (REXEnvironment.GetEngineKey)", Logger.ActivationState.Active),  
            new ErrorEntry(ErrorCode.LanguageValueMissing, "No language registry value! (REXEnvironment.GetLanguage)"),   
            new ErrorEntry(ErrorCode.AccessError, "Access error on REXEnvironment!", Logger.ActivationState.Active),   
            new ErrorEntry(ErrorCode.UnitsLoadError, "Error loading units! (REXUnitEngine.LoadUnits)", Logger.ActivationState.Active),
            new ErrorEntry(ErrorCode.InterfaceUnitsError, "Error loading interface units! REXUnitEngine.GetEngine", Logger.ActivationState.Active),   
            new ErrorEntry(ErrorCode.ServiceLaunchError, "Could not launch REX Service"),
            new ErrorEntry(ErrorCode.ServiceStopError, "Could not stop REX Service")
        };

        public static string GetMessage(ErrorCode a)
        {
            foreach (ErrorEntry g in entries)
            {
                if (g.Code == a)
                {
                    return FormatEntry(g);
                }
            }
            // Reached only for a code with no entry, such as an int cast to ErrorCode that isn't
            // in the table; this result has no hex prefix.
            return "UNKNOWN";
        }

        public static Logger.ActivationState GetMode(ErrorCode a)
        {
            foreach (ErrorEntry g in entries)
            {
                if (g.Code == a)
                {
                    return g.Mode;
                }
            }
            // For an unlisted code this equals what the two-argument constructor stores, so
            // callers can't tell the two cases apart.
            return default(Logger.ActivationState);
        }

        private static string FormatEntry(ErrorEntry a)
        {
            // {0:X} writes the integer in uppercase hex with no leading zeros, so ExecutionFailed
            // (0x3E9) gives "3E9 : Manager could not execute extension" and UnknownError gives "0
            // : Unknown error".
            return string.Format("{0:X} : ", (int)a.Code) + a.Text;
        }
    }
}
