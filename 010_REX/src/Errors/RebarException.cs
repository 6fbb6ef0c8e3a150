/*
 * Plain exception subclass whose three constructors forward an optional message and inner
 * exception to Exception.
 */
using System;

namespace Errors
{
	internal class RebarException : Exception
	{

		#region Constructors 

		public RebarException()
		{
		}

		public RebarException(string message)
			: base(message)
		{
		}

		public RebarException(string message, Exception inner)
			: base(message, inner)
		{
		}

		static RebarException()
		{
		}

		#endregion
	}
}
