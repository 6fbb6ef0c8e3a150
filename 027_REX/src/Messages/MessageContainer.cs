/*
 * Defines a class whose one constructor takes a string; it has no fields.
 */
using System.Runtime.CompilerServices;
using Autodesk.REX.Common;
using REX.Common.Robot;
using REX.DSteelConnTubeTruss;
using RobotOM;

namespace Messages
{
	internal class MessageContainer
	{
		public MessageContainer(string Message)
		{
		}
	}
}
