// Asynchronous commands of the REX engine (Autodesk.REX.Common): a host posts a command, the
// registered clients run it on their side.
using System;
using System.Collections.Generic;
using System.Runtime.Remoting.Channels;

namespace Autodesk.REX.Common
{
	/// <summary>
	/// A posted command.
	/// </summary>
	public class REXAsyncCommandEventArgs : EventArgs
	{
		/// <summary>Outcome of the command on the host's side.</summary>
		public enum CmdResult
		{
			SUCCESS = 0,
			eOK = SUCCESS,
			eUserError = 1,
			TIMEOUT = 2,
		}

		public REXAsyncCommandEventArgs(string Command, object Data)
			: this(Command, Data, CmdResult.SUCCESS)
		{
		}

		public REXAsyncCommandEventArgs(string Command, object Data, CmdResult Result)
		{
			this.Command = Command;
			this.Data = Data;
			this.Result = Result;
		}

		public string Command { get; private set; }
		public object Data { get; private set; }
		public CmdResult Result { get; private set; }
	}

	/// <summary>
	/// A client that runs posted commands.
	/// </summary>
	public abstract class REXAsyncCommandClient : MarshalByRefObject
	{
		private readonly List<object> arguments = new List<object>();

		/// <summary>The command the client asks the host to run.</summary>
		public string CommandName { get; set; }

		/// <summary>The arguments of that command.</summary>
		public List<object> Arguments
		{
			get { return arguments; }
		}

		public virtual void Run(REXAsyncCommandEventArgs eventArgs)
		{
		}
	}

	/// <summary>
	/// The command server: holds the clients and hands each posted command to all of them.
	/// </summary>
	public class REXAsyncCommand : MarshalByRefObject
	{
		private readonly List<REXAsyncCommandClient> clients = new List<REXAsyncCommandClient>();

		public void AddClient(REXAsyncCommandClient Client)
		{
			lock (clients)
			{
				if (Client != null && !clients.Contains(Client))
					clients.Add(Client);
			}
		}

		public void RemoveClient(REXAsyncCommandClient Client)
		{
			lock (clients)
				clients.Remove(Client);
		}

		public void ClearClients()
		{
			lock (clients)
				clients.Clear();
		}

		public void Post(string Command, object Data)
		{
			Post(Command, Data, REXAsyncCommandEventArgs.CmdResult.SUCCESS);
		}

		public void Post(string Command, object Data, REXAsyncCommandEventArgs.CmdResult Result)
		{
			REXAsyncCommandClient[] current;
			lock (clients)
				current = clients.ToArray();
			REXAsyncCommandEventArgs e = new REXAsyncCommandEventArgs(Command, Data, Result);
			foreach (REXAsyncCommandClient client in current)
				client.Run(e);
		}
	}

	/// <summary>
	/// Connection of a module to the command server of the detailing host. The server lives in this
	/// process; the channel names the registration.
	/// </summary>
	public static class REXAsyncCommandClientServer
	{
		private class LocalChannel : IChannel
		{
			public string ChannelName { get { return "REXAsyncCommand"; } }
			public int ChannelPriority { get { return 0; } }

			public string Parse(string url, out string objectURI)
			{
				objectURI = url;
				return ChannelName;
			}
		}

		private static readonly REXAsyncCommand server = new REXAsyncCommand();
		private static readonly List<IChannel> channels = new List<IChannel>();

		public static IChannel RegisterClient()
		{
			IChannel channel = new LocalChannel();
			lock (channels)
				channels.Add(channel);
			return channel;
		}

		public static void UnregisterChannel(IChannel Channel)
		{
			lock (channels)
				channels.Remove(Channel);
		}

		public static REXAsyncCommand ServerSOLRADEXObject()
		{
			return server;
		}
	}

	/// <summary>
	/// The detailing host's COM objects as handed to a module.
	/// </summary>
	public class CadObjProxy
	{
		private readonly object autoCAD;
		private readonly object rcad;

		public CadObjProxy(object AutoCAD, object Rcad)
		{
			autoCAD = AutoCAD;
			rcad = Rcad;
		}

		public object GetComAutoCAD()
		{
			return autoCAD;
		}

		public object GetComRcad()
		{
			return rcad;
		}

		public object GetAutoCAD()
		{
			return autoCAD;
		}

		public object GetRcad()
		{
			return rcad;
		}
	}
}
