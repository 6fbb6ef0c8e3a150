/*
 * Exception that carries an App.Views.ViewKind in the public ErrorType field. The message-only
 * constructor sets it to the enum default; the others take it from the caller.
 */
using System;

namespace Diagnostics
{
	internal class TypedException : Exception
	{

		#region Public Fields

		public App.Views.ViewKind ErrorType;

		#endregion

		#region Public Constructors


		public TypedException ( string message):base(message)
		{
			ErrorType = default(App.Views.ViewKind);
		}

		public TypedException ( App.Views.ViewKind errType)
		{
			ErrorType = errType;
		}

		public TypedException ( string message, App.Views.ViewKind errType):base(message)
		{
			ErrorType = errType;
		}

		static TypedException ()
		{
		}

		#endregion
	}

}
