/*
 * Holds a RobotData reference given through SetData; its serialization constructor and
 * GetObjectData read and write no values.
 */
using System;
using System.Runtime.Serialization;

namespace DataModel
{
	[Serializable()]
	internal class PersistedState : REX.Common.REXExtensionDataSerializable
	{
		private DataPersistence.RobotData data;

		public PersistedState()
		{
		}

		protected PersistedState(SerializationInfo info, StreamingContext ctx)
		{
		}

		public override void GetObjectData(SerializationInfo s, StreamingContext @as)
		{
		}

		public void SetData(DataPersistence.RobotData s)
		{
			this.data = s;
		}
	}
}
