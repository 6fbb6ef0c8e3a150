/*
 * Maps error codes to fixed message texts through a linear search of a static table and prints
 * each code in hexadecimal ahead of its text.
 */
namespace ErrorCatalog
{
    class ErrorMessages
    {
        /// <summary>
        /// GetMessage stops at the first entry with a matching code, so a later entry with the same
        /// code is never reached.
        /// </summary>
        private static ErrorEntry[] Entries = new ErrorEntry[] 
        {
            new ErrorEntry(ErrorCode.Unknown, "Unknown error"),
            new ErrorEntry(ErrorCode.TreeAddFailed, "Cannot add item to tree"),
            new ErrorEntry(ErrorCode.ListAddFailed, "Cannot add item to list"),
            new ErrorEntry(ErrorCode.FileNotFound, "File has not been found"),
            new ErrorEntry(ErrorCode.NoProductInfo, "No REX product information!"),
        };

        public enum ErrorCode
        {
            Unknown = 0,
            TreeAddFailed = 1000,
            ListAddFailed = 1001,
            FileNotFound = 2000,
            NoProductInfo = 3000,
        }

        public struct ErrorEntry
        {
            public ErrorCode Code;
            public string Text;

            public ErrorEntry(ErrorCode code, string text)
            {
                this.Code = code;
                this.Text = text;
            }
        }

        public static string GetMessage(ErrorCode code)
        {
            foreach (ErrorEntry entry in ErrorMessages.Entries)
            {
                if (entry.Code == code)
                {
                    return Format(entry);
                }
            }
            // A code with no entry, such as one cast from an unlisted int, gets this text without
            // a code prefix.
            return "UNKNOWN";
        }

        private static string Format(ErrorEntry entry)
        {
            // The code is printed in uppercase hex: code 1000 yields "3E8 : Cannot add item to
            // tree".
            return string.Format("{0:X} : ", (int)entry.Code) + entry.Text;
        }
    }
}
