/// <summary>
/// Maps error codes to message text and severity through a linear scan of a static table.
/// GetMessage prefixes the message with the code in hex. A code with no entry yields "UNKNOWN" and
/// the default _rexError severity.
/// </summary>
internal class ErrorCatalog
{
	private struct ErrorEntry
	{
		public ErrorCode Code;
		public string Message;
		public ErrorSeverity Severity;

		/// <summary>
		/// Entries built with this constructor get _rexError, the same severity GetSeverity returns
		/// for an unlisted code.
		/// </summary>
		public ErrorEntry(ErrorCode _code, string _msg)
		{
			Code = _code;
			Message = _msg;
			Severity = ErrorSeverity._rexError;
		}

		public ErrorEntry(ErrorCode _code, string _msg, ErrorSeverity _mode)
		{
			Code = _code;
			Message = _msg;
			Severity = _mode;
		}
	}

	/// <summary>
	/// Members without a value count up from the last explicit one. This gives InputOutput 1,
	/// ExtensionExecFailed 1001, AccessError 2008, LoadInterfaceUnitsFailed 2021 and
	/// ServiceStopFailed 3001.
	/// </summary>
	public enum ErrorCode
	{
		Unknown,
		InputOutput,
		ManagerBinaryMissing = 1000,
		ExtensionExecFailed,
		XmlParseFatal = 1500,
		CreateAssemblyClassFailed = 2000,
		AssemblyNotApplication,
		LoadEngineFailed,
		LoadPreferencesFailed,
		LoadSystemFailed,
		NoEngineRegistryKey,
		NoLanguageValue,
		LoadProductFailed,
		AccessError,
		/// <summary>
		/// The explicit 2020 leaves a gap after AccessError's 2008.
		/// </summary>
		LoadUnitsFailed = 2020,
		LoadInterfaceUnitsFailed,
		ServiceStartFailed = 3000,
		ServiceStopFailed
	}

	/// <summary>
	/// There is one entry per enum member. Their order differs from the enum because lookups match
	/// on Code, not position; if a code were listed twice, the first entry would win.
	/// </summary>
	private static ErrorEntry[] entries = new ErrorEntry[18]
	{
		new ErrorEntry(ErrorCode.Unknown, "Unknown error"),
		new ErrorEntry(ErrorCode.InputOutput, "Input/Output error"),
		new ErrorEntry(ErrorCode.ManagerBinaryMissing, "Revit Extensions manager binary has not been found"),
		new ErrorEntry(ErrorCode.ExtensionExecFailed, "Manager could not execute extension"),
		new ErrorEntry(ErrorCode.XmlParseFatal, "XML Parser fatal error"),
		new ErrorEntry(ErrorCode.CreateAssemblyClassFailed, "Error create extension assembly class! (REXApplicationCaller.CreateAssemblyClass)", ErrorSeverity._rexCritical),
		new ErrorEntry(ErrorCode.AssemblyNotApplication, "Extension assembly class does not implement IREXApplication! (REXApplicationCaller.LoadExtension)", ErrorSeverity._rexCritical),
		new ErrorEntry(ErrorCode.LoadEngineFailed, "Error load engine! (REXEnvironment.LoadEngine)", ErrorSeverity._rexCritical),
		new ErrorEntry(ErrorCode.LoadPreferencesFailed, "Error load preferences component! (REXEnvironment.LoadEngine)", ErrorSeverity._rexCritical),
		new ErrorEntry(ErrorCode.LoadSystemFailed, "Error load system component! (REXEnvironment.LoadEngine)", ErrorSeverity._rexCritical),
		new ErrorEntry(ErrorCode.LoadProductFailed, "Error load product component! (REXEnvironment.LoadProduct)"),
		new ErrorEntry(ErrorCode.NoEngineRegistryKey, "No engine registry key! (REXEnvironment.GetEngineKey)", ErrorSeverity._rexCritical),
		new ErrorEntry(ErrorCode.NoLanguageValue, "No language registry value! (REXEnvironment.GetLanguage)"),
		new ErrorEntry(ErrorCode.AccessError, "Access error on REXEnvironment!", ErrorSeverity._rexCritical),
		new ErrorEntry(ErrorCode.LoadUnitsFailed, "Error loading units! (REXUnitEngine.LoadUnits)", ErrorSeverity._rexCritical),
		new ErrorEntry(ErrorCode.LoadInterfaceUnitsFailed, "Error loading interface units! REXUnitEngine.GetEngine", ErrorSeverity._rexCritical),
		new ErrorEntry(ErrorCode.ServiceStartFailed, "Could not launch REX Service"),
		new ErrorEntry(ErrorCode.ServiceStopFailed, "Could not stop REX Service")
	};

	/// <summary>
	/// A code with no entry returns "UNKNOWN" with no hex prefix.
	/// </summary>
	public static string GetMessage(ErrorCode b)
	{
		foreach (ErrorEntry entry in entries)
		{
			if (entry.Code == b)
			{
				return FormatMessage(entry);
			}
		}
		return "UNKNOWN";
	}

	public static ErrorSeverity GetSeverity(ErrorCode b)
	{
		foreach (ErrorEntry entry in entries)
		{
			if (entry.Code == b)
			{
				return entry.Severity;
			}
		}
		return ErrorSeverity._rexError;
	}

	private static string FormatMessage(ErrorEntry b)
	{
		// {0:X} writes uppercase hex with no padding. For example, LoadUnitsFailed (2020) becomes
		// "7E4 : Error loading units! ...".
		return string.Format("{0:X} : ", (int)b.Code) + b.Message;
	}
}
