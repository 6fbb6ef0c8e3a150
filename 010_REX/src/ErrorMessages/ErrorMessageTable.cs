/*
 * Maps an ErrorCode to display text by a linear search of a fixed table. A match is formatted as
 * the code's numeric value in hexadecimal, then " : ", then the message.
 */
using System;

namespace ErrorMessages
{
	internal class ErrorMessageTable
	{
		public struct ErrorEntry
		{
			public ErrorCode Code;
			public string Message;

			public ErrorEntry(ErrorCode e, string m)
			{
				Code = e;
				Message = m;
			}
		}
		public enum ErrorCode
		{
			Unknown = 0,
			TreeAddFailed = 1000,
			ListAddFailed,
			FileNotFound = 2000,
			NoProductInfo = 3000
		}

		private static ErrorEntry[] entries = 
		{
			new ErrorEntry(ErrorCode.Unknown, "Unknown error"),
			new ErrorEntry(ErrorCode.TreeAddFailed, "Cannot add item to tree"),
			new ErrorEntry(ErrorCode.ListAddFailed, "Cannot add item to list"),
			new ErrorEntry(ErrorCode.FileNotFound, "File has not been found"),
			new ErrorEntry(ErrorCode.NoProductInfo, "No REX product information!")
		};
		public static string GetMessage(ErrorCode eError)
		{
			foreach(ErrorEntry e in entries)
			{
				if(e.Code == eError) 
					return FormatEntry(e);
			}
			// A code missing from the table gets this plain text, with no hex prefix.
			return "UNKNOWN";
		}
		private static string FormatEntry(ErrorEntry eError)
		{
			// Example: TreeAddFailed is 1000, so it formats as "3E8 : Cannot add item to tree".
			return ((Int32)eError.Code).ToString("X") + " : " + eError.Message;
		}
	}
}
