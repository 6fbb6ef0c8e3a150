/*
 * Builds a scrolling, top-down panel of editors for the visible parameters of the current element,
 * sorted into group panels by each parameter's group text. Setting Element detaches the category
 * handler from the old element, attaches it to the new one, and rebuilds the editors if the panel
 * has loaded. Group panels are kept in a name-to-panel list that mirrors the child controls.
 * Clearing resets both together, so later lookups create new groups.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Resources.Dialogs.Common;
using REX.Bridges.Common.Utilities;

namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
	public class BParametersControl : BFlowLayoutPanel
	{
		IBParameterControl _currentParameterControl;
		BElement _element;
		/// <summary>
		/// Kept in creation order; lookups scan it linearly and match names exactly.
		/// </summary>
		List<KeyValuePair<string,BGroupFlowLayoutPanel>> _groupControlsByName;

		public BParametersControl()
		{
			this.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
			this.WrapContents = false;
			this.AutoScroll = true;
		}

		#region Protected

		protected virtual void AddControlCore( Control control, BGroupFlowLayoutPanel groupControl )
		{
			groupControl.SetStretch( control, true );
			groupControl.Controls.Add( control );
			// Moves the control to the end of the child order, so it follows the controls added
			// before it.
			control.SendToBack();
		}

		/// <summary>
		/// Looks up the group by name and creates it on first use.
		/// </summary>
		public virtual void AddControlCore( Control control, string groupName )
		{
			AddControlCore( control, GetGroupControlCore( groupName ) );
		}

		protected virtual BGroupFlowLayoutPanel AddGroupControlCore( string groupName )
		{
			var newGroupControl = new BGroupFlowLayoutPanel( groupName );
			this.GroupControlsByNameCore.Add( new KeyValuePair<string, BGroupFlowLayoutPanel>( groupName, newGroupControl ) );

			newGroupControl.TrimToLast = true;

			SetStretch( newGroupControl, true );

			this.Controls.Add( newGroupControl );

			newGroupControl.SendToBack();

			return newGroupControl;
		}

		protected virtual bool ContainsGroupControlCore( string groupName )
		{
			return FindGroupControlCore( groupName ) != null;
		}

		protected virtual BGroupFlowLayoutPanel FindGroupControlCore( string groupName )
		{
			foreach ( var kvp in this.GroupControlsByNameCore )
				if ( kvp.Key == groupName )
					return kvp.Value;
			return null;
		}

		protected virtual BGroupFlowLayoutPanel GetGroupControlCore( string groupName )
		{
			BGroupFlowLayoutPanel grouControl = FindGroupControlCore( groupName );
			
			if ( grouControl == null )
			{
				grouControl = AddGroupControlCore( groupName );
			}

			return grouControl;
		}
		
		protected virtual void OnElementChanged()
		{
			// Before load this skips the rebuild, and OnLoad then does the first refresh.
			if( Loaded ) this.RefreshParameters();

			if ( (object)this.Element != null )
			{
				// The handler is attached on every change of element; the setter detaches it from
				// the previous one.
				this.Element.CategoriesChanged += OnElementCategoriesChanged;
			}
		}

		protected virtual void OnElementCategoriesChanged( object sender, ListChangedEventArgs e )
		{
			RefreshParameters();
		}

		protected override void OnLoad()
		{
			base.OnLoad();
			if ( !this.DesignMode ) RefreshParameters();
		}

		#endregion

		#region Protected Core-Interface

		protected virtual IEnumerable<IBParameter> GetParameters()
		{
			foreach ( IBParameter parameter in this.Element.Parameters.GetWithBridgeName().GetVisible() ) yield return parameter;
		}

		#endregion

		protected virtual void ClearControlsCore()
		{
			// Each child is disposed, from last to first, before the collection is emptied.
			for ( int i = this.Controls.Count - 1; i >= 0; i-- ) this.Controls[ i ].Dispose();

			// The name list must be cleared with the controls, or later lookups would return
			// disposed group panels.
			GroupControlsByNameCore.Clear();
			this.Controls.Clear();
		}

		protected virtual void RefreshParameters()
		{
			// With no element the existing controls are left as they are.
			if ( (object)this.Element != null )
			{
				ClearControlsCore();
				foreach ( IBParameter parameter in GetParameters() )
				{
					Control newControl = null;
					// Only EditBox parameters get an editor, and parameters of any other edit type
					// are skipped.
					switch ( parameter.EditType )
					{
						case BParameterEditType.EditBox:
							newControl = new BEditBoxParameterControl( this.Extension, parameter );
							break;
					}

					if ( newControl != null )
					{
						if ( parameter.ReadOnly )
						{
							newControl.Enabled = false;
						}

						// For parameters A in G1, B in G2 and C in G1, this yields panel G1
						// holding A and C, followed by panel G2 holding B.
						this.AddControlCore( newControl, parameter.GroupText );
					}
				}
			}
		}

		#region Public-Interface

		public virtual IBParameterControl CurrentParameterControl
		{
			get
			{
				return _currentParameterControl;
			}
		}

		public virtual BElement Element
		{
			get
			{
				return _element;
			}
			set
			{
				// Comparing as object checks reference identity and skips any overloaded equality.
				// Assigning the same element does nothing.
				if ( (object)_element != (object)value )
				{
					if ( (object)_element != null ) _element.CategoriesChanged -= OnElementCategoriesChanged;
					_element = value;
					OnElementChanged();
				}
			}
		}

		#endregion

		#region Core-Interface

		protected virtual List<KeyValuePair<string,BGroupFlowLayoutPanel>> GroupControlsByNameCore
		{
			get
			{
				// Created lazily on first access, so the getter never returns null.
				if ( _groupControlsByName == null ) this.GroupControlsByNameCore = new List<KeyValuePair<string, BGroupFlowLayoutPanel>>();

				return _groupControlsByName;
			}
			set
			{
				_groupControlsByName = value;
			}
		}

		protected virtual IEnumerable<BGroupFlowLayoutPanel> GroupControlsCore
		{
			get
			{
				foreach ( var kvp in this.GroupControlsByNameCore ) yield return kvp.Value;
			}
		}

		#endregion
	}
}
