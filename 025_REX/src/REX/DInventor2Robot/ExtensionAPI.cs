/*
 * Exposes the extension's programmatic interface. ExtensionAPI is what RobotExtension.GetAPI hands
 * out. Its Automation property returns the one ExtensionAPIAutomation built in its constructor for
 * the same extension, and Reinforcement returns null. ExtensionAPIAutomation carries both
 * plain-object and REXElementData overloads of comparison, template checks and execution, plus
 * explicit IAutomation.Execute versions that return string lists.
 */
using System;
using System.Collections.Generic;
using REX.Common;
using ADWS = Autodesk.REX.Common;
using REX.API;

namespace REX.DInventor2Robot
{
	public class ExtensionAPI
		: REXExtensionObject, IExtensionAPI
	{
		#region Constructor

		public ExtensionAPI(REXExtension Ext)
			: base(Ext)
		{
			// Created once per ExtensionAPI, so Automation returns the same object every time.
			this.API = new ExtensionAPIAutomation(this.ThisExtension);
		}

		#endregion

		#region Properties

		private ExtensionAPIAutomation API;

		internal Extension.RobotExtension RobotExtension
		{
			get { return (Extension.RobotExtension)this.ThisExtension; }
		}

		public IAutomation Automation
		{
			get { return this.API; }
		}

		public IReinforcement Reinforcement
		{
			get
			{
				// No reinforcement interface is offered, so callers must expect null.
				return null;
			}
		}

		#endregion
	}

	public class ExtensionAPIAutomation
		: REXExtensionObject, IAutomation
	{
		#region Constructor

		public ExtensionAPIAutomation(REXExtension Ext)
			: base(Ext)
		{
		}

		#endregion

		#region Properties

		internal Extension.RobotExtension RobotExtension
		{
			// The cast holds only when the extension given to the constructor is a RobotExtension.
			get { return (Extension.RobotExtension)this.ThisExtension; }
		}

		#endregion

		#region Methods

		public int Compare(object st_element, object nd_element)
		{
			throw new Exception("The method or operation is not implemented.");
		}

		public int Execute(object element, string template)
		{
			throw new Exception("The method or operation is not implemented.");
		}

		public bool IsOwner(object element)
		{
			throw new Exception("The method or operation is not implemented.");
		}

		public bool IsValidTemplate(object element, string template)
		{
			throw new Exception("The method or operation is not implemented.");
		}

		#endregion

		#region IAutomation methods

		public int Compare(REXElementData ElementData, REXElementData CmpElementData)
		{
			throw new Exception("The method or operation is not implemented.");
		}

		public REXElementData GetElementData(object Element)
		{
			throw new Exception("The method or operation is not implemented.");
		}

		public bool IsValidTemplate(REXElementData ElementData, string Template)
		{
			throw new Exception("The method or operation is not implemented.");
		}

		public int Execute(List<object> Element, string Template, bool Progress)
		{
			throw new Exception("The method or operation is not implemented.");
		}

		#endregion

		#region IAutomation Members


		/// <summary>
		/// An explicit implementation, reachable only through an IAutomation reference, since the
		/// public Execute overloads of the same name return int.
		/// </summary>
		List<string> IAutomation.Execute(List<object> Element, string Template, bool Progress)
		{
			throw new Exception("The method or operation is not implemented.");
		}

		List<string> IAutomation.Execute(object Element, string Template)
		{
			throw new Exception("The method or operation is not implemented.");
		}

		#endregion
	}
}
