/*
 * Serializable holder that ExtensionResults passes to the formatter, keeping an optional reference
 * to a results object set through SetResults.
 */
using System;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters;
using REX.Common;
using ADWS = Autodesk.REX.Common;

namespace Storage
{
	[Serializable()]
	class StorageData : REXExtensionDataSerializable
	{
		#region Private

		private Results.ExtensionResults results = null;

		#endregion

		#region Constructor

		public StorageData() : base()
		{
		}

		/// <summary>
		/// Reads nothing from info, so an instance built here keeps results at null.
		/// </summary>
		protected StorageData(SerializationInfo info, StreamingContext ctx) : base()
		{
		}

		#endregion

		#region Methods

		public override void GetObjectData(SerializationInfo s, StreamingContext @as)
		{
		}

		internal void SetResults(Results.ExtensionResults s)
		{
			this.results = s;
		}

		#endregion
	}
}
