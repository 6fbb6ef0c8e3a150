namespace REX.Bridges.Common.Resources.Dialogs
{
	using System;
	using System.ComponentModel;
	using System.Windows.Forms;
	using REX.Common;
	using REX.Bridges.Common;

	using REX.Bridges.Common.Native;

	using REX.Bridges.Common.Extension;

	using REX.Bridges.Common.Resources.Dialogs.Common;

	/// <summary>
	/// <b>BExtensionControl</b> derives from the <see cref="REX.Common.REXExtensionControl">REXExtensionControl</see> component.	
	/// It is the base for <b>extension controls</b> within the <b>Bridges.NET</b> framework.
	/// It provides the following functionality:
	///		<ol>
	///		<li>Finding of the owner extension and of the owner extension parent object.</li>
	///		<li>Setting of error texts with correct alignment and padding of the error icon.</li>
	///		<li>Stopping and restarting of control drawing while the control is updating.</li>
	///		</ol>
	///	BExtensionControl derives from REXExtensionControl and implements <see cref="REX.Bridges.Common.Extension.IBExtensionChildObject">IBExtensionChildObject</see>, <see cref="REX.Bridges.Common.Extension.IBExtensionObject">IBExtensionObject</see> and IBExtensionControl interfaces.
	/// </summary>
	public class BExtensionControl : REXExtensionControl, IBExtensionChildObject, IBExtensionObject, IBExtensionControl
	{
		/// <summary>
		/// Default constructor.
		/// </summary>
		protected BExtensionControl()
		{
		}

		/// <summary>
		/// Construction with an <see cref="REX.Bridges.Common.Extension.BExtension">BExtension</see> extension object.
		/// </summary>
		/// <param name="extension">Owner extension.</param>
		protected BExtensionControl( BExtension extension )
			: base( extension )
		{
			// The base constructor runs first, so it receives the null before this check rejects
			// it.
			if ( extension == null )
				BException.ThrowArgumentNullException( BException.ArgumentName.Extension );
		}

		/// <summary>
		/// Finds <b>owner extension</b> for a specified extension control.
		/// </summary>
		/// <param name="extensionControl">Extension control to find extension for.</param>
		/// <returns>Extension for a specified extension control.</returns>
		/// <exception cref="System.NullReferenceException">
		/// <paramref name="extensionControl">extensionControl</paramref> is a <b>null</b> reference (<b>Nothing</b> in Visual Basic) 
		/// </exception>
		/// <exception cref="System.InvalidCastException">
		/// <para><paramref name="extensionControl">extensionControl</paramref> is invalid cast: it is not a Control.</para>
		/// <para>Parent form of a <paramref name="extensionControl">control</paramref> does not inherit from BExtensionForm.</para>
		/// </exception>
		/// <exception cref="System.ArgumentException">Control has no parent form.</exception>
		public static BExtension FindExtension( IBExtensionControl extensionControl )
		{
			if( extensionControl == null )
				BException.ThrowArgumentNullException( BException.ArgumentName.ExtensionControl );

			Control control = extensionControl as Control;
			if( control == null )
				BException.ThrowInvalidCastException( BException.ArgumentName.ExtensionControl, extensionControl.GetType(), typeof( Control ) );

			Control topControl = control;
			while( topControl.Parent != null )
				topControl = topControl.Parent;

			// A control that is its own top level has no parent to ask, so it goes straight to the
			// form lookup below.
			if( topControl != extensionControl )
			{
				// A top-level extension control that reports an extension wins. Otherwise the top
				// control's own ThisExtension is tried before the form.
				IBExtensionControl parentControl = topControl as IBExtensionControl;
				if( parentControl != null )
				{
					BExtension extension = parentControl.Extension;
					if( extension != null )
						return extension;
				}

				IREXThisExtension thisExtension = topControl as IREXThisExtension;
				if( thisExtension != null )
				{
					BExtension extension = thisExtension.ThisExtension as BExtension;
					if( extension != null )
						return extension;
				}
			}

			// Last resort: the owning form must exist and be a BExtensionForm, or the call throws.
			// A top-level control without a form therefore always ends here and fails.
			Form parentForm = control.FindForm();
			if( parentForm == null )
				BException.ThrowExceptionControlHasNoParentForm( control.Name, control.GetType() );
			BExtensionForm extensionForm = parentForm as BExtensionForm;
			if( extensionForm == null )
				BException.ThrowInvalidCastException( BException.ArgumentName.ControlParentForm, parentForm.GetType(), typeof( BExtensionForm ) );

			return extensionForm.Extension;
		}

		/// <summary>
		/// Finds <b>owner extension parent object</b> for a specified extension control.
		/// </summary>
		/// <param name="extensionControl">Extension control to find extension parent object for.</param>
		/// <returns>Extension parent object for a specified extension control.</returns>
		/// <exception cref="System.NullReferenceException">
		/// <paramref name="extensionControl">extensionControl</paramref> is a <b>null</b> reference (<b>Nothing</b> in Visual Basic) 
		/// </exception>
		/// <exception cref="System.InvalidCastException">
		/// <para><paramref name="extensionControl">extensionControl</paramref> is invalid cast: it is not a Control.</para>
		/// </exception>
		public static IBExtensionObject FindExtensionParentObject( IBExtensionControl extensionControl )
		{
			if( extensionControl == null )
				BException.ThrowArgumentNullException( BException.ArgumentName.ExtensionControl );

			Control control = extensionControl as Control;
			if( control == null )
				BException.ThrowInvalidCastException( BException.ArgumentName.ExtensionControl, extensionControl.GetType(), typeof( Control ) );

			IBExtensionObject parentObject = null;
			// The start control itself is never tested; only true ancestors are. The result is
			// null when no ancestor implements IBExtensionObject.
			while( control.Parent != null )
			{
				control = control.Parent;
				parentObject = control as IBExtensionObject;
				if( parentObject != null )
					break;
			}

			return parentObject;
		}

		/// <summary>
		/// Find specified parent of a control.
		/// </summary>
		/// <typeparam name="T">Parent type.</typeparam>
		/// <param name="control">Control to find parent for.</param>
		/// <returns>Found parent, null if not found.</returns>
		public static T FindParent<T>( Control control )
			where T : class
		{
			T parent = null;
			// Unlike FindExtensionParentObject, the control itself is tested first. A null control
			// returns null without an exception.
			while( control != null )
			{
				parent = control as T;
				if( parent != null )
					break;
				control = control.Parent;
			}
			return parent;
		}

		/// <summary>
		/// Sets error text and sets correct alignment and padding for error icon.
		/// </summary>
		/// <param name="extensionControl">Extension control to set error text for.</param>
		/// <param name="senderControl">Any extension control causing invocation of this method.</param>
		/// <param name="errorText">Error text.</param>
		/// <exception cref="System.NullReferenceException">
		/// <para><paramref name="extensionControl">extensionControl</paramref> is a <b>null</b> reference.</para>
		/// <para>-or-</para>
		/// <para><paramref name="senderControl">senderControl</paramref> is a <b>null</b> reference.</para>
		/// </exception>
		/// <exception cref="System.InvalidCastException">
		/// <para><paramref name="senderControl">senderControl</paramref> is invalid cast: it is not a Control.</para>
		/// <para>-or-</para>
		/// <para><paramref name="extensionControl">extensionControl</paramref> form parent of a control is not a BExtension form.</para>
		/// </exception>
		/// <exception cref="System.NullReferenceException"><paramref name="extensionControl">extensionControl</paramref> form parent of a control is a <b>null</b> reference.</exception>
		public static void SetErrorText( IBExtensionControl extensionControl, object senderControl, String errorText )
		{
			if( extensionControl == null )
				BException.ThrowArgumentNullException( BException.ArgumentName.ExtensionControl );

			if( senderControl == null )
				BException.ThrowArgumentNullException( BException.ArgumentName.SenderControl );

			Control control = senderControl as Control;
			if( control == null )
				BException.ThrowInvalidCastException( BException.ArgumentName.SenderControl, senderControl.GetType(), typeof( Control ) );

			Form form = control.FindForm();
			// A control not yet placed on a form falls back to the owner extension's form. Reading
			// Extension here can itself search parents and may throw.
			if( form == null && extensionControl.Extension != null )
				form = extensionControl.Extension.GetForm();
			if( form == null )
				BException.ThrowArgumentNullException( BException.ArgumentName.Form );

			BExtensionForm extensionForm = form as BExtensionForm;
			if( extensionForm == null )
				BException.ThrowInvalidCastException( BException.ArgumentName.ExtensionForm, form.GetType(), typeof( BExtensionForm ) );

			// The error is always attached to the sender control, even when the layout is taken
			// from the extension control or from the grid's editor.
			extensionForm.ErrorProvider.SetError( control, errorText );

			BComboBox comboBox = extensionControl as BComboBox;
			BEditBox editBox = extensionControl as BEditBox;

			BDataGridView dataGridView = extensionControl as BDataGridView;
			if( dataGridView != null )
			{
				// For a grid, the icon layout follows the cell editor that is currently hosted. If
				// no editor is active, both casts give null and only the error text is set.
				comboBox = dataGridView.EditingControl as BComboBox;
				editBox = dataGridView.EditingControl as BEditBox;
			}

			if( comboBox != null )
			{
				extensionForm.ErrorProvider.SetIconAlignment( control, ErrorIconAlignment.MiddleRight );
				// The padding is negative, so the icon is drawn back over the control's right edge
				// instead of beside it. The extra 20 pixels also clear the drop-down button. For a
				// 16-pixel icon the padding is -16 - 2 - 20 = -38.
				extensionForm.ErrorProvider.SetIconPadding( control, -extensionForm.ErrorProvider.Icon.Width - 2 - 20 );
			}
			else
				if( editBox != null )
				{
					// Right-aligned text fills the right side of the box, so the icon moves to the
					// left edge to avoid covering the digits.
					if( editBox.TextAlign == HorizontalAlignment.Right )
						extensionForm.ErrorProvider.SetIconAlignment( control, ErrorIconAlignment.MiddleLeft );
					else
						extensionForm.ErrorProvider.SetIconAlignment( control, ErrorIconAlignment.MiddleRight );
					// Edit boxes get the same overlap without the 20-pixel allowance for a button.
					// For a 16-pixel icon the padding is -16 - 2 = -18, so the icon sits inside
					// the box.
					extensionForm.ErrorProvider.SetIconPadding( control, -extensionForm.ErrorProvider.Icon.Width - 2 );
				}
		}

		/// <summary>
		/// Sets error text for an extension control.
		/// </summary>
		/// <param name="extensionControl">Extension control to set error text for.</param>
		/// <param name="errorText">Error text.</param>
		/// <exception cref="System.NullReferenceException">
		/// <para><paramref name="extensionControl">extensionControl</paramref> is a <b>null</b> reference.</para>
		/// </exception>
		/// <exception cref="System.InvalidCastException">
		/// <para><paramref name="extensionControl">extensionControl</paramref> is invalid cast: it is not a Control.</para>
		/// <para>-or-</para>
		/// <para><paramref name="extensionControl">extensionControl</paramref> form parent of a control is not a BExtension form.</para>
		/// </exception>
		/// <exception cref="System.NullReferenceException"><paramref name="extensionControl">extensionControl</paramref> form parent of a control is a <b>null</b> reference.</exception>
		public static void SetErrorText( IBExtensionControl extensionControl, String errorText )
		{
			if( extensionControl == null )
				BException.ThrowArgumentNullException( BException.ArgumentName.ExtensionControl );

			// Unlike the three-argument overload, there is no fallback to the extension's form.
			// The control must already be on a BExtensionForm.
			Control control = extensionControl as Control;
			if( control == null )
				BException.ThrowInvalidCastException( BException.ArgumentName.Control, extensionControl.GetType(), typeof( Control ) );

			Form form = control.FindForm();
			if( form == null )
				BException.ThrowArgumentNullException( BException.ArgumentName.Form );
			BExtensionForm extensionForm = form as BExtensionForm;
			if( extensionForm == null )
				BException.ThrowInvalidCastException( BException.ArgumentName.ExtensionForm, form.GetType(), typeof( BExtensionForm ) );

			extensionForm.ErrorProvider.SetError( control, errorText );
		}

		/// <summary>
		/// When the control handle is created, increments the update counter; on the first call
		/// <see cref="Native.BUser32.BeginUpdate">BUser32.BeginUpdate</see> is called to stop control drawing while it is updating.
		/// </summary>
		public virtual void BeginUpdate()
		{
			// Without a handle nothing is counted. A later EndUpdate then returns false unless
			// other calls are still pending.
			if( IsHandleCreated )
			{
				// Nested calls are counted, so drawing is suspended only on the first call and
				// resumed by the matching last EndUpdate.
				if( UpdateCountCore == 0 )
					BUser32.BeginUpdate( this );
				UpdateCountCore++;
			}
		}

		/// <summary>
		/// Decrements the update counter. When this counter reaches zero, 
		/// <see cref="Native.BUser32.EndUpdate">BUser32.EndUpdate</see> is called to restart control drawing.
		/// <para>If <paramref name="refresh">refresh</paramref>
		/// is <b>true</b> method Refresh() is additionally called.</para>
		/// </summary>
		/// <param name="refresh">Control should be refreshed using Refresh() method.</param>
		/// <returns><b>true</b> if the end of updating has been accepted; otherwise, <b>false</b></returns>		
		public virtual bool EndUpdate( bool refresh )
		{
			// Extra calls are refused, so the counter never goes negative and EndUpdate is never
			// sent without a matching BeginUpdate.
			if( UpdateCountCore <= 0 )//Some of BeginUpdate's was not invoked - can't end updating!
				return false;

			UpdateCountCore--;
			// Refresh happens only when the outermost update ends. Inner EndUpdate calls ignore
			// refresh.
			if( UpdateCountCore == 0 )
			{
				BUser32.EndUpdate( this );
				if( refresh )
					this.Refresh();
			}

			return true;
		}

		/// <summary>
		/// Calls EndUpdate(true).
		/// </summary>
		/// <returns><b>true</b> if the end of updating has been accepted; otherwise, <b>false</b></returns>
		public virtual bool EndUpdate()
		{
			// Ending an update refreshes by default.
			return EndUpdate( true );
		}

		/// <summary>
		/// Gets or sets the <b>owner extension</b> of the control.
		/// </summary>
		/// <exception cref="System.InvalidCastException">
		/// <para><b>Get</b> is invoked and parent form of current control does not inherit from BExtensionForm.</para>
		/// </exception>
		/// <exception cref="System.NullReferenceException">
		/// <para>Control's parent form is a <b>null</b> reference (for Get).</para>
		/// </exception>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public virtual BExtension Extension
		{
			get
			{
				// An extension set explicitly takes precedence. If it is not a BExtension, the
				// getter returns null rather than searching parents.
				if( ThisExtension != null )
					return ThisExtension as BExtension;
				// Without an explicit extension, every read walks the parent chain again. The
				// result is never cached.
				return FindExtension( this );
			}
			set
			{
				ThisExtension = value;
			}
		}

		/// <summary>
		/// Gets the <b>owner extension parent object</b> of the control.
		/// </summary>
		public virtual IBExtensionObject ExtensionParentObject
		{
			get
			{
				// The parent chain is searched again on each read, so the result follows any
				// reparenting.
				return FindExtensionParentObject( this );
			}
		}

		/// <summary>
		/// The count is kept per control. Subclasses may redirect it through UpdateCountCore.
		/// </summary>
		int updateCount;

		/// <summary>
		/// How many times <see cref="BeginUpdate">BeginUpdate</see> was called.
		/// </summary>
		protected virtual int UpdateCountCore
		{
			get
			{
				return updateCount;
			}
			set
			{
				updateCount = value;
			}
		}

		/// <summary>
		/// Sets error text and sets correct alignment and padding for error icon.
		/// </summary>
		/// <param name="senderControl">Any control that is invokes error text setting code.</param>
		/// <param name="errorText">Error text.</param>
		public virtual void SetErrorText( Object senderControl, String errorText )
		{
			// This control decides the icon layout, while the sender receives the error.
			SetErrorText( this, senderControl, errorText );
		}
	}
}
